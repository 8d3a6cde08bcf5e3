''' <summary>
''' A modal dialog whose grid takes rows of From, To and Distance values, and whose buttons tell the
''' caller of ShowDialog whether to accept them.
''' </summary>
Public Class dlgInputPubData

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dlgInputPubData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Setting ColumnCount first creates the three columns, so the index lookups below have
        ' columns to name.
        DGV1.ColumnCount = 3
        DGV1.ColumnHeadersVisible = True

        Dim style As New DataGridViewCellStyle
        style.Font = New Font("Courier New", 12, FontStyle.Regular)
        DGV1.DefaultCellStyle.ApplyStyle(style)
        DGV1.Columns(0).Name = "From"
        DGV1.Columns(1).Name = "To"
        DGV1.Columns(2).Name = "Distance"
    End Sub

    Private Sub dlgInputPubData_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            ' The help file is looked for in the application's own folder.
            Help.ShowHelp(Me, My.Application.Info.DirectoryPath + "\Calibrate.chm", HelpNavigator.Topic, "Analyze.html")
            e.Handled = True
        End If
    End Sub
End Class
