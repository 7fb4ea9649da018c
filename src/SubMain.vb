Imports System
Imports System.Windows.Forms
Imports DevComponents.DotNetBar

Module SubMain
    Public AppTitle As String = My.Application.Info.Title
    Public blnComArg As Boolean = False
    ''' <summary>
    ''' Points the program execution to the specified block of code.
    ''' </summary>
    ''' <param name="comArg">Command line argument</param>
    <STAThread>
    Public Sub Main(ByVal comArg As String())
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        W10MPCL.DotNetBarColorSchemeType.SetDotNetBarColorSchemeStyle(New DevComponents.DotNetBar.StyleManager())
        ' The switch counts only as the sole argument, matched in any letter case.
        If comArg.Length = 1 Then
            If comArg(0).ToLower = "-du" Then
                blnComArg = True
            End If
        End If
        Dim form As New frmMain
        form.Show()
        ' Running without a form keeps the loop alive after frmMain closes, so quitting needs an
        ' explicit Application.Exit or ExitThread.
        Application.Run()
    End Sub

End Module
