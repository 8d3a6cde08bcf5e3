Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	
    Private Sub CreateAnAdjustmentFileToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim InstRecs(999) As String
        Dim P1, P2, PCount As Short
        ' Maps a description record's SSNum value to its 1-based position among the written
        ' points; station numbers from H records are looked up here to print two-digit indices.
        Dim StaIndex(9999) As Short
        Dim DATFile, LCode, PC As Short
        Dim PI, PLa As Single
        Dim TDesig As String
        Dim RFile(), strErr, FNew As String
        Dim BDesLen As Short
        Dim TDr As Single
        Dim AnsBut As MsgBoxResult
        Dim TPinNum, PFrDes, PToDes As Short
        Dim TLat, TLong, TOHt, tsta, TGHt, TPCS, THO As String
        Dim strConst As String
        Dim strWRec As String
        Dim strJobRec As String
        Dim tTemp As Single
        Dim tHumid As Single
        Dim tWetTemp As Single
        Dim PLn, NumPnts As Short

        ' Len of the Desc structure is its fixed record length, used both to count records in
        ' DesFile and as the random-access record length.
        BDesLen = Len(Desc)

        ' A failing file call, an out-of-range array index or a Short overflow jumps to
        ' ErrorHandler, which closes all open files and reports the error.
        On Error GoTo ErrorHandler

        ReDim RFile(0)
        FTA(TraFileName, RFile, FNew, strErr, False)
        ' A non-empty strErr jumps to the handler, which shows strErr with the error.
        If strErr <> "" Then GoTo ErrorHandler
        'trap for no tra file; error trap exits but then need to test for no tra
        If VB.Right(LCase(TraFileName), 4) = ".tra" Then
            ' The path is lowercased before the replace, so "C:\Job\A.TRA" becomes "c:\job\a.dat".
            FNew = Replace(LCase(TraFileName), ".tra", ".dat")
        Else
            MsgBox("Traverse file not found!")
            Exit Sub
        End If

        If File.Exists(FNew) Then
            AnsBut = MsgBox(".dat file exists.  Overwrite?", MsgBoxStyle.YesNo, "Create .dat file")
            If AnsBut = MsgBoxResult.No Then
                Exit Sub
            Else
                ' The old file goes to the recycle bin, so FileOpen below starts an empty file.
                My.Computer.FileSystem.DeleteFile(FNew, FileIO.UIOption.OnlyErrorDialogs,
                                              FileIO.RecycleOption.SendToRecycleBin)
            End If
        End If
        DATFile = FreeFile()
        FileOpen(DATFile, FNew, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)

        ReadTravFile(strErr, strJobRec)

        ' Header line: a blank, characters 3 to 22 of the job record, the county, then the state
        ' at column 42; Print leaves the line open until PrintLine ends it.
        Print(DATFile, " ")
        Print(DATFile, Mid(strJobRec, 3, 20))
        Print(DATFile, gblCounty)
        PrintLine(DATFile, TAB(42), gblState)

        ' Record count is file length over record length; 3000 bytes with 100-byte records gives
        ' 30, and CShort raises an error past 32767.
        NumPnts = CShort(FileLen(DesFile) / BDesLen)
        If NumPnts > 2 Then
            LCode = FreeFile()
            FileOpen(LCode, DesFile, OpenMode.Random, , OpenShare.Shared, BDesLen)
            ' Record 1 is never written as a point; it only supplies the station tag put at column
            ' 2 of every point line, joined from characters 35-37 and 38-45 of its text.
            FileGet(LCode, Desc, 1)
            tsta = Trim(Mid(Desc.DescriptiveText, 35, 3)) & Trim(Mid(Desc.DescriptiveText, 38, 8))
            For PC = 2 To NumPnts
                FileGet(LCode, Desc, PC)
                ' Record 2 gets position 1, record 3 position 2, and so on.
                PCount = PCount + 1
                '12/7/06 was '1' - Start point; should be 2.
                StaIndex(Val(Desc.SSNum)) = PCount

                TDesig = Trim(RemNull(Desc.Designation))
                TLat = RemNull(Desc.Latitude)
                ' Drops the seventh character of the stored latitude, keeping eleven characters;
                ' longitude below drops the eighth, keeping twelve.
                TLat = VB.Left(TLat, 6) & Mid(TLat, 8, 5)
                TLong = RemNull(Desc.Longitude)
                TLong = VB.Left(TLong, 7) & Mid(TLong, 9, 5)
                TOHt = RemNull(Desc.OHt)
                TOHt = Fmt4(TOHt, "###0.###")
                ' Removing the point leaves the height digits with an implied decimal place.
                TOHt = Replace(TOHt, ".", "")
                TGHt = RemNull(Desc.GHt)
                TGHt = Fmt4(TGHt, "###0.###")
                TGHt = Replace(TGHt, ".", "")
                TPCS = Trim(RemNull(Desc.SPCSZone1))
                THO = Trim(RemNull(Desc.HOrder))
                Print(DATFile, TAB(2), tsta)
                Print(DATFile, TAB(7), TDesig)
                Print(DATFile, TAB(37), TLat)
                Print(DATFile, TAB(48), TLong)
                Print(DATFile, TAB(60), TOHt)
                Print(DATFile, TAB(67), TGHt)
                Print(DATFile, TAB(74), TPCS)
                Print(DATFile, TAB(79), THO)
                ' Each point line ends with record type 3 after its fixed columns.
                PrintLine(DATFile, "3")
            Next
            FileClose(LCode)
            PrintLine(DATFile, "")
        End If

        ' This first pass must finish before the D pass, because D lines read InstRecs by pin number.
        ' The pin is a 3-digit field, so it always fits in InstRecs(0 to 999).
        For PC = LBound(RFile) To UBound(RFile)
            Select Case VB.Left(RFile(PC), 1)
                Case "I"
                    TPinNum = Val(Mid(RFile(PC), 46, 3))
                    InstRecs(TPinNum) = RFile(PC)
                    ' The point code is characters 50-52 of the instrument record.
                    PLn = Val(Mid(InstRecs(TPinNum), 50, 3))
                    ' A code outside these ranges, such as 1 to 419 or 900 and up, writes no point
                    ' line. InstRecs still keeps the record for later lookups.
                    Select Case (PLn)
                        Case 0   'Computed
                            Print(DATFile, "R99")
                            Print(DATFile, Mid(InstRecs(TPinNum), 31, 6))
                            ' Each line is a three-character prefix chosen by code range,
                            ' characters 31-36 of the record, then characters 3-29 at column 15.
                            PrintLine(DATFile, TAB(15), Mid(InstRecs(TPinNum), 3, 27))
                        'GPS w Ortho Ht
                        Case 420 To 423
                            Print(DATFile, "R90")
                            Print(DATFile, Mid(InstRecs(TPinNum), 31, 6))
                            PrintLine(DATFile, TAB(15), Mid(InstRecs(TPinNum), 3, 27))
                        'GPS Ellipsoid Height Only
                        Case 440 To 443
                            Print(DATFile, "R92")
                            Print(DATFile, Mid(InstRecs(TPinNum), 31, 6))
                            PrintLine(DATFile, TAB(15), Mid(InstRecs(TPinNum), 3, 27))
                        Case 500 To 899 '500-899 Other
                            Print(DATFile, "P00")
                            Print(DATFile, Mid(InstRecs(TPinNum), 31, 6))
                            Print(DATFile, TAB(11), "0")
                            PrintLine(DATFile, TAB(15), Mid(InstRecs(TPinNum), 3, 27))
                    End Select
            End Select
        Next

        PrintLine(DATFile, "")
        For PC = LBound(RFile) To UBound(RFile)
            REM TShot - complete sight
            Select Case VB.Left(RFile(PC), 1)
                Case "D"
                    PFrDes = Val(Mid(RFile(PC), 46, 3))
                    PToDes = Val(Mid(RFile(PC), 56, 3))

                    ' P1 and P2 come from the most recent H record; before any H record both are
                    ' 0, so StaIndex(0) is written.
                    Print(DATFile, StaIndex(P1).ToString("00"))
                    Print(DATFile, StaIndex(P2).ToString("00"))
                    Print(DATFile, Mid(RFile(PC), 61, 2)) 'degree
                    Print(DATFile, Mid(RFile(PC), 64, 2)) 'min
                    Print(DATFile, Mid(RFile(PC), 69, 2)) 'sec
                    Print(DATFile, Mid(RFile(PC), 72, 2)) 'reverse deg
                    Print(DATFile, Mid(RFile(PC), 75, 2)) 'reverse min
                    ' Character 40 of the D record is the observation mode; every mode but T
                    ' writes the full from/to block using PLa and PI from the last H record.
                    If Mid(RFile(PC), 40, 1) <> "T" Then
                        Print(DATFile, "00")
                        Print(DATFile, Mid(InstRecs(PFrDes), 31, 6))
                        Print(DATFile, TAB(25), Mid(InstRecs(PFrDes), 93, 4))
                        Print(DATFile, TAB(35), Fmt(PLa, "0.000"))
                        Print(DATFile, TAB(40), "00")
                        Print(DATFile, TAB(42), Mid(InstRecs(PToDes), 31, 6))
                        TDr = Val(Mid(InstRecs(PToDes), 90, 7))
                        strConst = Fmt(TDr, "#0.0000")
                        ' Removing the point leaves the distance as digits with four implied
                        ' decimals.
                        strConst = Replace(strConst, ".", "")
                        Print(DATFile, TAB(48), strConst)
                        Print(DATFile, TAB(60), Fmt(PI, "0.000"))
                    Else
                        PLn = Val(Mid(InstRecs(PFrDes), 50, 3))
                        Select Case PLn
                            Case 420 To 423
                                Print(DATFile, "90")
                            Case 440 To 443
                                Print(DATFile, "92")
                            Case Else
                                Print(DATFile, "00")
                        End Select
                        Print(DATFile, Mid(InstRecs(PFrDes), 31, 6))
                    End If
                    ' Characters 11-19 of the D record follow whichever branch ran.
                    Print(DATFile, Mid(RFile(PC), 11, 9))
                    Select Case Mid(RFile(PC), 40, 1)
                        ' Compass mode writes two lines: the observation ending in type 1, then a
                        ' weather line ending in type 2 built from the last W record.
                        Case " ", "U" 'compass mode
                            Print(DATFile, TAB(74), " ")
                            PrintLine(DATFile, TAB(80), "1")
                            Print(DATFile, StaIndex(P1).ToString("00"))
                            Print(DATFile, StaIndex(P2).ToString("00"))
                            Print(DATFile, Mid(strWRec, 61, 2)) 'degree
                            Print(DATFile, Mid(strWRec, 64, 2)) 'min
                            Print(DATFile, Mid(strWRec, 69, 2)) 'sec
                            Print(DATFile, Mid(strWRec, 72, 2)) 'reverse deg
                            Print(DATFile, Mid(strWRec, 75, 2)) 'reverse min 
                            ' Temperature is written twice, each followed by C; it is already
                            ' Celsius because the W handler converts Fahrenheit.
                            Print(DATFile, TAB(15), tTemp.ToString("#0.0"))
                            Print(DATFile, TAB(20), "C")
                            Print(DATFile, TAB(21), tTemp.ToString("#0.0"))
                            Print(DATFile, TAB(26), "C")
                            Print(DATFile, TAB(33), Mid(strWRec, 12, 6))
                            ' Characters 18-19 of the W record pick the unit flag at column 52;
                            ' any other code writes nothing there.
                            If Mid(strWRec, 18, 2) = "IN" Or Mid(strWRec, 18, 2) = "MB" Then
                                Print(DATFile, TAB(52), " ")
                            ElseIf Mid(strWRec, 18, 2) = "MM" Then
                                Print(DATFile, TAB(52), "M")
                            End If
                            PrintLine(DATFile, TAB(80), "2")
                        'console/total
                        Case "E", "H"
                            ' These modes end the line with only their flag at column 74 and a
                            ' blank at column 80.
                            Print(DATFile, TAB(74), "H")
                            PrintLine(DATFile, TAB(80), " ")
                        Case "G" 'GPS
                            Print(DATFile, TAB(74), "G")
                            PrintLine(DATFile, TAB(80), " ")
                        Case "R" 'receiver
                            Print(DATFile, TAB(74), "R")
                            PrintLine(DATFile, TAB(80), " ")
                        Case "S" 'scale             
                            Print(DATFile, TAB(74), "S")
                            PrintLine(DATFile, TAB(80), " ")
                        Case "T" 'instrument not leveled
                            ' T writes the same H flag as E and H but closes with 0 instead of a
                            ' blank.
                            Print(DATFile, TAB(74), "H")
                            PrintLine(DATFile, TAB(80), "0")
                    End Select
                Case "H"
                    ' These values stay in force for every following D record until the next H
                    ' record replaces them.
                    P1 = Val(Mid(RFile(PC), 2, 4))
                    P2 = Val(Mid(RFile(PC), 6, 4))
                    ' PLa and PI each add two fields of the H record; 1.5 and 0.25 give 1.75.
                    PLa = Val(Mid(RFile(PC), 11, 8)) + Val(Mid(RFile(PC), 28, 7))
                    PI = Val(Mid(RFile(PC), 20, 8)) + Val(Mid(RFile(PC), 35, 7))
                Case "W"
                    strWRec = RFile(PC)
                    ' Temperature is characters 5-9, with its unit letter at 10.
                    tTemp = Val(Mid(strWRec, 5, 5))
                    'convert if in Fahrenheit
                    If Mid(strWRec, 10, 1) = "F" Then tTemp = FtoC(tTemp)
                    tHumid = Val(Mid(strWRec, 21, 3))
                    tWetTemp = TWet(tTemp, tHumid)
            End Select
        Next
        PrintLine(DATFile, "")
        ' With no file number, FileClose closes every open file.
        FileClose()
        MsgBox("File created!")
        Exit Sub
ErrorHandler:
        ' Closing all files here also closes the description file if the error came inside its
        ' loop.
        FileClose()
        MsgBox(Err.Description & vbCrLf & strErr)
        ' The error is recorded through SaveErrorInfo together with strErr and the form name.
        SaveErrorInfo((Err.Description), strErr, Name, "frmMain.CreateAnAdjustmentFileToolStripMenuItem.Click")
    End Sub
End Class
