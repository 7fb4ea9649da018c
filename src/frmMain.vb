''' <summary>
''' The main window: lists the desktop items, moves the checked ones and edits the options.
''' </summary>
Public Class frmMain
    ' One instance: its move methods use the desktop paths that its GetDesktopItem sets.
    Dim cleaner As New CleanDesktop

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Text = AppTitle
        ShowOptions()
        FillList()
    End Sub

    ' -du with silent mode on moves the pre-checked items and quits without a click, from
    ' inside the message loop that closing ends.
    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If blnComArg AndAlso SilentMode Then
            cleaner.MoveDesktop(AdvTree1)
            Close()
        End If
    End Sub

    ' SubMain runs the message loop without a form, so closing the window has to end it.
    Private Sub frmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Application.Exit()
    End Sub

    Private Sub FillList()
        AdvTree1.Nodes.Clear()
        cleaner.GetDesktopItem(AdvTree1)
    End Sub

    Private Sub ShowOptions()
        chkNotCleanCurrentUserDesktop.Checked = NotCleanCurrentUserDesktop
        chkNotCleanAllUserDesktop.Checked = NotCleanAllUserDesktop
        chkSilentMode.Checked = SilentMode
        nudDaysChecked.Value = DaysChecked
        nudHitCounts.Value = HitCounts
        txtCUUnusedShortcutCaption.Text = CUUnusedShortcutCaption
        txtAUUnusedShortcutCaption.Text = AUUnusedShortcutCaption
        txtCUUnusedFileCaption.Text = CUUnusedFileCaption
        txtAUUnusedFileCaption.Text = AUUnusedFileCaption
    End Sub

    Private Sub btnClean_Click(sender As Object, e As EventArgs) Handles btnClean.Click
        cleaner.MoveDesktop(AdvTree1)
        FillList()
    End Sub

    Private Sub btnMoveByType_Click(sender As Object, e As EventArgs) Handles btnMoveByType.Click
        cleaner.MoveDesktopByType(AdvTree1)
        FillList()
    End Sub

    Private Sub btnSaveOptions_Click(sender As Object, e As EventArgs) Handles btnSaveOptions.Click
        NotCleanCurrentUserDesktop = chkNotCleanCurrentUserDesktop.Checked
        NotCleanAllUserDesktop = chkNotCleanAllUserDesktop.Checked
        SilentMode = chkSilentMode.Checked
        DaysChecked = nudDaysChecked.Value
        HitCounts = nudHitCounts.Value
        CUUnusedShortcutCaption = txtCUUnusedShortcutCaption.Text
        AUUnusedShortcutCaption = txtAUUnusedShortcutCaption.Text
        CUUnusedFileCaption = txtCUUnusedFileCaption.Text
        AUUnusedFileCaption = txtAUUnusedFileCaption.Text
        FillList()
    End Sub

    Private Sub btnDefaultOptions_Click(sender As Object, e As EventArgs) Handles btnDefaultOptions.Click
        DeleteRegKey()
        ShowOptions()
    End Sub
End Class
