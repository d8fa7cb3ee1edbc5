<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtSource = New System.Windows.Forms.TextBox()
        Me.btnTeleCN = New System.Windows.Forms.Button()
        Me.btnTeleTW = New System.Windows.Forms.Button()
        Me.btnPinyin = New System.Windows.Forms.Button()
        Me.btnSimp = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.chkAlwaysTop = New System.Windows.Forms.CheckBox()
        Me.chkShareDB = New System.Windows.Forms.CheckBox()
        Me.txtShareDBPath = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtSource
        '
        Me.txtSource.Location = New System.Drawing.Point(12, 12)
        Me.txtSource.Multiline = True
        Me.txtSource.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSource.Size = New System.Drawing.Size(460, 100)
        '
        'btnTeleCN
        '
        Me.btnTeleCN.Location = New System.Drawing.Point(12, 118)
        Me.btnTeleCN.Size = New System.Drawing.Size(110, 25)
        Me.btnTeleCN.Text = "簡體電報碼"
        '
        'btnTeleTW
        '
        Me.btnTeleTW.Location = New System.Drawing.Point(128, 118)
        Me.btnTeleTW.Size = New System.Drawing.Size(110, 25)
        Me.btnTeleTW.Text = "繁體電報碼"
        '
        'btnPinyin
        '
        Me.btnPinyin.Location = New System.Drawing.Point(244, 118)
        Me.btnPinyin.Size = New System.Drawing.Size(110, 25)
        Me.btnPinyin.Text = "拼音"
        '
        'btnSimp
        '
        Me.btnSimp.Location = New System.Drawing.Point(360, 118)
        Me.btnSimp.Size = New System.Drawing.Size(112, 25)
        Me.btnSimp.Text = "轉簡體"
        '
        'txtResult
        '
        Me.txtResult.Location = New System.Drawing.Point(12, 149)
        Me.txtResult.Multiline = True
        Me.txtResult.ReadOnly = True
        Me.txtResult.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtResult.Size = New System.Drawing.Size(460, 100)
        '
        'chkAlwaysTop
        '
        Me.chkAlwaysTop.Location = New System.Drawing.Point(12, 255)
        Me.chkAlwaysTop.Size = New System.Drawing.Size(226, 24)
        Me.chkAlwaysTop.Text = "視窗永遠在最上層"
        '
        'chkShareDB
        '
        Me.chkShareDB.Location = New System.Drawing.Point(12, 283)
        Me.chkShareDB.Size = New System.Drawing.Size(110, 24)
        Me.chkShareDB.Text = "共用資料庫"
        '
        'txtShareDBPath
        '
        Me.txtShareDBPath.Location = New System.Drawing.Point(128, 285)
        Me.txtShareDBPath.Size = New System.Drawing.Size(226, 21)
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(360, 283)
        Me.btnSave.Size = New System.Drawing.Size(112, 25)
        Me.btnSave.Text = "儲存設定"
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(484, 320)
        Me.Controls.Add(Me.txtSource)
        Me.Controls.Add(Me.btnTeleCN)
        Me.Controls.Add(Me.btnTeleTW)
        Me.Controls.Add(Me.btnPinyin)
        Me.Controls.Add(Me.btnSimp)
        Me.Controls.Add(Me.txtResult)
        Me.Controls.Add(Me.chkAlwaysTop)
        Me.Controls.Add(Me.chkShareDB)
        Me.Controls.Add(Me.txtShareDBPath)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtSource As System.Windows.Forms.TextBox
    Friend WithEvents btnTeleCN As System.Windows.Forms.Button
    Friend WithEvents btnTeleTW As System.Windows.Forms.Button
    Friend WithEvents btnPinyin As System.Windows.Forms.Button
    Friend WithEvents btnSimp As System.Windows.Forms.Button
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents chkAlwaysTop As System.Windows.Forms.CheckBox
    Friend WithEvents chkShareDB As System.Windows.Forms.CheckBox
    Friend WithEvents txtShareDBPath As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
End Class
