''' <summary>
''' Splash form that, on loading, shows the application's title and "Version" with its full version
''' number.
''' </summary>
Public Class frmNGSSplash

    Private Sub frmNGSSplash_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblTitle.Text = My.Application.Info.Title
        lblVersion.Text = "Version " & My.Application.Info.Version.ToString
    End Sub
End Class
