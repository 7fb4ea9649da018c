<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.AdvTree1 = New DevComponents.AdvTree.AdvTree()
        Me.pnlOptions = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnClean = New System.Windows.Forms.Button()
        Me.btnMoveByType = New System.Windows.Forms.Button()
        Me.chkNotCleanCurrentUserDesktop = New System.Windows.Forms.CheckBox()
        Me.chkNotCleanAllUserDesktop = New System.Windows.Forms.CheckBox()
        Me.chkSilentMode = New System.Windows.Forms.CheckBox()
        Me.lblDaysChecked = New System.Windows.Forms.Label()
        Me.nudDaysChecked = New System.Windows.Forms.NumericUpDown()
        Me.lblHitCounts = New System.Windows.Forms.Label()
        Me.nudHitCounts = New System.Windows.Forms.NumericUpDown()
        Me.lblCUUnusedShortcutCaption = New System.Windows.Forms.Label()
        Me.txtCUUnusedShortcutCaption = New System.Windows.Forms.TextBox()
        Me.lblAUUnusedShortcutCaption = New System.Windows.Forms.Label()
        Me.txtAUUnusedShortcutCaption = New System.Windows.Forms.TextBox()
        Me.lblCUUnusedFileCaption = New System.Windows.Forms.Label()
        Me.txtCUUnusedFileCaption = New System.Windows.Forms.TextBox()
        Me.lblAUUnusedFileCaption = New System.Windows.Forms.Label()
        Me.txtAUUnusedFileCaption = New System.Windows.Forms.TextBox()
        Me.btnSaveOptions = New System.Windows.Forms.Button()
        Me.btnDefaultOptions = New System.Windows.Forms.Button()
        Me.pnlOptions.SuspendLayout()
        CType(Me.nudDaysChecked, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudHitCounts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AdvTree1: its columns follow the cells that CleanDesktop writes.
        '
        Me.AdvTree1.Columns.Add("Name", 160)
        Me.AdvTree1.Columns.Add("User", 90)
        Me.AdvTree1.Columns.Add("Size", 70)
        Me.AdvTree1.Columns.Add("Type", 80)
        Me.AdvTree1.Columns.Add("Last use", 130)
        Me.AdvTree1.Columns.Add("Clicks", 50)
        Me.AdvTree1.Columns.Add("Path", 200)
        Me.AdvTree1.Columns.Add("Bytes", 70)
        Me.AdvTree1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AdvTree1.Name = "AdvTree1"
        '
        'pnlOptions
        '
        Me.pnlOptions.AutoScroll = True
        Me.pnlOptions.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnClean, Me.btnMoveByType, Me.chkNotCleanCurrentUserDesktop, Me.chkNotCleanAllUserDesktop, Me.chkSilentMode, Me.lblDaysChecked, Me.nudDaysChecked, Me.lblHitCounts, Me.nudHitCounts, Me.lblCUUnusedShortcutCaption, Me.txtCUUnusedShortcutCaption, Me.lblAUUnusedShortcutCaption, Me.txtAUUnusedShortcutCaption, Me.lblCUUnusedFileCaption, Me.txtCUUnusedFileCaption, Me.lblAUUnusedFileCaption, Me.txtAUUnusedFileCaption, Me.btnSaveOptions, Me.btnDefaultOptions})
        Me.pnlOptions.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlOptions.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.pnlOptions.Name = "pnlOptions"
        Me.pnlOptions.Width = 250
        Me.pnlOptions.WrapContents = False
        '
        'btnClean
        '
        Me.btnClean.Name = "btnClean"
        Me.btnClean.Size = New System.Drawing.Size(220, 28)
        Me.btnClean.Text = "Clean checked items"
        '
        'btnMoveByType
        '
        Me.btnMoveByType.Name = "btnMoveByType"
        Me.btnMoveByType.Size = New System.Drawing.Size(220, 28)
        Me.btnMoveByType.Text = "Sort checked items by type"
        '
        'chkNotCleanCurrentUserDesktop
        '
        Me.chkNotCleanCurrentUserDesktop.AutoSize = True
        Me.chkNotCleanCurrentUserDesktop.Name = "chkNotCleanCurrentUserDesktop"
        Me.chkNotCleanCurrentUserDesktop.Text = "Leave the current user's desktop"
        '
        'chkNotCleanAllUserDesktop
        '
        Me.chkNotCleanAllUserDesktop.AutoSize = True
        Me.chkNotCleanAllUserDesktop.Name = "chkNotCleanAllUserDesktop"
        Me.chkNotCleanAllUserDesktop.Text = "Leave the all users' desktop"
        '
        'chkSilentMode
        '
        Me.chkSilentMode.AutoSize = True
        Me.chkSilentMode.Name = "chkSilentMode"
        Me.chkSilentMode.Text = "Silent mode (-du cleans and quits)"
        '
        'lblDaysChecked
        '
        Me.lblDaysChecked.AutoSize = True
        Me.lblDaysChecked.Name = "lblDaysChecked"
        Me.lblDaysChecked.Text = "Check items unused for more days than"
        '
        'nudDaysChecked
        '
        Me.nudDaysChecked.Maximum = Integer.MaxValue
        Me.nudDaysChecked.Name = "nudDaysChecked"
        '
        'lblHitCounts
        '
        Me.lblHitCounts.AutoSize = True
        Me.lblHitCounts.Name = "lblHitCounts"
        Me.lblHitCounts.Text = "Check shortcuts opened fewer times than"
        '
        'nudHitCounts
        '
        Me.nudHitCounts.Maximum = Integer.MaxValue
        Me.nudHitCounts.Name = "nudHitCounts"
        '
        'lblCUUnusedShortcutCaption
        '
        Me.lblCUUnusedShortcutCaption.AutoSize = True
        Me.lblCUUnusedShortcutCaption.Name = "lblCUUnusedShortcutCaption"
        Me.lblCUUnusedShortcutCaption.Text = "Current user's shortcuts folder"
        '
        'txtCUUnusedShortcutCaption
        '
        Me.txtCUUnusedShortcutCaption.Name = "txtCUUnusedShortcutCaption"
        Me.txtCUUnusedShortcutCaption.Width = 220
        '
        'lblAUUnusedShortcutCaption
        '
        Me.lblAUUnusedShortcutCaption.AutoSize = True
        Me.lblAUUnusedShortcutCaption.Name = "lblAUUnusedShortcutCaption"
        Me.lblAUUnusedShortcutCaption.Text = "All users' shortcuts folder"
        '
        'txtAUUnusedShortcutCaption
        '
        Me.txtAUUnusedShortcutCaption.Name = "txtAUUnusedShortcutCaption"
        Me.txtAUUnusedShortcutCaption.Width = 220
        '
        'lblCUUnusedFileCaption
        '
        Me.lblCUUnusedFileCaption.AutoSize = True
        Me.lblCUUnusedFileCaption.Name = "lblCUUnusedFileCaption"
        Me.lblCUUnusedFileCaption.Text = "Current user's files folder"
        '
        'txtCUUnusedFileCaption
        '
        Me.txtCUUnusedFileCaption.Name = "txtCUUnusedFileCaption"
        Me.txtCUUnusedFileCaption.Width = 220
        '
        'lblAUUnusedFileCaption
        '
        Me.lblAUUnusedFileCaption.AutoSize = True
        Me.lblAUUnusedFileCaption.Name = "lblAUUnusedFileCaption"
        Me.lblAUUnusedFileCaption.Text = "All users' files folder"
        '
        'txtAUUnusedFileCaption
        '
        Me.txtAUUnusedFileCaption.Name = "txtAUUnusedFileCaption"
        Me.txtAUUnusedFileCaption.Width = 220
        '
        'btnSaveOptions
        '
        Me.btnSaveOptions.Name = "btnSaveOptions"
        Me.btnSaveOptions.Size = New System.Drawing.Size(220, 28)
        Me.btnSaveOptions.Text = "Save options"
        '
        'btnDefaultOptions
        '
        Me.btnDefaultOptions.Name = "btnDefaultOptions"
        Me.btnDefaultOptions.Size = New System.Drawing.Size(220, 28)
        Me.btnDefaultOptions.Text = "Restore default options"
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(1000, 560)
        Me.Controls.Add(Me.AdvTree1)
        Me.Controls.Add(Me.pnlOptions)
        Me.Name = "frmMain"
        Me.pnlOptions.ResumeLayout(False)
        Me.pnlOptions.PerformLayout()
        CType(Me.nudDaysChecked, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudHitCounts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AdvTree1 As DevComponents.AdvTree.AdvTree
    Friend WithEvents pnlOptions As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnClean As System.Windows.Forms.Button
    Friend WithEvents btnMoveByType As System.Windows.Forms.Button
    Friend WithEvents chkNotCleanCurrentUserDesktop As System.Windows.Forms.CheckBox
    Friend WithEvents chkNotCleanAllUserDesktop As System.Windows.Forms.CheckBox
    Friend WithEvents chkSilentMode As System.Windows.Forms.CheckBox
    Friend WithEvents lblDaysChecked As System.Windows.Forms.Label
    Friend WithEvents nudDaysChecked As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblHitCounts As System.Windows.Forms.Label
    Friend WithEvents nudHitCounts As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblCUUnusedShortcutCaption As System.Windows.Forms.Label
    Friend WithEvents txtCUUnusedShortcutCaption As System.Windows.Forms.TextBox
    Friend WithEvents lblAUUnusedShortcutCaption As System.Windows.Forms.Label
    Friend WithEvents txtAUUnusedShortcutCaption As System.Windows.Forms.TextBox
    Friend WithEvents lblCUUnusedFileCaption As System.Windows.Forms.Label
    Friend WithEvents txtCUUnusedFileCaption As System.Windows.Forms.TextBox
    Friend WithEvents lblAUUnusedFileCaption As System.Windows.Forms.Label
    Friend WithEvents txtAUUnusedFileCaption As System.Windows.Forms.TextBox
    Friend WithEvents btnSaveOptions As System.Windows.Forms.Button
    Friend WithEvents btnDefaultOptions As System.Windows.Forms.Button
End Class
