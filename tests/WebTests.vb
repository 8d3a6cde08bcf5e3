' View Pub CBL Data and Update Program against the web stand-in (stubs/Web) on BASE URL.
Public Class WebTests

    Private Shared Function Fetch(ByVal path As String, ByRef ErrMsg As String) As String
        Dim frm As New frmMain
        Dim strIni As String = ""
        frm.CheckLoadFiles(strIni)
        Dim strData As String = ""
        GetIntData(BaseUrl & path, strData, 10, 3, ErrMsg)
        Return strData
    End Function

    <Fact>
    Public Sub GetIntDataReadsAPageAndReportsMissingAndUnauthorized()
        Dim ErrMsg As String = ""
        Assert.StartsWith("CALIBRATION BASELINES - CO", Fetch("/CBLINES/BASELINES/co", ErrMsg))
        Assert.Equal("", ErrMsg)

        Fetch("/CBLINES/BASELINES/zz", ErrMsg)
        Assert.Equal("The remote server returned an error: (404) Not Found.", ErrMsg)

        ' an Unauthorized answer opens the login form; a cancelled login ends the retries
        Using closer As New ModalCloser
            closer.Answer = Function(f) DialogResult.Cancel
            Fetch("/private/co", ErrMsg)
            Assert.Equal("Internet access failed!", ErrMsg)
            Assert.Single(closer.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateProgramReplacesAnOlderSupportFileAndLeavesACurrentOne()
        Dim frm As New frmMain
        Dim strIni As String = ""
        frm.CheckLoadFiles(strIni)
        Dim appDir As String = My.Application.Info.DirectoryPath & "/"
        Dim served As String = File.ReadAllText(Path.Combine(appDir, "../../../../stubs/Web/www/web/tools/updates/calibrate/Towns.txt"))
        File.WriteAllText(appDir & "Towns.txt", "OLD TOWNS")
        File.SetLastWriteTime(appDir & "Towns.txt", New Date(2026, 1, 1))
        Dim datumTime As Date = Now.AddMinutes(-5)
        File.SetLastWriteTime(appDir & "Vertical_Datum.dat", datumTime)
        Dim savedDir As String = CurDir()
        Using closer As New ModalCloser
            frm.mnuWebToolsUpdateProg.PerformClick()
            Assert.Equal(served, File.ReadAllText(appDir & "Towns.txt"))
            Assert.Equal(datumTime, File.GetLastWriteTime(appDir & "Vertical_Datum.dat"))
            frm.mnuWebToolsUpdateProg.PerformClick()
            Assert.Equal(New String() {"Calibrate: Supporting files updated.", "Calibrate: No files needed updating."}, closer.Seen.ToArray)
        End Using
        ChDir(savedDir)
        frm.Dispose()
    End Sub
End Class
