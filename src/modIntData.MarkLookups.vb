' Queries a remote server under BaseUrl for survey-mark and location data, then cuts each reply
' into fields using fixed character offsets, text markers and split delimiters. Every fetch goes
' through GetIntData, which fills a content string and ErrMsg. Most routines stop when ErrMsg
' comes back non-empty, and all of them return results through ByRef parameters rather than return
' values. GetParent and GetPidFromLatLon build on GetNeighbor's list of nearby marks, and
' HHFromBoxScore uses DMSToRad, GeoFwd2 and RadToDMS to turn box score rows into positions.
' GetPhotoList also writes its report to a file in gblAppDataFolder and moves frmMain.PB.
Partial Module modIntData

    '******************************************************************
    'NAVD Grav
    '******************************************************************
    Public Sub NAVDGravity(ByRef strLat As String, ByRef strLon As String, ByRef strGravity As String, ByRef strGravSigma As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim strData As String = ""
        Dim strURL As String = ""
        ErrMsg = ""
        ' Latitude is expected packed as DDMMSS and longitude as DDDMMSS, and both are cut by
        ' position, so "391234" gives LATDEG=39, LATMIN=12 and LATSEC=34. Seconds take only two
        ' characters here, so any fractional part is dropped.
        strURL = BaseUrl & "/cgi-bin/NAVDGRAV/navdgrav.prl?LATDEG=" & Left(strLat, 2) & "&LATMIN=" & Mid(strLat, 3, 2) & "&LATSEC=" & Mid(strLat, 5, 2) & "&LONDEG=" & Left(strLon, 3) & "&LONMIN=" & Mid(strLon, 4, 2) & "&LONSEC=" & Mid(strLon, 6, 2) & "&TYPE=SINGLE"
        ' ErrMsg is not checked after the fetch. When the "(mgal)" marker is missing, both outputs
        ' keep their incoming values and ErrMsg keeps whatever GetIntData set.
        GetIntData(strURL, strData, intTimeOut, 3, ErrMsg)
        If InStr(1, strData, "(mgal)") > 0 Then
            ' Both values sit at fixed offsets from the start of the "(mgal)" header: gravity is 8
            ' characters beginning 82 past it and sigma is 4 characters beginning 92 past it. Any
            ' change in the reply's layout shifts both.
            strGravity = Mid(strData, InStr(1, strData, "(mgal)") + 82, 8)
            strGravSigma = Mid(strData, InStr(1, strData, "(mgal)") + 92, 4)
            ' Finding the marker counts as success, so any message from the fetch is cleared.
            ErrMsg = ""
        End If
    End Sub

    '******************************************************************
    'Get Geoid Height
    '******************************************************************
    Public Sub GeoidHt(ByRef strLat As String, ByRef strLon As String, ByRef strElev As String, ByRef strGeoidHt As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim strData As String = ""
        Dim strURL As String = ""

        ErrMsg = ""

        ' Seconds are taken from position 5 (latitude) or 6 (longitude) to the end, so decimals
        ' are kept here, unlike in NAVDGravity. The parts are joined with %20, an encoded space,
        ' so "391234.5" is sent as 39, 12 and 34.5.
        strURL = BaseUrl & "/cgi-bin/GEOID_STUFF/geoid12B_single.prl?PGM=intg&" & "MODEL=13&" & "LAT=" & Left(strLat, 2) & "%20" & Mid(strLat, 3, 2) & "%20" & Mid(strLat, 5) & "&LONG=" & Left(strLon, 3) & "%20" & Mid(strLon, 4, 2) & "%20" & Mid(strLon, 6) & "&longitude_direction=2&" & "TYPE=SINGLE"
        GetIntData(strURL, strData, intTimeOut, 3, ErrMsg)
        If ErrMsg <> "" Then Exit Sub


        If InStr(1, strData, "USER LOCATION") > 0 Then
            ' The geoid height is the 7 characters beginning 73 past "USER LOCATION". Without that
            ' marker, strGeoidHt keeps its incoming value and ErrMsg stays empty.
            strGeoidHt = Mid(strData, InStr(1, strData, "USER LOCATION") + 73, 7)
        End If

    End Sub
    '******************************************************************
    'Get State, County, and SPC Zones
    '******************************************************************
    Public Sub GetStCoSPCZone(ByVal strHemi1 As String, ByVal strLat As String, ByVal strHemi2 As String, ByVal strLon As String, ByRef strState As String, ByRef strCoNum As String, ByRef strZone1 As String, ByRef strZone2 As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim strData As String = ""
        Dim strURL As String = ""
        Dim arrData() As String
        ErrMsg = ""

        ' Truncating to DDMMSS and DDDMMSS drops any fractional seconds. The parameters are ByVal,
        ' so the caller's strings are not changed.
        strLat = Left(strLat, 6)
        strLon = Left(strLon, 7)


        'Call cgi program to get county and zone
        strURL = BaseUrl & "/cgi-bin/spc_zones.prl" &
            "?LatBox=" & strHemi1 & strLat &
            "&LonBox=" & strHemi2 & strLon &
            "&DatumSelected=NAD83"
        GetIntData(strURL, strData, intTimeOut, 1, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        ' The reply is split on LF alone. The state, county and first zone are expected on index
        ' 13, the fourteenth line.
        arrData = Split(strData, vbLf)

        ' A reply with fewer than fourteen lines is treated as empty, and every output keeps its
        ' incoming value.
        If UBound(arrData) < 13 Then
            ErrMsg = "No data returned"
            Exit Sub
        End If

        'Get State, County, and zones
        If InStr(1, arrData(13), "NAD83 ZONE =") > 0 Then
            ' The line starts with a two-character state code followed by a three-character county
            ' number. The zone is read 13 past the start of "NAD83 ZONE", which skips the 12
            ' characters of "NAD83 ZONE =" and one more.
            strState = Left(arrData(13), 2)
            strCoNum = Mid(arrData(13), 3, 3)
            strZone1 = Mid(arrData(13), InStr(1, arrData(13), "NAD83 ZONE") + 13, 4)
        End If

        ' A second zone is taken only when there is a next line and it also has one. Otherwise
        ' strZone2 keeps its incoming value.
        If UBound(arrData) > 13 AndAlso InStr(1, arrData(14), "NAD83 ZONE =") > 0 Then
            strZone2 = Mid(arrData(14), InStr(1, arrData(14), "NAD83 ZONE") + 13, 4)
        End If
    End Sub

    '******************************************************************
    'Get Box Score Highest Horizontal Order Description
    '******************************************************************
    Public Sub HHFromBoxScore(ByRef strPID As String, ByRef strHH As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim arrBox() As String
        Dim dblParentLat As Double
        Dim dblParentLon As Double
        Dim dblLat2 As Double
        Dim dblLon2 As Double
        Dim strLatTemp As String = ""
        Dim strLonTemp As String = ""
        Dim dblDist As Double
        Dim i As Short
        Dim intStart As Integer
        Dim intEnd As Integer
        Dim dblParentHt As Double
        Dim strPos1Class As String = ""
        Dim strPos1 As String = ""
        Dim dblNGSHt As Double
        Dim strNGSHt As String = ""
        Dim strPid1 As String = ""
        Dim strDesc As String = ""
        Dim strLatD As String = ""
        Dim strLatM As String = ""
        Dim strLatS As String = ""
        Dim strLonD As String = ""
        Dim strLonM As String = ""
        Dim strLonS As String = ""
        Dim strPosLine As String = ""
        Dim strBoxScore As String = ""
        Dim strLatPosClass As String = ""
        Dim strLonPosClass As String = ""
        Dim strContent As String = ""
        Dim dblLat As Double
        Dim dblLon As Double
        Dim strURL As String = ""

        strURL = BaseUrl & "/cgi-bin/ds_mark.prl?PidBox=" & strPID
        GetIntData(strURL, strContent, intTimeOut, 3, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        ' Line endings are normalised to CRLF only when the page has none at all, so the split on
        ' vbCrLf below finds rows either way.
        If InStr(strContent, vbCrLf) = 0 Then
            strContent = Replace(strContent, vbLf, vbCrLf)
        End If

        ' The box score is everything from the first "|" to the last "|" in the page, prefixed
        ' with a space and the PID. Without two separate bars the routine ends with an error.
        intStart = InStr(1, strContent, "|")
        intEnd = InStrRev(strContent, "|")
        If intEnd > intStart Then
            strBoxScore = " " & strPID & Mid(strContent, intStart, intEnd - intStart + 1)
            arrBox = Split(strBoxScore, vbCrLf)
        Else
            ErrMsg = "No box score found for this Pid!"
            Exit Sub
        End If

        ' The parent position comes from the line beginning "* NAD 83". If that text is missing,
        ' the search starts at position 1 and the first line of the page is parsed at the same
        ' columns.
        intStart = InStr(1, strContent, "* NAD 83")
        If intStart = 0 Then intStart = 1
        intEnd = InStr(intStart, strContent, vbLf)

        If intEnd > intStart Then
            strPosLine = Mid(strContent, intStart, intEnd - intStart)
            ' On the position line, latitude is 14 characters at column 26 with its class letter
            ' at 41. Longitude is 15 characters at 44 with its class letter at 60.
            strLatTemp = Mid(strPosLine, 26, 14)
            strLatPosClass = Mid(strPosLine, 41, 1)
            dblParentLat = DMSToRad(strLatTemp)
            strLonTemp = Mid(strPosLine, 44, 15)
            strLonPosClass = Mid(strPosLine, 60, 1)
            dblParentLon = DMSToRad(strLonTemp)
        Else
            ErrMsg = "No position found for parent!"
            Exit Sub
        End If

        ' The first three box score lines are skipped. Only rows with "METERS" at column 61 are
        ' processed; all others are ignored.
        For i = 3 To UBound(arrBox)
            If Mid$(arrBox(i), 61, 6) = "METERS" Then
                ' The row layout is PID at column 10 (6 characters), description at 17 (30),
                ' height at 52 (8), and latitude degrees, minutes and seconds at 68, 71 and 73.
                strPid1 = Mid$(arrBox(i), 10, 6)

                'Get the Description
                strDesc = Trim(Mid$(arrBox(i), 17, 30))

                'Get the Ortho Height
                dblNGSHt = Val(Mid$(arrBox(i), 52, 8))

                'Get the geodetic position
                strLatD = Mid$(arrBox(i), 68, 3)         'Degrees
                strLatM = Mid$(arrBox(i), 71, 2)         'Minutes
                strLatS = Mid$(arrBox(i), 73, 2)         'Seconds
                ' Blank seconds become "00", so DMSToRad still receives three parts.
                If strLatS = "  " Then strLatS = "00"
                dblLat = DMSToRad(strLatD & " " & strLatM & " " & strLatS)

                ' The parent longitude is passed in negated and dblLon2 is negated on return, so
                ' values on both sides of GeoFwd2 keep the sign convention of DMSToRad's results.
                GeoFwd2(dblParentLat, -dblParentLon, dblLat2, dblLon2, dblLat, dblDist, dblNGSHt)
                dblLon2 = -dblLon2

                ' Each processed row appends one line to strHH: PID, description, class letter
                ' plus latitude, class letter plus longitude, then the HH1 tag, with "|" between
                ' fields. strHH is never cleared, so any incoming text stays at the front.
                RadToDMS(dblLat2, strLatTemp, 4, 2, False, False)
                RadToDMS(dblLon2, strLonTemp, 4, 2, False, True)

                'NOTE: HHORDDESC uses the NAD83(xxxx) position rather than the NAD83 position. 
                strHH = strHH & strPid1 & "|" & strDesc & "|" & strLatPosClass & strLatTemp & "|" & strLonPosClass & strLonTemp _
                & "|HH1|" & "NGS" & vbCrLf

            End If
        Next

    End Sub
    '******************************************************************
    'Get Observed Gravity
    '******************************************************************
    Public Sub GetObsGravity(ByRef strPID As String, ByRef arrGrav() As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim strURL As String = ""
        Dim strContent As String = ""

        ' A blank or all-space PID is rejected before any request is made.
        If Trim(strPID) = "" Then
            ErrMsg = "No PID supplied!."
            Exit Sub
        End If

        strURL = BaseUrl & "/retrieveMarkData/get_gravity?pid=" & strPID
        GetIntData(strURL, strContent, intTimeOut, 3, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        ' The reply is uppercased so the "<TD>" split matches whatever the case of the tags.
        strContent = UCase(strContent)

        arrGrav = Split(strContent, "<TD>")
        ' Only a reply that splits into exactly 29 pieces is accepted. Pieces 15 to 28 are copied
        ' down into slots 0 to 13 with closing tags removed, which works because every source
        ' index is above every target. The adjustment keeps only its first character, and the
        ' array is then cut to 14 entries. Any other shape leaves a single-element array.
        If UBound(arrGrav) = 28 Then
            arrGrav(0) = Replace(arrGrav(15), "</TD>", "")
            arrGrav(1) = Replace(arrGrav(16), "</TD>", "")                      'Gravity PID
            arrGrav(2) = Replace(arrGrav(17), "</TD>", "")                      'Date
            arrGrav(3) = Replace(arrGrav(18), "</TD>", "")                      '(MGAL)
            arrGrav(4) = Replace(arrGrav(19), "</TD>", "")                    'Sigma (mgal)
            arrGrav(5) = Replace(arrGrav(20), "</TD>", "")                    'Hz DOP
            arrGrav(6) = Replace(arrGrav(21), "</TD>", "")                    'Vt DOP
            arrGrav(7) = Replace(arrGrav(22), "</TD>", "")                    'CONTROL gravity PID
            arrGrav(8) = Replace(arrGrav(23), "</TD>", "")                    'CONTROL (mgal)
            arrGrav(9) = Replace(arrGrav(24), "</TD>", "")                    'CONTROL sigma (mgal)
            arrGrav(10) = Replace(arrGrav(25), "</TD>", "")                    'Gravimeter #
            arrGrav(11) = Replace(arrGrav(26), "</TD>", "")                    'Gravimeter Cal Date
            arrGrav(12) = Replace(arrGrav(27), "</TD>", "")                    'Gravimeter Cal Name
            arrGrav(13) = Left(arrGrav(28), 1)                                 'Adjustment
            ReDim Preserve arrGrav(13)
        Else
            ReDim arrGrav(0)
        End If

    End Sub
    '******************************************************************
    'Get parent
    '******************************************************************
    Public Sub GetParent(ByRef strChildPid As String, ByRef strParentPid As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim arrChild() As String
        Dim arrNeighbor() As String
        Dim strHDesig As String = ""
        Dim strLat As String = ""
        Dim strLon As String = ""
        Dim i As Short

        ReDim arrNeighbor(0)
        ReDim arrChild(0)

        ErrMsg = ""

        ' The child's record supplies its designation at index 2 and its latitude and longitude at
        ' indexes 31 and 32, each with the first character dropped.
        GetIDBData(strChildPid, arrChild, gblTimeOut, ErrMsg)
        strHDesig = Trim(arrChild(2))
        strLat = Mid(arrChild(31), 2)
        strLon = Mid(arrChild(32), 2)

        ' At most one suffix is cut, tried in the order " RM", " AZ", " RESET", and everything
        ' after it is removed, so "SMITH RM 2" becomes "SMITH". The search starts at character 2,
        ' so a match at the very start is ignored.
        If InStr(2, strHDesig, " RM") > 0 Then
            strHDesig = Left(strHDesig, InStr(2, strHDesig, " RM") - 1)
        ElseIf InStr(2, strHDesig, " AZ") > 0 Then
            strHDesig = Left(strHDesig, InStr(2, strHDesig, " AZ") - 1)
        ElseIf InStr(2, strHDesig, " RESET") > 0 Then
            strHDesig = Left(strHDesig, InStr(2, strHDesig, " RESET") - 1)
        End If

        GetNeighbor(strLat, strLon, arrNeighbor, intTimeOut, ErrMsg, False, False, False, False)

        ' Four passes run in priority order, matching the designation plus " 3", plus " 2", plus "
        ' RESET", and finally the bare designation. Each pass compares the trimmed columns 24 to
        ' 53 of every neighbour, skips the child's own PID, and takes the first hit in list order.
        For i = LBound(arrNeighbor) To UBound(arrNeighbor)
            If Left(arrNeighbor(i), 6) <> strChildPid Then
                If Trim(Mid(arrNeighbor(i), 24, 30)) = strHDesig & " 3" Then
                    strParentPid = Left(arrNeighbor(i), 6)
                    Exit Sub
                End If
            End If
        Next i

        For i = LBound(arrNeighbor) To UBound(arrNeighbor)
            If Left(arrNeighbor(i), 6) <> strChildPid Then
                If Trim(Mid(arrNeighbor(i), 24, 30)) = strHDesig & " 2" Then
                    strParentPid = Left(arrNeighbor(i), 6)
                    Exit Sub
                End If
            End If
        Next i

        For i = LBound(arrNeighbor) To UBound(arrNeighbor)
            If Left(arrNeighbor(i), 6) <> strChildPid Then
                If Trim(Mid(arrNeighbor(i), 24, 30)) = strHDesig & " RESET" Then
                    strParentPid = Left(arrNeighbor(i), 6)
                    Exit Sub
                End If
            End If
        Next i

        For i = LBound(arrNeighbor) To UBound(arrNeighbor)
            If Left(arrNeighbor(i), 6) <> strChildPid Then
                If Trim(Mid(arrNeighbor(i), 24, 30)) = strHDesig Then
                    strParentPid = Left(arrNeighbor(i), 6)
                    Exit Sub
                End If
            End If
        Next i

        ' This is reached only when no pass matched, and strParentPid keeps its incoming value.
        ErrMsg = "Parent not found!"
    End Sub
    '******************************************************************
    'Get Pid from lat lon
    '******************************************************************
    Public Sub GetPidFromLatLon(ByRef strLat As String, ByRef strLon As String, ByRef strDesig As String, ByRef strStamping As String, ByRef strPID As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim arrNeighbor() As String
        Dim i As Short
        Dim arrNeighborData() As String
        Dim dblBC As Double
        Dim dblFC As Double
        Dim dblDist As Double
        Dim dblLat1 As Double
        Dim dblLon1 As Double
        Dim dblLat2 As Double
        Dim dblLon2 As Double
        Dim strLat2 As String = ""
        Dim strLon2 As String = ""
        Dim strDesig2 As String = ""
        Dim strStamping2 As String = ""
        Dim strPID2 As String = ""

        ReDim arrNeighbor(0)
        strPID = ""

        ErrMsg = ""
        dblLat1 = DMSToRad(strLat)
        dblLon1 = DMSToRad(strLon)

        GetNeighbor(strLat, strLon, arrNeighbor, intTimeOut, ErrMsg, False, False, False, False)
        If ErrMsg <> "" Then Exit Sub

        For i = LBound(arrNeighbor) To UBound(arrNeighbor)
            arrNeighborData = Split(arrNeighbor(i), "|")
            ' Only neighbour rows with exactly 17 "|" fields are used: field 1 holds the PID, 4
            ' the designation, 14 the stamping, and 15 and 16 the position with the first
            ' character dropped.
            If UBound(arrNeighborData) = 16 Then
                strPID2 = Left(arrNeighborData(1), 6)
                strDesig2 = Trim(arrNeighborData(4))
                strStamping2 = Trim(arrNeighborData(14))
                strLat2 = Trim(arrNeighborData(15))
                strLat2 = Mid(strLat2, 2)
                strLon2 = Trim(arrNeighborData(16))
                strLon2 = Mid(strLon2, 2)

                dblLat2 = DMSToRad(strLat2)
                dblLon2 = DMSToRad(strLon2)

                GeoInv(dblLat1, dblLon1, dblLat2, dblLon2, dblBC, dblFC, dblDist)

                ' A neighbour matches when its stamping equals the input stamping and dblDist from
                ' GeoInv is under 70. If both stampings are empty, the designations must also
                ' match. The first match returns; otherwise strPID is reset to "", so it is empty
                ' after a search with no match.
                If strStamping = strStamping2 And dblDist < 70 Then
                    If strStamping = "" And strStamping2 = "" Then
                        If strDesig = strDesig2 Then
                            strPID = strPID2
                            Exit Sub
                        Else
                            strPID = ""
                        End If
                    Else
                        strPID = strPID2
                        Exit Sub
                    End If
                Else
                    strPID = ""
                End If
            End If
        Next i
    End Sub
    '******************************************************************
    'Get Photo List
    '******************************************************************
    Public Sub GetPhotoList(ByRef arrPid() As String, ByRef strReport As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim arrData() As String
        Dim i As Short
        Dim k As Short
        Dim strURL As String = ""
        Dim strImageName As String = ""
        Dim strPID As String = ""
        Dim strContent As String = ""

        ErrMsg = ""
        strReport = ""

        ' PIDs whose fetch sets ErrMsg, or whose reply contains "No images", are left out of the
        ' report.
        For i = LBound(arrPid) To UBound(arrPid)
            strURL = BaseUrl & "/cgi-bin/get_image.prl?PROCESSING=list" & "&PID=" & arrPid(i)

            GetIntData(strURL, strContent, intTimeOut, 3, ErrMsg)
            If ErrMsg = "" And InStr(1, strContent, "No images") = 0 Then
                strReport = strReport & arrPid(i) & vbCrLf
                ' Carriage returns are removed before splitting on LF, so both CRLF and LF replies
                ' are handled.
                strContent = Replace(strContent, vbCr, "")
                arrData = Split(strContent, vbLf)

                For k = LBound(arrData) To UBound(arrData)
                    ' Each row starting "<td><a href=" (case-insensitive) has its image name two
                    ' lines below, cut at the first "<", so "photo1.jpg</td>" gives "photo1.jpg".
                    ' Names are indented five spaces under their PID.
                    If LCase(Left(arrData(k), 12)) = "<td><a href=" Then
                        strImageName = arrData(k + 2)
                        strImageName = Left(strImageName, InStr(1, strImageName, "<") - 1)
                        If Trim(strImageName) <> "" Then
                            strReport = strReport & Space(5) & strImageName & vbCrLf
                        End If
                    End If
                Next k
            End If
            ' The progress bar is set to the loop index, so its range must cover the bounds of
            ' arrPid.
            frmMain.PB.Value = i
        Next i

        ' Any earlier file is deleted before STF writes the report, and ErrMsg ends with STF's
        ' result.
        If My.Computer.FileSystem.FileExists(gblAppDataFolder & "NGSIDBPhotoData.txt") Then My.Computer.FileSystem.DeleteFile(gblAppDataFolder & "NGSIDBPhotoData.txt")
        STF(gblAppDataFolder & "NGSIDBPhotoData.txt", strReport, ErrMsg)
    End Sub
    '******************************************************************
    'Get Level Lines
    '******************************************************************
    Public Sub GetLevelLines(ByRef strPID As String, ByRef strLines As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim i As Short
        Dim arrStations() As String
        Dim arrLines() As String
        Dim arrLine() As String
        Dim strURL As String = ""
        Dim strContent As String = ""

        strLines = ""
        ' An empty PID returns an empty list without a request and leaves ErrMsg untouched.
        If strPID = "" Then Exit Sub


        strURL = BaseUrl & "/retrieveMarkData/bmties?pid=" & strPID
        GetIntData(strURL, strContent, intTimeOut, 3, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        ' The reply is uppercased, so strPID must be uppercase to match the row test below.
        strContent = UCase(strContent)

        If InStr(strContent, vbCrLf) > 0 Then
            arrStations = Split(strContent, vbCrLf)
        Else
            arrStations = Split(strContent, vbLf)
        End If

        For i = LBound(arrStations) To UBound(arrStations)
            ' A row belongs to the mark when the six characters after "<TR><TD>" equal the PID.
            ' Its third cell is cleaned by RemoveHtmlCodes and joined with ", ", giving for
            ' example "L123, L456".
            If Mid(arrStations(i), 9, 6) = strPID Then
                arrLine = Split(arrStations(i), "</TD><TD>")
                strLines = strLines & RemoveHtmlCodes(arrLine(2)) & ", "
            End If
        Next i
        ' The trailing separator is removed; with no matching rows strLines stays empty.
        If Right(strLines, 2) = ", " Then strLines = Left(strLines, Len(strLines) - 2)
    End Sub
    '******************************************************************
    'Get HORZ Projects
    '******************************************************************
    Public Sub GetHORZProjects(ByRef strPID As String, ByRef strProjects As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim i As Short
        Dim arrData() As String
        Dim arrProjects() As String
        Dim strURL As String = ""
        Dim strContent As String = ""

        strProjects = ""
        If strPID = "" Then Exit Sub

        strURL = BaseUrl & "/retrieveMarkData/mark_sources?pid=" & strPID & "&title=DIR+DIST"
        GetIntData(strURL, strContent, intTimeOut, 3, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        strContent = UCase(strContent)

        If InStr(strContent, vbCrLf) > 0 Then
            arrProjects = Split(strContent, vbCrLf)
        Else
            arrProjects = Split(strContent, vbLf)
        End If

        For i = LBound(arrProjects) To UBound(arrProjects)
            ' Rows whose first cell is DIR_OBS or DIST_OBS name a project in their third cell,
            ' trimmed to its first 10 characters.
            If Left(arrProjects(i), 15) = "<TR><TD>DIR_OBS" Or Left(arrProjects(i), 16) = "<TR><TD>DIST_OBS" Then
                arrData = Split(arrProjects(i), "</TD><TD>")
                ' A project is added only if its name followed by ", " is not already in the list,
                ' so a project seen in several rows is listed once.
                If InStr(1, strProjects, Trim(Left(arrData(2), 10)) & ", ") = 0 Then
                    strProjects = strProjects & Trim(Left(arrData(2), 10)) & ", "
                End If
            End If
        Next i

        If Right(strProjects, 2) = ", " Then strProjects = Left(strProjects, Len(strProjects) - 2)
    End Sub
End Module
