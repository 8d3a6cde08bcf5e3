' The editors: Edit > Tra File and Edit > Inst.par File (frmEdit, the record editors frmTraEditor
' and frmInstParEditor), View > Tra File, Edit > Create Distance File and File > Print.
Public Class EditorTests

    Private Shared ReadOnly TraLines As String() = {
        "J TEST CBL                               CALIBRATE 01.00.00 05-01-2024 10:00:00G",
        "P     JOHN DOE                           NGS              CO 21",
        "U     METERS 0501 NAD83  NAVD88 C MB MPH",
        "D00100020  100.0123 100.0101           U ABC 001 00001 002 105-01-2024 10:15:00G 3 1.0      1.5",
        "D00100030  200.0456 200.0401           U ABC 001 00001 002 105-01-2024 10:15:00G 3 1.0      1.5"}

    Private Shared Function TempFile(strText As String, strExt As String) As String
        Dim strFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & strExt)
        File.WriteAllText(strFile, strText)
        Return strFile
    End Function

    ' Loads a file into the editor the way Edit > Tra File does, with line N selected as a click
    ' on it selects it (the line and its line feed).
    Private Shared Function LoadEditor(strFile As String, intLine As Integer) As frmEdit
        Calibrate.My.MyProject.Forms.frmEdit = Nothing
        Dim frm As frmEdit = Calibrate.My.MyProject.Forms.frmEdit
        Dim strText As String = "", ErrMsg As String = ""
        FTS(strFile, strText, ErrMsg)
        frm.txtEdit.Text = strText
        frm.EditFileMode = "Linebyline"
        frm.EditFileName = strFile
        SelectLine(frm, intLine)
        Return frm
    End Function

    Private Shared Sub SelectLine(frm As frmEdit, intLine As Integer)
        Dim intStart As Integer = frm.txtEdit.GetFirstCharIndexFromLine(intLine - 1)
        frm.txtEdit.Select(intStart, frm.txtEdit.Text.IndexOf(vbLf, intStart) + 1 - intStart)
    End Sub

    ' Answers the record editor: types a value into one row of its grid and presses Okay.
    Private Shared Function EditRow(f As Form, intRow As Integer, strValue As String) As DialogResult
        Dim dgv As DataGridView = f.Controls.OfType(Of DataGridView).FirstOrDefault()
        If dgv Is Nothing Then Return DialogResult.Yes
        dgv.Rows(intRow).Cells(1).Value = strValue
        f.Controls.OfType(Of Button).First(Function(b) b.Text = "Okay").PerformClick()
        Return DialogResult.None
    End Function

    <Fact>
    Public Sub ADLineEditedInTheRecordEditorIsSavedBackInItsColumns()
        Dim strFile As String = TempFile(String.Join(vbCrLf, TraLines) & vbCrLf, ".tra")
        Dim frm As frmEdit = LoadEditor(strFile, 4)
        Using c As New ModalCloser
            c.Answer = Function(f) EditRow(f, 3, "100.0150")
            Call New frmMain().SetupEditor("tra")
        End Using
        frm.mnuSaveFile_Click(frm.mnuSaveFile, EventArgs.Empty)

        Dim arrOut As String() = File.ReadAllLines(strFile)
        Assert.Equal(TraLines.Length, arrOut.Length)
        Assert.Equal(TraLines(4), arrOut(4))
        ' the slope changed in 11-19; every other field of the D line stays in its columns
        Dim strD As String = arrOut(3)
        Assert.Equal(" 100.0150", Mid(strD, 11, 9))
        Assert.Equal(" 100.0101", Mid(strD, 20, 9))
        Assert.Equal({10.0, 20, 1, 1, 2, 1, 3}, {Val(Mid(strD, 2, 4)), Val(Mid(strD, 6, 4)), Val(Mid(strD, 46, 3)), Val(Mid(strD, 50, 5)), Val(Mid(strD, 56, 3)), Val(Mid(strD, 59, 2)), Val(Mid(strD, 81, 2))})
        ' point numbers and JSIs as PrintDRec writes them (TraLines), or Adjust pairs no lines
        Assert.Equal({Mid(TraLines(3), 2, 8), Mid(TraLines(3), 46, 3), Mid(TraLines(3), 56, 3)}, {Mid(strD, 2, 8), Mid(strD, 46, 3), Mid(strD, 56, 3)})
        Assert.Equal("U ABC", Mid(strD, 40, 5))
        Assert.Equal("05-01-2024 10:15:00G", Mid(strD, 61, 20))
        Assert.Equal(1.0, Val(Mid(strD, 83, 4)))
        Assert.Equal(1.5, Val(Mid(strD, 91, 5)))
        File.Delete(strFile)
    End Sub

    ' Saves a line through the record editor unchanged (Okay); a message box would be an error.
    Private Shared Function SaveUnchanged(strLine As String) As String
        Dim frm As New frmTraEditor
        Using c As New ModalCloser
            frm.SetUpForm(strLine, 1)
            frm.Show()
            frm.cmdSave.PerformClick()
            Assert.Empty(c.Seen)
        End Using
        frm.Close()
        Return frm.Tag
    End Function

    <Fact>
    Public Sub HAndILinesSavedFromTheRecordEditorKeepTheirColumns()
        ' an H line as Measure writes it (PrintHRec's columns)
        Dim strH As String = "H00100020  1.45000  1.50000 0.2000 0.0000ABC 1   00001 2    05-01-2024 10:12:00G"
        Dim strOut As String = SaveUnchanged(strH)
        Assert.Equal(Mid(strH, 11, 31), Mid(strOut, 11, 31))
        Assert.Equal({10.0, 20, 1, 1, 2}, {Val(Mid(strOut, 2, 4)), Val(Mid(strOut, 6, 4)), Val(Mid(strOut, 46, 3)), Val(Mid(strOut, 50, 5)), Val(Mid(strOut, 56, 3))})
        Assert.Equal("ABC", Mid(strOut, 42, 3))
        Assert.Equal("05-01-2024 10:12:00G", Mid(strOut, 61, 20))

        ' an I line as Measure writes it (PrintIRec's columns from the Inst.par line of JSI 1)
        Dim strI As String = "I LEICA              TCRP1201 100001     0100001 800 TOTAL STATION         0001MM.0000MM 0.0000  286.3  01.0 01.5 0.6580"
        strOut = SaveUnchanged(strI)
        Assert.Equal(Left(strI, 40), Left(strOut, 40))
        Assert.Equal(Mid(strI, 46, 30), Mid(strOut, 46, 30))
        Assert.Equal("MM", Mid(strOut, 80, 2))
        Assert.Equal({100.0, 1, 0, 0, 286.3, 1, 1.5, 0.658}, {Val(Mid(strOut, 42, 4)), Val(Mid(strOut, 76, 4)), Val(Mid(strOut, 82, 5)), Val(Mid(strOut, 90, 7)), Val(Mid(strOut, 98, 6)), Val(Mid(strOut, 105, 4)), Val(Mid(strOut, 110, 4)), Val(Mid(strOut, 115, 6))})

        ' a type 1 line (an Inst.par line) after a C line: its own key checks (a letter is taken
        ' in the make), and saved back in its columns
        Dim strP As String = "1" & Mid(File.ReadAllLines(Path.Combine(Calibrate.My.MyProject.Application.Info.DirectoryPath, "Inst.par"))(1), 2)
        Dim frm As New frmTraEditor
        frm.SetUpForm("C0010 ", 1)
        frm.Show()
        frm.SetUpForm(strP, 1)
        frm.DGV1.CurrentCell = frm.DGV1.Rows(2).Cells(1)
        Dim k As New KeyPressEventArgs("l"c)
        GetType(frmTraEditor).GetMethod("TextBox_KeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {Nothing, k})
        Assert.Equal("L"c, k.KeyChar)
        frm.Close()
        Assert.Equal(strP, SaveUnchanged(strP))
    End Sub

    <Fact>
    Public Sub AnInstParLineEditedInItsRecordEditorKeepsItsColumns()
        Dim strLine As String = File.ReadAllLines(Path.Combine(Calibrate.My.MyProject.Application.Info.DirectoryPath, "Inst.par"))(1)
        ' the make fills 4-21 (18 characters) in the second line
        For Each strLine In {strLine, Left(strLine, 3) & "LEICA GEOSYSTEMS A" & Mid(strLine, 22)}
            Dim strFile As String = TempFile(strLine & vbCrLf, ".par")
            Dim frm As frmEdit = LoadEditor(strFile, 1)
            Using c As New ModalCloser
                c.Answer = Function(f) EditRow(f, 14, "-0.0342")
                Call New frmMain().SetupEditor(".par")
            End Using
            frm.mnuSaveFile_Click(frm.mnuSaveFile, EventArgs.Empty)

            Dim strOut As String = File.ReadAllLines(strFile)(0)
            Assert.Equal(Left(strLine, 89) & "-0.0342" & Mid(strLine, 97), strOut)
            File.Delete(strFile)
        Next
    End Sub

    <Fact>
    Public Sub ViewTraFileShowsTheTraFile()
        Dim strFile As String = TempFile(String.Join(vbCrLf, TraLines) & vbCrLf, ".tra")
        TraFileName = strFile
        Call New frmMain().mnuViewTraFile.PerformClick()
        Dim viewer As frmEdit = Application.OpenForms.OfType(Of frmEdit).Last(Function(f) f.Name = "frmTravView")
        Assert.Equal(String.Join(vbLf, TraLines) & vbLf, Replace(viewer.txtEdit.Text, vbCr, ""))
        Assert.Equal("View", viewer.EditFileMode)
        viewer.Close()
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub CreateDistanceFileWritesOneFromToDistanceLinePerGridRow()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".hds")
        Dim arrDists As String()() = {({"10", "20", "100.0101"}), ({"10", "30", "200.0401"}), ({"10", "40", "300.0602"}),
                                      ({"20", "30", "100.03"}), ({"20", "40", "200.0501"}), ({"30", "40", "100.0201"})}
        Using c As New ModalCloser
            c.Inputs.Enqueue("4")
            c.Answer = Function(f)
                           If Not TypeOf f Is dlgInputPubData Then Return If(f.Controls.OfType(Of TextBox).Any(), DialogResult.OK, DialogResult.Yes)
                           Dim dgv As DataGridView = DirectCast(f, dlgInputPubData).DGV1
                           For i As Integer = 0 To 5
                               If dgv.Rows(i).IsNewRow Then dgv.Rows.Add()
                               For j As Integer = 0 To 2
                                   dgv.Rows(i).Cells(j).Value = arrDists(i)(j)
                               Next
                           Next
                           c.Files.Enqueue(strFile)
                           DirectCast(f, dlgInputPubData).OK_Button.PerformClick()
                           Return DialogResult.None
                       End Function
            Call New frmMain().mnuEditDistanceFile.PerformClick()
        End Using
        Assert.Equal(arrDists.Select(Function(a) String.Join(",", a)).ToArray(), File.ReadAllLines(strFile))

        ' a row whose distance is left empty is written with an empty distance; another run
        ' whose save dialog is cancelled writes nothing
        File.Delete(strFile)
        For Each strLast In {Nothing, "999"}
            Using c As New ModalCloser
                c.Inputs.Enqueue("3")
                c.Answer = Function(f)
                               If f.Controls.OfType(Of Button).Any(Function(b) b.Text = "Save") Then Return DialogResult.Cancel
                               If Not TypeOf f Is dlgInputPubData Then Return If(f.Controls.OfType(Of TextBox).Any(), DialogResult.OK, DialogResult.Yes)
                               Dim dgv As DataGridView = DirectCast(f, dlgInputPubData).DGV1
                               If dgv.Rows(2).IsNewRow Then dgv.Rows.Add()
                               dgv.Rows(2).SetValues("20", "30", strLast)
                               If strLast Is Nothing Then c.Files.Enqueue(strFile)
                               DirectCast(f, dlgInputPubData).OK_Button.PerformClick()
                               Return DialogResult.None
                           End Function
                Call New frmMain().mnuEditDistanceFile.PerformClick()
            End Using
            Assert.Equal({"10,20,100.0101", "10,30,200.0401", "20,30,"}, File.ReadAllLines(strFile))
        Next
        File.Delete(strFile)
    End Sub

    ' PrintDoc's page split, counted without paper (preview controller): 40 lines a page here;
    ' every line is printed, and a last empty line (a file's final line end) takes no page.
    <Theory>
    <InlineData(40, "", "1 Pages sent to printer")>
    <InlineData(41, Nothing, "2 Pages sent to printer")>
    <InlineData(80, "", "2 Pages sent to printer")>
    Public Sub PrintDocPrintsEveryLineOnAsManyPagesAsItNeeds(intLines As Integer, strLast As String, strSeen As String)
        Dim frm As New frmMain
        Dim arrLines As String() = Enumerable.Range(1, intLines).Select(Function(i) "L" & i & Space(90)).ToArray()
        If strLast IsNot Nothing Then arrLines = arrLines.Concat({strLast}).ToArray()
        frm.PrintDocument1.PrintController = New Drawing.Printing.PreviewPrintController
        Dim ErrMsg As String = ""
        Using c As New ModalCloser
            c.Answer = Function(f) DialogResult.OK
            frm.PrintDoc("", "", arrLines, ErrMsg)
            Assert.Equal("", ErrMsg)
            Assert.Contains(c.Seen, Function(s) s.EndsWith(": " & strSeen))
        End Using
    End Sub

    Private Class FailingController
        Inherits Drawing.Printing.StandardPrintController
        Public Overrides Sub OnStartPrint(document As Drawing.Printing.PrintDocument, e As Drawing.Printing.PrintEventArgs)
            Throw New IOException("printer offline")
        End Sub
    End Class

    ' Prints through the preview controller; returns the messages and the first page.
    Private Shared Function Printed(strH1 As String, strH2 As String, arrLines As String(), ByRef ErrMsg As String, Optional ctl As Drawing.Printing.PrintController = Nothing) As Tuple(Of List(Of String), Drawing.Bitmap)
        Dim frm As New frmMain
        Dim ppc As New Drawing.Printing.PreviewPrintController
        frm.PrintDocument1.PrintController = If(ctl, ppc)
        Using c As New ModalCloser
            c.Answer = Function(f) DialogResult.OK
            frm.PrintDoc(strH1, strH2, arrLines, ErrMsg)
            Dim pages = If(ctl Is Nothing, ppc.GetPreviewPageInfo(), {})
            Return Tuple.Create(c.Seen, If(pages.Length > 0, New Drawing.Bitmap(pages(0).Image), Nothing))
        End Using
    End Function

    <Fact>
    Public Sub PrintDocPutsHeadersAtTheTopEndsOnAFormFeedAndReportsAFailure()
        Dim ErrMsg As String = ""
        ' one line, a form feed last or before the last line: every line, no error message (the
        ' print dialog shows none)
        For Each t In {New With {.Lines = {"L1"}, .Pages = 1}, New With {.Lines = {"L1", Chr(12)}, .Pages = 1}, New With {.Lines = {"L1", Chr(12), "L2"}, .Pages = 2}}
            Assert.Equal({": " & t.Pages & " Pages sent to printer"}, Printed("", "", t.Lines, ErrMsg).Item1.Select(Function(s) s.Substring(s.IndexOf(":"))).Where(Function(s) s <> ": "))
        Next
        ' two headers, centred in rows 1 and 3, the text from row 5: three bands of ink, evenly
        ' spaced at the top of the page
        Dim page As Drawing.Bitmap = Printed("HEADER ONE", "HEADER TWO", {"L1"}, ErrMsg).Item2
        Dim inkRows = Enumerable.Range(0, page.Height).Where(Function(y) Enumerable.Range(0, page.Width).Any(Function(x) page.GetPixel(x, y).GetBrightness() < 0.5)).ToArray()
        Dim tops = inkRows.Where(Function(y, i) i = 0 OrElse inkRows(i - 1) <> y - 1).ToArray()
        Assert.Equal(3, tops.Length)
        Assert.InRange(tops(2), 0, page.Height \ 4)
        Assert.InRange(tops(2) - tops(1), tops(1) - tops(0) - 2, tops(1) - tops(0) + 2)
        Dim inkX = Enumerable.Range(0, page.Width).Where(Function(x) page.GetPixel(x, tops(0) + 3).GetBrightness() < 0.5).ToArray()
        Assert.InRange(inkX.First() + inkX.Last(), page.Width - 20, page.Width + 20)
        ' a printer failure comes back in ErrMsg
        Printed("", "", {"L1"}, ErrMsg, New FailingController)
        Assert.Equal("printer offline", ErrMsg)

        ' Print Report and Print Output with no .tra open report it in a message
        TraFileName = ""
        Dim frm As New frmMain
        Using c As New ModalCloser
            frm.mnuPrintReport.PerformClick()
            frm.mnuPrintTraOutput.PerformClick()
            Assert.Equal(2, c.Seen.Count)
        End Using
    End Sub

    <Fact>
    Public Sub EditorMenusGotoFindReplaceSortAndDelete()
        Dim strFile As String = TempFile(String.Join(vbCrLf, TraLines) & vbCrLf, ".tra")
        Dim frm As frmEdit = LoadEditor(strFile, 1)
        Using c As New ModalCloser
            ' go to line 3: the caret at the start of line 3 (counted on line feeds alone, as .NET's
            ' RichTextBox holds the text; Mono's keeps the CR of each CR LF)
            frm.txtEdit.Text = Replace(frm.txtEdit.Text, vbCr, "")
            c.Inputs.Enqueue("3")
            frm.mnuGotoLine.PerformClick()
            Assert.Equal({3, 1}, {frm.GetCurrentLine(), frm.GetCurrentCol()})

            ' find next ignores case and goes on from the last match
            frm.txtFind.Text = "abc 001"
            frm.cmdFindNext_Click(Nothing, EventArgs.Empty)
            Assert.Equal({4, 42}, {frm.GetCurrentLine(), frm.GetCurrentCol()})
            frm.cmdFindNext_Click(Nothing, EventArgs.Empty)
            Assert.Equal({5, 42}, {frm.GetCurrentLine(), frm.GetCurrentCol()})

            ' replace all (a button of the Find frame) replaces case-sensitively, after a Yes
            frm.Show()
            frm.mnuFind.PerformClick()
            frm.txtFind.Text = "ABC"
            frm.txtReplace.Text = "XYZ"
            frm.cmdReplaceAll.PerformClick()
            Assert.Equal(2, frm.txtEdit.Lines.Count(Function(l) l.Contains("XYZ 001")))

            ' sort on the text from column 2 on, ordinal: blanks before letters before digits
            c.Inputs.Enqueue("2")
            frm.mnuToolsSort.PerformClick()
            Assert.Equal({"", "P     JO", "U     ME", "J TEST C", "D0010002", "D0010003"}, frm.txtEdit.Lines.Select(Function(l) Left(l, 8)).ToArray())

            ' delete line: the selected line goes to the clipboard and out of the text
            SelectLine(frm, 4)
            frm.mnuDelLine_Click(Nothing, EventArgs.Empty)
            Assert.Equal({"", "P     JO", "U     ME", "D0010002", "D0010003"}, frm.txtEdit.Lines.Select(Function(l) Left(l, 8)).ToArray())
        End Using
        File.Delete(strFile)
    End Sub

    Private Shared Sub Invoke(frm As frmEdit, strSub As String, e As EventArgs)
        GetType(frmEdit).GetMethod(strSub, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {frm.txtEdit, e})
    End Sub

    <Fact>
    Public Sub EditorLeavesTheTextOnAMissOrNoSelectionAndKeepsUnsavedChanges()
        Dim frm As frmEdit = LoadEditor(TempFile(String.Join(vbCrLf, TraLines) & vbCrLf, ".tra"), 1)
        frm.EditFileName = ""
        Using c As New ModalCloser
            ' Yes to "Save Changes?", Cancel in the save dialog
            c.Answer = Function(f) If(f.Controls.OfType(Of Button).Any(Function(b) b.Text = "Save"), DialogResult.Cancel, If(f.Controls.OfType(Of TextBox).Any(), DialogResult.OK, DialogResult.Yes))
            frm.Show()
            frm.mnuFind.PerformClick()
            Dim strText As String = frm.txtEdit.Text
            ' a miss selects nothing, so Replace changes nothing
            frm.txtFind.Text = "QQQ"
            frm.txtReplace.Text = "ZZ"
            frm.cmdFindNext_Click(Nothing, EventArgs.Empty)
            Assert.Equal(0, frm.txtEdit.SelectionLength)
            frm.cmdReplace.PerformClick()
            ' Copy and Cut with nothing selected keep the clipboard and the text
            frm.txtEdit.Select(3, 0)
            Clipboard.SetText("KEEP")
            frm.mnuCopy_Click(Nothing, EventArgs.Empty)
            frm.mnuCut_Click(Nothing, EventArgs.Empty)
            Assert.Equal("KEEP", Clipboard.GetText())
            Assert.Equal(strText, frm.txtEdit.Text)
            ' a sort keeps the length: it is marked as a change
            c.Inputs.Enqueue("2")
            frm.mnuToolsSort.PerformClick()
            Assert.True(frm.ChangesNotSaved)
            ' Delete takes the whole text when all of it is selected
            frm.txtEdit.SelectAll()
            Invoke(frm, "txtEdit_KeyDown", New KeyEventArgs(Keys.Delete))
            Assert.Equal("", frm.txtEdit.Text)

            ' a paste, a return to the window, then Close: Save Changes? is asked, and a
            ' cancelled save dialog keeps the editor open (Close menu and the window's own close)
            frm.ChangesNotSaved = False
            frm.mnuPaste_Click(Nothing, EventArgs.Empty)
            Invoke(frm, "frmEdit_Activated", EventArgs.Empty)
            frm.mnuCloseEditor_Click(Nothing, EventArgs.Empty)
            Assert.Contains(c.Seen, Function(s) s.EndsWith("Save Changes?"))
            Assert.True(frm.Visible)
            frm.Close()
            Assert.False(frm.IsDisposed)
            Assert.Equal("KEEP", frm.txtEdit.Text)
            c.Answer = Function(f) DialogResult.No
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub RecomputeSumsOnlyTheSecondReadingsOfTheLinesThatHaveThem()
        Dim frm As New frmEdit With {.EditFileName = "run.bok"}
        ' S lines: front and back reading in 5-12 and 27-34, the second pair in 78-84 and 86-92
        Dim S = Function(a As String, b As String, c2 As String) "S   " & a & Space(14) & b & Space(43) & c2
        frm.txtEdit.Text = String.Join(vbLf, {"B", S("1.50000 ", "1.20000 ", "1.60000 1.30000"), S("1.40000 ", "1.00000 ", ""),
                                              S("1.10000 ", "1.00000 ", "1.20000 1.00000"), "E"})
        frm.mnuRecomp_Click(Nothing, EventArgs.Empty)
        Assert.Contains("N BF = 0.40000  FB = 0.90000  aFB = 0.80000", frm.txtEdit.Text)
    End Sub
End Class
