<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectPoints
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
        Me.lstPoints = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'lstPoints
        '
        Me.lstPoints.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstPoints.FormattingEnabled = True
        Me.lstPoints.Name = "lstPoints"
        Me.lstPoints.TabIndex = 0
        '
        'frmSelectPoints
        '
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.Controls.Add(Me.lstPoints)
        Me.Name = "frmSelectPoints"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Points"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstPoints As System.Windows.Forms.ListBox
End Class
