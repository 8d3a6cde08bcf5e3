' Exports the stations of the current designation file to a Google Earth .kml file and opens it,
' and separately shows the published calibration baseline listing for a state. The export reads
' each record into the shared Desc buffer through ReadRecord, writes a placemark for each station
' that has coordinates, then draws a line for each traverse connection. Station names kept in
' SSNum during the placemark pass become the line labels later, so that pass must run first. Both
' handlers report failures from the runtime or from a helper's strError through one message box
' and SaveErrorInfo.
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub mnuViewGE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewGE.Click
        Dim FrState() As String, StLimit As String, EndLimit As String, p As Short
        Dim FromSSN As Short, strError As String, ToSSN As Short, Q As Short, RecSave As Short
        Dim TotRecs As Integer, RecsIndex As Short, NMProj As String, LastRec As Short
        Dim SaveRecNum As Short, RsLatDeg As Double, RsLonDeg As Double, NSFlag As String
        Dim i As Short, EWFlag As String, GEKMLFileName As String, TraverseLine As String, LineVals() As String
        Dim NMFrom() As String
        Dim TravConBegDes() As String
        Dim FrComb() As String, MaxComb As Integer, TrNum As String, TravName As String, TotalStns As Double
        Dim Des() As String, StartPt As Double, EndPt As Double, RecLen As Integer, TrFromDes() As String
        Dim TrFrom() As Integer, TrTo() As Integer
        ' These arrays are indexed by station serial number, so 0 to 9999 covers any four-digit
        ' number parsed from a traverse connection.
        Dim LatArr(9999) As Double, LonArr(9999) As Double
        Dim SSNum(9999) As String
        Dim NMNum As String
        Dim strVMNums As String

        On Error GoTo ErrHandler

        ReDim NMFrom(5)
        ReDim TravConBegDes(0)

        ' The last four characters are dropped, so "C:\proj\site.des" becomes "C:\proj\site.kml".
        GEKMLFileName = Strings.Left(DesFile, Len(DesFile) - 4) + ".kml"
        NMProj = Path.GetDirectoryName(DesFile) + "\"
        Call GetLatLonLimits(DesFile, RsLatDeg, RsLonDeg, EndPt, TotalStns, StartPt, NSFlag, EWFlag, LatArr, LonArr)
        ' A longitude above 180 is folded back and marked east; for example, 250 becomes 110E.
        If LonArr(0) > 180 Then
            LonArr(0) = 360 - LonArr(0)
            EWFlag = "E"
        End If

        If NSFlag = "S" Then LatArr(0) = -LatArr(0)      'South Latitude
        If EWFlag = "W" Then LonArr(0) = -LonArr(0)      'West Longitude

        RecLen = Len(Desc)
        ' The file holds fixed-length records; for example, 12800 bytes with a 128-byte Desc gives
        ' 100 records, and LastRec 99 becomes the progress bar maximum.
        TotRecs = FileLen(DesFile) / RecLen
        LastRec = TotRecs - 1

        PB.Value = 0

        sbStatusBar.Items(0).Text = "Creating .kml file"
        System.Windows.Forms.Application.DoEvents()

        ' This Do runs once. Success leaves through Exit Sub, while Exit Do drops into ErrHandler so the
        ' error gets reported.
        Do 'Create a .kml type file

            'Create and open the .kml file
            q = FreeFile()
            FileOpen(q, GEKMLFileName, OpenMode.Output)

            'Initialize the .kml file in Google Earth has to have a description
            Call GoogleHdr(q, "0.7")

            'tell Google Earth where to look
            Call GoogleLookAt(q, LatArr(0), LonArr(0), Math.Abs((EndPt - RsLatDeg)) * 111006, 0, 0)

            'now start doing the work

            'Here each record in the designation file is saved as a placemark.
            PB.Maximum = LastRec
            PB.Visible = True

            Call ReIndex(DesFile, strError)

            For RecsIndex = LowSSN To HighSSN
                If RecordNumber(RecsIndex) > 1 Then
                    Call ReadRecord(DesFile, SaveRecNum, RecsIndex)
                    ' Records without a positive station number get no placemark, but they still
                    ' advance the progress bar.
                    If Val(Desc.SSNum) > 0 Then
                        ' A station number "12" becomes "--12".
                        NMNum = "--" + Desc.SSNum

                        ' The name is stored even when coordinates are missing, so baseline labels
                        ' can still use it.
                        SSNum(RecsIndex) = Trim(Desc.Designation)
                        If Trim(Desc.Latitude) <> "" And Trim(Desc.Longitude) <> "" Then
                            ' Non-empty mark numbers are joined with spaces; for example, "A1",
                            ' blank, "C3", blank gives "A1 C3".
                            strVMNums = ""
                            Select Case Trim(Desc.VMNum)
                                Case Is <> ""
                                    strVMNums = Trim(Desc.VMNum)
                            End Select
                            Select Case Trim(Desc.VMNum2)
                                Case Is <> ""
                                    strVMNums = strVMNums + " " + Trim(Desc.VMNum2)
                            End Select
                            Select Case Trim(Desc.VMNum3)
                                Case Is <> ""
                                    strVMNums = strVMNums + " " + Trim(Desc.VMNum3)
                            End Select
                            Select Case Trim(Desc.VMNum4)
                                Case Is <> ""
                                    strVMNums = strVMNums + " " + Trim(Desc.VMNum4)
                            End Select
                            Call GooglePlacePt(q, Trim(Desc.Designation), Trim(Desc.PID), Trim(Desc.Designation), Desc.Hemi1, Desc.Latitude, Desc.Hemi2, Desc.Longitude, Trim(Desc.OHt), Desc.HOrder, Desc.VOrder, Trim(Desc.VSource), "Both", NMNum, NMFrom, Trim(Desc.SurfMkr), Trim(Desc.SurfSet), Trim(Desc.Stamping), Trim(Desc.StabOver), Trim(Desc.Condition), "", NMProj, strVMNums, strError)
                            ' The .kml file is still open here; ErrHandler closes it.
                            If strError <> "" Then
                                GoTo ErrHandler
                            End If
                        End If
                    End If
                    PB.Value += 1
                End If
            Next RecsIndex

            ReDim TrFromDes(0)
            Call GetTravConn(TraFileName, TravConBegDes, strError)
            ' Leaving the Do falls through to ErrHandler, which reports the connection error.
            If strError <> "" Then Exit Do

            Call RemBlanksInArray(TravConBegDes, TrFromDes, strError)
            If strError <> "" Then GoTo ErrHandler

            For i = LBound(TrFromDes) To UBound(TrFromDes)
                ' Only entries starting with D or A are drawn. The next four characters are the
                ' from-station and the four after them are the to-station, so "D00120045" links 12
                ' to 45.
                Select Case Strings.Left(TrFromDes(i), 1)
                    Case "D", "A"

                        FromSSN = Val(Mid(TrFromDes(i), 2, 4))
                        ToSSN = Val(Mid(TrFromDes(i), 6, 4))
                        Call GooglePlotLine(q, SSNum(FromSSN) + " - " + SSNum(ToSSN), LatArr(FromSSN), -LonArr(FromSSN), LatArr(ToSSN), -LonArr(ToSSN), "WhtLin", strError, False)
                End Select
            Next i

            ' These tags close the document so Google Earth reads a complete file.
            PrintLine(q, "</Document>")
            PrintLine(q, "</kml>")

            FileClose(q, RecSave)

            ToolStripStatusLabel1.Text = "Starting Google Earth"
            PB.Visible = False
            System.Windows.Forms.Application.DoEvents()

            Call StartGoogleEarth(GEKMLFileName, strError)

            Dim SaveTime As Single
            SaveTime = DateAndTime.Timer   ' Remember time.
            ' This waits for about 12 seconds without yielding after Google Earth is launched.
            ' Only then are the cursor and status text reset.
            Do While DateAndTime.Timer - SaveTime < 12
                'wait for 12 seconds
            Loop

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            System.Windows.Forms.Application.DoEvents()

            PB.Visible = False

            ToolStripStatusLabel1.Text = ""
            sbStatusBar.Items(0).Text = ""
            Me.Refresh()

            Exit Sub
        Loop

ErrHandler:
        ' The .kml file is closed so that the next export can open it again.
        If q > 0 Then FileClose(q)
        ' Both texts are shown because a failure may come from the runtime or from a helper that
        ' only sets strError.
        MsgBox(Err.Description + ControlChars.CrLf + strError)
        Call SaveErrorInfo(Err.Description, strError, Me.Name, "mnuViewGE.Click")
    End Sub

    Private Sub mnuViewPubCBLData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewPubCBLData.Click
        'Displays the published calibration data for the designation file for the state identified in the designation file.

        Dim strError As String, RecsIndex As Short, StAbbrev As String, strCBLUrl As String, FileContent As String
        Dim LineCounter As Short, FileTitle As String, i As Integer

        On Error GoTo ErrHandler
        ' The record at index 0 supplies the state used to choose the listing.
        Call ReadRecord(DesFile, RecsIndex, 0)
        StAbbrev = Desc.State
        If Trim(StAbbrev) = "" Then
            StAbbrev = InputBox("Enter State", "View Calibration")
        End If

        ' An empty answer, such as a cancelled input box, ends the handler quietly.
        If Trim(RemNull(StAbbrev)) <> "" Then
            ' For example, a state of "TX" requests the path "/CBLINES/BASELINES/tx" under
            ' BaseUrl.
            strCBLUrl = BaseUrl + "/CBLINES/BASELINES/" + LCase(StAbbrev)
            Call GetIntData(strCBLUrl, FileContent, gblTimeOut, 3, strError)
            If strError <> "" Then GoTo ErrHandler

            ' Text that uses bare line feeds is converted so the viewer shows separate lines; "a"
            ' LF "b" becomes "a" CR LF "b".
            If InStr(FileContent, vbCr) = 0 Then FileContent = Replace(FileContent, vbLf, vbCrLf)
            Call ViewFile(FileContent, False, 0, "Calibration Baselines", "N", False)
        End If
        Exit Sub

ErrHandler:
        PB.Visible = False
        ' Called with no arguments, FileClose closes every file opened with FileOpen, whichever
        ' one was open when the error occurred.
        FileClose()
        MsgBox(Err.Description + ControlChars.CrLf + strError)
        Call SaveErrorInfo(Err.Description, strError, Me.Name, "mnuViewPubCBLData.Click")

    End Sub

End Class
