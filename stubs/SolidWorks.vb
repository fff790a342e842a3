' Stand-in for the SolidWorks API (SolidWorks.Interop.sldworks, .swconst, .swpublished and
' SolidWorksTools), which only SolidWorks on Windows provides. It is not SolidWorks: it keeps
' documents, custom properties, configurations, drawing views, menus and inserted pictures in
' memory, with the members the add-in calls, named and ordered as the real API has them, and a
' few of its own (marked "Stand-in") for a caller to set a document up and to play the user.
' It has no UI of its own. Visual Basic cannot declare an event whose delegate returns a value,
' so these events are Subs; the add-in's handlers, which return Integer, join them as relaxed
' delegates.

Namespace SolidWorks.Interop.swconst
    Public Enum swDocumentTypes_e
        swDocNONE = 0
        swDocPART = 1
        swDocASSEMBLY = 2
        swDocDRAWING = 3
    End Enum

    Public Enum swCustomInfoType_e
        swCustomInfoUnknown = 0
        swCustomInfoText = 30
    End Enum

    Public Enum swCustomInfoGetResult_e
        swCustomInfoGetResult_CachedValue = 0
        swCustomInfoGetResult_NotPresent = 1
        swCustomInfoGetResult_ResolvedValue = 2
    End Enum

    Public Enum swOpenDocOptions_e
        swOpenDocOptions_Silent = 1
    End Enum

    Public Enum swFileLoadError_e
        swFileNotFoundError = 2
    End Enum
End Namespace

Namespace SolidWorks.Interop.swpublished
    Public Interface SwAddin
        Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean
        Function DisconnectFromSW() As Boolean
    End Interface
End Namespace

Namespace SolidWorksTools
    <AttributeUsage(AttributeTargets.Class)>
    Public Class SwAddinAttribute
        Inherits Attribute
        Public Property Description As String
        Public Property Title As String
        Public Property LoadAtStartup As Boolean
    End Class
End Namespace

Namespace SolidWorks.Interop.sldworks
    Public Class SldWorks
        Private ReadOnly Revision As String
        Private ReadOnly Documents As New List(Of ModelDoc2)
        Private ReadOnly MenuFrame As New Frame

        Public Event FileOpenPreNotify(ByVal FileName As String)
        Public Event FileNewPreNotify(ByVal DocType As Integer, ByVal TemplateName As String)
        Public Event FileCloseNotify(ByVal FileName As String, ByVal reason As Integer)

        ''' <summary>Stand-in: an application that reports this revision, e.g. "32.0.0".</summary>
        Public Sub New(ByVal RevisionNumber As String)
            Revision = RevisionNumber
        End Sub

        ''' <summary>Set by a caller as the user does by bringing a document's window to the front.</summary>
        Public Property ActiveDoc As Object

        Public Function RevisionNumber() As String
            Return Revision
        End Function

        ''' <summary>
        ''' Callbacks are not registered here: this only reports whether an object was given, and
        ''' ModuleHandle and Cookie are ignored, so nothing in this stub ever calls the add-in's
        ''' menu methods, unlike SolidWorks, which calls the methods named at AddMenuItem on that
        ''' object.
        ''' </summary>
        Public Function SetAddinCallbackInfo(ByVal ModuleHandle As Integer, ByVal AddinCallbacks As Object, ByVal Cookie As Integer) As Boolean
            Return AddinCallbacks IsNot Nothing
        End Function

        ''' <summary>
        ''' Position, the callback and enable-method names, the hint and the bitmap are all ignored
        ''' (AddMenuItem4 does the same): the item is appended and its list index returned, unlike
        ''' SolidWorks, which places the item at Position and calls the named methods.
        ''' </summary>
        Public Function AddMenuItem3(ByVal DocumentType As Integer, ByVal Cookie As Integer, ByVal MenuItem As String, ByVal Position As Integer,
                                     ByVal MenuCallback As String, ByVal MenuEnableMethod As String, ByVal HintString As String, ByVal BitmapFilePath As String) As Integer
            Return MenuFrame.Add(DocumentType, MenuItem)
        End Function

        Public Function AddMenuItem4(ByVal DocumentType As Integer, ByVal Cookie As Integer, ByVal MenuItem As String, ByVal Position As Integer,
                                     ByVal MenuCallback As String, ByVal MenuEnableMethod As String, ByVal HintString As String, ByVal BitmapFilePath As String) As Integer
            Return MenuFrame.Add(DocumentType, MenuItem)
        End Function

        Public Function Frame() As Object
            Return MenuFrame
        End Function

        Public Function RemoveMenu(ByVal DocType As Integer, ByVal MenuItemString As String, ByVal CallbackFcnAndModule As String) As Boolean
            Return MenuFrame.Remove(DocType, MenuItemString)
        End Function

        ''' <summary>Stand-in: a document open in this session; a drawing for a .SLDDRW path.</summary>
        Public Function AddDocument(ByVal PathName As String) As ModelDoc2
            Dim Doc As ModelDoc2 = If(PathName.ToUpper().EndsWith(".SLDDRW"), New DrawingDoc(PathName), New ModelDoc2(PathName))
            Documents.Add(Doc)
            Return Doc
        End Function

        ''' <summary>
        ''' Returns the open document of that path. Any other path is announced with
        ''' FileOpenPreNotify and then not found, since there are no files behind this stand-in.
        ''' </summary>
        Public Function OpenDoc6(ByVal FileName As String, ByVal Type As Integer, ByVal Options As Integer, ByVal Configuration As String,
                                 ByRef Errors As Integer, ByRef Warnings As Integer) As ModelDoc2
            ' No file is ever read: a path not given to AddDocument comes back Nothing with
            ' swFileNotFoundError even where the file exists, and Type, Options and Configuration
            ' are ignored, unlike SolidWorks, which opens the file from disk.
            Dim Doc As ModelDoc2 = Documents.Find(Function(d) String.Equals(d.GetPathName(), FileName, StringComparison.OrdinalIgnoreCase))
            Errors = 0
            Warnings = 0
            If Doc Is Nothing Then
                RaiseEvent FileOpenPreNotify(FileName)
                Errors = swconst.swFileLoadError_e.swFileNotFoundError
            End If
            Return Doc
        End Function
    End Class

    Public Class Frame
        Private ReadOnly Items As New List(Of KeyValuePair(Of Integer, String))

        Friend Function Add(ByVal DocType As Integer, ByVal MenuItem As String) As Integer
            Items.Add(New KeyValuePair(Of Integer, String)(DocType, MenuItem))
            Return Items.Count - 1
        End Function

        Friend Function Remove(ByVal DocType As Integer, ByVal MenuItem As String) As Boolean
            Return Items.Remove(New KeyValuePair(Of Integer, String)(DocType, MenuItem))
        End Function

        Public Function GetSubMenuCount(ByVal DocType As Integer, ByVal FullMenuName As String) As Integer
            Return SubMenus(DocType, FullMenuName).Count
        End Function

        Public Function GetSubMenus(ByVal DocType As Integer, ByVal FullMenuName As String) As Object
            Return SubMenus(DocType, FullMenuName).ToArray()
        End Function

        ' "Item@Menu" names an item of Menu; "@Menu" is the menu itself.
        Private Function SubMenus(ByVal DocType As Integer, ByVal FullMenuName As String) As List(Of String)
            Dim Names As New List(Of String)
            For Each Item In Items
                Dim Parts() As String = Item.Value.Split("@"c)
                If Item.Key = DocType AndAlso Parts.Length = 2 AndAlso Parts(0) <> "" AndAlso Parts(1) = FullMenuName Then
                    Names.Add(Parts(0))
                End If
            Next
            Return Names
        End Function
    End Class

    Public Class ModelDoc2
        Private ReadOnly PathName As String
        Friend ReadOnly Managers As New Dictionary(Of String, CustomPropertyManager)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal PathName As String)
            Me.PathName = PathName
            Managers("") = New CustomPropertyManager(Nothing)
            Extension = New ModelDocExtension(Me)
        End Sub

        Public ReadOnly Property Extension As ModelDocExtension
        Public ReadOnly Property SketchManager As New SketchManager
        Public ReadOnly Property ActiveView As Object = New ModelView

        Public Function GetPathName() As String
            Return PathName
        End Function

        Public Function AddConfiguration3(ByVal Name As String, ByVal Comment As String, ByVal AlternateName As String, ByVal Options As Integer) As Configuration
            Managers(Name) = New CustomPropertyManager(Managers(""))
            Return New Configuration(Name)
        End Function
    End Class

    Public Class Configuration
        Friend Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub

        Public ReadOnly Property Name As String
    End Class

    Public Class DrawingDoc
        Inherits ModelDoc2

        Private ReadOnly SheetView As New View("")

        Public Event DestroyNotify2(ByVal DestroyType As Integer)
        Public Event FileSaveNotify(ByVal FileName As String)
        Public Event FileSaveAsNotify2(ByVal FileName As String)

        Friend Sub New(ByVal PathName As String)
            MyBase.New(PathName)
        End Sub

        ''' <summary>The first view is the sheet; the model views follow it.</summary>
        Public Function GetFirstView() As Object
            Return SheetView
        End Function

        Public Function CreateDrawViewFromModelView3(ByVal ModelName As String, ByVal ViewName As String, ByVal LocX As Double, ByVal LocY As Double, ByVal LocZ As Double) As View
            ' ViewName and the location are ignored and the model is never opened, so a view is
            ' appended for any name, even a missing file, unlike SolidWorks, which loads the model
            ' and places the view at LocX, LocY.
            Dim Last As View = SheetView
            While Last.NextView IsNot Nothing
                Last = Last.NextView
            End While
            Last.NextView = New View(ModelName)
            Return Last.NextView
        End Function
    End Class

    Public Class View
        Private ReadOnly ModelName As String
        Friend NextView As View

        Friend Sub New(ByVal ModelName As String)
            Me.ModelName = ModelName
        End Sub

        Public Property ReferencedConfiguration As String = "Default"

        Public Function GetReferencedModelName() As String
            Return ModelName
        End Function

        Public Function GetNextView() As Object
            Return NextView
        End Function
    End Class

    Public Class ModelDocExtension
        Private ReadOnly Doc As ModelDoc2

        Friend Sub New(ByVal Doc As ModelDoc2)
            Me.Doc = Doc
        End Sub

        ''' <summary>"" gives the file-level properties; an unknown configuration gives Nothing.</summary>
        Public ReadOnly Property CustomPropertyManager(ByVal ConfigName As String) As CustomPropertyManager
            Get
                Dim Manager As CustomPropertyManager = Nothing
                Doc.Managers.TryGetValue(ConfigName, Manager)
                Return Manager
            End Get
        End Property
    End Class

    Public Class CustomPropertyManager
        Private ReadOnly FileLevel As CustomPropertyManager
        Private ReadOnly Names As New List(Of String)
        Private ReadOnly Values As New List(Of String)

        Friend Sub New(ByVal FileLevel As CustomPropertyManager)
            Me.FileLevel = If(FileLevel, Me)
        End Sub

        ''' <summary>
        ''' FieldType is ignored and every value is kept as text, which is why GetAll3 reports each
        ''' type as swCustomInfoText.
        ''' </summary>
        Public Function Add3(ByVal FieldName As String, ByVal FieldType As Integer, ByVal FieldValue As String, ByVal OverwriteExisting As Integer) As Integer
            Dim Index As Integer = IndexOf(FieldName)
            If Index < 0 Then
                Names.Add(FieldName)
                Values.Add(FieldValue)
            ElseIf OverwriteExisting <> 0 Then
                Values(Index) = FieldValue
            Else
                Return 1
            End If
            Return 0
        End Function

        Public Function GetAll3(ByRef PropNames As Object, ByRef PropTypes As Object, ByRef PropValues As Object, ByRef Resolved As Object, ByRef PropLink As Object) As Integer
            If Names.Count = 0 Then
                Return 0
            End If
            Dim Types(Names.Count - 1) As swconst.swCustomInfoType_e
            Dim Results(Names.Count - 1) As swconst.swCustomInfoGetResult_e
            Dim Links(Names.Count - 1) As Integer
            For i As Integer = 0 To Names.Count - 1
                Types(i) = swconst.swCustomInfoType_e.swCustomInfoText
                Results(i) = swconst.swCustomInfoGetResult_e.swCustomInfoGetResult_ResolvedValue
            Next
            PropNames = Names.ToArray()
            PropTypes = Types
            PropValues = Values.Select(Function(v) Evaluate(v)).ToArray()
            Resolved = Results
            PropLink = Links
            Return Names.Count
        End Function

        ''' <summary>ValOut is the value as typed; ResolvedValOut evaluates $PRP:"Name" from the file-level properties.</summary>
        Public Function Get6(ByVal FieldName As String, ByVal UseCached As Boolean, ByRef ValOut As String, ByRef ResolvedValOut As String,
                             ByRef WasResolved As Boolean, ByRef LinkToProperty As Boolean) As Integer
            Dim Index As Integer = IndexOf(FieldName)
            LinkToProperty = False
            If Index < 0 Then
                ValOut = ""
                ResolvedValOut = ""
                WasResolved = False
                Return swconst.swCustomInfoGetResult_e.swCustomInfoGetResult_NotPresent
            End If
            ValOut = Values(Index)
            ResolvedValOut = Evaluate(ValOut)
            WasResolved = True
            Return swconst.swCustomInfoGetResult_e.swCustomInfoGetResult_ResolvedValue
        End Function

        Private Function IndexOf(ByVal FieldName As String) As Integer
            Return Names.FindIndex(Function(n) String.Equals(n, FieldName, StringComparison.OrdinalIgnoreCase))
        End Function

        Private Function Evaluate(ByVal Value As String) As String
            ' Only a value that is wholly one $PRP:"Name" reference is resolved: $PRP:"Rev" has
            ' length 11, and Substring(6, 4) gives Rev. Any other expression comes back as typed,
            ' unlike SolidWorks, which also resolves links such as SW- properties.
            If Value.StartsWith("$PRP:""") AndAlso Value.EndsWith("""") AndAlso Value.Length > 7 Then
                Dim Index As Integer = FileLevel.IndexOf(Value.Substring(6, Value.Length - 7))
                Return If(Index < 0, "", FileLevel.Values(Index))
            End If
            Return Value
        End Function
    End Class

    Public Class ModelView
        Private ReadOnly ViewMouse As New Mouse

        Public Function GetMouse() As Mouse
            Return ViewMouse
        End Function
    End Class

    Public Class Mouse
        Public Event MouseSelectNotify(ByVal Ix As Integer, ByVal Iy As Integer, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)

        ''' <summary>Stand-in: the user's left click on the sheet at X, Y in metres (the window taken at one pixel a millimetre).</summary>
        Public Sub Click(ByVal X As Double, ByVal Y As Double)
            RaiseEvent MouseSelectNotify(CInt(X * 1000), CInt(Y * 1000), X, Y, 0)
        End Sub
    End Class

    Public Class SketchManager
        ''' <summary>Stand-in: the pictures inserted so far, so that a caller can read them back.</summary>
        Public ReadOnly Pictures As New List(Of SketchPicture)

        Public Function InsertSketchPicture2(ByVal FileName As String, ByVal HighestResolution As Boolean) As SketchPicture
            If IO.File.Exists(FileName) = False Then
                Return Nothing
            End If
            Dim Picture As New SketchPicture(FileName)
            Pictures.Add(Picture)
            Return Picture
        End Function
    End Class

    Public Class SketchPicture
        Private OriginX, OriginY, Width, Height As Double

        ''' <summary>Stand-in: the image as read at insertion; the drawing keeps its own copy.</summary>
        Public ReadOnly Picture As Bitmap

        Friend Sub New(ByVal FileName As String)
            Using Loaded As New Bitmap(FileName)
                Picture = New Bitmap(Loaded)
            End Using
            ' Inserted at 96 pixels an inch until SetSize.
            Width = Picture.Width * 0.0254 / 96
            Height = Picture.Height * 0.0254 / 96
        End Sub

        Public Function SetOrigin(ByVal X As Double, ByVal Y As Double) As Boolean
            OriginX = X
            OriginY = Y
            Return True
        End Function

        Public Function SetSize(ByVal Width As Double, ByVal Height As Double, ByVal AspectRatioLocked As Boolean) As Boolean
            Me.Width = Width
            Me.Height = If(AspectRatioLocked, Width * Picture.Height / Picture.Width, Height)
            Return True
        End Function

        Public Sub GetOrigin(ByRef X As Double, ByRef Y As Double)
            X = OriginX
            Y = OriginY
        End Sub

        Public Sub GetSize(ByRef Width As Double, ByRef Height As Double)
            Width = Me.Width
            Height = Me.Height
        End Sub
    End Class
End Namespace
