Public Class frmLogin
    ' Read by GetIntData after the dialog closes: True only when OK closed it with a user name.
    Public LoginSucceeded As Boolean

    Private Sub frmLogin_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        LoginSucceeded = (Me.DialogResult = DialogResult.OK And Trim(txtUserName.Text) <> "")
    End Sub
End Class
