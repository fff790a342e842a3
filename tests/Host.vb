Imports System.Reflection

''' <summary>
''' Plays SolidWorks and the user for the tests: a drawing on the stand-in SolidWorks, and the
''' message boxes and dialogs that a step opens, worked from a timer on this thread's message loop.
''' </summary>
Friend Module Host
    Public Const PartPath As String = "/models/Part1.SLDPRT"
    Public Const AsmPath As String = "/models/Asm1.SLDASM"
    Public ReadOnly XMLPath As String = Path.GetDirectoryName(GetType(SwAddin).Assembly.Location) & "\AlviRo.xml"

    Private ReadOnly Pending As New List(Of KeyValuePair(Of Type, Action(Of Form)))

    ''' <summary>
    ''' A drawing with properties of its own and views of Part1 (Default, Long, Default again) and
    ''' Asm1, the models open with file-level and configuration properties.
    ''' </summary>
    Public Function NewApp(Optional ByVal Revision As String = "32.0.0") As SldWorks
        Dim App As New SldWorks(Revision)
        Dim Part As ModelDoc2 = App.AddDocument(PartPath)
        Part.Extension.CustomPropertyManager("").Add3("Material", 30, "SUS304", 1)
        Part.AddConfiguration3("Default", "", "", 0)
        Part.AddConfiguration3("Long", "", "", 0)
        Part.Extension.CustomPropertyManager("Default").Add3("Length", 30, "100", 1)
        Part.Extension.CustomPropertyManager("Long").Add3("Length", 30, "200", 1)
        Dim Asm As ModelDoc2 = App.AddDocument(AsmPath)
        Asm.Extension.CustomPropertyManager("").Add3("MATERIAL", 30, "SS400", 1)
        Asm.AddConfiguration3("Default", "", "", 0)
        Dim Drw As DrawingDoc = App.AddDocument("/drawings/Drawing1.SLDDRW")
        Drw.Extension.CustomPropertyManager("").Add3("DrawingNo", 30, "A-100", 1)
        Drw.Extension.CustomPropertyManager("").Add3("Rev", 30, "2", 1)
        Drw.CreateDrawViewFromModelView3(PartPath, "*Front", 0.1, 0.1, 0)
        Drw.CreateDrawViewFromModelView3(PartPath, "*Top", 0.1, 0.2, 0).ReferencedConfiguration = "Long"
        Drw.CreateDrawViewFromModelView3(PartPath, "*Right", 0.2, 0.1, 0)
        Drw.CreateDrawViewFromModelView3(AsmPath, "*Isometric", 0.2, 0.2, 0)
        App.ActiveDoc = Drw
        Return App
    End Function

    ''' <summary>A first run: no settings beside the DLL, no licence or version keys.</summary>
    Public Sub Reset(ParamArray ChosenNames() As String)
        File.Delete(XMLPath)
        File.Delete(PropSettingPath)
        If ChosenNames.Length > 0 Then
            File.WriteAllLines(PropSettingPath, ChosenNames.Select(Function(n) "PropertyName=" & n))
        End If
        For Each Key As String In {"Software\CKIT", "Software\BTINFOX", "Software\SolidWorks"}
            Registry.CurrentUser.DeleteSubKeyTree(Key, False)
        Next
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\SolidWorks", False)
    End Sub

    ''' <summary>Once a form of type T is shown, the timer runs Act on it.</summary>
    Public Sub WhenShown(Of T As Form)(ByVal Act As Action(Of T))
        Pending.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) Act(CType(f, T))))
    End Sub

    ''' <summary>
    ''' Runs Body with the message loop turning; returns the texts of the message boxes it showed,
    ''' each closed after OnMessage has run.
    ''' </summary>
    Public Function Messages(ByVal Body As Action, Optional ByVal OnMessage As Action = Nothing) As List(Of String)
        Dim Texts As New List(Of String)
        Using Ticker As New Timer With {.Interval = 50}
            AddHandler Ticker.Tick, Sub() Tick(Texts, OnMessage)
            Ticker.Start()
            Body()
            Dim Until As Date = Now.AddMilliseconds(400)
            While Now < Until
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
        End Using
        Return Texts
    End Function

    Private Sub Tick(ByVal Texts As List(Of String), ByVal OnMessage As Action)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.Visible AndAlso f.GetType().Name = "MessageBoxForm" Then
                Texts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                If OnMessage IsNot Nothing Then OnMessage()
                f.Close()
            ElseIf f.Visible Then
                Dim i As Integer = Pending.FindIndex(Function(p) p.Key Is f.GetType())
                If i >= 0 Then
                    Dim Act As Action(Of Form) = Pending(i).Value
                    Pending.RemoveAt(i)
                    Act(f)
                End If
            End If
        Next
    End Sub

    Public Function Rows(ByVal List As ListView) As String()
        Return List.Items.Cast(Of ListViewItem)().Select(Function(r) r.Text & "=" & r.SubItems(1).Text).ToArray()
    End Function

    Public Function Decode(ByVal Picture As Bitmap) As String
        Dim Result = New ZXing.BarcodeReader().Decode(Picture)
        Return If(Result Is Nothing, Nothing, Result.Text)
    End Function

    Public Function Preview(ByVal Dialog As CreateQRCodeForm) As String
        Using Shot As New Bitmap(Dialog.PictureBox2.Width, Dialog.PictureBox2.Height)
            Dialog.PictureBox2.DrawToBitmap(Shot, New Rectangle(Point.Empty, Shot.Size))
            Return Decode(Shot)
        End Using
    End Function
End Module
