' Menu handlers for the main form: each click routine gathers input from dialogs, input boxes or
' global settings, passes it to shared helpers such as FTA, PrintDoc, ATF, ViewFile and WildTS,
' and then shows the result. Several handlers build their file names from TraFileName, the open
' traverse file, by replacing its extension with a suffix, so they need a file to have been opened
' first. Most handlers use an On Error GoTo block that closes open file channels, shows the
' message and logs it with SaveErrorInfo under the form and handler name. The LastTraDirectory
' setting is shared by the .dat conversion and the .hds save dialogs. The instrument JSI is kept
' in gblIJSI once a lookup succeeds.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Declare File menu commands"

    ''' <summary>
    ''' Reads the battery level from the total station named by the equipment record. The record is
    ''' looked up by JSI, its make selects the serial settings and commands, and the shown level
    ''' goes into the form caption.
    ''' </summary>
    Private Sub mnuGetBatLvl_Click(ByVal sender As System.Object,
                                   ByVal e As System.EventArgs) Handles mnuGetBatLvl.Click
        Dim StrToTS(3), StrFromTS(3), ErrMsg As String
        Dim InstJSI, BatLevel As Short, PortSettings As String = ""
        Dim TSType As String = ""
        Dim TSList() As String
        Dim strMake As String = ""
        Dim strModel As String = ""

        On Error GoTo Err_Handler
        'Check if gblIJSI has been set.
        'If not ask for JSI
        If gblIJSI = 0 Then
            ' Val of a blank or cancelled input box gives 0.
            InstJSI = Val(InputBox("Enter Instrument JSI:"))    'can't be blank!
            GetEquipData(InstJSI, TSType, ErrMsg)
            ' gblIJSI is set only when GetEquipData returns no error, so after a failed lookup the
            ' JSI is asked for again on the next click.
            If ErrMsg <> "" Then
                GoTo Err_Handler
            Else
                gblIJSI = InstJSI   'set value
            End If
        Else
            GetEquipData(gblIJSI, TSType, ErrMsg)
        End If

        ' The make is read from fixed positions in the equipment record: characters 4 to 11,
        ' trimmed. strModel is taken the same way from characters 22 to 29.
        strMake = Trim(Mid(TSType, 4, 8))
        strModel = Trim(Mid(TSType, 22, 8))
        ' LEICA is the only make with a command set. Any other make shows a message and ends the
        ' command without opening the port.
        If strMake = "LEICA" Then           'Leica  TCRP 103
            PortSettings = "9600,E,7,1"
            StrToTS(0) = "GET/I/WI12" & vbCrLf
            StrToTS(1) = "GET/I/WI13" & vbCrLf
            StrToTS(2) = "GET/I/WI58" & vbCrLf
            StrToTS(3) = "GET/I/WI59" & vbCrLf
        Else                'No configuration command set. Exit.
            MsgBox("No configuration command built for this make!")
            Exit Sub
        End If

        'Get config info and save responses 
        StrToTS(0) = "CONF/90" & vbCrLf
        Cursor.Current = Cursors.WaitCursor
        ' The same array index links each command to its reply, so StrFromTS(0) holds the response
        ' that is parsed next.
        WildTS(gblComPort, PortSettings, gblTSTimeOut, StrToTS, StrFromTS, TSType)

        'Parse results
        BatLevel = Val(Mid(StrFromTS(0), 9, 1))

        ' Levels 0 to 2 only raise a warning. Higher levels are scaled by ten for the caption, so
        ' a reply digit of 7 shows "70%".
        Select Case BatLevel
            Case Is < 3
                MsgBox("Total Station Battery Low!")
            Case Else
                Me.Text = "Traverse Observations - Total Station Battery level: " & Format(BatLevel * 10, "##0") + "%"
        End Select

        Cursor.Current = Cursors.Default
        Exit Sub
' TSType is shown and logged with the error so the equipment record that was in use can be
' identified.
Err_Handler:
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description & vbCrLf & TSType, MsgBoxStyle.Critical, "Get Battery Level")
        SaveErrorInfo(Err.Description, TSType, Me.Name, "mnuGetBatLvl.Click")
    End Sub

    ''' <summary>
    ''' Prints the report file that sits next to the open traverse file.
    ''' </summary>
    Private Sub mnuPrintReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintReport.Click
        Dim ErrMsg, Header2, Filename As String, strFromFile(0) As String
        ' The last four characters, taken as the extension with its dot, are dropped before adding
        ' "_rpt.txt". For example, "C:\job\line1.tra" becomes "C:\job\line1_rpt.txt". With no
        ' file open the name is too short for that, and the handler reports it.
        On Error GoTo Err_Handler
        Filename = VB.Left(TraFileName, Len(TraFileName) - 4) + "_rpt.txt"
        FTA(Filename, strFromFile, "", ErrMsg, False) 'FTA copes better with unfound file
        ' An empty ErrMsg continues to printing. Any message from FTA ends the command quietly.
        Select Case ErrMsg
            Case ""
            Case Else
                Exit Sub
        End Select
        PrintDoc(Filename, Header2, strFromFile, ErrMsg)
        If ErrMsg <> "" Then GoTo Err_Handler
        Exit Sub
Err_Handler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & ErrMsg, MsgBoxStyle.Exclamation)
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuPrintReport.Click")
    End Sub

    ''' <summary>
    ''' Prints the open traverse file itself, read through FTA first.
    ''' </summary>
    Private Sub mnuPrintTraOrg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintTraOrg.Click
        Dim ErrMsg, Header2 As String, strFromFile(0) As String
        On Error GoTo Err_Handler
        FTA(TraFileName, strFromFile, "", ErrMsg, False) 'FTA copes better with unfound file
        PrintDoc(TraFileName, Header2, strFromFile, ErrMsg)
        Exit Sub
Err_Handler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & ErrMsg, MsgBoxStyle.Exclamation)
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuPrintTraOrg.Click")
    End Sub

    ''' <summary>
    ''' Prints the output file of the open traverse. "C:\job\line1.tra" gives
    ''' "C:\job\line1_out.txt".
    ''' </summary>
    Private Sub mnuPrintTraOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintTraOutput.Click
        Dim ErrMsg As String = "", ErrLoc As String, strFromFile(0) As String, InFile As String
        On Error GoTo Err_Handler
        InFile = VB.Left(TraFileName, Len(TraFileName) - 4) + "_out.txt"
        FTA(InFile, strFromFile, "", ErrMsg, False) 'FTA copes better with unfound file
        Select Case ErrMsg
            Case ""
            Case Else
                Exit Sub
        End Select
        ' The output file is printed with an empty second header line.
        PrintDoc(InFile, "", strFromFile, ErrMsg)

        If ErrMsg <> "" Then GoTo Err_Handler
        Exit Sub
Err_Handler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & ErrMsg, MsgBoxStyle.Exclamation)
        ' Unlike the two print handlers above, this one also logs ErrMsg from FTA or PrintDoc.
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "mnuPrintTraOutput.Click")
    End Sub

    ''' <summary>
    ''' Opens the traverse file read-only in a frmEdit window named frmTravView. A new window is
    ''' created only when none with that name is loaded, so repeated clicks reuse the same one.
    ''' </summary>
    Private Sub mnuViewTraFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewTraFile.Click
        blnTravViewActive = True
        If IsFormLoaded("frmTravView") = False Then
            frmTravView = New frmEdit
            frmTravView.Name = "frmTravView"
        End If
        With frmTravView
            ' The text is loaded before the mode and file name are set and the window is shown.
            LoadTravViewer()
            .EditFileMode = "View"
            ' An empty EditFileName with ChangesNotSaved False leaves the viewer with no target
            ' file and nothing pending.
            .EditFileName = ""
            .ChangesNotSaved = False
            .Show()
        End With
    End Sub

    ''' <summary>
    ''' Puts the whole traverse file into the viewer's text box and caption. frmTravView must
    ''' already exist. If the file is missing, the viewer keeps what it had.
    ''' </summary>
    Public Sub LoadTravViewer()
        'Load the contents of the translated traverse file
        'to the view edit window

        Dim strContent As String
        Dim ErrMsg As String = ""
        On Error GoTo Err_Handler

        If System.IO.File.Exists(TraFileName) = True Then
            FTS(TraFileName, strContent, ErrMsg)
            frmTravView.Text = TraFileName
            frmTravView.txtEdit.Text = strContent
        End If
        Exit Sub
Err_Handler:
        FileClose()
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "LoadTravViewer")
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        frmAbout.ShowDialog()
    End Sub

    ''' <summary>
    ''' Converts one chosen .dat file with ConvertOldToTra and reports "Done!" when no error message
    ''' comes back.
    ''' </summary>
    Private Sub ConvertOldTotraToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConvertOldTotraToolStripMenuItem.Click
        Dim ErrMsg As String = ""
        On Error GoTo Err_Handler
        With OFD1
            .Multiselect = False
            .FileName = ""
            .Filter = "Dat Files (*.dat)|*.dat"
            .Title = "Open Dat File"
            .InitialDirectory = GetSetting(My.Application.Info.Title, "Settings", "LastTraDirectory")
            .DefaultExt = "dat"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End With

        If OFD1.FileName = "" Then Exit Sub
        ' The folder is stored with a trailing backslash, and the same setting seeds the dialog's
        ' InitialDirectory next time.
        SaveSetting(My.Application.Info.Title, "Settings", "LastTraDirectory", System.IO.Path.GetDirectoryName(OFD1.FileName) + "\")
        ' The previous initials are offered as the default. Cancelling the box returns "", so
        ' gblObs becomes empty.
        gblObs = UCase(InputBox("Enter observer's initials", "Convert .dat File", gblObs))
        ConvertOldToTra(OFD1.FileName, ErrMsg)
        If ErrMsg <> "" Then GoTo Err_Handler

        MsgBox("Done!")

        Exit Sub
Err_Handler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & ErrMsg)
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "ConvertOldTotraToolStripMenuItem.Click")
    End Sub

    ''' <summary>
    ''' Compares measurements of the open traverse, appends the result lines to its .rpt file and
    ''' opens that file for viewing.
    ''' </summary>
    Public Sub mnuCompMeas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCompMeas.Click
        Dim ErrMsg As String = "", FileType As String = "DOS", RptFile As String = ""
        Dim CompareCol() As String
        ReDim CompareCol(0)
        On Error GoTo Err_Handler
        ' With no traverse open, the message is set and the handler shows and logs it.
        If TraFileName = "" Then
            ErrMsg = "No .tra file open!"
            GoTo Err_Handler
        End If

        ' CompareCol starts with one element and is filled by CompareMeasurements. Its lines are
        ' what ATF appends.
        CompareMeasurements(CompareCol, ErrMsg, False)
        If ErrMsg <> "" Then GoTo Err_Handler

        ' The report has the .tra name. Only the extension changes, whatever its case, so
        ' "C:\job\a.tra" becomes "C:\job\a.rpt" and "C:\job\A.TRA" becomes "C:\job\A.rpt".
        RptFile = System.IO.Path.ChangeExtension(TraFileName, ".rpt")

        ATF(RptFile, CompareCol, FileType, ErrMsg, 0) 'Append to .rpt file
        ViewFile(RptFile, True, 0, "Distance Comparison", "N", False)
        Exit Sub

Err_Handler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & ErrMsg)
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "mnuCompMeas.Click")
    End Sub

    ''' <summary>
    ''' Prepares and shows frmShootDist in one of two layouts. Managers get the full
    ''' initial-measurement form with instrument heights, weather readings and ruggedness. Other
    ''' users get the check-EDM form with those fields hidden.
    ''' </summary>
    Private Sub mnuMeas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMeas.Click
        'This runs the Check EDM operation,
        'Shows only three buttons SHOOT Raw SlopeDist, OK, and CANCEL
        Dim ErrMsg As String = ""
        Dim Completed As String = ""
        If blnManager = True Then
            'get last calibration path length

            GetCompleted(Completed, ErrMsg)
            'show check balance distance dialog form
            With frmShootDist
                ClearTextBoxes(frmShootDist)
                .Text = "Initial Measurement"
                .lblTriHt.Visible = True
                .txtTriHtFrom.Visible = True
                .txtTriHtTo.Visible = True
                .lblInstBegin.Visible = True
                .lblInstEnd.Visible = True
                .lblRefBegin.Visible = True
                .lblRefEnd.Visible = True
                .lblTemp.Visible = True
                .txtTempFromBefore.Visible = True
                .txtTempFromAfter.Visible = True
                .txtTempToBefore.Visible = True
                .txtTempToAfter.Visible = True
                .lblPress.Visible = True
                .txtPressFromBefore.Visible = True
                .txtPressFromAfter.Visible = True
                .txtPressToBefore.Visible = True
                .txtPressToAfter.Visible = True
                .lblHumid.Visible = True
                .txtHumidFromBefore.Visible = True
                .txtHumidFromAfter.Visible = True
                .txtHumidToBefore.Visible = True
                .txtHumidToAfter.Visible = True
                .lblComp.Visible = True
                .txtComp.Visible = True
                .txtCorrSlopeDist.Visible = False
                .lblDistance.Visible = False
                ' The replication count is reset to zero each time the form is prepared.
                .txtReplications.Text = 0
                .btnShoot.Text = "SHOOT RAW SLOPE DIST"
                ' The value from GetCompleted is used only when it returned no error.
                If ErrMsg = "" Then .txtComp.Text = Completed 'Use last ruggedness as default
                .btnOK.Visible = False
                ' The unit is added to the label only when one is set. Otherwise the label keeps
                ' its current text.
                If gblPressUnits <> "" Then .lblPress.Text = "PRESS(" + gblPressUnits + ")"
                If gblTempUnits <> "" Then .lblTemp.Text = "TEMP(" + gblTempUnits + ")"
                .Show()
            End With
        Else
            ' The message only informs the user. The form is prepared and shown whichever button
            ' is pressed.
            MsgBox("This procedure is for checking an EDM on an existing CBL." & vbCrLf &
             "Set your instrument to read horizontal meters." & vbCrLf &
             "Enter temperature and pressure into EDM before starting.", MsgBoxStyle.OkCancel)
            With frmShootDist
                ClearTextBoxes(frmShootDist)
                .Text = "Check EDM Measurements"
                .lblTriHt.Visible = False
                .txtTriHtFrom.Visible = False
                .txtTriHtTo.Visible = False
                .lblInstBegin.Visible = False
                .lblInstEnd.Visible = False
                .lblRefBegin.Visible = False
                .lblRefEnd.Visible = False
                .lblTemp.Visible = False
                .txtTempFromBefore.Visible = False
                .txtTempFromAfter.Visible = False
                .txtTempToBefore.Visible = False
                .txtTempToAfter.Visible = False
                .lblPress.Visible = False
                .txtPressFromBefore.Visible = False
                .txtPressFromAfter.Visible = False
                .txtPressToBefore.Visible = False
                .txtPressToAfter.Visible = False
                .lblHumid.Visible = False
                .txtHumidFromBefore.Visible = False
                .txtHumidFromAfter.Visible = False
                .txtHumidToBefore.Visible = False
                .txtHumidToAfter.Visible = False
                .txtCorrSlopeDist.Visible = False
                .lblComp.Visible = False
                .txtComp.Visible = False
                .lblDistance.Visible = False
                .txtReplications.Text = 0
                ' The instrument height boxes are hidden in this layout, but they still get "-" as
                ' their value.
                .txtTriHtFrom.Text = "-"
                .txtTriHtTo.Text = "-"
                .btnShoot.Text = "SHOOT HORZ DIST"
                .lblDistance.Text = "HORIZONTAL DISTANCE"
                .btnOK.Visible = False
                .Show()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Loads Inst.par from SupportFilePath into frmEdit for editing, or does nothing if the file is
    ''' missing.
    ''' </summary>
    Private Sub mnuEditInstPar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditInstPar.Click
        Dim InstPar As String = ""
        Dim strFromFile As String = ""
        Dim ChanNo As Short
        Dim InstParFile As String = ""
        On Error GoTo Err_Handler
        InstParFile = SupportFilePath & "Inst.par"
        If My.Computer.FileSystem.FileExists(InstParFile) Then
            ChanNo = FreeFile()
            FileOpen(ChanNo, InstParFile, OpenMode.Input)
            ' LOF gives the file length in bytes, so InputString reads the whole file in one call.
            frmEdit.txtEdit.Text = InputString(ChanNo, CInt(LOF(ChanNo)))
            FileClose(ChanNo)
            frmEdit.ChangesNotSaved = False
            ' EditFileName tells the editor which file to write back, and the mode is set to
            ' Linebyline.
            frmEdit.EditFileMode = "Linebyline"
            frmEdit.EditFileName = InstParFile
            ' The window is resized only in the normal state: full screen height from the top, and
            ' a width capped at 960 pixels. A 1280-wide screen gives 960, and an 800-wide screen
            ' gives 800.
            If frmEdit.WindowState = FormWindowState.Normal Then
                frmEdit.Top = 0
                frmEdit.Height = Screen.PrimaryScreen.Bounds.Height
                If Screen.PrimaryScreen.Bounds.Width > 960 Then
                    frmEdit.Width = 960
                Else
                    frmEdit.Width = Screen.PrimaryScreen.Bounds.Width
                End If
            End If
            frmEdit.Show()
        Else : Exit Sub
        End If
        Exit Sub
Err_Handler:
        FileClose()
        MsgBox(Err.Description,, "Edit Inst.par")
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuEditInstPar.Click")
    End Sub

    Private Sub mnuSendTR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSendTR.Click
        dlgTrouble.ShowDialog()
    End Sub

    ''' <summary>
    ''' F1 opens Calibrate.chm from the application folder, and Escape runs the File Exit handler.
    ''' Every key is marked handled, and errors are ignored.
    ''' </summary>
    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'Use help file
        On Error Resume Next

        If e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Calibrate.chm")
        ElseIf e.KeyCode = Keys.Escape Then
            'Use escape key to close app
            Call mnuFileExit_Click(mnuFileExit, New System.EventArgs())
        End If
        e.Handled = True
    End Sub

    Private Sub mnuCalHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCalHelp.Click
        Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Calibrate.chm")
    End Sub

    Private Sub mnuHelpRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpRegister.Click
        Dim StrHold As String = ""
        On Error GoTo Err_Handler

        ' The dialog is modal. StrHold stays empty, so the handler shows and logs only
        ' Err.Description.
        frmRegister.ShowDialog()

        Exit Sub
Err_Handler:
        FileClose()
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description & vbCrLf & StrHold, MsgBoxStyle.Exclamation)
        SaveErrorInfo(Err.Description, StrHold, Me.Name, "mnuHelpRegister_Click")
    End Sub

    ''' <summary>
    ''' Builds a baseline file of published horizontal distances. It asks for the number of points,
    ''' sizes the input grid to every pair of points, and writes the filled rows to a chosen .hds
    ''' file.
    ''' </summary>
    Private Sub mnuEditDistanceFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDistanceFile.Click
        Dim intNoOfStations As Integer, intNoOfDists As Integer, intRow As Integer
        Dim strMsg As String = ""
        Dim strOutFile As String
        Dim intChan As Integer

Get_No_of_Stations:
        ' A blank or cancelled box gives 0, which ends the command. Counts outside 3 to 15 show a
        ' message and ask again.
        intNoOfStations = Val(InputBox("How many points are on this baseline?", "Check EDM", "4"))
        'Should be greater than 2. Put reasonable upper limit.
        If intNoOfStations = 0 Then Exit Sub
        Select Case intNoOfStations
            Case Is < 3
                MsgBox("Number of points must be between 3 and 15!")
                GoTo Get_No_of_Stations
            Case Is > 15
                MsgBox("Number of points must be between 3 and 15!")
                GoTo Get_No_of_Stations
        End Select
        ' Every pair of points is one distance: 4 points give 4*3/2 = 6 rows, and 15 give 105. The
        ' product of two consecutive numbers is even, so the division is exact.
        intNoOfDists = intNoOfStations * (intNoOfStations - 1) / 2
        Dim FromP(intNoOfDists - 1), ToP(intNoOfDists - 1) As Short
        Dim HorzDist(intNoOfDists - 1), StdErr(intNoOfDists - 1) As Double
        dlgInputPubData.DGV1.RowCount = intNoOfDists
        dlgInputPubData.ShowDialog()
        ' A cancelled grid dialog ends the command before any file is chosen.
        If dlgInputPubData.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
        With SFD1
            .Title = "Save baseline data file"
            .InitialDirectory = GetSetting(My.Application.Info.Title, "Settings", "LastTraDirectory")
            .Filter = "Horizontal Distances (*.hds)|*.hds"
            .DefaultExt = "hds"
            ' The dialog keeps the last name it gave (a .tra of File New, an earlier .hds), so a
            ' cancel ends the command without writing.
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With
        strOutFile = SFD1.FileName
        If strOutFile = "" Then Exit Sub

        intChan = FreeFile()
        ' Output mode replaces any existing file of that name.
        FileOpen(intChan, strOutFile, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        With dlgInputPubData.DGV1
            For Each dgr As DataGridViewRow In .Rows
                ' Rows with an empty first cell are skipped. Each other row is written as three
                ' comma-separated values: cells 0, 1 and 2 (an empty one as an empty value).
                If Not IsNothing(dgr.Cells(0).Value) Then PrintLine(intChan, dgr.Cells(0).Value.ToString + "," +
                              CStr(dgr.Cells(1).Value) + "," +
                              CStr(dgr.Cells(2).Value))
            Next
        End With
        FileClose(intChan)
    End Sub

    Private Sub frmMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
    End Sub
#End Region

End Class
