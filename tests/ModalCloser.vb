' Test helper: while a job runs, answers each modal dialog it opens (message boxes and forms shown
' with ShowDialog) and records what each one said, so a job's own code can be driven by a test.
Public Class ModalCloser
    Implements IDisposable

    Private WithEvents tmr As New Timer With {.Interval = 150}
    ''' <summary>Caption and message of each dialog answered, in order.</summary>
    Public ReadOnly Seen As New List(Of String)
    ''' <summary>Decides the answer for a dialog; the default answers OK to an InputBox and Yes to the rest;
    ''' None when the function has answered the dialog itself.</summary>
    Public Answer As Func(Of Form, DialogResult) = Function(f) If(f.Controls.OfType(Of TextBox).Any(), DialogResult.OK, DialogResult.Yes)
    ''' <summary>Text typed, in order, into the text box of each dialog that has one (InputBox).</summary>
    Public ReadOnly Inputs As New Queue(Of String)

    Public Sub New()
        tmr.Start()
    End Sub

    Public Shared Function MessageOf(ByVal f As Form) As String
        Dim fld = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(fld Is Nothing, "", CStr(fld.GetValue(f)))
    End Function

    Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Modal AndAlso f.Visible Then
                Seen.Add(f.Text & ": " & MessageOf(f))
                ' a file dialog gets the next input as its file name
                Dim nameBox = f.Controls.OfType(Of ComboBox).FirstOrDefault(Function(cb) cb.GetType Is GetType(ComboBox) AndAlso cb.DropDownStyle = ComboBoxStyle.DropDown)
                Dim fileBtn = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Save" OrElse b.Text = "Open")
                If nameBox IsNot Nothing AndAlso fileBtn IsNot Nothing AndAlso Inputs.Count > 0 Then
                    nameBox.Text = Inputs.Dequeue()
                    fileBtn.PerformClick()
                    Continue For
                End If
                Dim txt = f.Controls.OfType(Of TextBox).FirstOrDefault()
                If txt IsNot Nothing AndAlso Inputs.Count > 0 Then txt.Text = Inputs.Dequeue()
                Dim result As DialogResult = Answer(f)
                If result = DialogResult.None Then Continue For ' the Answer function did the work
                Dim btn = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.DialogResult = result)
                If btn IsNot Nothing Then btn.PerformClick() Else f.DialogResult = result
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tmr.Stop()
        tmr.Dispose()
    End Sub
End Class
