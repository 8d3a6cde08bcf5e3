' Validates a data file's fixed-column horizontal position record and its tidal vertical mark
' record, plus the file creation date and some name and code fields, writing each problem as an
' ERROR or WARNING line to the report open as file number F2. In the two record checks, each
' problem message is followed by PrntSSNErr or PrntSSNWarn, so NumErrs and NumWarn rise by one per
' reported problem. A failed field never stops the check; the remaining fields are still parsed
' and tested. ChkMkPos keeps state across calls: it reads the horizontal datum table once and
' appends every position to the module array strLatLon so later stations can be checked for
' duplicates.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Partial Module modChkDFile

    ''' <summary>
    ''' Checks one 46-character position record by column: 2 latitude hemisphere, 3-14 latitude, 15
    ''' longitude hemisphere, 16-28 longitude, 29 source, 30-31 datum, 32-35 epoch, 36-43 adjustment
    ''' date, 44 order and 45 technique. State and County feed the county and datum checks, and each
    ''' message is tagged with the current SSN.
    ''' </summary>
    Private Sub ChkMkPos(ByRef DRec As String, ByRef State As String, ByRef County As String, ByRef F2 As Short)

        ' Static, so the table loaded on the first call is reused by every later call for the rest
        ' of the run; only the first two characters of each entry are compared as datum codes.
        Static aHD() As String

        Dim Temp As String = ""
        Dim I As Short

        Dim Lat, Lon As Double
        Dim strFileType, OrderCh, LatD, LonD, PID_Name, PID_Descr, TechCh, strHCh, strOCh, strTCh As String
        Dim strYear, AdjDate As String
        Static blnLoadHD As Boolean

        strFileType = ""
        LatD = ""
        LonD = ""
        OrderCh = ""
        PID_Name = ""
        PID_Descr = ""
        TechCh = ""
        strHCh = ""
        strOCh = ""
        strTCh = ""
        strYear = ""
        AdjDate = ""

        '137
        If blnLoadHD = False Then

            modFU.FTA(SupportFilePath & "Horizontal_Datum.dat", aHD, strFileType, Temp, False)
            blnLoadHD = True
        End If

        ' A wrong length is reported, but parsing still goes on, so a short record can also
        ' produce hemisphere and field errors, because Mid returns shorter or empty text past the
        ' end.
        If Len(DRec) <> 46 Then
            Print(F2, "--(ERROR) Invalid horizontal position record length [")
            PrintLine(F2, Len(DRec).ToString("####") & "], 46 characters expected.")
            PrntSSNErr(F2)
        End If

        strHCh = Mid(DRec, 2, 1)
        If strHCh <> "N" And strHCh <> "S" Then
            PrintLine(F2, "--(ERROR) Station latitude hemisphere code [" & strHCh & "] is invalid.")
            PrntSSNErr(F2)
        End If

        LatD = Trim(Mid(DRec, 3, 12))
        ' The second argument is the degree limit passed to IsValidDMS: 90 for latitude here and
        ' 360 for longitude below.
        If Not IsValidDMS(LatD, 90) Then
            PrintLine(F2, "--(ERROR) Station latitude [" & LatD & "] is invalid.")
            PrntSSNErr(F2)
        End If

        Lat = DMSToRad(LatD)

        If Lat < MinLatRad Or Lat > MaxLatRad Then  'Min and Max lat/lon determined from C-file
            PrintLine(F2, "--(ERROR) Station latitude [" & LatD & "] not in range " & MinLatDMS & " to " & MaxLatDMS & ".")
            PrntSSNErr(F2)
        End If

        ' Column 29 is the position source code; "S" marks a scaled position, whose seconds must
        ' be whole numbers.
        If Trim(Mid(DRec, 29, 1)) = "S" And InStr(1, LatD, ".") > 0 Then
            PrintLine(F2, "--(ERROR) A scaled latitude [" & LatD & "] cannot contain a decimal.")
            PrntSSNErr(F2)
        End If


        strHCh = Mid(DRec, 15, 1)
        If strHCh <> "E" And strHCh <> "W" Then
            PrintLine(F2, "--(ERROR) Station longitude hemisphere code [" & strHCh & "] is invalid.")
            PrntSSNErr(F2)
        End If

        LonD = Trim(Mid(DRec, 16, 13))
        If Not IsValidDMS(LonD, 360) Then
            PrintLine(F2, "--(ERROR) Station longitude [" & LonD & "] is invalid.")
            PrntSSNErr(F2)
        End If
        Lon = DMSToRad(LonD)

        If Lon < MinLonRad Or Lon > MaxLonRad Then  'Min and Max lat/lon determined from C-file
            PrintLine(F2, "--(ERROR) Station longitude [" & LonD & "] not in range " & MinLonDMS & " to " & MaxLonDMS & ".")
            PrntSSNErr(F2)
        End If

        ' Both coordinates are converted again here, whatever the earlier checks found. A miss is
        ' only a warning, since the county test may be wrong for stations near a boundary.
        If IsInCo(State, County, DMSToRad(LatD), DMSToRad(LonD)) = False Then
            PrintLine(F2, "--(WARNING) Lat and/or Lon not valid for " & Trim(County) & " County, " & State & ".")
            PrintLine(F2, VB.TAB(11), "If this message is not correct, send email to: datacheck@survey-agency.example")
            PrntSSNWarn(F2)
        End If

        If Trim(Mid(DRec, 29, 1)) = "S" And InStr(1, LonD, ".") > 0 Then
            PrintLine(F2, "--(ERROR) A scaled longitude [" & LonD & "] cannot contain a decimal.")
            PrntSSNErr(F2)
        End If

        ' Grows the shared array by one, so it keeps one entry per position record checked in this
        ' run.
        ReDim Preserve strLatLon(UBound(strLatLon) + 1)

        ' Entry layout: formatted latitude and longitude fill the first 25 characters and the
        ' 4-digit SSN sits at 26-29, which the duplicate message below reads back.
        strLatLon(UBound(strLatLon)) = Fmt3(LatD, 12) & Fmt3(LonD, 13) & SSN.ToString("0000")

        '146
        For I = LBound(strLatLon) To UBound(strLatLon) - 1
            ' The loop stops one short of the upper bound, so the entry just added is never
            ' compared with itself; each earlier station with the same 25-character key gives its
            ' own warning.
            If Left(strLatLon(I), 25) = (Fmt3(LatD, 12) & Fmt3(LonD, 13)) Then
                '150
                PrintLine(F2, "--(WARNING) Duplicate Latitude and Longitude found (" & VB.Mid(strLatLon(I), 26, 4) & ").")
                PrntSSNWarn(F2)
            End If
        Next

        strTCh = Trim(Mid(DRec, 29, 1))
        strOCh = Trim(Mid(DRec, 44, 1))
        TechCh = Trim(Mid(DRec, 45, 1))

        ' Allowed combinations: source O needs order 4 with technique W or X, and source S needs
        ' order 4 with a blank technique. For example, S/4/W fails and O/3/X fails.
        Select Case strTCh
            Case ("")
                PrintLine(F2, "--(ERROR) Position source code cannot be blank.")
                PrntSSNErr(F2)
            Case ("A")
                PrintLine(F2, "--(ERROR) Invalid position source code [A].")
                PrntSSNErr(F2)
            Case ("O")
                '145
                Select Case strOCh
                    Case "4"
                        '145
                        Select Case TechCh
                            Case ("W")
                            Case ("X")
                            Case Else
                                '145
                                PrintLine(F2, "--(ERROR) Invalid position source/order/technique combination.")
                                PrntSSNErr(F2)
                        End Select
                    Case Else
                        '145
                        PrintLine(F2, "--(ERROR) Invalid position source/order/technique combination.")
                        PrntSSNErr(F2)
                End Select
            Case ("S")
                Select Case strOCh
                    Case "4"
                        '145
                        If TechCh <> "" Then
                            PrintLine(F2, "--(ERROR) Horizontal position technique must be blank for a scaled position.")
                            PrntSSNErr(F2)
                        End If
                    Case Else
                        '145
                        PrintLine(F2, "--(ERROR) Invalid position source/order/technique combination.")
                        PrntSSNErr(F2)
                End Select
            Case Else
                PrintLine(F2, "--(ERROR) Position source code [" & strTCh & "] invalid.")
                PrntSSNErr(F2)
        End Select

        ' Temp holds the pending datum error. It is cleared when the code matches a table entry,
        ' but a failed state/datum combination sets it again. A valid code other than 83 gets only
        ' a warning.
        strHCh = Trim(Mid(DRec, 30, 2))
        If strHCh = "" Then
            '141
            Temp = "--(ERROR) Horizontal datum code cannot be blank."
        Else
            Temp = "--(ERROR) Horizontal datum code [" & strHCh & "] is invalid."
            For I = LBound(aHD) To UBound(aHD)
                If strHCh = Left(aHD(I), 2) Then
                    Temp = ""
                End If
            Next I
            If IsValidDatumCombo(State, strHCh) = False Then
                Temp = "--(ERROR) State/Horz Datum combination is [" & State & "/" & strHCh & "] invalid."
            ElseIf strHCh <> "83" Then
                PrintLine(F2, "--(WARNING) Horizontal datum [" & strHCh & "] found.  NAD 83/91 datum expected.")
                PrntSSNWarn(F2)
            End If
        End If

        If Temp <> "" Then
            PrintLine(F2, Temp)
            PrntSSNErr(F2)
        End If

        '143
        strHCh = Trim(Mid(DRec, 32, 4))
        ' Epoch is optional; when present it must fall between 1850 and the current year. Val
        ' reads only leading digits, so "19A5" is read as 19 and rejected as too early.
        strYear = Today.ToString("yyyy")

        If strHCh <> "" Then

            If Val(strHCh) < 1850 Then
                PrintLine(F2, "--(ERROR) Epoch [" & strHCh & "] must be => 1850, the base year.")
                PrntSSNErr(F2)
            ElseIf Val(strHCh) > Val(strYear) Then
                PrintLine(F2, "--(ERROR) Epoch [" & strHCh & "] is invalid.")
                PrntSSNErr(F2)
            End If
        End If

        strHCh = Trim(Mid(DRec, 36, 8))
        If Trim(strHCh) <> "" Then
            If Not isValidDate(strHCh) Then
                PrintLine(F2, "--(ERROR) Adjustment date [" & strHCh & "] is invalid.")
                PrntSSNErr(F2)
            End If
        End If

        ' Order codes 0-3, A and B require exactly 5 decimals of a second in both coordinates,
        ' while order 4 allows 0 to 2. So "394512.12345" suits order 1, and "394512.3" suits only
        ' order 4.
        Select Case strOCh
            Case ""
                '144
                PrintLine(F2, "--(ERROR) Position order code cannot be blank.  Use '4' for a scaled position.")
                PrntSSNErr(F2)
            Case "0", "1", "2", "3", "A", "B"
                If NumDec(LatD, True) <> 5 Then
                    PrintLine(F2, "--(ERROR) Latitude [" & LatD & "] expected to 5 decimals of a second")
                    PrintLine(F2, VB.TAB(11), "for [" & strOCh & "] order position.")
                    PrntSSNErr(F2)
                End If
                If NumDec(LonD, True) <> 5 Then
                    PrintLine(F2, "--(ERROR) Longitude [" & LonD & "] expected to 5 decimals of a second")
                    '145
                    PrintLine(F2, VB.TAB(11), "for [" & strOCh & "] order position.")
                    PrntSSNErr(F2)
                End If
            Case "4"
                Select Case NumDec(LatD, True)
                    Case 0, 1, 2
                    Case Else
                        PrintLine(F2, "--(ERROR) Latitude [" & LatD & "] expected to 0, 1, 2 decimals of a second")
                        '145
                        PrintLine(F2, VB.TAB(11), "for [" & strOCh & "] order position.")
                        PrntSSNErr(F2)
                End Select

                Select Case NumDec(LonD, True)
                    Case 0, 1, 2
                    Case Else
                        PrintLine(F2, "--(ERROR) Longitude [" & LonD & "] expected to 0, 1, 2 decimals of a second")
                        '145
                        PrintLine(F2, VB.TAB(11), "for [" & strOCh & "] order position.")
                        PrntSSNErr(F2)
                End Select
            Case Else
                PrintLine(F2, "--(ERROR) Position order code [" & strOCh & "] is invalid.")
                PrntSSNErr(F2)
        End Select

        ' Technique sets the exact precision: W needs 1 decimal and X needs 2, each with source O.
        ' Since W and X already need order 4, their precision also fits the order-4 range.
        Select Case TechCh
            Case ""
            Case "W"
                If strTCh <> "O" Then
                    PrintLine(F2, "--(ERROR) Position source code [O] expected with position technique [W].")
                    PrntSSNErr(F2)
                End If

                If NumDec(LatD, True) <> 1 Then
                    PrintLine(F2, "--(ERROR) Latitude [" & LatD & "] expected to 1 decimal of a second")
                    '145
                    PrintLine(F2, VB.TAB(11), "for position technique [W].")
                    PrntSSNErr(F2)
                End If

                If NumDec(LonD, True) <> 1 Then
                    PrintLine(F2, "--(ERROR) Longitude [" & LonD & "] expected to 1 decimal of a second")
                    '145
                    PrintLine(F2, VB.TAB(11), "for position technique [W].")
                    PrntSSNErr(F2)
                End If
                '146
            Case "X"
                If strTCh <> "O" Then
                    PrintLine(F2, "--(ERROR) Position source code [O] expected with position technique [X].")
                    PrntSSNErr(F2)
                End If

                '146
                If NumDec(LatD, True) <> 2 Then
                    PrintLine(F2, "--(ERROR) Latitude [" & LatD & "] expected to 2 decimals of a second")
                    PrintLine(F2, VB.TAB(11), "for position technique [X].")
                    PrntSSNErr(F2)
                End If

                If NumDec(LonD, True) <> 2 Then
                    PrintLine(F2, "--(ERROR) Longitude [" & LonD & "] expected to 2 decimals of a second")
                    PrintLine(F2, VB.TAB(11), "for position technique [X].")
                    PrntSSNErr(F2)
                End If

                ' Two-decimal values that both end in zero, for example "394512.30" and
                ' "0771234.50", carry only one significant decimal, so the record may belong under
                ' technique W.
                If NumDec(LatD, True) = 2 And NumDec(LonD, True) = 2 And Right(LatD, 1) = "0" And Right(LonD, 1) = "0" Then
                    PrintLine(F2, "--(WARNING) Should this position technique be 'W' and rounded to 1 decimal of a second?")
                    PrntSSNWarn(F2)
                End If
            Case Else
                PrintLine(F2, "--(ERROR) Position technique code [" & TechCh & "] is invalid.")
                PrntSSNErr(F2)
        End Select


    End Sub

    ''' <summary>
    ''' Checks an 8-character tidal record whose columns 2-7 hold the vertical mark number. blnT
    ''' says whether a T or W special application code was given: with it the number is required,
    ''' and without it the number must be blank.
    ''' </summary>
    Private Sub ChkVMk(ByRef DRec As String, ByRef strPid As String, ByRef blnT As Boolean, ByRef F2 As Short)

        Dim VMNum As String = ""

        If Len(DRec) <> 8 Then
            Print(F2, "--(ERROR) Invalid tidal record length [")
            PrintLine(F2, Len(DRec).ToString("####") & "], 8 characters expected.")
            PrntSSNErr(F2)
        End If

        VMNum = Trim(Mid(DRec, 2, 6))

        If VMNum = "" Then
            If blnT = True Then
                PrintLine(F2, "--(ERROR) Vertical mark number required with 'T' or 'W' Special Application Code")
                PrntSSNErr(F2)
            End If
        End If

        If VMNum <> "" Then
            If blnT = False Then
                PrintLine(F2, "--(ERROR) Spec App. code required for Tidal/Water Level marks.")
                PrntSSNErr(F2)
            End If
            ' Val reads only leading digits, so "0", blanks parsed as zero and any decimal point
            ' are rejected, but trailing letters after a positive number pass this test.
            If Val(VMNum) <= 0 Or InStr(1, VMNum, ".") > 0 Then
                PrintLine(F2, "--(ERROR) Vertical mark number [" & VMNum & "] is invalid.")
                PrintLine(F2, VB.TAB(11), "The vertical mark number must be an integer and be greater than zero.")
                PrntSSNErr(F2)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Writes the SSN trailer indented to column 11, then a blank separator line, and counts one
    ''' error; PrntSSNWarn below does the same for warnings.
    ''' </summary>
    Private Sub PrntSSNErr(ByRef F2 As Short)

        PrintLine(F2, VB.TAB(11), "SSN: " & SSN.ToString("0000"))
        PrintLine(F2, "")
        NumErrs += 1

    End Sub

    Private Sub PrntSSNWarn(ByRef F2 As Short)

        PrintLine(F2, VB.TAB(11), "SSN: " & SSN.ToString("0000"))
        PrintLine(F2, "")
        NumWarn += 1

    End Sub


    ''' <summary>
    ''' Expects strDate as YYYYMMDD and accepts dates from 1850-01-01 through today. Unlike the
    ''' record checks, it adds to NumErrs directly with no SSN line.
    ''' </summary>
    Private Sub ChkFCDate(ByRef strDate As String, ByRef F2 As Short)


        Dim AstrDate As Date
        Dim BaseDate As Date
        Dim EndDateL As Date


        Dim ADate As String = ""
        ' Rebuilds the date as month/day/year from characters 5-6, 7-8 and 1-4 so that IsDate and
        ' CDate can parse it.
        ADate = Mid(strDate, 5, 2) & "/" & Mid(strDate, 7, 2) & "/" & Left(strDate, 4)

        BaseDate = CDate("01/01/1850")
        EndDateL = CDate(DateString)


        If Trim(strDate) = "" Then
            PrintLine(F2, "--(ERROR) File creation date cannot be blank.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
            '133
        ElseIf IsDate(ADate) Then
            AstrDate = CDate(ADate)
            If AstrDate < BaseDate Or AstrDate > EndDateL Then
                PrintLine(F2, "--(ERROR) File creation date [" & strDate & "] is invalid.")
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
            End If
        Else
            PrintLine(F2, "--(ERROR) File creation date [" & strDate & "] is invalid.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        End If

    End Sub

    ''' <summary>
    ''' True only when every character is a digit or an uppercase A-Z; lowercase, spaces and
    ''' punctuation fail it, and an empty string returns True because the loop never runs.
    ''' </summary>
    Private Function IsAlphaNum(ByRef strAN As String) As Boolean

        Dim I As Short
        Dim intAsc As Integer

        IsAlphaNum = True

        For I = 1 To Len(strAN)

            intAsc = Asc(Mid(strAN, I, 1))

            '48 - 57  - 0 1 2 3 4 5 6 7 8 9
            '65 - 90  - A B C D E F G H I J K L M N O P Q R S T U V W X Y Z

            Select Case intAsc
                Case 48 To 57
                Case 65 To 90
                Case Else
                    IsAlphaNum = False
                    Exit For
            End Select
        Next

    End Function

    ''' <summary>
    ''' Returns in strBadChar every character outside the allowed set (space, plus, comma, hyphen,
    ''' digits, uppercase letters), in order and with repeats kept. An empty result means the name
    ''' passed.
    ''' </summary>
    Private Sub FindBadCharANSMPC(ByRef strName As String, ByRef strBadChar As String)

        Dim iChar As Short
        Dim intAsc As Integer
        strBadChar = ""

        'Check for each character in the name.

        For iChar = 1 To Len(strName)

            intAsc = Asc(Mid(strName, iChar, 1))

            '32 - Space
            '43 - +
            '44 - ,
            '45 - -
            '48 - 57  - 0 1 2 3 4 5 6 7 8 9
            '65 - 90  - A B C D E F G H I J K L M N O P Q R S T U V W X Y Z

            Select Case intAsc
                Case 32
                Case 43 To 45
                Case 48 To 57
                Case 65 To 90
                Case Else
                    'Add the invalid character to the string.
                    strBadChar = strBadChar & Mid(strName, iChar, 1)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' GetAgcyGrpCode splits the code into group and agency, and only the agency part is compared.
    ''' The match must be exact, so any extra spacing in the name makes it fail.
    ''' </summary>
    Private Function DoesONameMatchOCode(ByRef strOName As String, ByRef strOCode As String) As Boolean

        Dim strAgency As String = ""
        Dim strGroup As String = ""

        GetAgcyGrpCode(strOCode, strGroup, strAgency)

        If strAgency = strOName Then DoesONameMatchOCode = True Else DoesONameMatchOCode = False

    End Function


End Module
