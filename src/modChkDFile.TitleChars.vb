' Scans a title one character at a time, collecting every character outside the allowed set
' (space, CR, LF, apostrophe, parentheses, * + , - . / =, digits and capital letters). It also
' reduces the title to a digit-and-punctuation shape. That shape is searched for fixed patterns to
' flag phone-like and position-like text, and a carriage return not preceded by a period is
' flagged separately.
Partial Module modChkDFile

    Private Sub FindBadCharTitle(ByRef strTitle As String, ByRef strBadChar As String, _
                                 ByRef blnPhone As Boolean, _
                                 ByRef blnXCRLF As Boolean, ByRef blnGeoPos As Boolean)
        Dim i As Short
        Dim iAsc As Integer
        Dim BlnPrevPeriod As Boolean
        Dim strPrevChr, strShape As String

        strPrevChr = ""
        ' strShape holds the title's shape: each digit becomes "d", and only space ) - . / are
        ' copied. Letters add nothing.
        strShape = ""
        ' All four outputs are reset before the scan, so each call reports only on the current
        ' title.
        blnGeoPos = False
        blnPhone = False
        blnXCRLF = False
        strBadChar = ""
        For i = 1 To Len(strTitle)
            iAsc = Asc(Mid(strTitle, i, 1))
            Select Case iAsc
                Case 10  ' Line Feed
                Case 13  ' Carriage Return
                    ' Line feeds and spaces leave BlnPrevPeriod unchanged, so a period followed by
                    ' spaces and then CR still counts as preceded by a period.
                    If Not BlnPrevPeriod Then blnXCRLF = True
                Case 32  '  Space
                    strShape = strShape & " "
                Case 39  ' Aposyphe
                    BlnPrevPeriod = False
                Case 40  ' Left Parenthicies
                    BlnPrevPeriod = False
                Case 41  ' Right Parenthicies
                    BlnPrevPeriod = False
                    strShape = strShape & ")"
                Case 42 To 44  ' *+,
                    BlnPrevPeriod = False
                Case 45  ' Dash
                    strShape = strShape & "-"
                    BlnPrevPeriod = False
                Case 46  ' Period
                    strShape = strShape & "."
                    BlnPrevPeriod = True
                Case 47  '  Slash
                    strShape = strShape & "/"
                    BlnPrevPeriod = False
                Case 48 To 57  ' 0-9
                    BlnPrevPeriod = False
                    strShape = strShape & "d"
                Case 61  ' Equal Sign
                    BlnPrevPeriod = False
                Case 65 To 90  ' A-Z
                    BlnPrevPeriod = False
                ' Lowercase letters land here and are reported as bad characters.
                Case Else
                    strBadChar = strBadChar & Mid(strTitle, i, 1)
            End Select
            strPrevChr = Mid(strTitle, i, 1)
        Next i
        ' "(555) 123-4567" gives the shape "ddd) ddd-dddd", which matches the third pattern.
        If InStr(1, strShape, "ddd-ddd-dddd") > 0 Then blnPhone = True
        If InStr(1, strShape, ")ddd-dddd") > 0 Then blnPhone = True
        If InStr(1, strShape, ") ddd-dddd") > 0 Then blnPhone = True

        ' "12-34-56.7" becomes "dd-dd-dd.d". The spaced form below needs a leading space, so it
        ' cannot match at the very start of the title.
        If InStr(1, strShape, "dd-dd-dd.d") > 0 Then blnGeoPos = True
        If InStr(1, strShape, " dd dd dd.d") > 0 Then blnGeoPos = True

    End Sub

End Module
