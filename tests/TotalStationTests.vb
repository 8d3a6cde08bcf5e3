' The total station link (Tools > Get Inst Settings / Batt Level / Configuration) and Measure
' (frmShootDist), against the instrument stand-in of stubs/TotalStation that tests/run.sh starts:
' its "ComPort" setting names the pty, and device.txt beside the pty holds the instrument's values.
Public Class TotalStationTests

    ' Inst.par lines in the columns frmInstParEditor saves: 001 the total station, 002 its prism.
    Private Shared ReadOnly InstPar As String() = {
        InstLine("001", "LEICA", "TCRP1203", "TOTAL STATION", "640054", "800", "0.1960", "281.80", "0.6580"),
        InstLine("002", "LEICA", "GPR121", "PRISM", "123456", "900", "0.1960", "", "")}

    ''' <summary>
    ''' Builds one fixed-width Inst.par record: JSI in columns 1-3, make padded to 18 (4-21), model
    ''' to 8 (22-29), type to 22 (30-51), serial to 10 (52-61), then literals and padded values.
    ''' PadRight never truncates, so a value longer than its width would shift every later column;
    ''' "TCRP1203" fills its 8 exactly.
    ''' </summary>
    Private Shared Function InstLine(jsi$, make$, model$, type$, serial$, bbk$, ht$, refIdx$, wave$) As String
        Return jsi & make.PadRight(18) & model.PadRight(8) & type.PadRight(22) & serial.PadRight(10) & "00000" & bbk &
            "0010S0001MM" & ht.PadRight(6) & "M  0.0000  " & refIdx.PadRight(6) & " 01.0 01.0 " & wave.PadRight(6)
    End Function

    ''' <summary>
    ''' Inst.par in the program's folder (the support folder, with the program's own support
    ''' files), the stand-in as the port, no JSI chosen yet, and a fresh folder for the job.
    ''' </summary>
    Private Shared Function UseStandIn() As String
        ' Trimmed and re-added so the path ends in exactly one slash, since file names are
        ' appended to it directly, as on the next line.
        SupportFilePath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"
        ' Rewritten on every call, so each test starts from the same two records whatever an
        ' earlier test did.
        File.WriteAllLines(SupportFilePath & "Inst.par", InstPar)
        ' SetDevice looks for device.txt in this path's folder, so the setting must hold a full
        ' path to the port.
        gblComPort = GetSetting("Calibrate", "Settings", "ComPort", "")
        ' The silent-device test shows a timeout of 1 giving roughly one second, so 5 allows about
        ' five seconds per reply.
        gblTSTimeOut = 5
        ' Zero JSIs make the menu commands prompt for the instrument and reflector; the tests
        ' answer through the "Instrument JSI" and "Reflector JSI" keys, and a chosen JSI is then
        ' kept in these globals.
        gblIJSI = 0
        gblRJSI = 0
        ' The GUID in "N" form is 32 hex digits with no hyphens, so every call gets a folder of
        ' its own.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ts-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>Sets one value the stand-in instrument holds (it reads them on every command).</summary>
    Private Shared Sub SetDevice(key As String, value As String)
        ' The whole file is read and rewritten on each call.
        Dim file As String = Path.Combine(Path.GetDirectoryName(gblComPort), "device.txt")
        ' Drops any line for this key; matching on "key=" keeps "Power" from removing a line such
        ' as "PowerSave=". The new line goes last, so "Power=ON","Distance=1" becomes
        ' "Distance=1","Power=OFF".
        Dim lines = IO.File.ReadAllLines(file).Where(Function(l) Not l.StartsWith(key & "=")).ToList()
        lines.Add(key & "=" & value)
        IO.File.WriteAllLines(file, lines)
    End Sub

    ''' <summary>
    ''' A job as after File > New and Open: .tra with J, P and U (Celsius, mm Hg), a .des with the
    ''' header and stations 10 and 20, 100 m apart at the same elevation, in Maryland.
    ''' </summary>
    Private Shared Sub NewJob(dir As String)
        Dim err As String = ""
        ' Region globals matching the MD in the P line and in the .des header below.
        gblCountry = "US"
        gblState = "MD"
        gblCounty = ""
        ' Set before ReadTravFile, which is passed no file name.
        TraFileName = Path.Combine(dir, "job.tra")
        ' (file numbers belong to the assembly that opens them, so the lines are written here)
        File.WriteAllLines(TraFileName, {
            "J " & "TEST CBL".PadRight(38) & " CALIBRATE 01.00.00 " & Now.ToString("MM-dd-yyyy HH:mm:ss") & "R",
            "P     PAT SURVEYOR                       NGS              MD",
            "U     METERS 1900 NAD83  NAVD88 C MM KPH"})
        ReadTravFile(err, "")
        DesFile = Path.Combine(dir, "job.des")
        ' Desc is one shared record filled field by field, so it is cleared before each write to
        ' keep the previous station's fields out.
        ClearDescVariable()
        Desc.SSNum = "0000"
        Desc.State = "MD"
        Desc.Country = "US"
        ' Record 0 is the header and carries only the number 0000, state and country.
        WriteRecord(DesFile, 0, True, err)
        ' The two stations differ only in longitude, with the same latitude and OHt, which puts
        ' them east-west of each other at one elevation.
        For Each st In {New With {.Ssn = 10, .Lon = "0770000.00000"}, New With {.Ssn = 20, .Lon = "0770004.16600"}}
            ClearDescVariable()
            ' Format(10, "0000") gives "0010"; integer division makes the designations "CBL 1" and
            ' "CBL 2".
            Desc.SSNum = Format(st.Ssn, "0000")
            Desc.Designation = "CBL " & (st.Ssn \ 10).ToString
            Desc.Latitude = "390000.00000"
            Desc.Hemi1 = "N"
            Desc.Longitude = st.Lon
            Desc.Hemi2 = "W"
            Desc.OHt = "100.000"
            Desc.HSource = "O"
            ' The record number is the station number, 10 or 20.
            WriteRecord(DesFile, st.Ssn, True, err)
        Next
        ' Run once after every record is written.
        ReIndex(DesFile, err)
    End Sub

    ''' <summary>
    ''' Answers the program's modal dialogs while it is alive: an InputBox gets the answer whose key
    ''' its prompt contains; any other new modal window is closed and its text kept in Messages.
    ''' </summary>
    Private NotInheritable Class DialogAnswerer
        Implements IDisposable
        Public ReadOnly Messages As New List(Of String)
        Private ReadOnly m_Answers As Dictionary(Of String, String)
        ''' <summary>
        ''' A Windows Forms timer: its ticks are dispatched by a modal dialog's own message loop, so
        ''' the handler runs while the test is blocked inside the call that opened the dialog.
        ''' </summary>
        Private ReadOnly m_Timer As New Timer With {.Interval = 50}

        Public Sub New(answers As Dictionary(Of String, String))
            m_Answers = answers
            AddHandler m_Timer.Tick, AddressOf Answer
            ' Started in the constructor, so dialogs opened by any call inside the Using block are
            ' answered.
            m_Timer.Start()
        End Sub

        Private Sub Answer(sender As Object, e As EventArgs)
            ' Copied to a list first because closing a dialog can change OpenForms while it is
            ' walked.
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If f.Modal AndAlso f.Visible Then
                    Dim box = f.Controls.OfType(Of TextBox).FirstOrDefault()
                    ' All label texts joined with spaces form the prompt that keys are searched
                    ' in.
                    Dim prompt = String.Join(" ", f.Controls.OfType(Of Label).Select(Function(l) l.Text))
                    ' The first key, in dictionary order, found anywhere in the prompt; e.g. a
                    ' prompt containing "Instrument JSI" gets "1". Keys must not overlap, or the
                    ' earlier one wins.
                    Dim key = m_Answers.Keys.FirstOrDefault(Function(k) prompt.Contains(k))
                    If box IsNot Nothing AndAlso key IsNot Nothing Then
                        box.Text = m_Answers(key)
                    Else
                        ' MessageOf gives "" for forms without the private message field, and the
                        ' label text is kept instead.
                        Dim text = ModalCloser.MessageOf(f)
                        Messages.Add(f.Text & ": " & If(text = "", prompt, text))
                    End If
                    ' Every modal form gets OK, whatever buttons it has; setting DialogResult
                    ' closes a modal form and returns from its ShowDialog.
                    f.DialogResult = DialogResult.OK
                End If
            Next
        End Sub

        ''' <summary>
        ''' Disposing the timer stops it, so dialogs opened after the Using block are no longer
        ''' answered.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            m_Timer.Dispose()
        End Sub
    End Class

    <Fact>
    Public Sub GetEquipDataFindsTheJsiOrTheSerialAndTellsWhenMissing()
        UseStandIn()
        Dim rec As String = "", err As String = ""
        Dim jsi As Short = 2
        ' JSI 2 returns the prism's record unchanged.
        GetEquipData(jsi, rec, err)
        Assert.Equal("", err)
        Assert.Equal(InstPar(1), rec)
        ' JSI 0: ConvertOldToTra looks the equipment up by its code and takes the JSI back
        jsi = 0
        rec = "640054"
        GetEquipData(jsi, rec, err)
        Assert.Equal(1S, jsi)
        Assert.Equal(InstPar(0), rec)
        ' rec still holds record 001 here, but JSI 7 is not in Inst.par.
        jsi = 7
        GetEquipData(jsi, rec, err)
        Assert.Contains("JSI 7 not found", err)
        ' Pointing at a folder that does not exist makes Inst.par itself missing, a different
        ' failure whose text also contains "not found".
        SupportFilePath = Path.GetTempPath() & Guid.NewGuid.ToString("N") & "/"
        GetEquipData(jsi, rec, err)
        Assert.Contains("not found", err)
    End Sub

    <Fact>
    Public Sub WildTSPutsRepliesAtTheirIndexesAndTimesOutWhenTheDeviceIsSilent()
        UseStandIn()
        ' Index 1 is empty, and its reply stays Nothing, so an empty command is skipped without
        ' ending the run.
        Dim commands = {"GET/I/WI12" & vbCrLf, "", "CONF/90" & vbCrLf, "GET/I/WI58" & vbCrLf, "BAD" & vbCrLf}
        Dim replies(4) As String, err As String = ""
        ' Serial settings: 9600 baud, even parity, 7 data bits, 1 stop bit.
        WildTS(gblComPort, "9600,E,7,1", gblTSTimeOut, commands, replies, err)
        Assert.Equal({"*12....+0000000000640054", Nothing, "0090/0007", "*58..16+0000000000000034", "@W127"}, replies)
        ' an instrument error is passed on, and WildError puts it in words
        Assert.Equal("@W127", err)
        Assert.Contains("invalid command", WildError(err))

        ' Try/Finally turns the power back on so later tests talk to a responding instrument.
        SetDevice("Power", "OFF")
        Try
            Dim started = Now
            WildTS(gblComPort, "9600,E,7,1", 1, {"GET/I/WI12" & vbCrLf}, replies, err)
            Assert.Contains("No reply", err)
            ' Between 0.9 and 3 seconds shows the timeout of 1 passed here is used, not the 5 from
            ' UseStandIn.
            Assert.InRange((Now - started).TotalSeconds, 0.9, 3)
        Finally
            SetDevice("Power", "ON")
        End Try
    End Sub

    <Fact>
    Public Sub GetInstSettingsShowsTheInstrumentAndAppendsTheNLine()
        ' A fresh empty .tra, so the N line written is its last line.
        TraFileName = Path.Combine(UseStandIn(), "job.tra")
        File.WriteAllText(TraFileName, "")
        Dim frm As New frmMain
        Using dlg As New DialogAnswerer(New Dictionary(Of String, String) From {{"Instrument JSI", "1"}})
            frm.mnuGetInstSet.PerformClick()
            Assert.Single(dlg.Messages)
            Assert.Contains("INSTRUMENT SERIAL: 0000000000640054", dlg.Messages(0))
        End Using
        Dim last = File.ReadAllLines(TraFileName).Last()
        Assert.StartsWith("N INSTRUMENT SERIAL: 0000000000640054  INSTRUMENT TYPE: ", last)
        Assert.EndsWith("  ADDITIONAL CONSTANT: 3.4  PPM: 12.5", last)
        Assert.Equal(1S, gblIJSI)
        ' used again: the JSI already chosen is queried without a prompt
        Using dlg As New DialogAnswerer(New Dictionary(Of String, String))
            frm.mnuGetInstSet.PerformClick()
            Assert.Contains("INSTRUMENT SERIAL: 0000000000640054", dlg.Messages.Single())
        End Using
        ' Each use appends its own N line rather than replacing the first.
        Assert.Equal(2, File.ReadAllLines(TraFileName).Count(Function(l) l.StartsWith("N INSTRUMENT SERIAL: ")))
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub GetBattLevelShowsTheLevelInTheTitleAndConfigurationListsTheSettings()
        UseStandIn()
        gblIJSI = 1     ' chosen before: its Inst.par record is read again
        Dim frm As New frmMain
        ' No answerer runs here, so this path must open no modal dialog or the click would block.
        frm.mnuGetBatLvl.PerformClick()
        Assert.EndsWith("Battery level: 70%", frm.Text)

        Using dlg As New DialogAnswerer(New Dictionary(Of String, String))
            frm.mnuGetConfig.PerformClick()
            ' Nothing modal: the configuration opens in a separate frmEdit window.
            Assert.Empty(dlg.Messages)
        End Using
        ' Last picks the newest Configuration window if earlier ones are still open.
        Dim viewer = Application.OpenForms.OfType(Of frmEdit).Last(Function(f) f.Text = "Configuration")
        Assert.Contains("BATTERY LEVEL 7", viewer.txtEdit.Text)
        Assert.Contains("DISTANCE DISPLAYED DECIMALS: 4", viewer.txtEdit.Text)
        viewer.Close()
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub MeasureAsManagerWritesRecordsThatCorrectSlopeDistReadsBack()
        NewJob(UseStandIn())
        ' Manager mode gives the "Initial Measurement" form; the non-manager test gets "Check EDM
        ' Measurements".
        blnManager = True
        Dim frm As New frmMain
        ' The default instance is the one the menu command shows.
        Dim shoot = Global.Calibrate.My.MyProject.Forms.frmShootDist
        Using dlg As New DialogAnswerer(New Dictionary(Of String, String) From {
                {"From station", "10"}, {"To station", "20"}, {"initials", "abc"},
                {"Instrument JSI", "1"}, {"Reflector JSI", "2"}})
            frm.mnuMeas.PerformClick()
            Assert.Equal("Initial Measurement", shoot.Text)
            shoot.txtTriHtFrom.Text = "1.2"
            shoot.txtTriHtTo.Text = "1.3"
            shoot.txtTempFromBefore.Text = "20" : shoot.txtTempFromAfter.Text = "22"
            shoot.txtTempToBefore.Text = "21" : shoot.txtTempToAfter.Text = "23"
            shoot.txtPressFromBefore.Text = "750" : shoot.txtPressFromAfter.Text = "752"
            shoot.txtPressToBefore.Text = "751" : shoot.txtPressToAfter.Text = "753"
            shoot.txtHumidFromBefore.Text = "50" : shoot.txtHumidFromAfter.Text = "60"
            shoot.txtHumidToBefore.Text = "55" : shoot.txtHumidToAfter.Text = "65"
            ' Three shots average (100.0001 + 100.0003 + 100.0005) / 3 = 100.0003, the distance
            ' later found in the summary and in the file.
            For Each d In {"100.0001", "100.0003", "100.0005"}
                SetDevice("Distance", d)
                shoot.btnShoot.PerformClick()
            Next
            Assert.Equal("3", shoot.txtReplications.Text)
            Dim corrected = Val(shoot.txtCorrSlopeDist.Text)
            ' OK writes the records and resets the form: replications back to "0" and OK hidden.
            shoot.btnOK.PerformClick()
            Assert.Empty(dlg.Messages)
            Assert.Equal("0", shoot.txtReplications.Text)
            Assert.False(shoot.btnOK.Visible)
            Assert.Contains("0010  0020   100.0003  001", shoot.txtComp.Text)

            Dim tra(0) As String, err As String = ""
            FTA(TraFileName, tra, "", err)
            tra = tra.Where(Function(l) l <> "").ToArray()
            ' After J, P and U the new lines run I, I, H, D, W, W, so tra(6) is the D line.
            Assert.Equal("IIHDWW", String.Concat(tra.Skip(3).Select(Function(l) l(0))))
            Assert.Equal({"001", "002"}, tra.Skip(3).Take(2).Select(Function(l) Mid(l, 46, 3)))
            Assert.Equal(" 3 0.1", Mid(tra(6), 81, 6))
            ' Adjust's check finds nothing (the W lines name the instrument in columns 56-58)
            Dim rpt As String = "", errCount As Integer
            ChkTravFile(tra, rpt, errCount, err)
            Assert.Equal("", rpt)

            ' Work buffers CorrectSlopeDist fills; only errRpt is checked.
            Dim inst(999), desig(9999) As String, elev(9999) As Double, bl As String = "", errRpt As String = ""
            CorrectSlopeDist(tra, inst, desig, elev, 1, bl, errRpt)
            Assert.Equal("", errRpt)
            Dim slope, horz, meanHorz As Double
            GetDistance(tra, 1, 20, 10, "U", slope, horz, meanHorz, err)
            Assert.Equal("", err)
            Assert.Equal(100.0003, slope, 4)
            ' the weather and the instrument read back give the correction the form showed
            Assert.Equal(corrected, slope * (1 + Val(Mid(tra(6), 91)) * 0.000001), 4)
            ' Both stations have the same elevation, so the horizontal distance falls within a
            ' millimetre below the corrected slope distance.
            Assert.InRange(horz, corrected - 0.001, corrected)
            shoot.Close()
        End Using
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub MeasureAsBaselineUserWritesAnERecordThatGetDistanceReadsBack()
        NewJob(UseStandIn())
        blnManager = False
        Dim frm As New frmMain
        Dim shoot = Global.Calibrate.My.MyProject.Forms.frmShootDist
        Using dlg As New DialogAnswerer(New Dictionary(Of String, String) From {
                {"From station", "20"}, {"To station", "10"}, {"initials", "XY"},
                {"Instrument JSI", "1"}, {"Reflector JSI", "2"}})
            frm.mnuMeas.PerformClick()
            Assert.Equal("Check EDM Measurements", shoot.Text)
            ' Two shots average (99.9990 + 99.9994) / 2 = 99.9992.
            For Each dist In {"99.9990", "99.9994"}
                SetDevice("Distance", dist)
                shoot.btnShoot.PerformClick()
            Next
            Assert.Equal("99.9992", shoot.txtCorrSlopeDist.Text)
            shoot.btnOK.PerformClick()
            Assert.Single(dlg.Messages)   ' mnuMeas's instructions only

            Dim tra(0) As String, err As String = ""
            FTA(TraFileName, tra, "", err)
            Dim d = tra.Single(Function(l) l.StartsWith("D"))
            ' D, from station 0020, to station 0010, then the distance twice.
            Assert.Equal("D00200010   99.9992  99.9992", Left(d, 28))
            ' Columns 40-48 hold the type letter, the initials and the instrument JSI 001.
            Assert.Equal("E XY  001", Mid(d, 40, 9))

            Dim inst(999), desig(9999) As String, elev(9999) As Double, bl As String = "", errRpt As String = ""
            CorrectSlopeDist(tra, inst, desig, elev, 1, bl, errRpt)
            Assert.Equal("", errRpt)
            Dim slope, horz, meanHorz As Double
            ' Asked for 10 to 20, the reverse of the recorded 20 to 10, and still found.
            GetDistance(tra, 1, 10, 20, "E", slope, horz, meanHorz, err)
            Assert.Equal("", err)
            Assert.Equal(99.9992, horz, 4)
            Assert.Equal(99.9992, meanHorz, 4)
            shoot.Close()
        End Using
        frm.Dispose()
    End Sub
End Class
