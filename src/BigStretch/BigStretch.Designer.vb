Namespace BigStretch
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BigStretch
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
        Me.components = New System.ComponentModel.Container()
        Me.lblFrequency = New System.Windows.Forms.Label()
        Me.nudFrequency = New System.Windows.Forms.NumericUpDown()
        Me.chkCustomOn = New System.Windows.Forms.CheckBox()
        Me.txtCustomMessage = New System.Windows.Forms.TextBox()
        Me.chkIntrusiveOn = New System.Windows.Forms.CheckBox()
        Me.chkMicroBreakOn = New System.Windows.Forms.CheckBox()
        Me.nudMicroBreakTime = New System.Windows.Forms.NumericUpDown()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.tmrMinute = New System.Windows.Forms.Timer(Me.components)
        Me.niTray = New System.Windows.Forms.NotifyIcon(Me.components)
        CType(Me.nudFrequency, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMicroBreakTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblFrequency
        '
        Me.lblFrequency.AutoSize = True
        Me.lblFrequency.Location = New System.Drawing.Point(12, 16)
        Me.lblFrequency.Name = "lblFrequency"
        Me.lblFrequency.Text = "Remind me every (minutes):"
        '
        'nudFrequency
        '
        Me.nudFrequency.Location = New System.Drawing.Point(200, 12)
        Me.nudFrequency.Maximum = New Decimal(New Integer() {480, 0, 0, 0})
        Me.nudFrequency.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudFrequency.Name = "nudFrequency"
        Me.nudFrequency.Size = New System.Drawing.Size(60, 20)
        Me.nudFrequency.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'chkCustomOn
        '
        Me.chkCustomOn.AutoSize = True
        Me.chkCustomOn.Location = New System.Drawing.Point(12, 44)
        Me.chkCustomOn.Name = "chkCustomOn"
        Me.chkCustomOn.Text = "Use my own message:"
        '
        'txtCustomMessage
        '
        Me.txtCustomMessage.Location = New System.Drawing.Point(12, 68)
        Me.txtCustomMessage.Name = "txtCustomMessage"
        Me.txtCustomMessage.Size = New System.Drawing.Size(248, 20)
        Me.txtCustomMessage.Text = "Time to stand up and stretch!"
        '
        'chkIntrusiveOn
        '
        Me.chkIntrusiveOn.AutoSize = True
        Me.chkIntrusiveOn.Location = New System.Drawing.Point(12, 98)
        Me.chkIntrusiveOn.Name = "chkIntrusiveOn"
        Me.chkIntrusiveOn.Text = "Intrusive (a dialog I must dismiss)"
        '
        'chkMicroBreakOn
        '
        Me.chkMicroBreakOn.AutoSize = True
        Me.chkMicroBreakOn.Location = New System.Drawing.Point(12, 126)
        Me.chkMicroBreakOn.Name = "chkMicroBreakOn"
        Me.chkMicroBreakOn.Text = "Micro-break every (minutes):"
        '
        'nudMicroBreakTime
        '
        Me.nudMicroBreakTime.Location = New System.Drawing.Point(200, 124)
        Me.nudMicroBreakTime.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.nudMicroBreakTime.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMicroBreakTime.Name = "nudMicroBreakTime"
        Me.nudMicroBreakTime.Size = New System.Drawing.Size(60, 20)
        Me.nudMicroBreakTime.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(185, 156)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.Text = "Save"
        '
        'tmrMinute
        '
        Me.tmrMinute.Interval = 60000
        '
        'niTray
        '
        Me.niTray.Text = "BigStretch"
        Me.niTray.Visible = True
        '
        'BigStretch
        '
        Me.ClientSize = New System.Drawing.Size(274, 191)
        Me.Controls.Add(Me.lblFrequency)
        Me.Controls.Add(Me.nudFrequency)
        Me.Controls.Add(Me.chkCustomOn)
        Me.Controls.Add(Me.txtCustomMessage)
        Me.Controls.Add(Me.chkIntrusiveOn)
        Me.Controls.Add(Me.chkMicroBreakOn)
        Me.Controls.Add(Me.nudMicroBreakTime)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "BigStretch"
        Me.Text = "BigStretch"
        CType(Me.nudFrequency, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMicroBreakTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFrequency As System.Windows.Forms.Label
    Friend WithEvents nudFrequency As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkCustomOn As System.Windows.Forms.CheckBox
    Friend WithEvents txtCustomMessage As System.Windows.Forms.TextBox
    Friend WithEvents chkIntrusiveOn As System.Windows.Forms.CheckBox
    Friend WithEvents chkMicroBreakOn As System.Windows.Forms.CheckBox
    Friend WithEvents nudMicroBreakTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents tmrMinute As System.Windows.Forms.Timer
    Friend WithEvents niTray As System.Windows.Forms.NotifyIcon
End Class
End Namespace
