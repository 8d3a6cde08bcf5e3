Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Imports System.Data.OleDb
Imports System.IO

Partial Module modIntData
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Public Sub GetVDataForAll(ByRef arrPids() As String, ByRef arrIDBVData() As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        'Gets all vertical data for all pids in array. Writes to NGSIDBVData.txt
        Dim lngCount As Integer 'for new url
        Dim lngStart As Integer 'for new url
        Dim strURL As String
        ' Holds the 1-based start of the 6-character pid in each entry. It is taken from the first
        ' entry that matches and used for all entries. A value of 0 means no entry matched.
        Dim lngLocOfPids As Integer '1,2,6 or 7
        Dim i As Integer
        Dim j As Integer
        Dim strIDBV() As String
        Dim strRemData As String
        Dim strTemp As String
        Dim strTemp_Array() As String
        Dim arrPrior() As Integer 'priorities
        Dim strPid As String
        Dim bolWrote As Boolean
        Dim k As Integer
        Dim strLastPid As String
        Dim intStart As Integer
        Dim intEnd As Integer
        Dim intBestPriority As Integer
        Dim intBestlooper As Integer

        Dim strBegID As String
        Dim strBegVCat As String
        Dim strBegVSource As String
        Dim strBegVAcc As String
        Dim strBegVDate As String
        Dim strBegVData As String

        Dim strEndID As String
        Dim strEndVCat As String
        Dim strEndVSource As String
        Dim strEndVAcc As String
        Dim strEndVDate As String
        Dim strEndVData As String

        ReDim strIDBV(0)
        '1st locate the pids in the text

        'locate the pids in the text and get strURL
        For lngCount = 0 To UBound(arrPids)
            'Is this a valid 6-char pid at position 1,2,6 or 7 in array?
            If isValidPID(Left$(arrPids(lngCount), 6)) Then
                lngLocOfPids = 1
                Exit For
            ElseIf isValidPID(Mid$(arrPids(lngCount), 2, 6)) Then
                lngLocOfPids = 2
                Exit For
            ElseIf isValidPID(Mid$(arrPids(lngCount), 6, 6)) Then
                lngLocOfPids = 6
                Exit For
            ElseIf isValidPID(Mid$(arrPids(lngCount), 7, 6)) Then
                lngLocOfPids = 7
                Exit For
            End If
        Next lngCount
        If lngLocOfPids = 0 Then
            ErrMsg = "Location of pids not found in array."
            Exit Sub
        End If

        frmMain.sbStatusBar.Items.Item(0).Text = "Downloading Vertical Data..."

        '100 pids per download loop
        For i = 1 To 100
            ' Each pass requests up to 100 pids, and there are at most 100 passes.
            strURL = BaseUrl & "/retrieveMarkData/elev?pid="
            For j = 0 To 99
                ' Blank entries are skipped. Pids are joined with "+", and the trailing "+" is cut
                ' below.
                If Trim$(arrPids(j + lngStart)) <> "" Then strURL = strURL & Mid$(arrPids(j + lngStart), lngLocOfPids, 6) & "+"
                ' This stops at the last array entry, so j + lngStart never goes past
                ' UBound(arrPids).
                If j + lngStart = UBound(arrPids) Then Exit For
            Next j
            strURL = Left$(strURL, Len(strURL) - 1)

            GetIntData(strURL, strTemp, gblTimeOut, EnumReturnDataTypes.ShortTextAllData, ErrMsg)
            'The following data look for is a string that always appears right
            'before the returned IDBV Data. All subsequent characters will be 
            'the IDBV data until the next </TABLE> tag.
            'Remove to the the end of </TH></TR>
            If ErrMsg = "" Then
                strTemp = UCase(strTemp)
                ' The +11 skips the 10-character header tag plus one more character, so the first
                ' data row starts here.
                strTemp = Mid$(strTemp, InStr(1, strTemp, "</TH></TR>") + 11)
                'check validity - return may be empty table if input pids do not result in any information
                If Left$(strTemp, 8) = "</TABLE>" Then
                    strTemp = ""
                Else
                    'Cut string at next </TABLE>
                    strTemp = Left$(strTemp, InStr(1, strTemp, "</TABLE>") - 2)
                    'Add to alrIDBVData
                    strIDBV(0) = strIDBV(0) & strTemp & vbLf
                End If
            ElseIf InStr(1, ErrMsg, "null") > 0 Or InStr(ErrMsg, "Unable to connect") > 0 Then
                Exit For
            Else
                frmMain.sbStatusBar.Items.Item(0).Text = ""
                Exit For
            End If

            ' An inner loop that ran through leaves j at 100, one past its batch.
            If j + lngStart = UBound(arrPids) And j < 100 Then Exit For
            ' The progress value is kept below the bar's Maximum.
            If j + lngStart < frmMain.PB.Maximum Then frmMain.PB.Value = j + lngStart
            frmMain.sbStatusBar.Items.Item(0).Text = Str$(lngStart + 100) & " downloaded so far..."
            lngStart = lngStart + 100

        Next i
        If ErrMsg <> "" Then Exit Sub
        '2nd remove unwanted characters from IDBV Data
        strIDBV(0) = Replace(strIDBV(0), vbCr, "")
        'Strip out </table></table> that may be at end of table (response not validated when strings are in URL and not numbers)
        If Left$(strIDBV(0), 8) = "</TABLE>" Then
            strIDBV(0) = ""
        Else
            strIDBV(0) = Replace(strIDBV(0), ">NULL<", "><")
            strIDBV(0) = Replace(strIDBV(0), "<TR><TD>", "")
            strIDBV(0) = Replace(strIDBV(0), "</TD></TR>", "")
            ' Each row becomes pipe-delimited, so later fields are read by position.
            strIDBV(0) = Replace(strIDBV(0), "</TD><TD>", "|")
            '3rd Split it up
            arrIDBVData = Split(strIDBV(0), vbLf)

            '4th assign priority
            For i = LBound(arrIDBVData) To UBound(arrIDBVData)
                ' Rows for one pid are grouped only while they are adjacent, so the response must
                ' list each pid's rows together.
                strPid = Left$(arrIDBVData(i), 6)
                intStart = i
                intEnd = i
                While True
                    If i < UBound(arrIDBVData) Then
                        If Left(arrIDBVData(i + 1), 6) = strPid Then
                            ' Advancing i here makes the outer loop skip the rows already handled
                            ' in this block.
                            i = i + 1
                            intEnd = i
                        Else
                            Exit While
                        End If
                    Else
                        intEnd = i
                        Exit While
                    End If
                End While
                ' Sized to intEnd so every index k in the block is valid. Values restart at 0 for
                ' each pid.
                ReDim arrPrior(intEnd) 'Reset back to zero with each new pid
                'Calc priority for this block (should be no more than 3 lines like this, i.e. eos)
                For k = intStart To intEnd
                    If InStr(1, arrIDBVData(k), "|") > 0 Then
                        strTemp_Array = Split(arrIDBVData(k), "|")
                        ' Lower priority is better. Field 5 picks the datum group: 0 to 11 for the
                        ' first group, 12 to 22 for the second, 23 for any other. Field 3 then
                        ' ranks the order within the group, and for "H" field 9 ranks the class.
                        Select Case strTemp_Array(5)
                            Case "88", "VI", "GU"
                                Select Case strTemp_Array(3)
                                    Case "A" : arrPrior(k) = 0
                                    Case "B" : arrPrior(k) = 1
                                    Case "P" : arrPrior(k) = 2
                                    Case "R" : arrPrior(k) = 3
                                    Case "H"
                                        Select Case strTemp_Array(9)
                                            Case "B" : arrPrior(k) = 4
                                            Case "F" : arrPrior(k) = 5
                                            Case "T" : arrPrior(k) = 6
                                            Case "G" : arrPrior(k) = 7
                                            Case Else : arrPrior(k) = 8
                                        End Select
                                    Case "C" : arrPrior(k) = 9
                                    Case "S" : arrPrior(k) = 10
                                    Case Else : arrPrior(k) = 11
                                End Select
                            Case "29", "LT", "PR", "AS", "G1", "NM"
                                Select Case strTemp_Array(3)
                                    Case "A" : arrPrior(k) = 12
                                    Case "B" : arrPrior(k) = 13
                                    Case "P" : arrPrior(k) = 14
                                    Case "R" : arrPrior(k) = 15
                                    Case "H"
                                        Select Case strTemp_Array(9)
                                            Case "B" : arrPrior(k) = 16
                                            Case "F" : arrPrior(k) = 17
                                            Case "T" : arrPrior(k) = 18
                                            Case Else : arrPrior(k) = 19
                                        End Select
                                    Case "C" : arrPrior(k) = 20
                                    Case "S" : arrPrior(k) = 21
                                    Case Else : arrPrior(k) = 22
                                End Select
                            Case Else : arrPrior(k) = 23
                        End Select
                    End If
                Next k
                'Now loop through priorities keeping first succesful information found in
                'the reverse order of the table
                intBestPriority = 23 'that is, 'else' above
                For k = intStart To intEnd
                    ' Because the test is <=, the last row in the block wins a tie, so when every
                    ' row is priority 23 the last row is kept.
                    If arrPrior(k) <= intBestPriority Then
                        intBestlooper = k
                        intBestPriority = arrPrior(k)
                    End If
                Next k
                'Remove all other events by changing array entries to blank ("")
                For k = intStart To intEnd
                    ' The blanked rows are dropped later by RemDupsAndBlanksInArray.
                    If k <> intBestlooper Then arrIDBVData(k) = ""
                Next k
            Next i
            'Done with priority assignment


            'Now change back if input pid array is not sorted by pid (The search routine
            'in crdfilev will assume it is sorted by pid in the IDBV Data file).
            'This is done for each point so user can always see what was entered on input.
            'First blank non-found points, trim input array and IDBV Data array to same size
            bolWrote = RemDupsAndBlanksInArray(arrIDBVData, False, False)
            ReDim Preserve arrIDBVData(UBound(arrPids))
            ReDim strIDBV(UBound(arrPids))
            Array.Copy(arrIDBVData, strIDBV, UBound(arrPids) + 1)
            'Change back order, have loops same size, compare leftmost 6 characters
            'If found then copy, otherwise create a blank that can be 'filled in' in unit summary box
            For i = LBound(arrPids) To UBound(arrPids)
                For j = LBound(strIDBV) To UBound(strIDBV)
                    If Left$(strIDBV(j), 6) = arrPids(i) Then
                        arrIDBVData(i) = strIDBV(j)
                        Exit For
                    End If
                Next j
                ' Pids with no row get a row of blank fields, so the file keeps one row per input
                ' pid in input order.
                If Left$(arrIDBVData(i), 6) <> arrPids(i) Then arrIDBVData(i) = arrPids(i) & "|        |          | | |  | | | | | |     | | | "
            Next i

            ' The file is written only when RemDupsAndBlanksInArray returns True. Any error text
            ' from ATF is then cleared.
            If bolWrote Then
                '5th Write to file
                ATF(gblAppDataFolder & "NGSIDBVData.txt", arrIDBVData, "DOS", ErrMsg, 0)
                ErrMsg = ""
            End If
        End If
    End Sub

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Sub Vertcon2788(strLat As String, strLon As String, str29Elev As String, ByRef str88Elev As String, ByRef ErrMsg As String)
        Dim lngTmp As Integer, strDataReturn As String = ""
        Dim strUrl As String = ""
        Dim intDecimals As Integer

        ErrMsg = ""
        'Add missing lat/lon decimals if necessary (790396_OPUS.MDB was missing .0 (didn't give good NAViB DATA).
        If InStr(1, strLat, ".") = 0 Then strLat = strLat & ".0"
        If InStr(1, strLon, ".") = 0 Then strLon = strLon & ".0"

        'Change lat/lon format
        If InStr(1, strLat, ".") = 7 Then
            strLat = Left$(strLat, 2) & " " & Mid$(strLat, 3, 2) & " " & Mid$(strLat, 5)
        Else
            ErrMsg = "Invalid Latitude"
            Exit Sub
        End If
        ' Longitude must be DDDMMSS.s with the point at position 8, e.g. "1051230.0" becomes "105
        ' 12 30.0".
        If InStr(1, strLon, ".") = 8 Then
            strLon = Left$(strLon, 3) & " " & Mid$(strLon, 4, 2) & " " & Mid$(strLon, 6)
        Else
            ErrMsg = "Invalid Longitude"
            Exit Sub
        End If

        'Encode the spaces in lat/lon for the URL.
        strLat = Replace$(strLat, " ", "%20")
        strLon = Replace$(strLon, " ", "%20")


        'Get Number of decimal places
        intDecimals = NumDec(str29Elev, True)
        strUrl = BaseUrl & "/cgi-bin/VERTCON/vert_con2.prl?LAT=" & strLat & "&LON=" & strLon & "&HGT=" & str29Elev & "&MODE=G"
        GetIntData(strUrl, strDataReturn, gblTimeOut, modGlobals.EnumReturnDataTypes.ShortTextNoMarkup, ErrMsg)
        If ErrMsg <> "" Then
            Exit Sub
        End If
        'Extract 88 Data
        lngTmp = InStr(strDataReturn, "<H3>Converted to NAVD 88 height:")
        If lngTmp > 0 Then
            ' The +35 skips the 32-character marker plus 3 more characters, and 8 characters are
            ' read. If the marker is missing, str88Elev is left unchanged and ErrMsg stays empty.
            str88Elev = Trim(Mid$(strDataReturn, lngTmp + 35, 8))
            str88Elev = Fmt2(str88Elev, intDecimals)
        End If
    End Sub
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Public Sub Nadcon2783(ByRef str27Lat As String, ByRef str27Lon As String, ByRef str83Lat As String, ByRef str83Lon As String, ByRef strState As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        'NGS NADCON web page no longer functions. This routine uses the NADCON 2 (3D) engine.
        Dim dblLon27 As Double
        Dim dblLon83 As Double
        Dim dblLat27 As Double
        Dim dblLat83 As Double

        Dim dblLonHPGN As Double
        Dim dblLatHPGN As Double
        Dim sngCode As Single
        Dim strCode As String


        Dim str27Latd As String
        Dim str27Lond As String
        Dim str83Latd As String
        Dim str83Lond As String
        Dim strURL As String
        Dim strERParse As String
        Dim strReply As String
        Dim strState2 As String

        Dim lngTmp As Integer, intDecimals As Short

        ErrMsg = ""
        ' The state is needed to choose the grid name for the HPGN request.
        If strState = "" Then ErrMsg = "State required!" : Exit Sub

        'Get Number of decimal places
        intDecimals = NumDec(str27Lat, True)

        'Add missing lat/lon decimals if necessary
        If InStr(1, str27Lat, ".") = 0 Then str27Lat = str27Lat & ".0"
        If InStr(1, str27Lon, ".") = 0 Then str27Lon = str27Lon & ".0"

        'Change lat/lon format
        If InStr(1, str27Lat, ".") = 7 Then
            str27Latd = Left$(str27Lat, 2) & " " & Mid$(str27Lat, 3, 2) & " " & Mid$(str27Lat, 5)
        Else
            ErrMsg = "Invalid Latitude"
            Exit Sub
        End If
        If InStr(1, str27Lon, ".") = 8 Then
            str27Lond = Left$(str27Lon, 3) & " " & Mid$(str27Lon, 4, 2) & " " & Mid$(str27Lon, 6)
        Else
            ErrMsg = "Invalid Longitude"
            Exit Sub
        End If

        'Get Nad83
        strURL = BaseUrl & "/cgi-bin/nadcon.prl?LATITUDE=" & str27Latd & "&LONGITUDE=" & str27Lond & "&TYPE=SINGLE&DIRECTION=27to83"
        GetIntData(strURL, strReply, intTimeOut, modGlobals.EnumReturnDataTypes.ShortTextNoMarkup, ErrMsg)
        'Check for error msg on out of area points
        If InStr(1, strReply, "It must be within one of the following grid areas") > 0 Then
            ErrMsg = "Lat/Lon not in a NAD83 grid area!"
        End If
        If ErrMsg <> "" Then Exit Sub

        'Convert lat to rads and then back to degrms with six decimals
        str83Lat = Mid$(strReply, InStr(1, strReply, "NAD 83 datum values:") + 31, 14)
        dblLat83 = DMSToDeg(str83Lat)

        str83Lat = Left$(str83Lat, 2) & "%20" & Mid$(str83Lat, 4, 2) & "%20" & Mid$(str83Lat, 7)
        ' Spaces left inside the fields become zeros, e.g. " 5" becomes "05", before the value
        ' goes into the next URL.
        str83Lat = Replace$(str83Lat, " ", "0")

        str83Lon = Mid$(strReply, InStr(1, strReply, "NAD 83 datum values:") + 55, 15)
        dblLon83 = DMSToDeg(str83Lon)

        str83Lon = Left$(str83Lon, 3) & "%20" & Mid$(str83Lon, 5, 2) & "%20" & Mid$(str83Lon, 8)
        str83Lon = Replace$(str83Lon, " ", "0")
        '        TX AL AK AZ AR CA CO CT DE FL GA HI ID IL IN IA KS KY LA ME MD MA MI MN MS MO MT NE NV NH NJ NM NY NC ND OH OK OR PA RI SC SD TN UT VT VA WA WV WI WY PR VQ
        Select Case strState
            Case "AS" : If dblLon83 >= 170 Then strState2 = "ws" Else strState2 = "es"
            Case "CA" : If dblLat83 >= 38 Then strState2 = "cn" Else strState2 = "cs"
            Case "CT", "MA", "NH", "RI", "VT" : strState2 = "ne"
            Case "DE" : strState2 = "md"
            Case "ID", "MT" : If dblLon83 >= 113 Then strState2 = "wm" Else strState2 = "em"
            Case "PR", "VQ" : strState2 = "pv"
            Case "TX" : If dblLon83 >= 100 Then strState2 = "wt" Else strState2 = "et"
            Case "WA", "OR" : strState2 = "wo"
            Case Else : strState2 = LCase$(strState)
        End Select

        'Get HPGN
        strURL = BaseUrl & "/cgi-bin/nadcon2.prl?LATITUDE=" & str83Lat & "&LONGITUDE=" & str83Lon & "&DIRECTION=83toHPGN&gridname=" & strState2 'Note gridname now required.
        GetIntData(strURL, strReply, intTimeOut, modGlobals.EnumReturnDataTypes.ShortTextNoMarkup, ErrMsg)

        If ErrMsg <> "" Then Exit Sub
        'Convert lat to rads and then back to degrms with six decimals
        str83Lat = LTrim$(Mid$(strReply, InStr(1, strReply, "HPGN datum values:") + 31, 14))
        ' The radians round trip reformats the value with intDecimals decimals, returned through
        ' the ByRef str83Lat and str83Lon.
        dblLatHPGN = DMSToRad(str83Lat)
        RadToDMS(dblLatHPGN, str83Lat, 4, intDecimals, False, False)

        'Convert from 7 to 6 decimals
        str83Lon = LTrim$(Mid$(strReply, InStr(1, strReply, "HPGN datum values:") + 55, 15))
        dblLonHPGN = DMSToRad(str83Lon)
        RadToDMS(dblLonHPGN, str83Lon, 4, intDecimals, False, True)
    End Sub
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
End Module
