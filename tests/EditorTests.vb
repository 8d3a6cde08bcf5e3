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
    End Sub

    <Fact>
    Public Sub AnInstParLineEditedInItsRecordEditorKeepsItsColumns()
        Dim strLine As String = File.ReadAllLines(Path.Combine(Calibrate.My.MyProject.Application.Info.DirectoryPath, "Inst.par"))(1)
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
End Class
