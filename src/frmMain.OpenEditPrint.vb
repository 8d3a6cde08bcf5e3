' Handles the main form's file work: opening a TRA file with the .des station file it uses,
' loading it into the editor, inserting or editing single records, and printing arrays of lines.
' Opening runs from the menu or the recent-file list into OpenFile, which asks for the .des file,
' derives its companion file names, resets dependent forms and then reads the TRA file. Editing
' passes a record to a record-editor dialog and reads the result back from that dialog's Tag,
' where an empty Tag means nothing is written. Printing runs PrintDoc, which fills form-level
' fields and then drives the PrintPage handler once per page.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Drawing.Printing
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one record and puts it into the editor text. The record comes from the clipboard or
    ''' from a record-editor dialog chosen by the edited file's extension. If no text results, only
    ''' the append at the end runs, and appending an empty string leaves the text unchanged.
    ''' </summary>
    Public Sub InsertLine()
        Dim intLnPos As Integer
        Dim strTraFName As String = ""
        Dim strFileExt As String = ""
        Dim strRet As String = ""
        Dim strRecType As String = ""

        Dim intPos As Integer

        On Error GoTo sysErr
        ' The extension is the last three characters, lowercased, so "job.TRA" gives "tra". Names
        ' with other extensions fall through both Select Cases, leaving strRet empty.
        strFileExt = LCase(Strings.Right(frmEdit.EditFileName, 3))

        Dim intAnswer As Integer
        intAnswer = MsgBox("Insert from the clipboard?", MsgBoxStyle.YesNo, "Insert")
        Select Case intAnswer
            Case MsgBoxResult.Yes
                ' Clipboard text is inserted exactly as it is, with no line ending added.
                strRet = Clipboard.GetText

            Case Else
                Select Case strFileExt
                    Case "tra"
                        ' Any answer outside the listed letters, including a cancelled box, leaves
                        ' strRet empty.
                        strRecType = UCase(InputBox("Enter record type: (C, D, H, I, J, P, T, U) ", "Insert Record"))
                        Select Case strRecType
                            Case "C", "D", "H", "I", "J", "P", "T", "U"
                                ' The editor is seeded with the record type and a space, such as
                                ' "C ". Its result comes back through Tag, with a CRLF added so it
                                ' forms a whole line.
                                strRet = strRecType & " "
                                frmTraEditor.SetUpForm(strRet, intLnPos)
                                frmTraEditor.ShowDialog(Me)
                                If frmTraEditor.Tag <> "" Then
                                    strRet = frmTraEditor.Tag & vbCrLf
                                Else
                                    strRet = ""
                                End If
                            Case Else
                        End Select
                    Case "par"
                        strRet = strRecType & " "
                        frmInstParEditor.SetUpForm(strRet, intLnPos)
                        frmInstParEditor.ShowDialog(Me)
                        If frmInstParEditor.Tag <> "" Then
                            strRet = frmInstParEditor.Tag & vbCrLf
                        Else
                            strRet = ""
                        End If

                    Case Else
                End Select
        End Select



        ' With a selection, the new record goes in front of the selected text and the caret
        ' returns to where the selection began. Without one, it is appended to the end of the
        ' text.
        If (frmEdit.txtEdit.SelectedText.Length > 0) And (strRet <> "") Then
            intPos = frmEdit.txtEdit.SelectionStart
            frmEdit.txtEdit.SelectedText = strRet & frmEdit.txtEdit.SelectedText
            frmEdit.txtEdit.SelectionStart = intPos
            frmEdit.ChangesNotSaved = True
        Else
            frmEdit.txtEdit.Text = frmEdit.txtEdit.Text & strRet
        End If

        Exit Sub
sysErr:
        FileClose()
        MsgBox(Err.Description & vbCrLf & strTraFName)
        SaveErrorInfo(Err.Description, strTraFName, Name, "InsertLine")

    End Sub

    Public Sub ExecSpec()

    End Sub

    ''' <summary>
    ''' Prints arrArtStr after the user confirms a print dialog, choosing font size, lines per page
    ''' and orientation from the longest line. Cancelling the dialog returns without printing and
    ''' leaves strErrMsg unchanged. Errors are passed back through strErrMsg rather than shown.
    ''' </summary>
    Public Sub PrintDoc(strHeader1 As String, strHeader2 As String, ByRef arrPrtStr() As String,
                        ByRef strErrMsg As String)
        Dim intMaxLineLen As Short

        Try
            ' The dialog starts from the document's current settings, and the document keeps the
            ' user's choice only on OK.
            PD1.PrinterSettings = PrintDocument1.PrinterSettings
            If PD1.ShowDialog() = DialogResult.OK Then
                PrintDocument1.PrinterSettings = PD1.PrinterSettings
            Else
                Exit Sub
            End If

            ' The lines and headers are copied into the form-level fields because the PrintPage
            ' handler reads them from there, not from these arguments.
            Me.strHeader1 = strHeader1 : Me.strHeader2 = strHeader2
            ReDim arrPrint(UBound(arrPrtStr))
            For intArrayIndex = LBound(arrPrtStr) To UBound(arrPrtStr)
                If Len(arrPrtStr(intArrayIndex)) > intMaxLineLen Then intMaxLineLen = Len(arrPrtStr(intArrayIndex))
                arrPrint(intArrayIndex) = arrPrtStr(intArrayIndex)
            Next

            ' Each band sets font size, lines per page and orientation together. For example, a
            ' longest line of 100 characters falls in 81 To 124 and gives Courier New 10, 40 lines
            ' per page, landscape. intMaxLineLen starts at 0, so an all-empty array takes the
            ' first band.
            Select Case intMaxLineLen
                Case Is <= 75
                    PF = New Font("Courier New", 12)
                    intMaxLines = 50
                    PrintDocument1.DefaultPageSettings.Landscape = False
                Case 76 To 80
                    PF = New Font("Courier New", 10)
                    intMaxLines = 50
                    PrintDocument1.DefaultPageSettings.Landscape = False
                Case 81 To 124
                    PF = New Font("Courier New", 10)
                    intMaxLines = 40
                    PrintDocument1.DefaultPageSettings.Landscape = True
                Case Is > 124
                    PF = New Font("Courier New", 8)
                    intMaxLines = 62
                    PrintDocument1.DefaultPageSettings.Landscape = True

            End Select
            intArrayIndex = 0
            intPgNum = 1
            ' Print raises BeginPrint and then one PrintPage per page before it returns. By then
            ' intPgNum holds the number of pages produced.
            PrintDocument1.Print()
            MsgBox(intPgNum & " Pages sent to printer")
        Catch ex As Exception
            FileClose()
            strErrMsg = Err.Description
        End Try
    End Sub

    ''' <summary>
    ''' Resets the shared line index and page counter for each print job. PrintPage relies on both
    ''' starting at 0 and 1.
    ''' </summary>
    Private Sub PrintDocument1_BeginPrint(sender As System.Object, e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        intArrayIndex = 0
        intPgNum = 1

    End Sub

    ''' <summary>
    ''' Draws one page: an optional heading on the first page, then lines from arrPrint starting at
    ''' intArrayIndex. The index carries over between calls, so each page resumes where the last one
    ''' stopped.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim MaxWidth As Integer
        Dim MaxHeight As Integer
        Dim MarginLeft As Integer
        Dim MarginBottom As Integer
        Dim MarginRight As Integer
        Dim MarginTop As Integer
        Dim PageWidth As Integer
        Dim PageHeight As Integer
        Dim stHdrLen As Integer
        Dim stHdrHgt As Integer
        Dim intX As Integer
        Dim intY As Integer

        On Error GoTo sysErr
        Dim shtRow As Short
        Dim intStartLine As Integer

        ' Left and top margins are fixed at 50. Right and bottom come from the page settings.
        With PrintDocument1.DefaultPageSettings.Margins()
            MarginLeft = 50
            MarginRight = .Right
            MarginTop = 50
            MarginBottom = .Bottom
        End With

        With PrintDocument1.DefaultPageSettings.PaperSize
            MaxWidth = .Width - MarginLeft - MarginRight
            MaxHeight = .Height - MarginTop - MarginBottom
            PageWidth = .Width
            PageHeight = .Height
        End With

        ' For landscape the paper's width and height swap roles, so the text area and the centring
        ' use the rotated page.
        If PrintDocument1.DefaultPageSettings.Landscape Then
            With PrintDocument1.DefaultPageSettings.PaperSize
                MaxWidth = .Height - MarginTop - MarginBottom
                MaxHeight = .Width - MarginRight - MarginLeft
                PageWidth = .Height
                PageHeight = .Width
            End With
        End If

        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        ' Headers are drawn only on the first page, while no line has been printed yet, centred
        ' across the page in row 1 and row 3. The body then starts at row 3 with one header, row 5
        ' with two, and row 1 otherwise.
        If (intArrayIndex = 0) And (strHeader1 <> "") Then
            stHdrLen = e.Graphics.MeasureString(strHeader1, PF).Width
            stHdrHgt = e.Graphics.MeasureString(strHeader1, PF).Height
            ' Centring example: a page width of 850 and a heading width of 300 gives x = 275.
            intX = (PageWidth - stHdrLen) / 2
            intY = MarginTop + stHdrHgt
            e.Graphics.DrawString(strHeader1, PF, Brushes.Black, intX, intY)

            intStartLine = 3
            If strHeader2 <> "" Then
                stHdrLen = e.Graphics.MeasureString(strHeader2, PF).Width
                stHdrHgt = e.Graphics.MeasureString(strHeader2, PF).Height
                intX = (PageWidth - stHdrLen) / 2
                intY = intY + stHdrHgt * 2
                e.Graphics.DrawString(strHeader2, PF, Brushes.Black, intX, intY)
                intStartLine = 5
            End If

            intY += stHdrHgt * 2
        Else
            intStartLine = 1
        End If

        intX = MarginLeft
        ' With no header drawn, the row height is that of one line of PF (an empty string measures
        ' 0). Locals reset on every page, so each later page measures it again.
        If stHdrHgt = 0 Then stHdrHgt = e.Graphics.MeasureString("X", PF).Height

        ' Each row sits at MarginTop plus row times line height. With two headings and 50 lines
        ' per page, rows 5 to 50 hold 46 lines on the first page, and later pages hold 50.
        For shtRow = intStartLine To intMaxLines
            intY = MarginTop + shtRow * stHdrHgt
            ' A line starting with a form feed, Chr(12), ends the page early. That line is skipped
            ' rather than printed, and the page counts as full: the next one starts after it.
            If Strings.Left(arrPrint(intArrayIndex), 1) = Chr(12) Then
                intArrayIndex += 1
                ' Setting shtRow past intMaxLines makes the end-of-page test below treat this page
                ' as full, just as a loop that ran to the last row would.
                shtRow = intMaxLines + 1
                Exit For
            Else
                e.Graphics.DrawString(arrPrint(intArrayIndex), PF, Brushes.Black, intX, intY)
            End If

            ' Leaving the loop on the last line keeps the index at UBound. The test below uses
            ' this to tell that everything has been printed.
            If intArrayIndex = UBound(arrPrint) Then
                Exit For
            Else
                intArrayIndex += 1
            End If
        Next

        ' HasMorePages must be set on every page. Each extra page adds one to intPgNum, which
        ' PrintDoc reports as the page count. A form feed on the last line leaves the index past
        ' UBound: nothing is left to print.
        If intArrayIndex > UBound(arrPrint) OrElse (intArrayIndex = UBound(arrPrint) And (shtRow <= intMaxLines Or arrPrint(intArrayIndex) = "")) Then
            e.HasMorePages = False
        Else
            e.HasMorePages = True
            intPgNum += 1
        End If

        Exit Sub

sysErr:
        MsgBox(Err.Description, , "Print")
        SaveErrorInfo(Err.Description, "", Name, "PrintDocument1.PrintPage")

    End Sub
    ''' <summary>
    ''' Asks for a TRA file, records its path and folder in the settings, then opens it. Cancelling
    ''' leaves FileName empty, which is why it is cleared before the dialog.
    ''' </summary>
    Private Sub mnuFileOpen_Click(sender As System.Object, e As System.EventArgs) Handles mnuFileOpen.Click
        Dim strErrMsg As String = ""

        On Error GoTo sysErr

        With OFD1
            .FileName = ""
            .Filter = "Tra Files (*.tra)|*.tra"
            .Title = "Open Tra File"
            .InitialDirectory = GetSetting(My.Application.Info.Title, "Settings", "LastTraDirectory", "")
            .DefaultExt = "tra"
            .ShowDialog()
        End With

        If OFD1.FileName = "" Then Exit Sub
        TraFileName = OFD1.FileName
        SaveSetting(My.Application.Info.Title, "Settings", "LastTraFullname", TraFileName)
        SaveSetting(My.Application.Info.Title, "Settings",
                    "LastTraDirectory", System.IO.Path.GetDirectoryName(OFD1.FileName) & "\")

        ' OpenFile reports failures through strErrMsg. A non-empty message is shown here along
        ' with the error text.
        OpenFile(OFD1.FileName, strErrMsg)
        If strErrMsg <> "" Then GoTo sysErr

        'What changes when the TRA FileName is changed?
        '1) DES-POI-CBL file names that make up the .DES file are set.
        '2) DES file will have to be read          (This is controled
        '3) the .TRA file will have to be read     in OpenFile)

        Exit Sub

sysErr:
        FileClose()
        MsgBox(Err.Description & vbCrLf & strErrMsg)
        SaveErrorInfo(Err.Description, strErrMsg, Name, "mnuFileOpen.Click")
    End Sub

    ''' <summary>
    ''' Opens strFileName, whose name must already be in TraFileName, because ReadTravFile and the
    ''' recent-file list use that field. The .des prompt is optional. If it is skipped, the previous
    ''' .des-derived names stay as they were, and the menus are still enabled and the TRA file is
    ''' still read.
    ''' </summary>
    Private Sub OpenFile(ByVal strFileName As String, ByRef Errmsg As String)
        Dim strDesDir As String = ""
        Dim strJobRec As String = ""
        Dim intHdr As Integer

        On Error GoTo sysErr

        With OFD1
            .FileName = ""
            .Filter = "WinDesc Files (*.des)|*.des"
            .Title = "Select .des File to use for station data:"
            ' Without a saved .des folder, the dialog starts in the TRA file's folder.
            .InitialDirectory = GetSetting(My.Application.Info.Title, "Settings",
                                           "LastDesDirectory", System.IO.Path.GetDirectoryName(strFileName) & "\")
            .DefaultExt = "des"
            .ShowDialog()
        End With

        If OFD1.FileName <> "" Then
            DesFile = OFD1.FileName
            ReIndex(DesFile, Errmsg)
            If Errmsg <> "" Then GoTo sysErr
            ' The records' time zone (GetTZ) needs the location of the .des header, as File New sets it.
            ReadRecord(DesFile, intHdr, 0)
            ' When intHdr is 0 after the read, the header record's state, county and country are
            ' copied into the globals.
            If intHdr = 0 Then gblState = Desc.State : gblCounty = Trim(Desc.County) : gblCountry = Desc.Country
            strDesDir = System.IO.Path.GetDirectoryName(DesFile) & "\"
            SaveSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", strDesDir)
            ' Companion names replace the last four characters (".des") of the .des path, so
            ' "site.des" gives "site.hdr", "site.inx", "site_des.err", "site_poi.csv" and
            ' "site_cbl.bbk".
            HdrFile = Strings.Left(DesFile, Len(DesFile) - 4) & ".hdr"
            InxFile = Strings.Left(DesFile, Len(DesFile) - 4) & ".inx"
            ErrFile = Strings.Left(DesFile, Len(DesFile) - 4) & "_des.err"
            POIFile = Strings.Left(DesFile, Len(DesFile) - 4) & "_poi.csv"
            BbkObsFile = Strings.Left(DesFile, Len(DesFile) - 4) & "_cbl.bbk"
        End If

        mnuEdit.Enabled = True
        mnuFilePrint.Enabled = True
        mnuView.Enabled = True
        mnuViewGE.Enabled = True
        mnuMeas.Enabled = True
        mnuAdjust.Enabled = True
        mnuAnalyze.Enabled = True
        mnuTools.Enabled = True

        ' Dependent forms and description data are cleared before the read, so nothing from the
        ' previously opened file remains.
        frmDataSet.txtLine.Text = ""
        frmDataSet.txtProjTitle.Text = ""
        frmDataSet.txtComment.Text = ""

        frmOptions.cboChoices.Items.Clear()
        frmSelectPoints.lstPoints.Items.Clear()
        ClearDescVariable()
        blnUnits = False
        ReadTravFile(Errmsg, strJobRec)

        ' blnUnits is cleared just before the read. If it is still False afterward, the units
        ' dialog is shown so the user can choose.
        If blnUnits = False Then
            dlgUnits.ShowDialog()
        End If
        mruMan.AddRecentFile(TraFileName)

        Exit Sub

sysErr:
        FileClose()
        MsgBox(Err.Description & vbCrLf & Errmsg)
        SaveErrorInfo(Err.Description, Errmsg, Name, "OpenFile")
    End Sub

    ''' <summary>
    ''' Loads the current TRA file into the shared editor form as unchanged text in line-by-line
    ''' mode, titled with the file's path.
    ''' </summary>
    Private Sub mnuEditTra_Click(sender As System.Object, e As System.EventArgs) Handles mnuEditTra.Click
        Dim strTBuf As String = ""
        Dim strErrMsg As String = ""

        On Error GoTo sysErr

        If File.Exists(TraFileName) Then
            FTS(TraFileName, strTBuf, strErrMsg)
            With frmEdit
                .txtEdit.Text = strTBuf
                .ChangesNotSaved = False
                .EditFileMode = "Linebyline"
                .EditFileName = TraFileName
                .Text = TraFileName

                ' The width is only forced when the editor is neither maximized nor minimized.
                If frmEdit.WindowState = FormWindowState.Normal Then frmEdit.Width = 832

                .Show()

            End With
        Else
            MsgBox("File not found!")
        End If

        Exit Sub

sysErr:
        FileClose()
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, strErrMsg, Name, "mnuEditTra.Click")
    End Sub

    ''' <summary>
    ''' Opens the selected record in the matching record editor and replaces the selection with the
    ''' edited result. An empty selection, or a dialog that returns an empty Tag, leaves the text
    ''' untouched. Both "tra" and ".tra" select the TRA editor.
    ''' </summary>
    Public Sub SetupEditor(ByRef strFileExt As String)
        Dim strTraFName As String = ""
        Dim strRecord As String = ""
        Dim intLnPos As Short

        On Error GoTo sysErr
        Select Case LCase(strFileExt)
            Case ".tra", "tra"
                If frmEdit.txtEdit.SelectedText <> "" Then
                    intLnPos = frmEdit.GetCurrentLine()
                    ' The selection may include its line ending. It is stripped before editing and
                    ' added back to the result, so the replaced line keeps one CRLF.
                    strRecord = Replace(frmEdit.txtEdit.SelectedText, vbCrLf, "")
                    frmTraEditor.SetUpForm(strRecord, intLnPos)
                    frmTraEditor.ShowDialog()
                    If frmTraEditor.Tag <> "" Then
                        strRecord = frmTraEditor.Tag & vbCrLf
                        frmEdit.txtEdit.SelectedText = strRecord
                        frmEdit.ChangesNotSaved = True
                    End If
                End If

            Case ".par"
                If frmEdit.txtEdit.SelectedText <> "" Then
                    intLnPos = frmEdit.GetCurrentLine()
                    strRecord = Replace(frmEdit.txtEdit.SelectedText, vbCrLf, "")
                    frmInstParEditor.SetUpForm(strRecord, intLnPos)
                    frmInstParEditor.ShowDialog()
                    If frmInstParEditor.Tag <> "" Then
                        strRecord = frmInstParEditor.Tag & vbCrLf
                        frmEdit.txtEdit.SelectedText = strRecord
                        frmEdit.ChangesNotSaved = True
                    End If
                End If
        End Select

        Exit Sub

sysErr:
        FileClose()
        MsgBox(Err.Description & vbCrLf & strTraFName)
        SaveErrorInfo(Err.Description, strTraFName, Name, "SetupEditor")

    End Sub

    ''' <summary>
    ''' Reopens a file chosen from the recent-file menu. A path that no longer exists is reported
    ''' and removed from the list. Errors are passed over rather than raised.
    ''' </summary>
    Private Sub RecentFileClick(obj As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuRecent.DropDownItemClicked
        Dim msgerr As String = ""
        Dim clickedFile As String = e.ClickedItem.ToString

        'don't let File not found exception close calibrate
        On Error Resume Next

        ' The "Clear list" item is not a file path, so it is ignored here.
        If clickedFile = "Clear list" Then Exit Sub

        If (System.IO.File.Exists(clickedFile)) Then
            TraFileName = clickedFile
            SaveSetting(My.Application.Info.Title, "Settings",
                        "LastTraDirectory", System.IO.Path.GetDirectoryName(clickedFile) & "\")

            ' The File menu is closed before OpenFile shows its .des dialog.
            Me.mnuFile.DropDown.Close()
            OpenFile(clickedFile, msgerr)

            If msgerr <> "" Then
                'something went wrong with the file
                MsgBox(msgerr)
            End If
        Else
            'File not found message and remove the file from the list
            MsgBox("File not found!")
            mruMan.RemoveRecentFile(clickedFile)
        End If
    End Sub


End Class
