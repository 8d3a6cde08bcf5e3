' Collects a submitter's name, email, problem description and a list of file paths, then uploads
' each listed file and a generated plain-text trouble report by FTP. Name and email are restored
' from the application's settings on Load and saved again on OK, so they carry over between runs.
' The file-picker and screenshot buttons both append paths to txtFiles, which OK later splits into
' one upload per line. The spell-check button sends the problem text through a hidden Word
' document and writes the corrected text back.
Imports Word = Microsoft.Office.Interop.Word
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection.Missing
Imports System.Drawing.Imaging
Public Class dlgTrouble
    ''' <summary>
    ''' Steps run in order: connectivity check, gathering form and system details, saving settings,
    ''' uploading each listed file, then building and uploading the report; any failure jumps to
    ''' Err_Handler and the dialog stays open.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Dim FileToSend() As String
        Dim ErrMessage As String = ""
        Dim ErrMessageTotal As String = ""
        Dim IFile As Integer
        Dim VersionInfo As String = ""
        Dim Email As String = txtEmail.Text
        Dim ServerAddress As String = ""
        Dim ServerFileName As String = ""
        Dim LastFolder As String = ""
        Dim strResponse As String = ""
        Dim FormsLoaded As String = GetFormsLoaded()
        Dim FormsVisible As String = GetFormsVisible()
        Dim strError As String = ""
        Dim strSender As String = txtSubmitterName.Text
        Dim intMsgBox As Integer
        Dim DelayStart As Double
        Dim strError2 As String
        Dim strReportBody As String = ""
        ' An empty array makes UBound return -1, so the upload loop is skipped when no files are
        ' listed.
        ReDim FileToSend(-1)
        On Error GoTo Err_Handler

        ' When the check fails, no runtime error has been raised, so Err.Description is empty and
        ' the handler shows only ErrMessageTotal.
        If IsWebConnected("https://www.survey.example") = False Then
            ErrMessageTotal = "Unable to connect to the server!"
            GoTo Err_Handler
        End If

        ' Newlines become spaces so each list takes a single line in the report.
        FormsLoaded = Replace$(FormsLoaded, vbNewLine, " ")
        FormsVisible = Replace$(FormsVisible, vbNewLine, " ")

        ' This must run before the report body is built, because the body reads
        ' frmAbout.strSysInfo.
        frmAbout.cmdSysInfo_Click(Nothing, Nothing)

        strSender = txtSubmitterName.Text
        SaveSetting(My.Application.Info.Title, "Settings", "SubmitterName", Me.txtSubmitterName.Text)

        Email = txtEmail.Text
        If Email = "" Then
            ' This address is used for the report and as the FTP password but is not saved, so
            ' a blank address stays blank next time.
            Email = "DSWorldUser@survey.example"
        Else
            SaveSetting(My.Application.Info.Title, "Settings", "Email", Me.txtEmail.Text)
        End If

        If txtFiles.Text <> "" Then
            ' CR is removed first so that lines ending in CRLF (file picker) and in bare LF
            ' (screenshots) both split on LF. For example, "C:\a.txt" CRLF "C:\b.png" LF gives
            ' "C:\a.txt", "C:\b.png" and a trailing "", and the loop skips the empty entry.
            FileToSend = Split(Replace(txtFiles.Text, vbCr, ""), vbLf)
        End If

        'Send all files in Text Box
        If UBound(FileToSend) > -1 Then
            SB.Items(0).Text = "Sending files..."
            For IFile = LBound(FileToSend) To UBound(FileToSend)
                'Upload each file        
                If FileToSend(IFile) <> "" Then
                    ' The process's current directory moves to the file's folder, so the bare file
                    ' name passed as ServerFileName resolves there; the change stays in effect for
                    ' later relative paths.
                    My.Computer.FileSystem.CurrentDirectory = Path.GetDirectoryName(FileToSend(IFile)) & "\"
                    ServerFileName = Path.GetFileName(FileToSend(IFile))
                    Cursor.Current = Cursors.WaitCursor
                    Application.DoEvents()
                    ' The remote name gets a month-day-hour-minute-second prefix, so log.txt sent
                    ' at 14:05:09 on March 2 becomes 0302-140509-log.txt.
                    ServerAddress = "ftp://ftp.survey.example/incoming/reports/" & Format(Now(), "MMdd-HHmmss") & "-" & ServerFileName
                    ' Logs in as anonymous with the email as password; any error text returns in
                    ' ErrMessageTotal, and a non-empty value stops the loop.
                    FtpUpldFile("anonymous", Email, ServerAddress, ServerFileName, strResponse, ErrMessageTotal)
                    If ErrMessageTotal <> "" Then GoTo Err_Handler
                    Application.DoEvents()
                    ' A 0.2-second busy wait between uploads; Timer counts seconds since midnight,
                    ' so a wait spanning midnight ends at once.
                    DelayStart = DateAndTime.Timer
                    Do While DateAndTime.Timer - DelayStart < 0.2
                    Loop
                End If
            Next
            SB.Items(0).Text = "Files sent."
        End If

        If ErrMessageTotal <> "" Then
            GoTo Err_Handler
        End If

        'Add error info
        strError = "Last error description: " & GetSetting(My.Application.Info.Title, "ErrorInfo", "LastErrDesc", "") & vbNewLine
        strError = strError & "Last error message: " & GetSetting(My.Application.Info.Title, "ErrorInfo", "LastErrMsg", "") & vbNewLine
        strError = strError & "Last error date: " & GetSetting(My.Application.Info.Title, "ErrorInfo", "LastErrDt", "") & vbNewLine
        strError = strError & "Last error form: " & GetSetting(My.Application.Info.Title, "ErrorInfo", "LastErrForm", "") & vbNewLine
        strError = strError & "Last error procedure: " & GetSetting(My.Application.Info.Title, "ErrorInfo", "LastErrProc", "") & vbNewLine

        SB.Items(0).Text = "Sending trouble report..."
        ServerFileName = "trouble.txt"
        ' Major is unpadded and Minor is padded to two digits, so version 3.7 is shown as "3.07."
        ' followed by gblRevision.
        strReportBody = "Name: " & strSender & vbNewLine &
                        "Email: " & Email & vbNewLine &
                        "Program: " & My.Application.Info.Title & vbNewLine &
                        "Version: " & My.Application.Info.Version.Major.ToString("#0") & "." & My.Application.Info.Version.Minor.ToString("00") & "." & gblRevision & vbNewLine &
                        "Build: " & My.Application.Info.Version.Build.ToString & vbNewLine &
                        "Revision: " & My.Application.Info.Version.Revision.ToString & vbNewLine &
                        frmAbout.strSysInfo & vbNewLine &
                        "Forms loaded: " & FormsLoaded & vbNewLine &
                        "Forms visible: " & FormsVisible & vbNewLine &
                        strError & vbNewLine &
                        "Description of problem: " & txtProblem.Text & vbNewLine & vbNewLine &
                        "Files included: " & vbNewLine &
                         txtFiles.Text

        ' The report body goes to STF under the local name trouble.txt, and that same name is then
        ' uploaded with a timestamp prefix.
        STF(ServerFileName, strReportBody, ErrMessageTotal)
        'Adding this delay allows one to avoid ftp errors.
        DelayStart = DateAndTime.Timer
        Do While DateAndTime.Timer - DelayStart < 0.2
        Loop
        ServerAddress = "ftp://ftp.survey.example/incoming/reports/" & Format(Now(), "MMdd-HHmmss") & "-" & ServerFileName
        FtpUpldFile("anonymous", Email, ServerAddress, ServerFileName, strResponse, ErrMessageTotal)
        If ErrMessageTotal <> "" Then GoTo Err_Handler

        ' The relative name resolves against the current directory, which may still point at the
        ' folder of the last uploaded file.
        If My.Computer.FileSystem.FileExists(ServerFileName) Then Kill(ServerFileName)
        Cursor.Current = Cursors.Default

        SB.Items(0).Text = "Trouble report sent."

        intMsgBox = MsgBox("Trouble report sent.")
        ClearAform(Me, False, True)
        ' ClearAform clears TextBoxes only; these are RichTextBoxes, kept for the next report otherwise.
        txtSubmitterName.Text = "" : txtEmail.Text = "" : txtProblem.Text = "" : txtFiles.Text = ""
        frmMain.Show()
        Me.Close()
        Exit Sub
' Reached both by runtime errors and by explicit GoTo jumps. FileClose with no arguments closes
' every file opened with FileOpen, and the error is passed to SaveErrorInfo.
Err_Handler:
        FileClose()
        SB.Items(0).Text = "Problem sending report!"
        Cursor.Current = Cursors.Default
        intMsgBox = MsgBox(Err.Description & vbNewLine & ErrMessageTotal, MsgBoxStyle.Exclamation)
        SaveErrorInfo(Err.Description, ErrMessageTotal, Me.Name, "OK_Button_Click")
    End Sub

    ''' <summary>
    ''' Only the fields are cleared; the saved name and email settings remain, so the next Load
    ''' restores them.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.txtEmail.Text = ""
        Me.txtFiles.Text = ""
        Me.txtProblem.Text = ""
        Me.txtSubmitterName.Text = ""
        frmMain.Show()
        Me.Close()
    End Sub

    Private Sub cmdProbFiles_Click(sender As Object, e As EventArgs) Handles cmdProbFiles.Click
        Dim SelectedFiles() As String
        ' If no folder has been saved yet, the dialog opens in the current directory.
        Dim LastFolder As String = GetSetting(My.Application.Info.Title, "Settings", "LastFolder", My.Computer.FileSystem.CurrentDirectory)

        On Error GoTo Err_Handler

        With OFD1
            .InitialDirectory = LastFolder
            .Multiselect = True
            .Title = "Select Files"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With

        If OFD1.FileNames Is Nothing Then
            Exit Sub
        End If

        SelectedFiles = OFD1.FileNames
        ' The first selected file's folder becomes the starting folder next time.
        LastFolder = Path.GetDirectoryName(SelectedFiles(0)) & "\"
        SaveSetting(My.Application.Info.Title, "Settings", "LastFolder", LastFolder)

        ' Each path ends with a newline, so later additions start on a new line and OK sees one
        ' path per line.
        Me.txtFiles.Text &= Join(OFD1.FileNames, vbNewLine) & vbNewLine

        Exit Sub
Err_Handler:
        SaveErrorInfo(Err.Description, "", Me.Name, "cmdProbFiles_Click")
        Exit Sub
    End Sub

    Private Sub dlgTrouble_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' An empty default leaves the fields blank on first use.
        txtEmail.Text = GetSetting(My.Application.Info.Title, "Settings", "Email", "")
        txtSubmitterName.Text = GetSetting(My.Application.Info.Title, "Settings", "SubmitterName", "")

    End Sub

    Private Sub txtSubmitterName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSubmitterName.KeyDown
        'This is so one doesn't get the annoying ding sound that one get when hitting enter in this control
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            ' The Tab keystroke moves focus onward, and suppressing Enter keeps it from reaching
            ' the control.
            System.Windows.Forms.SendKeys.Send("{tab}")
            e.SuppressKeyPress = True
        End If

    End Sub


    Private Sub txtEmail_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtEmail.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Moves forward through tab-stop controls, including nested ones, and wraps from the
            ' last control to the first.
            SelectNextControl(txtEmail, True, True, True, True)
            e.SuppressKeyPress = True
        End If

    End Sub

    ''' <summary>
    ''' The text is placed in a hidden new Word document, CheckSpelling shows Word's dialog, and the
    ''' corrected text is read back. Under Resume Next, any statement that fails, such as starting
    ''' Word, is skipped.
    ''' </summary>
    Private Sub btnChkSpell_Click(sender As Object, e As EventArgs) Handles btnChkSpell.Click
        Dim oWord As Word.Application
        Dim oDoc As Word.Document
        Dim Rng As Word.Range
        Dim Sep() As Char
        On Error Resume Next
        ' Empty text never starts Word.
        If txtProblem.Text.Length > 0 Then
            'Setup our word application object
            oWord = New Word.Application
            'Make invisible
            oWord.Visible = False
            'Attach to word's documents collection
            With oWord.Documents
                'Add a new document
                oDoc = .Add()
            End With
            With oDoc
                'Create a rng object that points to the contents of the doc
                Rng = .Range
                'Set the return item's text to the rng's text
                Rng.Text = txtProblem.Text
                .Activate()
                'Do spell check
                .CheckSpelling()
                'Set Sep array to lf and cr
                Sep = vbCrLf.ToCharArray
                'Set the text back to the rng's text
                txtProblem.Text = .Range.Text.Trim(Sep)
                'Close the documeny without save changes
                .Close(SaveChanges:=False)
            End With
            oWord.Quit()
        End If
    End Sub

    Private Sub btnScreenShot_Click(sender As Object, e As EventArgs) Handles btnScreenShot.Click
        Dim dlgSave As New SaveFileDialog
        Dim FileSpec As String = ""
        Dim bitmapImage As Bitmap
        Dim screenShot As Graphics
        Dim gRectangle As Rectangle
        Dim i As Integer

        On Error GoTo Err_Handler

        ' Writes one PNG per monitor, named by its index, so two monitors give Screenshot0.png and
        ' Screenshot1.png in the app data folder. An existing file from an earlier capture is
        ' deleted first.
        For i = 0 To Screen.AllScreens.Length - 1
            FileSpec = gblAppDataFolder & "Screenshot" & i.ToString & ".png"
            If System.IO.File.Exists(FileSpec) Then Kill(FileSpec)
            gRectangle = Screen.AllScreens(i).Bounds
            bitmapImage = New Bitmap(gRectangle.Width, gRectangle.Height)
            screenShot = Graphics.FromImage(bitmapImage)

            screenShot.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            screenShot.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            screenShot.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            ' The source point uses virtual-desktop coordinates, which can be negative for a
            ' monitor left of the primary, and is copied to the bitmap's origin.
            screenShot.CopyFromScreen(New Point(gRectangle.Left, gRectangle.Top), New Point(0, 0), gRectangle.Size)
            bitmapImage.Save(Path.GetFullPath(FileSpec), Imaging.ImageFormat.Png)
            ' A bare LF is appended here; OK strips CR before splitting on LF, so these lines and
            ' the picker's CRLF lines both split correctly.
            txtFiles.Text &= FileSpec & vbLf
            screenShot.Dispose()
            bitmapImage.Dispose()
        Next
        Exit Sub
Err_Handler:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        Exit Sub
    End Sub

    Private Sub dlgTrouble_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        On Error Resume Next
        ' The help file is chosen by application title; a title not listed shows no help.
        If e.KeyCode = Keys.F1 Then
            Select Case My.Application.Info.Title
                Case "Calibrate"
                    Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Calibrate.chm", HelpNavigator.Topic, "ReportingProblems.html")
                Case "DSWorld"
                    Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Dsworld.chm")
                Case "Translev"
                    Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Translev.chm")
                Case "WinDesc"
                    Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Windesc.chm")
            End Select
        ElseIf e.KeyCode = Keys.Escape Then
            ' Escape reuses the Cancel path, so fields are cleared and the main form is shown.
            Call Cancel_Button_Click(Cancel_Button, New System.EventArgs)
        End If
        ' Only F1 and Escape are the form's; every other key goes on to the focused control.
        e.Handled = (e.KeyCode = Keys.F1 Or e.KeyCode = Keys.Escape)
    End Sub
End Class
