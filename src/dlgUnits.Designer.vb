<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgUnits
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
        Me.lblDistHtUnits = New System.Windows.Forms.Label()
        Me.cboDistHtUnits = New System.Windows.Forms.ComboBox()
        Me.cboTempUnits = New System.Windows.Forms.ComboBox()
        Me.lblTempUnits = New System.Windows.Forms.Label()
        Me.cboWindSpUnits = New System.Windows.Forms.ComboBox()
        Me.lblWindSpUnits = New System.Windows.Forms.Label()
        Me.cboSPCZone = New System.Windows.Forms.ComboBox()
        Me.lblSPCZone = New System.Windows.Forms.Label()
        Me.cboHorzDatum = New System.Windows.Forms.ComboBox()
        Me.lblHorzDatum = New System.Windows.Forms.Label()
        Me.cboVDatum = New System.Windows.Forms.ComboBox()
        Me.lblVertDatum = New System.Windows.Forms.Label()
        Me.btnOkay = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cboPressUnits = New System.Windows.Forms.ComboBox()
        Me.lblPress = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblDistHtUnits
        '
        Me.lblDistHtUnits.AutoSize = True
        Me.lblDistHtUnits.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDistHtUnits.Location = New System.Drawing.Point(12, 12)
        Me.lblDistHtUnits.Name = "lblDistHtUnits"
        Me.lblDistHtUnits.Size = New System.Drawing.Size(252, 22)
        Me.lblDistHtUnits.TabIndex = 0
        Me.lblDistHtUnits.Text = " Distance/Height Units"
        '
        'cboDistHtUnits
        '
        Me.cboDistHtUnits.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDistHtUnits.FormattingEnabled = True
        Me.cboDistHtUnits.Location = New System.Drawing.Point(270, 9)
        Me.cboDistHtUnits.Name = "cboDistHtUnits"
        Me.cboDistHtUnits.Size = New System.Drawing.Size(94, 26)
        Me.cboDistHtUnits.TabIndex = 1
        '
        'cboTempUnits
        '
        Me.cboTempUnits.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTempUnits.FormattingEnabled = True
        Me.cboTempUnits.Location = New System.Drawing.Point(270, 45)
        Me.cboTempUnits.Name = "cboTempUnits"
        Me.cboTempUnits.Size = New System.Drawing.Size(43, 26)
        Me.cboTempUnits.TabIndex = 3
        '
        'lblTempUnits
        '
        Me.lblTempUnits.AutoSize = True
        Me.lblTempUnits.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTempUnits.Location = New System.Drawing.Point(67, 48)
        Me.lblTempUnits.Name = "lblTempUnits"
        Me.lblTempUnits.Size = New System.Drawing.Size(197, 22)
        Me.lblTempUnits.TabIndex = 2
        Me.lblTempUnits.Text = "Temperature Units"
        '
        'cboWindSpUnits
        '
        Me.cboWindSpUnits.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboWindSpUnits.FormattingEnabled = True
        Me.cboWindSpUnits.Location = New System.Drawing.Point(270, 119)
        Me.cboWindSpUnits.Name = "cboWindSpUnits"
        Me.cboWindSpUnits.Size = New System.Drawing.Size(70, 26)
        Me.cboWindSpUnits.TabIndex = 7
        '
        'lblWindSpUnits
        '
        Me.lblWindSpUnits.AutoSize = True
        Me.lblWindSpUnits.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindSpUnits.Location = New System.Drawing.Point(78, 122)
        Me.lblWindSpUnits.Name = "lblWindSpUnits"
        Me.lblWindSpUnits.Size = New System.Drawing.Size(186, 22)
        Me.lblWindSpUnits.TabIndex = 6
        Me.lblWindSpUnits.Text = "Wind Speed Units"
        '
        'cboSPCZone
        '
        Me.cboSPCZone.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSPCZone.FormattingEnabled = True
        Me.cboSPCZone.Location = New System.Drawing.Point(270, 232)
        Me.cboSPCZone.Name = "cboSPCZone"
        Me.cboSPCZone.Size = New System.Drawing.Size(70, 26)
        Me.cboSPCZone.TabIndex = 13
        '
        'lblSPCZone
        '
        Me.lblSPCZone.AutoSize = True
        Me.lblSPCZone.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPCZone.Location = New System.Drawing.Point(23, 235)
        Me.lblSPCZone.Name = "lblSPCZone"
        Me.lblSPCZone.Size = New System.Drawing.Size(241, 22)
        Me.lblSPCZone.TabIndex = 12
        Me.lblSPCZone.Text = "State Projection Zone"
        '
        'cboHorzDatum
        '
        Me.cboHorzDatum.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboHorzDatum.FormattingEnabled = True
        Me.cboHorzDatum.Location = New System.Drawing.Point(270, 157)
        Me.cboHorzDatum.Name = "cboHorzDatum"
        Me.cboHorzDatum.Size = New System.Drawing.Size(94, 26)
        Me.cboHorzDatum.TabIndex = 9
        '
        'lblHorzDatum
        '
        Me.lblHorzDatum.AutoSize = True
        Me.lblHorzDatum.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHorzDatum.Location = New System.Drawing.Point(78, 160)
        Me.lblHorzDatum.Name = "lblHorzDatum"
        Me.lblHorzDatum.Size = New System.Drawing.Size(186, 22)
        Me.lblHorzDatum.TabIndex = 8
        Me.lblHorzDatum.Text = "Horizontal Datum"
        '
        'cboVDatum
        '
        Me.cboVDatum.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboVDatum.FormattingEnabled = True
        Me.cboVDatum.Location = New System.Drawing.Point(270, 195)
        Me.cboVDatum.Name = "cboVDatum"
        Me.cboVDatum.Size = New System.Drawing.Size(94, 26)
        Me.cboVDatum.TabIndex = 11
        '
        'lblVertDatum
        '
        Me.lblVertDatum.AutoSize = True
        Me.lblVertDatum.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVertDatum.Location = New System.Drawing.Point(100, 198)
        Me.lblVertDatum.Name = "lblVertDatum"
        Me.lblVertDatum.Size = New System.Drawing.Size(164, 22)
        Me.lblVertDatum.TabIndex = 10
        Me.lblVertDatum.Text = "Vertical Datum"
        '
        'btnOkay
        '
        Me.btnOkay.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOkay.Location = New System.Drawing.Point(82, 270)
        Me.btnOkay.Name = "btnOkay"
        Me.btnOkay.Size = New System.Drawing.Size(89, 30)
        Me.btnOkay.TabIndex = 14
        Me.btnOkay.Text = "Okay"
        Me.btnOkay.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(197, 270)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(89, 30)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cboPressUnits
        '
        Me.cboPressUnits.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPressUnits.FormattingEnabled = True
        Me.cboPressUnits.Location = New System.Drawing.Point(270, 82)
        Me.cboPressUnits.Name = "cboPressUnits"
        Me.cboPressUnits.Size = New System.Drawing.Size(56, 26)
        Me.cboPressUnits.TabIndex = 5
        '
        'lblPress
        '
        Me.lblPress.AutoSize = True
        Me.lblPress.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPress.Location = New System.Drawing.Point(100, 85)
        Me.lblPress.Name = "lblPress"
        Me.lblPress.Size = New System.Drawing.Size(164, 22)
        Me.lblPress.TabIndex = 4
        Me.lblPress.Text = "Pressure Units"
        '
        'dlgUnits
        '
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(379, 313)
        Me.ControlBox = False
        Me.Controls.Add(Me.cboPressUnits)
        Me.Controls.Add(Me.lblPress)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOkay)
        Me.Controls.Add(Me.cboVDatum)
        Me.Controls.Add(Me.lblVertDatum)
        Me.Controls.Add(Me.cboHorzDatum)
        Me.Controls.Add(Me.lblHorzDatum)
        Me.Controls.Add(Me.cboSPCZone)
        Me.Controls.Add(Me.lblSPCZone)
        Me.Controls.Add(Me.cboWindSpUnits)
        Me.Controls.Add(Me.lblWindSpUnits)
        Me.Controls.Add(Me.cboTempUnits)
        Me.Controls.Add(Me.lblTempUnits)
        Me.Controls.Add(Me.cboDistHtUnits)
        Me.Controls.Add(Me.lblDistHtUnits)
        Me.KeyPreview = True
        Me.Name = "dlgUnits"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Units"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDistHtUnits As System.Windows.Forms.Label
    Friend WithEvents cboDistHtUnits As System.Windows.Forms.ComboBox
    Friend WithEvents cboTempUnits As System.Windows.Forms.ComboBox
    Friend WithEvents lblTempUnits As System.Windows.Forms.Label
    Friend WithEvents cboWindSpUnits As System.Windows.Forms.ComboBox
    Friend WithEvents lblWindSpUnits As System.Windows.Forms.Label
    Friend WithEvents cboSPCZone As System.Windows.Forms.ComboBox
    Friend WithEvents lblSPCZone As System.Windows.Forms.Label
    Friend WithEvents cboHorzDatum As System.Windows.Forms.ComboBox
    Friend WithEvents lblHorzDatum As System.Windows.Forms.Label
    Friend WithEvents cboVDatum As System.Windows.Forms.ComboBox
    Friend WithEvents lblVertDatum As System.Windows.Forms.Label
    Friend WithEvents btnOkay As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cboPressUnits As System.Windows.Forms.ComboBox
    Friend WithEvents lblPress As System.Windows.Forms.Label
End Class
