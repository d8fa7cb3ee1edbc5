''' <summary>
''' Dialog that reports through IsR, once it has closed, whether Register (True) or Close (False)
''' was pressed. Closing it any other way leaves IsR as it was.
''' </summary>
Public Class frmLic

    Public IsR As Boolean = False

    Private Sub btnRegister_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRegister.Click
        IsR = True
        Me.Close()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        IsR = False
        Me.Close()
    End Sub
End Class
