' Stand-in for Ckit, the maker's licence kit, whose licence service cannot be had here. It
' always refuses: the remaining-days display and the licence return each say so. Nothing in it
' grants a licence.
Imports SolidWorks.Interop.sldworks

Public Module Ckit
    Public swApplication As SldWorks
    Public g_AddinMenuSW As Integer

    Public Sub Lkcheck()
        MsgBox("ライセンスサーバーが応答しないため、残日数を表示できません。", vbExclamation, "ＣＡＤ便利ツール")
    End Sub

    Public Sub Henkyaku()
        MsgBox("ライセンスサーバーが応答しないため、ライセンスを返却できません。", vbExclamation, "ＣＡＤ便利ツール")
    End Sub
End Module
