Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modChkDFile

    ''' <summary>
    ''' Checks one underground-mark record against the module-level Scode, so Scode must already
    ''' hold the surface setting code when this is called. A length error is reported but checking
    ''' goes on; Mid returns only what exists, so on a short record the trailing fields read as
    ''' blank.
    ''' </summary>
    Private Sub ChkUdgMark(ByRef DRec As String, ByRef F2 As Short)


        'This module will not check the survey marker/monument PID field
        'because the PID in the underground record
        'should be equal to the PID in the surface marker/monument record.
        'This will be checked in Sub ChkSurfMark.


        Dim CatCd, SetDat, MagCd, VertCd As String
        Dim SetCd As String
        Dim McCd As String


        CatCd = ""
        SetDat = ""
        MagCd = ""
        SetCd = ""
        McCd = ""
        VertCd = ""



        'Is the length of the record correct?

        If VB.Len(DRec) <> 17 Then
            VB.Print(F2, "--(ERROR) Invalid underground mark record length [")
            VB.PrintLine(F2, VB.Len(DRec).ToString("####") & "], 17 characters expected.")
            Call PrntSSNErr(F2)
        End If


        'For each field at this point, only capture the information
        'to check, and check basic validity.

        'Underground monument category code  [1 character]  2nd  position
        CatCd = Trim(Mid(DRec, 2, 1))
        'underground monument marker setting code [2 characters] 3rd-4th positions
        McCd = Trim(Mid(DRec, 3, 2))
        'underground setting class code [2 characters] 5th-6th positions
        SetCd = Trim(Mid(DRec, 5, 2))
        'underground setting/remonumentation date  [8 characters] 7th-14th positions
        SetDat = Trim(Mid(DRec, 7, 8))
        'underground magnetic property code [1 character]  15th position
        MagCd = Trim(Mid(DRec, 15, 1))
        'underground vertical stability code [1 character] 16th position
        VertCd = Trim(Mid(DRec, 16, 1))

        ' Outside the listed codes, none of the field checks run; only the "remove the record"
        ' error is written.
        Select Case Scode

            Case "00", "04", "07", "09"

                'Useful when scode has a value.
                'Perform validations.

                'Must be U or blank
                If CatCd <> "" And CatCd <> "U" Then
                    VB.PrintLine(F2, "--(ERROR) Underground monumentation category code [" & CatCd & "] is invalid.")
                    Call PrntSSNErr(F2)
                End If

                Select Case McCd

                    Case ""
                        'these must all be blank
                        If SetCd <> "" Then
                            VB.PrintLine(F2, "--(ERROR) Underground setting (class) code [" & SetCd & "]")
                            VB.PrintLine(F2, VB.TAB(11), "must be blank when underground monumentation code is blank.")
                            Call PrntSSNErr(F2)
                        End If
                        If SetDat <> "" Then
                            VB.PrintLine(F2, "--(ERROR) Underground setting date [" & SetDat & "]")
                            VB.PrintLine(F2, VB.TAB(11), "must be blank when underground monumentation code is blank.")
                            Call PrntSSNErr(F2)
                        End If
                        If MagCd <> "" Then
                            VB.PrintLine(F2, "--(ERROR) Underground magnetic code [" & MagCd & "]")
                            VB.PrintLine(F2, VB.TAB(11), "must be blank when underground monumentation code is blank.")
                            Call PrntSSNErr(F2)
                        End If
                        If VertCd <> "" Then
                            VB.PrintLine(F2, "--(ERROR) Underground vertical stability code [" & VertCd & "]")
                            VB.PrintLine(F2, VB.TAB(11), "must be blank when underground monumentation code is blank.")
                            Call PrntSSNErr(F2)
                        End If

                    ' String ranges compare whole strings, so "G" To "Z" also takes two-character
                    ' codes such as "GA" or "YZ", but not "ZA", which sorts after "Z". "D" and "F"
                    ' alone are not accepted.
                    Case "A", "B", "C", "DD", "DE", "DH", "DO", "DR", "DS", "DZ", "E", "G" To "Z"
                        Select Case SetCd
                            'these are mixed in combination
                            Case "00", "02", "04", "15", "16", "65", "66", "80"

                            Case Else

                                VB.PrintLine(F2, "--(ERROR) Setting (class) code [" & SetCd & "] is invalid or")
                                VB.PrintLine(F2, VB.TAB(11), "setting code [" & SetCd & "] and monumentation code [" & McCd & "]")
                                VB.PrintLine(F2, VB.TAB(11), "are not valid in combination.")

                        End Select

                        'SetDat is required but not blank, else warning.
                        If SetDat = "" Then
                            VB.PrintLine(F2, "--(WARNING) Underground setting date should not be blank when")
                            VB.PrintLine(F2, VB.TAB(11), "underground monumentation code [" & McCd & "] is non-blank.")
                            ' The extra parentheses pass a copy of F2, so a ByRef parameter in the
                            ' callee cannot change the caller's file number.
                            Call PrntSSNWarn(F2)
                        Else
                            'Underground setting/remonumentation date must be an actual date.
                            If isValidDate(SetDat) = False Then
                                VB.PrintLine(F2, "--(ERROR) Underground setting date [" & SetDat & "] is invalid.")
                                Call PrntSSNErr(F2)
                            End If
                        End If

                        'MagCd cannot be blank.
                        'MagCd must be a valid code.
                        If MagCd = "" Then
                            VB.PrintLine(F2, "--(ERROR) Underground magnetic property code cannot be blank when")
                            VB.PrintLine(F2, VB.TAB(11), "underground monumentation code [" & McCd & "] is non-blank.")
                        Else
                            Select Case MagCd

                                ' MagCd is at most one character, so "M" To "P" accepts only M, N,
                                ' O and P.
                                Case "A", "B", "H", "I", "M" To "P", "R", "S", "T"

                                Case Else
                                    VB.PrintLine(F2, "--(ERROR) Underground magnetic property code [" & MagCd & "] is invalid.")
                            End Select
                        End If

                        'VertCd cannot be blank.
                        'VertCd must be a valid code.
                        If VertCd = "" Then
                            VB.PrintLine(F2, "--(ERROR) Underground vertical stability code cannot be blank when")
                            VB.PrintLine(F2, VB.TAB(11), "underground monumentation code [" & McCd & "] is non-blank.")
                        Else

                            Select Case VertCd

                                ' Accepts only the single letters A, B, C and D.
                                Case "A" To "D"

                                Case Else
                                    VB.PrintLine(F2, "--(ERROR) Underground vertical stability code [" & VertCd & "] is invalid.")
                            End Select
                        End If

                    Case Else

                        'McCd is required and must be a valid code.

                        VB.PrintLine(F2, "--(ERROR) Underground monumentation code [" & McCd & "] is invalid.")
                        Call PrntSSNErr(F2)


                End Select

            Case Else

                VB.PrintLine(F2, "--(ERROR) An underground record can exist only when the setting code of the surface marker/monument")
                VB.PrintLine(F2, VB.TAB(11), "is in the range [00,04,07,09].  The surface marker/monument's setting code is [" & Scode & "].")
                VB.PrintLine(F2, VB.TAB(11), "Remove the entire underground record for this description.")
                Call PrntSSNErr(F2)

        End Select

    End Sub
    ''' <summary>
    ''' Checks one remonumentation record. blnRFd is set to False when the PID or designation is
    ''' blank, and to True otherwise, even when the PID format is wrong.
    ''' </summary>
    Private Sub ChkReset(ByRef DRec As String, ByRef F2 As Short, ByRef blnRFd As Boolean)

        'Remonumentation PID  [6 characters] 2nd-7th positions
        'Remonumentation designation [50 characters] 8th-57th positions

        Dim TPID, TDes As String


        TPID = ""
        TDes = ""

        'Is the length of the record correct?

        If VB.Len(DRec) <> 58 Then
            VB.Print(F2, "--(ERROR) Invalid reset record length [")
            VB.PrintLine(F2, VB.Len(DRec).ToString("####") & "], 58 characters expected.")
            Call PrntSSNErr(F2)
        End If

        'For each field at this point, only capture the information
        'to check, and check basic validity.

        'remonumentation PID
        TPID = Trim(Mid(DRec, 2, 6))
        'remonumentation designation
        'Do not assume bad character until tested.
        'Bad characters are only allowed if double char pipes.
        TDes = Trim(Mid(DRec, 8, 50))

        ' A blank PID ends the check here, so nothing below runs with an empty PID.
        If TPID = "" Then
            If TDes <> "" Then
                VB.PrintLine(F2, "--(ERROR) Station remonumentation designation [" & TDes & "] must be blank")
                VB.PrintLine(F2, VB.TAB(11), "when remonumentation PID is blank.")
                Call PrntSSNErr(F2)
            End If
            blnRFd = False
            Exit Sub
        End If


        ' The length is taken after trimming, so leading or trailing spaces count as missing
        ' characters: " AB123" gives 5 and fails.
        If VB.Len(TPID) <> 6 Then
            VB.PrintLine(F2, "--(ERROR) Remonumentation PID must be 6 characters in length.")
            Call PrntSSNErr(F2)
        Else
            ' Reads the raw record rather than TPID. This is the same text because the trimmed
            ' 6-character field has no padding at this point.
            If IsAlpha(Mid(DRec, 2, 2)) = False Then
                VB.PrintLine(F2, "--(ERROR) The first two characters of remonumentation PID [" & Mid(DRec, 2, 2) & "]")
                VB.PrintLine(F2, VB.TAB(11), "must be in uppercase and alphabetic.")
                Call PrntSSNErr(F2)
            Else
                ' Positions 4-7 of the record are characters 3-6 of the PID.
                If IsAlphaNum(Mid(DRec, 4, 4)) = False Then
                    VB.PrintLine(F2, "--(ERROR) The last four characters of remonumentation PID [" & Mid(DRec, 4, 4) & "]")
                    VB.PrintLine(F2, VB.TAB(11), "must be in uppercase and alphanumeric.")
                    Call PrntSSNErr(F2)
                End If
            End If
        End If

        If TDes = "" Then
            VB.PrintLine(F2, "--(ERROR) Station remonumentation designation cannot be blank")
            VB.PrintLine(F2, VB.TAB(11), "when the remonumentation PID [" & TPID & "] is non blank")
            Call PrntSSNErr(F2)
        Else
            FindBadCharDesigAlias("remonumentation designation", TDes, TPID, F2)
        End If

        ' TPID cannot be blank here, so only the designation decides the flag.
        If TDes = "" Or TPID = "" Then
            blnRFd = False
        Else
            blnRFd = True
        End If

    End Sub

End Module
