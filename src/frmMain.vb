' The designer part of the main window declares its menu items with WithEvents, along with
' form-level state such as an MRUManager, an array of print lines with index, line and page
' counters, header strings, a font and a second frmEdit window. The constructor builds the
' controls, and Dispose releases the component container before the base form tears down.
#Region "Microsoft ® .Net 2.0 Code"
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Drawing

#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers in any part of this partial class attach through Handles clauses,
    ''' and they follow whatever item is later assigned to the field.
    ''' </summary>
    Friend WithEvents mnuAdjust As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAnalyze As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWebTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWebToolsUpdateProg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents mnuTools As ToolStripMenuItem
    Friend WithEvents mnuToolsImportAtm As ToolStripMenuItem
    Friend WithEvents mnuFont As ToolStripMenuItem
    Friend WithEvents mnuGetInstSet As ToolStripMenuItem
    Friend WithEvents mnuGetBatLvl As ToolStripMenuItem
    Friend WithEvents mnuGetConfig As ToolStripMenuItem
    Friend WithEvents mnuPrintTraOrg As ToolStripMenuItem
    Friend WithEvents mnuPrintTraOutput As ToolStripMenuItem
    Friend WithEvents mnuViewTraFile As ToolStripMenuItem
    Friend WithEvents mnuHelp As ToolStripMenuItem
    Friend WithEvents mnuCalHelp As ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As ToolStripMenuItem
    Friend WithEvents ConvertOldTotraToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuCompMeas As ToolStripMenuItem
    Friend WithEvents mnuEditInstPar As ToolStripMenuItem
    Friend WithEvents mnuSendTR As ToolStripMenuItem
    Friend WithEvents mnuHelpRegister As ToolStripMenuItem
    Friend WithEvents mnuEditDistanceFile As ToolStripMenuItem

#Region "Declare Variables"

    Dim mruMan As MRUManager
    ''' <summary>
    ''' Public, so code outside this form can fill or read the lines directly.
    ''' </summary>
    Public arrPrint() As String
    Private intArrayIndex As Long
    Private intMaxLines As Short
    Private intPgNum As Short
    Public strHeader1 As String, strHeader2 As String
    Private PF As Font
    Private blnTravViewActive As Boolean
    Private frmTravView As frmEdit

#End Region

#Region "Calibrate Main Form"

    Private m_Recent As EventHandler

    ''' <summary>
    ''' InitializeComponent must run first, before any menu field is touched, or they are still
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from finalization, where managed objects must
            ' not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Inside Finally, the base form is disposed even if releasing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class
