' Downloads benchmark data from pages under BaseUrl and turns the returned HTML into
' pipe-delimited text rows. The two array routines take PIDs from string arrays, find which column
' of the strings holds the six-character PID, and send the PIDs in batches of up to 100 joined by
' "+". They append each returned page, parse the result into rows and save the rows through
' modFU.ATF in modFU.gblAppDataFolder. The single-PID routines build a one-element array, call the
' array routine and read back its first row. Two further routines query the service for a state
' and county by position, and for a tide station number by PID and VM number.
Partial Module modIntData
#Region "Variables"
    ' Global Variables
#End Region

    ' Builds the historical condition report text for one PID. blnZ is set and strDtDest gets the report date
    ' when a report has condition 'Z'. If no historical data is found a blank string is returned.
    Sub GetIntHistTextForOne(strPID As String, ByRef strHistText As String, intTimeOut As Integer, ByRef blnZ As Boolean, ByRef strDtDest As String, ByRef ErrMsg As String)
        Dim arrStrings() As String
        Dim arrPIDs(0) As String
        Dim arrHistText(0) As String

        ' Outputs are reset first, so an early exit leaves blnZ false and no text from an earlier
        ' call.
        blnZ = False
        strHistText = ""

        arrPIDs(0) = strPID

        ' If no record is parsed, GetIntHistTextForAll leaves this one-element array as it was, so
        ' element 0 stays empty and the blank test below reports "no history".
        Call GetIntHistTextForAll(arrPIDs, arrHistText, intTimeOut, ErrMsg)
        If arrHistText(0) = "" Then
            strHistText = ""  ' If blank no historical report data exists
            Exit Sub
        End If
        If ErrMsg <> "" Then Exit Sub

        Dim iCtr As Integer

        For iCtr = LBound(arrHistText) To UBound(arrHistText)
            ' Rows are split on "|". Index 1 is shown as the report date, 2 as the condition, 3 as
            ' the agency, 4 as the COP and 5 as the text.
            arrStrings = Split(arrHistText(iCtr), "|")
            ' Each "S" row overwrites Desc.MonCOP, so the last such row wins. Likewise, strDtDest
            ' keeps the date of the last "Z" row.
            If arrStrings(2) = "S" Then
                Desc.MonCOP = arrStrings(4)
            ElseIf arrStrings(2) = "Z" Then
                blnZ = True
                strDtDest = arrStrings(1)    ' Report Date
            End If
            ' Each report gets a dashed header line and a blank line. Text, when present, is
            ' followed by two blank lines that separate it from the next report.
            strHistText = strHistText & "------ Report Date: " & arrStrings(1) & "  Cond: " & arrStrings(2)
            strHistText = strHistText & "  Agency: " & arrStrings(3) & "  COP: " & arrStrings(4) & " ------" & vbNewLine & vbNewLine
            If arrStrings(5) <> "" Then
                strHistText = strHistText & arrStrings(5) & vbNewLine & vbNewLine & vbNewLine
            End If
        Next iCtr
    End Sub

    ' Gets historical text for each PID passed in the one dimensional arrPids array up to the number of PIDs passed in array.
    ' The PID, the date of the report, the condition
    ' of the mark, the agency doing the report, the center of mark position as defined by the PI when re-recovered, and
    ' the text of the condition report are returned in the one dimensional arrHistText. The data points are
    ' separated by a "|". Each report is saved in its own array item.
    Sub GetIntHistTextForAll(ByRef arrPIDs() As String, ByRef arrHistText() As String, intTimeOut As Integer, ByRef ErrMsg As String, Optional blnChgPB As Boolean = False)
        ' Output rows are added with ReDim Preserve from index 0, so arrHistText is replaced only
        ' when at least one record is parsed. Otherwise the caller's array stays as passed. ErrMsg
        ' is cleared at the start and is checked after each batch.
        Dim strOrigText As String
        Dim strPageText As String
        Dim strBaseURL As String
        Dim strRecPid As String = "", strSetCode As String = "", strSetDate As String = ""
        Dim strSetAgency As String = "", strCondition As String = "", strCOP As String, strRptText As String = ""
        Dim intCtr As Integer, intIndex As Integer, intLenOne As Integer, intHTMLIndex As Integer
        Dim arrStrings() As String
        Dim intStart As Short
        Dim intStartColumn As Integer
        Dim blnContinuation As Boolean
        Dim strHTMLOne As String

        Dim strTestPid As String
        Dim strURL As String
        Dim intPidCol As Integer

        Dim intOuterIndex As Integer

        strBaseURL = BaseUrl & "/piddesc/getdesc?PID="
        strOrigText = ""
        ErrMsg = ""

        ' With blnChgPB the bar counts PIDs: Maximum is the element count (UBound + 1), and Value
        ' is reset here and advanced after each batch.
        If blnChgPB Then
            frmMain.PB.Maximum = UBound(arrPIDs) + 1
            frmMain.PB.Value = 0
        End If

        ' Find out about PID type and get PID column
        For intCtr = 0 To UBound(arrPIDs)
            ' Elements are tried in order, each at characters 1, 2, 6 and 7. The first valid PID
            ' found fixes intPidCol for every element, and elements before it that match nowhere
            ' are skipped.
            strTestPid = Left(arrPIDs(intCtr), 6)
            If isValidPID(strTestPid) Then
                intPidCol = 1
                Exit For
            End If
            strTestPid = Mid(arrPIDs(intCtr), 2, 6)
            If isValidPID(strTestPid) Then
                intPidCol = 2
                Exit For
            End If
            strTestPid = Mid(arrPIDs(intCtr), 6, 6)
            If isValidPID(strTestPid) Then
                intPidCol = 6
                Exit For
            End If
            strTestPid = Mid(arrPIDs(intCtr), 7, 6)
            If isValidPID(strTestPid) Then
                intPidCol = 7
                Exit For
            End If
        Next intCtr


        ' Zero means no element held a valid PID at any of the four offsets, so nothing is
        ' downloaded.
        If intPidCol = 0 Then
            ErrMsg = "Location of pids not found in array."
            Exit Sub
        End If

        frmMain.sbStatusBar.Items(0).Text = "Downloading Historical Text..."

        strURL = strBaseURL

        ' At most 100 requests of 100 PIDs each, so at most 10,000 PIDs are sent. intStart is the
        ' array index of the first PID in the current batch. Blank elements are left out of the
        ' URL but still use one of the 100 slots.
        For intOuterIndex = 1 To 100
            For intIndex = 0 To 99
                If Trim(arrPIDs(intIndex + intStart)) <> "" Then
                    strURL = strURL & "" & Mid(arrPIDs(intIndex + intStart), intPidCol, 6) & "+"
                End If
                ' Exit For here leaves intIndex on the last PID's slot, which the end-of-batches
                ' test below depends on.
                If intIndex + intStart = UBound(arrPIDs) Then
                    Exit For
                End If
            Next intIndex

            ' Drops the "+" left after the last PID.
            strURL = Left(strURL, Len(strURL) - 1)
            ' This gets the contents of the NGS URL into a string 
            Call GetIntData(strURL, strHTMLOne, intTimeOut, 3, ErrMsg)
            If blnChgPB Then
                ' The bar shows the highest index reached so far, but only while it does not
                ' exceed Maximum.
                If intIndex + intStart <= frmMain.PB.Maximum Then frmMain.PB.Value = intIndex + intStart
            End If

            ' Uppercasing makes the tag searches case-insensitive. The row parser below therefore
            ' matches only uppercase tags, including "<BR />".
            strHTMLOne = UCase(strHTMLOne) ' Change everything to upper case so it will work with different 
            ' versions of NGS ID Page
            strPageText = Replace(strHTMLOne, vbCr, "")
            ' Skips the header: the ten characters of "</TH></TR>" plus two more. If the marker is
            ' missing, InStr returns 0 and only the first 11 characters are dropped.
            intHTMLIndex = InStr(strPageText, "</TH></TR>")  ' identify header records and remove
            strPageText = Mid(strPageText, intHTMLIndex + 12)
            ' Keeps text up to two characters before the last "</TABLE>". When that tag is absent,
            ' the value is not positive and the page is kept whole.
            intHTMLIndex = InStrRev(strPageText, "</TABLE>") - 2  ' Identify trailing records and remove
            If intHTMLIndex > 0 Then strPageText = Left(strPageText, intHTMLIndex) ' Delete trailing records

            ' Each batch's page is appended in order, including the page of a batch whose request
            ' reported an error.
            strOrigText = strOrigText & strPageText
            ' An inner loop that ran through leaves intIndex at 100, one past its batch, so only a
            ' batch that stopped at the last element ends the downloads.
            If (intIndex + intStart) >= UBound(arrPIDs) And intIndex < 100 Then
                frmMain.sbStatusBar.Items(0).Text = "Download complete"
                Exit For
            End If
            intStart = intStart + 100
            frmMain.sbStatusBar.Items(0).Text = Str(intStart) & " downloaded so far..."
            frmMain.Refresh()

            strURL = strBaseURL
            ' A failed request stops further batches, but the text gathered so far is still parsed
            ' below.
            If ErrMsg <> "" Then Exit For
        Next intOuterIndex
        frmMain.sbStatusBar.Items(0).Text = ""



        ' intIndex is reused as the count of output rows. Each line is left-trimmed, and its first
        ' four characters pick the case.
        intIndex = 0
        arrStrings = Split(strOrigText, vbLf)
        For intCtr = LBound(arrStrings) To UBound(arrStrings)
            arrStrings(intCtr) = LTrim(arrStrings(intCtr))
            Select Case Left(arrStrings(intCtr), 4)
                ' A "<TR>" line starts a record whose next five lines are read in fixed order. The
                ' PID is taken as six characters from position 6. strSetCode, strSetAgency (one
                ' character only), strSetDate and strCondition are then read from position 5, with
                ' "</TD>" removed from all but the agency.
                Case "<TR>"
                    intCtr = intCtr + 1
                    arrStrings(intCtr) = LTrim(arrStrings(intCtr))
                    strRecPid = Mid(arrStrings(intCtr), 6, 6)
                    intCtr = intCtr + 1
                    arrStrings(intCtr) = LTrim(arrStrings(intCtr))
                    strSetCode = Mid(arrStrings(intCtr), 5)
                    strSetCode = Replace(strSetCode, "</TD>", "")
                    intCtr = intCtr + 1
                    arrStrings(intCtr) = LTrim(arrStrings(intCtr))
                    strSetAgency = Mid(arrStrings(intCtr), 5, 1)
                    intCtr = intCtr + 1
                    arrStrings(intCtr) = LTrim(arrStrings(intCtr))
                    strSetDate = Mid(arrStrings(intCtr), 5)
                    strSetDate = Replace(strSetDate, "</TD>", "")
                    intCtr = intCtr + 1
                    arrStrings(intCtr) = LTrim(arrStrings(intCtr))
                    strCondition = Mid(arrStrings(intCtr), 5)
                    strCondition = Replace(strCondition, "</TD>", "")
                    intCtr = intCtr + 1
                    arrStrings(intCtr) = LTrim(arrStrings(intCtr))
                    ' A comment block after the condition is skipped through its line ending in
                    ' "-->". Blank lines are then skipped, so intCtr lands on the first line of
                    ' report text.
                    If Left(arrStrings(intCtr), 4) = "<!--" Then
                        ' Discard comments
                        Do Until Right(arrStrings(intCtr), 3) = "-->"
                            intCtr = intCtr + 1
                        Loop
                        intCtr = intCtr + 1
                    End If
                    Do Until Trim(arrStrings(intCtr)) <> ""     ' ignore blank lines
                        intCtr = intCtr + 1
                    Loop

                    ' The report text starts after the first ">" on the line.
                    If InStr(arrStrings(intCtr), ">") > 0 Then strRptText = Mid(arrStrings(intCtr), InStr(arrStrings(intCtr), ">") + 1)
                    ' With "</TD>" on the same line the report is one line long and the record is
                    ' written at once. Otherwise blnContinuation is cleared so the next line joins
                    ' with a space.
                    If InStr(arrStrings(intCtr), "</TD>") > 0 Then
                        ' record contained one line of comments
                        strRptText = Replace(strRptText, "</TD>", "")
                        ' " <BR /> " becomes a blank line; only this one-line path converts it.
                        strRptText = Replace(strRptText, " <BR /> ", vbCrLf & vbCrLf)

                        ' A "*" value is replaced: the set code by "UNK", the condition and date
                        ' by three and six spaces, and the text by an empty string.
                        If strSetCode = "*" Then strSetCode = "UNK"
                        If strCondition = "*" Then strCondition = Space(3)
                        If strSetDate = "*" Then strSetDate = Space(6)
                        If strRptText = "*" Then strRptText = ""
                        ' Each record adds one row:
                        ' strRecPid|strSetCode|strSetAgency|strSetDate|strCondition|strRptText,
                        ' with Fmt3 applied to the code, date and condition at widths 8, 6 and 3.
                        ' Clearing the fields afterwards stops values carrying into the next
                        ' record.
                        ReDim Preserve arrHistText(intIndex)
                        arrHistText(intIndex) = strRecPid & "|" & Fmt3(strSetCode, 8) & "|" & strSetAgency
                        arrHistText(intIndex) = arrHistText(intIndex) & "|" & Fmt3(strSetDate, 6) & "|" & Fmt3(strCondition, 3) & "|" & strRptText
                        strRecPid = ""
                        strSetCode = ""
                        strSetAgency = ""
                        strSetDate = ""
                        strCondition = ""
                        strRptText = ""
                        intIndex = intIndex + 1
                        ' While blnContinuation is true, the next text line is appended with no
                        ' separator.
                        blnContinuation = True
                    Else
                        ' Condition comments occur on more than one line
                        blnContinuation = False
                    End If
                ' A closing row tag only sets the flag; the record was already written when its
                ' "</TD>" was seen.
                Case "</TR"
                    blnContinuation = True
                ' A blank line inside multi-line text becomes a paragraph break.
                Case ""
                    strRptText = strRptText & vbCrLf & vbCrLf
                    blnContinuation = True
                Case Else
                    ' Other lines are report text. After a line that left blnContinuation false,
                    ' the join uses two spaces after a period and one space otherwise. After a
                    ' paragraph break or a completed record, the line is appended as it is.
                    If InStr(arrStrings(intCtr), "</TD>") > 0 Then
                        ' record contained ending line of comments
                        If blnContinuation Then
                            strRptText = strRptText & arrStrings(intCtr)
                        Else
                            If Right(strRptText, 1) = "." Then
                                strRptText = strRptText & "  " & arrStrings(intCtr)
                            Else
                                strRptText = strRptText & " " & arrStrings(intCtr)
                            End If
                        End If

                        ' Unlike the one-line path, " <BR /> " is not converted here and a "*"
                        ' text is kept.
                        strRptText = Replace(strRptText, "</TD>", "")
                        If strSetCode = "*" Then strSetCode = "UNK"
                        If strCondition = "*" Then strCondition = Space(3)
                        If strSetDate = "*" Then strSetDate = Space(6)
                        ReDim Preserve arrHistText(intIndex)
                        arrHistText(intIndex) = strRecPid & "|" & Fmt3(strSetCode, 8) & "|" & strSetAgency
                        arrHistText(intIndex) = arrHistText(intIndex) & "|" & Fmt3(strSetDate, 6) & "|" & Fmt3(strCondition, 3) & "|" & strRptText
                        strRecPid = ""
                        strSetCode = ""
                        strSetAgency = ""
                        strSetDate = ""
                        strCondition = ""
                        strRptText = ""
                        intIndex = intIndex + 1
                        blnContinuation = True
                    Else
                        ' record contained first line of comments
                        If blnContinuation Then
                            strRptText = strRptText & arrStrings(intCtr)
                        Else
                            If Right(strRptText, 1) = "." Then
                                strRptText = strRptText & "  " & arrStrings(intCtr)
                            Else
                                strRptText = strRptText & " " & arrStrings(intCtr)
                            End If
                        End If
                        ' The next text line will join with a space.
                        blnContinuation = False
                    End If
            End Select
        Next intCtr

        ' All rows are also written to NGSIDBTextData.txt in modFU.gblAppDataFolder.
        Call modFU.ATF(modFU.gblAppDataFolder & "NGSIDBTextData.txt", arrHistText, "DOS", ErrMsg, 0)

    End Sub
    ''' <summary>
    ''' Appends, without clearing strRpt, one line for each row whose PID equals the previous row's
    ''' PID when that previous row has "X" at position 17. If Fmt3 returns exactly eight characters,
    ''' position 17 is the one-character third field of a row built by GetIntHistTextForAll (6 PID
    ''' characters, "|", 8 characters, "|"). Only adjacent rows are compared, so one PID's reports
    ''' must be consecutive. The first row is compared with empty strings and never matches.
    ''' </summary>
    Sub CheckIfAlreadyDestroyed(ByRef arrHistText() As String, ByRef strRpt As String)
        Dim intRecIndex As Integer
        Dim strDestroyed As String
        Dim strPrevDestroyed As String
        Dim strPrevPID As String
        Dim strPid As String

        For intRecIndex = LBound(arrHistText) To UBound(arrHistText)
            strPid = Left(arrHistText(intRecIndex), 6)
            strDestroyed = Mid(arrHistText(intRecIndex), 17, 1)
            If (strPid = strPrevPID) And (strPrevDestroyed = "X") Then
                strRpt = strRpt & strPid & " Previous destroyed report" & vbNewLine
            End If
            strPrevDestroyed = strDestroyed
            strPrevPID = strPid
        Next intRecIndex
    End Sub
    ''' <summary>
    ''' RadToDMS turns the radian position into strings that differ only in the last flag, set for
    ''' longitude. The strings are joined by "_" in the query. The reply is read at fixed offsets
    ''' from the first "&lt;p&gt;": two characters at offset 32 for the state, and 25 characters at
    ''' offset 35, trimmed, for the county. If "&lt;p&gt;" is missing, InStr returns 0 and the
    ''' offsets count from the start.
    ''' </summary>
    Sub GetStateAndCounty(ByRef PhiRad As Double, ByRef LamRad As Double,
                          ByRef strState As String, ByRef strCounty As String,
                          intTimeOut As Integer, ByRef ErrMsg As String)

        'This returns the state name and the county name in which lies the latitude and longitude passed to the subroutine
        'Lamda is longitude and a negative number

        Dim strPhi As String
        Dim strLam As String
        Dim strURL As String
        Dim strHTMLOne As String
        Dim arrStrings() As String
        Dim intIndex As Integer
        Dim intSlash As Integer
        Dim strLeft As String

        'convert the phi and lamda to S DDD MM SS.SS format 
        RadToDMS(PhiRad, strPhi, 3, 5, False, False)
        RadToDMS(LamRad, strLam, 3, 5, False, True)

        strURL = BaseUrl & "/get_counties/getcounties?1=" & strPhi & "_" & strLam

        Call GetIntData(strURL, strHTMLOne, intTimeOut, 3, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        strState = Mid(strHTMLOne, InStr(1, strHTMLOne, "<p>") + 32, 2)

        strCounty = Trim(Mid(strHTMLOne, InStr(1, strHTMLOne, "<p>") + 35, 25))

        ' A blank state means the reply held no usable data, so both outputs are cleared together.
        If Trim(strState) = "" Then
            strState = ""
            strCounty = ""
        End If

    End Sub

    ''' <summary>
    ''' Both inputs are validated before any request; a failure sets ErrMsg and leaves
    ''' strTidalStaNum untouched. The phrase "belongs to tide station" is 23 characters long, so +24
    ''' also skips the character after it, and the next seven characters are returned. When the
    ''' phrase is absent, strTidalStaNum keeps its passed value.
    ''' </summary>
    Sub GetTidalStationNum(ByRef strPID As String, ByRef strVMNum As String, ByRef strTidalStaNum As String,
                           intTimeOut As Integer, ByRef ErrMsg As String)

        ' Retrieves the tidal station number for the passed pid and VM Number. It returns an error message if the
        ' tidal station number isn't found.

        Dim strURL As String
        Dim strText As String
        Dim intPosition As Short

        strText = ""

        If Not isValidPID(strPID) Then
            ErrMsg = "Invalid PID"
            Exit Sub
        End If
        If Not isValidVMNum(strVMNum) Then
            ErrMsg = "Invalid VMNumber"
            Exit Sub
        End If

        strURL = BaseUrl & "/COOPS_Station/main.jsp?PID=" & strPID & "&VM=" & strVMNum

        Call GetIntData(strURL, strText, intTimeOut, 3, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        If InStr(1, strText, "belongs to tide station") > 0 Then
            intPosition = InStr(1, strText, "belongs to tide station")
            strTidalStaNum = Mid(strText, intPosition + 24, 7)
        Else
            'A Tidal station number is unavailable.
            ErrMsg = "Tidal station number not found"
        End If
    End Sub

    ''' <summary>
    ''' Returns the first mark-data row split on "|". A row that starts "&lt;tr&gt;&lt;td&gt;" in
    ''' the reply begins with "|" after parsing, so element 0 is then empty and the first value sits
    ''' at index 1. On error arrDBData becomes a single empty element.
    ''' </summary>
    Sub GetIDBData(ByRef strPID As String, ByRef arrDBData() As String, intTimeOut As Integer, ByRef ErrMsg As String)
        Dim arrIDBData(0) As String
        Dim arrPids(0) As String


        arrPids(0) = strPID
        Call GetIDBDataForAll(arrPids, arrIDBData, intTimeOut, ErrMsg)

        If ErrMsg = "" Then
            arrDBData = Split(arrIDBData(0), "|")
        Else
            ReDim arrDBData(0)
        End If

    End Sub

    ''' <summary>
    ''' Uses the same PID-column detection and 100-by-100 batching as GetIntHistTextForAll. Unlike
    ''' that routine, any request error ends the loop and the routine returns before parsing,
    ''' leaving arrIDBData as passed. Otherwise the pages are joined and table markup is stripped to
    ''' one "|"-separated line per row.
    ''' </summary>
    Sub GetIDBDataForAll(ByRef arrPids() As String, ByRef arrIDBData() As String,
    intTimeOut As Integer, ByRef ErrMsg As String, Optional blnChangePB As Boolean = False)
        Dim intStart As Short
        Dim intTestPidOne As Short
        Dim intStartColumn As Integer
        Dim intIndex As Short
        Dim intCtr As Short
        Dim intTestPidStart As Integer
        Dim strSearchString As String
        Dim strPid As String
        Dim strAllInfo As String = ""
        Dim strHTML As String
        Dim strHTMLOne As String
        Dim strTestPid As String
        Dim intPidCol As Integer

        If blnChangePB Then frmMain.PB.Maximum = UBound(arrPids) + 1

        strHTML = BaseUrl & "/neighbors41/discreps?PIDS="

        For intCtr = 0 To UBound(arrPids)
            strTestPid = Left(arrPids(intCtr), 6)
            If isValidPID(strTestPid) Then
                intPidCol = 1
                Exit For
            End If
            strTestPid = Mid(arrPids(intCtr), 2, 6)
            If isValidPID(strTestPid) Then
                intPidCol = 2
                Exit For
            End If
            strTestPid = Mid(arrPids(intCtr), 6, 6)
            If isValidPID(strTestPid) Then
                intPidCol = 6
                Exit For
            End If
            strTestPid = Mid(arrPids(intCtr), 7, 6)
            If isValidPID(strTestPid) Then
                intPidCol = 7
                Exit For
            End If
        Next intCtr

        If intPidCol = 0 Then
            ErrMsg = "Location Of pids Not found In array."
            Exit Sub
        End If

        ' Every element is checked at intPidCol before any download. An element whose Mid result
        ' is empty is skipped, and the first invalid PID stops the call with its one-based array
        ' position.
        For intCtr = LBound(arrPids) To UBound(arrPids)
            strTestPid = Mid(arrPids(intCtr), intPidCol, 6)
            If strTestPid <> "" Then
                If Not isValidPID(strTestPid) Then
                    ErrMsg = "Invalid Pid (" & strTestPid & ") - line " & CStr(intCtr + 1) & "!"
                    Exit Sub
                End If
            End If
        Next intCtr

        frmMain.sbStatusBar.Items(0).Text = "Downloading Mark Data..."

        ' intStart is a Short; 100 batches of 100 keep it at or below 10,000.
        For intCtr = 1 To 100
            ' This loops collects no more than a hundred PIDs for each pull

            strSearchString = strHTML
            For intIndex = 0 To 99
                If Trim(arrPids(intIndex + intStart)) <> "" Then strSearchString = strSearchString & Mid(arrPids(intIndex + intStart), intPidCol, 6) & "+"
                If intIndex + intStart = UBound(arrPids) Then
                    Exit For
                End If
            Next intIndex

            strSearchString = Left(strSearchString, Len(strSearchString) - 1)

            Call GetIntData(strSearchString, strHTMLOne, gblTimeOut, 3, ErrMsg)

            If ErrMsg = "" Then
                strAllInfo = strAllInfo & strHTMLOne
            Else
                ' Both branches leave the loop; only the second clears the status text.
                If InStr(1, ErrMsg, "null") > 0 Or InStr(ErrMsg, "Unable to connect") > 0 Then
                    Exit For
                End If
                frmMain.sbStatusBar.Items(0).Text = ""
                Exit For
            End If
            ' Stops after the batch that holds the last PID. An inner loop that ran through leaves
            ' intIndex at 100, one past its batch.
            If intIndex + intStart = UBound(arrPids) And intIndex < 100 Then Exit For
            If blnChangePB Then
                ' Here the bar moves only while strictly below Maximum, and Value is not reset at
                ' the start.
                If intIndex + intStart < frmMain.PB.Maximum Then frmMain.PB.Value = intIndex + intStart
            End If
            frmMain.sbStatusBar.Items(0).Text = Str(intStart + 100) & " downloaded so far..."
            intStart = intStart + 100
        Next intCtr

        If ErrMsg <> "" Then Exit Sub

        frmMain.sbStatusBar.Items(0).Text = "Parsing data..."
        ' Header cells are removed by exact lowercase matches, which must happen before the
        ' generic "<td>" removal or these strings would no longer match. This text is not
        ' uppercased, so only lowercase tags are handled.
        strHTML = Replace(strAllInfo, "<table border=1 cellpadding=5>", "")
        strHTML = Replace(strHTML, "<tbody><tr>", "")
        strHTML = Replace(strHTML, "<td>UID</td><td>DESIGNATION</td><td>VM NO.</td><td>PID</td>", "")
        strHTML = Replace(strHTML, "<td>ALIAS</td><td>COUNTRY</td><td>STATE</td><td>COUNTY_NAME</td>", "")
        strHTML = Replace(strHTML, "<td>SETTING_AGENCY</td><td>SETTING_DATE</td><td>RECOVERY_DATE</td>", "")
        strHTML = Replace(strHTML, "<td>RECOVERY_AGENCY</td><td>CONDITION</td><td>SAT_USE</td>", "")
        strHTML = Replace(strHTML, "<td>MARKER_TYPE</td><td>MAGNETIC_CODE</td><td>STABILITY</td>", "")
        strHTML = Replace(strHTML, "<td>SETTING_CODE</td><td>SPEC_SET_PHRASE</td><td>LOGO</td>", "")
        strHTML = Replace(strHTML, "<td>STAMPING</td><td>UDG_MARK_TYPE</td><td>UDG_MAG_CODE</td>", "")
        strHTML = Replace(strHTML, "<td>UDG_STABILITY</td><td>UDG_SET_CODE</td><td>UDG_SET_DATE</td>", "")
        strHTML = Replace(strHTML, "<td>ROD_PIPE_DEPTH</td><td>SLEEVE_DEPTH</td><td>NAD27LAT</td>", "")
        strHTML = Replace(strHTML, "<td>NAD27LON</td><td>NAD83LAT</td><td>NAD83LON</td><td>POS_SOURCE</td>", "")
        strHTML = Replace(strHTML, "<td>POS_QUALITY</td><td>POS_TECH</td>", "")
        strHTML = Replace(strHTML, "<td>FPR_CODE</td><td>FPR_DIST</td></tr>", "")
        ' Line breaks are removed first, so that "</tr>" alone decides where rows end.
        strHTML = Replace(strHTML, vbLf, "")
        strHTML = Replace(strHTML, vbCr, "")
        ' "<tr><td>" must be replaced before "<tr>" and "<td>" are removed singly. For example,
        ' <tr><td>A</td><td>B</td></tr> becomes "|A|B|" followed by a CRLF.
        strHTML = Replace(strHTML, "<tr><td>", "|")
        strHTML = Replace(strHTML, "<tr>", "")
        strHTML = Replace(strHTML, "<td>", "")
        ' Every occurrence of the text "null" is removed, so null cells become empty fields.
        strHTML = Replace(strHTML, "null", "")
        strHTML = Replace(strHTML, vbNullChar, "")
        strHTML = Replace(strHTML, "</td>", "|")
        strHTML = Replace(strHTML, "</tr>", vbCrLf)
        strHTML = Replace(strHTML, "</table>", "")
        strHTML = Replace(strHTML, "</body></html>", "")

        ' One element per row; any text after the final CRLF forms one more element.
        arrIDBData = Split(strHTML, vbCrLf)

        frmMain.sbStatusBar.Items(0).Text = ""

        ' The rows are also saved to NGSIDBData.txt in modFU.gblAppDataFolder.
        Call modFU.ATF(modFU.gblAppDataFolder & "NGSIDBData.txt", arrIDBData, "DOS", ErrMsg, 0)

    End Sub

    ''' <summary>
    ''' Wraps GetVDataForAll with a one-element array and splits its first row on "|". On error
    ''' arrVData is left unchanged.
    ''' </summary>
    Sub GetVDataForOne(strPid As String, ByRef arrVData() As String, intTimeOut As Integer, ByRef ErrMsg As String)

        Dim arrPids(0) As String
        Dim arr2VData(0) As String

        arrPids(0) = strPid
        Call GetVDataForAll(arrPids, arr2VData, intTimeOut, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        arrVData = Split(arr2VData(0), "|")
    End Sub

End Module
