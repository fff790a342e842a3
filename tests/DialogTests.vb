''' <summary>The dialogs behind the licence check, created as DrawQRCode creates them.</summary>
<Collection("UI")>
Public Class DialogTests
    ''' <summary>
    ''' xUnit builds a fresh instance for each test, so every test gets its own application and
    ''' add-in; the UI collection keeps these tests from running alongside the other UI tests.
    ''' </summary>
    Private ReadOnly App As SldWorks = NewApp()
    Private ReadOnly Addin As New SwAddin

    Private Function OpenMain() As CreateQRCodeForm
        ' Show runs inside Messages so that any message raised while the dialog loads is
        ' collected.
        Dim Dialog As New CreateQRCodeForm(App, Addin, 0)
        Messages(Sub() Dialog.Show())
        Return Dialog
    End Function

    <Fact>
    Public Sub MainDialogStart_ListsModelsValuesAndPreview_AndFollowsSourceTypeRowAndSeparator()
        Reset("DrawingNo", "Material", "Length")
        Dim Dialog As CreateQRCodeForm = OpenMain()
        ' Each model referenced by the drawing's views is listed once; the list stays disabled
        ' while the drawing's own properties are the source.
        Assert.Equal({"Part1.SLDPRT", "Asm1.SLDASM"}, Dialog.ListB_3DModel.Items.Cast(Of String)())
        Assert.False(Dialog.ListB_3DModel.Enabled)
        Assert.Equal({"DrawingNo=A-100", "Material=", "Length="}, Rows(Dialog.ListView1))
        ' Empty values keep their place in the joined text: "A-100", "" and "" joined with the
        ' default "," give "A-100,,".
        Assert.Equal("A-100,,", Preview(Dialog))
        Assert.Equal(BorderStyle.None, Dialog.PictureBox2.BorderStyle)

        Dialog.RB_3D.Checked = True
        ' With RB_3D the values come from the selected model, Part1, whose Material is SUS304.
        Assert.Equal({"DrawingNo=", "Material=SUS304", "Length="}, Rows(Dialog.ListView1))
        ' Switching the type keeps the selected model, and Asm1 has no configuration values.
        Dialog.ListB_3DModel.SelectedIndex = 1
        Dialog.RB_Config.Checked = True
        ' Configuration mode names each row "model(configuration)", and the index picked before
        ' the switch is kept.
        Assert.Equal("Asm1.SLDASM(Default)", Dialog.ListB_3DModel.SelectedItem)
        Assert.Equal({"DrawingNo=", "Material=", "Length="}, Rows(Dialog.ListView1))
        Dialog.RB_CustumInfo.Checked = True
        Assert.Equal("Asm1.SLDASM", Dialog.ListB_3DModel.SelectedItem)
        Assert.Equal({"DrawingNo=", "Material=SS400", "Length="}, Rows(Dialog.ListView1))
        Dialog.RB_Config.Checked = True
        ' Part1 appears once for each configuration, Default and Long, so index 1 is Part1 in
        ' Long, where Length is 200.
        Assert.Equal({"Part1.SLDPRT(Default)", "Part1.SLDPRT(Long)", "Asm1.SLDASM(Default)"}, Dialog.ListB_3DModel.Items.Cast(Of String)())
        Dialog.ListB_3DModel.SelectedIndex = 1
        Assert.Equal({"DrawingNo=", "Material=", "Length=200"}, Rows(Dialog.ListView1))
        Dialog.CmbB_Separater.SelectedIndex = 1
        ' Separator index 1 is ";": "", "" and "200" joined with it give ";;200".
        Assert.Equal(";;200", Preview(Dialog))
        Dialog.Close()
    End Sub

    <Fact>
    Public Sub MainDialogStart_OneEmptyValue_ShowsMessageAndNoCode()
        Reset("Nothing")
        Dim Dialog As New CreateQRCodeForm(App, Addin, 0)
        ' Under Mono every modal close repaints the preview; the message still shows once. A
        ' second one hides the preview, which ends the run of them.
        Dim Count As Integer = 0
        Dim Shown As List(Of String) = Messages(Sub() Dialog.Show(),
                                                Sub()
                                                    Count += 1
                                                    Dialog.PictureBox2.Visible = (Count < 2)
                                                End Sub)
        ' A single chosen name whose value is empty gives the message once and no code.
        Assert.Equal({"設定プロパティ名が1つでその値が空のため、QRコードは表示できません。"}, Shown)
        Assert.Equal({"Nothing="}, Rows(Dialog.ListView1))
        ' FixedSingle marks the preview with no code, against None when a code is shown.
        Assert.Equal(BorderStyle.FixedSingle, Dialog.PictureBox2.BorderStyle)
        Dialog.Close()
    End Sub

    <Fact>
    Public Sub MainDialogStart_ModelNotLoaded_ReportsDetachedDrawing()
        Reset("DrawingNo", "Material")
        ' The new view references a model never added to the application, so OpenDoc6 cannot find
        ' it.
        CType(App.ActiveDoc, DrawingDoc).CreateDrawViewFromModelView3("/models/Missing.SLDPRT", "*Front", 0, 0, 0)
        Dim Dialog As CreateQRCodeForm = OpenMain()
        Dialog.RB_3D.Checked = True
        Dim Shown As List(Of String) = Messages(Sub() Dialog.ListB_3DModel.SelectedIndex = 2)
        ' New models are listed after the existing ones by file name alone.
        Assert.Equal({"Part1.SLDPRT", "Asm1.SLDASM", "Missing.SLDPRT"}, Dialog.ListB_3DModel.Items.Cast(Of String)())
        ' A view whose model cannot be opened is reported as a detached drawing.
        Assert.Equal({"デタッチドローイングでは実行できません。"}, Shown)
        Dialog.Close()
    End Sub

    <Fact>
    Public Sub PropertyDialog_AddsMovesAndSaves_AndMainDialogReloads()
        Reset("DrawingNo")
        Dim Dialog As CreateQRCodeForm = OpenMain()
        Dim Available() As String = Nothing
        Dim Chosen() As String = Nothing
        WhenShown(Of CreateQRCodePorpertyForm)(
            Sub(f)
                Available = f.ListA_InsertProps.Items.Cast(Of String)().ToArray()
                Chosen = f.ListB_InsertProps.Items.Cast(Of String)().ToArray()
                f.ListA_InsertProps.SelectedItem = "Material"
                f.Btn_Inset.PerformClick()
                f.ListA_InsertProps.SelectedItem = "Length"
                f.Btn_Inset.PerformClick()
                f.ListB_InsertProps.SelectedIndex = 2
                f.Btn_Up.PerformClick()
                f.Btn_Apply.PerformClick()
            End Sub)
        Messages(Sub() Dialog.Btn_Settings.PerformClick())

        ' Names are gathered from every model, and those differing only in case, Material and
        ' MATERIAL, are both offered.
        Assert.Equal({"DrawingNo", "Rev", "Material", "Length", "MATERIAL"}, Available)
        Assert.Equal({"DrawingNo"}, Chosen)
        ' Apply writes one "PropertyName=" line for each chosen name, in the order shown in the
        ' list.
        Assert.Equal({"PropertyName=DrawingNo", "PropertyName=Length", "PropertyName=Material"}, File.ReadAllLines(PropSettingPath))
        ' After Apply the main dialog reloads its rows in the saved order.
        Assert.Equal({"DrawingNo=A-100", "Length=", "Material="}, Rows(Dialog.ListView1))

        ' The reload reads the model of the selected row: Asm1, listed once for a file.
        Dialog.RB_3D.Checked = True
        Dialog.ListB_3DModel.SelectedIndex = 1
        WhenShown(Of CreateQRCodePorpertyForm)(Sub(f) f.Btn_Close.PerformClick())
        Messages(Sub() Dialog.Btn_Settings.PerformClick())
        ' The reload keeps the selected model, so Material now comes from Asm1 as SS400.
        Assert.Equal({"DrawingNo=", "Length=", "Material=SS400"}, Rows(Dialog.ListView1))
        Dialog.Close()
    End Sub

    <Fact>
    Public Sub PropertyDialog_RefusesANameChosenInAnyCase_AndCancelKeepsSettings()
        Reset("DrawingNo")
        Dim Dialog As CreateQRCodeForm = OpenMain()
        Dim Chosen() As String = Nothing
        Dim Shown As List(Of String) = Nothing
        WhenShown(Of CreateQRCodePorpertyForm)(
            Sub(f)
                f.ListA_InsertProps.SelectedItem = "Material"
                f.Btn_Inset.PerformClick()
                f.ListA_InsertProps.SelectedItem = "MATERIAL"
                Shown = Messages(Sub() f.Btn_Inset.PerformClick())
                Chosen = f.ListB_InsertProps.Items.Cast(Of String)().ToArray()
                f.Btn_Close.PerformClick()
            End Sub)
        Messages(Sub() Dialog.Btn_Settings.PerformClick())

        ' Material and MATERIAL count as the same name, so the second is refused.
        Assert.Equal({"同じプロパティ名は設定できません。"}, Shown)
        Assert.Equal({"DrawingNo", "Material"}, Chosen)
        ' Close discards the unsaved choice: the settings file and the rows keep DrawingNo alone.
        Assert.Equal({"PropertyName=DrawingNo"}, File.ReadAllLines(PropSettingPath))
        Assert.Equal({"DrawingNo=A-100"}, Rows(Dialog.ListView1))
        Dialog.Close()
    End Sub

    <Fact>
    Public Sub Insert_ClickOnSheet_InsertsCodeOfJoinedValues_AndNextOpeningRestoresSettings()
        Reset("DrawingNo", "Rev")
        Dim Dialog As CreateQRCodeForm = OpenMain()
        ' The size 20 comes out as a picture 0.02 m square, and index 1 joins the values with ";".
        Dialog.NumericUpDown1.Value = 20
        Dialog.CmbB_Separater.SelectedIndex = 1
        Messages(Sub() Dialog.Btn_Exec.PerformClick())
        Assert.True(Dialog.IsDisposed)
        ' Exec closes the dialog and keeps the joined text, DrawingNo A-100 and Rev 2, for the
        ' insert prompt it leaves open.
        Assert.Equal("A-100;2", Dialog.QRCodeText)
        Dim Prompt As Form = Addin.frmObj1
        Assert.IsType(Of CreateQRCodeInsertForm)(Prompt)
        Assert.True(Prompt.Visible)

        Dim Drw As DrawingDoc = App.ActiveDoc
        ' The click point 0.1, 0.05 in metres becomes the picture's origin, and the click closes
        ' the prompt.
        Messages(Sub() CType(Drw.ActiveView, ModelView).GetMouse().Click(0.1, 0.05))
        Assert.True(Prompt.IsDisposed)
        Dim Picture As SketchPicture = Assert.Single(Drw.SketchManager.Pictures)
        Dim X, Y, Width, Height As Double
        Picture.GetOrigin(X, Y)
        Picture.GetSize(Width, Height)
        Assert.Equal({0.1, 0.05, 0.02, 0.02}, {X, Y, Width, Height})
        ' Decoding the inserted image gives back the same joined text.
        Assert.Equal("A-100;2", Decode(Picture.Picture))

        Dim Again As CreateQRCodeForm = OpenMain()
        ' The size and the separator chosen at the last Exec are restored on the next opening.
        Assert.Equal(20D, Again.NumericUpDown1.Value)
        Assert.Equal(1, Again.CmbB_Separater.SelectedIndex)
        Again.Close()
    End Sub

    <Fact>
    Public Sub Insert_EscapeOrAnotherDocument_ClosesPromptWithoutInserting()
        Reset("DrawingNo")
        Dim Drw As DrawingDoc = App.ActiveDoc
        Dim Mouse As Mouse = CType(Drw.ActiveView, ModelView).GetMouse()
        Dim Errors, Warnings As Integer

        Messages(Sub() OpenMain().Btn_Exec.PerformClick())
        Dim Prompt As Form = Addin.frmObj1
        ' OnKeyDown is protected, so Escape is sent by reflection.
        Prompt.GetType().GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Prompt, {New KeyEventArgs(Keys.Escape)})
        ' A click after Escape finds the prompt already closed and inserts nothing.
        Messages(Sub() Mouse.Click(0.1, 0.05))
        Assert.True(Prompt.IsDisposed)

        Messages(Sub() OpenMain().Btn_Exec.PerformClick())
        Prompt = Addin.frmObj1
        Messages(Sub() App.OpenDoc6("/drawings/Drawing2.SLDDRW", 3, 1, "", Errors, Warnings))
        Assert.True(Prompt.IsDisposed)
        Messages(Sub() Mouse.Click(0.1, 0.05))
        ' Neither click inserted a picture.
        Assert.Empty(Drw.SketchManager.Pictures)
    End Sub

    <Fact>
    Public Sub Insert_NoValues_ShowsMessageAndKeepsDialogOpen()
        Reset()
        Dim Dialog As CreateQRCodeForm = OpenMain()
        ' With no property names there is nothing to encode, so Exec only shows the message.
        Dim Shown As List(Of String) = Messages(Sub() Dialog.Btn_Exec.PerformClick())
        Assert.Equal({"設定プロパティ名が1つでその値が空のため、QRコードは表示できません。"}, Shown)
        Assert.False(Dialog.IsDisposed)
        Assert.Null(Addin.frmObj1)
        ' No prompt is opened and no XML file is written.
        Assert.False(File.Exists(XMLPath))
        Dialog.Close()
    End Sub
End Class
