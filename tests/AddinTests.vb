''' <summary>The add-in's part in SolidWorks: registration, loading and the menu callbacks.</summary>
<Collection("UI")>
Public Class AddinTests
    ''' <summary>
    ''' The registry key name: RegisterFunction must write its keys under exactly this GUID in
    ''' braces for the lookups below to find them.
    ''' </summary>
    Private Const KeyName As String = "{69d77bae-f970-47e0-a8e9-7470045826c2}"

    <Fact>
    Public Sub RegisterFunction_WritesKeys_UnregisterFunction_DeletesThem()
        Reset()
        SwAddin.RegisterFunction(GetType(SwAddin))
        Dim Addin As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\SolidWorks\Addins\" & KeyName)
        Assert.Equal("AlviRo description", Addin.GetValue("Description"))
        Assert.Equal("AlviRo", Addin.GetValue("Title"))
        ' GetValue(Nothing) reads the key's default value, which must be 1 for the add-in to be
        ' marked for start-up.
        Assert.Equal(1, Registry.CurrentUser.OpenSubKey("Software\SolidWorks\AddInsStartup\" & KeyName).GetValue(Nothing))

        SwAddin.UnregisterFunction(GetType(SwAddin))
        Assert.Null(Registry.LocalMachine.OpenSubKey("SOFTWARE\SolidWorks\Addins\" & KeyName))
        Assert.Null(Registry.CurrentUser.OpenSubKey("Software\SolidWorks\AddInsStartup\" & KeyName))
    End Sub

    <Fact>
    Public Sub ConnectToSW_VersionGate_ThenLicence()
        Reset()
        Dim Loaded As Boolean = True
        Dim Shown As List(Of String) = Messages(Sub() Loaded = New SwAddin().ConnectToSW(NewApp("99.0.0"), 1))
        Assert.False(Loaded)
        Assert.EndsWith("未対応バージョンのため、組込を中止します。", Assert.Single(Shown))
        Dim Versions As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CKIT\" & PROGRAM_ID)
        ' The refused revision is recorded by its major number alone, "99", under the CKIT key for
        ' PROGRAM_ID.
        Assert.NotNull(Versions.GetValue("99"))

        Threading.Thread.Sleep(1100)
        Loaded = True
        ' An older revision is refused too, but without any message.
        Assert.Empty(Messages(Sub() Loaded = New SwAddin().ConnectToSW(NewApp("30.5.0"), 1)))
        Assert.False(Loaded)

        Reset()
        Shown = Messages(Sub() Loaded = New SwAddin().ConnectToSW(NewApp("34.0.0"), 1))
        ' Revision 34 is named SolidWorks2026 in the refusal.
        Assert.Contains("SolidWorks2026は、未対応バージョンのため", Assert.Single(Shown))

        Reset()
        Dim App As SldWorks = NewApp("32.1.0")
        Loaded = True
        ' 32.1.0 passes the version check without a message, yet the load still fails at the
        ' licence, leaving no menu items under the menu for drawings (3) or for no document (0).
        Assert.Empty(Messages(Sub() Loaded = New SwAddin().ConnectToSW(App, 1)))
        Assert.False(Loaded)
        Assert.Equal(0, App.Frame().GetSubMenuCount(3, "コレクションキットR"))
        Assert.Equal(0, App.Frame().GetSubMenuCount(0, "コレクションキットR"))
    End Sub

    <Fact>
    Public Sub LicCheck_WithoutTheLicenceLibrary_RefusesAndFlagsIt()
        Reset()
        Assert.False(LicCheck(False))
        ' A missing licence library is flagged by the value "02" under the program's key.
        Assert.Equal("Colection Kit", Registry.CurrentUser.OpenSubKey("Software\CKIT\" & PROGRAM_ID).GetValue("02"))
    End Sub

    <Fact>
    Public Sub MenuCallbacks_DrawQRCodeRefusesWithoutLicence_AndLicenceKitRefuses()
        Reset("DrawingNo")
        Dim Addin As New SwAddin
        Addin.ConnectToSW(NewApp(), 1)
        Dim Shown As List(Of String) = Messages(Sub() Addin.DrawQRCode())
        ' Without a licence DrawQRCode stops at the message and opens no dialog.
        Assert.Equal({"ライセンスの取得ができないため実行できません。"}, Shown)
        Assert.Empty(Application.OpenForms.OfType(Of CreateQRCodeForm)())
        Assert.Single(Messages(Sub() Addin.PririmexLkcheck()))
        Assert.Single(Messages(Sub() Addin.PririmexLHenkyaku()))
    End Sub
End Class
