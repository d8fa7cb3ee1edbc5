<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLic
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.btnRegister = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(12, 12)
        Me.lblMessage.Size = New System.Drawing.Size(260, 40)
        Me.lblMessage.Text = "試用期已過，請註冊後再使用。"
        '
        'btnRegister
        '
        Me.btnRegister.Location = New System.Drawing.Point(116, 60)
        Me.btnRegister.Size = New System.Drawing.Size(75, 25)
        Me.btnRegister.Text = "註冊"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(197, 60)
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.Text = "關閉"
        '
        'frmLic
        '
        Me.ClientSize = New System.Drawing.Size(284, 97)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.btnRegister)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "電報碼中文工具"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
