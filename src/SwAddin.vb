' Connects the drawing QR code tool to SolidWorks as a COM add-in. The shared register functions
' write and delete the SolidWorks add-in keys during COM registration. ConnectToSW rejects
' unsupported SolidWorks revisions and failed license checks. It then adds a drawing menu item
' and, unless the license entries already exist, a shared submenu holding them. The menu items
' invoke the methods in the Macros region by name through the callback object, so those methods
' must stay public under their current names.
Option Explicit On
Imports System
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorksTools
Imports SolidWorksTools.File

Imports System.Reflection
Imports Microsoft.Win32

<Guid("69D77BAE-F970-47E0-A8E9-7470045826C2"), ComVisible(True)>
<SwAddinAttribute(Description:="AlviRo description", Title:="AlviRo", LoadAtStartup:=True)>
Public Class SwAddin
    Implements SolidWorks.Interop.swpublished.SwAddin

    Private WithEvents iSwApp As SldWorks
    Private addinID As Integer

    ''' <summary>
    ''' While this holds an undisposed form, DrawQRCode opens no new one, and DisconnectFromSW
    ''' closes it.
    ''' </summary>
    Public frmObj1 As Form

    Private Const TOOLNAME As String = "図面QRコード作成ツール"

    Public ReadOnly Property SwApp As SldWorks
        Get
            Return iSwApp
        End Get
    End Property

#Region "SolidWorks Registration"
    ''' <summary>Solidworks add-in登録</summary>
    <ComRegisterFunction()>
    Public Shared Sub RegisterFunction(ByVal t As Type)
        Dim SWattr() As Object = Nothing
        Dim addinAttr As SwAddinAttribute = Nothing

        ' The title and description written below come from the SwAddinAttribute on this class.
        SWattr = System.Attribute.GetCustomAttributes(GetType(SwAddin), GetType(SwAddinAttribute))

        '' Get the ComRegisterFunction for SwAddinAttribute
        If SWattr.Length > 0 Then
            addinAttr = DirectCast(SWattr(0), SwAddinAttribute)
        End If

        Try
            Dim hklm As RegistryKey = Registry.LocalMachine
            Dim hkcu As RegistryKey = Registry.CurrentUser

            '' Create solidworks addin keys in the registry
            Dim sKeyname As String = "SOFTWARE\SolidWorks\Addins\{" & t.GUID.ToString() & "}"
            ' Writing under HKLM needs administrator rights. Without them CreateSubKey throws, and
            ' the general Catch reports the error.
            Dim addinkey As RegistryKey = hklm.CreateSubKey(sKeyname)
            addinkey.SetValue(Nothing, 0)

            ' If the attribute was not found, addinAttr is Nothing and this line raises the
            ' NullReferenceException handled first below.
            addinkey.SetValue("Description", addinAttr.Description)
            addinkey.SetValue("Title", addinAttr.Title)

            '' Create solidworks addin keys in the registry
            ' The following lines of code only appear once per Solidworks add-in
            ' Therefore, if you want to create again, make sure to remove the keys from the registry and test
            '
            sKeyname = "Software\SolidWorks\AddInsStartup\{" & t.GUID.ToString() + "}"
            Dim addinstartupkey As RegistryKey = hkcu.CreateSubKey(sKeyname)
            addinstartupkey.SetValue(Nothing, addinAttr.LoadAtStartup, RegistryValueKind.DWord)

        Catch nEx As NullReferenceException
            Console.WriteLine("There was a problem registering this dll: SWattr is null.\n " & nEx.Message)
            System.Windows.Forms.MessageBox.Show("There was a problem registering this dll: SWattr is null.\n" & nEx.Message)

        Catch ex As Exception
            Console.WriteLine("There was a problem registering this dll: " & ex.Message)
            System.Windows.Forms.MessageBox.Show("There was a problem registering this dll: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Solidworks add-in registration, deletes the keys from registry</summary>
    <ComUnregisterFunction()>
    Public Shared Sub UnregisterFunction(ByVal t As Type)
        Try
            Dim hklm As RegistryKey = Registry.LocalMachine
            Dim hkcu As RegistryKey = Registry.CurrentUser

            Dim sKeyname As String = "SOFTWARE\SolidWorks\Addins\{" & t.GUID.ToString() & "}"
            ' DeleteSubKey throws when the key is missing. Because both deletions share one Try,
            ' the HKCU key then stays in place.
            hklm.DeleteSubKey(sKeyname)

            sKeyname = "Software\SolidWorks\AddInsStartup\{" & t.GUID.ToString() & "}"
            hkcu.DeleteSubKey(sKeyname)

        Catch nEx As NullReferenceException
            Console.WriteLine("There was a problem unregistering this dll: SWattr is null.\n " & nEx.Message)
            System.Windows.Forms.MessageBox.Show("There was a problem unregistering this dll: SWattr is null.\n" & nEx.Message)

        Catch ex As Exception
            Console.WriteLine("There was a problem unregistering this dll: " & ex.Message)
            System.Windows.Forms.MessageBox.Show("There was a problem unregistering this dll: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "SolidWorks Add-in Callbacks"

    Public Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.ConnectToSW

        iSwApp = CType(ThisSW, SldWorks)
        addinID = Cookie

        Ckit.swApplication = iSwApp

        Dim thisSwVer As Double
        Dim Expires As Date = DefautDate

        ' Registers this instance as the target of the string-named menu callbacks.
        iSwApp.SetAddinCallbackInfo(0, Me, addinID)
        ' The first two characters of RevisionNumber give the major revision, so "32.1.0" gives
        ' 32. Only 31 to 33 pass.
        thisSwVer = Val(Left(iSwApp.RevisionNumber, 2))

        If thisSwVer < 31 Or thisSwVer > 33 Then
            Dim regCDate As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CKIT\" & PROGRAM_ID, True)
            If regCDate Is Nothing = False Then
                ' When "99" is missing, the default is now, so the span is about 0 and the message
                ' below is shown.
                Expires = CType(regCDate.GetValue("99", My.Computer.Clock.LocalTime.ToString("yyyy'/'MM'/'dd HH':'mm':'ss")), String)
                Dim span = (CDate(My.Computer.Clock.LocalTime.ToString("yyyy'/'MM'/'dd HH':'mm':'ss")) - Expires)
                ' A rejection stored at 10:00:00 and a reload at 10:00:10 give 10 seconds. The
                ' reload returns False without showing the message again.
                If span.TotalSeconds >= 0.5 And span.TotalSeconds <= 30 Then
                    regCDate.Close()
                    Return False
                End If
            End If

            Dim msgstr As String = "現在、使用中のツールはSolidWorks2025対応版です。" & vbCr & vbCr
            If thisSwVer = 34 Then
                msgstr = msgstr & "SolidWorks2026は、未対応バージョンのため、組込を中止します。"
            Else
                msgstr = msgstr & "未対応バージョンのため、組込を中止します。"
            End If

            MsgBox(msgstr, vbExclamation, "ＣＡＤ便利ツール")

            ' Records the rejection time, creating the key when it does not exist.
            If regCDate Is Nothing = False Then
                regCDate.SetValue("99", My.Computer.Clock.LocalTime.ToString("yyyy'/'MM'/'dd HH':'mm':'ss"))
                regCDate.Close()
            Else
                Dim regist As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\CKIT\" & PROGRAM_ID)
                regist.SetValue("99", My.Computer.Clock.LocalTime.ToString("yyyy'/'MM'/'dd HH':'mm':'ss"))
                regist.Close()
            End If

            Return False  ''アドイン組込中止
        End If

        ' Passing True enables LicCheck's 30-second refusal after a recent failure.
        If LicCheck(True) = False Then
            Return False
        End If

        ' This path must match the one removed in DisconnectFromSW.
        iSwApp.AddMenuItem4(swDocumentTypes_e.swDocDRAWING, addinID, "図面QRコード作成ツール@コレクションキットR", 0, "DrawQRCode", "", TOOLNAME, "")

        Ckit.g_AddinMenuSW = 1
        ' The flag becomes 0 when the license-return entry already exists under the shared
        ' submenu, so the entries are not added twice.
        Dim menuCount As Integer = iSwApp.Frame().GetSubMenuCount(swDocumentTypes_e.swDocNONE, "コレクションキットR")
        If menuCount > 0 Then
            Dim menuList As Object = iSwApp.Frame().GetSubMenus(swDocumentTypes_e.swDocNONE, "コレクションキットR")
            For i = 0 To menuCount - 1
                'メニューの中に"ライセンス返却"があるか
                If (menuList(i) = "ライセンス返却") Then
                    'あれば追加しない
                    Ckit.g_AddinMenuSW = 0
                    Exit For
                End If
            Next
        End If

        If Ckit.g_AddinMenuSW = 1 Then
            ' The first call creates the submenu heading. The next two add items whose callbacks
            ' name the macros below, and position -1 appends them.
            iSwApp.AddMenuItem3(swDocumentTypes_e.swDocNONE, addinID, "@コレクションキットR", -1 _
                                                     , "", "", "コレクションキットR", "")

            iSwApp.AddMenuItem3(swDocumentTypes_e.swDocNONE, addinID, "ライセンス返却@コレクションキットR", -1 _
                                                     , "PririmexLHenkyaku", "", "コレクションキットR", "")

            iSwApp.AddMenuItem3(swDocumentTypes_e.swDocNONE, addinID, "残日数表示@コレクションキットR", -1 _
                                                     , "PririmexLkcheck", "", "コレクションキットR", "")
        End If

        Return True
    End Function

    Public Function DisconnectFromSW() As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.DisconnectFromSW
        ' Closes an open form before the application object is released.
        If (frmObj1 Is Nothing = False) AndAlso frmObj1.IsDisposed = False Then
            frmObj1.Close()
            frmObj1.Dispose()
        End If
        iSwApp.RemoveMenu(swDocumentTypes_e.swDocDRAWING, "図面QRコード作成ツール@コレクションキットR", "")
        ' The object is released and the field cleared before the GC passes, so the collections
        ' can free remaining references.
        System.Runtime.InteropServices.Marshal.ReleaseComObject(iSwApp)
        iSwApp = Nothing
        'The addin _must_ call GC.Collect() here in order to retrieve all managed code pointers 
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        GC.WaitForPendingFinalizers()

        Return True
    End Function

#End Region

#Region "Macros"
    Public Sub DrawQRCode()
        ' False disables the 30-second refusal, so only the native checks or an exception can fail
        ' here.
        If LicCheck(False) = False Then
            MsgBox("ライセンスの取得ができないため実行できません。", vbExclamation, "ＣＡＤ便利ツール")
            Exit Sub
        End If

        If frmObj1 Is Nothing = False Then
            If frmObj1.IsDisposed = False Then
                Exit Sub
            End If
        End If

        ' ShowDialog blocks until the form closes, so the form is disposed only after use.
        Dim frm = New CreateQRCodeForm(iSwApp, Me, 0)
        frm.TopMost = True

        frm.ShowDialog()

        Dim GetStr As String = frm.QRCodeText     ''フォームからのデータ取得(888/999:中止)
        frm.Dispose()
    End Sub

    Public Sub PririmexLkcheck()
        Ckit.Lkcheck()               '' 特殊ライセンスチェック（残日数表示）
    End Sub

    Public Sub PririmexLHenkyaku()
        Ckit.Henkyaku()               ''　正規ライセンス返却
    End Sub

#End Region

End Class
