' Gathers custom-property text for the drawing QR code tool from a SolidWorks drawing and the
' models its views reference. GetReferencedModels fills three parallel arrays indexed alike: model
' path, configuration name and the opened document. GetPropName_Value takes one index into those
' arrays. Guided by a SettingDataClass, it reads the property names that QRCodeSettings loaded
' from the ini file, taking them from either the drawing or that model. The arrays are ByRef and
' grow one slot at a time with ReDim Preserve.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System
Imports System.IO
Imports System.Security.AccessControl

Module Module_SWDrawQRCode
    Public Const ToolTitle As String = "図面QRコード作成ツール"

    Public G_ModelDocs_3D() As ModelDoc2
    Public G_ConfigNames() As String

    ''' <summary>
    ''' The ini file sits in the same folder as the executing assembly.
    ''' </summary>
    Public PropSettingPath As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\Pririmex_CreateQRCode.ini"

    Public ClickNum As Integer

    ''' <summary>
    ''' Returns the property names of ConfigName ("" means file-level), with PropValues carrying the
    ''' resolved text at matching indexes. When the manager is Nothing, PropValues is left
    ''' untouched. When there are no names, PropValues keeps whatever GetAll3 wrote, and the
    ''' function returns Nothing.
    ''' </summary>
    Public Function GetPropNames(ByVal swModel As ModelDoc2, ByVal ConfigName As String, ByRef PropValues() As String) As String()
        Dim swCustProp As CustomPropertyManager
        Dim Names As Object = Nothing
        Dim types() As swCustomInfoType_e = Nothing
        Dim getResults() As swCustomInfoGetResult_e = Nothing

        Dim ConfigNames As Object = Nothing
        Dim res As Boolean
        Dim i As Integer
        Dim resolved As Boolean
        Dim linkToProp As Boolean
        Dim ValOut As String = ""
        Dim ResolvedValOut As String = ""

        swCustProp = swModel.Extension.CustomPropertyManager(ConfigName)
        If swCustProp Is Nothing = False Then
            res = swCustProp.GetAll3(Names, types, PropValues, getResults, ConfigNames)
            If Names Is Nothing = False Then
                ' Values from GetAll3 are dropped and rebuilt from Get6, whose fourth argument is
                ' the evaluated text.
                PropValues = Nothing
                For i = 0 To Names.Length - 1
                    swCustProp.Get6(Names(i), True, ValOut, ResolvedValOut, resolved, linkToProp)
                    ' Growing by one each pass keeps PropValues(i) paired with Names(i).
                    ReDim Preserve PropValues(0 To i)
                    PropValues(i) = ResolvedValOut
                Next i
            End If
        End If
        GetPropNames = Names
    End Function

    ''' <summary>
    ''' True only when ModelName is already listed with the same configuration at the same index.
    ''' Example: the lists hold "a.sldprt" with "Default". A view of "a.sldprt" using "Alt" gives
    ''' False, so that pair gets its own entry.
    ''' </summary>
    Private Function SearchConfig(ByVal ConfigName As String, ByVal ConfigNames() As String, _
                                    ByVal ModelName As String, ByVal ModelNames() As String) As Boolean
        Dim ModelNum As Integer
        If ModelNames Is Nothing = True Then
            Return False
        End If
        For ModelNum = 0 To ModelNames.Length - 1
            If ModelName = ModelNames(ModelNum) Then
                If ConfigNames Is Nothing = True Then
                    Return False
                ElseIf ConfigNames(ModelNum) = ConfigName Then
                    Return True
                End If
            End If
        Next ModelNum

        Return False
    End Function

    ''' <summary>
    ''' Lists the models that the drawing's views reference, one entry a model/configuration pair
    ''' in view order, with each model's open document (Nothing where it isn't loaded).
    ''' </summary>
    Public Sub GetReferencedModels(ByVal swApp As SldWorks, ByVal swDraw As DrawingDoc, ByRef ModelNames() As String, _
                                   ByRef ConfigNames() As String, ByRef ModelDocs_3D() As ModelDoc2)
        Dim swView As SolidWorks.Interop.sldworks.View
        Dim ModelName, ConfigName As String
        ' Starting at -1 puts the first added entry at index 0.
        Dim Count As Integer = -1
        Dim Errors, Warnings As Integer

        ' The first view is the sheet itself, which references no model.
        swView = swDraw.GetFirstView
        While swView Is Nothing = False
            ModelName = swView.GetReferencedModelName
            ConfigName = swView.ReferencedConfiguration
            ' Repeated model/configuration pairs are skipped, so each pair is opened only once.
            If ModelName <> "" AndAlso SearchConfig(ConfigName, ConfigNames, ModelName, ModelNames) = False Then
                Count += 1
                ReDim Preserve ModelNames(0 To Count)
                ReDim Preserve ConfigNames(0 To Count)
                ReDim Preserve ModelDocs_3D(0 To Count)
                ModelNames(Count) = ModelName
                ConfigNames(Count) = ConfigName
                ' The silent option suppresses dialogs while opening. The document type comes from
                ' the file extension, and Errors and Warnings are not inspected.
                ModelDocs_3D(Count) = swApp.OpenDoc6(ModelName, GetSWDocumentType(ModelName), swOpenDocOptions_e.swOpenDocOptions_Silent, _
                                                     ConfigName, Errors, Warnings)
            End If
            swView = swView.GetNextView
        End While
    End Sub

    ''' <summary>
    ''' Reads the ini as UTF-8. Each line whose key matches "PropertyName" in any case and whose
    ''' value is non-empty is appended in file order, and other lines are ignored. The value is the
    ''' text between the first and second "=", so "PropertyName=Material" adds Material. A missing
    ''' file yields a PropNameSettingClass with PropNames Nothing and ErrFlag False. A file that
    ''' cannot be opened yields Nothing with ErrFlag True.
    ''' </summary>
    Public Function QRCodeSettings(ByVal ReadFilePath As String, ByRef ErrFlag As Boolean) As PropNameSettingClass
        Dim fs As System.IO.StreamReader
        Dim Buff As String
        Dim Bufftemp() As String

        Dim ReturnValue As New PropNameSettingClass
        Dim PropArray() As String = Nothing
        Dim PropCount As Integer = -1

        ErrFlag = False

        If System.IO.File.Exists(ReadFilePath) = True Then
            Try
                fs = New System.IO.StreamReader(ReadFilePath, System.Text.Encoding.UTF8)
            Catch ex As Exception
                QRCodeSettings = Nothing
                ErrFlag = True
                Exit Function
            End Try

            Buff = ""
            While Buff Is Nothing = False
                Buff = fs.ReadLine   '１行ずつ読み込む
                If Buff Is Nothing = True Then Exit While '読み込めなくなったら終わり(Readline()はデータがなくなった場合、NULLを返す）
                Bufftemp = Split(Buff, "=")
                Select Case Bufftemp(0).ToLower
                    Case "propertyname"
                        If Bufftemp(1) <> "" Then
                            PropCount += 1
                            ReDim Preserve PropArray(0 To PropCount)
                            PropArray(PropCount) = Bufftemp(1)
                        End If
                End Select
            End While
            fs.Close()
            ' PropNames stays Nothing when no line qualified.
            ReturnValue.PropNames = PropArray
        Else
            ReturnValue = New PropNameSettingClass
        End If

        QRCodeSettings = ReturnValue
    End Function

    ''' <summary>
    ''' Returns one name/value pair per configured property name, in ini order, with the value
    ''' resolved. Any Nothing among ModelNames, Setting, ModelDocs_3D, the needed ConfigNames or
    ''' PropNameSetting makes it return Nothing.
    ''' </summary>
    Public Function GetPropName_Value(ByVal Setting As SettingDataClass, ByVal PropNameSetting As PropNameSettingClass, ByVal swApp As SldWorks, _
                                      ByVal swModel As ModelDoc2, _
                                      ByRef ModelNames() As String, _
                                      ByRef ConfigNames() As String, _
                                      ByRef ModelDocs_3D() As ModelDoc2, _
                                      ByVal ModelIdx As Integer, _
                                    ByRef IsDetachDraw As Boolean) As PropNameValClass()
        Dim Doc As ModelDoc2
        Dim swModelExt As ModelDocExtension = Nothing
        Dim swCustProp As CustomPropertyManager
        Dim ModelName, ConfigName As String
        Dim Names As Object = Nothing
        Dim res As Boolean
        Dim resolved As Boolean
        Dim linkToProp As Boolean
        Dim ValOut As String = ""
        Dim ResolvedValOut As String = ""
        Dim ReturnValue() As PropNameValClass = Nothing

        IsDetachDraw = False
        If ModelNames Is Nothing = False Then
            ModelName = ModelNames(ModelIdx)
            Doc = ModelDocs_3D(ModelIdx)
            ' This check comes before the source choice. A drawing-sourced read therefore also
            ' needs the referenced model loaded, and only this path sets IsDetachDraw True.
            If Doc Is Nothing = True Then
                MessageBox.Show("デタッチドローイングでは実行できません。", ToolTitle)
                IsDetachDraw = True
                Return Nothing
            Else
                swModelExt = Doc.Extension
            End If
        Else
            Return Nothing
        End If

        If Setting Is Nothing = True Then
            Return Nothing
        End If
        ' Drawing source reads the drawing's file-level properties. Model source reads file-level
        ' properties for the user-defined type and otherwise the configuration at ModelIdx.
        ' Example: source 1, type 1 and ConfigNames(ModelIdx) "Default" read that model's Default
        ' configuration.
        If Setting.PropertySource = enumPropertySource.EnumPropertySource_2DDrawing Then
            swModelExt = swModel.Extension
            ConfigName = ""
        Else
            If ModelDocs_3D Is Nothing = True Then
                Return Nothing
            End If
            swModelExt = ModelDocs_3D(ModelIdx).Extension
            If Setting.PropertyType = enumPropertyType.EnumPropertyType_UserDefinedProperty Then
                ConfigName = ""
            Else
                If ConfigNames Is Nothing = False Then
                    ConfigName = ConfigNames(ModelIdx)
                Else
                    Return Nothing
                End If
            End If
        End If

        If PropNameSetting Is Nothing = True Then
            Return Nothing
        End If

        swCustProp = swModelExt.CustomPropertyManager(ConfigName)
        If PropNameSetting.PropNames Is Nothing = False Then
            For i = 0 To PropNameSetting.PropNames.Length - 1
                swCustProp.Get6(PropNameSetting.PropNames(i), True, ValOut, ResolvedValOut, resolved, linkToProp)
                Dim TempData As New PropNameValClass
                TempData.Name = PropNameSetting.PropNames(i)
                TempData.Value = ResolvedValOut
                ' Index i matches PropNames(i), so the output order equals the ini order.
                ReDim Preserve ReturnValue(0 To i)
                ReturnValue(i) = TempData
                TempData = Nothing
            Next i
        End If

        GetPropName_Value = ReturnValue
    End Function

    ''' <summary>
    ''' Matching ignores case, so "Bracket.SLDPRT" maps to a part. Any other extension, drawings
    ''' included, gives swDocNONE.
    ''' </summary>
    Public Function GetSWDocumentType(ByVal ModelName As String) As SolidWorks.Interop.swconst.swDocumentTypes_e
        Dim Extention As String
        Extention = Path.GetExtension(ModelName).ToLower

        Select Case Extention
            Case ".sldprt"
                Return SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART
            Case ".sldasm"
                Return SolidWorks.Interop.swconst.swDocumentTypes_e.swDocASSEMBLY
            Case Else
                Return SolidWorks.Interop.swconst.swDocumentTypes_e.swDocNONE
        End Select

    End Function

    ''' <summary>
    ''' Adds an Allow FullControl rule for the Everyone account and keeps the existing entries.
    ''' FileInfo.GetAccessControl throws when the file does not exist.
    ''' </summary>
    Public Sub SetACL(ByVal FilePath As String)
        Dim fileinfo = New FileInfo(FilePath)
        Dim fileSec As FileSecurity = fileinfo.GetAccessControl()
        Dim rule As FileSystemAccessRule = New FileSystemAccessRule("Everyone", FileSystemRights.FullControl, AccessControlType.Allow)
        fileSec.AddAccessRule(rule)
        fileinfo.SetAccessControl(fileSec)
    End Sub

End Module

Public Class PropNameValClass
    Public Name As String
    Public Value As String
End Class

Public Class PropNameSettingClass
    Public PropNames() As String
End Class

''' <summary>
''' PropertyType, PropertySource and Separater hold the integer values of the enums below.
''' </summary>
Public Class SettingDataClass
    Public PropertyType As Integer
    Public PropertySource As Integer
    Public CodeSize As Double
    Public Separater As Integer
End Class

''' <summary>SettingDataClass.PropertySource: 0 reads the drawing, as GetPropName_Value does.</summary>
Public Enum enumPropertySource
    EnumPropertySource_2DDrawing = 0
    EnumPropertySource_3DModel = 1
End Enum

''' <summary>SettingDataClass.PropertyType: 0 reads the file-level properties.</summary>
Public Enum enumPropertyType
    EnumPropertyType_UserDefinedProperty = 0
    EnumPropertyType_ConfigurationProperty = 1
End Enum

''' <summary>SettingDataClass.Separater, in step with CreateQRCodeForm.SeparaterStrArray.</summary>
Public Enum enumSeparater
    enumSeparater_Comma = 0
    enumSeparater_SemiColon = 1
    enumSeparater_HalfSpace = 2
    enumSeparater_Tab = 3
End Enum
