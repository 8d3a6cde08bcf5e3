Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gets the baseline's published distances from a file or from grid entry saved as a file, and
    ''' pairs each with an observed distance from the tra file. It then fits a constant error and a
    ''' scale error to the differences by least squares, writes a .rpt report beside the tra file
    ''' and shows it with ViewFile.
    ''' </summary>
    Private Sub mnuAnalyze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAnalyze.Click

        ' ******************************************************************
        ' ** Analyze observations to a specific instrument
        ' ******************************************************************

        Dim arrDesig(9999) As String
        Dim FT() As String
        Dim arrElev(9999) As Double
        Dim arrInst(999) As String
        Dim intJSI As Integer
        Dim sngFixedError As Single
        Dim sngDy As Single
        Dim sngDysq, sngDydist, sngDyres, sngDistsq, sngRessq As Double
        Dim sngInvPt, sngScDist, sngCr, sngSumD2, sngBypCorr, sngsumDR, sngBypDzsq As Double
        Dim sngT, sngDF, sngMeanDiff, sngTConst As Double
        Dim sngCn(210) As Double
        Dim strMsg As String = ""
        Dim strFileType As String = ""
        Dim strSpec As String = ""
        Dim y, w, x, intObs As Short
        Dim lngSum2, lngSumresid, lngSumtotresid, lngTotsq As Double
        Dim strErrRpt As String = ""
        Dim strBLDesig As String = ""
        Dim strSepChar As String = ""
        Dim Iend As Short
        ' The starting value -999 is replaced by the prompt loop further down, which accepts only
        ' 1 to 10.
        Dim intPPMError As Short = -999
        Dim strOutFile As String = ""
        Dim strInstName As String = ""
        Dim SlopeDist, HorzDist As Double
        Dim sngVarinst, sngCdy, sngCorr, sngSlopeErr, sngConstErr, sngSlopeDistErr, FVar As Double
        Dim strPublineinst As String = ""
        Dim strfile As String = ""
        ' PubLine and arrTraFile start with one element and are filled by FTA with the lines of
        ' each file.
        Dim PubLine(0) As String
        Dim arrTraFile(0) As String

        ' Runtime errors and every explicit GoTo with strMsg set end in Err_Sb, which closes files
        ' and reports.
        On Error GoTo Err_Sb

        ' TraFileName is form-level state set elsewhere; it supplies both the observations and the
        ' report name.
        If TraFileName = "" Then

            strMsg = "No tra file specified"
            GoTo Err_Sb

        End If

        Do

            ' Val turns a cancel or a blank into 0, which ends the command at the next line;
            ' non-numeric text also becomes 0.
            Iend = Val(InputBox("How many points are on this baseline?", "Check EDM", "4"))

            If Iend = 0 Then Exit Sub

            If Iend > 2 And Iend < 16 Then Exit Do

            MsgBox("Number of points must be between 3 and 15!")

        Loop

        ' The number of distinct point pairs, e.g. 4 points give 4*3/2 = 6 distances and 15 points
        ' give 105. n(n-1) is always even, so the Short holds it exactly.
        Dim DistDim As Short = Iend * (Iend - 1) / 2

        ' Slot w holds one pair: its from and to stations, its published distance and the observed
        ' distance found for it.
        Dim StaK(DistDim - 1) As Short
        Dim StaL(DistDim - 1) As Short
        Dim PubDist(DistDim - 1) As Double
        Dim ObsDist(DistDim - 1) As Double

        ' Both branches end with strfile naming a file, so published data is always parsed by the
        ' same code below.
        If MsgBox("Input published data from a file?", vbYesNo, "Analyze CBL Measurements") = vbYes Then

            With OFD1
                .FileName = ""
                .Filter = "All Files (*.*)|*.*"
                .Title = "Open file of published distances"
                .InitialDirectory = GetSetting(My.Application.Info.Title, "Settings", "LastTraDirectory", "")
                .DefaultExt = "hds"
                .ShowDialog()

            End With

            ' FileName was cleared before ShowDialog, so an empty name means the dialog was
            ' cancelled.
            If OFD1.FileName = "" Then

                Exit Sub

            End If

            strfile = OFD1.FileName

        Else

            ' The grid gets one row for each expected pair.
            dlgInputPubData.DGV1.RowCount = DistDim
            dlgInputPubData.ShowDialog()

            If dlgInputPubData.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub

            With SFD1

                .Title = "Save baseline data file"
                .InitialDirectory = GetSetting(My.Application.Info.Title, "Settings", "LastTraDirectory", "")
                .DefaultExt = ".hds"
                ' The dialog keeps the last name it gave, so a cancel ends the command without writing.
                If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub

            End With

            strfile = SFD1.FileName

            x = FreeFile()

            FileOpen(x, strfile, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)

            ' Rows with an empty first cell are skipped. The others are written as
            ' "from,to,distance", the comma form that the parser below detects first.
            For Each objRow As DataGridViewRow In dlgInputPubData.DGV1.Rows

                If Not IsNothing(objRow.Cells(0).Value) Then
                    PrintLine(x, objRow.Cells(0).Value.ToString & "," & CStr(objRow.Cells(1).Value) & "," & _
                                CStr(objRow.Cells(2).Value))

                End If

            Next

            FileClose(x)

        End If

        ' A blank entry becomes 0 through Val; the value is passed to the distance routines and
        ' also names the report file.
        intJSI = Val(InputBox("Enter Instrument JSI" & vbCrLf & "or blank for all instruments", "Adjust"))

        FTA(strfile, PubLine, strFileType, strMsg, False)

        If strMsg <> "" Then GoTo Err_Sb

        FTA(TraFileName, arrTraFile, strFileType, strMsg, False)

        If strMsg <> "" Then GoTo Err_Sb

        ' Problems reported in strErrRpt stop the command before any published line is paired.
        CorrectSlopeDist(arrTraFile, arrInst, arrDesig, arrElev, intJSI, strBLDesig, strErrRpt)

        If strErrRpt <> "" Then GoTo Err_Sb

        ' The separator is chosen per line with comma first, then space, then pipe. strSepChar is
        ' not cleared, so a line containing none of them is split with the last separator found.
        For y = LBound(PubLine) To UBound(PubLine)

            If InStr(PubLine(y), ",") > 0 Then

                strSepChar = ","

            Else

                If InStr(PubLine(y), " ") > 0 Then

                    strSepChar = " "

                Else

                    If InStr(PubLine(y), "|") > 0 Then

                        strSepChar = "|"

                    End If

                End If

            End If

            If strSepChar <> "" Then

                FT = Split(PubLine(y), strSepChar)

                ' Only lines with exactly three fields are used, and only while a slot is free.
                ' For example "1,3,150.0123" gives stations 1 and 3 with 150.0123 published; w
                ' starts at 0.
                If UBound(FT) = 2 And UBound(StaK) >= w Then

                    StaK(w) = Val(FT(0))
                    StaL(w) = Val(FT(1))
                    PubDist(w) = Val(FT(2))
                    ' A lookup that leaves strMsg set with "E" is retried with "U"; strMsg after
                    ' the second call decides whether the command stops.
                    GetDistance(arrTraFile, intJSI, StaK(w), StaL(w), "E", SlopeDist, HorzDist, ObsDist(w), strMsg)

                    If strMsg <> "" Then GetDistance(arrTraFile, intJSI, StaK(w), StaL(w), "U", SlopeDist, HorzDist, ObsDist(w), strMsg)
                    If strMsg <> "" Then GoTo Err_Sb

                    w += 1

                End If

            End If

        Next y

        ' Every pair must be matched, e.g. a 4-point baseline needs exactly 6 usable lines.
        If w <> DistDim Then

            strMsg = "A " + Iend.ToString + " point baseline must have " + DistDim.ToString + " published distances"
            GoTo Err_Sb

        End If

        Do

            ' Accepted values lie strictly between 0 and 10.999..., so 2.5 is kept; cancel gives 0
            ' and asks again.
            sngFixedError = Val(InputBox("Enter the manufacturer's stated fixed error in mm:", "Calibrate", "2"))

            If sngFixedError > 0 And sngFixedError < 11 Then Exit Do

            MsgBox("Invalid entry!  Please try again")

        Loop

        Do

            ' Val's result is rounded into the Short, so 0.4 becomes 0 and is rejected, while 10.4
            ' becomes 10 and is accepted.
            intPPMError = Val(InputBox("Enter the manufacturer's stated error in PPM:", "Calibrate", "2"))

            If intPPMError > 0 And intPPMError < 11 Then Exit Do

            MsgBox("Invalid entry!  Please try again")

        Loop


        For y = LBound(arrTraFile) To UBound(arrTraFile)

            ' The first line starting with "J" supplies the name: characters 3 to 40 trimmed, plus
            ' characters 61 to 70.
            If Strings.Left(arrTraFile(y), 1) = "J" Then strInstName = Trim(Mid(arrTraFile(y), 3, 38)) & " " & Mid(arrTraFile(y), 61, 10) : Exit For

        Next y

        ' Every ".tra" in the path is replaced without regard to case, e.g. "C:\Job\site.tra" with
        ' JSI 12 becomes "C:\Job\site-12.rpt".
        strOutFile = Replace(TraFileName, ".tra", "-" & intJSI.ToString + ".rpt", 1, -1, CompareMethod.Text)

        x = FreeFile()

        FileOpen(x, strOutFile, OpenMode.Output, OpenAccess.Default, OpenShare.Shared)

        PrintLine(x, "")
        PrintLine(x, strInstName)
        PrintLine(x, "      INSTRUMENT NUMBER: " & intJSI.ToString)
        PrintLine(x, "      MANUFACTURER'S SPECIFICATIONS: " & sngFixedError.ToString & " MM")
        PrintLine(x, "                                   + " & intPPMError.ToString("###.#") & " PPM")

        ' Each pair is weighted by 1/sngInvPt, the variance in mm² from the specifications. For
        ' 1000 m at 2 mm + 2 PPM, sngScDist is 1 km, sngInvPt = 4 + 4 = 8 and the weight is 1/8.
        For y = 0 To DistDim - 1

            If intPPMError <> -999.999 Then

                intObs = intObs + 1

                ' The difference is in mm and the distance in km, so a slope fitted in mm per km
                ' reads directly as PPM.
                sngDy = (PubDist(y) - ObsDist(y)) * 1000

                sngScDist = PubDist(y) / 1000

                sngInvPt = ((sngScDist * intPPMError) ^ 2 + sngFixedError ^ 2)

                ' These are weighted normal-equation sums for dy = a + b·d: Σw·d, Σw·d², Σw·dy,
                ' Σw·d·dy, Σw·dy² and Σw.
                sngCr = sngCr + sngScDist / sngInvPt

                sngSumD2 = sngSumD2 + sngScDist ^ 2 / sngInvPt

                sngBypCorr = sngBypCorr + sngDy / sngInvPt

                sngsumDR = sngsumDR + sngScDist * sngDy / sngInvPt

                sngDysq = sngDysq + sngDy ^ 2 / sngInvPt

                sngDistsq = sngDistsq + 1 / sngInvPt

            Else

                ' This branch keeps unweighted sums in meters, with differences stored in sngCn
                ' from index 1; 210 slots cover the 105 pairs of a 15-point baseline.
                intObs = intObs + 1

                sngCn(intObs) = PubDist(y) - ObsDist(y)

                lngSumtotresid = lngSumtotresid + PubDist(y)

                lngTotsq = lngTotsq + PubDist(y) ^ 2

                lngSum2 = lngSum2 + sngCn(intObs)

                lngSumresid = lngSumresid + (PubDist(y) * sngCn(intObs))

            End If

        Next y

        ' The fit has two unknowns, and its variance divides by intObs - 2, so at least 3
        ' observations are required.
        If intObs < 3 Then

            strMsg = "SORRY there are only " & intObs.ToString & " good observations in the .tra file" & vbCrLf & _
                        "At least 3 observations are needed for this procedure!"
            GoTo Err_Sb

        End If

        If intPPMError <> -999.999 Then

            ' Determinant of the 2x2 normal matrix: Σw·Σw·d² − (Σw·d)².
            sngDF = sngDistsq * sngSumD2 - sngCr ^ 2

            ' Cramer's rule gives the slope in PPM and, on the next line, the intercept in mm,
            ' which is then converted to meters.
            sngSlopeErr = (sngDistsq * sngsumDR - sngCr * sngBypCorr) / sngDF

            sngBypDzsq = (sngSumD2 * sngBypCorr - sngCr * sngsumDR) / sngDF

            sngFixedError = sngBypDzsq / 1000

            ' Weighted residual sum of squares over intObs - 2 degrees of freedom gives the
            ' variance of unit weight.
            FVar = (sngDysq - (sngsumDR * sngSlopeErr + sngBypCorr * sngBypDzsq)) / (intObs - 2)

            ' Standard errors come from the inverted normal matrix scaled by FVar: Σw/det for
            ' scale and Σw·d²/det for the constant. Covariance uses Σw·d/det, and the correlation
            ' divides it by both errors.
            sngSlopeDistErr = Math.Sqrt(sngDistsq / sngDF * FVar)

            sngConstErr = Math.Sqrt(sngSumD2 / sngDF * FVar)

            sngCdy = sngCr / sngDF * FVar

            sngCorr = sngCdy / (sngSlopeDistErr * sngConstErr)

            PrintLine(x, "")
            PrintLine(x, "")
            PrintLine(x, "    SCALE ERROR                   = " & Format(sngSlopeErr, "####.####") & " PPM")
            PrintLine(x, "    STANDARD ERROR OF SCALE       = " & Format(sngSlopeDistErr, "####.####") & " PPM")
            PrintLine(x, "")
            PrintLine(x, "    CONSTANT ERROR                = " & Format(sngFixedError, "####.####") & " METERS")
            PrintLine(x, "    STANDARD ERROR OF CONSTANT    = " & Format(sngConstErr / 1000, "####.####") & " METERS")
            PrintLine(x, "")
            PrintLine(x, "    VARIANCE OF UNIT WEIGHT       = " & Format(FVar, "####.####"))
            PrintLine(x, "    COVARIANCE                    = " & Format(sngCdy, "####.####"))
            PrintLine(x, "    CORRELATION                   = " & Format(sngCorr, "####.####"))

        Else

            ' Unweighted regression of difference on published distance in meters. Its slope is a
            ' ratio, which is why the report multiplies it by 1,000,000 to show PPM.
            sngMeanDiff = lngSum2 / intObs

            For y = 1 To intObs

                sngRessq = sngRessq + (sngCn(y) - sngMeanDiff) ^ 2

            Next y

            sngSlopeErr = (intObs * lngSumresid - (lngSumtotresid * lngSum2)) / (intObs * lngTotsq - lngSumtotresid ^ 2)

            sngFixedError = (lngTotsq * lngSum2 - (lngSumtotresid * lngSumresid)) / (intObs * lngTotsq - lngSumtotresid ^ 2)

            sngVarinst = (sngRessq - sngSlopeErr / intObs * (intObs * lngSumresid - lngSumtotresid * lngSum2)) / (intObs - 2)

            sngSlopeDistErr = Math.Sqrt((sngVarinst * intObs) / (intObs * lngTotsq - lngSumtotresid ^ 2))

            ' Each t value is an estimate divided by its own standard error.
            sngT = sngSlopeErr / sngSlopeDistErr

            sngConstErr = Math.Sqrt((sngVarinst * lngTotsq) / (intObs * lngTotsq - lngSumtotresid ^ 2))

            sngTConst = sngFixedError / sngConstErr

            PrintLine(x, "")
            PrintLine(x, "")
            PrintLine(x, "    SCALE ERROR                   = " & Format(sngSlopeErr * 1000000, "###.####") & " PPM")
            PrintLine(x, "    STANDARD ERROR OF SCALE       = " & Format(sngSlopeDistErr * 1000000, "###.####") & " PPM")
            PrintLine(x, "    STUDENT'S t TEST              = " & Format(sngT, "###.####"))
            PrintLine(x, "")
            PrintLine(x, "    CONSTANT ERROR                =   " & Format(sngFixedError, "#.####") & " METERS")
            PrintLine(x, "    STANDARD ERROR OF CONSTANT    =   " & Format(sngConstErr, "#.####") & " METERS")
            PrintLine(x, "    STUDENT'S t TEST              = " & Format(sngTConst, "###.####"))

        End If

        PrintLine(x, "")
        PrintLine(x, "")
        PrintLine(x, "")
        PrintLine(x, "         PUBLISHED     OBSERVED   DIFFERENCE  RESIDUAL")
        PrintLine(x, "          (METERS)     (METERS)    (METERS)   (METERS)")
        PrintLine(x, "")

        ' The scale is turned from PPM into a ratio per meter for the residuals, e.g. 3 PPM on
        ' 1000 m gives 0.003 m.
        sngSlopeErr = sngSlopeErr / 1000000

        For y = 0 To DistDim - 1

            sngDydist = PubDist(y) - ObsDist(y)

            ' Residual is the difference minus the fitted scale and constant parts, all in meters.
            sngDyres = sngDydist - (PubDist(y) * sngSlopeErr) - sngFixedError

            ' The TAB columns 10, 24, 35 and 47 line up under the header printed above.
            Print(x, TAB(10), Fmt(PubDist(y), "###0.0000"))
            Print(x, TAB(24), Fmt(ObsDist(y), "###0.0000"))
            Print(x, TAB(35), Fmt(sngDydist, "#0.0000"))
            PrintLine(x, TAB(47), Fmt(sngDyres, "#0.0000"))

        Next y

        FileClose(x)

        ' Display report

        ViewFile(strOutFile, True, 0, "Results", "N", False)

        Exit Sub

Err_Sb:

        ' With no argument FileClose closes every open file, including a half-written report.
        FileClose()

        ' After a GoTo jump Err.Description is empty, so only strMsg or strErrRpt carries the
        ' reason.
        MsgBox(Err.Description & vbCrLf & strMsg & vbCrLf & strErrRpt)

        SaveErrorInfo(Err.Description, strMsg, Name, "mnuAnalyze.Click")

    End Sub

    ''' <summary>
    ''' Downloads update.txt, then for each listed file fetches a missing copy or one older than the
    ''' listed date into the program folder. Each download is staged as Temp, or as CalibrateX.exe
    ''' for the executable, and is checked against the listed byte size before it replaces anything.
    ''' </summary>
    Private Sub mnuWebToolsUpdateProg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWebToolsUpdateProg.Click

        Dim z As Short
        Dim strFileType As String = ""
        Dim arrUpdateList() As String
        Dim FT() As String
        Dim aa As Integer
        Dim strMsg As String = ""
        Dim dtListed, dtLocal As DateTime
        Dim intSize As Integer
        Dim blnDone, blnExe As Boolean
        Dim strAboutVer As String = ""
        Dim strLastUpdate As String = ""

        On Error GoTo Err_Hand

        ' Every file name below is relative, so the working directory must be the program folder.
        ChDir(My.Application.Info.DirectoryPath)

        ' Leftovers from an earlier run are removed so that the existence checks below reflect
        ' only this run.
        If System.IO.File.Exists("update.txt") = True Then File.Delete("update.txt")

        If System.IO.File.Exists("CalibrateX.exe") = True Then File.Delete("CalibrateX.exe")

        If System.IO.File.Exists("CalibrateOld.exe") = True Then

            My.Computer.FileSystem.DeleteFile("CalibrateOld.exe", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, _
                    Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)

        End If

        If System.IO.File.Exists("Temp") = True Then File.Delete("Temp")

        ' For example major 3, minor 5 and revision "2" give "3.05.2". Val reads that as 3.05 and
        ' stops at the second dot.
        strAboutVer = My.Application.Info.Version.Major.ToString("0") & "." & My.Application.Info.Version.Minor.ToString("00") & "." & gblRevision

        Cursor.Current = Cursors.WaitCursor

        With dlgHttp

            ' Centres the download dialog over the main form.
            .Top = Me.Top + (Me.Height - .Height) \ 2
            .Left = Me.Left + (Me.Width - .Width) \ 2
            .Text = "Update Program"
            .strHttpFile = "update.txt"
            .strURL = BaseUrl & "/web/tools/updates/calibrate/update.txt"
            .lblStatus.Text = "Downloading update.txt"

            .StartHttpDownload()

        End With

        ' The presence of update.txt is the only success test for the list download.
        If System.IO.File.Exists("update.txt") Then

            ReDim arrUpdateList(0)

            FTA("update.txt", arrUpdateList, strFileType, strMsg, False)

            If strMsg <> "" Then GoTo Err_Hand

        Else

            strMsg = "Failed to download update.txt file!"
            GoTo Err_Hand

        End If

        ' The loop runs to UBound - 1, so the final array element is never processed.
        For z = LBound(arrUpdateList) To UBound(arrUpdateList) - 1

            If arrUpdateList(z) <> "" Then

                ' Fields are name, date, size in bytes and version, separated by comma plus space.
                FT = Split(arrUpdateList(z), ", ")

                ' A listed version above the running one stops the whole update before anything
                ' else is fetched.
                If Val(FT(3)) > Val(strAboutVer) Then

                    strMsg = "Your current Calibrate installation is out of date." & vbCrLf & "Obtain and install the latest version from the Contoso website."
                    GoTo Err_Hand

                End If

                ' Names that resolve outside the program folder are skipped.
                If Not IsInsideAppFolder(FT(0)) Then Continue For

                If System.IO.File.Exists(FT(0)) Then

                    dtListed = CDate(FT(1))

                    dtLocal = File.GetLastWriteTime(FT(0))

                    ' A local copy is replaced only when its last write time is earlier than the
                    ' listed date.
                    If dtLocal < dtListed Then

                        With dlgHttp
                            .Top = Me.Top + (Me.Height - .Height) \ 2
                            .Left = Me.Left + (Me.Width - .Width) \ 2
                            .Text = "Update Program"
                            ' Progress runs in KB. For 5000 bytes, 5000/1024 + 1 = 5.88 is rounded
                            ' to 6 here, while the integer division in the missing-file branch
                            ' gives 5.
                            .pbrPercent.Maximum = Val(FT(2)) / 1024 + 1

                            ' The running program's own file is staged as CalibrateX.exe and
                            ' swapped in after the loop; all other files go to Temp.
                            If FT(0) = "Calibrate.exe" Then

                                .strHttpFile = "CalibrateX.exe"
                                blnExe = True

                            Else

                                blnDone = True
                                .strHttpFile = "Temp"

                            End If

                            .strURL = BaseUrl & "/web/tools/updates/calibrate/" & FT(0)
                            .lblStatus.Text = "Downloading " & FT(0)

                            ' A failed download ends the command here without a message or a
                            ' LastUpdate entry.
                            If .StartHttpDownload() = False Then Exit Sub

                        End With

                        If FT(0) <> "Calibrate.exe" Then

                            ' On a size mismatch the old file stays, and the Temp file is removed
                            ' at the start of the next run.
                            intSize = FileLen("Temp")

                            If intSize <> Val(FT(2)) Then

                                MsgBox("File size check failed for " & FT(0) & "." & vbCrLf & "The file was not updated." & vbCrLf & "Please send email to: support@contoso.example", MsgBoxStyle.Exclamation, "Update files")

                            Else

                                ' The old copy goes to the recycle bin and is killed if it is
                                ' still there, so the rename cannot collide.
                                My.Computer.FileSystem.DeleteFile(FT(0), Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)

                                If System.IO.File.Exists(FT(0)) Then Kill(FT(0))

                                Rename("Temp", FT(0))

                            End If

                        Else

                            ' Deleting a bad CalibrateX.exe prevents the swap after the loop.
                            intSize = FileLen("CalibrateX.exe")

                            If intSize <> Val(FT(2)) Then

                                MsgBox("File size check failed for " & FT(0) & "." & vbCrLf & "The file was not updated." & vbCrLf & "Please send email to: support@contoso.example", MsgBoxStyle.Exclamation, "Update files")

                                If System.IO.File.Exists("CalibrateX.exe") Then Kill("CalibrateX.exe")

                            End If

                        End If

                    End If

                Else

                    ' A file missing locally is always downloaded; its result is judged only by
                    ' whether Temp exists and by its size.
                    With dlgHttp
                        .Top = Me.Top + (Me.Height - .Height) \ 2
                        .Left = Me.Left + (Me.Width - .Width) \ 2
                        .Text = "Update Program"
                        .pbrPercent.Maximum = Val(FT(2)) \ 1024 + 1

                        If FT(0) = "Calibrate.exe" Then

                            .strHttpFile = "CalibrateX.exe"
                            blnExe = True

                        Else

                            .strHttpFile = "Temp"
                            blnDone = True

                        End If

                        .strURL = BaseUrl & "/web/tools/updates/calibrate/" & FT(0)

                        .StartHttpDownload()

                    End With

                    If FT(0) <> "Calibrate.exe" And System.IO.File.Exists("Temp") Then

                        intSize = FileLen("Temp")

                        If intSize <> CDbl(FT(2)) Then

                            MsgBox("File size check failed for " & FT(0) & "." & vbCrLf & "The file was not updated." & vbCrLf & _
                                    "Please send email to: support@contoso.example", MsgBoxStyle.Exclamation, "Update files")

                            If System.IO.File.Exists("Temp") = True Then Kill("Temp")

                        Else

                            Rename("Temp", FT(0))

                        End If

                    End If

                End If

            End If

            aa = 0

        Next z

        If System.IO.File.Exists("update.txt") = True Then File.Delete("update.txt")

        ' CalibrateOld.exe is removed first so that the rename below has a free name.
        If System.IO.File.Exists("CalibrateOld.exe") = True Then Kill("CalibrateOld.exe")

        If System.IO.File.Exists("CalibrateX.exe") Then

            ' The running executable is renamed aside and the staged copy takes its name; the new
            ' version runs after a restart.
            Rename("Calibrate.exe", "CalibrateOld.exe")

            Rename("CalibrateX.exe", "Calibrate.exe")

            blnExe = True

        End If

        If System.IO.File.Exists("update.txt") = True Then Kill("update.txt")

        Cursor.Current = Cursors.Default

        If blnExe = True Then

            MsgBox("Calibrate.exe updated.  Please exit and restart program.", MsgBoxStyle.Exclamation, _
                   "Update Program")

        Else

            If blnDone Then

                MsgBox("Supporting files updated.")

            Else

                MsgBox("No files needed updating.")

            End If

        End If

        ' LastUpdate is saved only when the command ends normally.
        strLastUpdate = Now().ToString

        SaveSetting(My.Application.Info.Title, "Settings", "LastUpdate", strLastUpdate)

        Exit Sub

Err_Hand:

        Cursor.Current = Cursors.Default

        MsgBox(Err.Description & vbCrLf & strMsg)

        SaveErrorInfo(Err.Description, strMsg, Name, "mnuWebToolsUpdateProg.Click")

    End Sub

    ''' <summary>
    ''' Returns true only when strName resolves under the program folder. "data\x.txt" passes, while
    ''' "..\x.txt" and an absolute path elsewhere fail because Path.Combine keeps a rooted name.
    ''' </summary>
    Private Function IsInsideAppFolder(ByVal strName As String) As Boolean

        If String.IsNullOrEmpty(strName) OrElse strName.IndexOfAny(Path.GetInvalidPathChars()) >= 0 Then Return False

        Try
            ' The trailing separator stops a sibling such as "C:\App2" from matching a base of
            ' "C:\App".
            Dim strBase As String = Path.GetFullPath(My.Application.Info.DirectoryPath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim strFull As String = Path.GetFullPath(Path.Combine(strBase, strName))
            Return strFull.StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try

    End Function

End Class
