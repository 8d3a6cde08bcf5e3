<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cboChoices = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'cboChoices
        '
        Me.cboChoices.FormattingEnabled = True
        Me.cboChoices.Location = New System.Drawing.Point(12, 12)
        Me.cboChoices.Name = "cboChoices"
        Me.cboChoices.Size = New System.Drawing.Size(260, 21)
        Me.cboChoices.TabIndex = 0
        '
        'frmOptions
        '
        Me.ClientSize = New System.Drawing.Size(284, 45)
        Me.Controls.Add(Me.cboChoices)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Options"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboChoices As System.Windows.Forms.ComboBox
End Class
