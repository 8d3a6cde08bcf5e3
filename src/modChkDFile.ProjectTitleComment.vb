' Validates project title and project comment records, writing error and warning text to the
' report file numbered F2 and raising the shared NumErrs and NumWarn counters. Each sub checks the
' record length, skips content checks when everything after the first character is blank, and
' otherwise passes the text from position 2 onward to FindBadCharTitle. The flags it returns
' decide which messages are printed. The two subs differ in expected length, in message wording,
' and in where the carriage-return warning sits.
Partial Module modChkDFile

    Private Sub ChkProjTitle(ByRef DRec As String, ByRef F2 As Short)

        Dim PhoneWarn As Boolean
        Dim BadChar As String = ""
        Dim WrnCR As Boolean
        Dim GeoPosWarn As Boolean
        ' A length error is counted, but checking continues, so one record can add several errors.
        If Len(DRec) <> 281 Then
            Print(F2, "--(ERROR) Invalid project title record length [")
            PrintLine(F2, Len(DRec).ToString("####") & "], 281 characters expected.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If
        ' Mid from position 2 skips the first character, which is never inspected. A record
        ' holding only that character plus spaces gets the blank-title warning instead.
        If Trim(Mid(DRec, 2)) <> "" Then
            If Mid(DRec, 2, 1) = " " Then
                PrintLine(F2, "--(ERROR) The first character in the project title cannot be a blank.")
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
            End If
            ' Records of 300 or more characters skip the scan. BadChar then stays empty and every
            ' flag stays False, so no character, phone or carriage-return message is printed for
            ' them.
            If Len(DRec) < 300 Then
                FindBadCharTitle(Mid(DRec, 2), BadChar, PhoneWarn, WrnCR, GeoPosWarn)
            End If
            If BadChar <> "" Then
                PrintLine(F2, "--(ERROR) Invalid character(s) [" & BadChar & "] in project title.")
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
            End If
            If PhoneWarn = True Then
                PrintLine(F2, "--(WARNING) possible phone number in project title.")
                PrintLine(F2, TAB(11), "Please remove any private/personal phone numbers.")
                PrintLine(F2, "")
                NumWarn = NumWarn + 1
            End If
        Else
            PrintLine(F2, "--(WARNING) Project title blank.")
            PrintLine(F2, "")
            NumWarn = NumWarn + 1
        End If
        ' This test sits outside the blank check, but WrnCR is only set by the scan inside it, so
        ' a blank title never reaches PrntSSNWarn.
        If WrnCR = True Then
            PrintLine(F2, "--(WARNING) Extra carriage return(s) found in project title.")
            PrntSSNWarn(F2)
        End If
    End Sub

    Private Sub ChkProjCom(ByRef DRec As String, ByRef F2 As Short)

        Dim PhoneWarn As Boolean
        Dim BadChar As String = ""
        Dim WrnCR As Boolean
        Dim GeoPosWarn As Boolean
        If Len(DRec) <> 771 Then
            Print(F2, "--(ERROR) Invalid project comment record length [")
            PrintLine(F2, Len(DRec).ToString("####") & "], 771 characters expected.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If
        If Trim(Mid(DRec, 2)) <> "" Then
            If Mid(DRec, 2, 1) = " " Then
                PrintLine(F2, "--(ERROR) The first character in the project comment cannot be a blank.")
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
            End If
            ' This uses the same cutoff as the title check, at 800 instead of 300.
            If Len(DRec) < 800 Then
                FindBadCharTitle(Mid(DRec, 2), BadChar, PhoneWarn, WrnCR, GeoPosWarn)
            End If
            If BadChar <> "" Then
                PrintLine(F2, "--(ERROR) Invalid character(s) [" & BadChar & "] in project comment.")
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
            End If
            If PhoneWarn = True Then
                PrintLine(F2, "--(WARNING) possible phone number in project comment.")
                PrintLine(F2, TAB(11), "Please remove any private/personal phone numbers.")
                PrintLine(F2, "")
                NumWarn = NumWarn + 1
            End If
            ' Unlike the title check, this carriage-return warning sits inside the non-blank
            ' branch.
            If WrnCR = True Then
                PrintLine(F2, "--(WARNING) Extra carriage return(s) found in project comment.")
                PrntSSNWarn(F2)
            End If
        End If

    End Sub

End Module
