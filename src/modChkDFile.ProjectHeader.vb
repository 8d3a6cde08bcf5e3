' Validates a D-File project header record column by column and writes each problem to file number
' F2 as an "--(ERROR)" or "--(WARNING)" line, adding one to NumErrs or NumWarn for each. No check
' stops the routine, so one bad record can produce many messages, and a length error does not skip
' the field checks. Besides reporting, it sets fields declared outside this routine: FSTCode, the
' four bounding-box DMS strings and their radian values from DMSToRad. The date, organization
' lookups, character-set and DMS checks are handed to ChkFCDate, ChkOrganCode,
' DoesONameMatchOCode, FindBadCharANSMPC and IsValidDMS.
Option Strict Off
Option Explicit On

Partial Module modChkDFile

    ''' <summary>
    ''' Mid is 1-based: type 1, sub-type 2, format version 3-10, program 11-18, program version
    ''' 19-26, date 27-34, accession prefix 35-37, accession number 38-45, part 46-49, job 50-51,
    ''' category 52, organization code 53-58, name 59-138, then four 13/14-column coordinate fields
    ''' at 139, 152, 165 and 179. When blnInHse is True, a blank accession number becomes an error
    ''' and a blank job code only a warning.
    ''' </summary>
    Private Sub ChkProjHdr(ByRef DRec As String, ByRef F2 As Short, ByRef blnInHse As Boolean)
        'This subroutine checks the existing project header D-File record
        'field by field for accuracy and completeness.

        Dim J As Short
        ' Shared by both version-number checks and reset to False before each one.
        Dim ErrInSE As Boolean
        ' Starts empty, so an empty value after FindBadCharANSMPC means no bad characters were
        ' reported.
        Dim strBadChar As String = ""
        Dim strDMS As String

        'Program name must be CHKDDESC
        'or CHKDLOAD or DESC or DISCREP
        'or LOADDESC or MRGDESC or NEIGHBOR
        'or NUMDESC or OLDH2NEW or OLDU2NEW
        'or OLDV2NEW or PRTDESC or UPD30
        'or WCHKDESC or WDESC or WDS2D
        'or WINDESC or WMRGDESC or WNUMDESC
        'or WPRTDESC

        'file type must be
        '   D  Data

        'file sub-type must be
        '   N  NOS
        '   H  Hydrographic
        '   R  Reformatted
        '   U  USGS
        '   V  Vertical datum offset

        'file format version is of the format 99.99.99

        If Len(DRec) <> 192 Then
            ' Any length other than 192 is reported, longer as well as shorter, but checking goes
            ' on; Mid returns shorter or empty text past the end of a short record.
            Print(F2, "--(ERROR) Invalid project header record length [")
            PrintLine(F2, Len(DRec).ToString("####") & "], 192 characters expected.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        'File type code must be "D"
        If Mid(DRec, 1, 1) <> "D" Then
            ' On an empty record Mid gives "", so the message shows "[]".
            PrintLine(F2, "--(ERROR) File type code [" & Mid(DRec, 1, 1) & "] is invalid.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        ' Kept in FSTCode even when it fails the check below.
        FSTCode = Mid(DRec, 2, 1)

        Select Case FSTCode
            Case "N", "H", "R", "U", "V"
                'Valid
            Case Else
                Print(F2, "--(ERROR) File sub-type code [")
                PrintLine(F2, Mid(DRec, 2, 1) & "] is invalid.")
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
        End Select

        ErrInSE = False
        'Format is: 99.99.99
        If Len(DRec) >= 10 Then
            ' Columns 5 and 8 must be dots and the other six digits, so "02.00.00" passes while
            ' "2.00.00 " fails at column 4. The Len guard keeps Asc from being handed an empty
            ' string, which would throw.
            For J = 3 To 10
                Select Case J
                    Case 5, 8
                        If Mid(DRec, J, 1) <> "." Then ErrInSE = True
                    Case Else
                        If Asc(Mid(DRec, J, 1)) < Asc("0") Or Asc(Mid(DRec, J, 1)) > Asc("9") Then ErrInSE = True
                End Select
            Next J
        Else
            ' A record too short to hold all eight version characters counts as a format error.
            ErrInSE = True
        End If

        If ErrInSE Then
            PrintLine(F2, "--(ERROR) File format version number [" & Mid(DRec, 3, 8) & "]")
            PrintLine(F2, TAB(11), "must be in the format 99.99.99")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        'The last program used MUST be CHKDDESC, CHKDLOAD, DESC, DISCREP, LOADDESC, MRGDESC, NEIGHBOR, NUMDESC, OLDU2NEW, OLDH2NEW, OLDV2NEW, PRTDESC, UPD30, WCHKDESC, WDESC, WDS2D, WMRGDESC, WNUMDESC, WPRTDESC, or WINDESC
        Select Case Mid(DRec, 11, 8)
            ' Names are exact, case-sensitive, eight-column values padded with trailing spaces, so
            ' "DESC" must appear as "DESC    ". DS2D and EXTRACT are known names but are rejected
            ' with guidance on which programs to run.
            Case "DS2D    ", "EXTRACT "
                'Error, need to use DESC to output new project
                Print(F2, "--(ERROR) The last program used on the D-FILE was [")

                PrintLine(F2, Mid(DRec, 11, 8) & "].  This D-FILE cannot be loaded")
                PrintLine(F2, "into the NGS database until it is run through the ")

                PrintLine(F2, "DESC V02.00.00, the DISCREP, or the NEIGHBOR program(s).")
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
            ' The accepted names are split over three Case lines; a match on any of them is valid.
            Case "CHKDDESC", "CHKDLOAD", "DESC    ", "DISCREP ", "LOADDESC", "MRGDESC ", "NEIGHBOR"
                'Valid.
            Case "NUMDESC ", "OLDU2NEW", "OLDH2NEW", "OLDV2NEW", "PRTDESC ", "UPD30   ", "WCHKDESC"
                'Valid.
            Case "WDESC   ", "WDS2D   ", "WMRGDESC", "WNUMDESC", "WPRTDESC", "WINDESC "
                'Valid.
            Case Else
                ' Every other value, including a blank field, lands here.
                PrintLine(F2, "--(ERROR) Source program name [" & Mid(DRec, 11, 8) & "]" & " is invalid.")
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
        End Select

        ErrInSE = False
        'Format is: 99.99.99
        For J = 19 To 26
            ' Only the characters actually present are checked; a 20-character record tests just
            ' columns 19 and 20.
            If J > Len(DRec) Then Exit For
            Select Case J
                ' Dots at columns 21 and 24 give the same 99.99.99 layout as the format version.
                Case 21, 24
                    If Mid(DRec, J, 1) <> "." Then ErrInSE = True
                Case Else
                    If Asc(Mid(DRec, J, 1)) < Asc("0") Or Asc(Mid(DRec, J, 1)) > Asc("9") Then ErrInSE = True
            End Select
        Next J

        If ErrInSE Then
            PrintLine(F2, "--(ERROR) Source program version number [" & Mid(DRec, 19, 8) & "]")
            PrintLine(F2, TAB(11), "must be in the format 99.99.99")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        ' The eight-column date text goes to ChkFCDate together with the output file number.
        ChkFCDate(Mid(DRec, 27, 8), F2)

        ' The prefix is trimmed, so "A  " and " A " both match "A".
        Select Case Trim(Mid(DRec, 35, 3))
            Case "A", "D", "G", "GTZ", "ON", "P", "T", "TG", "W"
                'Valid

            Case "GPS"
                ' A GPS prefix needs a number only when blnInHse is True; the general blank-number
                ' check below then reports a second error for the same record.
                If Trim(Mid(DRec, 38, 8)) = "" And blnInHse Then
                    PrintLine(F2, "--(ERROR) Accession prefixes (project types) of 'GPS' must be ")
                    PrintLine(F2, TAB(11), "followed by an accession (project) number 1-5 digits in length.")
                    PrintLine(F2, "")
                    NumErrs = NumErrs + 1
                End If

            ' Unlike GPS, prefix L requires a number whatever blnInHse is.
            Case "L"
                If Trim(Mid(DRec, 38, 8)) = "" Then
                    PrintLine(F2, "--(ERROR) Accession number cannot be blank for accession prefix [L].")
                    PrintLine(F2, "")
                    NumErrs = NumErrs + 1
                End If

            Case "" 'accession prefix
                PrintLine(F2, "--(ERROR) The accession prefix (project type) is blank.")
                ' PrintLine(F2) and PrintLine(F2, "") each write an empty line, so two blank lines
                ' follow this message.
                PrintLine(F2)
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
            Case Else
                Print(F2, "--(ERROR) The accession prefix (project type) [")
                PrintLine(F2, Mid(DRec, 35, 3) & "] is invalid.")
                PrintLine(F2)
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
        End Select

        ' Runs for every prefix, independent of the Select above. IsNumeric also accepts forms
        ' such as signs and decimal points, so it is looser than a digits-only test.
        If Trim(Mid(DRec, 38, 8)) <> "" Then
            'Had a number, if GPS, need to be sure it is valid.
            If Not IsNumeric(Trim(Mid(DRec, 38, 8))) Then
                'If It is not numeric, then it is in error
                PrintLine(F2, "--(ERROR) Invalid accession number [" & Mid(DRec, 38, 8) & "].")
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
            End If
        Else
            'Is blank
            If blnInHse Then
                ' A blank number is an error only when blnInHse is True.
                PrintLine(F2, "--(ERROR) The accession number is blank.")
                PrintLine(F2)
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
            End If
        End If

        ' A blank part code is allowed; a non-blank one is trimmed before IsAlphaNum tests it.
        If Trim(Mid(DRec, 46, 4)) <> "" And Not IsAlphaNum(Trim(Mid(DRec, 46, 4))) Then
            Print(F2, "--(ERROR) Part code [" & Mid(DRec, 46, 4))
            PrintLine(F2, "] is not in the range AAAA to 9999.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        If Trim(Mid(DRec, 50, 2)) <> "" Then
            ' The first column must be A-Z and the second must pass IsAlphaNum: "B7" passes, while
            ' " B" fails because a space is below "A".
            If Asc(Mid(DRec, 50, 1)) < Asc("A") Or Asc(Mid(DRec, 50, 1)) > Asc("Z") Or Not IsAlphaNum(Mid(DRec, 51, 1)) Then
                Print(F2, "--(ERROR) Job code [" & Mid(DRec, 50, 2))
                PrintLine(F2, "] is not in the range AA to Z9.")
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
            End If
        Else
            ' A blank job code is a warning when blnInHse is True and an error otherwise.
            If blnInHse Then
                PrintLine(F2, "--(WARNING) Job code blank.")
                PrintLine(F2, "")
                NumWarn = NumWarn + 1
            Else
                PrintLine(F2, "--(ERROR) Job code blank.")
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
            End If
        End If

        'Submitting/reporting organization category code must be blank or A to M.
        If Trim(Mid(DRec, 52, 1)) <> "" Then
            ' Inclusive Asc range check: lowercase letters and digits fail.
            If Asc(Mid(DRec, 52, 1)) < Asc("A") Or Asc(Mid(DRec, 52, 1)) > Asc("M") Then
                'Invalid category code, print an error
                PrintLine(F2, "--(ERROR) Submitting/reporting organization category code")
                PrintLine(F2, TAB(11), "[" & Mid(DRec, 52, 1) & "] in the project header record is invalid.")
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
            End If
        End If

        ' The code is passed untrimmed, all six columns, to the table lookup.
        If Trim(Mid(DRec, 53, 6)) = "" Then
            PrintLine(F2, "--(ERROR) Submitting/reporting organization code cannot be blank.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        Else
            'Check against table
            If ChkOrganCode(Mid(DRec, 53, 6)) = False Then
                'Error, invalid agency code
                PrintLine(F2, "--(ERROR) Submitting/reporting organization code [" & Mid(DRec, 53, 6) & "]")
                PrintLine(F2, TAB(11), "in the project header record is invalid.")
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
            End If
        End If

        ' A blank name is an error only for the NEWAGY code; for existing codes it is accepted
        ' without a lookup.
        If Trim(Mid(DRec, 59, 80)) = "" Then
            ' The code must fill all six columns exactly, with no padding.
            If Mid(DRec, 53, 6) = "NEWAGY" Then
                PrintLine(F2, "--(ERROR) Submitting/reporting organization full name/definition")
                PrintLine(F2, TAB(11), "in the project header record cannot be blank with")
                PrintLine(F2, TAB(11), "submitting/reporting organization code [NEWAGY].")
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
            End If
        Else
            If Mid(DRec, 53, 6) = "NEWAGY" Then
                'A new agency is to be established, check against ANSMPC set
                If Mid(DRec, 59, 1) = " " Then
                    PrintLine(F2, "--(ERROR) The first character of agency full name/definition")
                    PrintLine(F2, TAB(11), "cannot be a blank.")
                    PrintLine(F2, "")
                    NumErrs = NumErrs + 1
                Else
                    'First char is OK, test others in ANSMPC set
                    FindBadCharANSMPC(Mid(DRec, 59, 80), strBadChar)
                    If strBadChar <> "" Then
                        PrintLine(F2, "--(ERROR) Invalid character(s) [" & strBadChar & "]")
                        PrintLine(F2, TAB(11), "found in agency full name/definition.")
                        PrintLine(F2, "")
                        NumErrs = NumErrs + 1
                    End If
                End If
            Else
                'An existing agency code, check to insure that the
                'agency name and code go together
                If DoesONameMatchOCode(Trim(Mid(DRec, 59, 80)), Mid(DRec, 53, 6)) = False Then
                    Print(F2, "--(ERROR) Submitting/reporting organization full name/definition")
                    PrintLine(F2, "[" & Trim(Mid(DRec, 59, 80)) & "]")
                    PrintLine(F2, TAB(11), "in the project header record is invalid for")
                    PrintLine(F2, TAB(11), "submitting/reporting organization code [" & Trim(Mid(DRec, 53, 6)) & "].")
                    PrintLine(F2, "")
                    NumErrs = NumErrs + 1
                End If
            End If
        End If

        ' The hemisphere letters at 139 and 152 are not part of the text given to DMSToRad, and
        ' the conversions run before the DMS format checks below.
        MaxLatDMS = Mid(DRec, 140, 12)
        MinLatDMS = Mid(DRec, 153, 12)
        MaxLatRad = DMSToRad(MaxLatDMS)
        MinLatRad = DMSToRad(MinLatDMS)

        If MaxLatRad <= MinLatRad Then
            'If MaxLat <= MinLat then there is an error
            PrintLine(F2, "--(ERROR) Maximum latitude [" & Mid(DRec, 139, 13) & "] must be greater")
            PrintLine(F2, TAB(11), "than the minimum latitude [" & Mid(DRec, 152, 13) & "].")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        If Mid(DRec, 139, 1) <> "N" And Mid(DRec, 139, 1) <> "S" Then
            PrintLine(F2, "--(ERROR) Maximum latitude hemisphere code [" & Mid(DRec, 139, 1) & "] is invalid.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        strDMS = Trim(Mid(DRec, 140, 12))
        ' Latitudes are checked with limit 90; the longitudes below use 360.
        If Not IsValidDMS(strDMS, 90) Then
            PrintLine(F2, "--(ERROR) Maximum latitude [" & Trim(Mid(DRec, 140, 12)) & "] is invalid.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        ' Columns 146-151 are the last six of the 140-151 latitude text, so it may carry data only
        ' in its first six columns.
        If Mid(DRec, 146, 6) <> Space(6) Then
            PrintLine(F2, "--(ERROR) Maximum latitude decimal seconds [" & Mid(DRec, 146, 6) & "] must be blank.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        If Mid(DRec, 152, 1) <> "N" And Mid(DRec, 152, 1) <> "S" Then
            PrintLine(F2, "--(ERROR) Minimum latitude hemisphere code [" & Mid(DRec, 152, 1) & "] is invalid.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        strDMS = Trim(Mid(DRec, 153, 12))
        If Not IsValidDMS(strDMS, 90) Then
            PrintLine(F2, "--(ERROR) Minimum latitude [" & Trim(Mid(DRec, 153, 12)) & "] is invalid.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        If Mid(DRec, 159, 6) <> Space(6) Then
            PrintLine(F2, "--(ERROR) Minimum latitude decimal seconds [" & Mid(DRec, 159, 6) & "] must be blank.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        ' Longitude text is 13 columns (166-178 and 180-192), one wider than latitude, and again
        ' excludes the hemisphere letter.
        MaxLonDMS = Mid(DRec, 166, 13)
        MinLonDMS = Mid(DRec, 180, 13)
        MaxLonRad = DMSToRad(MaxLonDMS)
        MinLonRad = DMSToRad(MinLonDMS)

        ' Same ordering rule as latitude: equal values are an error as well.
        If MaxLonRad <= MinLonRad Then
            PrintLine(F2, "--(ERROR) Maximum longitude [" & Mid(DRec, 165, 14) & "] must be greater")
            PrintLine(F2, TAB(11), "than the minimum longitude [" & Mid(DRec, 179, 14) & "].")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        If Mid(DRec, 165, 1) <> "E" And Mid(DRec, 165, 1) <> "W" Then
            PrintLine(F2, "--(ERROR) Maximum longitude hemisphere code [" & Mid(DRec, 165, 1) & "] is invalid.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        strDMS = Trim(Mid(DRec, 166, 13))
        If Not IsValidDMS(strDMS, 360) Then
            PrintLine(F2, "--(ERROR) Maximum longitude [" & Trim(Mid(DRec, 166, 13)) & "] is invalid.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        ' Columns 173-178 are the last six of 166-178, leaving seven columns for the value.
        If Mid(DRec, 173, 6) <> Space(6) Then
            PrintLine(F2, "--(ERROR) Maximum longitude decimal seconds [" & Mid(DRec, 173, 6) & "] must be blank.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        If Mid(DRec, 179, 1) <> "E" And Mid(DRec, 179, 1) <> "W" Then
            PrintLine(F2, "--(ERROR) Minimum longitude hemisphere code [" & Mid(DRec, 179, 1) & "] is invalid.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        strDMS = Trim(Mid(DRec, 180, 13))
        If Not IsValidDMS(strDMS, 360) Then
            PrintLine(F2, "--(ERROR) Minimum longitude [" & Trim(Mid(DRec, 180, 13)) & "] is invalid.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

        ' Columns 187-192 close both the minimum longitude text and the 192-column record.
        If Mid(DRec, 187, 6) <> Space(6) Then
            PrintLine(F2, "--(ERROR) Minimum longitude decimal seconds [" & Mid(DRec, 187, 6) & "] must be blank.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

    End Sub

End Module
