' Stand-in for two members of Windows Forms that Mono does otherwise than .NET, in the record
' editors frmTraEditor and frmInstParEditor (the only forms that ask the first, and the record
' editors end their ShowDialog the second way):
' - Control.IsKeyLocked(Keys.Insert) throws NotSupportedException under Mono ("keyVal must be
'   CapsLock, NumLock, or ScrollLock"), where .NET returns the Insert toggle; the editors ask it on
'   every key, so any key pressed in them ended the program. Inside these two forms "Control"
'   names the class below: Insert reads as not toggled (Overwrite, as a fresh Windows session
'   shows); the other keys are handed on to Windows Forms.
' - Hide ends a ShowDialog, but Mono gives the forms its ShowDialog disabled their Enabled back
'   only when the dialog closes (Form.OnFormClosed), so after Okay or Cancel (which hide the
'   editor) every window of the program stayed disabled. Here a modal editor that hides gives
'   them back, as .NET does.

Partial Friend Class frmTraEditor
    Private Class Control
        Public Shared Function IsKeyLocked(ByVal keyVal As Keys) As Boolean
            Return MonoFormsStandIn.IsKeyLocked(keyVal)
        End Function
    End Class

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        MonoFormsStandIn.EndModal(Me)
    End Sub
End Class

Partial Friend Class frmInstParEditor
    Private Class Control
        Public Shared Function IsKeyLocked(ByVal keyVal As Keys) As Boolean
            Return MonoFormsStandIn.IsKeyLocked(keyVal)
        End Function
    End Class

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        MonoFormsStandIn.EndModal(Me)
    End Sub
End Class

Friend Module MonoFormsStandIn
    Public Function IsKeyLocked(ByVal keyVal As Keys) As Boolean
        If keyVal = Keys.Insert Then Return False
        Return Global.System.Windows.Forms.Control.IsKeyLocked(keyVal)
    End Function

    ' Mono keeps the forms a ShowDialog disabled in this Form field (absent on .NET: nothing to do).
    Public Sub EndModal(ByVal frm As Form)
        Dim fld As Reflection.FieldInfo = GetType(Form).GetField("disabled_by_showdialog", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If frm.Visible OrElse Not frm.Modal OrElse fld Is Nothing Then Exit Sub
        Dim lstDisabled As ArrayList = fld.GetValue(frm)
        For Each frmOther As Form In lstDisabled
            frmOther.Enabled = True
        Next
        lstDisabled.Clear()
    End Sub
End Module
