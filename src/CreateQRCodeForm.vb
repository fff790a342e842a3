' Builds the text for a QR code and previews it. The property names come from QRCodeSettings, read
' from PropSettingPath. Their values are read from the active document, or from one of the models
' GetReferencedModels returns for it (per configuration or per file), and are joined with a chosen
' separator; DotNetBarcode then paints the code into PictureBox2. On Shown, saved choices are
' loaded from an XML file beside the add-in assembly, the model list is filled and the values are
' listed. After that, the radio buttons, the model list, the separator box and the settings button
' each reread the values into ListView1 and repaint. FormLoadFlag stops change handlers raised
' during setup from reading values, and the insert button saves the choices and hands the text to
' CreateQRCodeInsertForm.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Text

Public Class CreateQRCodeForm

    Private swApp As SolidWorks.Interop.sldworks.SldWorks
    ''' <summary>
    ''' Draws the preview code straight onto the paint Graphics of PictureBox2, in QRCodeout.
    ''' </summary>
    Dim bc1 As DotNetBarcode = New DotNetBarcode
    ''' <summary>
    ''' While True, the list, type and paint handlers skip their work, so that setting controls in
    ''' code does not read values. Load and Shown set it, and PictureBox2_Paint and the later
    ''' handlers clear it.
    ''' </summary>
    Private FormLoadFlag As Boolean
    Private EmptyMessageShown As Boolean
    Public WithEvents msMouse As SolidWorks.Interop.sldworks.Mouse
    Public swVer As Integer
    Delegate Sub SetXYPos(ByVal x As Double, ByVal y As Double)
    Private GetDrawSheetPos As SetXYPos
    ''' <summary>
    ''' ModelNames, ConfigNames and ModelDocs_3D are parallel arrays filled by GetReferencedModels,
    ''' one entry per referenced model and configuration. So the same file path can occur several
    ''' times, once per configuration.
    ''' </summary>
    Dim ModelNames() As String
    Dim ConfigNames() As String
    Dim ModelDocs_3D() As SolidWorks.Interop.sldworks.ModelDoc2
    ''' <summary>
    ''' The property names whose values make up the code text. It is replaced by QRCodeSettings on
    ''' load and by the settings dialog's result.
    ''' </summary>
    Private PropNameSetting As PropNameSettingClass
    ''' <summary>
    ''' The source (drawing or 3D model), the property type, the separator position and the code
    ''' size. It is restored from XMLFilePath on Shown and written back when the code is inserted.
    ''' </summary>
    Private SettingData As SettingDataClass
    ''' <summary>
    ''' The separator box shows these labels. The position of the chosen label is stored in
    ''' SettingData.Separater, and TranseSeparater turns that number into the separator text.
    ''' </summary>
    Dim SeparaterStrArray() As String = {"カンマ区切り ( , )", "セミコロン区切り ( ; )", "半角スペース区切り ( space )", "タブ区切り ( tab )"}
    Dim SeparaterArray() As String = {",", ";", vbCrLf, Space(1), vbTab}
    Dim DllName As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.Assembly.GetExecutingAssembly().Location)
    ''' <summary>
    ''' The settings file sits in the assembly's folder and is named after it, so an assembly
    ''' Foo.dll gives Foo.xml beside it.
    ''' </summary>
    Public XMLFilePath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\" & DllName & ".xml"
    Dim _QRCodeText As String
    Dim _SheetScale As Double
    Dim swAddin As SwAddin

    Dim ModelSelectIndex As Integer

    ''' <summary>
    ''' Shown and the insert button are wired here with AddHandler; the other handlers use Handles.
    ''' ModelSelectIndex is only passed on to the insert form.
    ''' </summary>
    Sub New(ByVal swApp As SolidWorks.Interop.sldworks.SldWorks, ByVal swAddin As SwAddin, ByVal ModelSelectIndex As Integer)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.swApp = swApp
        Me.swAddin = swAddin
        Me.ModelSelectIndex = ModelSelectIndex
        AddHandler Shown, AddressOf CreateQRCodeForm_Shown
        AddHandler Btn_Exec.Click, AddressOf Btn_Exec_Click
    End Sub


#Region "プロパティ"
    ''' <summary>
    ''' Set by Btn_Exec_Click just before the dialog closes, to the joined text the preview showed.
    ''' </summary>
    ReadOnly Property QRCodeText As String
        Get
            Return _QRCodeText
        End Get
    End Property

    ReadOnly Property SheetScale As Double
        Get
            Return _SheetScale
        End Get
    End Property

#End Region

#Region "イベント関数"

    Private Sub Btn_Close_Click(sender As Object, e As EventArgs) Handles Btn_Close.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the property-name dialog modally. It takes the returned names, reads source and type
    ''' back from the radio buttons, then relists the values of the selected model and repaints.
    ''' </summary>
    Private Sub Btn_Settings_Click(sender As Object, e As EventArgs) Handles Btn_Settings.Click
        Dim frm As New CreateQRCodePorpertyForm(swApp, PropNameSetting)
        Dim Arraytmp() As PropNameValClass

        Dim Model As SolidWorks.Interop.sldworks.ModelDoc2
        Dim ErrorFlag As Boolean = False
        frm.TopMost = True
        frm.ShowDialog()
        Try
            PropNameSetting = frm.Settings
            frm.Dispose()
            If PropNameSetting Is Nothing Then
                Exit Sub
            End If
            Model = swApp.ActiveDoc
            '属性取得元 3D
            If RB_3D.Checked Then
                SettingData.PropertySource = enumPropertySource.EnumPropertySource_3DModel
            Else
                SettingData.PropertySource = enumPropertySource.EnumPropertySource_2DDrawing
            End If

            '属性種類 コンフィギュレーションプロパティ
            If RB_CustumInfo.Checked Then
                SettingData.PropertyType = enumPropertyType.EnumPropertyType_UserDefinedProperty
            Else
                SettingData.PropertyType = enumPropertyType.EnumPropertyType_ConfigurationProperty
            End If
            ' The list row becomes a ModelNames index, because in user-defined mode rows and
            ' ModelNames entries differ.
            Dim SelIndex As Integer = ModelIndexOfRow(ListB_3DModel.SelectedIndex, SettingData.PropertyType)
            Try
                Arraytmp = GetPropName_Value(SettingData, PropNameSetting, swApp, Model, _
                                            ModelNames, ConfigNames, ModelDocs_3D, SelIndex, ErrorFlag)
                ' On a read error the list keeps its old rows and nothing is repainted.
                If ErrorFlag = True Then
                    Exit Sub
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "図面QRコード作成ツール")
                Exit Sub
            End Try
            ListView1.Items.Clear()
            If Arraytmp IsNot Nothing Then

                For i As Integer = 0 To Arraytmp.Length - 1

                    Dim ary(1) As String
                    ary(0) = Arraytmp(i).Name
                    ary(1) = Arraytmp(i).Value
                    ListView1.Items.Add(New System.Windows.Forms.ListViewItem(ary))
                Next
            End If
            ListView1.SelectedIndices.Clear()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "図面QRコード作成ツール")
        End Try
        ' Cleared so that the repaint below actually draws the code.
        FormLoadFlag = False
        PictureBox2.Refresh()
    End Sub

    ''' <summary>
    ''' Reloads the values for the current model row and repaints. It mirrors
    ''' ListB_3DModel_SelectedIndexChanged but reads the list box itself, and is called at the end
    ''' of Shown.
    ''' </summary>
    Public Sub ListViewReset()

        Dim Model As SolidWorks.Interop.sldworks.ModelDoc2
        Dim Configname As String
        Dim Modelname As String
        Dim Conf() As String = Nothing

        Dim Arraytmp() As PropNameValClass
        Dim ErrorFlag As Boolean = False
        Dim SelectIndex As Integer
        If FormLoadFlag = False Then
            If ListB_3DModel.SelectedIndex >= 0 Then
                Model = swApp.ActiveDoc

                ' In configuration mode the list has one row per ModelNames entry, so the row
                ' index is the ModelNames index.
                If SettingData.PropertyType = enumPropertyType.EnumPropertyType_ConfigurationProperty Then
                    Modelname = ModelNames(ListB_3DModel.SelectedIndex)
                    Configname = ConfigNames(ListB_3DModel.SelectedIndex)
                    SelectIndex = ListB_3DModel.SelectedIndex
                Else
                    ' In user-defined mode the rows are distinct files. The row maps to the first
                    ' entry with that file name: with ModelNames {x\p, x\p, y\q}, the row "q"
                    ' gives index 2.
                    Dim Item As String = ListB_3DModel.SelectedItem
                    For i As Integer = 0 To ModelNames.Length - 1
                        If Item = System.IO.Path.GetFileName(ModelNames(i)) Then
                            Modelname = ModelNames(i)
                            SelectIndex = i
                            Exit For
                        End If
                    Next
                    Configname = ""
                End If
                GetPropNames(Model, Configname, Conf)
                '参照先の値一覧を抜き出す
                If PropNameSetting.PropNames IsNot Nothing Then
                    Arraytmp = GetPropName_Value(SettingData, PropNameSetting, swApp, Model, _
                                ModelNames, ConfigNames, ModelDocs_3D, SelectIndex, ErrorFlag)

                    If ErrorFlag = True Then
                        PictureBox2.Refresh()
                        Exit Sub
                    End If

                    ' The rows are replaced only when a result came back, so a Nothing result
                    ' leaves the old values listed.
                    If Arraytmp IsNot Nothing Then
                        ListView1.Items.Clear()
                        For i As Integer = 0 To Arraytmp.Length - 1
                            Dim ary(1) As String
                            ary(0) = Arraytmp(i).Name
                            ary(1) = Arraytmp(i).Value
                            ListView1.Items.Add(New System.Windows.Forms.ListViewItem(ary))
                        Next
                    End If
                End If
                PictureBox2.Refresh()
            End If
        End If
    End Sub
#End Region

#Region "関数"
    ''' <summary>
    ''' Overwrites the file, since append is False, and writes UTF-8 XML of the whole object.
    ''' </summary>
    Private Shared Sub XMLSerialize(Of T)(ByVal XMLFilePath As String, ByVal SettingData As T)
        Dim serial As New System.Xml.Serialization.XmlSerializer(GetType(T))
        Using writer As New StreamWriter(XMLFilePath, False, Encoding.UTF8)
            Try
                serial.Serialize(writer, SettingData)
            Finally
                writer.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Opens read-only but lets others keep the file open for writing. Content that cannot be
    ''' deserialized yields Nothing, and the caller then builds defaults. A missing file is not
    ''' caught here; Shown checks that it exists first.
    ''' </summary>
    Private Shared Function XMLDeserialze(Of T)(ByVal XMLFilePath As String) As T
        Dim serial As New System.Xml.Serialization.XmlSerializer(GetType(T))
        Using fs2 As New System.IO.FileStream(XMLFilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Using reader2 As New System.IO.StreamReader(fs2, Encoding.UTF8)
                Try
                    Return CType(serial.Deserialize(reader2), T)
                Catch ex As Exception
                    Return Nothing
                Finally
                    reader2.Close()
                End Try
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Fills the model list. In configuration mode there is one row "file(config)" per entry, e.g.
    ''' p.sldprt with Default gives "p.sldprt(Default)". Otherwise there is one row per distinct
    ''' path, showing its file name. ConfigNames is read from the field, parallel to the array
    ''' passed in.
    ''' </summary>
    Private Sub InsetListBox_3D(ByVal ModelNames() As String, ByVal PropertyType As Integer)

        ListB_3DModel.Items.Clear()
        If ModelNames IsNot Nothing Then
            Dim ItemStr As String
            Dim ConfName As String
            If PropertyType = enumPropertyType.EnumPropertyType_ConfigurationProperty Then
                For i As Integer = 0 To ModelNames.Length - 1
                    Dim modelname As String = ModelNames(i)
                    ConfName = ConfigNames(i)
                    ItemStr = System.IO.Path.GetFileName(modelname) & "(" & ConfName & ")"

                    ListB_3DModel.Items.Add(ItemStr)
                Next
            Else
                Dim DelModelName() As String = PressModelName(ModelNames)
                For i As Integer = 0 To DelModelName.Length - 1

                    ItemStr = System.IO.Path.GetFileName(DelModelName(i))
                    ListB_3DModel.Items.Add(ItemStr)
                Next
            End If
            ' Selecting row 0 raises SelectedIndexChanged, which loads values unless FormLoadFlag
            ' is set.
            ListB_3DModel.SelectedIndex = 0
        End If


    End Sub

    ''' <summary>
    ''' Removes repeated paths while keeping first-seen order, comparing whole strings exactly: {p,
    ''' p, q, p} gives {p, q}. A Nothing input returns Nothing.
    ''' </summary>
    Private Function PressModelName(ByVal ModelNames() As String) As String()

        Dim DelModelName() As String = Nothing
        Dim Count As Integer = -1
        Dim modelname As String
        If ModelNames IsNot Nothing Then
            For i As Integer = 0 To ModelNames.Length - 1
                modelname = ModelNames(i)
                If i = 0 Then
                    Count += 1
                    ReDim Preserve DelModelName(Count)
                    DelModelName(Count) = modelname
                Else
                    If Array.IndexOf(DelModelName, modelname) < 0 Then
                        Count += 1
                        ReDim Preserve DelModelName(Count)
                        DelModelName(Count) = modelname
                    End If
                End If
            Next
        End If
        PressModelName = DelModelName
    End Function

    ''' <summary>
    ''' The ModelNames index of a row of the model list. In user-defined mode the list shows each
    ''' file once, so the row maps to the file's first entry; -1 stays -1.
    ''' </summary>
    Private Function ModelIndexOfRow(ByVal Row As Integer, ByVal PropertyType As Integer) As Integer
        If Row >= 0 AndAlso PropertyType = enumPropertyType.EnumPropertyType_UserDefinedProperty Then
            ' With ModelNames {p, p, q}, row 1 picks q from the distinct list {p, q}, and its
            ' first index in ModelNames is 2.
            Return Array.IndexOf(ModelNames, PressModelName(ModelNames)(Row))
        End If
        Return Row
    End Function

    Public Function TranseSeparater(ByVal SepID As Integer) As String
        Select Case SepID
            Case enumSeparater.enumSeparater_Comma
                TranseSeparater = ","
            Case enumSeparater.enumSeparater_SemiColon
                TranseSeparater = ";"
            Case enumSeparater.enumSeparater_HalfSpace
                TranseSeparater = Space(1)
            Case enumSeparater.enumSeparater_Tab
                TranseSeparater = vbTab
            Case Else
                ' An unknown id gives an empty separator, so the values are joined with nothing
                ' between them.
                TranseSeparater = ""
        End Select
    End Function

    Public Sub QRCodeout(ByVal e As PaintEventArgs, ByVal QRText As String, ByVal Panel1 As PictureBox)
        ' The code is drawn from the box's top-left corner and scaled to its full width and
        ' height.
        bc1.WriteBar(QRText, 0, 0, Panel1.Size.Width, Panel1.Size.Height, e.Graphics)
    End Sub

#End Region

    ''' <summary>
    ''' Raised both when RB_Draw is checked and when it is unchecked. If Shown has not yet built
    ''' SettingData, it loads the names and builds the settings from the radio buttons first.
    ''' </summary>
    Private Sub RB_Draw_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Draw.CheckedChanged
        Dim Model As SolidWorks.Interop.sldworks.ModelDoc2

        Dim Arraytmp() As PropNameValClass
        Dim ErrorFlag As Boolean = False
        Dim Flag As Boolean
        Model = swApp.ActiveDoc
        If SettingData Is Nothing Then
            PropNameSetting = QRCodeSettings(PropSettingPath, Flag)
            If Flag = True Then
                MessageBox.Show(PropSettingPath & "の読み込みに失敗しました。", "図面QRコード作成ツール")
                Me.Close()
            End If
            SettingData = New SettingDataClass
            If RB_Draw.Checked Then
                SettingData.PropertySource = enumPropertySource.EnumPropertySource_2DDrawing
                SettingData.PropertyType = enumPropertyType.EnumPropertyType_UserDefinedProperty
            Else
                SettingData.PropertySource = enumPropertySource.EnumPropertySource_3DModel
            End If
            If RB_CustumInfo.Checked Then
                SettingData.PropertyType = enumPropertyType.EnumPropertyType_UserDefinedProperty
            Else
                SettingData.PropertyType = enumPropertyType.EnumPropertyType_ConfigurationProperty
            End If
        End If
        ' Drawing mode locks the model list and forces user-defined properties, and its values are
        ' read with index 0.
        If sender.Checked = True Then
            ListB_3DModel.Enabled = False
            RB_Config.Enabled = False
            ' Checking RB_CustumInfo here raises its own handler when it was not already checked,
            ' which rebuilds the model list as distinct files.
            RB_CustumInfo.Checked = True
            RB_CustumInfo.Enabled = False
            SettingData.PropertySource = enumPropertySource.EnumPropertySource_2DDrawing
            Model = swApp.ActiveDoc
            Arraytmp = GetPropName_Value(SettingData, PropNameSetting, swApp, Model, _
                                         ModelNames, ConfigNames, ModelDocs_3D, 0, ErrorFlag)
            If ErrorFlag = True Then
                Exit Sub
            End If
            If Arraytmp IsNot Nothing Then
                ListView1.Items.Clear()
                For i As Integer = 0 To Arraytmp.Length - 1

                    Dim ary(1) As String
                    ary(0) = Arraytmp(i).Name
                    ary(1) = Arraytmp(i).Value
                    ListView1.Items.Add(New System.Windows.Forms.ListViewItem(ary))
                Next
            End If
        Else
            ' Back in 3D mode the list and the type are editable again, and values come from the
            ' selected row's model.
            ListB_3DModel.Enabled = True
            RB_Config.Enabled = True
            RB_CustumInfo.Enabled = True
            SettingData.PropertySource = enumPropertySource.EnumPropertySource_3DModel
            ' In 3D mode the values are read for the row the list shows.
            Dim SelIndex As Integer = ModelIndexOfRow(ListB_3DModel.SelectedIndex, SettingData.PropertyType)
            Arraytmp = GetPropName_Value(SettingData, PropNameSetting, swApp, Model, _
                                         ModelNames, ConfigNames, ModelDocs_3D, SelIndex, ErrorFlag)
            If ErrorFlag = True Then
                Exit Sub
            End If
            If Arraytmp IsNot Nothing Then
                ListView1.Items.Clear()
                For i As Integer = 0 To Arraytmp.Length - 1
                    Dim ary(1) As String
                    ary(0) = Arraytmp(i).Name
                    ary(1) = Arraytmp(i).Value
                    ListView1.Items.Add(New System.Windows.Forms.ListViewItem(ary))
                Next
            End If
        End If
        ListView1.SelectedIndices.Clear()
    End Sub

    ''' <summary>
    ''' Raised on both check and uncheck, so each switch between configuration and user-defined rows
    ''' runs once. The selected row is turned into a ModelNames index, the list is rebuilt in the
    ''' new form, the same model is reselected, and its values are reread.
    ''' </summary>
    Private Sub RB_CustumInfo_CheckedChanged(sender As Object, e As EventArgs) Handles RB_CustumInfo.CheckedChanged

        Dim Arraytmp() As PropNameValClass = Nothing
        Dim Model As SolidWorks.Interop.sldworks.ModelDoc2
        Dim ConfigSelIndex As Integer
        Dim Modelname As String
        Dim ErrorFlag As Boolean = False
        Dim Flag As Boolean
        If FormLoadFlag = False Then
            If SettingData Is Nothing Then
                PropNameSetting = QRCodeSettings(PropSettingPath, Flag)
                If Flag = True Then
                    MessageBox.Show(PropSettingPath & "の読み込みに失敗しました。", "図面QRコード作成ツール")
                    Me.Close()
                End If
                SettingData = New SettingDataClass
                If RB_Draw.Checked Then
                    SettingData.PropertySource = enumPropertySource.EnumPropertySource_2DDrawing
                Else
                    SettingData.PropertySource = enumPropertySource.EnumPropertySource_3DModel
                End If
                If RB_CustumInfo.Checked Then
                    SettingData.PropertyType = enumPropertyType.EnumPropertyType_UserDefinedProperty
                Else
                    SettingData.PropertyType = enumPropertyType.EnumPropertyType_ConfigurationProperty
                End If
            End If

            If SettingData IsNot Nothing Then
                '属性種類 カスタムプロパティ
                If sender.Checked = True Then
                    SettingData.PropertyType = enumPropertyType.EnumPropertyType_UserDefinedProperty
                Else
                    SettingData.PropertyType = enumPropertyType.EnumPropertyType_ConfigurationProperty
                End If
            End If
            ' SelectedIndex still refers to the rows built for the previous type.
            ConfigSelIndex = ListB_3DModel.SelectedIndex
            ' The old rows were per configuration, so the row index is a ModelNames index. The
            ' loop moves to the first entry of the same path: with {p, p, q}, row 1 becomes 0.
            If SettingData.PropertyType = enumPropertyType.EnumPropertyType_UserDefinedProperty Then
                If ConfigSelIndex >= 0 Then
                    Modelname = ModelNames(ConfigSelIndex)
                    If ModelNames IsNot Nothing Then
                        For i As Integer = 0 To ModelNames.Length - 1
                            If ModelNames(i) = Modelname Then
                                ConfigSelIndex = i
                                Exit For
                            End If
                        Next
                    End If
                End If
            Else
                ' The old list showed each file once.
                ConfigSelIndex = ModelIndexOfRow(ConfigSelIndex, enumPropertyType.EnumPropertyType_UserDefinedProperty)
            End If

            ' Rebuilding the list sets SelectedIndex to 0, which raises SelectedIndexChanged and
            ' can load values once; the row of the same model is then selected again, and the
            ' load below reads that model by ConfigSelIndex, now an index into ModelNames.
            InsetListBox_3D(ModelNames, SettingData.PropertyType)
            If ConfigSelIndex >= 0 Then
                If SettingData.PropertyType = enumPropertyType.EnumPropertyType_UserDefinedProperty Then
                    ' The distinct-file row of that model: with {p, p, q} and index 0, IndexOf({p,
                    ' q}, p) is 0.
                    ListB_3DModel.SelectedIndex = Array.IndexOf(PressModelName(ModelNames), ModelNames(ConfigSelIndex))
                Else
                    ' Configuration rows line up with ModelNames, so the index is the row.
                    ListB_3DModel.SelectedIndex = ConfigSelIndex
                End If
            End If
            Model = swApp.ActiveDoc
            Arraytmp = GetPropName_Value(SettingData, PropNameSetting, swApp, Model, _
                                         ModelNames, ConfigNames, ModelDocs_3D, ConfigSelIndex, ErrorFlag)
            If ErrorFlag = False Then
                If Arraytmp IsNot Nothing Then
                    ListView1.Items.Clear()
                    For i As Integer = 0 To Arraytmp.Length - 1

                        Dim ary(1) As String
                        ary(0) = Arraytmp(i).Name
                        ary(1) = Arraytmp(i).Value
                        ListView1.Items.Add(New System.Windows.Forms.ListViewItem(ary))
                    Next
                End If
                ListView1.SelectedIndices.Clear()
                PictureBox2.Refresh()
            End If
        End If
    End Sub


#Region "イベント処理"

    Private Sub CreateQRCodeForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' The Alt key removes the preview's border.
        If e.KeyValue = Keys.Menu Then
            PictureBox2.BorderStyle = BorderStyle.None
        End If
    End Sub

    Private Sub CreateQRCodeForm_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyData = Keys.Escape Then
            e.Handled = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Setting the flag here makes handlers raised before Shown skip reading values.
    ''' </summary>
    Private Sub CreateQRCodeForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FormLoadFlag = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        ClickNum = 0
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        FormLoadFlag = False
        PictureBox2.Refresh()
        PictureBox2.Refresh()
    End Sub

    ''' <summary>
    ''' The text of the chosen label is looked up among the labels, and its position is stored. Text
    ''' that matches no label keeps the old separator, but the preview is still redrawn.
    ''' </summary>
    Private Sub CmbB_Separater_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbB_Separater.SelectedIndexChanged

        If SeparaterStrArray Is Nothing Then

        Else
            Dim index As Integer = Array.IndexOf(SeparaterStrArray, CmbB_Separater.Text)
            If index >= 0 Then
                SettingData.Separater = index
            End If
            FormLoadFlag = False
            PictureBox2.Refresh()
            PictureBox2.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Draws only once loading is done and some rows are listed; an empty list leaves the box
    ''' blank.
    ''' </summary>
    Private Sub PictureBox2_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox2.Paint
        Dim QRText As String = ""
        If FormLoadFlag = False Then
            If ListView1.Items.Count > 0 Then
                QRText = ListValuesText()
                ' The text is empty only when every value is empty and the separator adds nothing,
                ' e.g. a single row with a blank value. The message shows once while that holds,
                ' since closing it repaints the preview.
                If QRText = "" Then
                    If EmptyMessageShown = False Then
                        EmptyMessageShown = True
                        MessageBox.Show("設定プロパティ名が1つでその値が空のため、QRコードは表示できません。", "図面QRコード作成ツール")
                    End If
                    Exit Sub
                Else
                    EmptyMessageShown = False
                    QRCodeout(e, QRText, PictureBox2)
                End If
                ' The border is dropped once a code has been drawn.
                If FormLoadFlag = False Then
                    PictureBox2.BorderStyle = BorderStyle.None
                End If
            End If
        Else
            QRText = ""
        End If
        ' Clearing the flag after every paint means a paint during loading skips drawing only
        ' once.
        FormLoadFlag = False
    End Sub


    ''' <summary>The value column joined in list order with the chosen separator.</summary>
    Private Function ListValuesText() As String
        Dim QRText As String = ""
        For i As Integer = 0 To ListView1.Items.Count - 1
            If i = 0 Then
                QRText = ListView1.Items(i).SubItems(1).Text
            Else
                ' Every row after the first adds a separator even when its value is blank: "A",
                ' "", "C" with a comma give "A,,C".
                QRText = QRText & TranseSeparater(SettingData.Separater) & ListView1.Items(i).SubItems(1).Text

            End If
        Next
        Return QRText
    End Function

    ''' <summary>
    ''' The dialog's start, on Shown: the saved settings go into the controls, the drawing's
    ''' referenced models into the model list, then the values are listed and the preview drawn.
    ''' </summary>
    Private Sub CreateQRCodeForm_Shown(sender As Object, e As EventArgs)
        Dim Flag As Boolean

        ' Set so that the radio-button and list handlers raised while the controls are filled do
        ' not read values.
        FormLoadFlag = True
        PropNameSetting = QRCodeSettings(PropSettingPath, Flag)
        If Flag = True Then
            MessageBox.Show(PropSettingPath & "の読み込みに失敗しました。", "図面QRコード作成ツール")
            Me.Close()
            Exit Sub
        End If
        If System.IO.File.Exists(XMLFilePath) Then
            ' An unreadable file gives Nothing, so the defaults below also cover a corrupt file.
            SettingData = XMLDeserialze(Of SettingDataClass)(XMLFilePath)
        End If
        If SettingData Is Nothing Then
            SettingData = New SettingDataClass
            SettingData.CodeSize = 10
        End If

        ' The separator's handler clears FormLoadFlag, so it runs while the list is still empty.
        CmbB_Separater.Items.AddRange(SeparaterStrArray)
        CmbB_Separater.SelectedIndex = SettingData.Separater
        ' Set again, since the separator handler cleared it.
        FormLoadFlag = True
        NumericUpDown1.Value = SettingData.CodeSize
        If SettingData.PropertyType = enumPropertyType.EnumPropertyType_ConfigurationProperty Then
            RB_Config.Checked = True
        Else
            RB_CustumInfo.Checked = True
        End If
        ' Checking RB_Draw locks the model list and the type; with no models listed yet, its
        ' handler reads no values.
        If SettingData.PropertySource = enumPropertySource.EnumPropertySource_3DModel Then
            RB_3D.Checked = True
        Else
            RB_Draw.Checked = True
        End If

        ' Fills the three parallel arrays for the active document and shares two of them through
        ' G_ModelDocs_3D and G_ConfigNames.
        GetReferencedModels(swApp, swApp.ActiveDoc, ModelNames, ConfigNames, ModelDocs_3D)
        G_ModelDocs_3D = ModelDocs_3D
        G_ConfigNames = ConfigNames
        InsetListBox_3D(ModelNames, SettingData.PropertyType)
        ' Cleared first, because ListViewReset does nothing while the flag is set.
        FormLoadFlag = False
        ListViewReset()
    End Sub

    ''' <summary>
    ''' QRコード挿入: saves the settings, closes the dialog and opens the click prompt, which
    ''' inserts the code of the text the preview shows.
    ''' </summary>
    Private Sub Btn_Exec_Click(sender As Object, e As EventArgs)
        Dim QRText As String = ListValuesText()
        ' The same check as the preview, so nothing is inserted for empty text.
        If QRText = "" Then
            MessageBox.Show("設定プロパティ名が1つでその値が空のため、QRコードは表示できません。", "図面QRコード作成ツール")
            Exit Sub
        End If
        SettingData.CodeSize = NumericUpDown1.Value
        ' The choices are saved before closing, so the next dialog starts from them.
        XMLSerialize(XMLFilePath, SettingData)
        _QRCodeText = QRText
        Me.Close()

        ' Close does not end this method, so the insert form is still created. The form is kept in
        ' swAddin.frmObj1 and gets the text, size, scale, separator and ModelSelectIndex.
        Dim frm As New CreateQRCodeInsertForm(swApp, _QRCodeText, SettingData.CodeSize, _SheetScale, swAddin, SettingData.Separater, ModelSelectIndex)
        swAddin.frmObj1 = frm
        frm.TopMost = True
        frm.Show()
    End Sub

    ''' <summary>
    ''' Raised by user clicks and by InsetListBox_3D's selection. It rereads the values for the
    ''' selected row's model, mapping distinct-file rows to the first ModelNames entry with that
    ''' file name, and repaints.
    ''' </summary>
    Private Sub ListB_3DModel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListB_3DModel.SelectedIndexChanged
        Dim Model As SolidWorks.Interop.sldworks.ModelDoc2
        Dim Configname As String
        Dim Modelname As String
        Dim Conf() As String = Nothing

        Dim Arraytmp() As PropNameValClass
        Dim ErrorFlag As Boolean = False

        Dim SelectIndex As Integer
        If FormLoadFlag = False Then
            If sender.SelectedIndex >= 0 Then
                Model = swApp.ActiveDoc

                If SettingData.PropertyType = enumPropertyType.EnumPropertyType_ConfigurationProperty Then
                    Modelname = ModelNames(sender.SelectedIndex)
                    Configname = ConfigNames(sender.SelectedIndex)
                    SelectIndex = sender.SelectedIndex
                Else
                    Dim Item As String = ListB_3DModel.SelectedItem
                    For i As Integer = 0 To ModelNames.Length - 1
                        If Item = System.IO.Path.GetFileName(ModelNames(i)) Then
                            Modelname = ModelNames(i)
                            SelectIndex = i
                            Exit For
                        End If
                    Next
                    Configname = ""
                End If
                GetPropNames(Model, Configname, Conf)
                '参照先の値一覧を抜き出す
                If PropNameSetting.PropNames IsNot Nothing Then
                    Arraytmp = GetPropName_Value(SettingData, PropNameSetting, swApp, Model, _
                                ModelNames, ConfigNames, ModelDocs_3D, SelectIndex, ErrorFlag)

                    ' On a read error the old rows stay but the preview is redrawn.
                    If ErrorFlag = True Then
                        PictureBox2.Refresh()
                        Exit Sub
                    End If

                    If Arraytmp IsNot Nothing Then
                        ListView1.Items.Clear()

                        For i As Integer = 0 To Arraytmp.Length - 1

                            Dim ary(1) As String
                            ary(0) = Arraytmp(i).Name
                            ary(1) = Arraytmp(i).Value
                            ListView1.Items.Add(New System.Windows.Forms.ListViewItem(ary))
                        Next
                    End If
                End If
                PictureBox2.Refresh()
            End If
        End If
    End Sub
#End Region

End Class
