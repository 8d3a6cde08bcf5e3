Public Class dlgSplashMsg
    ' The message closes itself two seconds after it shows, or at a click.
    Private Sub dlgSplashMsg_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Timer1.Start()
    End Sub

    Private Sub CloseMsg(sender As Object, e As EventArgs) Handles Timer1.Tick, lblMsg.Click
        Timer1.Stop()
        Me.Close()
    End Sub
End Class
