''' <summary>
''' Form showing ProductKey for registration. A typed key equal to SKey, and not empty, is written
''' to the registry value that CheckRegister later compares. IsRegister is then set at once, without
''' waiting for CheckRegister.
''' </summary>
Public Class frmRegister

    Private Sub frmRegister_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = AppName
        txtProductKey.Text = ProductKey
    End Sub

    Private Sub btnRegister_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRegister.Click
        If txtRegKey.Text <> "" And txtRegKey.Text = SKey Then
            My.Computer.Registry.SetValue(RegPath, HashKey, txtRegKey.Text)
            IsRegister = True
            MsgBox("註冊成功 !!", MsgBoxStyle.Information, AppName)
            Me.Close()
        Else
            MsgBox("註冊碼錯誤 !!", MsgBoxStyle.Exclamation, AppName)
        End If
    End Sub
End Class
