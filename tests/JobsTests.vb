' The computing jobs: Tools > Convert .dat to .tra, Adjust, Analyze, Tools > Compare Measurements,
' Tools > Import Atm Data, on the files of tests/data: tablemesa.dat (an old .dat of a 4-point
' baseline, each line measured forward and back with weather), tablemesa.hds (its published
' distances), logger_inst.csv and logger_prism.csv (logger readings in the two layouts Import reads).
Public Class JobsTests
    Implements IDisposable

    ' Inst.par as frmInstParEditor saves it: the total station and prism the .dat names by serial.
    Private Shared ReadOnly InstPar As String() = {
        "001LEICA             TCRP1201TOTAL STATION         100001    000308000100S0001MM0.1960M  0.0000  286.3  01.0 01.5 0.6580",
        "002LEICA             GPR1    PRISM                 200001    000003000000 0000  0.1960M  0.0000         00.0 00.0       "}

    Private m_Dir As String

    ''' <summary>A fresh folder holding the test data files, and the support folder with Inst.par.</summary>
    Private Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "jobs-" & Guid.NewGuid.ToString("N"))
        m_Dir = dir
        Directory.CreateDirectory(dir)
        Dim data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "data")
        For Each f In Directory.GetFiles(data)
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        SupportFilePath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"
        File.WriteAllLines(SupportFilePath & "Inst.par", InstPar)
        Return dir
    End Function

    ''' <summary>
    ''' Tools > Convert .dat to .tra with no .des open, then the files opened as File > Open does
    ''' (the .des chosen for station data). Returns the folder and ConvertOldToTra's ErrMsg.
    ''' </summary>
    Private Function Converted(ByRef ErrMsg As String) As String
        Dim dir As String = NewFolder()
        DesFile = ""
        gblObs = "JDS"
        Using c As New ModalCloser    ' party chief and agency: the defaults
            ConvertOldToTra(Path.Combine(dir, "tablemesa.dat"), ErrMsg)
        End Using
        TraFileName = Path.Combine(dir, "tablemesa.tra")
        DesFile = Path.Combine(dir, "tablemesa.des")
        BbkObsFile = Path.Combine(dir, "tablemesa_cbl.bbk")
        Dim err As String = ""
        ReIndex(DesFile, err)
        ReadTravFile(err, "")
        Return dir
    End Function

    Private Shared Function Lines(ByVal strFile As String) As String()
        Return File.ReadAllLines(strFile).Where(Function(l) l <> "").ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_Dir <> "" Then Directory.Delete(m_Dir, True)
    End Sub

    Private Shared Sub CloseViewers()
        For Each f In Application.OpenForms.OfType(Of frmEdit).ToList()
            f.Dispose()
        Next
    End Sub

    <Fact>
    Public Sub ConvertWritesTheTraAndTheDesOfTheDat()
        Dim ErrMsg As String = ""
        Converted(ErrMsg)
        ' the D records have no horizontal distance yet: laying the points off is no error
        Assert.Equal("", ErrMsg)

        Dim tra = Lines(TraFileName)
        Assert.Equal("JPUTCTCTCTCII" & String.Concat(Enumerable.Repeat("HDWW", 12)), String.Concat(tra.Select(Function(l) l(0))))
        Assert.StartsWith("J TABLE MESA CBL ", tra(0))
        Assert.Equal("CO", Mid(tra(1), 59, 2))
        ' first data line: 01 to 02, 1.523 m and 1.487 m less the 0.196 m in Inst.par, slope
        ' 149.99115, 20.4 and 20.6 C, 823.0 and 822.8 mb, wet bulb 15.0 C (55 %), Mountain daylight time
        Assert.Equal("H00100020  1.32700  1.29100 0.1960 0.1960JDS 1         2    06-15-2023 10:30:00S", tra(13))
        Assert.Equal("D00100020  149.9912                    U JDS 001       002  06-15-2023 10:30:00S 0 0.0     60.7", tra(14))
        Assert.Equal("W   020.4C  823.0MB  55H                    0010       000  06-15-2023 10:30:00S", tra(15))
        Assert.Equal("W   020.6C  822.8MB  55H                    0020       000  06-15-2023 10:30:00S", tra(16))
        Assert.Equal("D00400030  969.9436", Left(tra(58), 19))

        Dim status As Integer
        ReadRecord(DesFile, status, 0)
        Assert.Equal(0, status)
        Assert.Equal("CO", Desc.State)
        ' the A record holds the baseline's name from the first line of the .dat
        Assert.Equal("ATABLE MESA CBL ", Mid(Desc.DescriptiveText, 139, 16))
        Assert.Equal({10, 40}, {LowSSN, HighSSN})
        ' the points lie along the azimuth (090) from the approximate position, at the slope distances
        Dim expected = {New With {.Desig = "CBL 0", .Elev = 1650.5, .Lon = 1050000.0},
                        New With {.Desig = "CBL 150", .Elev = 1650.12, .Lon = 1045953.7},
                        New With {.Desig = "CBL 430", .Elev = 1649.83, .Lon = 1045941.9},
                        New With {.Desig = "CBL 1400", .Elev = 1648.9, .Lon = 1045901.2}}
        For i As Integer = 0 To 3
            ReadRecord(DesFile, status, (i + 1) * 10)
            Assert.Equal(expected(i).Desig, Trim(Desc.Designation))
            Assert.Equal(expected(i).Elev, Val(Desc.OHt))
            Assert.Equal(394500.0, Val(Desc.Latitude), 1)
            Assert.Equal(expected(i).Lon, Val(Desc.Longitude), 1)
            Assert.Equal("O", Desc.HSource)
        Next

        ' a file of another extension is refused whatever the case of its name, and stays as it was
        Dim dir As String = Path.GetDirectoryName(TraFileName)
        Dim txt As String = Path.Combine(dir, "TABLEMESA.TXT")
        File.Copy(Path.Combine(dir, "tablemesa.dat"), txt)
        DesFile = Path.Combine(dir, "tablemesa.des")
        Using c As New ModalCloser
            ConvertOldToTra(txt, ErrMsg)
        End Using
        Assert.Equal("Not an old format", ErrMsg)
        Assert.Equal(File.ReadAllLines(Path.Combine(dir, "tablemesa.dat")), File.ReadAllLines(txt))
    End Sub

    <Fact>
    Public Sub AdjustWritesTheOutRptAndBbkFilesWithTheAdjustedDistances()
        Dim dir As String = Converted("")
        Dim frm As New frmMain
        Using c As New ModalCloser
            c.Inputs.Enqueue("1")   ' instrument JSI
            frm.mnuAdjust.PerformClick()
            Assert.Equal({"Adjust: "}, c.Seen)
        End Using
        CloseViewers()
        frm.Dispose()

        ' each line once, forward and back meaned, adjusted with the constant (the .dat was made
        ' from marks at 0, 150, 430 and 1400 m measured about 1 mm short)
        Dim rpt = Lines(Path.Combine(dir, "tablemesa_rpt.txt"))
        Assert.Contains("NEAREST TOWN: DENVER", rpt(3))
        Dim rows = rpt.Where(Function(l) l.StartsWith("    CBL")).ToArray()
        Assert.Equal(6, rows.Length)
        Assert.Equal("    CBL 0                           1650.500  CBL 150                        1650.120      150.0005      150.0009        0.1", rows(0))
        Assert.Equal({430.0013, 1400.0054, 280.0009, 1250.0049, 970.0041}, rows.Skip(1).Select(Function(l) Val(l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Reverse()(2))))
        Assert.Equal("Computed instrument constant for instrument 1:  1.0 mm", rpt.Last)
        Assert.Equal({"10,20, 150.0005", "10,30, 430.0013", "10,40,1400.0054"}, Lines(Path.Combine(dir, "tablemesa_cbl.hds")).Take(3))

        ' _out.txt: the .tra with the horizontal distances and the constant on the D lines
        Dim d = Lines(Path.Combine(dir, "tablemesa_out.txt")).First(Function(l) l.StartsWith("D"))
        Assert.Equal("D00100020  149.9912 149.9997", Left(d, 28))
        Assert.Equal(" 1.0 60.7", Mid(d, 87))

        ' the .bbk: one 52 record per D line, dated YYMMDD, with its distance from mark to mark
        ' (the horizontal distance is at the height of CBL 0)
        Dim bbk = Lines(BbkObsFile)
        Assert.Equal("000020*10*TABLE MESA CBL", bbk(1).TrimEnd())
        Dim obs = bbk.Where(Function(l) Mid(l, 7, 4) = "*52*").ToArray()
        Assert.Equal(12, obs.Length)
        Assert.Equal("000050*52*001000000JDS001   0165052306151030S0020   016501V 0 5  1500002X", obs(0).TrimEnd())
        Assert.Equal("0040", Mid(obs(11), 11, 4))
        Assert.Equal({"*70*", "*70*"}, bbk.Skip(16).Take(2).Select(Function(l) Mid(l, 7, 4)))
    End Sub

    <Fact>
    Public Sub AnalyzeReportsTheDifferenceOfEachPublishedDistance()
        Dim dir As String = Converted("")
        ' a .tra with an upper-case extension: the report goes beside it, not over it
        Dim tra = File.ReadAllLines(TraFileName)
        File.Delete(TraFileName)
        TraFileName = Path.Combine(dir, "tablemesa.TRA")
        File.WriteAllLines(TraFileName, tra)
        ' first a published line that was not measured: refused, with no report
        File.WriteAllText(Path.Combine(dir, "unmeasured.hds"), File.ReadAllText(Path.Combine(dir, "tablemesa.hds")).Replace("30,40", "30,50"))
        Dim frm As New frmMain
        For Each hds In {"unmeasured.hds", "tablemesa.hds"}
            Using c As New ModalCloser
                c.Files.Enqueue(Path.Combine(dir, hds))
                For Each s In {"4", "1", "2", "2"}   ' points, instrument JSI, mm, ppm
                    c.Inputs.Enqueue(s)
                Next
                frm.mnuAnalyze.PerformClick()
                Assert.Contains("Analyze CBL Measurements: Input published data from a file?", c.Seen)
                If hds = "unmeasured.hds" Then
                    Assert.Contains(c.Seen, Function(s) s.Contains("Distance not found!"))
                    Assert.False(File.Exists(Path.Combine(dir, "tablemesa-1.rpt")))
                End If
            End Using
            CloseViewers()
        Next
        Assert.Equal(tra, File.ReadAllLines(TraFileName))
        frm.Dispose()

        Dim rpt = Lines(Path.Combine(dir, "tablemesa-1.rpt"))
        Assert.Equal("TABLE MESA CBL " & Today.ToString("MM-dd-yyyy"), rpt(0))
        ' the instrument measures 1 mm short of the published distances, with no scale error
        Assert.Equal("    SCALE ERROR                   = -.0301 PPM", rpt(4))
        Assert.Equal("    CONSTANT ERROR                = .001 METERS", rpt(6))
        Dim rows = rpt.Skip(rpt.Length - 6).ToArray()
        Assert.Equal("          150.0005      149.9995   0.0010      0.0000", rows(0))
        Assert.Equal({0.0009, 0.0011, 0.0011, 0.0009, 0.001}, rows.Skip(1).Select(Function(l) Val(Mid(l, 35, 7))))
    End Sub

    <Fact>
    Public Sub CompareListsTheRepeatedMeasurementsAroundTheirMean()
        Converted("")
        Dim rpt(0) As String
        CompareMeasurements(rpt, "", False)
        Assert.Equal(13, rpt.Length)
        Assert.Equal("FROM   TO  INST LINE F/B    HORZ       MEAN     RES  ALLOW", rpt(0))
        Assert.Equal("0010  0020  001   15  F   149.9997   149.9995   0.2   1.7", rpt(1))
        Assert.Equal("0010  0020  001   39  B   149.9992   149.9995  -0.2   1.7", rpt(2))
        Assert.Equal("0030  0040  001   59  B   970.0036   970.0031   0.5   2.0", rpt(12))

        ' Tools > Compare Measurements on a .TRA (upper case): the list goes to the .rpt, and the
        ' .TRA stays as it was
        Dim strTra As String = Path.ChangeExtension(TraFileName, ".TRA")
        File.Move(TraFileName, strTra)
        TraFileName = strTra
        Dim strBefore As String = File.ReadAllText(strTra)
        Dim frm As New frmMain
        Using c As New ModalCloser
            frm.mnuCompMeas_Click(Nothing, EventArgs.Empty)
        End Using
        CloseViewers()
        frm.Dispose()
        Assert.Equal(strBefore, File.ReadAllText(strTra))
        Assert.Equal(rpt, Lines(Path.ChangeExtension(strTra, ".rpt")))
        ' a .tra that cannot be read is reported to the caller
        TraFileName = Path.Combine(Path.GetDirectoryName(TraFileName), "gone.tra")
        Dim err As String = ""
        CompareMeasurements(rpt, err, False)
        Assert.EndsWith("gone.tra file not found!", err)
    End Sub

    <Fact>
    Public Sub ChkTravFileReportsNonNumericHumidityAndCountsEachReportLine()
        Dim tra = {"W   020.4C  823.0MB  5XH                    0010       000  06-15-2023 10:30:00S"}
        Dim rpt As String = "", n As Integer, err As String = ""
        ChkTravFile(tra, rpt, n, err)
        Assert.Contains("Line 1 Col 21-23 - Invalid humidity", rpt)
        ' the other lines: the J, P, U, I, H and D records missing
        Assert.Equal(rpt.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Length, n)
    End Sub

    <Fact>
    Public Sub ImportAtmPutsTheLoggerReadingsInWLinesAfterTheirDLines()
        Dim dir As String = Converted("")
        Dim frm As New frmMain
        For Each logger In {New With {.File = "logger_inst.csv", .Jsi = "3"}, New With {.File = "logger_prism.csv", .Jsi = "4"}}
            Using c As New ModalCloser
                c.Files.Enqueue(Path.Combine(dir, logger.File))
                c.Inputs.Enqueue(logger.Jsi)
                frm.mnuToolsImportAtm.PerformClick()
                Assert.Equal("Calibrate: Import complete!", c.Seen.Last)
            End Using
        Next
        ' the readings of 10:34:10 left out: the D line of 10:34 gets none, each later one its own
        Dim saved As String = File.ReadAllText(TraFileName)
        For Each logger In {New With {.File = "logger_inst.csv", .Jsi = "005"}, New With {.File = "logger_prism.csv", .Jsi = "006"}}
            Dim gap As String = Path.Combine(dir, "gap_" & logger.File)
            File.WriteAllLines(gap, File.ReadAllLines(Path.Combine(dir, logger.File)).Where(Function(l) Not l.StartsWith("4,")))
            Using c As New ModalCloser
                c.Files.Enqueue(gap)
                c.Inputs.Enqueue(logger.Jsi)
                frm.mnuToolsImportAtm.PerformClick()
            End Using
            Assert.Equal(11, Lines(TraFileName).Count(Function(l) l.StartsWith("W") AndAlso Mid(l, 56, 3) = logger.Jsi))
        Next
        File.WriteAllText(TraFileName, saved)
        frm.Dispose()

        Dim tra = Lines(TraFileName)
        Assert.Equal(12 * 4, tra.Count(Function(l) l.StartsWith("W")))
        ' 10:30:00 takes the readings of 10:30:10: the prism's (day count layout) at the To point,
        ' then the instrument's (date layout) at the From point; psi in mb
        Assert.StartsWith("D00100020", tra(14))
        Assert.Equal("W    20.7C  822.9MB  50H                    0020       004  06-15-2023 10:30:10S", tra(15))
        Assert.Equal("W    20.4C  823.2MB  52H                    0010       003  06-15-2023 10:30:10S", tra(16))
        Assert.StartsWith("D00400030", tra(tra.Length - 5))
        Assert.Equal("W    22.9C  821.4MB  39H                    0030       004  06-15-2023 11:14:10S", tra(tra.Length - 4))
        Assert.Equal("W    22.6C  821.6MB  41H                    0040       003  06-15-2023 11:14:10S", tra(tra.Length - 3))
        ' Adjust's check accepts them
        Dim rpt As String = "", n As Integer
        ChkTravFile(tra, rpt, n, "")
        Assert.Equal("", rpt)
    End Sub

    <Fact>
    Public Sub WeatherCorrectionTakesEitherUnitsAndMissingWeatherIsReported()
        ' RefIndex: ppm from C, mm Hg and % against the instrument's reference index
        Assert.Equal(7.8, RefIndex(20, 760, 50, 0.85, 281.8), 1)
        Assert.Equal(0.0, RefIndex(20, 823, 50, 0.85, 281.8))     ' mb is out of its mm Hg range

        Dim des As String = Path.Combine(NewFolder(), "w.des")
        DesTests.WriteDes(des)
        DesFile = des
        Dim err As String = ""
        ReIndex(DesFile, err)
        Dim head = {"I LEICA              TCRP1201 100001     0100001 800 TOTAL STATION         0001MM.1960MM 0.0000  286.3  01.0 01.5 0.6580",
                    "H00100020  1.32700  1.29100 0.1960 0.1960JDS 1         2    06-15-2023 10:30:00S",
                    "D00100020  149.9912                    U JDS 001       002  06-15-2023 10:30:00S 0 0.0     60.7"}
        Dim metric = head.Concat({"W   020.4C  823.0MB  55H                    0010       000  06-15-2023 10:30:00S",
                                  "W   020.6C  822.8MB  55H                    0020       000  06-15-2023 10:30:00S"}).ToArray()
        Dim imperial = head.Concat({"W   068.7F  24.30IN  55H                    0010       000  06-15-2023 10:30:00S",
                                    "W   069.1F  24.30IN  55H                    0020       000  06-15-2023 10:30:00S"}).ToArray()
        Dim none = head.ToArray()
        Dim ppm As New List(Of Double)
        Dim reports As New List(Of String)
        For Each tra In {metric, imperial, none}
            Dim inst(999), desig(9999) As String, elev(9999) As Double, bl As String = "", rpt As String = ""
            CorrectSlopeDist(tra, inst, desig, elev, 1, bl, rpt)
            ppm.Add(Val(Mid(tra(2), 91)))
            reports.Add(rpt)
        Next
        ' the same air in F and inches of mercury gives the same correction
        Assert.Equal(60.7, ppm(0))
        Assert.Equal(60.7, ppm(1))
        Assert.Equal("", reports(0))
        Assert.Equal("", reports(1))
        ' no W lines: reported, and no correction
        Assert.Contains("Temperature not found:", reports(2))
        Assert.Contains("Pressure not found:", reports(2))
        Assert.Equal(0.0, ppm(2))
    End Sub

    <Fact>
    Public Sub ReductionToHorizontalAndBackToTheMarks()
        Dim lat As Double = DegToRad(39.75), az As Double = DegToRad(90)
        ' level line at the reference height: only the (tiny) curvature comes off
        Assert.Equal(1000.0, ReduceToHz(lat, az, 100, 100, 0, 100, 0, 1000), 3)
        ' a 3 m rise over 5 m of slope leaves 4 m
        Assert.Equal(4.0, ReduceToHz(lat, az, 100, 100, 1.5, 103, 1.5, 5), 4)
        ' lines above the reference height shrink to it (1650 m above: 260 ppm)
        Assert.Equal(1000 * (1 - 1650 / EarthRad(lat, az)), ReduceToHz(lat, az, 0, 1650, 0, 1650, 0, 1000), 4)
        ' HZToMM takes a horizontal distance at H0 back to the chord between the marks
        Dim hz As Double = ReduceToHz(lat, az, 1650.5, 1650.5, 0, 1648.9, 0, 1400.0012)
        Assert.Equal(1400.0012, HZToMM(lat, az, hz, 1650.5, 1650.5, 1648.9), 4)
    End Sub

    <Fact>
    Public Sub AdjDistancesSolvesTheConstantAndTheLinesOfTheBaseline()
        ' 4 points at 0, 150, 430 and 1400 m measured 2 mm short: lines 12, 13, 14, 23, 24, 34
        Dim rd() As Double = {0, 149.998, 429.998, 1399.998, 279.998, 1249.998, 969.998}
        Dim ahd() As Double = Nothing, se As Double, err As String = ""
        AdjDistances(rd, ahd, se, err)
        Assert.Equal("", err)
        Assert.Equal(0.002, ahd(0), 6)
        Assert.Equal({150.0, 430.0, 1400.0, 280.0, 1250.0, 970.0}, ahd.Skip(1).Select(Function(x) Math.Round(x, 6)))
        Assert.Equal(0.0, se, 6)
        ' 3 points from lines 12, 13, 23; any other count is refused
        rd = {0, 149.998, 429.998, 279.998}
        AdjDistances(rd, ahd, se, err)
        Assert.Equal({0.002, 150.0, 430.0, 280.0}, ahd.Select(Function(x) Math.Round(x, 6)))
        rd = {0, 1, 2, 3, 4}
        AdjDistances(rd, ahd, se, err)
        Assert.StartsWith("Invalid number of distances (4)", err)
    End Sub
End Class
