''' <summary>The rules that the dialogs rest on, in Module_SWDrawQRCode and the dialogs themselves.</summary>
<Collection("UI")>
Public Class RulesTests
    ''' <summary>
    ''' Tests the settings-file parsing, the separator and document-type lookups, the property-name
    ''' merging, and the reading of property values from a drawing and the models behind its views.
    ''' Each test works on the drawing built by NewApp. Reset clears the settings file and registry
    ''' keys before the settings tests. The UI collection keeps these tests from running alongside
    ''' others that share those files.
    ''' </summary>
    Private ReadOnly App As SldWorks = NewApp()

    <Fact>
    Public Sub QRCodeSettings_MissingFile_GivesEmptySettings()
        Reset()
        ' Failed starts True, so the assertion proves QRCodeSettings clears it when the file is
        ' absent.
        Dim Failed As Boolean = True
        Dim Settings As PropNameSettingClass = QRCodeSettings(PropSettingPath, Failed)
        Assert.False(Failed)
        Assert.Null(Settings.PropNames)
    End Sub

    <Fact>
    Public Sub QRCodeSettings_KeyInAnyCase_SkipsEmpty_KeepsDuplicates_AndCutsAtSecondEquals()
        Reset()
        ' Expected trace: A=B is cut to A, the empty value is skipped, Comment is ignored, Rev
        ' matches despite its case, and the second A is kept.
        File.WriteAllLines(PropSettingPath, {"PropertyName=A=B", "propertyname=", "Comment=X", "PROPERTYNAME=Rev", "PropertyName=A"})
        Dim Failed As Boolean
        Assert.Equal({"A", "Rev", "A"}, QRCodeSettings(PropSettingPath, Failed).PropNames)
    End Sub

    <Fact>
    Public Sub TranseSeparater_FollowsTheSeparatorList_AndUnknownJoinsWithNothing()
        Using Dialog As New CreateQRCodeForm(App, Nothing, 0)
            ' Index 4 lies past the known separators and maps to an empty string.
            Assert.Equal({",", ";", " ", vbTab, ""}, {0, 1, 2, 3, 4}.Select(Function(i) Dialog.TranseSeparater(i)))
        End Using
    End Sub

    <Fact>
    Public Sub GetSWDocumentType_ByExtensionInAnyCase()
        Assert.Equal(SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART, GetSWDocumentType("/m/a.sldprt"))
        Assert.Equal(SolidWorks.Interop.swconst.swDocumentTypes_e.swDocASSEMBLY, GetSWDocumentType("/m/A.SLDASM"))
        Assert.Equal(SolidWorks.Interop.swconst.swDocumentTypes_e.swDocNONE, GetSWDocumentType("/m/A.SLDDRW"))
    End Sub

    <Fact>
    Public Sub AddPropNames_AppendsNewNamesInOrder_CaseSensitive()
        Using Dialog As New CreateQRCodePorpertyForm(App, Nothing)
            Dim All() As String = Nothing
            Dialog.AddPropNames(All, {"A", "B"})
            ' B is already present and is skipped. The lowercase b counts as new, and C is added
            ' only once.
            Dialog.AddPropNames(All, {"B", "b", "C", "C"})
            Dialog.AddPropNames(All, Nothing)
            Assert.Equal({"A", "B", "b", "C"}, All)
        End Using
    End Sub

    <Fact>
    Public Sub GetPropNames_GivesNamesWithEvaluatedValues_PerFileOrConfiguration()
        Dim Part As ModelDoc2 = App.OpenDoc6(PartPath, 1, 1, "", 0, 0)
        ' Stock evaluates through the file-level Material, so it reads SUS304.
        Part.Extension.CustomPropertyManager("Long").Add3("Stock", 30, "$PRP:""Material""", 1)
        Dim Values() As String = Nothing
        Assert.Equal({"Material"}, GetPropNames(Part, "", Values))
        Assert.Equal({"SUS304"}, Values)
        Assert.Equal({"Length", "Stock"}, GetPropNames(Part, "Long", Values))
        Assert.Equal({"200", "SUS304"}, Values)
        Assert.Null(GetPropNames(Part, "NoSuchConfig", Values))
    End Sub

    <Fact>
    Public Sub GetPropName_Value_ReadsDrawingOrModelFileOrConfiguration()
        Dim Names() As String = Nothing
        Dim Configs() As String = Nothing
        Dim Docs() As ModelDoc2 = Nothing
        Dim Detached As Boolean
        GetReferencedModels(App, App.ActiveDoc, Names, Configs, Docs)
        Dim Chosen As New PropNameSettingClass With {.PropNames = {"DrawingNo", "Length"}}
        Dim Read = Function(Source As Integer, Type As Integer) GetPropName_Value(New SettingDataClass With {.PropertySource = Source, .PropertyType = Type},
                       Chosen, App, App.ActiveDoc, Names, Configs, Docs, 1, Detached).Select(Function(p) p.Name & "=" & p.Value)
        ' Source 0 reads only the drawing's own properties, so Length comes back empty.
        Assert.Equal({"DrawingNo=A-100", "Length="}, Read(0, 1))
        Assert.Equal({"DrawingNo=", "Length="}, Read(1, 0))
        ' The expected 200 is Part1's Long configuration value, reached through model index 1.
        Assert.Equal({"DrawingNo=", "Length=200"}, Read(1, 1))
        Assert.False(Detached)
    End Sub
End Class
