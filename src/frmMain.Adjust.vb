' Adjusts baseline calibration distances for one instrument, or for all, and rewrites the
' project's observation outputs from them. Station data comes from the description file through
' ReadRecord, which refills the shared Desc record, so each use of Desc reflects the most recent
' read; the order of reads matters. The .tra lines are loaded and checked, then reduced and
' grouped into sorted pair keys that are averaged and adjusted. The adjusted lines go to an .hds
' file and a report, and the .bbk file is rebuilt from header, distance and instrument records.
' Any failure passes through errMsg or a runtime error to ErrHandler.
Option Strict Off
Option Explicit On

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Menu Event Procedures"

    Private Sub mnuAdjust_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdjust.Click

        Dim distList() As String
        ' Both arrays are indexed directly by station number, and slot 0 belongs to the O point,
        ' so station numbers must stay within 0 to 9999.
        Dim stationNames(9999) As String, elev(9999) As Double
        Dim result() As String, fileType As String
        'for sorting list using SortStringList
        Dim traLines() As String, instRecs(999) As String
        Dim MeanDistArr() As Double
        Dim baseAz, backAz, baseLen As Double, adjDists() As Double, stdError As Double
        Dim rptfil As String = ""
        Dim justaccession As String
        Dim encodetime As DateTime
        Dim errMsg As String = ""
        Dim hdsFile As String = ""
        Dim i As Integer, h As Integer, j As Integer
        Dim readStat As Integer
        Dim errCount As Integer
        Dim ohtcorr As Double
        Dim adjIndex As Integer
        Dim prevFrom As Integer, prevTo As Integer
        Dim FromStation As Integer
        Dim ToStation As Integer
        Dim errtxt1 As String = ""
        Dim mm As Double, jsi As Integer
        Dim ShortTime As String = Space(8)
        Dim LatRad(2), LonRad(2) As Double
        Dim accs As String = ""
        Dim state As String = ""
        Dim twntxt As String = ""
        Dim BaseDesig As String = ""
        Dim rpttxt As String = ""
        Dim instHt As Double, instElev As Double, targetHt As Double, targetElev As Double
        Dim slopeDist As Double, markError As Double
        justaccession = Space(8)
        fileType = ""

        ' Every runtime error lands in ErrHandler, which closes all open files before reporting.
        On Error GoTo ErrHandler

        'ask user for project 8-digit accession number
        ReadRecord(DesFile, readStat, 0)
        ' When record 0 reads with status zero, columns 38 to 45 give the accession and 53 to 58
        ' the agency; otherwise only the accession is prompted for, and gblAgency keeps its
        ' earlier value.
        If readStat = 0 Then
            justaccession = Mid(Desc.DescriptiveText, 38, 8)
            gblAgency = Mid(Desc.DescriptiveText, 53, 6)
            gblState = Desc.State
        Else
            justaccession = InputBox("Enter accession number:")
        End If

        encodetime = DateAndTime.Now
        GetHighestSSN(errMsg)
        ' A non-empty errMsg carries the error to the handler.
        If errMsg <> "" Then GoTo ErrHandler

        'find o pt elev and coords

        For h = LowSSN To HighSSN
            ReadRecord(DesFile, readStat, h)
            ' The first station whose designation contains "CBL 0" or "CBL PIER 0" is the origin;
            ' if none matches, the origin coordinates stay zero and elev(0) stays zero.
            If InStr(Desc.Designation, "CBL 0") > 0 Or InStr(Desc.Designation, "CBL PIER 0") > 0 Then
                state = Desc.State
                accs = Desc.Hemi1 & Quad(Desc.Latitude, Desc.Longitude)
                LatRad(0) = DMSToRad(Desc.Latitude)
                LonRad(0) = DMSToRad(Desc.Longitude)
                elev(0) = Val(Desc.OHt)
                Exit For
            End If
        Next h
        ' The azimuth of the baseline, from the O point to the last station, gives HZToMM the
        ' earth radius along the line.
        ReadRecord(DesFile, readStat, HighSSN)
        GeoInv(LatRad(0), LonRad(0), DMSToRad(Desc.Latitude), DMSToRad(Desc.Longitude), baseAz, backAz, baseLen)
        ' A blank or zero O height falls back to a prompt.
        If elev(0) = 0 Then elev(0) = Val(InputBox("Enter elevation of O MTS point:"))


        ' One-element arrays let the ReDim Preserve below grow distList from index 0.
        ReDim traLines(0), distList(0), MeanDistArr(0), adjDists(0)
        FTA(TraFileName, traLines, fileType, errMsg, False)

        'check code for all .tra file errors
        ChkTravFile(traLines, errtxt1, errCount, errMsg)
        If errMsg <> "" Then GoTo ErrHandler

        If errCount > 0 Then

            ViewFile(errtxt1, False, 0, "Errors in .tra File", "N", False)
            Exit Sub

        End If

        ' A blank entry gives Val("") = 0, and a jsi of 0 selects every instrument in the tests
        ' below.
        jsi = CInt(Val(InputBox("Enter Instrument JSI" & vbCrLf & "or blank for all instruments", "Adjust")))

        ' This fills the station names, elevations, instrument slots and base designation used by
        ' everything after it; errtxt1 is checked again before the final view.
        CorrectSlopeDist(traLines, instRecs, stationNames, elev, jsi, BaseDesig, errtxt1)

        'test for baselines
        For i = LBound(traLines) To UBound(traLines)
            If Strings.Left(traLines(i), 1) = "D" Then

                ' Columns 46 to 48 of a D record hold the instrument number.
                If Val(Mid(traLines(i), 46, 3)) = jsi Or jsi = 0 Then
                    ReDim Preserve distList(j)

                    ' The lower station number always comes first, so both directions share one
                    ' key; a D record from 0034 to 0012 with distance "123.45670" gives "0012
                    ' 0034123.45670".
                    If Val(Mid(traLines(i), 2, 4)) < Val(Mid(traLines(i), 6, 4)) Then

                        distList(j) = Mid(traLines(i), 2, 4) & " " & Mid(traLines(i), 6, 4) & Mid(traLines(i), 20, 9)

                    Else

                        distList(j) = Mid(traLines(i), 6, 4) & " " & Mid(traLines(i), 2, 4) & Mid(traLines(i), 20, 9)

                    End If

                    j = j + 1

                End If

            End If
        Next i

        ' No matching D record leaves j at zero and distList with its single empty element.
        If j = 0 Then
            If distList(0) = 0 Then
                errMsg = "No distances found for instrument " & jsi.ToString & "!"
                GoTo ErrHandler
            End If
        End If

        ' Sorting brings all entries of one station pair together, which the .hds loop relies on
        ' to count each pair only once.
        SortStringList(distList, 3)

        ComputeMeanDist(distList, MeanDistArr, errMsg)
        If errMsg <> "" Then GoTo ErrHandler

        AdjDistances(MeanDistArr, adjDists, stdError, errMsg)
        If errMsg <> "" Then GoTo ErrHandler

        For i = LBound(traLines) To UBound(traLines)

            If Strings.Left(traLines(i), 1) = "D" Then

                If Val(Mid(traLines(i), 46, 3)) = jsi Or jsi = 0 Then

                    ' Columns 87 to 90 of every selected D record are replaced by the instrument
                    ' constant in millimetres; 0.0012 m becomes "1.2", and a wider value shifts
                    ' the columns after it.
                    traLines(i) = Strings.Left(traLines(i), 86) & Fmt(adjDists(0) * 1000, "#0.0") & Mid(traLines(i), 91)

                End If

            End If

        Next i

        twntxt = NearestTown(state, LatRad(0), LonRad(0))
        ShortTime = Now.ToShortDateString()

        rpttxt = "  REGIONAL BUREAU - LAND MAPPING  " & Space(18) & "CALIBRATION BASE LINE DATA" & Space(24) & "QUAD: " & accs & vbCrLf &
        "  BASELINE CONTROL DIVISION     " & Space(20) & "BASE LINE DESIGNATION:  " & BaseDesig & "  STATE: " & Desc.State & vbCrLf &
        "  SAMPLETOWN XX 00000   " & Space(28) & "PROJECT ACCESSION NUMBER: " & justaccession & Space(16) & "COUNTY: " & Desc.County & vbCrLf &
        Space(52) & "NEAREST TOWN: " & twntxt & vbCrLf & vbCrLf &
        Space(48) & "LIST OF ADJUSTED DISTANCES (" & ShortTime & ")" & vbCrLf & vbCrLf
        rpttxt = rpttxt & Space(86) & "ADJ. DIST.(M)   ADJ. DIST.(M)      STD." & vbCrLf &
        "    FROM STATION" & Space(20) & "ELEV.(M)  TO STATION" & Space(22) & "ELEV.(M)   HORIZONTAL     MARK - MARK   ERROR(MM)" & vbCrLf
        ' The .hds file sits beside the .bbk file under the same name.
        hdsFile = Replace(BbkObsFile, ".bbk", ".hds")

        ' Open file for output.
        i = FreeFile()
        FileOpen(i, hdsFile, OpenMode.Output)

        adjIndex = 0

        'create hansen file and the result array
        For j = LBound(distList) To UBound(distList)

            FromStation = CInt(Val(Strings.Left(distList(j), 4)))
            ToStation = CInt(Val(Mid(distList(j), 6, 4)))
            ' adjIndex advances once per distinct pair in sorted order and selects that pair's
            ' adjusted distance; a rise in the from station adds a blank report line.
            If FromStation <> prevFrom Or ToStation <> prevTo Then
                adjIndex += 1
                If FromStation > prevFrom Then rpttxt &= vbCrLf
                ' The mark-to-mark distance comes from the horizontal one held at the O point
                ' elevation.
                mm = HZToMM(LatRad(0), baseAz, adjDists(adjIndex), elev(0), elev(FromStation), elev(ToStation))

                ' Each .hds line reads like "12,34,123.4567".
                PrintLine(i, FromStation.ToString & "," & ToStation.ToString & "," & Fmt(adjDists(adjIndex), "###0.0000"))

                rpttxt = rpttxt & Space(4) & Fmt3(stationNames(FromStation), 30) & "  " & Fmt(elev(FromStation), "###0.000") & "  " &
                    Fmt3(stationNames(ToStation), 30) & " " & Fmt(elev(ToStation), "###0.000") & Space(5) & Fmt(adjDists(adjIndex), "###0.0000") & Space(5) & Fmt(mm, "###0.0000") & Space(8) & Fmt(stdError, "0.0") & vbCrLf

                prevFrom = FromStation
                prevTo = ToStation

            End If

            ' Element 0 of adjDists holds the instrument constant and elements 1 to UBound the
            ' adjusted lines, so the loop stops once every adjusted line is written.
            If adjIndex = UBound(adjDists) Then Exit For

        Next j

        FileClose(i)

        rpttxt = rpttxt & vbCrLf & "Computed instrument constant for instrument " & jsi.ToString & ": " & Fmt(adjDists(0) * 1000, "#0.0") & " mm"

        ' Record 0 is read again because the station loops left a different record in Desc.
        ReadRecord(DesFile, readStat, 0)
        i = FreeFile()
        ' Output mode truncates the .bbk file, so every record below is written afresh in this
        ' order: aa, 10, 12, 13, 52, 70, zz.
        FileOpen(i, BbkObsFile, OpenMode.Output)

        ReDim result(5)
        result(0) = "aa"
        result(1) = Mid(Desc.DescriptiveText, 50, 2)
        result(2) = gblAgency
        result(3) = Mid(Desc.DescriptiveText, 59, 42)
        result(4) = Space(6)
        result(5) = ""
        Call CreateHBbkRec(CShort(i), result)


        ReDim result(1)
        result(0) = "10"
        result(1) = Mid(Desc.DescriptiveText, 140, 70)

        Call CreateHBbkRec(CShort(i), result)

        ReDim result(9)
        result(0) = "12"
        result(1) = Strings.Left(Desc.MonDate, 6)
        result(2) = Strings.Left(Desc.RcvrDate, 6)
        result(3) = Desc.RcvrCOP
        result(4) = Mid(Desc.DescriptiveText, 1218, 18)
        result(5) = ""
        result(6) = ""
        result(7) = "3"
        result(8) = gblState
        result(9) = "10"


        Call CreateHBbkRec(CShort(i), result)

        ReDim result(5)
        result(0) = "13"

        ' Only a NAD83 datum fills the datum fields; for any other value they stay unset.
        If Desc.HDat = "83" Then 'nad83
            result(1) = "NAD83"
            result(2) = "GRS-80"
            result(3) = "6378137000"
            result(4) = "2982572221"
            result(5) = ""

        End If

        Call CreateHBbkRec(CShort(i), result)

        'create height records
        ' The horizontal distances are at the height of the O point, as CorrectSlopeDist reduced them.
        ohtcorr = elev(0)


        For n As Integer = LBound(traLines) To UBound(traLines)


            ' instElev and targetElev persist into later D records, so each D record uses the most recent
            ' preceding H record and zero before any, which makes record order matter.
            If Strings.Left(traLines(n), 1) = "H" Then

                ' Columns 28 to 34 and 35 to 41 hold the instrument and target heights, which are
                ' added to the station elevations.
                FromStation = CInt(Val(Mid(traLines(n), 2, 4)))
                ToStation = CInt(Val(Mid(traLines(n), 6, 4)))
                instHt = Val(Mid(traLines(n), 28, 7))
                instElev = instHt + elev(FromStation)
                targetHt = Val(Mid(traLines(n), 35, 7))
                targetElev = targetHt + elev(ToStation)

            End If

            If Strings.Left(traLines(n), 1) = "D" Then

                FromStation = CInt(Val(Mid(traLines(n), 2, 4)))
                ToStation = CInt(Val(Mid(traLines(n), 6, 4)))
                ' The from station is read first for its GHt, and the to station only after the
                ' from fields are set.
                ReadRecord(DesFile, readStat, FromStation)

                slopeDist = Val(Mid(traLines(n), 20, 9))

                ' The raw distance from columns 20 to 28 goes to HZToMM with the latest instrument
                ' and target elevations.
                markError = HZToMM(LatRad(0), baseAz, slopeDist, ohtcorr, instElev, targetElev)

                '52 records
                ReDim result(19)

                result(0) = "52"
                result(1) = Mid(traLines(n), 2, 4)
                result(2) = Mid(traLines(n), 50, 5) 'time arc
                If Trim(result(2)) = "" Then result(2) = "00000"

                result(3) = Mid(traLines(n), 42, 3)
                result(4) = Mid(traLines(n), 46, 3)
                ' Heights are written in tenths, so a GHt of 1.53 gives 15.3, formatted as "15".
                result(5) = Fmt(Val(Desc.GHt) * 10, "###0")
                result(6) = Fmt(elev(FromStation) * 10, "###00")
                ' The date as YYMMDD from the MM-dd-yyyy of the D record.
                result(7) = Mid(traLines(n), 69, 2) & Mid(traLines(n), 61, 2) & Mid(traLines(n), 64, 2)
                ' A time such as "08:30" becomes "0830".
                result(8) = Replace(Mid(traLines(n), 72, 5), ":", "") 'time
                result(9) = Mid(traLines(n), 80, 1)
                result(10) = Mid(traLines(n), 6, 4)

                ReadRecord(DesFile, readStat, ToStation)
                result(11) = Fmt(Val(Desc.GHt) * 10, "###0")
                result(12) = Fmt(elev(ToStation) * 10, "###00")
                result(13) = "V"
                result(14) = Mid(traLines(n), 81, 2)
                result(15) = " 5"

                ' The error is scaled by 10000 and zero-padded, so 0.0123 becomes "00123".
                result(16) = Fmt(markError * 10000, "####00000") 'rms error
                result(17) = "X"
                result(18) = ""
                result(19) = ""
                Call CreateHBbkRec(CShort(i), result)

            End If

        Next n

        ' Slot 0 of instRecs is never read; only non-empty slots give 70 records.
        For v As Integer = 1 To 999
            If instRecs(v) <> "" Then
                ReDim result(8)

                result(0) = "70"
                result(1) = Mid(instRecs(v), 46, 3)
                result(2) = Mid(instRecs(v), 50, 3)
                result(3) = Mid(instRecs(v), 76, 4)
                result(4) = Mid(instRecs(v), 80, 2)
                result(5) = Mid(instRecs(v), 3, 18)  'times
                result(6) = Mid(instRecs(v), 54, 22)  'rest of rec
                result(7) = Mid(instRecs(v), 22, 8) 'bm
                result(8) = Mid(instRecs(v), 31, 10)
                Call CreateHBbkRec(CShort(i), result)

            End If

        Next v

        ' The trailer repeats columns 50 and 51 of record 0, as the header did.
        ReadRecord(DesFile, readStat, 0)
        ReDim result(1)
        result(0) = "zz"
        result(1) = Mid(Desc.DescriptiveText, 50, 2)
        Call CreateHBbkRec(CShort(i), result)
        FileClose(i)

        'Reports
        rptfil = TraFileName
        ' The last four characters are taken as the extension, so "base.tra" gives "base_out.txt"
        ' and later "base_rpt.txt".
        rptfil = Strings.Left(TraFileName, Len(TraFileName) - 4) & "_out.txt"
        ATF(rptfil, traLines, "DOS", errMsg, 0)

        rptfil = Strings.Left(TraFileName, Len(TraFileName) - 4) & "_rpt.txt"
        STF(rptfil, rpttxt, errMsg)
        ' Any text collected in errtxt1 is shown in place of the report.
        If errtxt1 <> "" Then
            ViewFile(errtxt1, False, 0, "Errors found:", "N", False)
        Else
            ViewFile(rptfil, True, 0, "Adjusted Distances", "N", False)
        End If

        Exit Sub

ErrHandler:
        ' FileClose without arguments closes every file this handler might have left open, whether
        ' the .hds or the .bbk file.
        FileClose()
        MsgBox(Err.Description & vbCrLf & errMsg)
        SaveErrorInfo(Err.Description, errMsg, Name, "mnuAdjust.Click")

    End Sub

#End Region

End Class
