''' <summary>
''' Main window over GM's conversions. Load calls SystemStart before it reads AlwaysTop, AppName,
''' ShareDB and ShareDBPath into the form. Each conversion button reads txtSource and writes
''' txtResult. For Pinyin, element 0 of the split array holds the line count and the lines follow
''' from index 1. Save copies the controls into the shared settings, saves and reloads the
''' preferences, then reloads the database so that a changed shared path is used.
''' </summary>
Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        SystemStart()
        Me.TopMost = AlwaysTop
        Me.Text = AppName
        chkAlwaysTop.Checked = AlwaysTop
        chkShareDB.Checked = ShareDB
        txtShareDBPath.Text = ShareDBPath
    End Sub

    Private Sub btnTeleCN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTeleCN.Click
        txtResult.Text = ToTele(txtSource.Text, ChineseType.Simplified)
    End Sub

    Private Sub btnTeleTW_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTeleTW.Click
        txtResult.Text = ToTele(txtSource.Text, ChineseType.Traditional)
    End Sub

    Private Sub btnPinyin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPinyin.Click
        Dim PinArray() As String = SplitStringPinYin(GetPinYin(txtSource.Text))
        txtResult.Clear()
        For i As Integer = 1 To CInt(PinArray(0))
            txtResult.AppendText(PinArray(i) & vbCrLf)
        Next
    End Sub

    Private Sub btnSimp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSimp.Click
        txtResult.Text = ToSimpC(txtSource.Text)
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        AlwaysTop = chkAlwaysTop.Checked
        ShareDB = chkShareDB.Checked
        ShareDBPath = txtShareDBPath.Text
        savePreference()
        loadPreference()
        ReloadDB()
        Me.TopMost = AlwaysTop
    End Sub
End Class
