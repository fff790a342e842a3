' Decides whether the add-in may run, using per-user registry state and three calls into a native
' library. LicCheck keeps three values under a per-program HKCU key. "01" is rewritten with the
' current time whenever LicCheck exits. "02" holds one of two marker strings that differ by one
' letter: the double-l spelling after success and the single-l spelling after failure. "03"
' records when the countdown dialog was last shown, and NeedShowCountDown compares it with today
' so the dialog appears only on a later calendar day.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Module MTimeCheck
    Public Const PROGRAM_ID As String = "BTKIT0010100SWCK2010"
    Public Const FLAG_TRIAL As String = "0"         '' トライアル使用の選択の場合"1"を返し、体験版使用の選択の場合"0"を返す
    Public Const SW_TERGET_VERSION As String = "SW2023/SW2024/SW2025"      '' 対象となるバージョン
    Public Const TRIAL_DURATION As String = "30"    '' トライアル使用可能日数(整数のみ、半角文字)

    Private Declare Ansi Function sShowCountDownDialog Lib "btm64si.dll" (ByRef szProgramID As String, _
                                         ByRef sMode As String) As Boolean

    Private Declare Ansi Function swRegularLicenseCheck2 Lib "btm64si.dll" (ByRef szProgramID As String) As Boolean

    Private Declare Ansi Function sEnviromentInitialize Lib "btm64si.dll" (ByRef szProgramID As String, _
                                         ByRef szTrialOnly As String, _
                                         ByRef szTarget As String, _
                                         ByRef szUseDay As String) As Boolean

    ''' <summary>
    ''' Fallback for missing "01" and "03" values, and the last-check date on a first run. Being
    ''' long past, it makes NeedShowCountDown return True, so the first run shows the dialog.
    ''' </summary>
    Public ReadOnly DefautDate As Date = CDate("2010/03/01")   '' BTコレクションのバージョンが変わる日にちに更新
    ''' <summary>
    ''' With isBootSequence True, a failure recorded less than 30 seconds ago returns False before
    ''' any native call. Otherwise the environment and regular checks run in order, and either one
    ''' failing returns False. The result is then True, or the countdown dialog's return when that
    ''' dialog is due.
    ''' </summary>
    Public Function LicCheck(ByVal isBootSequence As Boolean) As Boolean
        Try
            Dim LicStatus As String
            Dim lastCheckdate As String
            Dim LastRunDate As Date
            Dim span As TimeSpan

            '' 過去に起動履歴が無ければ、起動日当日の過去のバージョンへの制限は無し
            Dim RegistL As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CKIT\" & PROGRAM_ID, True)
            If RegistL Is Nothing Then
                RegistL = Registry.CurrentUser.CreateSubKey("Software\CKIT\" & PROGRAM_ID)
                ' On a first run "01" and "03" get the current time, but lastCheckdate uses
                ' DefautDate, so the dialog still shows this once.
                RegistL.SetValue("01", My.Computer.Clock.LocalTime.ToString("yyyy'/'MM'/'dd HH':'mm':'ss"))
                RegistL.SetValue("02", "Collection Kit")
                RegistL.SetValue("03", My.Computer.Clock.LocalTime.ToString("yyyy'/'MM'/'dd HH':'mm':'ss"))
                lastCheckdate = DefautDate
            Else
                Dim LogoutDate As String
                LogoutDate = CType(RegistL.GetValue("01", DefautDate), String)
                LicStatus = CType(RegistL.GetValue("02", "Colection Kit"), String)
                lastCheckdate = CType(RegistL.GetValue("03", DefautDate), String)

                LastRunDate = CDate(LogoutDate)
                ' Now is formatted to whole seconds and parsed back before subtracting. Example:
                ' "01" at 10:00:00 and a boot at 10:00:20 give 20 seconds, which is inside the
                ' window.
                span = (CDate(My.Computer.Clock.LocalTime.ToString("yyyy'/'MM'/'dd HH':'mm':'ss")) - LastRunDate)

                If isBootSequence AndAlso LicStatus = "Colection Kit" _
                    AndAlso span.TotalSeconds >= 0 And span.TotalSeconds <= 30 Then  ''30秒
                    ' Finally still runs on this return and re-stamps "01". Each quick retry
                    ' therefore restarts the 30-second window.
                    Return False
                End If
            End If

            ' The value is written only when the key is absent, so an existing key is left
            ' unchanged.
            If Registry.CurrentUser.OpenSubKey("Software\BTINFOX\" & PROGRAM_ID, True) Is Nothing Then
                Dim regist As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\BTINFOX\" & PROGRAM_ID)
                regist.SetValue("SupressCountDownMessage", "1")
            End If

            ' Each failure writes the single-l marker, which the boot-time test above reads on the
            ' next start.
            If sEnviromentInitialize(PROGRAM_ID, FLAG_TRIAL, SW_TERGET_VERSION, TRIAL_DURATION) = False Then
                RegistL.SetValue("02", "Colection Kit")
                Return False
            End If

            If swRegularLicenseCheck2(PROGRAM_ID) = False Then
                RegistL.SetValue("02", "Colection Kit")
                Return False
            End If

            My.Computer.FileSystem.CreateDirectory("c:\Pririmex_SWUtility")
            ' The success marker is written before the countdown decision, so a later failure of
            ' the dialog still leaves success recorded.
            RegistL.SetValue("02", "Collection Kit")

            ''前回のチェック時から日付が替わっていれば残日数を表示する
            If NeedShowCountDown(CDate(lastCheckdate)) = False Then
                Return True
            Else
                ' "03" is updated before the dialog opens, so another call on the same day skips
                ' the dialog.
                RegistL.SetValue("03", My.Computer.Clock.LocalTime.ToString("yyyy'/'MM'/'dd HH':'mm':'ss"))
                Return sShowCountDownDialog(PROGRAM_ID, FLAG_TRIAL)
            End If
        Catch ex As Exception
            ' Any exception, including CDate on a malformed registry value, records failure and
            ' returns False.
            Dim RegistL As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CKIT\" & PROGRAM_ID, True)
            If RegistL Is Nothing = False Then RegistL.SetValue("02", "Colection Kit")
            Return False
        Finally
            ' Runs after every return path, including the early refusal, so "01" always reflects
            ' the latest attempt.
            Dim RegistL As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CKIT\" & PROGRAM_ID, True)
            If RegistL Is Nothing = False Then
                RegistL.SetValue("01", My.Computer.Clock.LocalTime.ToString("yyyy'/'MM'/'dd HH':'mm':'ss"))
            End If
        End Try
    End Function

    ''' <summary>
    ''' Measures from midnight of the last-check date. A check at 14:00 and a call at 09:00 the next
    ''' day give 19 hours from 14:00 but 33 hours from midnight, so Days is 1 and the result is
    ''' True. A call later on the same day gives 0.
    ''' </summary>
    Private Function NeedShowCountDown(ByVal lastCheckdate As Date) As Boolean
        Dim tmpSpan = (CDate(My.Computer.Clock.LocalTime.ToString("yyyy'/'MM'/'dd HH':'mm':'ss")) - lastCheckdate.Date)
        Return tmpSpan.Days > 0
    End Function

End Module
