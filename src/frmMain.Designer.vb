Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.PB = New System.Windows.Forms.ProgressBar()
        Me.OFD1 = New System.Windows.Forms.OpenFileDialog()
        Me.SFD1 = New System.Windows.Forms.SaveFileDialog()
        Me.sbStatusBar = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PD1 = New System.Windows.Forms.PrintDialog()
        Me.FBD1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.FtD1 = New System.Windows.Forms.FontDialog()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecent = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFilePrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintTraFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintTraOrg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintTraOutput = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditTra = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditInstPar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewPubCBLData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewGE = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewTraFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMeas = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAdjust = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnalyze = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWebTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWebToolsUpdateProg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSendTR = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsImportAtm = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFont = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGetBatLvl = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGetConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGetInstSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConvertOldTotraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCompMeas = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpRegister = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditDistanceFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.sbStatusBar.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PB
        '
        Me.PB.Dock = System.Windows.Forms.DockStyle.Top
        Me.PB.Location = New System.Drawing.Point(0, 24)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(479, 23)
        Me.PB.TabIndex = 1
        Me.PB.Visible = False
        '
        'OFD1
        '
        Me.OFD1.FileName = "OpenFileDialog1"
        '
        'sbStatusBar
        '
        Me.sbStatusBar.AutoSize = False
        Me.sbStatusBar.BackColor = System.Drawing.SystemColors.Control
        Me.sbStatusBar.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbStatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel4})
        Me.sbStatusBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.sbStatusBar.Location = New System.Drawing.Point(0, 67)
        Me.sbStatusBar.Name = "sbStatusBar"
        Me.sbStatusBar.Size = New System.Drawing.Size(479, 22)
        Me.sbStatusBar.SizingGrip = False
        Me.sbStatusBar.TabIndex = 2
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(0, 17)
        '
        'PD1
        '
        Me.PD1.UseEXDialog = True
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNew, Me.mnuRecent, Me.mnuFileOpen, Me.ToolStripSeparator1, Me.mnuFilePrint, Me.ToolStripSeparator2, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "File"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Name = "mnuFileNew"
        Me.mnuFileNew.Size = New System.Drawing.Size(110, 22)
        Me.mnuFileNew.Text = "New"
        '
        'mnuRecent
        '
        Me.mnuRecent.Name = "mnuRecent"
        Me.mnuRecent.Size = New System.Drawing.Size(110, 22)
        Me.mnuRecent.Text = "Recent"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.Size = New System.Drawing.Size(110, 22)
        Me.mnuFileOpen.Text = "Open"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(107, 6)
        '
        'mnuFilePrint
        '
        Me.mnuFilePrint.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrintTraFile, Me.mnuPrintReport})
        Me.mnuFilePrint.Name = "mnuFilePrint"
        Me.mnuFilePrint.Size = New System.Drawing.Size(110, 22)
        Me.mnuFilePrint.Text = "Print"
        '
        'mnuPrintTraFile
        '
        Me.mnuPrintTraFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrintTraOrg, Me.mnuPrintTraOutput})
        Me.mnuPrintTraFile.Name = "mnuPrintTraFile"
        Me.mnuPrintTraFile.Size = New System.Drawing.Size(111, 22)
        Me.mnuPrintTraFile.Text = "Tra File"
        '
        'mnuPrintTraOrg
        '
        Me.mnuPrintTraOrg.Name = "mnuPrintTraOrg"
        Me.mnuPrintTraOrg.Size = New System.Drawing.Size(116, 22)
        Me.mnuPrintTraOrg.Text = "Original"
        '
        'mnuPrintTraOutput
        '
        Me.mnuPrintTraOutput.Name = "mnuPrintTraOutput"
        Me.mnuPrintTraOutput.Size = New System.Drawing.Size(116, 22)
        Me.mnuPrintTraOutput.Text = "Output"
        '
        'mnuPrintReport
        '
        Me.mnuPrintReport.Name = "mnuPrintReport"
        Me.mnuPrintReport.Size = New System.Drawing.Size(111, 22)
        Me.mnuPrintReport.Text = "Report"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(107, 6)
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(110, 22)
        Me.mnuFileExit.Text = "Exit"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditTra, Me.mnuEditInstPar, Me.mnuEditDistanceFile})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(39, 20)
        Me.mnuEdit.Text = "Edit"
        '
        'mnuEditTra
        '
        Me.mnuEditTra.Name = "mnuEditTra"
        Me.mnuEditTra.Size = New System.Drawing.Size(152, 22)
        Me.mnuEditTra.Text = "Tra File"
        '
        'mnuEditInstPar
        '
        Me.mnuEditInstPar.Name = "mnuEditInstPar"
        Me.mnuEditInstPar.Size = New System.Drawing.Size(152, 22)
        Me.mnuEditInstPar.Text = "Inst.par File"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewPubCBLData, Me.mnuViewGE, Me.mnuViewTraFile})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(44, 20)
        Me.mnuView.Text = "View"
        '
        'mnuViewPubCBLData
        '
        Me.mnuViewPubCBLData.Name = "mnuViewPubCBLData"
        Me.mnuViewPubCBLData.Size = New System.Drawing.Size(146, 22)
        Me.mnuViewPubCBLData.Text = "Pub CBL Data"
        '
        'mnuViewGE
        '
        Me.mnuViewGE.Name = "mnuViewGE"
        Me.mnuViewGE.Size = New System.Drawing.Size(146, 22)
        Me.mnuViewGE.Text = "Google Earth"
        '
        'mnuViewTraFile
        '
        Me.mnuViewTraFile.Name = "mnuViewTraFile"
        Me.mnuViewTraFile.Size = New System.Drawing.Size(146, 22)
        Me.mnuViewTraFile.Text = "Tra File"
        '
        'mnuMeas
        '
        Me.mnuMeas.Name = "mnuMeas"
        Me.mnuMeas.Size = New System.Drawing.Size(64, 20)
        Me.mnuMeas.Text = "Measure"
        '
        'mnuAdjust
        '
        Me.mnuAdjust.Name = "mnuAdjust"
        Me.mnuAdjust.Size = New System.Drawing.Size(53, 20)
        Me.mnuAdjust.Text = "Adjust"
        '
        'mnuAnalyze
        '
        Me.mnuAnalyze.Name = "mnuAnalyze"
        Me.mnuAnalyze.Size = New System.Drawing.Size(60, 20)
        Me.mnuAnalyze.Text = "Analyze"
        '
        'mnuWebTools
        '
        Me.mnuWebTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWebToolsUpdateProg, Me.mnuSendTR})
        Me.mnuWebTools.Name = "mnuWebTools"
        Me.mnuWebTools.Size = New System.Drawing.Size(74, 20)
        Me.mnuWebTools.Text = "Web Tools"
        '
        'mnuWebToolsUpdateProg
        '
        Me.mnuWebToolsUpdateProg.Name = "mnuWebToolsUpdateProg"
        Me.mnuWebToolsUpdateProg.Size = New System.Drawing.Size(181, 22)
        Me.mnuWebToolsUpdateProg.Text = "Update Program"
        '
        'mnuSendTR
        '
        Me.mnuSendTR.Name = "mnuSendTR"
        Me.mnuSendTR.Size = New System.Drawing.Size(181, 22)
        Me.mnuSendTR.Text = "Send Trouble Report"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuMeas, Me.mnuAnalyze, Me.mnuAdjust, Me.mnuTools, Me.mnuWebTools, Me.mnuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(479, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsImportAtm, Me.mnuFont, Me.mnuGetBatLvl, Me.mnuGetConfig, Me.mnuGetInstSet, Me.ConvertOldTotraToolStripMenuItem, Me.mnuCompMeas})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(47, 20)
        Me.mnuTools.Text = "Tools"
        '
        'mnuToolsImportAtm
        '
        Me.mnuToolsImportAtm.Name = "mnuToolsImportAtm"
        Me.mnuToolsImportAtm.Size = New System.Drawing.Size(204, 22)
        Me.mnuToolsImportAtm.Text = "Import Atm Data"
        '
        'mnuFont
        '
        Me.mnuFont.Name = "mnuFont"
        Me.mnuFont.Size = New System.Drawing.Size(204, 22)
        Me.mnuFont.Text = "Font"
        '
        'mnuGetBatLvl
        '
        Me.mnuGetBatLvl.Name = "mnuGetBatLvl"
        Me.mnuGetBatLvl.Size = New System.Drawing.Size(204, 22)
        Me.mnuGetBatLvl.Text = "Get Inst Batt Level"
        '
        'mnuGetConfig
        '
        Me.mnuGetConfig.Name = "mnuGetConfig"
        Me.mnuGetConfig.Size = New System.Drawing.Size(204, 22)
        Me.mnuGetConfig.Text = "Get Inst Configuration"
        '
        'mnuGetInstSet
        '
        Me.mnuGetInstSet.Name = "mnuGetInstSet"
        Me.mnuGetInstSet.Size = New System.Drawing.Size(204, 22)
        Me.mnuGetInstSet.Text = "Get Inst Settings"
        '
        'ConvertOldTotraToolStripMenuItem
        '
        Me.ConvertOldTotraToolStripMenuItem.Name = "ConvertOldTotraToolStripMenuItem"
        Me.ConvertOldTotraToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.ConvertOldTotraToolStripMenuItem.Text = "Convert .dat to .tra"
        '
        'mnuCompMeas
        '
        Me.mnuCompMeas.Name = "mnuCompMeas"
        Me.mnuCompMeas.Size = New System.Drawing.Size(204, 22)
        Me.mnuCompMeas.Text = "Compare Measurements"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCalHelp, Me.mnuHelpAbout, Me.mnuHelpRegister})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelp.Text = "Help"
        '
        'mnuCalHelp
        '
        Me.mnuCalHelp.Name = "mnuCalHelp"
        Me.mnuCalHelp.Size = New System.Drawing.Size(157, 22)
        Me.mnuCalHelp.Text = "Calibrate Help"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(157, 22)
        Me.mnuHelpAbout.Text = "About Calibrate"
        '
        'mnuHelpRegister
        '
        Me.mnuHelpRegister.Name = "mnuHelpRegister"
        Me.mnuHelpRegister.Size = New System.Drawing.Size(157, 22)
        Me.mnuHelpRegister.Text = "Register"
        '
        'mnuEditDistanceFile
        '
        Me.mnuEditDistanceFile.Name = "mnuEditDistanceFile"
        Me.mnuEditDistanceFile.Size = New System.Drawing.Size(177, 22)
        Me.mnuEditDistanceFile.Text = "Create Distance File"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(479, 89)
        Me.Controls.Add(Me.sbStatusBar)
        Me.Controls.Add(Me.PB)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Calibrate"
        Me.sbStatusBar.ResumeLayout(False)
        Me.sbStatusBar.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PB As System.Windows.Forms.ProgressBar
    Friend WithEvents OFD1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SFD1 As System.Windows.Forms.SaveFileDialog
    Public WithEvents sbStatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PD1 As System.Windows.Forms.PrintDialog
    Friend WithEvents FBD1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents FtD1 As System.Windows.Forms.FontDialog
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRecent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFilePrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintTraFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditTra As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewPubCBLData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewGE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMeas As System.Windows.Forms.ToolStripMenuItem
End Class
