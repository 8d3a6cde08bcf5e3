Option Strict Off
Option Explicit On

Partial Module modChkDFile

    Public Sub ChkLocale(ByVal Country As String, ByVal State As String, ByVal FIPS As String, ByVal County As String, ByVal F2 As Short, ByVal SSN As Integer)
        Static Locale() As String
        Dim blnCountryIsFound As Boolean
        Dim blnStateIsFound As Boolean
        Dim blnFIPSIsFound As Boolean
        Dim blnCountyIsFound As Boolean
        Dim strLine As String = ""
        Dim i As Short
        Static blnLoadedFromDisk As Boolean
        Dim strErr As String = ""
        Dim strDummy As String = ""

        ' The list is read from disk only on the first call and kept for the life of the process,
        ' so edits to Country.dat are not seen until restart.
        If Not blnLoadedFromDisk Then FTA(SupportFilePath & "Country.dat", Locale, strDummy, strErr, False): blnLoadedFromDisk = True
        County = Trim(County)

        'Get the state locale list
        For i = LBound(Locale) To UBound(Locale)
            strLine = Locale(i)
            'Check the country
            If Left(strLine, 2) = "RA" Then
                ' A second RA record means the matched country's block has ended, so the search
                ' stops there.
                If blnCountryIsFound Then Exit For

                If Mid(strLine, 5, 2) = Country Then
                    blnCountryIsFound = True
                End If
            End If
            If blnCountryIsFound Then
                'Check the state
                ' The next RB record ends the matched state's block, so later states' counties are not
                ' taken for it.
                If Left(strLine, 2) = "RB" And blnStateIsFound Then Exit For
                If Left(strLine, 2) = "RB" And Mid(strLine, 5, 2) = State Then blnStateIsFound = True
                'Check the FIPS code
                If blnStateIsFound Then
                    ' RC records hold the FIPS code in columns 5-7 and the county name from column
                    ' 9 onward.
                    If Left(strLine, 2) = "RC" Then
                        If Mid(strLine, 5, 3) = FIPS Then
                            blnFIPSIsFound = True
                            'Check the county
                            If Trim(Mid(strLine, 9)) = County Then
                                blnCountyIsFound = True
                            Else
                                PrintLine(F2, "--(ERROR) County FIPS code [" & FIPS & "] does not match ")
                                PrintLine(F2, TAB(11), "county full name [" & County & "]")
                                PrntSSNErr(F2)
                            End If
                            ' The first FIPS match ends the search whether or not the name agrees,
                            ' so at most one mismatch error is written.
                            Exit For
                        ElseIf FIPS = "" And Trim(Mid(strLine, 9)) = County Then
                            blnCountyIsFound = True
                            Exit For
                        End If
                    End If
                End If
            End If
        Next i

        If Not blnCountryIsFound Then PrintLine(F2, "--(ERROR) Country [" & Country & "] is invalid."): PrntSSNErr(F2)
        ' States are only searched after a country match, so an unknown country is also reported
        ' as an invalid state.
        If Not blnStateIsFound Then PrintLine(F2, "--(ERROR) State [" & State & "] is invalid for country [" & Country & "]."): PrntSSNErr(F2)

        ' A blank county is an error only for the country and state pairs listed below; other
        ' pairs, including US with BQ, JQ, TQ or WQ, pass silently.
        If Trim(County) = "" Then
            Select Case Country
                Case "CQ" : If State = "CQ" Then PrintLine(F2, "--(ERROR) Island name is blank."): PrntSSNErr(F2)
                Case "ES" : If State = "ES" Then PrintLine(F2, "--(ERROR) County name is blank."): PrntSSNErr(F2)
                Case "FM" : If State = "FM" Then PrintLine(F2, "--(ERROR) County name is blank."): PrntSSNErr(F2)
                Case "GT" : If State = "GT" Then PrintLine(F2, "--(ERROR) County name is blank."): PrntSSNErr(F2)
                Case "HO" : If State = "HO" Then PrintLine(F2, "--(ERROR) County name is blank."): PrntSSNErr(F2)
                Case "ML" : If State = "ML" Then PrintLine(F2, "--(ERROR) County name is blank."): PrntSSNErr(F2)
                Case "NU" : If State = "NU" Then PrintLine(F2, "--(ERROR) County name is blank."): PrntSSNErr(F2)
                Case "PW" : If State = "PW" Then PrintLine(F2, "--(ERROR) County name is blank."): PrntSSNErr(F2)
                Case "US"
                    Select Case State
                        Case "AK", "AL", "AR", "AS", "AZ", "CA", "CO", "DC", "DE", "FL", "GA", "GU", "HI", "IA", "ID", "IL", "IN", "KS", "KY", "LA", "MA", "MD", "ME", "MI", "MN", "MO", "MQ", "MS", "MT", "NC", "ND", "NE", "NH", "NJ", "NM", "NV", "NY", "OH", "OK", "OR", "PA", "PR", "RI", "SC", "SD", "TN", "TX", "UM", "UT", "VA", "VQ", "VT", "WA", "WI", "WV", "WY"
                            PrintLine(F2, "--(ERROR) County name is blank."): PrntSSNErr(F2)
                        Case "BQ", "JQ", "TQ", "WQ"

                    End Select
            End Select
        End If
        ' A FIPS error is reported only when a code was supplied.
        If Trim(FIPS) <> "" And Not blnFIPSIsFound Then PrintLine(F2, "--(ERROR) County FIPS code [" & FIPS & "] is invalid for country code [" & Country & "] and state code [" & State & "]."): PrntSSNErr(F2)

    End Sub

    Public Function IsValidMonCode(ByRef strMonCat As String, ByRef MCode As String) As Boolean
        ' Purpose   : This function loads the valid mon codes from a disk file if that hasn't already been done and finds out
        '             whether MoCode is a valid monument code in the mon code category list
        '
        Dim arrMonCodes() As String
        ' An empty list triggers a reload on every call, so an empty or missing file is read again
        ' each time.
        Static strMonCodeList As String = ""
        Dim i As Short
        Dim strDummy As String = ""

        ' If the code has already been read in, then use the list in memory
        ' Otherwise, read in the list from the disk file and put it in memory
        If strMonCodeList = "" Then FTS(SupportFilePath & "Monument_category.dat", strMonCodeList, strDummy)

        ' Assume that this mon code is not found in the valid mon code list
        IsValidMonCode = False

        'Get the inventory code list
        arrMonCodes = Split(strMonCodeList, vbNewLine)

        'See if the inventory code that was taken from the file is valid
        For i = LBound(arrMonCodes) To UBound(arrMonCodes)
            ' Column 1 holds the category and the code starts at column 3; for example, the line
            ' "B 12" matches category "B" with code "12".
            If Left(arrMonCodes(i), 1) = strMonCat And _
               Trim(Mid(arrMonCodes(i), 3)) = Trim(MCode) Then
                IsValidMonCode = True
                Exit For
            End If
        Next i


    End Function

    Private Sub FindBadCharText(ByRef strText As String, ByRef strBadChar As String, ByRef blnDblBlanks As Boolean)

        Dim strWkChar As String = ""
        Dim n As Short

        strBadChar = ""
        For n = 1 To Len(strText)
            strWkChar = Mid(strText, n, 1)
            ' Lower-case letters fall to Case Else and are reported as bad.
            Select Case Asc(strWkChar)
                Case 32
                ' Blank    Allow single blanks, but no double blanks
                Case 39 To 47
                ' Punctuation
                Case 48 To 57
                ' Numeric
                Case 61
                ' Equal sign
                Case 65 To 90
                ' Alphabet
                Case Else
                    ' A bad character is added once for each time it occurs.
                    strBadChar = strBadChar & strWkChar ' Build list of bad characters
            End Select
        Next n

        ' This flag is only ever set to True, so the caller must clear it before calling.
        If InStr(1, strText, "  ") > 0 Then blnDblBlanks = True  ' 2 or more blanks in a row

    End Sub

    Private Sub FindBadCharOrganName(ByRef strInput As String, ByRef strBadChar As String)

        'This subroutine finds characters in a the organization that are not allowed.
        'The user is informed of these characters.

        Dim n As Short

        strBadChar = ""

        For n = 1 To Len(strInput)
            Select Case Asc(Mid(strInput, n, 1)) 'Evaluate each character in the string
                ' A period (46) is not allowed here, unlike in FindBadCharText.
                Case 32 'blank
                    'Allow a blank
                Case 43 To 45
                    'Allow a plus, comma, and minus
                Case 47
                    'Allow a slash
                Case 48 To 57 'numbers
                    'allow numbers
                Case 65 To 90  'Upper case letters
                    'allow letters
                Case Else
                    strBadChar = strBadChar & Mid(strInput, n, 1)  'Build list of bad characters
            End Select
        Next n

    End Sub


End Module
