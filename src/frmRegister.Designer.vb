<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegister
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblProductKey = New System.Windows.Forms.Label()
        Me.txtProductKey = New System.Windows.Forms.TextBox()
        Me.lblRegKey = New System.Windows.Forms.Label()
        Me.txtRegKey = New System.Windows.Forms.TextBox()
        Me.btnRegister = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblProductKey
        '
        Me.lblProductKey.Location = New System.Drawing.Point(12, 15)
        Me.lblProductKey.Size = New System.Drawing.Size(70, 20)
        Me.lblProductKey.Text = "產品序號"
        '
        'txtProductKey
        '
        Me.txtProductKey.Location = New System.Drawing.Point(88, 12)
        Me.txtProductKey.ReadOnly = True
        Me.txtProductKey.Size = New System.Drawing.Size(184, 21)
        '
        'lblRegKey
        '
        Me.lblRegKey.Location = New System.Drawing.Point(12, 42)
        Me.lblRegKey.Size = New System.Drawing.Size(70, 20)
        Me.lblRegKey.Text = "註冊碼"
        '
        'txtRegKey
        '
        Me.txtRegKey.Location = New System.Drawing.Point(88, 39)
        Me.txtRegKey.Size = New System.Drawing.Size(184, 21)
        '
        'btnRegister
        '
        Me.btnRegister.Location = New System.Drawing.Point(197, 68)
        Me.btnRegister.Size = New System.Drawing.Size(75, 25)
        Me.btnRegister.Text = "註冊"
        '
        'frmRegister
        '
        Me.ClientSize = New System.Drawing.Size(284, 105)
        Me.Controls.Add(Me.lblProductKey)
        Me.Controls.Add(Me.txtProductKey)
        Me.Controls.Add(Me.lblRegKey)
        Me.Controls.Add(Me.txtRegKey)
        Me.Controls.Add(Me.btnRegister)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblProductKey As System.Windows.Forms.Label
    Friend WithEvents txtProductKey As System.Windows.Forms.TextBox
    Friend WithEvents lblRegKey As System.Windows.Forms.Label
    Friend WithEvents txtRegKey As System.Windows.Forms.TextBox
    Friend WithEvents btnRegister As System.Windows.Forms.Button
End Class
