' File > New, File > Open and File > Recent, from the start of the program; the text-file helpers.
Public Class FileTests

    ' Answers the start prompts as a manager who does not register, and the data set and units
    ' forms of File > New.
    Private Shared Function Answer(ByVal f As Form) As DialogResult
        If TypeOf f Is frmDataSet Then
            Dim ds = DirectCast(f, frmDataSet)
            ds.txtProjTitle.Text = "TEST CBL"
            ds.txtCOPName.Text = "PAT SURVEYOR"
            ds.btnOK.PerformClick()
            Return DialogResult.None
        ElseIf TypeOf f Is dlgUnits Then
            Dim du = DirectCast(f, dlgUnits)
            du.cboDistHtUnits.Text = "METERS"
            du.cboTempUnits.Text = "C"
            du.cboPressUnits.Text = "MB"
            du.btnOkay.PerformClick()
            Return DialogResult.None
        End If
        Return If(f.Controls.OfType(Of TextBox).Any(), DialogResult.OK, DialogResult.No)
    End Function

    <Fact>
    Public Sub NewWritesJobAndPartyRecordsThenOpenReadsThemBack()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim strDes As String = Path.Combine(dir, "base.des")
        Dim strTra As String = Path.Combine(dir, "base.tra")
        DesTests.WriteDes(strDes)
        DesFile = ""
        Using closer As New ModalCloser
            closer.Answer = AddressOf Answer
            Dim frm As New frmMain
            frm.Show()
            closer.Files.Enqueue(strTra)
            closer.Files.Enqueue(strDes)
            frm.mnuFileNew_Click(frm.mnuFileNew, EventArgs.Empty)
            Dim lines() As String = File.ReadAllLines(strTra)
            ' J: title, then the time zone letter in column 80; P: party chief and the .des state
            Assert.StartsWith("J TEST CBL ", lines(0))
            Assert.Equal(80, lines(0).Length)
            Assert.Matches("[A-Z]", lines(0).Substring(79))
            Assert.StartsWith("P", lines(1))
            Assert.Contains("PAT SURVEYOR", lines(1))
            Assert.Contains("CO", lines(1).Substring(1).Replace("PAT SURVEYOR", ""))
            Assert.Equal("METERS", Mid(lines(2), 7, 6))
            Assert.Equal(Path.Combine(dir, "base_cbl.bbk"), BbkObsFile)

            ' File > Open reads the units back and indexes the .des
            gblDistUnits = ""
            gblState = "" : gblCountry = ""
            DesFile = ""
            Array.Clear(RecordNumber, 0, RecordNumber.Length)
            closer.Files.Enqueue(strTra)
            closer.Files.Enqueue(strDes)
            frm.mnuFileOpen.PerformClick()
            Assert.Equal(strDes, DesFile)
            Assert.True(blnUnits)
            Assert.Equal("METERS", gblDistUnits)
            Assert.Equal("CO", gblState)   ' the location the records' time zone needs
            Assert.Equal("US", gblCountry)
            Assert.Equal(3, RecordNumber(20))
            Assert.Equal(10, LowSSN)
            Assert.Equal(30, HighSSN)
            Assert.True(frm.mnuAdjust.Enabled)
            Assert.Equal(strTra, frm.mnuRecent.DropDownItems(0).Text)
            ' a file without a U record, opened after one with it, is asked for its units
            Dim strNoUnits As String = Path.Combine(dir, "nounits.tra")
            File.WriteAllLines(strNoUnits, File.ReadAllLines(strTra).Where(Function(l) Not l.StartsWith("U")))
            ' a file that is gone leaves the recent list with a message
            File.Delete(strTra)
            frm.mnuRecent.DropDown.Items(0).PerformClick()
            Assert.Contains(closer.Seen, Function(s) s.EndsWith("File not found!"))
            Assert.DoesNotContain(strTra, frm.mnuRecent.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text))
            closer.Files.Enqueue(strNoUnits)
            closer.Files.Enqueue(strDes)
            frm.mnuFileOpen.PerformClick()
            Assert.StartsWith("U", File.ReadAllLines(strNoUnits).Last())
            Assert.Equal("METERS", Mid(File.ReadAllLines(strNoUnits).Last(), 7, 6))
            frm.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub CombineSkipsAnEmptyFileAndRemoveLastLineDropsTheLastLine()
        ' the folder stays: the file dialog remembers it as the last one
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "a.txt"), "A1" & vbCrLf & "A2" & vbCrLf)
        File.WriteAllText(Path.Combine(dir, "b.txt"), "")
        ' the files chosen together in the main form's file dialog, as CombineTextFiles expects
        Dim ofd As OpenFileDialog = Calibrate.My.MyProject.Forms.frmMain.OFD1
        ofd.Multiselect = True
        ofd.InitialDirectory = dir
        Using closer As New ModalCloser
            closer.Files.Enqueue("""a.txt"" ""b.txt""")
            ofd.ShowDialog()
        End Using
        Dim strComb As String = Path.Combine(dir, "all.txt")
        Dim ErrMsg As String = ""
        CombineTextFiles(ofd.FileNames, strComb, ErrMsg)
        ofd.Multiselect = False
        Assert.Equal({"A1", "A2"}, File.ReadAllLines(strComb))
        ' the file ends in a line break: its last line goes
        RemoveLastLine(strComb, ErrMsg)
        Assert.Equal({"A1"}, File.ReadAllLines(strComb))
    End Sub
End Class
