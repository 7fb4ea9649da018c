' Entry point: a single argument equal to StartupCleanLoginItem sets blnStartByTask, then frmMain
' is started through FormSetting.SubMainStart.
Imports W10MPCL

Module Module_Main
    Public blnStartByTask As Boolean = False
    Public appTitle As String = My.Application.Info.Title

    Public Sub Main(ByVal comArg() As String)
        If comArg.Length = 1 Then
            If comArg(0) = PublicEnum.EnumBootArg.StartupCleanLoginItem.ToString() Then
                blnStartByTask = True
            End If
        End If

        FormSetting.SubMainStart(Of frmMain)()
    End Sub
End Module
