' The forms other jobs lean on: the on-screen keyboard of the record editors, the download
' dialog of Update Program, the registration sent by FTP, the region lists read from Country.dat
' and the closing of every form but the main one.
Imports System.Net.Sockets

Public Class FormsTests

    ' Starts one of Debian's servers (python3 -m ...) on a free port of this machine and waits
    ' until it answers.
    Private Shared Function StartServer(args As String, ByRef port As Integer) As Process
        ' Binding to port 0 lets the system pick a free port; the listener is stopped right away
        ' so that the Python server can bind that same number.
        Dim l As New TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        port = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        ' String.Format puts the port into the {0} of args; the server is started directly rather
        ' than through a shell, with its output redirected away from the test console.
        Dim p As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3", String.Format(args, port)) With {.UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True})
        ' The server is polled up to 100 times, 100 ms apart, so it gets about ten seconds to
        ' start listening.
        For i As Integer = 1 To 100
            Try
                ' A connection that opens and closes at once is enough to show that the server is
                ' listening.
                Using c As New TcpClient("127.0.0.1", port)
                End Using
                Return p
            Catch
                Threading.Thread.Sleep(100)
            End Try
        Next
        ' If the server never answered, the process is still returned, and the test's own asserts
        ' then fail.
        Return p
    End Function

    Private Shared Function NewTempDir() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "calforms" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    <Fact>
    Public Sub KeyBdGivesBackTheEditOnOkAndTheOriginalOnCancel()
        ' the editors copy Tag into the cell whatever button closed the dialog
        Using f As New dlgKeyBd
            f.txtEntry.Text = "12.345"
            f.Show()
            f.txtEntry.Text = "99"
            f.btnCancel.PerformClick()
            Assert.Equal("12.345", f.Tag)
        End Using
        Using f As New dlgKeyBd
            f.txtEntry.Text = "AB"
            f.Show()
            ' Each key button adds its text to the entry, so pressing "7" turns "AB" into "AB7",
            ' and OK returns that edit.
            f.pnlKeys.Controls.Cast(Of Button).First(Function(b) b.Text = "7").PerformClick()
            f.btnOK.PerformClick()
            Assert.Equal("AB7", f.Tag)
        End Using
    End Sub

    <Fact>
    Public Sub HttpDownloadFetchesAFileAndLeavesNoneOnFailure()
        Dim dir As String = NewTempDir()
        ' The destination sits in a second fresh folder, so it never falls inside the folder the
        ' server lists.
        Dim dest As String = Path.Combine(NewTempDir(), "Temp")
        File.WriteAllText(Path.Combine(dir, "update.txt"), "Inst.par, 01/01/2020, 242, 1.00" & vbLf)
        Dim port As Integer
        Dim srv As Process = StartServer("-m http.server {0} --bind 127.0.0.1 --directory " & dir, port)
        Try
            Using f As New dlgHttp
                f.strHttpFile = dest
                f.strURL = "http://127.0.0.1:" & port & "/missing.txt"
                ' A missing file gives False and leaves no partial file at the destination.
                Assert.False(f.StartHttpDownload())
                Assert.False(File.Exists(dest))

                ' The scheme is written in upper case here, so the download is checked with a URL
                ' that is not in lower case.
                f.strURL = "HTTP://127.0.0.1:" & port & "/update.txt"
                Assert.True(f.StartHttpDownload())
                Assert.Equal("Inst.par, 01/01/2020, 242, 1.00" & vbLf, File.ReadAllText(dest))
            End Using
        Finally
            ' The server is killed in Finally, so it stops even when an assert fails.
            srv.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub RegisterSendsNameAndEmailByFtpAndSavesTheSetting()
        Dim title As String = Calibrate.My.MyProject.Application.Info.Title
        Dim keys() As String = {"Registered", "SubmitterName", "Email"}
        ' The three settings are read first and written back in Finally, because sending stores
        ' the name under "Registered", as checked below.
        Dim saved() As String = keys.Select(Function(k) GetSetting(title, "Settings", k, "")).ToArray()
        ' the FTP stand-in (stubs/Ftp) of BASE FTP
        Dim root As String = Path.Combine(Environment.GetEnvironmentVariable("CALIBRATE_STATE"), "ftp")
        ' This list of earlier uploads lets the Except below keep only the file that this send
        ' added.
        Dim before() As String = Directory.GetFiles(root, "*-register.txt")
        ' The trailing "/" matters because file names are appended straight to this folder, as in
        ' the FTP.log and register.txt paths.
        Dim local As String = NewTempDir() & "/"
        Try
            ' as CheckLoadFiles leaves it: upper case
            BaseFtp = "FTP://127.0.0.1/"
            gblAppDataFolder = local
            gblArrLogFName(2) = local & "FTP.log"
            Dim ErrMsg As String = ""
            Using f As New frmRegister
                f.txtName.Text = "PAT R. SURVEYOR"
                f.txtEmail.Text = "pat@survey.example"
                f.SendRegistration(ErrMsg)
            End Using
            ' An empty ErrMsg after SendRegistration is taken as success.
            Assert.Equal("", ErrMsg)
            Dim sent() As String = Directory.GetFiles(root, "*-register.txt").Except(before).ToArray()
            Assert.Single(sent)
            Assert.Contains("Name: PAT R. SURVEYOR" & vbCrLf & "Email: pat@survey.example", File.ReadAllText(sent(0)))
            Assert.Equal("PAT R. SURVEYOR", GetSetting(title, "Settings", "Registered", ""))
            Assert.False(File.Exists(local & "register.txt"))
        Finally
            For i As Integer = 0 To keys.Length - 1
                SaveSetting(title, "Settings", keys(i), saved(i))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub RegionListsReachTheLastBlocksAndCloseAllFormsClosesEveryOtherForm()
        Dim savedSupport As String = SupportFilePath
        ' Support files are read from this temporary folder until the original path is restored in
        ' Finally.
        SupportFilePath = NewTempDir() & "/"
        ' RA, RB and RC lines give country, state and county; each one belongs to the nearest line
        ' of the level above it. The joined empty last element makes the file end in a line break.
        File.WriteAllText(SupportFilePath & "Country.dat", Join({"RA*;US;UNITED STATES;", "RB*;CO;COLORADO;", "RC*;001;ADAMS;",
            "RA*;CA;CANADA;", "RB*;ON;ONTARIO;", "RC*;001;OTTAWA;", "RB*;QC;QUEBEC;", "RC*;002;MONTREAL;", ""}, vbCrLf))
        Try
            ' the last country's states, and the counties of states in the last country block
            For Each c In {New With {.Type = "State", .Region = "CA", .Items = "ON ONTARIO|QC QUEBEC"}, New With {.Type = "County", .Region = "CO", .Items = "ADAMS"},
                           New With {.Type = "County", .Region = "ON", .Items = "OTTAWA"}, New With {.Type = "County", .Region = "QC", .Items = "MONTREAL"}}
                Dim cbo As New ComboBox
                ' States are listed as code and name, for example "ON ONTARIO", and counties by
                ' name only. QC and MONTREAL come last in the file, so the list must read to its
                ' end.
                LoadComboRegion(cbo, c.Type, c.Region)
                Assert.Equal(c.Items, Join(cbo.Items.Cast(Of String).ToArray(), "|"))
            Next
        Finally
            SupportFilePath = savedSupport
        End Try

        ' Three forms are left open, and after CloseAllForms each one must be disposed.
        Dim forms() As Form = {New dlgKeyBd, New dlgKeyBd, New dlgKeyBd}
        For Each f In forms
            f.Show()
        Next
        ' a form an earlier test left with unsaved changes asks to save them: No
        Using c As New ModalCloser With {.Answer = Function(f) DialogResult.No}
            CloseAllForms()
        End Using
        Assert.All(forms, Sub(f) Assert.True(f.IsDisposed))
    End Sub
End Class
