Imports System.Net

' View Pub CBL Data and Update Program against the web stand-in (stubs/Web) on BASE URL.
Public Class WebTests

    ''' <summary>
    ''' Each call loads the program's files through a fresh frmMain before asking GetIntData for
    ''' BaseUrl plus path. ErrMsg is passed ByRef, so callers read the outcome of the latest call
    ''' from it.
    ''' </summary>
    Private Shared Function Fetch(ByVal path As String, ByRef ErrMsg As String) As String
        Dim frm As New frmMain
        Dim strIni As String = ""
        frm.CheckLoadFiles(strIni)
        Dim strData As String = ""
        ' strData starts empty, so a request that fails hands back an empty string rather than
        ' stale text.
        GetIntData(BaseUrl & path, strData, 10, 3, ErrMsg)
        Return strData
    End Function

    <Fact>
    Public Sub GetIntDataReadsAPageAndReportsMissingAndUnauthorized()
        Dim ErrMsg As String = ""
        Assert.StartsWith("CALIBRATION BASELINES - CO", Fetch("/CBLINES/BASELINES/co", ErrMsg))
        Assert.Equal("", ErrMsg)

        Fetch("/CBLINES/BASELINES/zz", ErrMsg)
        ' The 404 arrives as the WebException message text, copied into ErrMsg word for word.
        Assert.Equal("The remote server returned an error: (404) Not Found.", ErrMsg)

        ' an Unauthorized answer opens the login form; a cancelled login ends the retries
        Using closer As New ModalCloser
            ' Every modal form the closer sees is answered with Cancel. Assert.Single then shows
            ' the login form opened once, so cancelling stops any further tries.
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
        ' The expected text is read from the served tree four folders above the output folder, so
        ' the test compares against exactly what the server will deliver.
        Dim served As String = File.ReadAllText(Path.Combine(appDir, "../../../../stubs/Web/www/web/tools/updates/calibrate/Towns.txt"))
        File.WriteAllText(appDir & "Towns.txt", "OLD TOWNS")
        ' The local copy gets different content and a fixed past write time, so the update must
        ' see it as older and fetch it again.
        File.SetLastWriteTime(appDir & "Towns.txt", New Date(2026, 1, 1))
        Dim datumTime As Date = Now.AddMinutes(-5)
        ' A write time five minutes back is kept only if the update leaves this file alone; the
        ' check after the first click relies on that.
        File.SetLastWriteTime(appDir & "Vertical_Datum.dat", datumTime)
        ' The working directory is saved and restored after the clicks, so later tests resolve
        ' relative paths as before.
        Dim savedDir As String = CurDir()
        Using closer As New ModalCloser
            frm.mnuWebToolsUpdateProg.PerformClick()
            Assert.Equal(served, File.ReadAllText(appDir & "Towns.txt"))
            Assert.Equal(datumTime, File.GetLastWriteTime(appDir & "Vertical_Datum.dat"))
            ' After the first run replaced Towns.txt, nothing is older, so the second run must
            ' report that no files needed updating. Seen holds both messages in the order shown.
            frm.mnuWebToolsUpdateProg.PerformClick()
            Assert.Equal(New String() {"Calibrate: Supporting files updated.", "Calibrate: No files needed updating."}, closer.Seen.ToArray)
        End Using
        ChDir(savedDir)
        frm.Dispose()
    End Sub

    ' The mark services the stand-in does not serve: BASE URL moves to a listener that answers each
    ' request (path and query, decoded) with reply, or closes it unanswered when reply gives Nothing.
    Private Shared Function Serve(ByVal reply As Func(Of String, String), ByVal run As Action) As List(Of String)
        ' Requests are recorded here by the listener task and read by the test, so additions are
        ' locked.
        Dim asked As New List(Of String)
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 8097)
        ' The listener starts before BaseUrl is switched, so the first request always finds a
        ' socket.
        listener.Start()
        Dim savedUrl As String = BaseUrl
        BaseUrl = "http://127.0.0.1:8097"
        Threading.Tasks.Task.Run(Sub()
                                     Try
                                         Do
                                             Using client = listener.AcceptTcpClient(), stream = client.GetStream()
                                                 Dim reader As New StreamReader(stream)
                                                 ' The request line reads like "GET /path?query
                                                 ' HTTP/1.0". Element 1 is the target, decoded so
                                                 ' replies can match plain text such as
                                                 ' "Lat=390000,".
                                                 Dim url As String = WebUtility.UrlDecode(reader.ReadLine().Split(" "c)(1))
                                                 ' Header lines are skipped up to the blank line. At
                                                 ' end of stream ReadLine gives Nothing, which VB
                                                 ' compares equal to "", so the loop also stops
                                                 ' there.
                                                 Do While reader.ReadLine() <> "" : Loop
                                                 ' The URL is logged before the reply is chosen, so
                                                 ' dropped requests are still counted.
                                                 SyncLock asked : asked.Add(url) : End SyncLock
                                                 Dim answer As String = reply(url)
                                                 ' Continue Do leaves the Using block, which closes
                                                 ' the connection without any reply.
                                                 If answer Is Nothing Then Continue Do
                                                 ' With ASCII each character is one byte, so
                                                 ' answer.Length matches the byte count sent after
                                                 ' the headers.
                                                 Dim b = Text.Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Connection: close" & vbCrLf &
                                                                                      "Content-Length: " & answer.Length & vbCrLf & vbCrLf & answer)
                                                 stream.Write(b, 0, b.Length)
                                             End Using
                                         Loop
                                     Catch ' the listener stopped
                                     End Try
                                 End Sub)
        Try
            run()
        Finally
            ' BaseUrl is restored and the socket freed even if run throws an assertion failure.
            BaseUrl = savedUrl
            listener.Stop()
        End Try
        Return asked
    End Function

    <Fact>
    Public Sub BatchDownloadsOf101PidsAskForTheLastOne()
        ' The PIDs run AA0000 to AA0100, one past a hundred, so a batch of 100 leaves the last PID
        ' alone in a second batch. The fixed four digits keep any PID from being a substring of
        ' another.
        Dim pids = Enumerable.Range(0, 101).Select(Function(i) "AA" & i.ToString("0000")).ToArray()
        ' Twelve points, "39 0 0" through "39 0 11".
        Dim latLon = Enumerable.Range(0, 12).Select(Function(i) "39 0 " & i).ToArray()
        Dim counties(11) As String, vData(0) As String, ErrMsg As String = "", strData As String = ""
        Dim savedFolder As String = gblAppDataFolder
        ' Files the batch downloads write go to the temp folder instead of the program's data
        ' folder.
        gblAppDataFolder = Path.GetTempPath()
        Dim asked = Serve(Function(url)
                              ' A row is returned only for the PIDs that appear in the URL, so
                              ' each batch gets rows for its own PIDs alone.
                              If url.Contains("/elev?") Then Return "</TH></TR>" & vbLf & String.Concat(pids.Where(Function(p) url.Contains(p)).Select(Function(p) "<TR><TD>" & p & "</TD><TD>1</TD><TD>2</TD><TD>3</TD><TD>4</TD><TD>5</TD></TR>" & vbLf)) & "</TABLE>"
                              ' Ten county entries answer a batch of ten points.
                              If url.Contains("getcounties") Then Return String.Concat(Enumerable.Repeat("<p>" & Space(29) & "CO", 10))
                              Return "PROGRAM = " & url
                          End Function,
                          Sub()
                              GetIntHistTextForAll(pids, New String(0) {}, 10, ErrMsg)
                              GetIDBDataForAll(pids, New String(0) {}, 10, ErrMsg)
                              GetVDataForAll(pids, New String(0) {}, 10, ErrMsg)
                              GetIntDsdata1(pids, strData, "", 10, ErrMsg)
                              GetIntPhotoListForAll(pids, New String(0) {}, 10, ErrMsg, False)
                              GetPosEllipHts(pids, strData, 10, ErrMsg)
                              ' rows come back in PID order, not in the order asked
                              GetVDataForAll({"AA0001", "AA0000"}, vData, 10, ErrMsg)
                              ' one to eleven: a batch of ten, then the eleventh point
                              GetIntStCo(latLon, counties, 10, ErrMsg)
                          End Sub)
        gblAppDataFolder = savedFolder
        ' Each of the six batch calls must have asked for the final PID in some request.
        Assert.Equal(6, asked.Where(Function(u) u.Contains("AA0100")).Count)
        ' Although AA0001 was asked first, its row fills the first slot, with columns joined by
        ' "|".
        Assert.Equal("AA0001|1|2|3|4|5", vData(0))
        ' The very last request carries the twelfth point, sent after the batch of ten.
        Assert.Contains("39 0 11", asked.Last)
        Assert.Equal("CO", counties(11))
    End Sub

    <Fact>
    Public Sub MarkServiceRepliesAreReadWhole()
        Dim ErrMsg As String = "", st As String = "", co As String = "", zone As String = "", zone2 As String = ""
        Dim hh As String = "", marks(0) As String, strData As String = "", strResult As String = ""
        Dim lat = {"390000", "390100"}, lon = {"1050000", "1050100"}, nbrs(1) As String
        Dim savedPath As String = SupportFilePath
        ' UpdateContribDatFile writes under SupportFilePath, so that path points to the temp
        ' folder for this test.
        SupportFilePath = Path.GetTempPath()
        Dim asked = Serve(Function(url)
                              ' The zone line comes after thirteen line breaks, so parsing must
                              ' read past them.
                              If url.Contains("spc_zones") Then Return StrDup(13, vbLf) & "CO031 NAD83 ZONE = 0501"
                              ' A reply longer than 40000 characters checks that HHFromBoxScore
                              ' reads it whole without error.
                              If url.Contains("ds_mark") Then Return Space(40000) & "|" & vbLf & "|"
                              ' Any request for the first point fails, including the batch that
                              ' contains it.
                              If url.Contains("Lat=390000,") Then Return "missing or bad parameters"
                              If url.Contains("multi_neighbors") Then Return "<p>" & vbLf & "<tr><td>AA0001</td></tr>" & vbLf
                              ' The agency reply runs past 4100 lines, so the count checked below
                              ' shows it was read to the end.
                              If url.Contains("get_contrib") Then Return "<pre>" & vbLf & "AB (1) AGENCY" & vbLf & StrDup(4100, vbLf)
                              If url.Contains("dropped") Then Return Nothing
                              Return "<TR><TD>AA0001"
                          End Function,
                          Sub()
                              GetStCoSPCZone("N", "390000", "W", "1050000", st, co, zone, zone2, 10, ErrMsg)
                              Assert.Equal("CO 031 0501", st & " " & co & " " & zone)
                              HHFromBoxScore("AA0001", hh, 10, ErrMsg)
                              Assert.Equal("", ErrMsg)
                              GetMkListByCO("CO", "031", marks, 10, ErrMsg)
                              ' the batch fails, so each of the two points is asked alone
                              GetNeighborsForAll(lat, lon, nbrs, ErrMsg, False)
                              ' The second point, asked alone, gets its neighbour as a
                              ' "|"-delimited row ending in CRLF.
                              Assert.Equal("|AA0001|" & vbCrLf, nbrs(1))
                              UpdateContribDatFile(strResult, 10, ErrMsg)
                              Assert.Equal("Update complete!" & vbCrLf & " 4102 Agencies found.", strResult)
                              ' a connection closed unanswered is an error, not data
                              GetIntData(BaseUrl & "/dropped", strData, 10, 3, ErrMsg)
                          End Sub)
        SupportFilePath = savedPath
        Assert.Contains("/retrieveMarkData/marks_by_county?state=CO&county=031", asked)
        Assert.NotEqual("", ErrMsg)
        Assert.Equal("", strData)
        ' a batch of blank PIDs asks nothing; a link tag left open runs to the end
        GetPosEllipHts(New String(1) {}, strData, 10, ErrMsg)
        ' Running on a task with a five-second wait makes an endless loop fail the test instead of
        ' hanging it.
        Dim cut = Threading.Tasks.Task.Run(Function() RemoveHyperlink("<a href=x>A</a> and <a href=y"))
        Assert.True(cut.Wait(5000))
        Assert.Equal("A and ", cut.Result)
    End Sub

    <Fact>
    Public Sub GetIntDataRetriesWithANewRequest()
        Dim ErrMsg As String = "", strData As String = "", n As Integer
        ' an empty answer is tried again after ten seconds
        Dim asked = Serve(Function(url) If(Threading.Interlocked.Increment(n) = 1, "", "second answer"),
                          Sub() GetIntData(BaseUrl & "/mark", strData, 10, 3, ErrMsg))
        Assert.Equal("second answer", strData)
        ' Two logged requests show that the retry opened a new connection.
        Assert.Equal(2, asked.Count)
    End Sub

    <Fact>
    Public Sub FtpDownloadReportsAnEmptyAddressAndAMissingFile()
        Dim ErrMsg As String = "", savedDir As String = CurDir(), folder As String = Path.GetTempPath()
        ' Synchronous call with an empty address.
        FtpDnldFile("anonymous", "", "", folder, "none.txt", False, ErrMsg)
        ' an asynchronous download ends in DnLdCompleted, on this thread as on the program's
        Dim status = Calibrate.My.MyProject.Forms.frmMain.sbStatusBar.Items(0)
        status.Text = ""
        Dim savedContext = Threading.SynchronizationContext.Current
        ' The completion callback is posted through the current synchronization context. A Windows
        ' Forms context set just for this call brings it back to this thread, and the saved
        ' context is restored right after.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        FtpDnldFile("anonymous", "test@survey.example", "ftp://127.0.0.1/none.txt", folder, folder & "none.txt", True, ErrMsg)
        Threading.SynchronizationContext.SetSynchronizationContext(savedContext)
        Dim until As Date = Now.AddSeconds(20)
        ' Messages are pumped for up to twenty seconds until the callback writes a status.
        Do While status.Text = "" And Now < until
            Application.DoEvents()
        Loop
        ' The working directory is restored after the download attempts, so later tests resolve
        ' relative paths as before.
        ChDir(savedDir)
        Assert.Equal("Error encountered.", status.Text)
    End Sub
End Class
