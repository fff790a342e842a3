' Waits for one click on the active drawing's sheet and places a QR code picture at that point.
' The constructor stores the text, the size and the other values it is given. Loading the form
' hooks the active view's mouse and the drawing and application notifications. The first mouse
' select draws the bitmap, inserts it and closes the form. Escape, or any close, open, new, save
' or save-as notification, also closes it, and closing drops all three event sources.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class CreateQRCodeInsertForm
    ''フィールド
    Dim swAddin As SwAddin
    Dim swApp As SldWorks
    Dim QRCodeText As String
    ''' <summary>
    ''' Edge length of the inserted picture in millimetres; it is divided by 1000 at insertion
    ''' because the SolidWorks API sizes sketch pictures in metres.
    ''' </summary>
    Dim CodeSize As Double
    Dim BMPFile As String
    Dim SheetScale As Double
    Dim Separater As Integer
    Dim ModelSelectIndex As Integer
    Dim swVer As Integer
    Dim bc1 As New DotNetBarcode
    ''' <summary>
    ''' With WithEvents, the Handles clauses below take effect once AttachSWEvents assigns these
    ''' fields, and they stop when DetachSWEvents sets them to Nothing.
    ''' </summary>
    Dim WithEvents swAppEvents As SldWorks
    Dim WithEvents swDrawEvents As DrawingDoc

    Private Sub Form_Ins_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ''エスケープボタンでフォームを閉じる
        If e.KeyData = Keys.Escape Then
            e.Handled = True
            Me.Close()
        End If
    End Sub

    Private Sub Form_Ins_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ''最大化・最小化の自重
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        ' The hooks are made on Load rather than in the constructor, so the form listens only once
        ' it is shown.
        AttachEventHandlers()
    End Sub

    ''新しいコンストラクタを作成
    Sub New(ByVal swApp As SldWorks, ByVal QRCodeText As String, ByVal CodeSize As Double, ByVal SheetScale As Double, ByVal swAddin As SwAddin, ByVal Separater As Integer, ByVal ModelSelectIndex As Integer)
        InitializeComponent()

        ''ローカル変数の初期化
        Me.swApp = swApp
        Me.QRCodeText = QRCodeText
        Me.CodeSize = CodeSize
        Me.SheetScale = SheetScale
        Me.swAddin = swAddin
        Me.Separater = Separater
        Me.ModelSelectIndex = ModelSelectIndex

    End Sub

    Public WithEvents msMouse As Mouse

    ''' <summary>
    ''' Each notification handler closes the prompt because the drawing it would insert into is
    ''' going away or changing; FormClosed then detaches the events, and the Integer returned is the
    ''' default 0.
    ''' </summary>
    Private Function Fc_DestroyNotify(ByVal DestroyType As Integer) As Integer Handles swDrawEvents.DestroyNotify2
        ''フォーム閉じる
        Me.Close()
    End Function

    Private Function Adoc_FileCloseNotify() As Integer Handles swAppEvents.FileCloseNotify
        ''フォーム閉じる
        Me.Close()
    End Function

    Private Function Fo_FileOpenPreNotify(ByVal Filename As String) As Integer Handles swAppEvents.FileOpenPreNotify
        ''フォーム閉じる
        Me.Close()
    End Function

    Private Function Fn_FileNewPreNotify(ByVal DocType As Integer, ByVal Templatename As String) As Integer Handles swAppEvents.FileNewPreNotify
        ''フォーム閉じる
        Me.Close()
    End Function

    Private Function Fs_FileSaveAsNotify2(ByVal Filename As String) As Integer Handles swDrawEvents.FileSaveAsNotify2
        ''フォーム閉じる
        Me.Close()
    End Function

    Private Function Fs_FileSaveNotify(ByVal Filename As String) As Integer Handles swDrawEvents.FileSaveNotify
        ''フォーム閉じる
        Me.Close()
    End Function

    Private Sub AttachEventHandlers()
        AttachSWEvents()
    End Sub

    ''' <summary>
    ''' Joins the mouse of the drawing's active view and the notifications of the drawing and the
    ''' application to their handlers above.
    ''' </summary>
    Private Sub AttachSWEvents()
        ' Putting ActiveDoc into a DrawingDoc field assumes the active document is a drawing, and
        ' the mouse is taken from that same document's active view.
        swDrawEvents = swApp.ActiveDoc
        msMouse = swDrawEvents.ActiveView.GetMouse()
        swAppEvents = swApp
    End Sub

    Private Sub DetachSWEvents() Handles Me.FormClosed
        msMouse = Nothing
        swDrawEvents = Nothing
        swAppEvents = Nothing
    End Sub

    ''' <summary>
    ''' The click on the sheet: the code of the text is drawn into an image file, inserted there as
    ''' a picture CodeSize mm square, and the prompt closes.
    ''' </summary>
    Private Function msMouse_MouseSelectNotify(ByVal Ix As Integer, ByVal Iy As Integer, ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Integer Handles msMouse.MouseSelectNotify
        Dim swModel As ModelDoc2 = swApp.ActiveDoc
        Dim swPicture As SketchPicture

        ' The temp file name is fixed, so each insertion overwrites the previous image.
        BMPFile = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "Pririmex_CreateQRCode.bmp")
        ' The 300 by 300 pixel canvas is cleared to white before the code is drawn; the size on
        ' the sheet is set later, apart from the pixel count.
        Using Bmp As New Bitmap(300, 300)
            Using g As Graphics = Graphics.FromImage(Bmp)
                g.Clear(Color.White)
                bc1.WriteBar(QRCodeText, 0, 0, Bmp.Width, Bmp.Height, g)
            End Using
            Bmp.Save(BMPFile, System.Drawing.Imaging.ImageFormat.Bmp)
        End Using

        ' If the insert returns Nothing, no size or origin is set and the form still closes. For
        ' example, CodeSize 20 becomes 0.02 by 0.02 m, with the origin at the clicked X and Y.
        swPicture = swModel.SketchManager.InsertSketchPicture2(BMPFile, True)
        If swPicture Is Nothing = False Then
            swPicture.SetSize(CodeSize / 1000, CodeSize / 1000, True)
            swPicture.SetOrigin(X, Y)
        End If
        ' Closing runs DetachSWEvents, so further clicks insert nothing.
        Me.Close()
    End Function

End Class
