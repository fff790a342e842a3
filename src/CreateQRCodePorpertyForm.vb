' Lets the user choose, in order, which property names go into the QR code, and saves that choice.
' The left list holds the names found in the active document and in each model of the global 3D
' model list. The right list holds the chosen names and is seeded from the setting passed in.
' Insert, delete, up and down edit the right list. Apply writes one PropertyName= line per entry
' to the settings file, builds a new setting from the right list and closes the form; the Settings
' property exposes that setting.
Imports SolidWorks.Interop.sldworks

Partial Public Class CreateQRCodePorpertyForm

    ''フィールド
    Dim ModelNameIndex As Integer
    ''' <summary>
    ''' This holds the setting passed in until Apply replaces it with a new instance, so Settings
    ''' reflects the right list only after Apply has run.
    ''' </summary>
    Dim PropNameSetting As PropNameSettingClass
    Dim swApp As SldWorks

    ''新しいコンストラクタを作成
    Sub New(ByVal swApp As SldWorks, ByVal PropNameSetting As PropNameSettingClass)
        InitializeComponent()

        ''ローカル変数の初期化
        Me.swApp = swApp
        Me.PropNameSetting = PropNameSetting
    End Sub

    ''' <summary>
    ''' Lists the names that can be chosen, from the drawing and from each referenced model's file
    ''' and configuration, without repeats, and the names already chosen, in their order.
    ''' </summary>
    Private Sub CreateQRCodePorpertyForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' AllPropNames starts as Nothing, so AddPropNames takes the first non-empty array of names
        ' as it is.
        Dim AllPropNames() As String = Nothing
        Dim PropValues() As String = Nothing

        AddPropNames(AllPropNames, GetPropNames(swApp.ActiveDoc, "", PropValues))
        If G_ModelDocs_3D Is Nothing = False Then
            For i As Integer = 0 To G_ModelDocs_3D.Length - 1
                If G_ModelDocs_3D(i) Is Nothing = False Then
                    AddPropNames(AllPropNames, GetPropNames(G_ModelDocs_3D(i), "", PropValues))
                    ' Each model is read twice, once with an empty configuration name and once
                    ' with G_ConfigNames(i), so that array has to line up index for index with
                    ' G_ModelDocs_3D.
                    AddPropNames(AllPropNames, GetPropNames(G_ModelDocs_3D(i), G_ConfigNames(i), PropValues))
                End If
            Next
        End If
        If AllPropNames Is Nothing = False Then
            ListA_InsertProps.Items.AddRange(AllPropNames)
        End If
        If PropNameSetting Is Nothing = False AndAlso PropNameSetting.PropNames Is Nothing = False Then
            ListB_InsertProps.Items.AddRange(PropNameSetting.PropNames)
        End If
    End Sub

    Private Sub Btn_Up_Click(sender As Object, e As EventArgs) Handles Btn_Up.Click
        Dim listIndex As Integer
        ' SelectedIndex is -1 when nothing is selected, and the test for above 0 also leaves the
        ' top entry in place.
        listIndex = ListB_InsertProps.SelectedIndex
        If listIndex > 0 Then
            ' The list is copied, cleared and refilled with entries i-1 and i swapped. For
            ' example, with A,B,C and C selected (index 2), i=1 adds C and i=2 adds B, giving
            ' A,C,B, and the selection moves to index 1.
            Dim listAll(ListB_InsertProps.Items.Count - 1) As String
            For i As Integer = 0 To listAll.Length - 1 Step 1
                listAll(i) = ListB_InsertProps.Items(i)
            Next
            ListB_InsertProps.Items.Clear()
            For i As Integer = 0 To listAll.Length - 1 Step 1
                If listIndex = i + 1 Then
                    ListB_InsertProps.Items.Add(listAll(listIndex))
                ElseIf listIndex = i Then
                    ListB_InsertProps.Items.Add(listAll(i - 1))
                Else
                    ListB_InsertProps.Items.Add(listAll(i))
                End If
            Next
            ListB_InsertProps.SelectedIndex = listIndex - 1
        End If
    End Sub

    Private Sub Btn_Down_Click(sender As Object, e As EventArgs) Handles Btn_Down.Click
        Dim listIndex As Integer = 0
        listIndex = ListB_InsertProps.SelectedIndex
        ' The bounds leave out both no selection and the last entry. For example, with A,B,C and
        ' index 0 selected, i=0 adds B and i=1 adds A, giving B,A,C, and the selection moves to 1.
        If listIndex >= 0 And listIndex <= ListB_InsertProps.Items.Count - 2 Then
            Dim listAll(ListB_InsertProps.Items.Count - 1) As String
            For i As Integer = 0 To listAll.Length - 1 Step 1
                listAll(i) = ListB_InsertProps.Items(i)
            Next
            ListB_InsertProps.Items.Clear()
            For i As Integer = 0 To listAll.Length - 1 Step 1
                If listIndex = i Then
                    ListB_InsertProps.Items.Add(listAll(listIndex + 1))
                ElseIf listIndex = i - 1 Then
                    ListB_InsertProps.Items.Add(listAll(i - 1))
                Else
                    ListB_InsertProps.Items.Add(listAll(i))
                End If
            Next
            ListB_InsertProps.SelectedIndex = listIndex + 1
        End If
    End Sub

    Private Sub Btn_Apply_Click(sender As Object, e As EventArgs) Handles Btn_Apply.Click

        ' PropSettingPath is read here; its folder is created first, because the StreamWriter does
        ' not create missing folders.
        Dim FolderName As String = System.IO.Path.GetDirectoryName(PropSettingPath)
        Dim sw As System.IO.StreamWriter
        Dim propNames() As String = Nothing
        If Not System.IO.Directory.Exists(FolderName) Then
            Try
                System.IO.Directory.CreateDirectory(FolderName)
            Catch ex As Exception
                MessageBox.Show("設定ファイル格納フォルダを作成できませんでした。(" + FolderName + ")", "図面QRコード作成ツール")
                Exit Sub
            End Try
        End If

        Try
            ''StreamWriterを作成
            Try
                ' Passing False overwrites the file on every Apply rather than appending to it.
                sw = New System.IO.StreamWriter(PropSettingPath, False, System.Text.Encoding.UTF8)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "図面QRコード作成ツール")
                Me.Close()
                Exit Sub
            End Try
            ' If the right list is empty, PropNames is not set here and the file is left empty.
            PropNameSetting = New PropNameSettingClass
            If ListB_InsertProps.Items.Count > 0 Then
                For i As Integer = 0 To ListB_InsertProps.Items.Count - 1 Step 1
                    sw.WriteLine("PropertyName=" & ListB_InsertProps.Items(i))
                    ' The array grows by one slot per entry, so it ends with the same length and
                    ' order as the right list.
                    ReDim Preserve propNames(i)
                    propNames(i) = ListB_InsertProps.Items(i)
                Next
                PropNameSetting.PropNames = propNames
            End If
            ''閉じる
            sw.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "図面QRコード作成ツール")
            Me.Close()
            Exit Sub
        Finally
            ' Finally runs even after the Exit Sub in Catch, so the form closes whether or not the
            ' write succeeded.
            Me.Close()
        End Try
        Me.Btn_Apply.Enabled = False
    End Sub

    Private Sub Btn_Close_Click(sender As Object, e As EventArgs) Handles Btn_Close.Click
        Me.Close()
    End Sub

    Private Sub Btn_Delete_Click(sender As Object, e As EventArgs) Handles Btn_Delete.Click
        Dim listIndex As Integer
        listIndex = ListB_InsertProps.SelectedIndex
        Dim removeItem As String
        If listIndex >= 0 Then
            removeItem = ListB_InsertProps.Items(listIndex)
            ' Removing by value takes out the first entry equal to the selected text.
            ListB_InsertProps.Items.Remove(removeItem)
        End If
        Me.Btn_Apply.Enabled = True
    End Sub

    Private Sub Btn_Inset_Click(sender As Object, e As EventArgs) Handles Btn_Inset.Click

        Dim ItemList() As String = Nothing
        ' A lower-cased copy makes the duplicate check ignore case, so "Material" is refused when
        ' "material" is already chosen.
        If ListB_InsertProps.Items.Count > 0 Then
            ReDim ItemList(ListB_InsertProps.Items.Count - 1)
            For i As Integer = 0 To ListB_InsertProps.Items.Count - 1 Step 1
                Dim c As String = ListB_InsertProps.Items(i)
                ItemList(i) = c.ToLower
            Next
        End If

        Dim listIndex As Integer
        listIndex = ListA_InsertProps.SelectedIndex
        If listIndex >= 0 Then
            Dim addItem As String = ListA_InsertProps.Items(listIndex)
            If Not ItemList Is Nothing Then
                If Array.IndexOf(ItemList, addItem.ToLower) < 0 Then
                    ListB_InsertProps.Items.Add(addItem)
                Else
                    MessageBox.Show("同じプロパティ名は設定できません。", "図面QRコード作成ツール")
                End If
            Else
                ListB_InsertProps.Items.Add(addItem)
                Me.Btn_Apply.Enabled = True
            End If
        End If
        Me.Btn_Apply.Enabled = True
    End Sub


    Public ReadOnly Property Settings As PropNameSettingClass
        Get
            Return PropNameSetting
        End Get
    End Property

    ''' <summary>
    ''' Appends the incoming names that are not yet present, compared with case, and grows the ByRef
    ''' array one slot per new name. When the target is Nothing, it takes the incoming array itself,
    ''' and repeats inside that first array are kept. For example, {"A","B"} plus {"B","C"} finds B
    ''' and adds C at index 2, giving {"A","B","C"}.
    ''' </summary>
    Public Sub AddPropNames(ByRef AllPropNames() As String, ByVal PropNames_User() As String)
        If Not PropNames_User Is Nothing Then
            If Not AllPropNames Is Nothing Then
                ' NewSize tracks the last used index; the ReDim Preserve to the same size keeps
                ' the contents unchanged.
                Dim NewSize As Integer = AllPropNames.Length - 1
                ReDim Preserve AllPropNames(NewSize)
                For i As Integer = 0 To PropNames_User.Length - 1 Step 1
                    ''AllPropNamesの中に存在しない場合、追加する
                    If Array.IndexOf(AllPropNames, PropNames_User(i)) < 0 Then
                        NewSize += 1
                        ReDim Preserve AllPropNames(NewSize)
                        AllPropNames(NewSize) = PropNames_User(i)
                    End If
                Next
            Else
                AllPropNames = PropNames_User
            End If
        End If
    End Sub

End Class
