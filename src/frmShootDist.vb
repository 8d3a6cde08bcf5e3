Option Strict Off
Option Explicit On

''' <summary>
''' Measure (mnuMeas_Click sets the layout and shows the default instance): each Shoot measures
''' the line between two stations of the .des once; OK appends the mean of the shots to the .tra.
''' A manager shoots raw slope distances, with tribrach heights and the weather at both ends; a
''' baseline user shoots horizontal distances.
''' </summary>
Public Class frmShootDist

    Private intFromPt As Short
    Private intToPt As Short
    Private strInstRec As String = ""
    Private strReflRec As String = ""
    Private ReadOnly lstShots As New List(Of Double)

    ''' <summary>
    ''' mnuMeas sets the boxes and the layout and shows the form for every measurement, whether it
    ''' is already showing or not: each showing starts a new series.
    ''' </summary>
    Public Shadows Sub Show()
        lstShots.Clear()
        If blnManager Then lblDistance.Text = "CORRECTED SLOPE DIST"
        MyBase.Show()
    End Sub

    Private Sub btnShoot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShoot.Click
        Dim strCmd(0), strReply(0) As String
        Dim ErrMsg As String = ""
        Dim intStatus As Integer
        Dim intJSI As Short
        Dim dblMean As Double

        On Error GoTo Err_Handler
        If lstShots.Count = 0 Then
            ' A new line: its two stations, the observer, and the instrument and reflector,
            ' asked the way the Tools menus ask (a JSI is kept once Inst.par has it).
            intFromPt = Val(InputBox("Enter From station number:", Me.Text))
            If intFromPt = 0 Then Exit Sub
            intToPt = Val(InputBox("Enter To station number:", Me.Text))
            If intToPt = 0 Then Exit Sub
            ReadRecord(DesFile, intStatus, intFromPt)
            If intStatus <> 0 Then ErrMsg = "Station " & intFromPt.ToString & " not found in " & DesFile
            ReadRecord(DesFile, intStatus, intToPt)
            If intStatus <> 0 Then ErrMsg = "Station " & intToPt.ToString & " not found in " & DesFile
            If ErrMsg <> "" Then GoTo Err_Handler
            gblObs = UCase(InputBox("Enter observer's initials", Me.Text, gblObs))
            intJSI = gblIJSI
            If intJSI = 0 Then intJSI = Val(InputBox("Enter Instrument JSI:"))
            GetEquipData(intJSI, strInstRec, ErrMsg)
            If ErrMsg <> "" Then GoTo Err_Handler
            gblIJSI = intJSI
            intJSI = gblRJSI
            If intJSI = 0 Then intJSI = Val(InputBox("Enter Reflector JSI:"))
            GetEquipData(intJSI, strReflRec, ErrMsg)
            If ErrMsg <> "" Then GoTo Err_Handler
            gblRJSI = intJSI
        End If

        If Trim(Mid(strInstRec, 4, 8)) <> "LEICA" Then
            MsgBox("No measure command built for this make!")
            Exit Sub
        End If
        ' GSI words 31 (slope distance) and 32 (horizontal distance), measured on request.
        If blnManager Then strCmd(0) = "GET/M/WI31" & vbCrLf Else strCmd(0) = "GET/M/WI32" & vbCrLf
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        WildTS(gblComPort, "9600,E,7,1", gblTSTimeOut, strCmd, strReply, ErrMsg)
        System.Windows.Forms.Cursor.Current = Cursors.Default
        If ErrMsg <> "" Then
            ErrMsg = WildError(ErrMsg)
            GoTo Err_Handler
        End If
        If Strings.Left(strReply(0), 1) <> "*" Then
            ErrMsg = "No data returned." & vbCrLf & "Instrument in wrong mode!"
            GoTo Err_Handler
        End If
        ' The last info character (column 7) gives the unit of the last digit: 6 a tenth of a
        ' mm, 8 a hundredth, otherwise a mm.
        Select Case Mid(strReply(0), 7, 1)
            Case "6"
                lstShots.Add(Val(Mid(strReply(0), 8)) / 10000)
            Case "8"
                lstShots.Add(Val(Mid(strReply(0), 8)) / 100000)
            Case Else
                lstShots.Add(Val(Mid(strReply(0), 8)) / 1000)
        End Select

        txtReplications.Text = lstShots.Count
        dblMean = System.Linq.Enumerable.Average(lstShots)
        ' The manager sees the mean corrected for the weather entered so far.
        If blnManager Then dblMean = dblMean + dblMean * AtmPPM() * 10 ^ -6
        txtCorrSlopeDist.Text = Trim(Fmt(dblMean, "###0.0000"))
        lblDistance.Visible = True
        txtCorrSlopeDist.Visible = True
        btnOK.Visible = True
        Exit Sub
Err_Handler:
        System.Windows.Forms.Cursor.Current = Cursors.Default
        MsgBox(Err.Description & vbCrLf & ErrMsg, MsgBoxStyle.Exclamation, Me.Text)
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "btnShoot.Click")
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim ErrMsg As String = ""
        Dim strFileType As String = ""
        Dim strComp As String = ""
        Dim arrTra(0) As String
        Dim blnInstRec, blnReflRec As Boolean
        Dim dblMean, dblSum2, dblStdErr As Double
        Dim dtObs As Date = Now
        Dim F, i As Integer

        On Error GoTo Err_Handler
        dblMean = System.Linq.Enumerable.Average(lstShots)
        For i = 0 To lstShots.Count - 1
            dblSum2 = dblSum2 + (lstShots(i) - dblMean) ^ 2
        Next
        ' Standard error of the mean, in mm.
        If lstShots.Count > 1 Then dblStdErr = Math.Sqrt(dblSum2 / (lstShots.Count - 1) / lstShots.Count) * 1000

        ' I records are written for equipment the file has not described yet.
        FTA(TraFileName, arrTra, strFileType, ErrMsg, False)
        ErrMsg = ""
        For i = LBound(arrTra) To UBound(arrTra)
            If Strings.Left(arrTra(i), 1) = "I" Then
                If Val(Mid(arrTra(i), 46, 3)) = gblIJSI Then blnInstRec = True
                If Val(Mid(arrTra(i), 46, 3)) = gblRJSI Then blnReflRec = True
            End If
        Next

        F = FreeFile()
        FileOpen(F, TraFileName, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        If blnManager Then
            If Not blnInstRec Then PrintIRec(F, gblIJSI, ErrMsg)
            If ErrMsg <> "" Then GoTo Err_Handler
            If Not blnReflRec Then PrintIRec(F, gblRJSI, ErrMsg)
            If ErrMsg <> "" Then GoTo Err_Handler
            ' The heights of the instrument and the reflector above their tribrachs are the
            ' height constants of their Inst.par records.
            PrintHRec(F, intFromPt, intToPt, Val(txtTriHtFrom.Text), Val(txtTriHtTo.Text), Val(Mid(strInstRec, 81, 6)),
                      Val(Mid(strReflRec, 81, 6)), gblObs, gblIJSI, "", gblRJSI, dtObs, ErrMsg)
            If ErrMsg <> "" Then GoTo Err_Handler
            PrintDRec(F, intFromPt, intToPt, Fmt(dblMean, "###0.0000"), "", "U", gblObs, gblIJSI, "", gblRJSI, "", "", "", "",
                      lstShots.Count, dblStdErr, 0, AtmPPM(), ErrMsg)
            If ErrMsg <> "" Then GoTo Err_Handler
            ' CorrectSlopeDist takes the two W records right after the D: From end, then To end.
            PrintWRec(F, "", Fmt(Avg(txtTempFromBefore, txtTempFromAfter), "##0.0"), gblTempUnits,
                      Fmt(Avg(txtPressFromBefore, txtPressFromAfter), "###0.0"), gblPressUnits,
                      Fmt(Avg(txtHumidFromBefore, txtHumidFromAfter), "##0"), "", "", "", "", intFromPt, "", gblIJSI, dtObs, ErrMsg)
            If ErrMsg <> "" Then GoTo Err_Handler
            PrintWRec(F, "", Fmt(Avg(txtTempToBefore, txtTempToAfter), "##0.0"), gblTempUnits,
                      Fmt(Avg(txtPressToBefore, txtPressToAfter), "###0.0"), gblPressUnits,
                      Fmt(Avg(txtHumidToBefore, txtHumidToAfter), "##0"), "", "", "", "", intToPt, "", gblIJSI, dtObs, ErrMsg)
            If ErrMsg <> "" Then GoTo Err_Handler
        Else
            ' The horizontal distance goes in columns 20-28, and the same value in 11-19.
            PrintDRec(F, intFromPt, intToPt, Fmt(dblMean, "###0.0000"), Fmt(dblMean, "###0.0000"), "E", gblObs, gblIJSI, "",
                      gblRJSI, "", "", "", "", lstShots.Count, dblStdErr, 0, 0, ErrMsg)
            If ErrMsg <> "" Then GoTo Err_Handler
        End If
        FileClose(F)

        GetCompleted(strComp, ErrMsg)
        If ErrMsg = "" Then txtComp.Text = strComp
        lstShots.Clear()
        txtReplications.Text = 0
        txtCorrSlopeDist.Text = ""
        btnOK.Visible = False
        Exit Sub
Err_Handler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & ErrMsg, MsgBoxStyle.Exclamation, Me.Text)
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "btnOK.Click")
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The atmospheric correction in ppm for the weather entered (means of the boxes filled in),
    ''' from the instrument's refraction index and carrier wavelength.
    ''' </summary>
    Private Function AtmPPM() As Double
        Dim dblTemp, dblPress, dblHumid As Double
        dblTemp = Avg(txtTempFromBefore, txtTempFromAfter, txtTempToBefore, txtTempToAfter)
        If gblTempUnits = "F" Then dblTemp = FtoC(dblTemp)
        dblPress = Avg(txtPressFromBefore, txtPressFromAfter, txtPressToBefore, txtPressToAfter)
        If gblPressUnits = "MB" Then dblPress = MBToMM(dblPress)
        If gblPressUnits = "IN" Then dblPress = INToMM(dblPress)
        dblHumid = Avg(txtHumidFromBefore, txtHumidFromAfter, txtHumidToBefore, txtHumidToAfter)
        ' Without a humidity, 50% as CorrectSlopeDist assumes.
        If dblHumid = 0 Then dblHumid = 50
        Return RefIndex(dblTemp, dblPress, dblHumid, Val(Mid(strInstRec, 115, 6)), Val(Mid(strInstRec, 98, 6)))
    End Function

    ''' <summary>The mean of the boxes that hold a value (0 when none does).</summary>
    Private Function Avg(ByVal ParamArray txtBoxes() As TextBox) As Double
        Dim dblSum As Double
        Dim intCount As Integer
        For Each txtBox As TextBox In txtBoxes
            If Trim(txtBox.Text) <> "" Then
                dblSum = dblSum + Val(txtBox.Text)
                intCount = intCount + 1
            End If
        Next
        If intCount = 0 Then Return 0
        Return dblSum / intCount
    End Function

End Class
