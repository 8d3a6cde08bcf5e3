' Fetches HTML pages from the service at BaseUrl through GetIntData and turns their table rows
' into delimited strings: the project lists of a mark, the children that share a parent's
' stamping, state and county for positions, neighbor lists, the marks of a county, and whether a
' photo exists. GetChildren reads the parent's record with GetIDBData and its neighbors with
' GetNeighbor in UID form. GetNeighbor and GetMkListByCO strip each cell with RemoveHtmlCodes.
' Request errors come back in the ByRef ErrMsg, and the Subs return once a request has set it.
' GetIntStCo and GetNeighborsForAll send points in batches and update frmMain's progress bar and
' status bar as they go.
Partial Module modIntData
    Public Sub GetAllProjects(ByRef strPID As String, ByRef strProjects As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        'This function uses the NGSIDB to determine which projects a mark
        ' appears in, except in the case of GPS OBS.  For GPS OBS, this function
        ' will only return whether or not the point has been OCC'ed.  Call GetGPSProjects
        ' if you want ALL sessions.
        'Accepts:
        '  strPID - point to check for projects
        'Returns:
        '  strProjects - list of projects
        Dim arrTmp() As String, arrTmp2() As String
        Dim intCnt As Short
        Dim strHtml As String = "", strTmp As String = ""
        Dim strURL As String = ""
        ' The list is cleared first, so an empty PID or a failed request leaves the caller with an
        ' empty string rather than an earlier result.
        strProjects = ""
        If strPID = "" Then Exit Sub
        ' The title asks for the level, direction, distance and GPS source tables; below, only
        ' rows whose first cell is one of the four *_OBS types are used.
        strURL = BaseUrl & "/retrieveMarkData/mark_sources?pid=" & strPID &
          "&title=LEVEL+DIR+DIST+GPS"
        GetIntData(strURL, strHtml, intTimeOut, 3, ErrMsg)
        If ErrMsg <> "" Then Exit Sub
        ' Upper-casing the reply lets the tag prefixes below match whatever case the server
        ' writes.
        strHtml = UCase(strHtml)
        ' Lines are split on CRLF when the reply has any, and on LF otherwise, so either line
        ' ending gives one array entry per row.
        If InStr(strHtml, vbCrLf) > 0 Then
            arrTmp = Split(strHtml, vbCrLf)
        Else
            arrTmp = Split(strHtml, vbLf)
        End If
        For intCnt = LBound(arrTmp) To UBound(arrTmp)
            If Left(arrTmp(intCnt), 15) = "<TR><TD>DIR_OBS" Or
              Left(arrTmp(intCnt), 16) = "<TR><TD>DIST_OBS" Or
              Left(arrTmp(intCnt), 15) = "<TR><TD>GPS_OBS" Or
              Left(arrTmp(intCnt), 17) = "<TR><TD>LEVEL_OBS" Then
                ' Splitting the row at cell boundaries puts the project in index 2; its first ten
                ' characters, trimmed, are the project name that gets listed.
                arrTmp2 = Split(arrTmp(intCnt), "</TD><TD>")
                ' A project is added only if "name, " is not already in the list, so a project
                ' appearing in several observation tables is listed once.
                If InStr(1, strProjects, Trim(Left(arrTmp2(2), 10)) & ", ") = 0 Then
                    strProjects = strProjects & Trim(Left(arrTmp2(2), 10)) & ", "
                End If
            End If
        Next
        ' The trailing separator is dropped, e.g. "A1, B2, " becomes "A1, B2"; an empty list stays
        ' empty.
        If Right(strProjects, 2) = ", " Then
            strProjects = Left(strProjects, Len(strProjects) - 2)
        End If
    End Sub
    Public Sub GetChildren(ByVal strParentPid As String, ByRef arrChild() As String,
      ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        'This function uses the NGSIDB to determine children of given
        ' monument.
        'Accepts:
        '  strPID - parent point to check for children
        'Returns:
        '  arrChild - array of children points.
        Dim arrNbr(0) As String, arrIDB(0) As String, arrTmp() As String
        Dim intCnt As Short, intChild As Short
        Dim strLat As String = ""
        Dim strLon As String = ""
        Dim strParentStamp As String = ""
        ' A blank PID returns quietly with no error and arrChild untouched; any other invalid PID
        ' sets ErrMsg.
        If isValidPID(strParentPid) = True Then
            GetIDBData(strParentPid, arrIDB, intTimeOut, ErrMsg)
            If ErrMsg <> "" Then Exit Sub
            ' Field 2 of the record is the parent's stamping; fields 31 and 32 give the position
            ' with their first character dropped, the same form in which GetNeighbor splits a
            ' hemisphere letter off its coordinates.
            strParentStamp = Trim(arrIDB(2))
            strLat = Mid(arrIDB(31), 2)
            strLon = Mid(arrIDB(32), 2)

            ' GetNeighbor is called with only blnGetUID set, so each entry reads
            ' UID|PID|distance|azimuth|designation|..., which is why indexes 0, 1 and 4 are used
            ' below.
            GetNeighbor(strLat, strLon, arrNbr, intTimeOut, ErrMsg, False, False, True, False)
            If ErrMsg <> "" Then Exit Sub
            ' Slot 0 of the neighbor list is always left empty by GetNeighbor; the check for "|"
            ' skips it and any other empty entry.
            For intCnt = LBound(arrNbr) To UBound(arrNbr)
                If InStr(arrNbr(intCnt), "|") > 0 Then
                    arrTmp = Split(arrNbr(intCnt), "|")
                    ' A neighbor counts as a child when the first word of its designation matches
                    ' the first word of the parent's stamping; the parent itself is excluded by
                    ' PID.
                    If FirstWord(arrTmp(4)) = FirstWord(strParentStamp) And
                      (arrTmp(1) <> strParentPid) Then
                        ' arrChild grows by one slot for each child, starting at index 0; if there
                        ' is no child, the array is not resized.
                        ReDim Preserve arrChild(intChild)
                        ' Each child is stored as "UID PID designation".
                        arrChild(intChild) = arrTmp(0) & " " & arrTmp(1) & " " & Trim(arrTmp(4))
                        intChild += 1
                    End If
                End If
            Next
        ElseIf Trim(strParentPid) = "" Then
        Else
            ErrMsg = "Invalid PID!"
        End If
    End Sub
    Public Sub GetIntStCo(ByRef arrLatLon27() As String, ByRef arrCtySt() As String,
      ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        'This function returns the state and county based on the lat/lon
        ' of the first array sent in.
        'Accepts:
        '  arrLatLon27 - Array of lat/lon
        'Returns:
        '  arrCtySt - Coresponding array of state/county
        Dim arrTmp() As String
        Dim intSegBegin As Short, intBatchPos As Short
        Dim strHtml As String = "", strParams As String = ""
        Dim strURL As String = ""
        Dim intRcd As Short
        ' The progress bar runs up to the last index of the input array.
        frmMain.PB.Maximum = UBound(arrLatLon27)
        ' Points go out ten per request, for up to 100 requests. intSegBegin starts at 0, so the
        ' first batch covers indexes 1 to 10 and index 0 is never sent.
        For intRcd = 1 To 100
            strURL = BaseUrl & "/get_counties/getcounties?"
            strParams = ""
            For intBatchPos = 1 To 10
                ' Parameters are numbered 1 to 10 within each batch. The loop ends early at the
                ' last index; e.g. with UBound 23 the batches are 1-10, 11-20 and 21-23.
                strParams = strParams & intBatchPos.ToString("##") & "=" & arrLatLon27(intBatchPos + intSegBegin) & "&"
                If intBatchPos + intSegBegin = UBound(arrLatLon27) Then Exit For
            Next
            ' The final "&" is removed before the request.
            strURL = strURL & Left(strParams, Len(strParams) - 1)
            GetIntData(strURL, strHtml, intTimeOut, 3, ErrMsg)
            If ErrMsg <> "" Then Exit Sub
            ' The reply is split at each "<p>", so piece k answers the k-th point of the batch;
            ' characters 30 to 57 of that piece are stored as its county and state.
            arrTmp = Split(strHtml, "<p>")
            For intBatchPos = 1 To 10
                ' Results stop at the end of arrCtySt, even if the reply holds more pieces.
                If intBatchPos + intSegBegin <= UBound(arrCtySt) Then
                    arrCtySt(intBatchPos + intSegBegin) = Mid(arrTmp(intBatchPos), 30, 28)
                Else
                    Exit For
                End If
            Next
            ' The loop above leaves intBatchPos one past the last place it filled, e.g. 11 after a full
            ' batch.
            If intBatchPos + intSegBegin > UBound(arrLatLon27) Then Exit Sub
            ' The offset moves to the next batch. Tracing UBound 23: the third batch starts at 20,
            ' fills 21 to 23, leaves intBatchPos at 4, and 4 + 20 > 23 ends the Sub.
            intSegBegin += 10

            ' Value is set only while it is below Maximum, since a ProgressBar rejects a Value
            ' above its Maximum.
            If intBatchPos + intSegBegin < frmMain.PB.Maximum Then
                frmMain.PB.Value = intBatchPos + intSegBegin
            End If
            ' No batch is started past the end of the results array.
            If intSegBegin + 1 > UBound(arrCtySt) Then Exit Sub
        Next
    End Sub
    Public Sub GetGPSProjects(ByRef strPID As String, ByRef strProjects As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        'This function uses the NGSIDB to determine which projects a
        ' GPS point appears in. STRPID may contain a comma separated list
        ' of points.
        'Accepts:
        '  strPID - point(s) to check for projects - space delimited list
        'Returns:
        '  strProjects - list of projects
        Dim arrTmp() As String, arrTmp2() As String
        Dim intCnt As Short
        Dim strHtml As String = ""
        Dim strURL As String = ""
        ' The result is cleared first, so an empty PID or a failed request returns an empty list.
        strProjects = ""
        If strPID = "" Then Exit Sub
        ' The PID text goes into the query unchanged; only the GPS source table is requested.
        strURL = BaseUrl & "/retrieveMarkData/mark_sources?pid=" & strPID &
          "&title=GPS"
        GetIntData(strURL, strHtml, intTimeOut, 3, ErrMsg)
        If ErrMsg <> "" Then Exit Sub
        strHtml = UCase(strHtml)
        If InStr(strHtml, vbCrLf) > 0 Then
            arrTmp = Split(strHtml, vbCrLf)
        Else
            arrTmp = Split(strHtml, vbLf)
        End If
        For intCnt = LBound(arrTmp) To UBound(arrTmp)
            ' Only GPS observation rows are read; project extraction, de-duplication and trimming
            ' of the separator work as in GetAllProjects.
            If Left(arrTmp(intCnt), 15) = "<TR><TD>GPS_OBS" Then
                arrTmp2 = Split(arrTmp(intCnt), "</TD><TD>")
                If InStr(1, strProjects, Trim(Left(arrTmp2(2), 10)) & ", ") = 0 Then
                    strProjects = strProjects & Trim(Left(arrTmp2(2), 10)) & ", "
                End If
            End If
        Next
        If Right(strProjects, 2) = ", " Then
            strProjects = Left(strProjects, Len(strProjects) - 2)
        End If
    End Sub
    Public Sub GetNeighbor(ByVal strLat As String, ByVal strLon As String,
      ByRef arrNbrs() As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String,
      Optional ByVal blnIncPosition As Boolean = False, Optional ByVal blnPidListFormat As Boolean = False,
      Optional ByVal blnGetUID As Boolean = False, Optional ByVal blnSortByDist As Boolean = False)
        'This function utilized the OLD Neighbor program to grad the
        ' available neighbors from the NGSIDB given the Lat/Lon
        'Accepts:
        '  strLat
        '  strLon
        '  blnIncPosition - add lat/lon to neighbor list
        '  blnPidListFormat - return PID List
        '  blnGetUID - return UID of neighbor
        Dim strAzDms As String = ""
        Dim arrTmp() As String, arrHtml() As String
        Dim intNo As Short, intCnt As Short
        Dim rad_Lat As Double, rad_Lon As Double
        Dim strHtml As String = ""
        Dim strURL As String = ""
        Dim strPID As String = ""
        Dim strDesc As String = ""
        Dim strUID As String = ""
        Dim strDesig As String = ""
        Dim strFld5 As String = ""
        Dim strFld6 As String = ""
        Dim strLatHem As String = ""
        Dim strLonHem As String = ""
        Dim strFld7 As String = ""
        Dim strFld8 As String = ""
        Dim strFld9 As String = ""
        Dim strFld10 As String = ""
        Dim strFld11 As String = ""
        Dim strFld12 As String = ""
        Dim strFld13 As String = ""
        Dim strFld14 As String = ""
        Dim lat_dec As String = ""
        Dim lon_dec As String = ""
        ' A single request returns the neighbors of the one position given.
        strURL = BaseUrl & "/neighbors41/multi_neighbors?Lat=" & strLat & "&Lon=" & strLon

        GetIntData(strURL, strHtml, intTimeOut, 3, ErrMsg)
        If ErrMsg <> "" Then Exit Sub
        strHtml = UCase(strHtml)
        ' Each piece after splitting at "<TR>" is one table row. A neighbor row splits at "<TD>"
        ' into exactly 17 parts, a leading piece and 16 cells; any other piece is skipped.
        arrHtml = Split(strHtml, "<TR>")

        ' The query point is converted to radians once, for the distance and azimuth to each
        ' neighbor.
        rad_Lat = DMSToRad(strLat)
        rad_Lon = DMSToRad(strLon)
        intNo = 0
        ' The array is reset and slot 0 is left empty; neighbors are stored from index 1.
        ReDim arrNbrs(0)
        Dim dblNbrLat As Double, dblNbrLon As Double, dblAz As Double, dblBackAz As Double, dblDist As Double

        For intCnt = LBound(arrHtml) To UBound(arrHtml)
            arrTmp = Split(arrHtml(intCnt), "<TD>")
            If UBound(arrTmp) = 16 Then
                strPID = RemoveHtmlCodes(arrTmp(1))
                strDesc = RemoveHtmlCodes(arrTmp(2))
                strUID = RemoveHtmlCodes(arrTmp(3))
                strDesig = RemoveHtmlCodes(arrTmp(4))
                strFld5 = RemoveHtmlCodes(arrTmp(5))
                strFld6 = RemoveHtmlCodes(arrTmp(6))
                strFld7 = RemoveHtmlCodes(arrTmp(7))
                strFld8 = RemoveHtmlCodes(arrTmp(8))
                strFld9 = RemoveHtmlCodes(arrTmp(9))
                strFld10 = RemoveHtmlCodes(arrTmp(10))
                strFld11 = RemoveHtmlCodes(arrTmp(11))
                strFld12 = RemoveHtmlCodes(arrTmp(12))
                strFld13 = RemoveHtmlCodes(arrTmp(13))
                strFld14 = RemoveHtmlCodes(arrTmp(14))
                ' Cells 15 and 16 begin with a hemisphere letter, followed by the coordinate text.
                strLatHem = RemoveHtmlCodes(Left(arrTmp(15), 1))
                lat_dec = RemoveHtmlCodes(Mid(arrTmp(15), 2))
                strLonHem = RemoveHtmlCodes(Left(arrTmp(16), 1))
                lon_dec = RemoveHtmlCodes(Mid(arrTmp(16), 2))
                dblNbrLat = DMSToRad(lat_dec)
                dblNbrLon = DMSToRad(lon_dec)
                intNo += 1
                ReDim Preserve arrNbrs(intNo)
                ' The PID-list record is fixed-width, with dotted placeholder fields, and computes
                ' no distance or azimuth.
                If blnPidListFormat = True Then
                    'PID LIST FORMAT
                    arrNbrs(intNo) = "|....|" & strPID & "|" & Fmt3(strFld6, 4) & "|" & Fmt3(strFld5, 6)
                    arrNbrs(intNo) &= "|5..|...........|" & strLatHem & Fmt3(lat_dec, 12) & "|" & strLonHem & Fmt3(lon_dec, 13)
                    arrNbrs(intNo) &= "|....|" & Fmt3(strFld9, 1) & "|" & Fmt3(strDesig, 50) & "|" & Fmt3(strFld7, 2) & "|"
                    arrNbrs(intNo) &= Fmt5(strFld8, 2) & "|" & Fmt3(strFld14, 50) & "|" & Space(10) & "|" & strDesc
                Else
                    'NEIGHBOR LIST
                    GeoInv2(rad_Lat, -rad_Lon, dblNbrLat, -dblNbrLon, dblAz, dblBackAz, dblDist, ErrMsg)
                    RadToDMS(dblAz, strAzDms, 3, 0, False, True)
                    ' Below a distance of 1, such as the query mark itself, the azimuth carries no
                    ' meaning and is written as zeros.
                    If dblDist < 1 Then
                        strAzDms = "000-00-00"
                    End If
                    ' Distance is written divided by 1000 with three decimals. Each field is
                    ' padded by Fmt3 to a fixed width, so the columns line up.
                    arrNbrs(intNo) = Fmt3(strPID, 6) & "|" & Fmt(dblDist / 1000, "0.000") & "|" & Fmt3(strAzDms, 9) &
                        "|" & Fmt3(strDesig, 30) & "|" & Fmt3(strFld5, 6) & "|" & Fmt3(strFld6, 8) &
                        "|" & Fmt3(strFld7, 2) & "|" & Fmt3(strFld8, 2) & "|" & Fmt3(strFld9, 1) &
                        "|" & Fmt3(strFld10, 6) & "|" & Fmt3(strFld11, 8) & "|" & Fmt3(strFld12, 2) &
                        "|" & Fmt3(strFld13, 3) & "|" & Fmt3(strFld14, 30)
                    If blnIncPosition = True Then
                        arrNbrs(intNo) &= "|" & strLatHem & Fmt3(lat_dec, 12) & "|" & strLonHem & Fmt3(lon_dec, 13)
                    End If
                    If blnGetUID = True Then
                        ' The UID goes in front of the record, which moves every other field one
                        ' place to the right.
                        arrNbrs(intNo) = strUID & "|" & arrNbrs(intNo)
                    End If
                End If
            End If
        Next
        ' Sorting applies only to the neighbor-list form. A different argument is passed when the
        ' UID prefix has shifted the fields.
        If blnSortByDist = True And blnPidListFormat = False Then
            If blnGetUID = True Then
                SortStringList(arrNbrs, 17)
            Else
                SortStringList(arrNbrs, 8)
            End If
        End If
    End Sub
    Public Sub GetNeighborsForAll(ByRef arrLat() As String, ByRef arrLon() As String,
      ByRef arrNbrs() As String, ByRef ErrMsg As String, Optional ByVal blnChangePB As Boolean = True)
        Dim intTotNo As Integer, intWaitSecs As Integer
        Dim arrTmp() As String
        Dim intRCD As Integer, intCnt As Integer, intStop As Integer
        Dim strHtml As String = "", strLat As String = "", strLon As String = ""
        Dim strURL As String = "", strReply As String = ""
        Dim dblWaitEnd As Double
        ' Up to 1000 batches of up to 100 points each. intTotNo is the array index at which the
        ' current batch starts.
        For intRCD = 1 To 1000
            strLat = ""
            strLon = ""
            strURL = BaseUrl & "/neighbors41/multi_neighbors?Lat="
            For intCnt = 0 To 99
                ' A blank latitude is left out of the request but still moves the batch position
                ' along.
                If Trim(arrLat(intCnt + intTotNo)) <> "" Then
                    strLat &= arrLat(intCnt + intTotNo) & ","
                    strLon &= arrLon(intCnt + intTotNo) & ","
                End If
                ' intStop records the last offset of the batch, which the per-point retry and the
                ' end test use.
                intStop = intCnt
                If intStop + intTotNo = UBound(arrLat) Then Exit For
            Next
            ' The trailing commas are removed from both lists.
            strLat = Left(strLat, Len(strLat) - 1)
            strLon = Left(strLon, Len(strLon) - 1)
            strURL &= strLat & "&Lon=" & strLon
            GetIntData(strURL, strReply, gblTimeOut, 3, ErrMsg)
            If ErrMsg = "" Then
                strHtml &= strReply
            ElseIf InStr(1, ErrMsg, "null") > 0 Or InStr(ErrMsg, "Unable to connect") > 0 Then
                ' Wait 10 secs more for each failed connection.  If fail 4 times, give up.
                Do
                    intWaitSecs = intWaitSecs + 10  ' 10, 20, 30, 40
                    frmMain.sbStatusBar.Items(0).Text = "Unable to connect.  Retrying in " & intWaitSecs.ToString & " secs."
                    ' The clock time is used rather than Timer, which goes back to zero at midnight.
                    dblWaitEnd = Date.UtcNow.AddSeconds(intWaitSecs).ToOADate
                    ' The wait is a busy loop on the UTC clock until the target time.
                    Do While Date.UtcNow.ToOADate < dblWaitEnd
                    Loop
                    GetIntData(strURL, strReply, gblTimeOut, 0, ErrMsg)
                    If ErrMsg = "" Then
                        strHtml &= strReply
                        ' The wait is reset, so a later failure starts again at 10 seconds.
                        intWaitSecs = 0
                        Exit Do
                    End If
                    ' Once the 40-second retry also fails, Exit For leaves the batch loop. Parsing
                    ' below then runs on what was collected, with ErrMsg still set.
                    If intWaitSecs = 40 Then
                        Exit For
                    End If
                Loop
            Else
                ' Any other error is retried one point at a time, for the points of this batch
                ' that were sent. The first point that fails is named in ErrMsg.
                For intCnt = 0 To intStop
                    ' Blank points are skipped here as well, matching what was left out of the
                    ' batch request.
                    If Trim(arrLat(intCnt + intTotNo)) = "" Then Continue For
                    strURL = BaseUrl & "/neighbors41/multi_neighbors?Lat=" & arrLat(intCnt + intTotNo) & "&Lon=" & arrLon(intCnt + intTotNo)
                    GetIntData(strURL, strReply, gblTimeOut, 3, ErrMsg)
                    If ErrMsg <> "" Then
                        ' The failing point's coordinates are appended to the error before
                        ' returning.
                        ErrMsg &= vbCrLf & "Lat: " & arrLat(intCnt + intTotNo) & " Lon: " & arrLon(intCnt + intTotNo)
                        Exit Sub
                    End If
                    strHtml &= strReply
                Next
            End If
            If ErrMsg <> "" Then Exit Sub
            ' The loop ends after the batch that reaches the last index.
            If intStop + intTotNo = UBound(arrLat) Then Exit For
            If blnChangePB Then
                If intStop + intTotNo < frmMain.PB.Maximum Then
                    frmMain.PB.Value = intStop + intTotNo
                End If
            End If
            ' The count shown is in whole hundreds, taken from the batch offset.
            frmMain.sbStatusBar.Items(0).Text = Str(intTotNo + 100) & " downloaded so far..."
            frmMain.Refresh()
            intTotNo = intTotNo + 100
        Next
        ' intCnt starts at -1 and moves past any leading blank entries. The first "<p>" then
        ' advances it to the first non-blank point; e.g. if only index 0 is blank, the first
        ' section lands in index 1.
        intCnt = -1

        Do While arrLat(intCnt + 1) = ""
            intCnt = intCnt + 1
        Loop

        ' The combined replies are read line by line: each "<p>" line starts the next point's
        ' section. Each "<tr><td>" row is appended to that point's entry as a "|"-delimited line
        ' ending in CRLF; e.g. "<tr><td>AB</td><td>C</td></tr>" becomes "|AB|C|". These replies
        ' are not upper-cased, so the tags are matched in lower case. arrNbrs must already be
        ' sized to hold each point's index.
        arrTmp = Split(strHtml, vbLf)
        For intRCD = LBound(arrTmp) To UBound(arrTmp)
            If Left(arrTmp(intRCD), 3) = "<p>" Then
                intCnt = intCnt + 1
            ElseIf Left(arrTmp(intRCD), 8) = "<tr><td>" Then
                arrTmp(intRCD) = Replace(arrTmp(intRCD), "<tr><td>", "|")
                arrTmp(intRCD) = Replace(arrTmp(intRCD), "</td><td>", "|")
                arrTmp(intRCD) = Replace(arrTmp(intRCD), "</td></tr>", "|")
                arrNbrs(intCnt) = arrNbrs(intCnt) & arrTmp(intRCD) & vbCrLf
            End If
        Next
    End Sub
    Public Function isPhotoInIDB(ByRef strPID As String, ByRef strPhotoName As String, ByVal intTimeOut As Integer) As Boolean
        Dim strError As String = "", strURL As String = "", strResponse As String = ""
        strURL = BaseUrl &
          "/cgi-bin/get_image.prl?PROCESSING=list&PID=" & strPID
        ' The request error is not consulted; the answer depends only on whether the photo name
        ' appears anywhere in the returned text.
        GetIntData(strURL, strResponse, intTimeOut, 3, strError)
        If InStr(1, strResponse, strPhotoName) > 0 Then
            isPhotoInIDB = True
        Else
            isPhotoInIDB = False
        End If
    End Function
    Public Sub GetMkListByCO(ByRef strState As String, ByRef strCoFips As String,
      ByRef arrMkList() As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim arrTmp() As String, arrTmp2() As String
        Dim intCnt As Short
        Dim strHtml As String = ""
        Dim strURL As String = ""
        Dim intArrPtr As Short = -1
        strURL = BaseUrl & "/retrieveMarkData/marks_by_county?state=" & strState & "&county=" & strCoFips
        GetIntData(strURL, strHtml, intTimeOut, 3, ErrMsg)
        ' An empty reply with no error is still treated as an error, so the caller always learns
        ' why the list is empty.
        If strHtml = "" And ErrMsg = "" Then
            ErrMsg = "No data returned from NGSIDB"
        End If
        If ErrMsg <> "" Then Exit Sub
        strHtml = UCase(strHtml)
        ' Rows are marked with "~" and cells with "|" before the remaining tags and line breaks
        ' are stripped, so the table survives as delimited text.
        strHtml = Replace(strHtml, "<TR>", "~")
        strHtml = Replace(strHtml, "<TD>", "|")
        strHtml = RemoveHtmlCodes(strHtml)

        arrTmp = Split(strHtml, "~")
        ' The rows are sorted before they are split into fields.
        SortStringList(arrTmp, 9)
        For intCnt = LBound(arrTmp) To UBound(arrTmp)
            arrTmp2 = Split(arrTmp(intCnt), "|")
            ' Only rows that split into nine parts, a leading piece and eight cells, are kept;
            ' part 0 is not used.
            If UBound(arrTmp2) = 8 Then
                intArrPtr += 1
                ReDim Preserve arrMkList(intArrPtr)
                ' When cell 3 is blank, cells 3 and 4 become single spaces, so their padded
                ' columns are still written.
                If Trim(arrTmp2(3)) = "" Then
                    arrTmp2(3) = " "
                    arrTmp2(4) = " "
                End If
                ' intArrPtr starts at -1, so the first mark goes to index 0; with no matching row,
                ' arrMkList is not resized.
                arrMkList(intArrPtr) = "|" & arrTmp2(1) & "|" & Fmt3(arrTmp2(2), 30) &
                  "|" & Fmt3(arrTmp2(3), 13) & "|" & Fmt3(arrTmp2(4), 14) &
                  "|" & Fmt3(arrTmp2(5), 2) & "|" & Fmt3(arrTmp2(6), 2) &
                  "|" & Fmt3(arrTmp2(7), 30) & "|" & arrTmp2(8) & "|"
            End If
        Next
    End Sub
    Public Function RemoveHtmlCodes(ByRef strInput As String) As String
        'This function removes any HTML tags from the sent string
        'Accepts:
        '  instr - string
        'Returns:
        '  string with <HTML tags> removed
        Dim strTmp As String = ""
        ' When the text contains any CRLF, only CRLF pairs are removed; otherwise every LF is
        ' removed.
        If InStr(strInput, vbCrLf) > 0 Then
            strTmp = Replace(strInput, vbCrLf, "")
        Else
            strTmp = Replace(strInput, vbLf, "")
        End If
        ' Only upper-case tags are matched, which is why the callers upper-case their HTML first.
        strTmp = Replace(strTmp, "<BODY>", "")
        strTmp = Replace(strTmp, "<HEAD>", "")
        strTmp = Replace(strTmp, "<HTML>", "")
        strTmp = Replace(strTmp, "<PRE>", "")
        strTmp = Replace(strTmp, "<TABLE>", "")
        strTmp = Replace(strTmp, "<TBODY>", "")
        strTmp = Replace(strTmp, "<TD>", "")
        strTmp = Replace(strTmp, "<TH>", "")
        strTmp = Replace(strTmp, "<TITLE>", "")
        strTmp = Replace(strTmp, "<TR>", "")
        strTmp = Replace(strTmp, "</BODY>", "")
        strTmp = Replace(strTmp, "</HEAD>", "")
        strTmp = Replace(strTmp, "</HTML>", "")
        strTmp = Replace(strTmp, "</PRE>", "")
        strTmp = Replace(strTmp, "</TABLE>", "")
        strTmp = Replace(strTmp, "</TBODY>", "")
        strTmp = Replace(strTmp, "</TD>", "")
        strTmp = Replace(strTmp, "</TH>", "")
        strTmp = Replace(strTmp, "</THML>", "")
        strTmp = Replace(strTmp, "</TITLE>", "")
        strTmp = Replace(strTmp, "</TR>", "")
        strTmp = Replace(strTmp, "</TD>", "")
        ' This also removes a bare "/TD>" left without its "<".
        strTmp = Replace(strTmp, "/TD>", "")
        ' A non-breaking space entity is deleted outright rather than turned into a space.
        strTmp = Replace(strTmp, "&NBSP;", "")
        ' If a form whose ID is given appears together with the word DEBUG, everything from the
        ' start of that form onward is cut off, provided a closing form tag follows it.
        If InStr(strTmp, "<FORM ID=") > 0 And InStr(strTmp, "DEBUG") > 0 Then
            Dim lngFromPos As Integer = InStr(strTmp, "<FORM ID=")
            Dim lngToPos As Integer = InStr(lngFromPos, strTmp, "</FORM>")
            If lngToPos > lngFromPos Then
                strTmp = Left(strTmp, lngFromPos - 1)
            End If
        End If
        Return strTmp
    End Function
End Module
