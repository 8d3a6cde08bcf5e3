' Checks a designation or alias string and writes ERROR and WARNING lines to the open output file
' numbered F2, calling PrntSSNErr after each error and PrntSSNWarn after each warning. It first
' tests the leading character. Only when strType is "designation" does it then test for flagged
' words, possible organization codes and a trailing year. Finally it walks every character against
' per-symbol placement rules and runs whole-string checks. Findings are only printed, never
' returned, and strInput is not assigned, so callers learn of problems only through the output
' file.
Partial Module modChkDFile

    Public Sub FindBadCharDesigAlias(ByRef strType As String, ByRef strInput As String, ByRef strPid As String,
                                     ByRef F2 As Short)
        ' Check for invalid character placement and missing spaces between organization codes.
        Dim limit As Short
        Dim I As Short, strChar As String
        Dim strNextChar As String, strBadChar As String, strOrgCode() As String
        Dim strPreviousChar As String, strLastFive As String
        strPreviousChar = ""
        strNextChar = ""
        strBadChar = ""
        strLastFive = ""

        ' The following logic will become obsolete upon completion of the Stamping project,
        ' at which time "blanks" will no longer be legal in the DESIGNATION field.
        strChar = Left(strInput, 1)
        ' The leading character is reported here on its own, and the loop below repeats some of
        ' these tests: a leading plus is skipped there (I > 1), a leading blank is accepted there,
        ' and a leading decimal point or equal sign still has its following character checked.
        Select Case strChar
            Case " "
                PrintLine(F2, "--(ERROR) The first character of " & strType & " cannot be a blank.")
                PrntSSNErr(F2)
            Case "+"
                PrintLine(F2, "--(ERROR) The first character of " & strType & " cannot be a plus sign. ")
                PrntSSNErr(F2)
            Case "="
                PrintLine(F2, "--(ERROR) The first character of " & strType & " cannot be an equal sign.")
                PrntSSNErr(F2)
            Case "."
                PrintLine(F2, "--(ERROR) The first character of " & strType & " cannot be a decimal point.")
                PrntSSNErr(F2)
        End Select

        ' If the designation is the IF alias, then there is no point in carrying out this routine.
        If strType = "designation" Then
            ' 'TIDAL' is tested only for marks with an empty PID, and as a whole word at the
            ' start, middle or end, so "TIDAL 5" warns but "TIDALS 5" does not.
            If strPid = "" Then
                If Left(strInput, 6) = "TIDAL " Or InStr(1, strInput, " TIDAL ") > 0 Or _
                    Right(strInput, 6) = " TIDAL" Then
                    PrintLine(F2, "--(WARNING) The word 'TIDAL' should not appear in the designation for marks without PIDs.")
                    PrntSSNWarn(F2)
                End If
            End If

            ' The three tests make this a whole-word match: "BM 12" and "X BM" warn, "BMX 1" does
            ' not.
            If Left(strInput, 3) = "BM " Or InStr(1, strInput, " BM ") > 0 Or Right(strInput, 3) = " BM" Then
                PrintLine(F2, "--(WARNING) The letters 'BM' should not appear in designation.")
                PrntSSNWarn(F2)
            End If

            If Left(strInput, 10) = "BENCHMARK " Or InStr(1, strInput, " BENCH MARK ") > 0 Or _
                Right(strInput, 11) = " BENCH MARK" Then
                PrintLine(F2, "--(WARNING) The words 'BENCH MARK' should not appear in designation.")
                PrntSSNWarn(F2)
            End If

            ' If parsing of more than 1 parameter, a common blunder is to forget to insert 
            '  a space in between the organization code and the full descriptor when more than
            '  1 pararameter is parsed.
            strOrgCode = Split(strInput, " ")
            ' Split on single blanks yields empty entries wherever blanks repeat; these, and words
            ' such as "BM" or "A1", fall under the two-character skip.
            For I = 0 To UBound(strOrgCode)
                If Len(strOrgCode(I)) <= 2 Then Continue For 'skip words of two characters or fewer.
                ' Only the array element is replaced here, never strInput. Trim is applied before
                ' the listed words are matched below.
                strOrgCode(I) = Fmt3(strOrgCode(I), 6)
                If ChkOrganCode(strOrgCode(I)) = True Then
                    Select Case Trim(strOrgCode(I))
                        ' Each listed word has an empty Case, so a code that ChkOrganCode accepts
                        ' is reported only when it is not listed (Case Else).
                        Case "001", "3001", "AMS", "ANDERSON", "ANDREW", "ASHLEY", "ATT", "AUBURN", "AZTEC"
                        Case "BAILEY", "BAKER", "BARTON", "BEACON", "BELL", "BENNET", "BERNARD", "BERRY"
                        Case "BOLTON", "BOWMAN", "BRICK", "BROOKS", "BUTLER"
                        Case "CAB", "CAP", "CHERRY", "CLA", "COFFIN", "COLE", "CONSOL", "COT", "COUNTY", "CITY", "COBB"
                        Case "CRAMER", "CREEK"
                        Case "DECKER", "DELTA", "DUNLAP"
                        Case "EVANS"
                        Case "FALLON", "FLINT", "FORD", "FRAME", "FRONT"
                        Case "GALENA", "GPS", "GULF"
                        Case "HILL", "HOBBS", "HOLE", "HONEY", "HUMBLE", "HUMBOL"
                        Case "JACOBS", "JONES"
                        Case "LAKE", "LEHIGH", "LITTLE", "LEVITT", "LOWE", "LOYOLA"
                        Case "MAC", "MID", "MMA", "MTS"
                        Case "MON", "MORE", "MORGAN"
                        Case "NAPLES"
                        Case "OAK", "ONE", "OSBORN"
                        Case "PATRIC", "PEAK", "PHILIP", "PORT", "PORTER"
                        Case "RICE", "RICK", "RIVER", "RUSH"
                        Case "SEC", "SCOTT", "SEARS", "SHELL", "SOUTH", "STATE", "SUMMIT", "SUTTE"
                        Case "TEXACO", "THOMAS", "TUCK"
                        Case "WALLACE", "WARD", "WARREN", "WATER", "WHITE", "WILCOX", "WILSON"
                        Case "YOUNG"
                        Case Else
                            Print(F2, "--(WARNING) Possible organization code [" & Trim(strOrgCode(I)))
                            PrintLine(F2, "] found within designation.")
                            PrntSSNWarn(F2)
                    End Select
                End If
            Next I
            ' For "MARK 1985" the last five characters are " 1985". The leading blank ensures a
            ' separate word, and "1985" goes to isValidDate. A string shorter than five characters
            ' is returned whole by Right.
            strLastFive = Right(strInput, 5)
            If Left(strLastFive, 1) = " " And isValidDate(Mid(strLastFive, 2)) Then
                PrintLine(F2, "--(WARNING) Possible setting year [" & Mid(strLastFive, 2) & "] " _
                          & "found within designation.")
                PrntSSNWarn(F2)

            End If

        End If


        strBadChar = ""
        ' Past the last character the next character is taken as a blank, so a trailing plus,
        ' decimal point or equal sign fails its "followed by" test.
        limit = Len(strInput)
        For I = 1 To limit
            If I < Len(strInput) Then
                strNextChar = Mid(strInput, I + 1, 1)
            Else
                strNextChar = " "
            End If

            ' These are ASCII codes: 32 blank, 43 plus, 45 minus, 46 decimal point, 47 slash,
            ' 48-57 digits, 61 equal sign, 65-90 uppercase letters. Empty cases accept the
            ' character, so lowercase letters and all other symbols reach Case Else.
            Select Case Asc(Mid(strInput, I, 1))
                Case 32
                Case 43
                    ' The I > 1 guard leaves a leading plus to the first-character check and keeps
                    ' Asc away from the still-empty strPreviousChar. "12+3" passes; "A+3" fails.
                    If I > 1 Then
                        If Asc(strPreviousChar) < 48 Or Asc(strPreviousChar) > 57 _
                            Or Asc(strNextChar) < 48 Or Asc(strNextChar) > 57 Then
                            PrintLine(F2, "--(ERROR) A plus sign in " & strType & " must be preceded and followed" _
                                      & " by a digit [0-9].")
                            PrntSSNErr(F2)
                        End If
                    End If
                ' The two tests are independent, so "5-A" produces two errors, "5-3" one, and "-5"
                ' none.
                Case 45
                    If Asc(strNextChar) < 48 Or Asc(strNextChar) > 57 Then
                        PrintLine(F2, "--(ERROR) A minus sign in " & strType & " must be" _
                                  & " followed by a digit [0-9].")
                        PrntSSNErr(F2)
                    End If
                    If I > 1 Then
                        PrintLine(F2, "--(ERROR) A minus sign is only allowed as the first character" _
                                  & " of a(n) " & strType & ".")
                        PrntSSNErr(F2)
                    End If
                Case 46
                    ' OrElse stops evaluation when I = 1, before Asc is applied to the empty
                    ' strPreviousChar. The preceding and following tests print the same message
                    ' separately, so "A.B" prints it twice.
                    If I = 1 OrElse Asc(strPreviousChar) = 32 Or _
                        (Asc(strPreviousChar) >= 48 And Asc(strPreviousChar) <= 57) Then
                    Else
                        PrintLine(F2, "--(ERROR) A decimal point in " & strType & " must be preceded by")
                        PrintLine(F2, TAB(11), "[0-9, blank] and followed by [0-9].")
                        PrntSSNErr(F2)
                    End If
                    If (Asc(strNextChar) >= 48 And Asc(strNextChar) <= 57) Then
                    Else
                        PrintLine(F2, "--(ERROR) A decimal point in " & strType & " must be preceded by")
                        PrintLine(F2, TAB(11), "[0-9, blank] and followed by [0-9].")
                        PrntSSNErr(F2)
                    End If
                Case 47                        'forward slash
                Case 48 To 57
                Case 61
                    ' At position 1 only the following character is checked. "A=1" passes, while
                    ' "A=" fails because the end is treated as a blank.
                    If I = 1 OrElse (Asc(strPreviousChar) >= 48 And Asc(strPreviousChar) <= 57) Or _
                        (Asc(strPreviousChar) >= 65 And Asc(strPreviousChar) <= 90) Then
                    Else
                        PrintLine(F2, "--(ERROR) An equal sign in " & strType & " must be preceded and")
                        PrintLine(F2, TAB(11), "followed by an alphanumeric [0-9, A-Z].")
                        PrntSSNErr(F2)
                    End If

                    If (Asc(strNextChar) >= 48 And Asc(strNextChar) <= 57) Or _
                        (Asc(strNextChar) >= 65 And Asc(strNextChar) <= 90) Then
                    Else
                        PrintLine(F2, "--(ERROR) An equal sign in " & strType & " must be preceded and")
                        PrintLine(F2, TAB(11), "followed by an alphanumeric [0-9, A-Z].")
                        PrntSSNErr(F2)
                    End If
                Case 65 To 90
                Case Else
                    ' Every offending occurrence is appended, including repeats ("a1a" collects
                    ' "aa"). They are reported together in one error after the loop.
                    strBadChar = strBadChar & Mid(strInput, I, 1)
            End Select
            ' Updated only after the Select, so the checks above compare against the character
            ' before position I.
            strPreviousChar = Mid(strInput, I, 1)
        Next I
        If strBadChar <> "" Then
            PrintLine(F2, "--(ERROR) Invalid character(s) [" & strBadChar & "] found in " & strType & ".")
            PrntSSNErr(F2)
        End If

        ' Two adjacent blanks anywhere, including leading or trailing ones, produce this error
        ' once.
        If InStr(1, strInput, "  ") > 0 Then
            PrintLine(F2, "--(ERROR) The " & strType & " contains embedded double spaces.")
            PrntSSNErr(F2)
        End If

        ' A plain substring match, so "XCORS ARPY" also triggers the warning.
        If InStr(1, strInput, "CORS ARP") > 0 Then
            PrintLine(F2, "--(WARNING) [" & strInput & "] must be no-load if not physically recovered")
            PrntSSNWarn(F2)
        End If

    End Sub


End Module
