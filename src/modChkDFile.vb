' Checks a description file for loading errors and writes a check listing to a second open file.
' GetDRecords reads the input one record at a time: a single identifier character selects a
' fixed-length or variable-length read, a per-record check routine and a counter. Each description
' (@) record sets the current SSN and condition code, and later records use these through arrays
' indexed 0 to 9999 by SSN. NumErrs and NumWarn are zeroed at the start of each run and reported
' at the end, where NumErrs also decides the in-house load status and whether a stamp is written
' back into the input file. GetPidsFromDFile stands apart: it pulls a six-character field from
' each "@"-separated piece of a whole file.
Partial Module modChkDFile

    ''' <summary>
    ''' Decides whether the listing shows an in-house or external user, whether a LOAD STATUS line
    ''' is printed, and whether the load stamp is written.
    ''' </summary>
    Public blnInHse As Boolean
    '  *********************************************************************************************
    '  **********************************  CHECKS DESCRIPTION FILE *********************************
    '  ************************************   FOR LOADING ERRORS    ********************************
    '  *********************************************************************************************
    '  *********************************************************************************************
    '  *********************************************************************************************

    Private blnNoIntConn As Boolean
    ''' <summary>
    ''' Desig, Pids and strLatLon are each re-dimensioned to two empty elements at the start of
    ''' every GetDRecords run.
    ''' </summary>
    Private Desig() As String
    Public dtFirstObs As Date
    Private MaxLonRad As Double
    Private MaxLatRad As Double
    Private MinLatRad As Double
    Private MinLonRad As Double
    Private MaxLonDMS As String
    Private MaxLatDMS As String
    Private MinLatDMS As String
    Private MinLonDMS As String
    ''' <summary>
    ''' Zeroed at the start of GetDRecords and printed in the summary. A zero error count makes an
    ''' in-house run READY and triggers the stamp write.
    ''' </summary>
    Public NumErrs As Int32
    Public NumWarn As Int32
    Private Pids() As String
    ''' <summary>
    ''' The current description's number, read from columns 2-5 of each @ record. It stays set while
    ''' the following G, H, L, T and V records are read, so those records index the per-SSN arrays
    ''' with it.
    ''' </summary>
    Public SSN As Short
    Private strLatLon() As String
    ''' <summary>
    ''' Cleared at the start of each GetDRecords run. It holds one slot per possible four-digit SSN.
    ''' </summary>
    Private blnSSNused(9999) As Boolean
    ''' <summary>
    ''' The current description's condition code (character 12 of the @ record). It is checked when
    ''' the next @ record arrives or the file ends.
    ''' </summary>
    Private CCode As String = ""
    Private FSTCode As String = ""
    Private Scode As String = ""

    Public Sub GetPidsFromDFile(ByRef strDFileName As String, ByRef arrPids() As String, ByRef ErrMsg As String)

        Dim X As Short
        Dim intCount As Short
        Dim strDrecord As String = ""

        Call modFU.FTS(strDFileName, strDrecord, ErrMsg)

        If ErrMsg <> vbNullString Then Exit Sub

        ' Any text before the first "@" becomes element 0 and also yields an entry.
        Dim arrTempPids() As String = Split(strDrecord, "@")

        For X = LBound(arrTempPids) To UBound(arrTempPids)
            ReDim Preserve arrPids(intCount)
            ' Characters 5-10 of each piece. For example, the piece "0012AB1234xyz" gives
            ' "AB1234". arrPids grows by one element per piece, so it keeps the same length as the
            ' split result.
            arrPids(intCount) = Mid(arrTempPids(X), 5, 6)
            intCount += 1S
        Next X

    End Sub

    ''' <summary>
    ''' Walks every record in F1 and writes accession, project, per-description messages and a
    ''' summary to F2. NumDesc is incremented once per @ record and also gates the check on the
    ''' previous description's text. arrIDBData rows are "|"-delimited database entries; an array
    ''' with a single element is treated as no database connection.
    ''' </summary>
    Public Sub GetDRecords(ByRef F1 As Short, ByRef F2 As Short, ByRef NumDesc As Short, _
                           ByRef DSCFile As String, ByRef arrIDBData() As String, ByVal blnSupThreeChk As Boolean)

        Dim blnA As Boolean
        Dim blnB As Boolean
        Dim blnTWMk As Boolean
        Dim blnV As Boolean

        Dim dtIDBDate As DateTime

        Dim intA As Short
        Dim intAccum As Short
        Dim intB As Short
        Dim intCount As Short
        Dim intD As Short
        Dim intDesc As Short
        Dim intDvt As Short
        Dim intG As Short
        Dim intH As Short
        Dim intJ As Short
        Dim intK As Short
        Dim intL As Short
        Dim intM As Short
        Dim intT As Short
        Dim intV As Short

        ' blnPos, blnTRec and strDescSSN are indexed by SSN, so an SSN outside 0-9999 cannot be
        ' stored.
        Dim blnPos(9999) As Boolean
        Dim blnPre1986 As Boolean
        Dim blnTRec(9999) As Boolean

        Dim strD1 As String

        Dim strDescRec As String = ""
        Dim strFSTRec As String = ""
        Dim strDesig As String = ""
        ' Holds the report type per SSN. "X" means the description will not be loaded, and an
        ' empty slot means no description with that SSN was read.
        Dim strDescSSN(9999) As String
        Dim strRptType As String = ""
        Dim strMCode As String = ""
        Dim strCond As String = ""
        Dim strDate As String = ""
        Dim strScale As String = ""
        Dim strLink As String = ""
        Dim strTextStat As String = ""

        blnNoIntConn = False

        With frmMain
            .PB.Value = 0
            .PB.Visible = False
            .ToolStripStatusLabel1.Text = "Checking project information..."
        End With

        Array.Clear(blnSSNused, 0, blnSSNused.Length)

        'setting lat-long values
        MaxLatRad = 0
        MinLatRad = 0
        MaxLonRad = 0
        MinLonRad = 0

        NumErrs = 0 : NumWarn = 0

        ReDim Desig(1)
        ReDim Pids(1)
        ReDim strLatLon(1)


        'Writes the standard description check header to error file
        PrintLine(F2, "WINDESC CHECK (Version " & My.Application.Info.Version.Major.ToString("#0") & "." _
        & My.Application.Info.Version.Minor.ToString("00") & "." _
        & My.Application.Info.Version.Revision.ToString("00") & ")")
        PrintLine(F2, "LISTING FILE for: " & DSCFile)
        If blnInHse = True Then
            PrintLine(F2, "TYPE OF USER: IN-HOUSE NGS")
        Else
            PrintLine(F2, "TYPE OF USER: EXTERNAL")
        End If
        PrintLine(F2, "STARTED: " & TimeOfDay.ToString("HH:mm:ss") & " " & Date.Today.ToString("ddd dd MMMM yyyy"))

        ' Starts True so the first @ record gives no reset warning. The @ branch warns only when
        ' the flag is False and then sets it back to True.
        blnPre1986 = True ' intialize to aviod pid and desig message

        If UBound(arrIDBData) = 0 Then blnNoIntConn = True

        Do Until EOF(F1)

            ' Each branch reads the rest of its record with a length fixed per identifier (for
            ' example 191 more characters for D, 584 for @). A wrong length would misalign every
            ' later read.
            GetFixedString(strFSTRec, 1, F1)

            Select Case strFSTRec ' get record identifier
                Case "D"

                    GetFixedString(strDescRec, 191, F1)

                    strD1 = "D" & strDescRec

                    ' The accession is columns 35-37 followed by 38-45. A non-blank suffix from
                    ' columns 46-49 is appended after a backslash.
                    Print(F2, "ACCESSION: " & Trim(Mid(strD1, 35, 3)) & Trim(Mid(strD1, 38, 8)))
                    If Trim(Mid(strD1, 46, 4)) <> "" Then
                        PrintLine(F2, "\" & Trim(Mid(strD1, 46, 4)))
                    Else
                        PrintLine(F2, "")
                    End If


                    'check header information
                    ChkProjHdr(strD1, F2, blnInHse)
                    intD += 1S
                Case "A"
                    If blnA = True Then PrintLine(F2, "--(ERROR) Duplicate project title record found.") : PrntSSNErr(F2)
                    'GET PROJECT TITLE FROM FILE
                    GetFixedString(strDescRec, 280, F1)
                    strD1 = "A" & strDescRec
                    'DISPLAY PROJECT TITLE TO FILE
                    PrintLine(F2, "PROJECT: " & Trim(Mid(strD1, 2, 70)))
                    PrintLine(F2, New String("-"c, 80))

                    'CHECK PROJECT TITLE INFORMATION
                    ChkProjTitle(strD1, F2)
                    blnA = True
                    intA += 1S

                Case "B"
                    If blnB = True Then PrintLine(F2, "--(ERROR) Duplicate project comment record found.") : PrntSSNErr(F2)
                    GetFixedString(strDescRec, 770, F1)
                    strD1 = "B" & strDescRec
                    ChkProjCom(strD1, F2) 'CHECK PROJECT COMMENT INFORMATION
                    blnB = True
                    intB += 1S

                Case "@"

                    ' Missing title or comment is reported once, at the first description, because
                    ' the flags are then set True.
                    If blnA = False Then PrintLine(F2, "--(WARNING) No project title record found.") : PrntSSNWarn(F2) : blnA = True
                    If blnB = False Then PrintLine(F2, "--(WARNING) No project comment record found.") : PrntSSNWarn(F2) : blnB = True

                    ' Checks the previous description before SSN and CCode are overwritten below.
                    ' NumDesc > 0 ensures there was one. Codes O, S, X and Y need at least one T
                    ' record; G, N and P need none.
                    If SSN > 0 And NumDesc > 0 Then
                        Select Case CCode
                            Case "O", "S", "X", "Y"
                                If blnTRec(SSN) = False Then
                                    Print(F2, "--(ERROR) Descriptive text cannot be blank for")
                                    PrintLine(F2, " condition code [" & CCode & "].")
                                    PrntSSNErr(F2)
                                End If
                            Case "G", "N", "P"

                        End Select
                    End If

                    If blnPre1986 = False Then Print(F2, "--(WARNING) No parent pid and designation found for reset mark.") : PrntSSNWarn(F2) : blnPre1986 = True
                    NumDesc += 1S


                    GetFixedString(strDescRec, 584, F1)
                    strD1 = "@" & strDescRec



                    'check to see if description is loadable
                    strCond = Mid(strDescRec, 198, 5)
                    If InStr(1, strCond, "T") > 0 Or InStr(1, strCond, "W") > 0 Then
                        blnTWMk = True
                    Else
                        blnTWMk = False
                    End If


                    ' Val of a non-numeric field gives 0. For example, "@0012..." gives SSN 12.
                    SSN = CShort(Val(Mid(strD1, 2, 4)))
                    strDesig = Trim(Mid(strD1, 6, 6))
                    CCode = Mid(strD1, 12, 1)
                    Dim arrIDBMarks(0) As String

                    ' The database is searched only for a non-blank designation, a live connection
                    ' and a record without "X" in column 579.
                    If strDesig <> "" And blnNoIntConn = False And Mid(strD1, 579, 1) <> "X" Then
                        ' Each mark is searched from the start of arrIDBData, so the database
                        ' rows need not be in the order of the file.
                        intCount = 0
                        Do
                            If intCount > UBound(arrIDBData) Then Exit Do
                            If InStr(arrIDBData(intCount), "|") > 0 Then
                                arrIDBMarks = Split(arrIDBData(intCount), "|")

                                ' Each row needs at least 14 fields: field 4 is the designation,
                                ' field 13 the condition and field 10 the date. The first matching
                                ' row ends the search.
                                If arrIDBMarks(4) = strDesig Then
                                    If arrIDBMarks(13) = "X" Then
                                        Print(F2, "--(ERROR) Mark already listed as destroyed (X) in the NGS IDB")
                                        PrintLine(F2, " condition code [" & CCode & "].")
                                        PrntSSNErr(F2)
                                    End If
                                    ' When no designation matches, dtIDBDate keeps the date from the
                                    ' last match and that value is passed to ChkDescHdr.
                                    dtIDBDate = CnvDt2(Trim(arrIDBMarks(10)))
                                    Exit Do
                                End If
                            End If
                            intCount += 1S
                            If intCount > UBound(arrIDBData) Then Exit Do
                        Loop

                    Else

                        ReDim arrIDBMarks(35)

                    End If

                    'update progress bar
                    frmMain.sbStatusBar.Items(0).Text = "Checking Description for SSN: " & Str(SSN)


                    ' strTextStat and strMCode from this description are used by ChkDescText for
                    ' its T records, and strRptType is stored per SSN below.
                    ChkDescHdr(strD1, strTextStat, strMCode, strRptType, blnTWMk, dtIDBDate, F2)

                    ' The scale (columns 206-207) and link (columns 211-235) are kept for checking
                    ' the position record that follows.
                    strScale = Mid(strD1, 206, 2)
                    strLink = Mid(strD1, 211, 25)

                    strDescSSN(SSN) = strRptType
                    blnV = False
                    intDesc += 1S

                Case "G"

                    GetFixedString(strDescRec, 16, F1)
                    strD1 = "G" & strDescRec
                    ChkUdgMark(strD1, F2)
                    intG += 1S

                Case "H"

                    GetFixedString(strDescRec, 57, F1)
                    strD1 = "H" & strDescRec
                    ChkReset(strD1, F2, blnPre1986)
                    intH += 1S

                Case "J"

                    GetFixedString(strDescRec, 83, F1)
                    intJ += 1S

                Case "K"

                    GetVarString(strDescRec, F1)
                    intK += 1S

                Case "L"
                    ' Set before the L record is read. The T branch relies on an L record having
                    ' appeared earlier for the same SSN.
                    blnPos(SSN) = True ' have position for the ssn
                    GetFixedString(strDescRec, 45, F1)
                    strD1 = "L" & strDescRec
                    ChkMkPos(strD1, strScale, strLink, F2)

                    intL += 1S
                Case "M"

                    GetFixedString(strDescRec, 31, F1)

                    intM += 1S

                Case "T"
                    blnTRec(SSN) = True

                    GetVarString(strDescRec, F1)
                    strD1 = "T" & strDescRec
                    If Len(strDescRec) > 0 Then
                        ' The last character of the text is dropped before checking. Empty text
                        ' skips the check.
                        strDescRec = Left(strDescRec, Len(strDescRec) - 1)
                        ChkDescText(strDescRec, strTextStat, strMCode, F2, blnSupThreeChk)
                    End If

                    ' This error is printed once for each T record read while the SSN has no
                    ' position.
                    If blnPos(SSN) = False Then PrintLine(F2, "--(ERROR) No position record found.") : PrntSSNErr(F2)

                    intT += 1S
                Case "V"
                    blnV = True
                    GetFixedString(strDescRec, 7, F1)

                    strD1 = "V" & strDescRec

                    ChkVMk(strD1, strDesig, blnTWMk, F2)

                    intV += 1S
                ' Bare CR or LF characters between records are consumed and ignored.
                Case vbCr, vbLf

            End Select
        Loop


        ' The last description has no following @ record to trigger its checks, so its position
        ' and text checks are repeated here.
        If SSN > 0S Then
            If blnPos(SSN) = False Then
                PrintLine(F2, "--(ERROR) No position record found.")
                PrntSSNErr(F2)
            End If
            blnTWMk = False
            Select Case CCode
                Case "O", "S", "X", "Y"
                    If blnTRec(SSN) = False Then
                        Print(F2, "--(ERROR) Descriptive text cannot be blank for")
                        PrintLine(F2, " condition code [" & CCode & "].")
                        PrntSSNErr(F2)
                    End If
            End Select
        End If

        PrintLine(F2, New String("-"c, 80))
        PrintLine(F2, "END OF WINDESC CHECK LISTING   DESCRIPTIONS PROCESSED:" & CStr(NumDesc))
        PrintLine(F2, "NUMBER OF HEADER (D) RECORDS FOUND:             " & intD.ToString, TAB(55), "ALLOWED: 1")
        PrintLine(F2, "NUMBER OF PROJ TITLE (A) RECORDS FOUND:         " & intA.ToString, TAB(55), "ALLOWED: 1")
        PrintLine(F2, "NUMBER OF PROJ COMMENT (B) RECORDS FOUND:       " & intB.ToString, TAB(55), "ALLOWED: 0-1")
        PrintLine(F2, "NUMBER OF DESC HEADER (@) RECORDS FOUND:        " & intDesc.ToString, TAB(55), "ALLOWED: 1-9999")
        PrintLine(F2, "NUMBER OF UNDERGROUND MK (G) RECORDS FOUND:     " & intG.ToString, TAB(55), "ALLOWED: 0-9999")
        PrintLine(F2, "NUMBER OF RESET (H) RECORDS FOUND:              " & intH.ToString, TAB(55), "ALLOWED: 0-9999")
        PrintLine(F2, "NUMBER OF BOX SCORE (J) RECORDS FOUND:          " & intJ.ToString, TAB(55), "ALLOWED: 0")
        PrintLine(F2, "NUMBER OF RECOVERY HISTORY (K) RECORDS FOUND:   " & intK.ToString, TAB(55), "ALLOWED: 0")
        PrintLine(F2, "NUMBER OF POSITION (L) RECORDS FOUND:           " & intL.ToString, TAB(55), "ALLOWED: 1-9999")
        PrintLine(F2, "NUMBER OF ORTHOMETRIC HEIGHT (M) RECORDS FOUND: " & intM.ToString, TAB(55), "ALLOWED: 0-9999")
        PrintLine(F2, "NUMBER OF DESCRIPTIVE TEXT (T) RECORDS FOUND:   " & intT.ToString, TAB(55), "ALLOWED: 1-9999")
        PrintLine(F2, "NUMBER OF VERTICAL MARK (V) RECORDS FOUND:      " & intV.ToString, TAB(55), "ALLOWED: 0-9999")
        PrintLine(F2, "ERRORS:" & NumErrs.ToString)
        PrintLine(F2, "WARNINGS:" & NumWarn.ToString)

        PrintLine(F2, "THE FOLLOWING DESCRIPTIONS ARE MARKED FOR LOADING:")
        ' Lists every SSN with a report type other than "X", 16 per line. For example, 17 such
        ' SSNs give 16 on the first line and 1 on the second.
        For intDvt = 1S To 9999S
            If strDescSSN(intDvt) <> "X" And strDescSSN(intDvt) <> "" Then
                Print(F2, intDvt.ToString("0000") & " ")
                intAccum += 1S
                If intAccum = 16S Then PrintLine(F2, "") : intAccum = 0S
            End If
        Next intDvt

        PrintLine(F2, "")
        PrintLine(F2, "THE FOLLOWING DESCRIPTIONS WILL NOT BE LOADED:")

        ' intAccum is not reset between the two lists, so line breaks here continue the count from
        ' the first list.
        For intDvt = 1S To 9999S
            If strDescSSN(intDvt) = "X" Then
                Print(F2, intDvt.ToString("0000") & " ")
                intAccum += 1S
                If intAccum = 16S Then
                    PrintLine(F2, "")
                    intAccum = 0S
                End If
            End If
        Next intDvt

        PrintLine(F2, "")

        ' The load status appears only for in-house users and depends only on NumErrs.
        If blnInHse = True Then
            If NumErrs = 0 Then
                PrintLine(F2, "LOAD STATUS: READY")
            Else
                PrintLine(F2, "LOAD STATUS: NOT READY")

            End If
        End If
        PrintLine(F2, "COMPLETED: " & Date.Now.ToString("HH:mm:ss") & " " & Date.Today.ToString("ddd dd MMMM yyyy"))

        ' The stamp is "CHKDLOAD01.00.00" followed by today's date as yyyyMMdd, 24 characters in
        ' all. It is written into F1 at position 11 only when an in-house run has no errors.
        If blnInHse = True And NumErrs = 0 Then
            strDate = Date.Today.ToString("yyyyMMdd")
            strDescRec = "CHKDLOAD01.00.00" & strDate

            FilePut(F1, strDescRec, 11, False)

        End If


    End Sub

End Module
