Option Explicit On

Imports System.IO
''' <summary>
''' Every record type has a fixed column layout, chosen by the letter in column 1, and the writers
''' and readers here share it. Columns are 1-based, as Mid$ and TAB both count them. A field moved
''' in a Print routine must also be moved in every Mid$ that reads it back, in GetNextSetNum,
''' GetTribrachHeights, GetDistance, GetCompleted, ReadTravFile and ChkTravFile.
''' </summary>
Module modTravFile
    'Common procedures when working with the Tra file

    ''' <summary>
    ''' Return the next set number for the input
    ''' </summary>
    ''' <param name="strRecType">Record type to be scanned</param>
    ''' <param name="intOpt">Occupied point</param>
    ''' <param name="intFpt">Foresight point</param>
    ''' <param name="dtObs">Observation date to be considered</param>
    ''' <returns>Next set number</returns>
    ''' <remarks></remarks>
    Public Function GetNextSetNum(ByVal strRecType As String, ByVal intOpt As Short, ByVal intFpt As Short, ByVal dtObs As Date) _
                                                             As Short
        'Find the largest set number for the specified record type (defined by "strRecType"), occupied point, foresight point,
        'and observation date; add 1 to this and return it.

        Dim LargestSet As Short
        Dim strDate As String
        Dim i As Integer
        Dim strTraArray() As String
        Dim strMsg As String = ""
        Dim strErr As String = ""

        ' This is the same pattern the writers put in columns 61-70. The exact string comparison
        ' below matches records from the same calendar day, whatever their time.
        strDate = Format$(dtObs, "MM-dd-yyyy")

        ReDim strTraArray(0)

        'Load the traverse file into a string array
        FTA(TraFileName, strTraArray, strMsg, strErr, False)

        'If the Tra file has just one line, then this is the first set in the file
        If UBound(strTraArray) = 0 Or strErr <> "" Then
            ' An empty, one-line or unreadable file returns 0 here. A longer file with no matching
            ' record falls through and returns 1.
            Return 0
        End If

        'Find the largest set number
        For i = LBound(strTraArray) To UBound(strTraArray)
            ' Only column 1 is compared, so strRecType must be a single letter. A longer string
            ' never matches anything.
            If Left(strTraArray(i), 1) = strRecType Then
                Select Case strRecType
                    ' A and Z records hold the set number in columns 23-24, where PrintARec and
                    ' PrintZRec write it. D records hold it in columns 59-60, where PrintDRec
                    ' writes it.
                    Case "A", "Z"
                        'If the record is for the same occupied and backsight points and same date, then
                        'Check if the set number is higher than the highest set number found so far and if so, update
                        'the highest set number.

                        If Val(Mid$(strTraArray(i), 2, 4)) = intOpt And _
                            Val(Mid$(strTraArray(i), 6, 4)) = intFpt Then
                            If Mid$(strTraArray(i), 61, 10) = strDate Then
                                ' Reading two columns caps set numbers at 99. A blank or
                                ' non-numeric field reads as 0 and never raises the maximum.
                                If Val(Mid$(strTraArray(i), 23, 2)) > LargestSet Then
                                    LargestSet = CShort(Val(Mid$(strTraArray(i), 23, 2)))
                                End If

                            End If

                        End If

                    Case "D"
                        'If the record is for the same occupied and foresight points and same date, then
                        'Check if the set number is higher than the highest set number found so far and if so, update
                        'the highest set number.
                        If Val(Mid$(strTraArray(i), 2, 4)) = intOpt And _
                            Val(Mid$(strTraArray(i), 6, 4)) = intFpt Then
                            If Mid$(strTraArray(i), 61, 10) = strDate Then
                                If Val(Mid$(strTraArray(i), 59, 2)) > LargestSet Then
                                    LargestSet = CShort(Val(Mid$(strTraArray(i), 59, 2)))
                                End If
                            End If
                        End If
                End Select
            End If
        Next

        ' Matching records with sets 1, 2 and 4 give 5; gaps are never filled.
        Return LargestSet + 1S

    End Function

    ''' <summary>
    ''' Find the instrument and target heights for the input point numbers and input date. 
    ''' </summary>
    ''' <param name="intOpt">Occupied point</param>
    ''' <param name="sngOptTriHt">Tribrach height at occupied point (output)</param>
    ''' <param name="intFpt">Foresight point</param>
    ''' <param name="sngFptTriHt">Tribrach height at foresight point (output)</param>
    ''' <param name="dtObs">Observation date</param>
    ''' <param name="ErrMsg">Error message (if any)</param>
    ''' <remarks></remarks>
    Public Sub GetTribrachHeights(ByVal intOpt As Short, ByRef sngOptTriHt As Single, _
                                  ByVal intFpt As Short, ByRef sngFptTriHt As Single, _
                                  ByVal dtObs As Date, ByRef ErrMsg As String)
        'Find the instrument and target heights for the input point numbers and input date. These values are derived from
        'the H record. The H record has two sets of point numbers and observation date. The input parameters "intOpt", "intFpt", and
        '"dtObs" are searched in each set of point numbers and observation date. The first (last) input point number "intOpt"
        '("intFpt") is searched alternately in the first (second) set and in the second (first) set. If  there is a match, the
        'corresponding field containing the relevant height is returned as the tribrach height, "sngOptTriHt" ("sngFptTriHt").

        Dim strTraArray() As String
        Dim i As Integer
        Dim strMsg As String = ""

        Dim strDate As String = Format$(dtObs, "MM-dd-yyyy")

        ' Cleared so that a stale message from the caller is not taken for a load failure below.
        ErrMsg = ""

        ReDim strTraArray(0)

        'Load the traverse file into strAraray
        FTA(TraFileName, strTraArray, strMsg, ErrMsg, False)

        'If the array has just one line, then a H record does not exist.
        If UBound(strTraArray) = 0 Or ErrMsg <> "" Then
            ' Both heights keep the values the caller passed in whenever no matching H record is
            ' found. Callers should set defaults before the call.
            Return
        End If

        'Obtain the tribrach heights
        For i = LBound(strTraArray) To UBound(strTraArray)
            ' "Not ... <> strDate" is plain equality, so only H records dated the same day as
            ' dtObs count.
            If Left(strTraArray(i), 1) = "H" And Not Mid$(strTraArray(i), 61, 10) <> strDate Then
                ' An H record holds the first point in columns 2-5 with its height in 11-18, and
                ' the second point in 6-9 with its height in 20-27, as PrintHRec writes them.
                ' Either point may be the one asked for, so each output is tried against both
                ' positions.
                If Val(Mid$(strTraArray(i), 2, 4)) = intOpt Then
                    sngOptTriHt = CSng(Val(Mid$(strTraArray(i), 11, 8)))
                ElseIf Val(Mid$(strTraArray(i), 6, 4)) = intOpt Then
                    sngOptTriHt = CSng(Val(Mid$(strTraArray(i), 20, 8)))
                End If

                ' Every matching H record is applied in file order. When several match on the same
                ' day, the last one in the file sets the value.
                If Val(Mid$(strTraArray(i), 6, 4)) = intFpt Then
                    sngFptTriHt = CSng(Val(Mid$(strTraArray(i), 20, 8)))
                ElseIf Val(Mid$(strTraArray(i), 2, 4)) = intFpt Then
                    sngFptTriHt = CSng(Val(Mid$(strTraArray(i), 11, 8)))
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Print a 'A' record. Only the fields currently used by the program are printed. No field is left blank.
    ''' </summary>
    ''' <param name="F1">File being written to</param>
    ''' <param name="intOpt">Occupied point number</param>
    ''' <param name="intFpt">Backsight point number</param>
    ''' <param name="dblDirDeg">Direction</param>
    ''' <param name="intSetNum">Set number</param>
    ''' <param name="sngSpread">Spread, in arc seconds</param>
    ''' <param name="sngHtTgt">Height of target</param>
    ''' <param name="strObsInit">Observer initials</param>
    ''' <param name="intJSI">JSI where this direction is stored</param>
    ''' <param name="strWeather">Weather code</param>
    ''' <param name="sngHtInst">Height of instrument</param>
    ''' <param name="ErrMsg">Error message</param>
    ''' <remarks></remarks>
    Public Sub PrintARec(ByVal F1 As Integer, _
                         ByVal intOpt As Integer, _
                         ByVal intFpt As Integer, _
                         ByVal dblDirDeg As Double, _
                         ByVal intSetNum As Integer, _
                         ByVal sngSpread As Single, _
                         ByVal sngHtTgt As Single, _
                         ByVal strObsInit As String, _
                         ByVal intJSI As Integer, _
                         ByVal strWeather As String, _
                         ByVal sngHtInst As Single, _
                         ByRef ErrMsg As String)

        Dim strDeg As String = ""

        Dim blnDst As Boolean

        Dim strKA As String = ""
        ' One Now() feeds the date, the time and GetTZ. All three describe the same instant, even
        ' if the clock passes midnight during the call.
        Dim dtNow As Date = Now()
        Dim strMDY As String = ""
        Dim strhms As String = ""
        Dim strTZAbbr As String = ""
        Dim strTZCode As String = ""

        strMDY = Format(dtNow, "MM-dd-yyyy")

        strhms = Format(dtNow, "HH:mm:ss")

        ' The time zone is looked up before anything is printed, so a failed lookup writes no part
        ' of the A record.
        GetTZ(gblCountry, gblState, gblCounty, dtNow, strTZCode, strTZAbbr, blnDst, ErrMsg)
        If ErrMsg <> "" Then
            Exit Sub
        End If

        Try
            ' TAB(n) moves to column n. If the line is already past column n, it moves to column n
            ' of the next line instead. A field wider than the gap before the next TAB therefore
            ' splits the record across two lines.
            Print(F1, "A")
            ' Format "0000" pads point numbers to four digits, so 12 becomes "0012". Readers take
            ' columns 2-5 and 6-9, so point numbers must stay within 0-9999.
            Print(F1, Format$(intOpt, "0000"))
            Print(F1, Format$(intFpt, "0000"))

            'Convert the direction to DMS
            DegToDMS(dblDirDeg, strDeg, 2, 1, True, False)

            Print(F1, TAB(11), strDeg)
            ' Columns 23-24 hold the set number that GetNextSetNum reads back.
            Print(F1, TAB(23), Fmt4(intSetNum.ToString, "##"))
            Print(F1, TAB(26), Fmt(sngSpread, "##0.0"))
            Print(F1, TAB(35), Fmt(sngHtTgt, "#.####"))
            Print(F1, TAB(42), strObsInit)
            Print(F1, TAB(46), Fmt(intJSI, "###"))
            Print(F1, TAB(50), strWeather)
            Print(F1, TAB(55), Fmt(sngHtInst, "#.####"))
            ' The date fills columns 61-70 and the time 72-79, which ends just before TAB(80) for
            ' the time zone code.
            Print(F1, TAB(61), strMDY)
            Print(F1, TAB(72), strhms)
            Print(F1, TAB(80), strTZCode)

            ' Ends the record; without it the next record would continue on this line.
            PrintLine(F1, "")
        Catch ex As Exception
            ErrMsg = "Unable to write to Tra file!"
            Exit Sub
        End Try


    End Sub

    ''' <summary>
    ''' Print the C record data
    ''' </summary>
    ''' <param name="F1">File to write to</param>
    ''' <param name="intOpt">Occupied point number</param>
    ''' <param name="dblNorth">Northing of occupied point</param>
    ''' <param name="dblEast">Easting of occupied point</param>
    ''' <param name="dblElevation">Elevation of occupied point</param>
    ''' <param name="strElevCode">Elevation code</param>
    ''' <param name="dblGeoidHt">Geoid height</param> 
    ''' <param name="ErrMsg">Error message</param>
    ''' <remarks></remarks>
    Public Sub printCRec(ByVal F1 As Integer, _
                         ByVal intOpt As Integer, _
                         ByVal dblNorth As Double, _
                         ByVal dblEast As Double, _
                         ByVal dblElevation As Double, _
                         ByVal strElevCode As String, _
                         ByVal dblGeoidHt As Double, _
                         ByRef ErrMsg As String)

        Try
            Print(F1, "C")
            Print(F1, Format$(intOpt, "0000"))
            Print(F1, TAB(7), Fmt(dblNorth, "######0.0000"))
            Print(F1, TAB(19), Fmt(dblEast, "######0.0000"))

            ' A zero elevation leaves columns 31-39 blank, so a reader sees zero and missing
            ' alike. The geoid height at column 42 follows the same rule.
            If dblElevation <> 0 Then
                Print(F1, TAB(31), Fmt(dblElevation, "###0.0000"))
            End If

            Print(F1, TAB(40), strElevCode)

            If dblGeoidHt <> 0 Then
                Print(F1, TAB(42), Fmt(dblGeoidHt, "###0.000"))
            End If

            PrintLine(F1, "")

        Catch ex As Exception
            ErrMsg = "Unable to write to Tra file!"
            Exit Sub
        End Try


    End Sub

    ''' <summary>
    ''' Print a D record. Only the fields currently used by the program are printed. No field is left blank.
    ''' </summary>
    ''' <param name="F1">File being written to</param>
    ''' <param name="intOpt">First point number</param>
    ''' <param name="intFpt">Second point number</param>
    ''' <param name="strSlopeDMt">Slope distance, in meters (if metric units) or feet (if USSF units)</param>
    ''' <param name="strHorizD">Horizontal distance, in meters (if metric units) or feet (if USSF units)</param>
    ''' <param name="strType">Distance type</param>
    ''' <param name="strObs">Observer's initials</param>
    ''' <param name="intJSIInst">JSI where this distance is stored</param>
    ''' <param name="strWC">JSI where the weather code is stored</param>
    ''' <param name="intJsiTarget">JSI where the reflector constants are stored</param>
    ''' <param name="strSetNum">Set number</param>
    ''' <param name="strDate">Date of observation. If the formal parameter has a null string, the current date is used
    ''' (MM-dd-yyyy)</param>
    ''' <param name="strTime">Time of observation. If the formal parameter has a null string, the current time is used 
    ''' (HH:mm:ss)</param>
    ''' <param name="strTZ1">Time zone code. It is assigned a value in this procedure from the date and time of observation.</param>
    ''' <param name="intRep">Repetitions</param>
    ''' <param name="sngStdErr">Standard error of observation</param>
    ''' <param name="sngOffset">offset from target</param>
    ''' <param name="sngPPM">Parts per million correction</param>
    ''' <param name="ErrMsg">Error message</param>
    ''' <remarks></remarks>
    Public Sub PrintDRec(ByVal F1 As Integer, _
                         ByVal intOpt As Short, _
                         ByVal intFpt As Short, _
                         ByVal strSlopeDMt As String, _
                         ByVal strHorizD As String, _
                         ByVal strType As String, _
                         ByVal strObs As String, _
                         ByVal intJSIInst As Short, _
                         ByVal strWC As String, _
                         ByVal intJsiTarget As Integer, _
                         ByVal strSetNum As String, _
                         ByVal strDate As String, _
                         ByVal strTime As String, _
                         ByVal strTZ1 As String, _
                         ByVal intRep As Short, _
                         ByVal sngStdErr As Single, _
                         ByVal sngOffset As Single, _
                         ByVal sngPPM As Single, _
                         ByRef ErrMsg As String)

        Dim strTZ2 As String = ""
        Dim dtNow As Date
        Dim blnDst As Boolean
        Dim strTZAbbr As String = ""

        ' An empty strDate means now: the current date and time replace both strings, and strTime
        ' is ignored. Otherwise strDate and strTime together must parse as a date. CDate raises an
        ' error on any other text, and that call comes before the Try below.
        If strDate = "" Then
            'Get current date and time and convert these to strings
            dtNow = Now()

            strDate = Format$(dtNow, "MM-dd-yyyy")
            strTime = Format$(dtNow, "HH:mm:ss")
        Else
            'Convert input date and time to Date
            dtNow = CDate("#" & strDate & " " & strTime & "#")
        End If

        'Get the time zone code for the date of observation
        GetTZ(gblCountry, gblState, gblCounty, dtNow, strTZ1, strTZAbbr, blnDst, ErrMsg)
        ' strTZ1 is ByVal. Any code GetTZ puts into it is printed in column 80 here but is never
        ' seen by the caller.
        If ErrMsg <> "" Then
            Exit Sub
        End If

        Try
            'Print the data in the ".tra" file
            Print(F1, "D")
            Print(F1, Format$(intOpt, "0000"))
            Print(F1, Format$(intFpt, "0000"))
            ' Readers take columns 11-19 for the slope distance and only nine characters from
            ' column 20 for the horizontal distance. strHorizD must also end before the distance
            ' type in column 40.
            Print(F1, TAB(11), Fmt(strSlopeDMt, "###0.0000"))

            Print(F1, TAB(20), strHorizD)
            ' GetDistance matches column 40 against strDType. ChkTravFile accepts only U, C, E, H,
            ' G, R or T here.
            Print(F1, TAB(40), strType)
            Print(F1, TAB(42), strObs)
            ' Format "000" pads the JSI, so 7 becomes "007" in columns 46-48, where GetDistance
            ' and GetCompleted read it.
            Print(F1, TAB(46), Format$(intJSIInst, "000"))
            Print(F1, TAB(50), strWC)
            Print(F1, TAB(56), Format$(intJsiTarget, "000"))
            ' Columns 59-60 hold the set number that GetNextSetNum reads for D records. A third
            ' character would push the date onto the next line.
            Print(F1, TAB(59), strSetNum)
            Print(F1, TAB(61), strDate)
            Print(F1, TAB(72), strTime)
            Print(F1, TAB(80), strTZ1)
            Print(F1, TAB(81), Fmt(intRep, "#0"))
            Print(F1, TAB(83), Fmt(sngStdErr, "#0.0"))
            Print(F1, TAB(87), Format$(sngOffset, "###"))
            Print(F1, TAB(91), Fmt(sngPPM, "##0.0"))
            PrintLine(F1, "")
        Catch ex As Exception
            ErrMsg = "Unable to write to Tra file!"
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Print an E record
    ''' </summary>
    ''' <param name="F1">File to be written to</param>
    ''' <param name="intOpt">Occupied point number</param>
    ''' <param name="dblEllipHt">Ellipsoid height</param>
    ''' <param name="strEllipHtCode">Ellipsoid height code</param>
    ''' <param name="strEllipOrder">Ellipsoid height order</param>
    ''' <param name="strEllipClass">Ellipsoid height class</param>
    ''' <param name="strEllipDatum">Ellipsoid height datum</param>
    ''' <param name="ErrMsg">Error message</param>
    ''' <remarks></remarks>
    Public Sub PrintERec(ByVal F1 As Integer, _
                         ByVal intOpt As Integer, _
                         ByVal dblEllipHt As Double, _
                         ByVal strEllipHtCode As String, _
                         ByVal strEllipOrder As String, _
                         ByVal strEllipClass As String, _
                         ByVal strEllipDatum As String, _
                         ByRef ErrMsg As String)

        Try
            Print(F1, "E")
            Print(F1, Format$(intOpt, "0000"))
            Print(F1, TAB(7), Fmt(dblEllipHt, "###0.0##"))
            Print(F1, TAB(16), strEllipHtCode)
            Print(F1, TAB(18), strEllipOrder)
            Print(F1, TAB(20), strEllipClass)
            Print(F1, TAB(22), strEllipDatum)

            PrintLine(F1, "")

        Catch ex As Exception
            ErrMsg = "Unable to write to Tra file!"
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Print a G record
    ''' </summary>
    ''' <param name="F1">File to be written to</param>
    ''' <param name="intOpt">Occupied point number</param>
    ''' <param name="strDesignation">Designation</param>
    ''' <param name="strLat">Geodetic latitude</param>
    ''' <param name="strLon">Geodetic longitude</param>
    ''' <param name="strStateCode">Two-digit FIPS state code</param>
    ''' <param name="strOTCode">Order code</param>
    ''' <param name="strHSource">Horizontal control source</param>
    ''' <param name="ErrMsg">Error message</param>
    ''' <remarks></remarks>
    Public Sub PrintGRec(ByVal F1 As Integer, _
                         ByVal intOpt As Integer, _
                         ByVal strDesignation As String, _
                         ByVal strLat As String, _
                         ByVal strLon As String, _
                         ByVal strStateCode As String, _
                         ByVal strOTCode As String, _
                         ByVal strHSource As String, _
                         ByRef ErrMsg As String)

        Try
            Print(F1, "G")
            Print(F1, Format$(intOpt, "0000"))
            Print(F1, TAB(7), strDesignation)
            Print(F1, TAB(38), strLat)
            Print(F1, TAB(52), strLon)
            Print(F1, TAB(67), strStateCode)
            Print(F1, TAB(74), strOTCode)
            Print(F1, TAB(77), strHSource)

            PrintLine(F1, "")
        Catch ex As Exception
            ErrMsg = "Unable to write to Tra file!"
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Print tripod and target heights
    ''' </summary>
    ''' <param name="F1">File to write to</param>
    ''' <param name="intOpt">Occupied point number</param>
    ''' <param name="intFpt">First point number</param>
    ''' <param name="sngOptTripodHt">Base to center (tribrach) height at occupied point</param>
    ''' <param name="sngFptTripodHt">Base to center (tribrach) height at foresight point</param>
    ''' <param name="sngInstHt">Instrument (vertical axis) height</param>
    ''' <param name="sngTargetHt">Target (reflector rod) height</param>
    ''' <param name="strObs">Observer's initials</param>
    ''' <param name="intInstJSI">JSI where the instrument data are stored</param>
    ''' <param name="strWC">JSI where the weather code is stored</param>
    ''' <param name="intTargetJSI">JSI where the target data are stored</param>
    ''' <param name="dtObs">Date of observation</param>
    ''' <param name="ErrMsg">Error message</param>
    ''' <remarks></remarks>
    Public Sub PrintHRec(ByVal F1 As Integer, _
                         ByVal intOpt As Short, _
                         ByVal intFpt As Short, _
                         ByVal sngOptTripodHt As Single, _
                         ByVal sngFptTripodHt As Single, _
                         ByVal sngInstHt As Single, _
                         ByVal sngTargetHt As Single, _
                         ByVal strObs As String, _
                         ByVal intInstJSI As Short, _
                         ByVal strWC As String, _
                         ByVal intTargetJSI As Short, _
                         ByVal dtObs As Date, _
                         ByRef ErrMsg As String)

        Dim blnDst As Boolean
        Dim strDate As String = ""
        Dim strTime As String = ""
        Dim strTZAbbr As String = ""

        Dim strTZCcode As String = ""

        strDate = Format(dtObs, "MM-dd-yyyy")
        strTime = Format(dtObs, "HH:mm:ss")

        ' Unlike PrintARec and PrintDRec, a GetTZ error does not stop the write here. The record
        ' is still printed, and ErrMsg returns the GetTZ message unless the write also fails.
        GetTZ(gblCountry, gblState, gblCounty, dtObs, strTZCcode, strTZAbbr, blnDst, ErrMsg)

        Try
            Print(F1, "H")
            Print(F1, Format$(intOpt, "0000"))
            Print(F1, Format$(intFpt, "0000"))
            ' Columns 11-18 and 20-27 hold the heights GetTribrachHeights reads back for the first
            ' and second point. ChkTravFile checks columns 28-34 and 35-41 for the instrument and
            ' target heights.
            Print(F1, TAB(11), Fmt(sngOptTripodHt, "#0.00000"))
            Print(F1, TAB(20), Fmt(sngFptTripodHt, "#0.00000"))
            Print(F1, TAB(28), Fmt(sngInstHt, "#0.0000"))
            Print(F1, TAB(35), Fmt(sngTargetHt, "#0.0000"))
            Print(F1, TAB(42), strObs)
            ' JSIs are written unpadded and left-aligned here, unlike the zero-padded D record.
            ' ChkTravFile only tests these columns for blanks.
            Print(F1, TAB(46), intInstJSI.ToString)
            Print(F1, TAB(50), Trim$(strWC))
            Print(F1, TAB(56), intTargetJSI.ToString)
            Print(F1, TAB(61), strDate)
            Print(F1, TAB(72), strTime)
            ' The time fills columns 72-79, so the code printed straight after it lands in column
            ' 80 without a TAB.
            PrintLine(F1, strTZCcode)

        Catch ex As Exception
            ErrMsg = "Unable to write to Tra file!"
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Add the data for the instrument stored in the input JSI to the file
    ''' </summary>
    ''' <param name="F1">File to write to</param>
    ''' <param name="intJSI">JSI for the TS whose data are being added to the file</param>
    ''' <param name="ErrMsg">Error message, if any</param>
    ''' <remarks></remarks>
    Public Sub PrintIRec(ByVal F1 As Integer, _
                         ByVal intJSI As Short, _
                         ByRef ErrMsg As String)

        Dim strInstData As String = ""
        Dim strPrint As String = ""

        ' GetEquipData is called only once Inst.par is present.
        If Not File.Exists(SupportFilePath & "Inst.par") Then
            ErrMsg = "Inst.par file not found!"
            Exit Sub
        End If

        GetEquipData(intJSI, strInstData, ErrMsg)
        If ErrMsg <> "" Then
            Exit Sub
        End If

        'I         Fentress/Tripod    CST-33RA    114942   STS      TS 00 0.2         MM 02.2.95 11-21-2013 03:31:49

        strPrint = "I " & Mid$(strInstData, 4, 18) & " " & Mid$(strInstData, 22, 8) & " " & _
                            Mid$(strInstData, 52, 10) & " " & Mid$(strInstData, 70, 4) & Mid$(strInstData, 1, 3) & " " & _
                            Mid$(strInstData, 67, 3) & " " & Mid$(strInstData, 30, 22) & _
                            Mid$(strInstData, 75, 6) & Mid$(strInstData, 82, 5) & "MM " & Mid$(strInstData, 90)

        If strPrint = "" Then
            Exit Sub
        End If

        Try
            PrintLine(F1, strPrint)

        Catch ex As Exception
            ErrMsg = "Unable to write to Tra file!"
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Print the J record
    ''' </summary>
    ''' <param name="F1">File to write to</param>
    ''' <param name="strJobDesc">Jon descritpor</param>
    ''' <param name="ErrMsg">Error message</param>
    ''' <remarks></remarks>
    Public Sub PrintJRec(ByVal F1 As Integer, _
                         ByVal strJobDesc As String, _
                         ByRef ErrMsg As String)
        ' The J line is "J ", the 38-character descriptor, a space, "CALIBRATE ", then three
        ' two-digit version parts with dots. If every part has its expected width, the date falls
        ' in columns 61-70, the time in 72-79 and the time zone in 80. These are the columns
        ' ChkTravFile checks on J records.
        Dim strRec As String = ""

        If File.Exists(TraFileName) Then
            If File.GetAttributes(TraFileName) = FileAttributes.ReadOnly Then
                ErrMsg = "Tra file is read-only!"
                Exit Sub
            End If
        End If
        'Calibrate 8.11a - Calibrated ATS
        strRec = "J " & Fmt3(strJobDesc, 38) & " " & "CALIBRATE " & Fmt(My.Application.Info.Version.Major, "00") & "." & _
                            Fmt(My.Application.Info.Version.Minor, "00") & "." & Fmt(gblRevision, "00") & _
                            " " & Today.ToString("MM-dd-yyyy") & " " & Now.ToString("HH:mm:ss") & tzCode()

        Try
            PrintLine(F1, strRec)
        Catch
            ErrMsg = "Unable to write to Tra file!"
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Print an N record
    ''' </summary>
    ''' <param name="F1">File to write to</param>
    ''' <param name="strNote">Comments</param>
    ''' <param name="ErrMsg">Error message</param>
    ''' <remarks></remarks>
    Public Sub PrintNRec(ByVal F1 As Integer, _
                         ByVal strNote As String, _
                         ByRef ErrMsg As String)

        strNote = "N " & strNote
        Try
            PrintLine(F1, strNote)
        Catch
            ErrMsg = "Unable to write to Tra file!"
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Print a P record
    ''' </summary>
    ''' <param name="F1">File to write to</param>
    ''' <param name="ErrMsg">Error message</param>
    ''' <remarks></remarks>
    Public Sub PrintPRec(ByVal F1 As Integer, _
                         ByVal strPartyChiefName As String, _
                         ByVal strAgency As String, _
                         ByVal strState As String, _
                         ByVal strOC As String, _
                         ByRef ErrMsg As String)

        Try
            ' The name must fit columns 7-41 before the agency at 42. The agency runs to 58 and
            ' the state takes 59-60.
            Print(F1, "P")
            Print(F1, TAB(7), strPartyChiefName)
            Print(F1, TAB(42), strAgency)
            Print(F1, TAB(59), strState)
            Print(F1, TAB(62), strOC)
            PrintLine(F1, "")
        Catch
            ErrMsg = "Unable to write to Tra file!"
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Print a T record
    ''' </summary>
    ''' <param name="F1">File to write to</param>
    ''' <param name="intOPt">First point number</param>
    ''' <param name="strText">Comments</param>
    ''' <param name="Errmsg">Error message</param>
    ''' <remarks></remarks>
    Public Sub PrintTRec(ByVal F1 As Integer, _
                         ByVal intOPt As Integer, _
                         ByVal strText As String, _
                         ByRef Errmsg As String)

        Try
            Print(F1, "T")
            Print(F1, Format$(intOPt, "0000"))
            ' The free text starts at column 7, after the four-digit point number.
            PrintLine(F1, TAB(7), strText)
        Catch
            Errmsg = "Unable to write to Tra file!"
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Print the U record
    ''' </summary>
    ''' <param name="F1">file to write to</param>
    ''' <param name="strDUnits">Line 1: Distance units</param>
    ''' <param name="strProjZone">Line 2: Projection zone</param>
    ''' <param name="strHDatum">Line 3: Horizontal datum</param>
    ''' <param name="strVDatum">Line 4: Vertical datum</param>
    ''' <param name="strTUnits">Line 5: Temperature units</param>
    ''' <param name="strPUnits">Line 6: Pressure units</param>
    ''' <param name="strWindSpUnits">Line 7: Wind speed units</param>
    ''' <param name="ErrMsg">Error message</param>
    ''' <remarks></remarks>
    Public Sub PrintURec(ByVal F1 As Integer, _
                         ByVal strDUnits As String, _
                         ByVal strProjZone As String, _
                         ByVal strHDatum As String, _
                         ByVal strVDatum As String, _
                         ByVal strTUnits As String, _
                         ByVal strPUnits As String, _
                         ByVal strWindSpUnits As String, _
                         ByRef ErrMsg As String)
        Dim strU As String = ""

        ' The globals are set before the write, so they hold the new units even when writing
        ' fails.
        gblPressUnits = strPUnits
        gblTempUnits = strTUnits
        gblWindUnits = strWindSpUnits

        'Vertical datum code
        gblVertDatum = strVDatum

        gblWindUnits = strWindSpUnits

        'Distance units
        gblDistUnits = strDUnits

        'Project zone
        gblZone1 = strProjZone

        'Horizontal datum
        gblHorzDatum = strHDatum

        ' With each Fmt3 width and the single spaces, the fields fall at columns 7-12, 14-17,
        ' 19-24, 26-31, 33, 35-36 and 38-40. ReadTravFile takes back exactly these positions,
        ' provided Fmt3 returns exactly the width it is given.
        strU = "U     " & Fmt3(strDUnits, 6) & " " & Fmt3(strProjZone, 4) & " " & Fmt3(strHDatum, 6) & " " & _
                Fmt3(strVDatum, 6) & " " & Fmt3(strTUnits, 1) & " " & Fmt3(strPUnits, 2) & " " & Fmt3(strWindSpUnits, 3)

        Try
            PrintLine(F1, strU)
        Catch
            ErrMsg = "Unable to write to Tra file!"
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Print a W record
    ''' </summary>
    ''' <param name="F1">File to write to</param>
    ''' <param name="strProblem">Problem code</param>
    ''' <param name="strTemp">Temperature</param>
    ''' <param name="strTUnits">Temperature units</param>
    ''' <param name="strPress">Pressure</param>
    ''' <param name="strPressUnits">Pressuer units</param>
    ''' <param name="strHumid">Relative humidity</param>
    ''' <param name="strWind">Wind speed</param>
    ''' <param name="strWindUnits">Wind speed units</param>
    ''' <param name="strCloud">Cloud cover amount</param>
    ''' <param name="strVis">Visibility</param>
    ''' <param name="intOpt">Occupied point</param>
    ''' <param name="strWC">JSI where weather code is stored</param>
    ''' <param name="intJSI">JSI where observed data are stored</param>
    ''' <param name="dtObs">Date and time of observation</param>
    ''' <param name="ErrMsg">Error message</param>
    ''' <remarks></remarks>
    Public Sub PrintWRec(ByVal F1 As Integer, _
                         ByVal strProblem As String, _
                         ByVal strTemp As String, _
                         ByVal strTUnits As String, _
                         ByVal strPress As String, _
                         ByVal strPressUnits As String, _
                         ByVal strHumid As String, _
                         ByVal strWind As String, _
                         ByVal strWindUnits As String, _
                         ByVal strCloud As String, _
                         ByVal strVis As String, _
                         ByVal intOpt As Short, _
                         ByVal strWC As String, _
                         ByVal intJSI As Short, _
                         ByVal dtObs As Date, _
                         ByRef ErrMsg As String)

        Dim blnDst As Boolean
        Dim strObsDate As String = ""
        Dim strObsTime As String = ""
        Dim strTZAbbr As String = ""

        Dim strTZCcode As String = ""

        strObsDate = Format(dtObs, "MM-dd-yyyy")
        strObsTime = Format(dtObs, "HH:mm:ss")

        ' As in PrintHRec, a GetTZ error does not stop this record from being written.
        GetTZ(gblCountry, gblState, gblCounty, dtObs, strTZCcode, strTZAbbr, blnDst, ErrMsg)

        Try
            ' ReadTravFile takes the temperature unit from column 10, pressure units from 18-19
            ' and wind units from 30-32, so these TAB positions must stay put.
            Print(F1, "W")
            Print(F1, TAB(3), strProblem)
            Print(F1, TAB(5), strTemp)
            Print(F1, TAB(10), strTUnits)
            Print(F1, TAB(12), strPress)
            Print(F1, TAB(18), strPressUnits)
            Print(F1, TAB(21), strHumid)
            ' The literal H follows the humidity. CC and V are written only when a cloud or
            ' visibility value is given, so blank inputs leave those columns blank.
            Print(F1, TAB(24), "H")
            Print(F1, TAB(26), strWind)
            Print(F1, TAB(30), strWindUnits)
            Print(F1, TAB(34), strCloud)
            If strCloud <> "" Then Print(F1, TAB(37), "CC")
            Print(F1, TAB(40), strVis)
            If strVis <> "" Then Print(F1, TAB(43), "V")
            Print(F1, TAB(45), Fmt(intOpt, "0000"))
            Print(F1, TAB(50), strWC)
            Print(F1, TAB(56), Format$(intJSI, "000"))
            Print(F1, TAB(61), strObsDate)
            Print(F1, TAB(72), strObsTime)
            Print(F1, TAB(80), strTZCcode)


            PrintLine(F1, "")
        Catch
            ErrMsg = "Unable to write to Tra file!"
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Print a Z record
    ''' </summary>
    ''' <param name="F1">File to be written to</param>
    ''' <param name="intOpt">Occupied point number</param>
    ''' <param name="intFpt">Foresight point number</param>
    ''' <param name="ZDMS">Zenith angle, in DMS</param>
    ''' <param name="ZSetNum">Set number</param>
    ''' <param name="Spread">Spread of angles</param>
    ''' <param name="sngInstHt">Height of instrument</param>
    ''' <param name="sngTargetHt">Height of target</param>
    ''' <param name="strObs">Observer's initials</param>
    ''' <param name="intInstJSI">JSI where the instrument data are stored</param>
    ''' <param name="strWC">JSI where the weather code is stored</param>
    ''' <param name="intTargetJSI">JSI where the target data are stored</param>
    ''' <param name="ErrMsg">Error message</param>
    ''' <remarks></remarks>
    Public Sub PrintZRec(ByVal F1 As Integer, _
                         ByVal intOpt As Short, _
                         ByVal intFpt As Short, _
                         ByVal ZDMS As String, _
                         ByVal ZSetNum As Short, _
                         ByVal Spread As Short, _
                         ByVal sngInstHt As Single, _
                         ByVal sngTargetHt As Single, _
                         ByVal strObs As String, _
                         ByVal intInstJSI As Integer, _
                         ByVal strWC As String, _
                         ByVal intTargetJSI As Integer, _
                         ByRef ErrMsg As String)

        Dim strKA As String = ""
        ' Date, time and time zone come from the moment of writing, not from the observation.
        ' GetNextSetNum matches Z records by this date.
        Dim dtNow As Date = Now()
        Dim strMDY As String = ""
        Dim strhms As String = ""
        Dim strTZAbbr As String = ""
        Dim strTZCode As String = ""

        Dim blnDst As Boolean

        strMDY = Format(dtNow, "MM-dd-yyyy")

        strhms = Format(dtNow, "HH:mm:ss")

        GetTZ(gblCountry, gblState, gblCounty, dtNow, strTZCode, strTZAbbr, blnDst, ErrMsg)

        Try
            Print(F1, "Z")
            Print(F1, Format$(intOpt, "0000"))
            Print(F1, Format$(intFpt, "0000"))
            Print(F1, TAB(11), ZDMS)
            ' Columns 23-24 hold the set number that GetNextSetNum reads for Z records.
            Print(F1, TAB(23), Fmt(ZSetNum, "#0"))
            Print(F1, TAB(26), Fmt(Spread, "#0"))
            Print(F1, TAB(28), Fmt(sngInstHt, "#0.0000"))
            Print(F1, TAB(35), Fmt(sngTargetHt, "#0.0000"))
            Print(F1, TAB(42), strObs)
            Print(F1, TAB(46), intInstJSI.ToString)
            Print(F1, TAB(50), Trim$(strWC))
            Print(F1, TAB(56), intTargetJSI.ToString)
            Print(F1, TAB(61), strMDY)
            Print(F1, TAB(72), strhms)
            ' The time ends at column 79, so the time zone code lands in column 80.
            PrintLine(F1, strTZCode)

        Catch
            ErrMsg = "Unable to write to Tra file!"
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' If a Tra file exists, load it into a string array and check if the job record and the units
    ''' record exist
    ''' </summary>
    ''' <param name="ErrMsg">Error message, if any</param>
    ''' <param name="strJobRec">If the Tra file exists, the first record, which is a job record, 
    ''' is returned by this string parameter</param>
    ''' <remarks>Calibrate will exit if this procedure produces an error message</remarks>
    Public Sub ReadTravFile(ByRef ErrMsg As String, _
                            ByRef strJobRec As String)

        Dim intLines As Integer
        Dim arrTraFile(0) As String
        Dim strFileID As String = ""

        If Not File.Exists(TraFileName) Then
            ErrMsg = "File " & TraFileName & " not found."
            Exit Sub
        End If

        'Load the tra file into an array
        FTA(TraFileName, arrTraFile, strFileID, ErrMsg, False)

        'Check if the first record is a Job record
        'Check if the Tra file has a units record
        For intLines = LBound(arrTraFile) To UBound(arrTraFile)
            ' Lines are scanned in order, and later records overwrite earlier ones. gblObs ends as
            ' the initials of the last D record, strJobRec as the last J line, and the unit
            ' globals as the last U record. Lines with any other letter are ignored.
            Select Case Left(arrTraFile(intLines), 1)
                Case "D"
                    gblObs = Mid$(arrTraFile(intLines), 42, 3)
                Case "I"

                Case "J"
                    strJobRec = arrTraFile(intLines)
                Case "U"
                    blnUnits = True

                    'Distance units - subroutine that is called depends upon distance units. Some
                    'older Tra files do not have the units stats. If these are blank, then the USer
                    'is asked for these stats and the value is stored in gblDistUnits, etc.
                    gblDistUnits = Mid$(arrTraFile(intLines), 7, 6)

                    'Projection zone
                    gblZone1 = Mid$(arrTraFile(intLines), 14, 4)

                    'Horizontal datum
                    gblHorzDatum = Mid$(arrTraFile(intLines), 19, 6)

                    'Vertical datum code
                    gblVertDatum = Mid$(arrTraFile(intLines), 26, 6)

                    'Temp code
                    gblTempUnits = Mid$(arrTraFile(intLines), 33, 1)

                    'Pressure units
                    gblPressUnits = Mid$(arrTraFile(intLines), 35, 2)

                    'Wind speed units
                    gblWindUnits = Mid$(arrTraFile(intLines), 38, 3)

                ' A W line fills only those units that are still an empty string when it is
                ' reached. A W line that comes before the U line may set a unit that the U line
                ' then replaces. Only the listed codes are taken; any other text leaves the global
                ' empty.
                Case "W"
                    blnWeather = True

                    'Unit detials can be read off the W record, but only where the units
                    'have not already been set from the U record
                    If gblTempUnits = "" Then

                        'Temperature units
                        If Mid$(arrTraFile(intLines), 10, 1) = "C" Then gblTempUnits = "C"
                        If Mid$(arrTraFile(intLines), 10, 1) = "F" Then gblTempUnits = "F"
                    End If


                    If gblPressUnits = "" Then

                        'Pressure units
                        If Mid$(arrTraFile(intLines), 18, 2) = "MB" Then gblPressUnits = "MB"
                        If Mid$(arrTraFile(intLines), 18, 2) = "IN" Then gblPressUnits = "IN"
                        If Mid$(arrTraFile(intLines), 18, 2) = "MM" Then gblPressUnits = "MM"

                    End If

                    If gblWindUnits = "" Then

                        'Wind speed units
                        If Mid$(arrTraFile(intLines), 30, 3) = "KPH" Then gblWindUnits = "KPH"
                        If Mid$(arrTraFile(intLines), 30, 3) = "MPH" Then gblWindUnits = "MPH"

                    End If


            End Select

        Next

    End Sub

    ''' <summary>
    ''' Find all of the distances and angles that define the connections in the Tra file
    ''' </summary>
    ''' <param name="strFName">Tra file of interest</param>
    ''' <param name="arrConn">Traverse connections of input file</param>
    ''' <param name="Errmsg">Error message</param>
    ''' <remarks></remarks>
    Public Sub GetTravConn(ByRef strFName As String, _
                           ByRef arrConn() As String, _
                           ByRef ErrMsg As String)
        Dim arrTraFile() As String, intLines As Integer
        Dim i As Integer
        Dim strFileID As String = ""

        ReDim arrTraFile(0)

        'Load the tra file into an array
        FTA(strFName, arrTraFile, strFileID, ErrMsg, False)

        If ErrMsg <> "" Then
            Exit Sub
        End If

        ' Each A or D record adds one entry, so a connection observed several times appears
        ' several times. If there are none, arrConn is left exactly as passed in.
        For intLines = LBound(arrTraFile) To UBound(arrTraFile)
            If Left$(arrTraFile(intLines), 1) = "A" Or Left$(arrTraFile(intLines), 1) = "D" Then
                ReDim Preserve arrConn(i)
                ' The key is the record letter followed by the lower point number, so both
                ' directions of a line give the same text. For example, "D00120007" becomes
                ' "D00070012". Points are compared by value but copied as text, which relies on
                ' the four-digit zero padding.
                If Val(Mid$(arrTraFile(intLines), 2, 4)) < Val(Mid$(arrTraFile(intLines), 6, 4)) Then
                    arrConn(i) = Left$(arrTraFile(intLines), 9)
                Else
                    arrConn(i) = Left$(arrTraFile(intLines), 1) & Mid$(arrTraFile(intLines), 6, 4) & _
                                    Mid$(arrTraFile(intLines), 2, 4)
                End If
                i += 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Return the slope, horizontal, and mean horizontal distances as specified by the input point numbers
    ''' and the distance type.
    ''' </summary>
    ''' <param name="arrTraFile">Traverse file</param>
    ''' <param name="intJSI">JSI where the TS data are stored</param>
    ''' <param name="intFromPt">One of the distances returned by this procedure is between "intFromPt" 
    ''' and "IntToPt"</param>
    ''' <param name="intToPt">One of the distances returned by this procedure is between "intFromPt" 
    ''' and "IntToPt"</param>
    ''' <param name="strDType">Distance type</param>
    ''' <param name="dblSlopeM">Slope distance, in meters(if metric values entered) or feet (if USSF values entered)</param>
    ''' <param name="dblHorzM">Horizontal distance, in meters(if metric values entered) or feet (if USSF values entered)</param>
    ''' <param name="dblMeanHorizM">Mean horizontal distance, in meters (if metric values entered) or feet (if USSF values entered)</param>
    ''' <param name="ErrMsg">Error message, if any</param>
    ''' <remarks>
    ''' PreCondition: The procedure FArrayToTypes has been called.
    '''  
    ''' </remarks>
    Public Sub GetDistance(ByRef arrTraFile() As String, _
                           ByVal intJSI As Integer, _
                           ByVal intFromPt As Short, _
                           ByVal intToPt As Short, _
                           ByVal strDType As String, _
                           ByRef dblSlopeM As Double, _
                           ByRef dblHorzM As Double, _
                           ByRef dblMeanHorizM As Double, _
                           ByRef ErrMsg As String)

        Dim intLines As Short
        Dim dblRMS As Double
        Dim intK As Short
        Dim intL As Integer
        Dim strDist(0) As String

        ' The loop variable is Short, so the array can have at most 32767 lines. CShort raises an
        ' overflow beyond that.
        For intLines = CShort(LBound(arrTraFile)) To CShort(UBound(arrTraFile))
            If Left(arrTraFile(intLines), 1) = "D" And Mid$(arrTraFile(intLines), 40, 1) = strDType Then
                ' A zero intJSI accepts any instrument in columns 46-48.
                If Val(Mid$(arrTraFile(intLines), 46, 3)) = intJSI Or intJSI = 0 Then
                    ' Both directions between the two points count as the same distance.
                    If Val(Mid$(arrTraFile(intLines), 2, 4)) = intFromPt And Val(Mid$(arrTraFile(intLines), 6, 4)) = intToPt Then
                        ' The slope and horizontal outputs are overwritten on each match, so they
                        ' end with the last matching record in the file. strDist collects the
                        ' horizontal distance of every match for the mean.
                        dblSlopeM = Val(Mid$(arrTraFile(intLines), 11, 9))
                        dblHorzM = Val(Mid$(arrTraFile(intLines), 20, 9))
                        strDist(intK) = Trim$(Mid$(arrTraFile(intLines), 20, 9))
                        intK += 1S
                        ' strDist always keeps one empty slot at the end. Two matches fill
                        ' strDist(0) and strDist(1) and leave strDist(2) empty.
                        ReDim Preserve strDist(intK)
                    ElseIf Val(Mid$(arrTraFile(intLines), 2, 4)) = intToPt And Val(Mid$(arrTraFile(intLines), 6, 4)) = intFromPt Then
                        dblSlopeM = Val(Mid$(arrTraFile(intLines), 11, 9))
                        dblHorzM = Val(Mid$(arrTraFile(intLines), 20, 9))
                        strDist(intK) = Trim$(Mid$(arrTraFile(intLines), 20, 9))
                        intK += 1S
                        ReDim Preserve strDist(intK)
                    End If
                End If
            End If
        Next

        ' This also fires when the first match has a blank horizontal distance field.
        If strDist(0) = "" Then
            ErrMsg = "Distance not found!"
            Exit Sub
        End If

        MnStdDev(strDist, 0.01, dblMeanHorizM, dblRMS, intL, ErrMsg)
    End Sub

    ''' <summary>
    ''' Find the connections that have been completed
    ''' </summary>
    ''' <param name="strCompleted">Completed connections, along with the slope distance and the JSI (return value)</param>
    ''' <param name="ErrMsg">Error message, if any</param>
    ''' <remarks></remarks>
    Public Sub GetCompleted(ByRef strCompleted As String, _
                            ByRef ErrMsg As String)

        'The procedure cycles through the tra file and adds every D record to strCompleted.
        Dim i As Integer
        Dim TraArray(0) As String
        Dim strMsg As String = ""

        'Load the traverse file into the string array
        FTA(TraFileName, TraArray, strMsg, ErrMsg, False)

        If ErrMsg <> "" Then
            Exit Sub
        End If

        ' strCompleted is replaced, not appended to, and a load error leaves it as passed in. The
        ' DISTANCE column shows the slope distance from columns 11-19.
        strCompleted = "DATE        FROM  TO     DISTANCE   JSI" & vbCrLf

        For i = LBound(TraArray) To UBound(TraArray)

            'The first character on any line in the scanned file should be "D"
            If Left$(TraArray(i), 1) = "D" Then

                'Date of observation, occupied point, foresight point, distance, and JSI
                strCompleted &= Mid$(TraArray(i), 61, 10) & "  " & Mid$(TraArray(i), 2, 4) & "  " & Mid$(TraArray(i), 6, 4) & _
                                    "  " & Mid$(TraArray(i), 11, 9) & "  " & Mid$(TraArray(i), 46, 3) & vbCrLf


            End If

        Next

    End Sub

    ''' <summary>
    ''' Check a Tra file for errors
    ''' </summary>
    ''' <param name="arrFile">Lines of the Tra file</param>
    ''' <param name="strRptFile">Report of the errors found in the Tra file</param>
    ''' <param name="intErrors">Number of errors in Tra file</param>
    ''' <param name="ErrMsg">Error message, if any</param>
    ''' <remarks></remarks>
    Public Sub ChkTravFile(ByRef arrFile As String(), _
                           ByRef strRptFile As String, _
                           ByRef intErrors As Integer, _
                           ByRef ErrMsg As String)
        Dim intLines As Integer
        Dim strLineIn As String
        Dim strDates As String

        Dim intD As Integer
        Dim intH As Integer
        Dim intJ As Integer
        Dim intP As Integer
        Dim intU As Integer
        Dim intW As Integer

        Dim arrStr() As String

        Dim arrPrismRecs(0) As String
        Dim arrTSRecs(0) As String

        Dim intTS As Integer
        Dim intPrism As Integer

        Dim strCode As String = ""
        Dim strPrev As String = ""

        ' Returns at once when ErrMsg already holds text, so callers must clear it before the
        ' call. strRptFile is appended to, never cleared.
        If ErrMsg <> "" Then
            Exit Sub
        End If

        'Examine every line in the string.
        For intLines = LBound(arrFile) To UBound(arrFile)

            strLineIn = arrFile(intLines)

            'Process each record type. For each record type, run the Select Case If Then once.
            Select Case Left$(strLineIn, 1)

                Case "D"


                    'Count the number of 'D' records.
                    intD += 1

                    'Check the occupied point number. Find the length of the string after all spaces have been removed. If this
                    'length is 0, a space was probably keyed. If this is not zero, but the value of the string is 0, then
                    'the user most likely keyed a 0 as the point number.

                    'Three possibilities: the user left blank, keyed a space, or keyed a 0.
                    If Trim$(Mid$(strLineIn, 2, 4)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 2-5 - Occupied point number missing" & vbCrLf
                    ElseIf Val(Mid$(strLineIn, 2, 4)) = 0 Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 2-5 - Occupied point number zero" & vbCrLf
                    End If

                    If Trim$(Mid$(strLineIn, 6, 4)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 6-9 - Forsight point number missing" & vbCrLf
                    ElseIf Val(Mid$(strLineIn, 6, 4)) = 0 Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 6-9 - Forsight point number zero" & vbCrLf
                    End If

                    'Check the slope distance. The procedure FArrayToTYpes has already checked the data type and in the case of NaN (i.e. the
                    'distance is blank) it has been set to 0.
                    If Trim$(Mid$(strLineIn, 11, 9)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 11-19 - Slope distance missing" & vbCrLf
                    ElseIf Val(Trim$(Mid$(strLineIn, 11, 9))) = 0 Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 11-19 - Slope distance zero" & vbCrLf
                    End If

                    'Check the distance type. Is it a valid distance type? If the field is blank, then the section for " " in the select  
                    'case will find no match and will fall into the "Case Else" selection.
                    Select Case Mid$(strLineIn, 40, 1)

                        ' Mid$ returns "" for a line shorter than 40 characters. A truncated D
                        ' record is therefore reported as missing its type rather than having an
                        ' invalid one.
                        Case " ", ""
                            strRptFile &= "Line " & (intLines + 1).ToString & " Col 40 - Distance type missing" & vbCrLf

                            'Distance code is accepted.
                        Case "U"

                        Case "C"

                        Case "E", "H"

                        Case "G"

                        Case "R"

                        Case "T"

                        Case Else
                            strRptFile &= "Line " & (intLines + 1).ToString & " Col 40 - Invalid distance type" & vbCrLf

                    End Select

                    'Check for observer initials
                    If Trim$(Mid$(strLineIn, 42, 3)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 42-44 - Observer initials missing" & vbCrLf
                    End If

                    'Check the JSI of the instrument
                    If Trim$(Mid$(strLineIn, 46, 3)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 46-48 - TS JSI missing" & vbCrLf
                    End If

                    'Check the JSI of the target
                    If Trim$(Mid$(strLineIn, 56, 3)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 56-58 - Reflector JSI missing" & vbCrLf
                    End If

                    ' Columns 61-70 hold MM-dd-yyyy; this rebuilds them as yyyyMMdd for
                    ' isValidDate, so "MM-DD-YYYY" becomes "YYYYMMDD".
                    strDates = Mid$(strLineIn, 67, 4) & Mid$(strLineIn, 61, 2) & Mid$(strLineIn, 64, 2)


                    'A blank date is considered invalid. Invalid date causes the date test to fail, 
                    'and then the entire traverse is rejected.
                    If Not isValidDate(strDates) Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 61-70 - Invalid date" & vbCrLf
                    End If

                    'Check the observation time
                    If Not isValidTime(Mid$(strLineIn, 72, 8), "HH:MM:SS") Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 72-79 - Invalid time" & vbCrLf
                    End If

                    'Check the time zone code
                    If Trim$(Mid$(strLineIn, 80, 1)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 80 - Time zone missing" & vbCrLf
                    End If

                Case "H"
                    intH += 1

                    'Check the occupied point number. Find the length of the string after all spaces have been removed. If this
                    'length is 0, a space was probably keyed. If this is not zero, but the value of the string is 0, then
                    'the user most likely keyed a 0 as the point number.

                    'Three possibilities: the user left blank, keyed a space, or keyed a 0.
                    If Trim$(Mid$(strLineIn, 2, 4)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 2-5 - Occupied point number missing" & vbCrLf
                    ElseIf Val(Mid$(strLineIn, 2, 4)) = 0 Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 2-5 - Occupied point number zero" & vbCrLf
                    End If

                    If Trim$(Mid$(strLineIn, 6, 4)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 6-9 - Forsight point number missing" & vbCrLf
                    ElseIf Val(Mid$(strLineIn, 6, 4)) = 0 Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 6-9 - Forsight point number zero" & vbCrLf
                    End If

                    'Check the height of the TS
                    If Trim$(Mid$(strLineIn, 28, 7)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 28-34 - Height of TS missing" & vbCrLf
                    ElseIf Val(Mid$(strLineIn, 28, 7)) = 0 Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 28-34 - Height of TS zero" & vbCrLf
                    End If


                    'Check the target height
                    If Trim$(Mid$(strLineIn, 35, 7)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 35-41 - Height of reflector missing" & vbCrLf
                    ElseIf Val(Mid$(strLineIn, 35, 7)) = 0 Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 35-41 - Height of reflector zero" & vbCrLf
                    End If

                    If Trim$(Mid$(strLineIn, 42, 3)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 42-44 - Observer initials missing" & vbCrLf
                    End If

                    'Check the JSI of the instrument
                    If Trim$(Mid$(strLineIn, 46, 3)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 46-48 - TS JSI missing" & vbCrLf
                    End If

                    'Check the JSI of the target
                    If Trim$(Mid$(strLineIn, 56, 3)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 56-58 - Reflector JSI missing" & vbCrLf
                    End If

                    strDates = Mid$(strLineIn, 67, 4) & Mid$(strLineIn, 61, 2) & Mid$(strLineIn, 64, 2)

                    'A blank date is considered invalid. Invalid date causes the date test to fail, 
                    'and then the entire traverse is rejected.
                    If Not isValidDate(strDates) Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 61-70 - Invalid date" & vbCrLf
                    End If

                    If Not isValidTime(Mid$(strLineIn, 72, 8), "HH:MM:SS") Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 72-79 - Invalid time" & vbCrLf
                    End If

                    'Check the time zone code
                    If Trim$(Mid$(strLineIn, 80, 1)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 80 - Time zone missing" & vbCrLf
                    End If

                Case "I"
                    If Mid$(strLineIn, 54, 13) = "TOTAL STATION" Then
                        ' Total station lines are kept whole for the duplicate test after the
                        ' loop.
                        ReDim Preserve arrTSRecs(intTS)
                        arrTSRecs(intTS) = strLineIn
                        intTS += 1

                        'Check the refractive index.

                        'Three possibilities: the user left blank, keyed a space, or keyed a 0.
                        If Trim$(Mid$(strLineIn, 98, 6)) = "" Then
                            strRptFile &= "Line " & (intLines + 1).ToString & " Col 98-103 - Refractive index missing" & vbCrLf
                        End If
                    End If

                    If Mid$(strLineIn, 54, 5) = "PRISM" Then
                        ReDim Preserve arrPrismRecs(intPrism)
                        arrPrismRecs(intPrism) = strLineIn
                        intPrism += 1
                    End If

                Case "J"
                    intJ += 1

                    strDates = Mid$(strLineIn, 67, 4) & Mid$(strLineIn, 61, 2) & Mid$(strLineIn, 64, 2)

                    'A blank date is considered invalid. Invalid date causes the date test to fail, 
                    'and then the entire traverse is rejected.
                    If Not isValidDate(strDates) Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 61-70 - Invalid date" & vbCrLf
                    End If

                    If Not isValidTime(Mid$(strLineIn, 72, 8), "HH:MM:SS") Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 72-79 - Invalid time" & vbCrLf
                    End If

                    'Check the time zone code
                    If Trim$(Mid$(strLineIn, 80, 1)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 80 - Time zone missing" & vbCrLf
                    End If

                Case "P"
                    'Count the number of P records
                    intP += 1

                Case "U"
                    'Count the number of U records
                    intU += 1

                Case "W"
                    intW += 1

                    'Check the temperature
                    If Trim$(Mid$(strLineIn, 5, 5)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 5-9 - Temperature missing" & vbCrLf
                    ElseIf Not IsValidTemp(Val(Mid$(strLineIn, 5, 5)), Mid$(strLineIn, 10, 1)) Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 5-9 - Invalid Temperature" & vbCrLf
                    End If

                    'Check the temperature unit
                    If Trim$(Mid$(strLineIn, 10, 1)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 10 - Temperature units missing" & vbCrLf
                    End If


                    'Check the pressure.
                    If Trim$(Mid$(strLineIn, 12, 6)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 12-17 - Pressure missing" & vbCrLf
                    ElseIf Not isValidPress(Val(Mid$(strLineIn, 12, 6)), Mid$(strLineIn, 18, 2)) Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 12-17 - Invalid pressure" & vbCrLf
                    End If

                    'Check the pressure units.
                    If Trim$(Mid$(strLineIn, 18, 2)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 18-19 - Pressure units missing" & vbCrLf
                    End If

                    'Check the relative humidity.
                    If Trim$(Mid$(strLineIn, 21, 3)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 21-23 - % humidity missing" & vbCrLf
                    ElseIf Not IsNumeric(Mid$(strLineIn, 21, 3)) OrElse Not isValidHumid(CDbl(Mid$(strLineIn, 21, 3))) Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 21-23 - Invalid humidity" & vbCrLf
                    End If


                    'Check the JSI of the weather instrument
                    If Trim$(Mid$(strLineIn, 56, 3)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 56-58 - JSI of weather inst misssing" & vbCrLf
                    End If

                    strDates = Mid$(strLineIn, 67, 4) & Mid$(strLineIn, 61, 2) & Mid$(strLineIn, 64, 2)


                    'A blank date is considered invalid. Invalid date causes the date test to fail, 
                    'and then the entire traverse is rejected.
                    If Not isValidDate(strDates) Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 61-70 - Invalid date" & vbCrLf
                    End If


                    If Not isValidTime(Mid$(strLineIn, 72, 8), "HH:MM:SS") Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 72-79 - Invalid time" & vbCrLf
                    End If

                    'Check the time zone code
                    If Trim$(Mid$(strLineIn, 80, 1)) = "" Then
                        strRptFile &= "Line " & (intLines + 1).ToString & " Col 80 - Time zone missing" & vbCrLf
                    End If

            End Select

        Next

        ' J, P and U records must each appear exactly once. The other record types only need to be
        ' present.
        If intJ = 0 Then
            'There ought to be just one Job record
            strRptFile &= "Job record missing" & vbCrLf
        ElseIf intJ > 1 Then
            strRptFile &= "Multiple Job records found" & vbCrLf
        End If

        If intP = 0 Then
            strRptFile &= "Party chief record missing" & vbCrLf
        ElseIf intP > 1 Then
            strRptFile &= "Multiple Party chief records found" & vbCrLf
        End If

        If intU = 0 Then
            strRptFile &= "Units record missing" & vbCrLf
        ElseIf intU > 1 Then
            strRptFile &= "Multple units records found" & vbCrLf
        End If

        'Warning message if total station information is not included in the tra file
        If intTS = 0 Then
            strRptFile &= "No Total Station records found" & vbCrLf
        End If

        'Warning message if reflector information is not included in the tra file
        If intPrism = 0 Then
            strRptFile &= "No Reflector records found" & vbCrLf
        End If

        If intH = 0 Then
            strRptFile &= "No height records found" & vbCrLf
        End If

        If intD = 0 Then
            strRptFile &= "No distance records found" & vbCrLf
        End If

        If intW = 0 Then
            strRptFile &= "No weather records found" & vbCrLf
        End If

        ' Sorting brings identical lines together, so only lines that match character for
        ' character count as duplicates. The loop stops at the first pair and gives one message
        ' however many there are. With no TS records arrTSRecs holds a single "", which the <> "" test
        ' keeps from matching.
        Array.Sort(arrTSRecs)

        For intLines = LBound(arrTSRecs) To UBound(arrTSRecs)
            If arrTSRecs(intLines) <> "" And arrTSRecs(intLines) = strPrev Then
                strRptFile &= "Duplicate TS records found" & vbCrLf
                Exit For
            Else
                strPrev = arrTSRecs(intLines)
            End If

        Next

        ' Warnings about missing records count toward intErrors just like field errors. An empty
        ' report leaves intErrors as passed in. Every report line ends in vbCrLf, so the split
        ' leaves one empty element after the last line.
        If InStr(strRptFile, vbCrLf) > 0 Then
            arrStr = Split(strRptFile, vbCrLf)
            intErrors = UBound(arrStr)
        End If

    End Sub
    ''' <summary>
    ''' Check if the input time string is valid for the input format. HH needs to be between 00 and 23
    ''' (00 and 12 for "HH:MM:SSA"), and MM and SS need to lie between 00 and 59.
    ''' </summary>
    ''' <param name="strTime">Input time string</param>
    ''' <param name="strTimeFormat">Time format: "HH:MM:SS", "HH:MM:SSA" or "HHMM"</param>
    ''' <returns>True if time is valid, false otherwise</returns>
    ''' <remarks></remarks>
    Public Function isValidTime(ByVal strTime As String, ByVal strTimeFormat As String) As Boolean
        Dim intHR As Integer
        Dim IntMn As Integer
        Dim intSc As Integer

        Select Case strTimeFormat
            Case "HH:MM:SS"
                intHR = CInt(Val(Left$(strTime, 2)))
                IntMn = CInt(Val(Mid$(strTime, 4, 2)))
                ' Seconds are taken from the right end, which is columns 7-8 of an 8-character
                ' "HH:mm:ss" string.
                intSc = CInt(Val(Right$(strTime, 2)))
                ' Val keeps a leading minus, so "-1" is caught by the lower bound.
                If intHR < 0 Or intHR > 23 Then
                    Return False
                ElseIf IntMn < 0 Or IntMn > 59 Then
                    Return False
                ElseIf intSc < 0 Or intSc > 59 Then
                    Return False
                End If

            Case "HH:MM:SSA"
                intHR = CInt(Val(Left$(strTime, 2)))
                IntMn = CInt(Val(Mid$(strTime, 4, 2)))
                ' The A or P suffix sits in the last character, so seconds are read from positions
                ' 7-8 instead. For example, "10:15:30P" gives 10, 15 and 30.
                intSc = CInt(Val(Mid$(strTime, 7, 2)))
                ' The 12-hour form accepts hours 00 through 12.
                If intHR < 0 Or intHR > 12 Then
                    Return False
                ElseIf IntMn < 0 Or IntMn > 59 Then
                    Return False
                ElseIf intSc < 0 Or intSc > 59 Then
                    Return False
                End If

                If Right$(strTime, 1) <> "A" And Right$(strTime, 1) <> "P" Then
                    Return False
                End If
            Case "HHMM"
                intHR = CInt(Val(Left$(strTime, 2)))
                ' There is no separator, so "0930" gives hour 9 and minute 30.
                IntMn = CInt(Val(Mid$(strTime, 3, 2)))
                If intHR < 0 Or intHR > 23 Then
                    Return False
                ElseIf IntMn < 0 Or IntMn > 59 Then
                    Return False
                End If

            ' Any other format string is rejected outright.
            Case Else
                Return False
        End Select

        Return True
    End Function

End Module
