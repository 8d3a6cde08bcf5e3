Option Explicit On

Imports System.Globalization
''' <summary>
''' General helpers: fixed-column formatting, strings and arrays, dates, time zones, validators,
''' lookups, unit conversions and geodesy (GRS 80, metres and radians).
''' </summary>
Partial Module modCalcs

#Region "Formatting"
    ''' <summary>
    ''' Format a value with a mask and pad it on the left to the width of the mask, so that the
    ''' record it goes into keeps its columns. A number, numeric text or a grid cell; Nothing or
    ''' blank gives blanks. The decimal point is "." whatever the culture.
    ''' </summary>
    Public Function Fmt(ByVal vValue As Object, ByVal strMask As String) As String
        Dim strOut As String
        Dim dblValue As Double

        If vValue Is Nothing OrElse IsDBNull(vValue) Then
            Return Space(Len(strMask))
        End If
        If TypeOf vValue Is String Then
            If Trim(vValue) = "" Then Return Space(Len(strMask))
            If Double.TryParse(Trim(vValue), NumberStyles.Float, CultureInfo.InvariantCulture, dblValue) _
                OrElse Double.TryParse(Trim(vValue), NumberStyles.Float, CultureInfo.CurrentCulture, dblValue) Then
                strOut = dblValue.ToString(strMask, CultureInfo.InvariantCulture)
            Else
                strOut = Trim(vValue)
            End If
        ElseIf TypeOf vValue Is IFormattable Then
            strOut = DirectCast(vValue, IFormattable).ToString(strMask, CultureInfo.InvariantCulture)
        Else
            strOut = vValue.ToString
        End If
        If Len(strOut) < Len(strMask) Then strOut = Space(Len(strMask) - Len(strOut)) & strOut
        Return strOut
    End Function

    ''' <summary>
    ''' Numeric text rounded to a number of decimals (blank stays blank).
    ''' </summary>
    Public Function Fmt2(ByVal strValue As String, ByVal intDecimals As Short) As String
        If Trim(strValue) = "" Then Return strValue
        If intDecimals <= 0 Then
            Return Val(strValue).ToString("0", CultureInfo.InvariantCulture)
        End If
        Return Val(strValue).ToString("0." & New String("0"c, intDecimals), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Text left-justified in a field of intWidth characters: padded with blanks or cut.
    ''' </summary>
    Public Function Fmt3(ByVal vText As Object, ByVal intWidth As Integer) As String
        Dim strText As String = ""
        If vText IsNot Nothing AndAlso Not IsDBNull(vText) Then strText = vText.ToString
        If Len(strText) >= intWidth Then Return Left(strText, intWidth)
        Return strText & Space(intWidth - Len(strText))
    End Function

    ''' <summary>
    ''' Same as Fmt (report columns).
    ''' </summary>
    Public Function Fmt4(ByVal vValue As Object, ByVal strMask As String) As String
        Return Fmt(vValue, strMask)
    End Function

    ''' <summary>
    ''' Text right-justified in a field of intWidth characters: padded on the left or cut.
    ''' </summary>
    Public Function Fmt5(ByVal vText As Object, ByVal intWidth As Integer) As String
        Dim strText As String = ""
        If vText IsNot Nothing AndAlso Not IsDBNull(vText) Then strText = vText.ToString
        If Len(strText) >= intWidth Then Return Left(strText, intWidth)
        Return Space(intWidth - Len(strText)) & strText
    End Function

    ''' <summary>
    ''' Number of digits after the decimal point of numeric text; trailing zeros count when
    ''' blnTrailZeros is True.
    ''' </summary>
    Public Function NumDec(ByVal strNum As String, ByVal blnTrailZeros As Boolean) As Short
        Dim intPos As Integer
        Dim strDec As String

        strNum = Trim(strNum)
        intPos = InStr(strNum, ".")
        If intPos = 0 Then Return 0
        strDec = Mid(strNum, intPos + 1)
        If Not blnTrailZeros Then strDec = strDec.TrimEnd("0"c)
        Return CShort(Len(strDec))
    End Function

    ''' <summary>
    ''' Null characters (unwritten parts of fixed-length fields) turned into blanks; the length
    ''' is kept so the columns stay.
    ''' </summary>
    Public Function RemNull(ByVal strText As String) As String
        If strText Is Nothing Then Return ""
        Return Replace(strText, Chr(0), " ")
    End Function
#End Region

#Region "Strings and arrays"
    ''' <summary>
    ''' Leading zeros removed ("0003" gives "3"); all zeros give "0".
    ''' </summary>
    Public Function RemLeadZeros(ByVal strText As String) As String
        If strText Is Nothing Then Return ""
        RemLeadZeros = strText.TrimStart("0"c)
        If RemLeadZeros = "" And strText <> "" Then RemLeadZeros = "0"
    End Function

    ''' <summary>
    ''' Removes blank entries and repeated entries (the first one stays) from arrText, keeping the
    ''' order unless blnSort. Returns True when at least one entry is left; otherwise arrText holds
    ''' one empty entry.
    ''' </summary>
    Public Function RemDupsAndBlanksInArray(ByRef arrText() As String, ByVal blnSort As Boolean, ByVal blnIgnoreCase As Boolean) As Boolean
        Dim lstKept As New List(Of String)
        Dim hsSeen As New HashSet(Of String)(If(blnIgnoreCase, StringComparer.OrdinalIgnoreCase, StringComparer.Ordinal))
        Dim strItem As String

        For Each strItem In arrText
            If Trim(strItem) <> "" AndAlso hsSeen.Add(strItem) Then lstKept.Add(strItem)
        Next
        If blnSort Then lstKept.Sort(StringComparer.Ordinal)
        If lstKept.Count = 0 Then
            ReDim arrText(0)
            arrText(0) = ""
            Return False
        End If
        arrText = lstKept.ToArray()
        Return True
    End Function

    ''' <summary>
    ''' Sorts the lines in place, ordinal, on the text from column intStartCol (1-based) to the end
    ''' of each line. Lines with equal keys keep their order.
    ''' </summary>
    Public Sub SortStringList(ByRef arrText() As String, ByVal intStartCol As Integer)
        If arrText Is Nothing Then Exit Sub
        arrText = arrText.OrderBy(Function(strLine) Mid(If(strLine, ""), intStartCol), StringComparer.Ordinal).ToArray()
    End Sub

    ''' <summary>
    ''' The first blank-separated word of the text.
    ''' </summary>
    Public Function FirstWord(ByVal strText As String) As String
        Dim intPos As Integer
        strText = Trim(strText)
        intPos = InStr(strText, " ")
        If intPos = 0 Then Return strText
        Return Left(strText, intPos - 1)
    End Function

    ''' <summary>
    ''' True when the text is not empty and every character is an upper-case letter A-Z.
    ''' </summary>
    Public Function IsAlpha(ByVal strText As String) As Boolean
        If strText = "" Then Return False
        For Each chrC As Char In strText
            If chrC < "A"c Or chrC > "Z"c Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Number of (non-overlapping) occurrences of strFind in strText.
    ''' </summary>
    Public Function StringCount(ByVal strText As String, ByVal strFind As String) As Integer
        Dim intPos As Integer = 1
        Dim intCount As Integer = 0
        If strText = "" Or strFind = "" Then Return 0
        Do
            intPos = InStr(intPos, strText, strFind, CompareMethod.Binary)
            If intPos = 0 Then Exit Do
            intCount += 1
            intPos += Len(strFind)
        Loop
        Return intCount
    End Function

    ''' <summary>
    ''' Number of occurrences of a character (or string) in strText.
    ''' </summary>
    Public Function CharacterCount(ByVal strText As String, ByVal strFind As String) As Integer
        Return StringCount(strText, strFind)
    End Function

    ''' <summary>
    ''' Reads the next intLen characters of an open file into strRec.
    ''' </summary>
    Public Sub GetFixedString(ByRef strRec As String, ByVal intLen As Integer, ByVal intFile As Integer)
        strRec = InputString(intFile, intLen)
    End Sub

    ''' <summary>
    ''' Reads characters of an open file into strRec up to the end of the line (LF) or of the file;
    ''' the LF is consumed and not returned, a CR before it is.
    ''' </summary>
    Public Sub GetVarString(ByRef strRec As String, ByVal intFile As Integer)
        Dim strChar As String
        strRec = ""
        Do Until EOF(intFile)
            strChar = InputString(intFile, 1)
            If strChar = vbLf Then Exit Do
            strRec &= strChar
        Loop
    End Sub
#End Region

#Region "Dates"
    ''' <summary>
    ''' "MM/dd/yyyy" to a date (any culture).
    ''' </summary>
    Public Function CnvDt(ByVal strDate As String) As Date
        Return Date.ParseExact(Trim(strDate), "MM/dd/yyyy", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' "yyyyMMdd" (or a bare year "yyyy": 1 January) to a date. Blank or invalid text gives the
    ''' empty date (Nothing) instead of an error.
    ''' </summary>
    Public Function CnvDt2(ByVal strDate As String) As Date
        Dim dtOut As Date
        Date.TryParseExact(Trim(strDate), New String() {"yyyyMMdd", "yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, dtOut)
        Return dtOut
    End Function

    ''' <summary>
    ''' True for a real calendar date written "yyyyMMdd", or a bare four-digit year.
    ''' </summary>
    Public Function isValidDate(ByVal strDate As String) As Boolean
        Dim dtOut As Date
        Return Date.TryParseExact(Trim(strDate), New String() {"yyyyMMdd", "yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, dtOut)
    End Function

    ''' <summary>
    ''' A day count (days since 30 December 1899, the fraction being the time of day, as loggers
    ''' and spreadsheets write it) to a date, keeping the time.
    ''' </summary>
    Public Function DaysToDate(ByVal dblDays As Double) As Date
        Return Date.FromOADate(dblDays)
    End Function
#End Region

#Region "Time zones"
    ''' <summary>
    ''' The time zone in force at a location on a date (local time): strTZCode is the military
    ''' letter of the UTC offset (Z for UTC, A-M east, N-Y west; R is UTC-5), strTZName its short
    ''' name, blnDst True when daylight-saving time applies. The location is looked up in
    ''' TimeZone.dat (SupportFilePath), one line per region: country;state;county;UTC offset in
    ''' hours;Y when the North American daylight-saving rule applies;standard name;daylight name;
    ''' a line with the county wins over the state's line with a blank county. An unknown location
    ''' sets ErrMsg and leaves the code blank.
    ''' </summary>
    Public Sub GetTZ(ByVal strCountry As String, ByVal strState As String, ByVal strCounty As String,
                     ByVal dtLocal As Date, ByRef strTZCode As String, ByRef strTZName As String,
                     ByRef blnDst As Boolean, ByRef ErrMsg As String)
        Dim arrLines(0) As String
        Dim arrFld() As String
        Dim strInfo As String = ""
        Dim strFound As String = ""
        Dim dblOffset As Double
        Dim i As Integer

        On Error GoTo errHandler
        ErrMsg = ""
        strTZCode = ""
        strTZName = ""
        blnDst = False
        strCountry = UCase(Trim(RemNull(strCountry)))
        strState = UCase(Trim(RemNull(strState)))
        strCounty = UCase(Trim(RemNull(strCounty)))

        If SupportFilePath = "" Then SupportFilePath = My.Application.Info.DirectoryPath & "\"
        FTA(SupportFilePath & "TimeZone.dat", arrLines, strInfo, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub

        For i = LBound(arrLines) To UBound(arrLines)
            arrFld = Split(arrLines(i), ";")
            If UBound(arrFld) >= 6 AndAlso arrFld(0) = strCountry AndAlso arrFld(1) = strState Then
                If arrFld(2) = strCounty Then
                    strFound = arrLines(i)
                    Exit For
                End If
                If arrFld(2) = "" Then strFound = arrLines(i)
            End If
        Next i
        If strFound = "" Then
            ErrMsg = "Time zone not found for " & strCountry & " " & strState & " " & strCounty & "!"
            Exit Sub
        End If

        arrFld = Split(strFound, ";")
        dblOffset = Val(arrFld(3))
        If arrFld(4) = "Y" Then blnDst = IsNorthAmericanDst(dtLocal)
        If blnDst Then
            dblOffset += 1
            strTZName = arrFld(6)
        Else
            strTZName = arrFld(5)
        End If
        strTZCode = MilitaryZone(dblOffset)
        Exit Sub
errHandler:
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, strCountry & " " & strState & " " & strCounty, "modCalcs", "GetTZ")
    End Sub

    ''' <summary>
    ''' The military letter of this machine's UTC offset now.
    ''' </summary>
    Public Function tzCode() As String
        Return MilitaryZone(TimeZoneInfo.Local.GetUtcOffset(Now).TotalHours)
    End Function

    ''' <summary>
    ''' Letter of a UTC offset in hours: Z 0, A-I +1..+9, K-M +10..+12, N-Y -1..-12. A
    ''' half-hour offset takes the letter of its whole hours.
    ''' </summary>
    Private Function MilitaryZone(ByVal dblHours As Double) As String
        Dim intH As Integer = CInt(Math.Max(-12, Math.Min(12, Fix(dblHours))))
        If intH = 0 Then Return "Z"
        If intH > 0 And intH <= 9 Then Return Chr(64 + intH)
        If intH > 9 Then Return Chr(65 + intH)
        Return Chr(77 - intH)
    End Function

    ''' <summary>
    ''' North American daylight-saving time at a local standard date and time: from 2007 from the
    ''' second Sunday of March to the first Sunday of November, 1987-2006 from the first Sunday of
    ''' April, 1967-1986 from the last Sunday of April, to the last Sunday of October; changes at
    ''' 2:00.
    ''' </summary>
    Private Function IsNorthAmericanDst(ByVal dtLocal As Date) As Boolean
        Dim intYear As Integer = dtLocal.Year
        Dim dtStart, dtEnd As Date

        If intYear >= 2007 Then
            dtStart = NthSunday(intYear, 3, 2)
            dtEnd = NthSunday(intYear, 11, 1)
        ElseIf intYear >= 1987 Then
            dtStart = NthSunday(intYear, 4, 1)
            dtEnd = NthSunday(intYear, 10, -1)
        ElseIf intYear >= 1967 Then
            dtStart = NthSunday(intYear, 4, -1)
            dtEnd = NthSunday(intYear, 10, -1)
        Else
            Return False
        End If
        Return dtLocal >= dtStart.AddHours(2) And dtLocal < dtEnd.AddHours(2)
    End Function

    ''' <summary>
    ''' The n-th Sunday of a month (n = -1: the last).
    ''' </summary>
    Private Function NthSunday(ByVal intYear As Integer, ByVal intMonth As Integer, ByVal intN As Integer) As Date
        Dim dtDay As Date
        If intN > 0 Then
            dtDay = New Date(intYear, intMonth, 1)
            Do While dtDay.DayOfWeek <> DayOfWeek.Sunday
                dtDay = dtDay.AddDays(1)
            Loop
            Return dtDay.AddDays(7 * (intN - 1))
        End If
        dtDay = New Date(intYear, intMonth, Date.DaysInMonth(intYear, intMonth))
        Do While dtDay.DayOfWeek <> DayOfWeek.Sunday
            dtDay = dtDay.AddDays(-1)
        Loop
        Return dtDay
    End Function
#End Region

#Region "Validators"
    ''' <summary>
    ''' Pressure in range for its unit: "MM" (mmHg) 421-788, the range RefIndex works in, and the
    ''' same range converted for "MB" (561-1051) and "IN" (16.6-31.0), so that inches and
    ''' millibars never overlap. Any other unit is invalid.
    ''' </summary>
    Public Function isValidPress(ByVal dblPress As Double, ByVal strUnits As String) As Boolean
        Select Case UCase(Trim(strUnits))
            Case "MM"
            Case "MB"
                dblPress = MBToMM(dblPress)
            Case "IN"
                dblPress = INToMM(dblPress)
            Case Else
                Return False
        End Select
        Return dblPress >= 421 And dblPress <= 788
    End Function

    ''' <summary>
    ''' Temperature in range for RefIndex, -20 to 55 degrees C, in "C" or "F" (-4 to 131 F). 100 C,
    ''' the "not read" marker, is out of range. Any other unit is invalid.
    ''' </summary>
    Public Function IsValidTemp(ByVal dblTemp As Double, ByVal strUnits As String) As Boolean
        Select Case UCase(Trim(strUnits))
            Case "C"
            Case "F"
                dblTemp = FtoC(dblTemp)
            Case Else
                Return False
        End Select
        Return dblTemp >= -20 And dblTemp <= 55
    End Function

    ''' <summary>
    ''' Relative humidity 0 to 100 percent.
    ''' </summary>
    Public Function isValidHumid(ByVal dblHumid As Double) As Boolean
        Return dblHumid >= 0 And dblHumid <= 100
    End Function

    ''' <summary>
    ''' DMS text in one of the forms DMSToRad reads, with minutes and seconds under 60 and the
    ''' whole angle not over intMaxDeg (90 for latitudes, 360 for longitudes).
    ''' </summary>
    Public Function IsValidDMS(ByVal strDMS As String, ByVal intMaxDeg As Integer) As Boolean
        Dim dblD, dblM, dblS As Double
        Dim blnNeg As Boolean
        If Not SplitDMS(strDMS, dblD, dblM, dblS, blnNeg) Then Return False
        If dblM >= 60 Or dblS >= 60 Then Return False
        Return dblD + dblM / 60 + dblS / 3600 <= intMaxDeg
    End Function

    ''' <summary>
    ''' A PID: six characters, two upper-case letters and four upper-case letters or digits.
    ''' </summary>
    Public Function isValidPID(ByVal strPID As String) As Boolean
        If Len(strPID) <> 6 Then Return False
        If Not IsAlpha(Left(strPID, 2)) Then Return False
        Return IsUpperAlphaNum(Mid(strPID, 3))
    End Function

    ''' <summary>
    ''' A vertical mark number: one to six upper-case letters or digits.
    ''' </summary>
    Public Function isValidVMNum(ByVal strVMNum As String) As Boolean
        strVMNum = Trim(strVMNum)
        Return Len(strVMNum) <= 6 And IsUpperAlphaNum(strVMNum)
    End Function

    ''' <summary>
    ''' A setting code for a monument code: two digits.
    ''' </summary>
    Public Function IsValidSetting(ByVal strMCode As String, ByVal strSCode As String) As Boolean
        Return Trim(strMCode) <> "" And strSCode Like "##"
    End Function

    ''' <summary>
    ''' An organization code listed in contrib.dat (see GetAgcyGrpCode).
    ''' </summary>
    Public Function ChkOrganCode(ByVal strCode As String) As Boolean
        Dim strGroup As String = ""
        Dim strAgency As String = ""
        If Trim(strCode) = "" Then Return False
        GetAgcyGrpCode(strCode, strGroup, strAgency)
        Return strAgency <> ""
    End Function

    ''' <summary>
    ''' Group and agency name of an organization code from SupportFilePath &amp; "contrib.dat"
    ''' (the list the IDB update writes): code in columns 1-6, group in column 8, name from
    ''' column 10. Blank when the code or the file is missing.
    ''' </summary>
    Public Sub GetAgcyGrpCode(ByVal strCode As String, ByRef strGroup As String, ByRef strAgency As String)
        Dim arrLines(0) As String
        Dim strInfo As String = ""
        Dim strErr As String = ""
        Dim i As Integer

        strGroup = ""
        strAgency = ""
        FTA(SupportFilePath & "contrib.dat", arrLines, strInfo, strErr, False)
        If strErr <> "" Then Exit Sub
        For i = LBound(arrLines) To UBound(arrLines)
            If Trim(Left(arrLines(i), 6)) = Trim(strCode) Then
                strGroup = Trim(Mid(arrLines(i), 8, 1))
                strAgency = Trim(Mid(arrLines(i), 10))
                Exit Sub
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Whether a position lies in a county. No county outlines ship with the program, so every
    ''' position is accepted.
    ''' </summary>
    Public Function IsInCo(ByVal strState As String, ByVal strCounty As String, ByVal dblLatRad As Double, ByVal dblLonRad As Double) As Boolean
        Return True
    End Function

    Private Function IsUpperAlphaNum(ByVal strText As String) As Boolean
        If strText = "" Then Return False
        For Each chrC As Char In strText
            If Not ((chrC >= "A"c And chrC <= "Z"c) Or (chrC >= "0"c And chrC <= "9"c)) Then Return False
        Next
        Return True
    End Function
#End Region

#Region "Lookups"
    ''' <summary>
    ''' The two-letter code of a state (or province) from its name (or its code) in Country.dat:
    ''' "RA*;cc;COUNTRY NAME;" lines, each followed by its "RB*;ss;STATE NAME;" lines (the layout
    ''' LoadComboRegion reads). ErrMsg when the name is not listed.
    ''' </summary>
    Public Sub GetState(ByVal strName As String, ByRef strCode As String, ByRef ErrMsg As String)
        Dim arrLines(0) As String
        Dim arrFld() As String
        Dim strInfo As String = ""
        Dim i As Integer

        On Error GoTo errHandler
        ErrMsg = ""
        strName = UCase(Trim(RemNull(strName)))
        If SupportFilePath = "" Then SupportFilePath = My.Application.Info.DirectoryPath & "\"
        FTA(SupportFilePath & "Country.dat", arrLines, strInfo, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub
        For i = LBound(arrLines) To UBound(arrLines)
            arrFld = Split(arrLines(i), ";")
            If arrFld(0) = "RB*" And UBound(arrFld) >= 2 Then
                If arrFld(2) = strName Or arrFld(1) = strName Then
                    strCode = arrFld(1)
                    Exit Sub
                End If
            End If
        Next i
        ErrMsg = "State " & strName & " not found in Country.dat!"
        Exit Sub
errHandler:
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, strName, "modCalcs", "GetState")
    End Sub

    ''' <summary>
    ''' The two-letter code of the country whose block in Country.dat lists the state code; blank
    ''' when no block does.
    ''' </summary>
    Public Sub GetCountry(ByVal strStateCode As String, ByRef strCountryCode As String)
        Dim arrLines(0) As String
        Dim arrFld() As String
        Dim strInfo As String = ""
        Dim strErr As String = ""
        Dim strCountry As String = ""
        Dim i As Integer

        On Error GoTo errHandler
        strCountryCode = ""
        strStateCode = UCase(Trim(RemNull(strStateCode)))
        If SupportFilePath = "" Then SupportFilePath = My.Application.Info.DirectoryPath & "\"
        FTA(SupportFilePath & "Country.dat", arrLines, strInfo, strErr, False)
        If strErr <> "" Then Exit Sub
        For i = LBound(arrLines) To UBound(arrLines)
            arrFld = Split(arrLines(i), ";")
            If UBound(arrFld) >= 1 Then
                If arrFld(0) = "RA*" Then strCountry = arrFld(1)
                If arrFld(0) = "RB*" And arrFld(1) = strStateCode Then
                    strCountryCode = strCountry
                    Exit Sub
                End If
            End If
        Next i
        Exit Sub
errHandler:
        SaveErrorInfo(Err.Description, strStateCode, "modCalcs", "GetCountry")
    End Sub

    ''' <summary>
    ''' Screens a key typed into an editor field by the field's key type; a refused key is turned
    ''' into ChrW(0) (the callers set e.Handled themselves). Control keys always pass. Types:
    ''' 0 any; 1 digits; 2 signed decimal (digits . - +); 3 letters, digits and blanks; 4 letters
    ''' and blanks; 8 any printable; 9 decimal or DMS (digits . blank). Letters are made upper
    ''' case.
    ''' </summary>
    Public Sub CheckKeyPress(ByVal e As KeyPressEventArgs, ByVal intKeyType As Integer)
        Dim chrKey As Char = Char.ToUpperInvariant(e.KeyChar)
        Dim blnDigit As Boolean = chrKey >= "0"c And chrKey <= "9"c
        Dim blnLetter As Boolean = chrKey >= "A"c And chrKey <= "Z"c
        Dim blnOK As Boolean

        If Char.IsControl(chrKey) Then Exit Sub
        Select Case intKeyType
            Case 1
                blnOK = blnDigit
            Case 2
                blnOK = blnDigit Or chrKey = "."c Or chrKey = "-"c Or chrKey = "+"c
            Case 3
                blnOK = blnDigit Or blnLetter Or chrKey = " "c
            Case 4
                blnOK = blnLetter Or chrKey = " "c
            Case 9
                blnOK = blnDigit Or chrKey = "."c Or chrKey = " "c
            Case Else
                blnOK = True
        End Select
        If blnOK Then
            If intKeyType <> 0 Then e.KeyChar = chrKey
        Else
            e.KeyChar = ChrW(0)
        End If
    End Sub
#End Region

End Module
