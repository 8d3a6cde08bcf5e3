' The .des station record layer (modDesc): the file Convert .dat to .tra writes and File Open,
' Analyze, Adjust, View Pub CBL Data and View Google Earth read back.
Public Class DesTests

    ' Writes a header and stations 10, 20, 30 the way ConvertOldToTra does.
    Friend Shared Function WriteDes(strFile As String) As String
        Dim ErrMsg As String = ""
        ClearDescVariable()
        Desc.SSNum = "0000"
        Desc.State = "CO"
        Desc.County = "JEFFERSON"
        Desc.Country = "US"
        Desc.DescriptiveText = Space(34) & "GTZ" & "12345678" & "0001" & "JC"
        Desc.HDat = "83"
        WriteRecord(strFile, 0, True, ErrMsg)
        For i As Integer = 1 To 3
            Desc.SSNum = Format(i * 10, "0000")
            Desc.Designation = "CBL " & (i - 1) * 100
            Desc.Latitude = {"394500.00000", "394530.00000", "394600.00000"}(i - 1)
            Desc.Hemi1 = "N"
            Desc.Longitude = {"1050000.00000", "1050030.00000", "1050100.00000"}(i - 1)
            Desc.Hemi2 = "W"
            Desc.OHt = Format(1650 + i, "###0.000")
            Desc.HSource = "O"
            WriteRecord(strFile, i * 10, True, ErrMsg)
        Next
        Return ErrMsg
    End Function

    <Fact>
    Public Sub ConvertWritesDesThatReadRecordAndReIndexReadBack()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".des")
        Dim ErrMsg As String = "", intStatus As Integer = -1
        Assert.Equal("", WriteDes(strFile))
        ' converting again starts the file anew
        Assert.Equal("", WriteDes(strFile))
        Assert.Equal(4L * Len(Desc), FileLen(strFile))

        ' ReadRecord needs no ReIndex and leaves the caller's other files open
        Array.Clear(RecordNumber, 0, RecordNumber.Length)
        Dim F1 As Integer = FreeFile()
        FileOpen(F1, strFile & ".txt", OpenMode.Output)
        ReadRecord(strFile, intStatus, 20)
        PrintLine(F1, "still open")
        FileClose(F1)
        Assert.Equal(0, intStatus)
        Assert.Equal("0020", Desc.SSNum)
        Assert.Equal("CBL 100", Trim(Desc.Designation))
        Assert.Equal("394530.00000", Desc.Latitude)
        Assert.Equal("1050030.00000", Desc.Longitude)
        Assert.Equal(1652.0, Val(Desc.OHt))
        ' fields the writer left blank read back as spaces
        Assert.Equal(Space(6), Desc.PID)
        ReadRecord(strFile, intStatus, 0)
        Assert.Equal(0, intStatus)
        Assert.Equal("CO", Desc.State)
        Assert.Equal("12345678", Mid(Desc.DescriptiveText, 38, 8))
        Assert.Equal("JC", Mid(Desc.DescriptiveText, 50, 2))

        ReIndex(strFile, ErrMsg)
        Assert.Equal("", ErrMsg)
        Assert.Equal(New Integer() {1, 2, 3, 4, 0}, {RecordNumber(0), RecordNumber(10), RecordNumber(20), RecordNumber(30), RecordNumber(40)})
        Assert.Equal(10, LowSSN)
        Assert.Equal(30, HighSSN)
        File.Delete(strFile & ".txt")
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub MissingStationIsReportedAndUpdateRewritesInPlace()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".des")
        Dim ErrMsg As String = "", intStatus As Integer = -1
        WriteDes(strFile)

        ReadRecord(strFile, intStatus, 20)
        ReadRecord(strFile, intStatus, 50)
        Assert.NotEqual(0, intStatus)
        Assert.Equal("0020", Desc.SSNum)
        ' updating a station that is not there appends nothing
        WriteRecord(strFile, 50, False, ErrMsg)
        Assert.Equal(4L * Len(Desc), FileLen(strFile))

        ReadRecord(strFile, intStatus, 20)
        Desc.Latitude = "394531.12345"
        WriteRecord(strFile, 20, False, ErrMsg)
        Assert.Equal("", ErrMsg)
        Assert.Equal(4L * Len(Desc), FileLen(strFile))
        ClearDescVariable()
        ReadRecord(strFile, intStatus, 20)
        Assert.Equal("394531.12345", Desc.Latitude)
        Assert.Equal("CBL 100", Trim(Desc.Designation))
        ReadRecord(strFile, intStatus, 30)
        Assert.Equal("394600.00000", Desc.Latitude)

        ' a .des that is not there is not created by reading it
        ReadRecord(strFile & "x", intStatus, 0)
        Assert.NotEqual(0, intStatus)
        Assert.False(File.Exists(strFile & "x"))
        File.Delete(strFile)
    End Sub

    ' The description checker (modChkDFile) takes NAD27 positions in Texas, as in the other
    ' states of the lower 48.
    <Fact>
    Public Sub DescriptionCheckTakesNad27InTexas()
        Assert.True(IsValidDatumCombo("TX", "27"))
        Assert.True(IsValidDatumCombo("CO", "27"))
        Assert.False(IsValidDatumCombo("HI", "27"))
    End Sub
End Class
