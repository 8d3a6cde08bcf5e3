' The start job: frmMain_Load (Calibrate.ini read by CheckLoadFiles, the update check it offers) and the recent-file list.
Public Class StartTests

    <Fact>
    Public Sub StartReadsIniAndKeepsRecentFiles()
        ' a month since the last update check: Yes to it on the way in reads update.txt from
        ' BASE URL and saves LastUpdate anew
        Dim strTitle As String = Calibrate.My.MyProject.Application.Info.Title
        SaveSetting(strTitle, "Settings", "LastUpdate", Today.AddDays(-60).ToShortDateString)
        BaseUrl = ""
        Dim savedDir As String = CurDir()
        ' SUPPORT FILE PATH names a folder (upper case, as every value is read) that holds inst.dat
        Dim strIni As String = Path.Combine(Calibrate.My.MyProject.Application.Info.DirectoryPath, "Calibrate.ini")
        Dim savedIni As String = File.ReadAllText(strIni)
        Dim savedSupport As String = SupportFilePath
        Directory.CreateDirectory("SUPTEST")
        File.WriteAllText(Path.Combine("SUPTEST", "inst.dat"), "")
        File.AppendAllText(strIni, "SUPPORT FILE PATH=SUPTEST/" & vbLf)
        Dim frm As New frmMain
        Using closer As New ModalCloser
            closer.Answer = Function(f) If(f.Text = "Product Registration", DialogResult.No, DialogResult.Yes)
            frm.Show()
            Assert.Contains(closer.Seen, Function(m) m.EndsWith("files updated.") OrElse m.EndsWith("No files needed updating."))
        End Using
        ChDir(savedDir)
        File.WriteAllText(strIni, savedIni)
        Directory.Delete("SUPTEST", True)
        Assert.Equal("SUPTEST/", SupportFilePath)
        SupportFilePath = savedSupport
        Assert.Equal(Today, CDate(GetSetting(strTitle, "Settings", "LastUpdate", "")).Date)
        Assert.StartsWith("HTTP://127.0.0.1", BaseUrl)
        Assert.StartsWith("FTP://", BaseFtp)

        Dim menu As New ToolStripMenuItem("Recent")
        Dim title As String = "CalibrateTest" & Guid.NewGuid.ToString("N")
        Dim mru As New MRUManager(menu, title, Nothing)
        mru.AddRecentFile("/data/a.tra")
        mru.AddRecentFile("/data/b.tra")
        ' a second manager, as after a restart, reads the same list back, newest first
        Dim menu2 As New ToolStripMenuItem("Recent")
        Dim mru2 As New MRUManager(menu2, title, Nothing)
        Assert.Equal(New String() {"/data/b.tra", "/data/a.tra", "Clear list"},
                     menu2.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray())
        menu2.DropDownItems(2).PerformClick()
        Assert.Equal(1, menu2.DropDownItems.Count)
        DeleteSetting(title)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub BrowserEmulationIsWrittenWhenTheUserHasNoKeyYet()
        ' Internet Explorer 11 in a machine registry of the test's own; no key of the user's yet
        Dim machine As String = Path.Combine(Path.GetTempPath(), "machine" & Guid.NewGuid.ToString("N"))
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", machine)
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Microsoft\Internet Explorer").SetValue("Version", "11.0.9600.19000")
        Dim key As String = "Software\Microsoft\Internet Explorer\Main\FeatureControl"
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(key, False)
        Try
            EnsureBrowserEmulationEnabled()
            Assert.Equal(11001, CInt(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & key & "\FEATURE_BROWSER_EMULATION",
                                                                       Calibrate.My.MyProject.Application.Info.AssemblyName & ".exe", Nothing)))
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(key, False)
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\Microsoft\Internet Explorer", False)
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Nothing)
        End Try
    End Sub
End Class
