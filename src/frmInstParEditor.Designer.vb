<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInstParEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public WithEvents SB As StatusStrip
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInstParEditor))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SB = New System.Windows.Forms.StatusStrip()
        Me.Panel0 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Panel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.DGV1 = New System.Windows.Forms.DataGridView()
        Me.colLabel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colText = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.txtViewError = New System.Windows.Forms.RichTextBox()
        Me.btnKeyBd = New System.Windows.Forms.Button()
        Me.SB.SuspendLayout()
        CType(Me.DGV1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SB
        '
        Me.SB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SB.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Panel0, Me.Panel1})
        Me.SB.Location = New System.Drawing.Point(0, 151)
        Me.SB.Name = "SB"
        Me.SB.Size = New System.Drawing.Size(688, 22)
        Me.SB.TabIndex = 46
        '
        'Panel0
        '
        Me.Panel0.AutoSize = False
        Me.Panel0.BackColor = System.Drawing.Color.White
        Me.Panel0.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.Panel0.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.Panel0.Name = "Panel0"
        Me.Panel0.Size = New System.Drawing.Size(100, 17)
        '
        'Panel1
        '
        Me.Panel1.AutoSize = False
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.Panel1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(100, 17)
        '
        'DGV1
        '
        Me.DGV1.AllowDrop = True
        Me.DGV1.AllowUserToAddRows = False
        Me.DGV1.AllowUserToDeleteRows = False
        Me.DGV1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DGV1.BackgroundColor = System.Drawing.Color.White
        Me.DGV1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colLabel, Me.colText})
        Me.DGV1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.DGV1.Location = New System.Drawing.Point(0, 72)
        Me.DGV1.Name = "DGV1"
        Me.DGV1.Size = New System.Drawing.Size(688, 28)
        Me.DGV1.TabIndex = 48
        '
        'colLabel
        '
        Me.colLabel.HeaderText = "colLabel"
        Me.colLabel.Name = "colLabel"
        Me.colLabel.ReadOnly = True
        Me.colLabel.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colText
        '
        Me.colText.HeaderText = "Item"
        Me.colText.MaxInputLength = 78
        Me.colText.Name = "colText"
        Me.colText.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdSave.BackColor = System.Drawing.Color.White
        Me.cmdSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.Location = New System.Drawing.Point(192, 108)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(120, 31)
        Me.cmdSave.TabIndex = 49
        Me.cmdSave.Text = "Okay"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdExit.BackColor = System.Drawing.Color.White
        Me.cmdExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.Location = New System.Drawing.Point(376, 108)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(120, 31)
        Me.cmdExit.TabIndex = 50
        Me.cmdExit.Text = "Cancel"
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'txtViewError
        '
        Me.txtViewError.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtViewError.Location = New System.Drawing.Point(0, 0)
        Me.txtViewError.Name = "txtViewError"
        Me.txtViewError.Size = New System.Drawing.Size(688, 72)
        Me.txtViewError.TabIndex = 51
        Me.txtViewError.Text = ""
        '
        'btnKeyBd
        '
        Me.btnKeyBd.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnKeyBd.BackColor = System.Drawing.Color.White
        Me.btnKeyBd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnKeyBd.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnKeyBd.Location = New System.Drawing.Point(600, 108)
        Me.btnKeyBd.Name = "btnKeyBd"
        Me.btnKeyBd.Size = New System.Drawing.Size(72, 31)
        Me.btnKeyBd.TabIndex = 52
        Me.btnKeyBd.Text = "KEYB"
        Me.btnKeyBd.UseVisualStyleBackColor = False
        '
        'frmInstParEditor
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(688, 173)
        Me.Controls.Add(Me.btnKeyBd)
        Me.Controls.Add(Me.txtViewError)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.DGV1)
        Me.Controls.Add(Me.SB)
        Me.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmInstParEditor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "inst.par File Editor"
        Me.SB.ResumeLayout(False)
        Me.SB.PerformLayout()
        CType(Me.DGV1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DGV1 As DataGridView
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdExit As Button
    Friend WithEvents Panel0 As ToolStripStatusLabel
    Friend WithEvents Panel1 As ToolStripStatusLabel
    Friend WithEvents txtViewError As RichTextBox
    Friend WithEvents colLabel As DataGridViewTextBoxColumn
    Friend WithEvents colText As DataGridViewTextBoxColumn
    Friend WithEvents btnKeyBd As Button
End Class
