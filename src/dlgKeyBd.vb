Public Class dlgKeyBd
    ' On-screen keyboard for the record editors. The caller puts the cell text in txtEntry and,
    ' once the dialog closes, copies Tag back into the cell: the edited text after OK, the text
    ' as it came in after Cancel, Escape or the close box.

    Private Sub dlgKeyBd_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim btn As Button
        ' One button per key, made once: Mono raises Load again on each ShowDialog.
        If pnlKeys.Controls.Count > 0 Then Exit Sub
        For Each strKey As String In Split("1 2 3 4 5 6 7 8 9 0 Q W E R T Y U I O P A S D F G H J K L - Z X C V B N M . / : Space Back", " ")
            btn = New Button
            btn.Text = strKey
            btn.Size = New Size(IIf(Len(strKey) > 1, 76, 36), 36)
            btn.TabStop = False
            AddHandler btn.Click, AddressOf Key_Click
            pnlKeys.Controls.Add(btn)
        Next
    End Sub

    Private Sub dlgKeyBd_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Each showing starts from the text the caller passed in.
        If Me.Visible Then
            Me.Tag = txtEntry.Text
            txtEntry.SelectionStart = Len(txtEntry.Text)
        End If
    End Sub

    Private Sub Key_Click(sender As Object, e As EventArgs)
        Dim intPos As Integer = txtEntry.SelectionStart
        Select Case sender.Text
            Case "Back"
                If txtEntry.SelectionLength > 0 Then
                    txtEntry.SelectedText = ""
                ElseIf intPos > 0 Then
                    txtEntry.Text = txtEntry.Text.Remove(intPos - 1, 1)
                    txtEntry.SelectionStart = intPos - 1
                End If
            Case "Space"
                txtEntry.SelectedText = " "
            Case Else
                txtEntry.SelectedText = sender.Text
        End Select
        txtEntry.Focus()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Tag = txtEntry.Text
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
