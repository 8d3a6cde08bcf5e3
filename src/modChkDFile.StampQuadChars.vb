Partial Module modChkDFile

    '---------------------------------------------------------------------------------------
    ' procedure : FindBadCharStamp
    ' purpose   : Screen for invalid characters in BMs stamping data
    '
    '   Valid characters: " " blank (20), "+" (2B), "-" (2D), "." (2E), "/" (2F),
    '   "0-9" (30-39), "=" (3D), A-Z (41-5A)
    '
    '   A stamping ending in a blank and four digits holds the set date (1800 to the current year)
    '---------------------------------------------------------------------------------------
    '
    Private Sub FindBadCharStamp(ByRef strStamp As String, ByRef strSetDate As String, ByRef F2 As Short)
        Dim strBadChar As String = "", strAscCode As String = "", strYr As String = "", intI As Short

        Dim dtNow As DateTime = Now
        ' The four-digit current year is the upper bound for the set date.
        strYr = dtNow.ToString("yyyy")

        ' Left on an empty stamping returns "", so an empty stamping passes this check and every
        ' check that follows.
        If Left(strStamp, 1) = " " Then
            PrintLine(F2, "--(ERROR) The first character of stamping cannot be a blank.")
            PrntSSNErr(F2)
        End If
        ' Only an exact whole-stamping match is flagged, so "NONE 1934" passes this check.
        Select Case strStamp
            Case "NONE", "NO STAMPING", "NOT STAMPED", "SEE DESCRIPTION", "UNKNOWN", "UNSTAMPED"
                PrintLine(F2, "--(ERROR) Invalid word(s) in STAMPING")
                PrntSSNErr(F2)
        End Select
        If InStr(1, strStamp, "  ") > 0 Then
            PrintLine(F2, "--(ERROR) Stamping contains embedded double spaces.")
            PrntSSNErr(F2)
        End If
        ' Pass the stamping 1 character at a time
        ' Capture bad characters in strBadChar, good characters in strAscCode
        For intI = 1 To Len(strStamp) Step 1
            ' Lowercase letters fall to Case Else and are reported as invalid.
            Select Case Asc(Mid(strStamp, intI, 1))
                Case 32
                    ' Blank
                    strAscCode = strAscCode & " "
                Case 43
                    ' Plus sign (+)
                    strAscCode = strAscCode & "C"
                Case 45 To 47
                    ' Minus sign (-), period (.), forward slash (/)
                    strAscCode = strAscCode & "C"
                Case 48 To 57
                    ' Numbers 0-9, for the set date
                    strAscCode = strAscCode & "D"
                Case 61
                    ' Equal (=)
                    strAscCode = strAscCode & "C"
                Case 65 To 90
                    ' Uppercase Letters A-Z
                    strAscCode = strAscCode & "C"
                Case Else
                    ' Bad character
                    strBadChar = strBadChar & Mid(strStamp, intI, 1)
                    ' Bad characters are still coded as "C" so they can never complete the
                    ' trailing blank-and-four-digits date pattern.
                    strAscCode = strAscCode & "C"
            End Select
        Next intI
        ' Each character was mapped to blank, "D" for a digit or "C" for anything else, so this
        ' matches only a stamping ending in a blank and four digits. For example, "A 12 1934" maps
        ' to "C DD DDDD" and gives the set date "1934".
        If Right(strAscCode, 5) = " DDDD" Then
            ' capture the set date
            strSetDate = Right(strStamp, 4)
            ' Check that the set date is between 1800 and the current year
            If Val(strSetDate) < 1800 Or Val(strSetDate) > Val(strYr) Then
                strSetDate = ""
            End If
        Else
            ' strSetDate is ByRef and is overwritten on every call, so the caller never keeps an
            ' earlier value.
            strSetDate = ""
        End If
        If strBadChar <> "" Then
            PrintLine(F2, "--(ERROR) Invalid character(s) [" & strBadChar & "] found in stamping.")
            PrntSSNErr(F2)
        End If
    End Sub
    '---------------------------------------------------------------------------------------
    ' procedure : FindBadCharQuad
    ' purpose   : Screen for invalid characters in BMs USGS quadrangle name
    '   Note: A-Z (41-5A), "-" (2D), " " blank (20),
    '   ampersand (&) (26), "(" (28), ")" (29), "0-9" (30-39)
    '---------------------------------------------------------------------------------------
    '
    Private Sub FindBadCharQuad(ByRef strQuad As String, ByRef F2 As Short)
        Dim strBadChar As String = "", intI As Short
        If Left(strQuad, 1) = " " Then
            PrintLine(F2, "--(ERROR) The first character in of the " & "USGS quadrangle name cannot be a blank.")
            PrntSSNErr(F2)
        End If
        ' An empty quadrangle name skips the loop and reports nothing.
        For intI = 1 To Len(strQuad) Step 1
            Select Case Asc(Mid(strQuad, intI, 1))
                Case 32
                    ' Blank
                Case 38
                    'Ampersand (&)
                Case 40, 41
                    ' Left and right parenthesis
                Case 45
                    ' Dash (-)
                Case 48 To 57
                    ' Numbers
                Case 65 To 90
                    ' Uppercase Letters A-Z
                Case Else
                    ' Bad character
                    strBadChar = strBadChar & Mid(strQuad, intI, 1)
            End Select
        Next intI
        If strBadChar <> "" Then
            PrintLine(F2, "--(ERROR) Invalid character(s) [" & strBadChar & "] found in USGS quadrangle name.")
            PrntSSNErr(F2)
        End If
    End Sub
    '---------------------------------------------------------------------------------------
    ' procedure : FindBadCharSpecApp
    ' purpose   : Screen for invalid characters in BMs Special Application codes
    '   Note: "F", "O", "T", "W" are the only valid codes (duplicates are not allowed)
    '   Special application codes are only allowed for monumentation codes
    '   A-Z, DA, DB, DD, DE, DG, DH, DJ, DK, DM, DO-DW, and DZ
    '---------------------------------------------------------------------------------------
    '
    Private Sub FindBadCharSpecApp(ByRef strInput As String, ByRef MCode As String, ByRef F2 As Short)
        Dim blnF As Boolean, blnO As Boolean, blnT As Boolean, blnW As Boolean, intI As Short, strC As String = ""

        ' Special application codes are only valid for monumentation codes A-Z, DA-DW and DZ

        If (Len(MCode) = 1 And MCode >= "A" And MCode <= "Z") _
            Or MCode = "DA" Or MCode = "DB" Or MCode = "DD" Or MCode = "DE" _
            Or MCode = "DG" Or MCode = "DH" Or MCode = "DJ" Or MCode = "DK" _
            Or MCode = "DM" Or MCode = "DO" Or MCode = "DP" Or MCode = "DQ" _
            Or MCode = "DR" Or MCode = "DS" Or MCode = "DT" Or MCode = "DU" _
            Or MCode = "DV" Or MCode = "DW" Or MCode = "DZ" Then
            ' Valid monumentation code
            ' Get individual codes to loop through them.
            For intI = 1 To 5
                ' Only the first five positions are read. Mid returns "" past the end of a shorter
                ' string, which the blank case accepts.
                strC = Mid(strInput, intI, 1)
                Select Case strC
                    Case "F"
                        ' Code F
                        If blnF Then
                            'Duplicate code found
                            PrintLine(F2, "--(ERROR) Duplicate code found in special application codes " &
                                        "[" & strC & "].")
                            PrntSSNErr(F2)
                        End If
                        ' The flag is set after the check, so the second and any later copies of a
                        ' code are each reported.
                        blnF = True
                    Case "O"
                        ' Code O
                        If blnO Then
                            'Duplicate code found
                            PrintLine(F2, "--(ERROR) Duplicate code found in special application codes " &
                                        "[" & strC & "].")
                            PrntSSNErr(F2)
                        End If
                        blnO = True
                    Case "T"
                        ' Code T
                        If blnT Then
                            'Duplicate code found
                            PrintLine(F2, "--(ERROR) Duplicate code found in special application codes " &
                                        "[" & strC & "].")
                            PrntSSNErr(F2)
                        End If
                        blnT = True
                    Case "W"
                        ' Code W
                        If blnW Then
                            'Duplicate code found
                            PrintLine(F2, "--(ERROR) Duplicate code found in special application codes " &
                                        "[" & strC & "].")
                            PrntSSNErr(F2)
                        End If
                        blnW = True
                    Case " ", ""
                        ' Blank
                    Case Else
                        'Bad character
                        PrintLine(F2, "--(ERROR) [" & strC & "] in special application codes is invalid for")
                        ' TAB(11) starts the continuation line just after the ten-character
                        ' "--(ERROR) " prefix so it lines up with the message text.
                        PrintLine(F2, TAB(11), "condition code [" & CCode & "] and monumentation code " &
                                        "[" & MCode & "].")
                End Select
            Next intI
        Else
            ' Special application codes must be blank for this monumentation code
            PrintLine(F2, "--(ERROR) Special application codes [" & strInput & "] must be blank")
            PrintLine(F2, TAB(11), "for condition code [" & CCode & "] and monumentation code [" & MCode & "].")
            PrntSSNErr(F2)
        End If
    End Sub
End Module
