' Downloads reference lists from the NGS IDB through GetIntData and rewrites the support files
' contrib.dat, country.dat, inst.dat and rods.dat under SupportFilePath. It also fetches position
' and height data for a list of PIDs in timed batches, and offers a helper that strips anchor tags
' from text. Each updater runs in the same order: request the data, check ErrMsg, check that the
' response has enough lines, and only then send the old file to the recycle bin and write the new
' one. A failed or short download therefore leaves the existing file in place. HTML table rows are
' parsed by splitting on cell tags and written out as fixed-column records, and progress is shown
' through frmMain's status bar and progress bar.
Partial Module modIntData

    ''' <summary>
    ''' Works on a copy, so the caller's string is left unchanged despite ByRef. For example, "see
    ''' &lt;a href=x&gt;here&lt;/a&gt;." becomes "see here.". A "&lt;/a&gt;" in text that has no
    ''' "&lt;a href" stays, because the loop never runs.
    ''' </summary>
    Public Function RemoveHyperlink(ByRef strInput As String) As String
        Dim strTemp As String = ""
        Dim intTagEnd As Integer
        Dim intTagStart As Integer
        Dim j As Integer

        strTemp = strInput
        ' Removes each "<a href" opening tag up to its next ">" (or to the end when it has none)
        ' and every "</a>", leaving the link text.
        Do While InStr(strTemp, "<a href") > 0
            intTagStart = InStr(1, strTemp, "<a href")
            intTagEnd = InStr(intTagStart, strTemp, ">")
            If intTagEnd = 0 Then intTagEnd = Len(strTemp)
            strTemp = Left(strTemp, intTagStart - 1) & Mid(strTemp, intTagEnd + 1)
            strTemp = Replace(strTemp, "</a>", "")
            j = j + 1
        Loop

        RemoveHyperlink = strTemp
    End Function


    ''' <summary>
    ''' Appends the responses for all non-blank PIDs to strPosData without clearing it first. On a
    ''' request error it stops and keeps the batches already appended, and the error is left in
    ''' ErrMsg.
    ''' </summary>
    Public Sub GetPosEllipHts(ByRef arrPids() As String, ByRef strPosData As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)

        Dim intI As Short
        Dim intBatchStart As Short
        Dim intBatchPos As Short
        Dim strPidList As String = ""
        Dim strBaseURL As String = ""
        Dim strData As String = ""

        ErrMsg = ""

        ' An array holding only index 0 also ends here, so a single PID produces no request.
        If UBound(arrPids) <= 0 Then
            Exit Sub
        End If

        ' This method never shows the progress bar or sets its Maximum; it only moves Value and
        ' hides the bar at the end.
        frmMain.sbStatusBar.Items(0).Text = "Getting pos, hts, acc"
        ' Requests go out in batches of up to 100 PIDs starting at index intBatchStart, so 50 passes cover
        ' at most 5000 entries. With UBound 250 the batches are 0-99, 100-199 and 200-250.
        For intI = 1 To 50

            strBaseURL = BaseUrl & "/cgi-bin/ds_pid_bb_list.prl?PIDS="

            strPidList = ""
            For intBatchPos = 0 To 99
                ' Blank entries are skipped but still use up a slot, so a batch can carry fewer
                ' than 100 PIDs.
                If Trim(arrPids(intBatchPos + intBatchStart)) <> "" Then strPidList = strPidList & arrPids(intBatchPos + intBatchStart) & "+"
                ' Stops at the last element. intBatchPos then stays below 100, which is the test
                ' that ends the outer loop.
                If (intBatchPos + intBatchStart = UBound(arrPids)) Then Exit For
            Next

            ' Drops the trailing "+". A batch of blank entries has nothing to ask, and the empty
            ' address makes GetIntData return no data.
            If strPidList <> "" Then strBaseURL = strBaseURL & Left(strPidList, Len(strPidList) - 1) Else strBaseURL = ""

            GetIntData(strBaseURL, strData, intTimeOut, 3, ErrMsg)

            '  add data to overall data..
            If ErrMsg = "" Then
                strPosData = strPosData & strData
            Else
                ' The progress bar and status bar are not reset on this path.
                Exit For
            End If

            '  final loop set pbar to same as max??
            ' Only a batch that stopped at the last element ends the requests.
            If (intBatchPos + intBatchStart >= UBound(arrPids)) And intBatchPos < 100 Then Exit For
            ' After a full batch the inner loop leaves intBatchPos at 100, so the bar moves forward by
            ' 100 per request.
            If intBatchPos + intBatchStart < frmMain.PB.Maximum Then frmMain.PB.Value = intBatchPos + intBatchStart
            frmMain.Refresh()
            ' Short is wide enough, because 50 passes reach at most 4900.
            intBatchStart = intBatchStart + 100

            'declare delay variable for pause
            Dim dblDelayEnd As Double

            'plug in time for duration of pause
            ' The clock time is used rather than Timer, which goes back to zero at midnight.
            dblDelayEnd = Date.UtcNow.AddSeconds(2).ToOADate

            ' A busy wait of about two seconds between requests. It keeps the thread and CPU busy
            ' and processes no UI messages meanwhile.
            Do While Date.UtcNow.ToOADate < dblDelayEnd
            Loop

        Next

        ' Converts to CRLF only when the text has no CR at all; mixed or already-CRLF data is left
        ' as it is.
        If InStr(1, strPosData, vbCr) = 0 Then strPosData = Replace(strPosData, vbLf, vbCrLf)

        frmMain.PB.Visible = False
        frmMain.sbStatusBar.Items(0).Text = ""
        frmMain.Refresh()

    End Sub

    ''' <summary>
    ''' Replaces contrib.dat with every response line that does not start with "&lt;". It reports
    ''' the number of lines written as the agency count.
    ''' </summary>
    Public Sub UpdateContribDatFile(ByRef strResult As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)

        'hard coded from nr.ngs.noaa.gov/IDB/datasheets/d5.html
        ' boo, hoo.  page changed.  look for the table after currently checked in version of dso.

        Dim strData As String = ""
        Dim intFile As Short
        Dim strLine As String = ""
        Dim strBaseURL As String
        Dim strWriteData() As String
        Dim I As Short
        Dim j As Short

        strResult = ""
        ErrMsg = ""

        frmMain.sbStatusBar.Items(0).Text = "Contacting NGS IDB..."

        strBaseURL = BaseUrl & "/cgi-bin/get_contrib.prl"

        ' The timeout comes from the caller here, unlike the inst and rods updaters, which use
        ' gblTimeOut.
        GetIntData(strBaseURL, strData, intTimeOut, 3, ErrMsg)

        If ErrMsg <> "" Then
            Exit Sub
        End If

        ' strLine holds the target path until FileOpen, and is then reused for each data line.
        strLine = SupportFilePath & "contrib.dat"

        strWriteData = Split(strData, vbLf)

        ' Fewer than 4101 lines is treated as a bad response, and this happens before the old file
        ' is touched, so the file survives.
        If UBound(strWriteData) < 4100 Then
            ErrMsg = "Problem getting data from the NGS IDB." & vbCrLf & _
                "Please try again later."
            Exit Sub
        End If

        If System.IO.File.Exists(strLine) Then

            ' delete old file
            frmMain.sbStatusBar.Items(0).Text = "Moving old to recycle bin"
            My.Computer.FileSystem.DeleteFile(strLine, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)

        End If

        frmMain.sbStatusBar.Items(0).Text = "Creating file"

        intFile = FreeFile()
        ' Output mode creates the file or empties it.
        FileOpen(intFile, strLine, OpenMode.Output)

        For I = LBound(strWriteData) To UBound(strWriteData)

            strLine = strWriteData(I)

            If InStr(8, strLine, "(") > 0 Then strLine = RTrim(Left(strLine, InStr(8, strLine, "(") - 1))

            ' A blank line, such as the empty element after a trailing LF, passes this test and is
            ' written.
            If Left(strLine, 1) <> "<" Then

                strLine = strWriteData(I)
                PrintLine(intFile, strLine)
                j = j + 1

            End If

        Next

        FileClose(intFile)

        frmMain.sbStatusBar.Items(0).Text = ""

        ' Str puts a leading space before a positive number, for example "Update complete!"
        ' followed by " 4150 Agencies found.".
        strResult = "Update complete!" & vbCrLf & Str(j) & " Agencies found."

    End Sub

    Public Sub UpdateCountryDatFile(ByRef strResult As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)

        Dim I As Short
        Dim intFile As Short
        Dim strBaseURL As String
        Dim strData As String = ""
        Dim strWriteData() As String

        strResult = ""
        ErrMsg = ""

        frmMain.sbStatusBar.Items(0).Text = "Getting Country data..."

        strBaseURL = BaseUrl & "/cgi-bin/get_country.prl"

        GetIntData(strBaseURL, strData, intTimeOut, 3, ErrMsg)
        frmMain.sbStatusBar.Items(0).Text = ""

        If ErrMsg <> "" Then
            Exit Sub
        End If

        ' Uppercasing covers the tags too, so the "<" filter below still matches them.
        strData = UCase(strData)

        ' Catches a response made only of HTML codes and line feeds before the length check is
        ' applied.
        If Replace(RemoveHtmlCodes(strData), vbLf, "") = "" Then
            ErrMsg = "No data returned!"
            Exit Sub
        End If

        strWriteData = Split(strData, vbLf)

        ' A response of fewer than 3601 lines is rejected before the old file is deleted.
        If UBound(strWriteData) < 3600 Then
            ErrMsg = "Problem getting data from the NGS IDB." & vbCrLf & _
                "Please try again later."
            Exit Sub
        End If

        If System.IO.File.Exists(SupportFilePath & "country.dat") Then
            My.Computer.FileSystem.DeleteFile(SupportFilePath & "country.dat", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
        End If

        strWriteData = Split(strData, vbLf)

        intFile = FreeFile()
        FileOpen(intFile, SupportFilePath & "country.dat", OpenMode.Output)

        For I = LBound(strWriteData) To UBound(strWriteData)
            If Left(strWriteData(I), 1) <> "<" Then
                PrintLine(intFile, strWriteData(I))
            End If
        Next

        FileClose(intFile)

        strResult = "Update of country.dat file complete!"
    End Sub

    ''' <summary>
    ''' blnOptical selects the longer ecode list, which contains every code in the shorter one.
    ''' Table rows become fixed-column records in inst.dat.
    ''' </summary>
    Public Sub UpdateInstDat(ByVal blnOptical As Boolean, ByRef strResult As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)

        Dim strInstData() As String
        Dim strDa() As String
        Dim strSNList() As String
        Dim strVNList() As String
        Dim strYList() As String
        Dim intFile As Integer
        Dim I As Integer
        Dim s As Integer
        Dim j As Integer
        Dim strData As String = ""
        Dim strBaseURL As String = ""

        strResult = ""
        ErrMsg = ""

        If blnOptical Then
            strBaseURL = BaseUrl & "/get_rilist/rilist?ecode=211+216+217+219+231+232+233+234+235+236+237+238+239+240+241+242+243+244+245+246+800+843+845+853"
        Else
            strBaseURL = BaseUrl & "/get_rilist/rilist?ecode=238+242+243+244+245+246+800+843+845+853"
        End If

        frmMain.sbStatusBar.Items(0).Text = "Getting instrument data..."

        GetIntData(strBaseURL, strData, gblTimeOut, 3, ErrMsg)
        frmMain.sbStatusBar.Items(0).Text = ""

        If ErrMsg <> "" Then
            Exit Sub
        End If

        ' Splitting on CRLF when present, otherwise on LF, keeps stray CRs out of the cells; text
        ' with neither is treated as empty.
        If InStr(strData, vbCrLf) > 0 Then
            strInstData = Split(strData, vbCrLf)
        ElseIf InStr(strData, vbLf) > 0 Then
            strInstData = Split(strData, vbLf)
        Else
            ErrMsg = "No data returned!"
            Exit Sub
        End If

        If UBound(strInstData) < 100 Then
            ErrMsg = "Problem getting instrument data from NGS." & vbCrLf & "Please try again later."
            Exit Sub
        End If

        If System.IO.File.Exists(SupportFilePath & "inst.dat") Then
            My.Computer.FileSystem.DeleteFile(SupportFilePath & "inst.dat", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
        End If

        intFile = FreeFile()

        FileOpen(intFile, SupportFilePath & "inst.dat", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)

        For s = 6 To UBound(strInstData)

            ' Only rows whose first cell begins with 2 or 8 are used, which matches the leading
            ' digits of the requested ecodes.
            If Left(strInstData(s), 9) = "<tr><td>2" Or Left(strInstData(s), 9) = "<tr><td>8" Then

                strInstData(s) = Replace(strInstData(s), "</td>", "")
                strInstData(s) = Replace(strInstData(s), "</tr>", "")
                ' After the closing tags are removed, element 0 is "<tr>" and cell n is strDa(n).
                ' For example, "<tr><td>211<td>A" gives strDa(1)="211" and strDa(2)="A".
                strDa = Split(strInstData(s), "<td>")

                ' The "<br>" test looks at the whole row, not just cells 15 to 17.
                If InStr(strInstData(s), "<br>") = 0 Then

                    j = j + 1

                    ' Record numbers go up by 10 for each record written: 000010, 000020, and so
                    ' on. Print writes without ending the line, and TAB places the following
                    ' fields at fixed columns until PrintLine ends the record.
                    Print(intFile, Format(j * 10, "000000") & "*20*" & strDa(1))
                    Print(intFile, Trim(strDa(2)), TAB(22), Trim(strDa(3)))
                    Print(intFile, TAB(38), Trim(strDa(4)))
                    Print(intFile, TAB(50), Trim(strDa(15)))
                    ' Slashes are removed from cell 16 before it is written.
                    Print(intFile, TAB(70), Replace(strDa(16), "/", ""))
                    PrintLine(intFile, Fmt(strDa(17), "000"))

                Else

                    ' A row with several instruments listed with "<br>" becomes one record per
                    ' entry of cell 15, with cells 1 to 4 repeated. Cells 16 and 17 must split
                    ' into at least as many parts, or the indexing below throws.
                    strSNList = Split(strDa(15), "<br>")
                    strVNList = Split(strDa(16), "<br>")
                    strYList = Split(strDa(17), "<br>")

                    For I = LBound(strSNList) To UBound(strSNList)

                        j = j + 1

                        Print(intFile, Format(j * 10, "000000") & "*20*" & strDa(1))
                        Print(intFile, Trim(strDa(2)), TAB(22), Trim(strDa(3)))
                        Print(intFile, TAB(38), Trim(strDa(4)))
                        Print(intFile, TAB(50), Trim(strSNList(I)))
                        Print(intFile, TAB(70), Replace(strVNList(I), "/", ""))
                        PrintLine(intFile, Fmt(strYList(I), "000"))

                    Next

                End If

            End If

        Next

        FileClose(intFile)

        strResult = "Update of inst.dat file complete!"

    End Sub


    ''' <summary>
    ''' Writes one fixed-column record to rods.dat for each row whose first cell begins with 3 and
    ''' whose cell 7 is not blank. Rows with a blank cell 7 use no record number.
    ''' </summary>
    Public Sub UpdateRodsDat(ByVal blnOptical As Boolean, ByRef strResult As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)

        Dim strData() As String
        Dim intFile As Integer
        Dim strLine() As String
        Dim dblTemp As Double
        Dim dteCeremEndorse As Date
        Dim strBaseURL As String = ""
        Dim j As Integer
        Dim intRecNum As Integer
        Dim intChgLoc As Short
        Dim strTmp As String = ""
        Dim strValue As String = ""

        strResult = ""
        ErrMsg = ""

        If blnOptical Then
            strBaseURL = BaseUrl & "/get_rilist/rilist?ecode=300+311+312+313+314+315+316+317+318+319+320+321+322+323+324+325+340+341+395+396+397+398+399"
        Else
            strBaseURL = BaseUrl & "/get_rilist/rilist?ecode=300+395+396+397+398+399"
        End If

        frmMain.sbStatusBar.Items(0).Text = "Getting rod data..."

        GetIntData(strBaseURL, strTmp, gblTimeOut, 3, ErrMsg)
        frmMain.sbStatusBar.Items(0).Text = ""

        If ErrMsg <> "" Then
            Exit Sub
        End If

        If InStr(strTmp, vbCrLf) > 0 Then
            strLine = Split(strTmp, vbCrLf)
        ElseIf InStr(strTmp, vbLf) > 0 Then
            strLine = Split(strTmp, vbLf)
        Else
            ErrMsg = "No data returned!"
            Exit Sub
        End If

        If UBound(strLine) < 500 Then
            ErrMsg = "Problem getting rod data from NGS." & vbCrLf & "Please try again later."
            Exit Sub
        End If

        If System.IO.File.Exists(SupportFilePath & "rods.dat") Then
            My.Computer.FileSystem.DeleteFile(SupportFilePath & "rods.dat", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
        End If

        intFile = FreeFile()
        FileOpen(intFile, SupportFilePath & "rods.dat", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)

        For j = LBound(strLine) To UBound(strLine)

            If Left(strLine(j), 9) = "<tr><td>3" Then

                strLine(j) = Replace(strLine(j), "</td>", "")
                strData = Split(strLine(j), "<td>")

                If Trim(strData(7)) <> "" Then

                    ' The date is read before the "<br>" trimming, so it comes from the first
                    ' entry in cell 7. CDate throws if those 10 characters are not a date.
                    dteCeremEndorse = CDate(Left(strData(7), 10))
                    intRecNum = intRecNum + 10

                    ' When cell 7 lists several entries, cells 7 to 13 keep only the text after
                    ' their last "<br>". A cell among 8 to 13 with no "<br>" gets 0 from InStrRev,
                    ' and Mid from position 4 then drops its first three characters.
                    If InStr(strData(7), "<br>") > 0 Then

                        intChgLoc = InStrRev(strData(7), "<br>")
                        strData(7) = Mid(strData(7), intChgLoc + 4)

                        intChgLoc = InStrRev(strData(8), "<br>")
                        strData(8) = Mid(strData(8), intChgLoc + 4)

                        intChgLoc = InStrRev(strData(9), "<br>")
                        strData(9) = Mid(strData(9), intChgLoc + 4)

                        intChgLoc = InStrRev(strData(10), "<br>")
                        strData(10) = Mid(strData(10), intChgLoc + 4)

                        intChgLoc = InStrRev(strData(11), "<br>")
                        strData(11) = Mid(strData(11), intChgLoc + 4)

                        intChgLoc = InStrRev(strData(12), "<br>")
                        strData(12) = Mid(strData(12), intChgLoc + 4)

                        intChgLoc = InStrRev(strData(13), "<br>")
                        strData(13) = Mid(strData(13), intChgLoc + 4)

                    End If

                    Print(intFile, Format(intRecNum, "000000") & "*22*" & strData(1))
                    Print(intFile, Trim(strData(2)), TAB(22), Trim(strData(9)))
                    ' Takes characters 3-4, 6-7 and 9-10 of cell 7. For example, 2010-06-07 gives
                    ' "1006" here and "07" on the next line.
                    Print(intFile, TAB(28), Mid(strData(7), 3, 2) & Mid(strData(7), 6, 2))
                    Print(intFile, Mid(strData(7), 9, 2) & Mid(strData(13), 5, 1))
                    Print(intFile, Left(strData(13), 4))

                    strValue = Trim(Left(strData(12), 8))    ' temp
                    ' A magnitude of 1 or more is written as ".0000" instead of the value.
                    If Math.Abs(Val(strValue)) < 1 Then
                        Print(intFile, TAB(39), Fmt(strValue, ".0000"))
                    Else
                        Print(intFile, TAB(39), ".0000")
                    End If

                    Print(intFile, TAB(45), Right(strData(12), 1))

                    'longitude???
                    If Trim(strData(11)) <> "" Then

                        ' Writes the sign and the magnitude separately. For example, -0.1234 gives
                        ' "-" then ".1234"; -2.5 gives "-" then ".0000". A blank cell writes
                        ' nothing, and the next TAB still sets the column.
                        dblTemp = Val(Left(strData(11), 8))
                        If dblTemp < 0 Then
                            Print(intFile, TAB(46), "-")
                        Else
                            Print(intFile, TAB(46), "+")
                        End If

                        If Math.Abs(dblTemp) < 1 Then
                            Print(intFile, Format(Math.Abs(dblTemp), ".0000"))
                        Else
                            Print(intFile, ".0000")
                        End If

                    End If

                    'Latitude
                    If Trim(strData(10)) <> "" Then

                        dblTemp = Val(Left(strData(10), 8))

                        If dblTemp < 0 Then
                            Print(intFile, TAB(53), "-")
                        Else
                            Print(intFile, TAB(53), "+")
                        End If

                        If Math.Abs(dblTemp) < 1 Then
                            Print(intFile, Format(Math.Abs(dblTemp), ".0000"))
                        Else
                            Print(intFile, ".0000")
                        End If

                    End If

                    Print(intFile, TAB(59), strData(8), TAB(70), strData(5), TAB(72), strData(6), TAB(73), strData(3))

                    ' The date read from the first entry of cell 7 is written as yyMMdd. For
                    ' example, 2001-05-04 gives 010504.
                    PrintLine(intFile, TAB(89), strData(4), TAB(102), Format(dteCeremEndorse, "yyMMdd"))

                End If

            End If
        Next

        FileClose(intFile)
        strResult = "Update of rods.dat file complete!"

    End Sub

End Module
