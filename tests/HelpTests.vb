' Send Trouble Report against the stand-ins (stubs/Web on https://www.survey.example, stubs/Ftp for
' ftp://ftp.survey.example): what lands in incoming/reports.
Public Class HelpTests

    <Fact>
    Public Sub TroubleReportSendsFilesAndABodyWithTheLastError()
        Dim title As String = Calibrate.My.MyProject.Application.Info.Title
        Dim errKeys() As String = {"LastErrDesc", "LastErrMsg", "LastErrDt", "LastErrForm", "LastErrProc"}
        ' The error and submitter settings are saved here and restored in Finally, because
        ' SaveErrorInfo and sending the report overwrite them.
        Dim savedErr() As String = errKeys.Select(Function(k) GetSetting(title, "ErrorInfo", k, "")).ToArray()
        Dim savedName As String = GetSetting(title, "Settings", "SubmitterName", "")
        Dim savedEmail As String = GetSetting(title, "Settings", "Email", "")
        Dim reports As String = Path.Combine(Environment.GetEnvironmentVariable("CALIBRATE_STATE"), "ftp/incoming/reports")
        ' The existing report files are listed so that Except can later keep only the ones this
        ' send adds.
        Dim before() As String = Directory.GetFiles(reports)
        ' the report's files in a folder of their own: sending moves the working directory there
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "trouble" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(strDir)
        ' The working directory is saved and restored in Finally, because sending changes it.
        Dim strCwd As String = Environment.CurrentDirectory
        Dim attached As String = Path.Combine(strDir, "attached.tra")
        File.WriteAllText(attached, "J attached traverse" & vbCrLf)
        ' ending in a backslash, as modFU.Main makes it
        gblAppDataFolder = strDir & "\"
        gblArrLogFName(2) = Path.Combine(strDir, "FTP.log")
        Dim dlg As dlgTrouble = Calibrate.My.MyProject.Forms.dlgTrouble
        Try
            ' The description, message, form and procedure stored here come back as the "Last
            ' error" lines checked in the body below.
            SaveErrorInfo("Disk full", "not saved: base.tra", "frmEdit", "mnuSave.Click")
            Using closer As New ModalCloser
                dlg.Show()
                ' a key the form does not take (all but F1 and Escape) reaches the focused box:
                ' Enter in the e-mail box goes on to the problem
                dlg.txtEmail.Select()
                ' &H100 is the Windows key-down message, aimed at the e-mail box with Enter as its
                ' key.
                Dim keyEnter As Message = Message.Create(dlg.txtEmail.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero)
                ' ProcessKeyMessage is not public, so it is called through reflection. This way
                ' the key passes through the same handling a real key press would.
                GetType(Control).GetMethod("ProcessKeyMessage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dlg.txtEmail, New Object() {keyEnter})
                Assert.Same(dlg.txtProblem, dlg.ActiveControl)
                dlg.txtSubmitterName.Text = "Pat Surveyor"
                dlg.txtProblem.Text = "Adjust stops after the second line."
                ' as the file picker lists a file
                dlg.txtFiles.Text = attached & vbNewLine
                ' The screenshot is sent as Screenshot0.png, alongside the attached file.
                dlg.btnScreenShot.PerformClick()
                dlg.OK_Button.PerformClick()
                Assert.Contains("Calibrate: Trouble report sent.", closer.Seen)
                ' Once the report is sent, the list of files is cleared.
                Assert.Equal("", dlg.txtFiles.Text)
            End Using
            Dim sent() As String = Directory.GetFiles(reports).Except(before).ToArray()
            ' Each uploaded file carries a prefix and a "-" before its original name, so it is
            ' found by that suffix.
            Assert.Equal("J attached traverse" & vbCrLf, File.ReadAllText(sent.Single(Function(f) f.EndsWith("-" & Path.GetFileName(attached)))))
            Assert.Single(sent, Function(f) f.EndsWith("-Screenshot0.png"))
            Dim body As String = File.ReadAllText(sent.Single(Function(f) f.EndsWith("-trouble.txt")))
            Assert.Contains("Name: Pat Surveyor" & vbCrLf, body)
            Assert.Contains("Computer Information:", body)
            Assert.Contains("Last error description: Disk full" & vbCrLf & "Last error message: not saved: base.tra" & vbCrLf, body)
            Assert.Contains("Last error form: frmEdit" & vbCrLf & "Last error procedure: mnuSave.Click" & vbCrLf, body)
            Assert.Contains("Description of problem: Adjust stops after the second line." & vbCrLf, body)
        Finally
            Calibrate.My.MyProject.Forms.frmMain.Hide()
            Environment.CurrentDirectory = strCwd
            Directory.Delete(strDir, True)
            For i As Integer = 0 To errKeys.Length - 1
                SaveSetting(title, "ErrorInfo", errKeys(i), savedErr(i))
            Next
            SaveSetting(title, "Settings", "SubmitterName", savedName)
            SaveSetting(title, "Settings", "Email", savedEmail)
        End Try
    End Sub
End Class
