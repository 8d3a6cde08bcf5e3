<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataSet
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
        Me.lblProjTitle = New System.Windows.Forms.Label()
        Me.txtProjTitle = New System.Windows.Forms.TextBox()
        Me.lblCOPName = New System.Windows.Forms.Label()
        Me.txtCOPName = New System.Windows.Forms.TextBox()
        Me.lblAccType = New System.Windows.Forms.Label()
        Me.cboAccType = New System.Windows.Forms.ComboBox()
        Me.lblAccession = New System.Windows.Forms.Label()
        Me.txtAccession = New System.Windows.Forms.TextBox()
        Me.lblLine = New System.Windows.Forms.Label()
        Me.txtLine = New System.Windows.Forms.TextBox()
        Me.lblJobCode = New System.Windows.Forms.Label()
        Me.txtJobCode = New System.Windows.Forms.TextBox()
        Me.lblAgcyGrp = New System.Windows.Forms.Label()
        Me.cboAgcyGrp = New System.Windows.Forms.ComboBox()
        Me.lblAgency = New System.Windows.Forms.Label()
        Me.cboAgency = New System.Windows.Forms.ComboBox()
        Me.lblAgcyName = New System.Windows.Forms.Label()
        Me.txtAgcyName = New System.Windows.Forms.TextBox()
        Me.lblComment = New System.Windows.Forms.Label()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblProjTitle
        '
        Me.lblProjTitle.Location = New System.Drawing.Point(12, 15)
        Me.lblProjTitle.Name = "lblProjTitle"
        Me.lblProjTitle.Size = New System.Drawing.Size(150, 20)
        Me.lblProjTitle.TabIndex = 0
        Me.lblProjTitle.Text = "CBL Designation"
        '
        'txtProjTitle
        '
        Me.txtProjTitle.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtProjTitle.Location = New System.Drawing.Point(170, 12)
        Me.txtProjTitle.MaxLength = 38
        Me.txtProjTitle.Name = "txtProjTitle"
        Me.txtProjTitle.Size = New System.Drawing.Size(340, 21)
        Me.txtProjTitle.TabIndex = 1
        '
        'lblCOPName
        '
        Me.lblCOPName.Location = New System.Drawing.Point(12, 45)
        Me.lblCOPName.Name = "lblCOPName"
        Me.lblCOPName.Size = New System.Drawing.Size(150, 20)
        Me.lblCOPName.TabIndex = 2
        Me.lblCOPName.Text = "Party Chief"
        '
        'txtCOPName
        '
        Me.txtCOPName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCOPName.Location = New System.Drawing.Point(170, 42)
        Me.txtCOPName.MaxLength = 35
        Me.txtCOPName.Name = "txtCOPName"
        Me.txtCOPName.Size = New System.Drawing.Size(340, 21)
        Me.txtCOPName.TabIndex = 3
        '
        'lblAccType
        '
        Me.lblAccType.Location = New System.Drawing.Point(12, 75)
        Me.lblAccType.Name = "lblAccType"
        Me.lblAccType.Size = New System.Drawing.Size(150, 20)
        Me.lblAccType.TabIndex = 4
        Me.lblAccType.Text = "Accession Type"
        '
        'cboAccType
        '
        Me.cboAccType.FormattingEnabled = True
        Me.cboAccType.Items.AddRange(New Object() {"A", "D", "G", "GPS", "GTZ", "L", "ON", "P", "T", "TG", "W"})
        Me.cboAccType.Location = New System.Drawing.Point(170, 72)
        Me.cboAccType.MaxLength = 3
        Me.cboAccType.Name = "cboAccType"
        Me.cboAccType.Size = New System.Drawing.Size(60, 21)
        Me.cboAccType.TabIndex = 5
        '
        'lblAccession
        '
        Me.lblAccession.Location = New System.Drawing.Point(12, 105)
        Me.lblAccession.Name = "lblAccession"
        Me.lblAccession.Size = New System.Drawing.Size(150, 20)
        Me.lblAccession.TabIndex = 6
        Me.lblAccession.Text = "Accession Number"
        '
        'txtAccession
        '
        Me.txtAccession.Location = New System.Drawing.Point(170, 102)
        Me.txtAccession.MaxLength = 8
        Me.txtAccession.Name = "txtAccession"
        Me.txtAccession.Size = New System.Drawing.Size(100, 21)
        Me.txtAccession.TabIndex = 7
        '
        'lblLine
        '
        Me.lblLine.Location = New System.Drawing.Point(12, 135)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(150, 20)
        Me.lblLine.TabIndex = 8
        Me.lblLine.Text = "Line (Part Code)"
        '
        'txtLine
        '
        Me.txtLine.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLine.Location = New System.Drawing.Point(170, 132)
        Me.txtLine.MaxLength = 4
        Me.txtLine.Name = "txtLine"
        Me.txtLine.Size = New System.Drawing.Size(60, 21)
        Me.txtLine.TabIndex = 9
        '
        'lblJobCode
        '
        Me.lblJobCode.Location = New System.Drawing.Point(12, 165)
        Me.lblJobCode.Name = "lblJobCode"
        Me.lblJobCode.Size = New System.Drawing.Size(150, 20)
        Me.lblJobCode.TabIndex = 10
        Me.lblJobCode.Text = "Job Code"
        '
        'txtJobCode
        '
        Me.txtJobCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtJobCode.Location = New System.Drawing.Point(170, 162)
        Me.txtJobCode.MaxLength = 2
        Me.txtJobCode.Name = "txtJobCode"
        Me.txtJobCode.Size = New System.Drawing.Size(40, 21)
        Me.txtJobCode.TabIndex = 11
        '
        'lblAgcyGrp
        '
        Me.lblAgcyGrp.Location = New System.Drawing.Point(12, 195)
        Me.lblAgcyGrp.Name = "lblAgcyGrp"
        Me.lblAgcyGrp.Size = New System.Drawing.Size(150, 20)
        Me.lblAgcyGrp.TabIndex = 12
        Me.lblAgcyGrp.Text = "Agency Group"
        '
        'cboAgcyGrp
        '
        Me.cboAgcyGrp.FormattingEnabled = True
        Me.cboAgcyGrp.Items.AddRange(New Object() {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M"})
        Me.cboAgcyGrp.Location = New System.Drawing.Point(170, 192)
        Me.cboAgcyGrp.MaxLength = 1
        Me.cboAgcyGrp.Name = "cboAgcyGrp"
        Me.cboAgcyGrp.Size = New System.Drawing.Size(50, 21)
        Me.cboAgcyGrp.TabIndex = 13
        '
        'lblAgency
        '
        Me.lblAgency.Location = New System.Drawing.Point(12, 225)
        Me.lblAgency.Name = "lblAgency"
        Me.lblAgency.Size = New System.Drawing.Size(150, 20)
        Me.lblAgency.TabIndex = 14
        Me.lblAgency.Text = "Agency Code"
        '
        'cboAgency
        '
        Me.cboAgency.FormattingEnabled = True
        Me.cboAgency.Location = New System.Drawing.Point(170, 222)
        Me.cboAgency.MaxLength = 6
        Me.cboAgency.Name = "cboAgency"
        Me.cboAgency.Size = New System.Drawing.Size(90, 21)
        Me.cboAgency.TabIndex = 15
        '
        'lblAgcyName
        '
        Me.lblAgcyName.Location = New System.Drawing.Point(12, 255)
        Me.lblAgcyName.Name = "lblAgcyName"
        Me.lblAgcyName.Size = New System.Drawing.Size(150, 20)
        Me.lblAgcyName.TabIndex = 16
        Me.lblAgcyName.Text = "Agency Name"
        '
        'txtAgcyName
        '
        Me.txtAgcyName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtAgcyName.Location = New System.Drawing.Point(170, 252)
        Me.txtAgcyName.MaxLength = 80
        Me.txtAgcyName.Name = "txtAgcyName"
        Me.txtAgcyName.Size = New System.Drawing.Size(340, 21)
        Me.txtAgcyName.TabIndex = 17
        '
        'lblComment
        '
        Me.lblComment.Location = New System.Drawing.Point(12, 285)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(150, 20)
        Me.lblComment.TabIndex = 18
        Me.lblComment.Text = "Comment"
        '
        'txtComment
        '
        Me.txtComment.Location = New System.Drawing.Point(170, 282)
        Me.txtComment.MaxLength = 78
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(340, 21)
        Me.txtComment.TabIndex = 19
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(220, 318)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 26)
        Me.btnOK.TabIndex = 20
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmDataSet
        '
        Me.ClientSize = New System.Drawing.Size(524, 358)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.lblComment)
        Me.Controls.Add(Me.txtAgcyName)
        Me.Controls.Add(Me.lblAgcyName)
        Me.Controls.Add(Me.cboAgency)
        Me.Controls.Add(Me.lblAgency)
        Me.Controls.Add(Me.cboAgcyGrp)
        Me.Controls.Add(Me.lblAgcyGrp)
        Me.Controls.Add(Me.txtJobCode)
        Me.Controls.Add(Me.lblJobCode)
        Me.Controls.Add(Me.txtLine)
        Me.Controls.Add(Me.lblLine)
        Me.Controls.Add(Me.txtAccession)
        Me.Controls.Add(Me.lblAccession)
        Me.Controls.Add(Me.cboAccType)
        Me.Controls.Add(Me.lblAccType)
        Me.Controls.Add(Me.txtCOPName)
        Me.Controls.Add(Me.lblCOPName)
        Me.Controls.Add(Me.txtProjTitle)
        Me.Controls.Add(Me.lblProjTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDataSet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data Set"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblProjTitle As System.Windows.Forms.Label
    Friend WithEvents txtProjTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblCOPName As System.Windows.Forms.Label
    Friend WithEvents txtCOPName As System.Windows.Forms.TextBox
    Friend WithEvents lblAccType As System.Windows.Forms.Label
    Friend WithEvents cboAccType As System.Windows.Forms.ComboBox
    Friend WithEvents lblAccession As System.Windows.Forms.Label
    Friend WithEvents txtAccession As System.Windows.Forms.TextBox
    Friend WithEvents lblLine As System.Windows.Forms.Label
    Friend WithEvents txtLine As System.Windows.Forms.TextBox
    Friend WithEvents lblJobCode As System.Windows.Forms.Label
    Friend WithEvents txtJobCode As System.Windows.Forms.TextBox
    Friend WithEvents lblAgcyGrp As System.Windows.Forms.Label
    Friend WithEvents cboAgcyGrp As System.Windows.Forms.ComboBox
    Friend WithEvents lblAgency As System.Windows.Forms.Label
    Friend WithEvents cboAgency As System.Windows.Forms.ComboBox
    Friend WithEvents lblAgcyName As System.Windows.Forms.Label
    Friend WithEvents txtAgcyName As System.Windows.Forms.TextBox
    Friend WithEvents lblComment As System.Windows.Forms.Label
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
