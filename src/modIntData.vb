' Wraps the .NET web and FTP clients to fetch text and binary data from the geodetic server and to
' transfer files by FTP. Most text lookups go through GetIntData, which sends a GET with retries
' and turns known server error pages into a short ErrMsg. isEquipInEDB and the photo-list routines
' build query URLs, call it, and parse the table rows that come back. The binary, download and
' upload routines share one module-level WebClient, so its headers, credentials and handlers carry
' over from one call to the next. Most routines report failure through a ByRef ErrMsg string
' rather than by throwing.
Imports System.IO
Imports System.Net
Imports System.Text

Partial Module modIntData
    Public gblTimeOut As Integer
    ''' <summary>
    ''' Timer whose Tick handler cancels any asynchronous operation still running on the shared
    ''' WebClient.
    ''' </summary>
    Private tmr As New Timer
    ''' <summary>
    ''' One WebClient shared by GetIntBinaryData, FtpDnldFile and FtpUpldFile; FtpDnldFile replaces
    ''' it with a fresh instance when a call fails.
    ''' </summary>
    Private WC As New WebClient
    ''' <summary>
    ''' Keeps the local file name of the most recent FtpDnldFile call.
    ''' </summary>
    Private strDLFileName As String

    ''' <summary>
    ''' Returns True when a GET on the URI gets any response without an exception, and False on any
    ''' exception. For HTTP, WebRequest raises an exception on error status codes, so a 404 or 500
    ''' from the server also gives False.
    ''' </summary>
    Public Function IsWebConnected(Optional ByVal strURI As String = "https://www.ngs.noaa.gov") As Boolean
        Dim _uri As New Uri(strURI)

        Dim _WR As WebRequest = WebRequest.Create(_uri)
        ' Sets TLS 1.2 process-wide before the request is sent, so the setting also applies to
        ' later requests in the same process.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        _WR.Proxy.Credentials = CredentialCache.DefaultCredentials

        Try
            Dim _WRes As WebResponse = _WR.GetResponse

            _WRes.Close()
            _WR = Nothing
            Return True
        Catch ex As Exception
            _WR = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The first three characters are the equipment code sent to the server. Everything from the
    ''' fourth character on, trimmed, is the serial searched for in the returned table. For example,
    ''' "ABC 1234" queries ecode=ABC and succeeds if the reply contains "&lt;td&gt;1234".
    ''' </summary>
    Public Function isEquipInEDB(ByRef strCodeNSerial As String, _
                                  ByVal intTimeOut As Integer) As Boolean
        Dim strID As String = ""
        Dim strTXD As String = ""
        Dim strRXD As String = ""

        isEquipInEDB = False

        strTXD = BaseUrl & "/get_rilist/rilist" & "?ecode=" & Left(strCodeNSerial, 3)

        ' The error text goes into strID and is never read, so the result depends only on whether
        ' the pattern occurs in whatever text came back.
        GetIntData(strTXD, strRXD, intTimeOut, 3, strID)

        ' The search is case-sensitive, and the serial has to be the first text of a cell.
        If InStr(1, strRXD, "<td>" & Trim$(Mid$(strCodeNSerial, 4)), vbBinaryCompare) > 0 Then
            isEquipInEDB = True
        End If
    End Function

    ''' <summary>
    ''' Performs an HTTP GET of strTXD and returns the body in strRXD. Known error replies are
    ''' mapped to ErrMsg. While it runs, it shows a wait cursor and a status-bar message, then puts
    ''' the earlier status-bar text back. intRetrys is the number of extra attempts, and intTimeOut
    ''' is in seconds.
    ''' </summary>
    Public Sub GetIntData(ByRef strTXD As String, ByRef strRXD As String, _
                          ByVal intTimeOut As Integer, _
                          ByVal intRetrys As Integer, ByRef ErrMsg As String)
        Dim dteTime As Date
        Dim intSleepTime As Integer
        Dim intIdx As Short, intStrt As Short, intEnd As Short
        Dim strStatusBarMsg As String = ""

        Try
            strRXD = ""
            If strTXD = "" Then Exit Sub
            ' The current status-bar text is saved so it can be restored at the end. It is
            ' replaced only when it is empty.
            strStatusBarMsg = frmMain.sbStatusBar.Items(0).Text
            If strStatusBarMsg = "" Then frmMain.sbStatusBar.Items(0).Text = "Retrieving data ..."
            ' Lets the form repaint the new status text before the call blocks the UI thread.
            Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor

            System.Net.ServicePointManager.Expect100Continue = True
            ' Setting to avoid Could not create SSL/TLS secure channel.
            ' https://blogs.msdn.microsoft.com/textbox/2017/07/11/six-reasons-you-shouldnt-upgrade-to-tls-1-2-yet/
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            ' Runs intRetrys + 1 attempts (3 gives four tries), each with a new request object,
            ' since a request that was sent once keeps its first answer. Branches that end in Exit
            ' For stop retrying. The others fall through to Retry, and ErrMsg keeps the last
            ' message if every attempt fails.
            For intIdx = 0 To intRetrys
                Dim WR As HttpWebRequest = CType(WebRequest.Create(strTXD), HttpWebRequest)
                WR.Proxy.Credentials = CredentialCache.DefaultCredentials
                WR.UserAgent = "Mozilla/5.0 (Windows; U; MSIE 9.0; Windows NT 9.0; en-US)"
                ' Seconds to milliseconds: 30 becomes 30000. An argument of 0 falls back to 100000
                ' ms, which is the HttpWebRequest default.
                WR.Timeout = intTimeOut * 1000
                If WR.Timeout = 0 Then WR.Timeout = 100000

                Dim WRes As HttpWebResponse
                Dim SR As StreamReader

                ErrMsg = ""
                Try
                    ' Non-success HTTP codes throw here, so their message ends up in strRXD
                    ' through the Catch below and goes through the same checks as a body would.
                    WRes = CType(WR.GetResponse, HttpWebResponse)
                    SR = New StreamReader(WRes.GetResponseStream)
                    strRXD = SR.ReadToEnd()
                    SR.Close()

                Catch
                    strRXD = Err.Description
                    ' A failed request stays a failure when no branch below names its message.
                    ErrMsg = strRXD
                    Debug.Print(strRXD)
                End Try

                ' Order matters: the specific server messages are tested before the generic
                ' "ERROR:" branch. Any response matching none of them is treated as success, unless
                ' the request itself failed: then ErrMsg keeps its message and no data is returned.
                If InStr(1, UCase$(strRXD), "GOVERNMENT SHUTDOWN") > 0 Then
                    ErrMsg = "Government Shutdown"
                    Exit For

                ElseIf (InStr(strRXD, "Unable to connect to dbORA-28040") > 0) Then
                    ErrMsg = "The NGS IDB may be offline." & vbCrLf & _
                             "Please retry later."
                    Exit For

                ElseIf (strRXD = "The remote server returned an error: (404) Not Found.") Then
                    ErrMsg = strRXD
                    Exit For

                ElseIf (InStr(strRXD, "not a valid month") > 0) Then
                    ErrMsg = "Error: ORA-01843: not a valid month"
                    Exit For

                ElseIf InStr(1, UCase$(strRXD), "FORBIDDEN") > 0 Then
                    ErrMsg = "Server problem." & vbCrLf & _
                             "Try again later."
                    Exit For

                ElseIf InStr(1, UCase$(strRXD), "MISSING OR BAD PARAMETERS") > 0 Then
                    ErrMsg = "Bad or missing parameters:" & vbCrLf & _
                             strTXD
                    Exit For

                ElseIf InStr(1, strRXD, "Unauthorized") > 0 Then
                    ' Shows the login form modally. A successful login clears ErrMsg and falls
                    ' through to Retry, so the same URL is requested again after the wait.
                    frmLogin.ShowDialog(frmMain)
                    If frmLogin.LoginSucceeded = True Then
                        ErrMsg = "" 'Try this again
                    Else
                        ErrMsg = "Internet access failed!"
                        Exit For
                    End If

                ElseIf InStr(1, UCase(strRXD), "INPUT INCOMPLETE") > 0 Then
                    ErrMsg = "Invalid input data!"
                    Exit For

                ElseIf InStr(1, UCase$(strRXD), "THE REQUESTED RESOURCE") > 0 Then
                    ' The +13 skips "Status 404 -" and the space after it, and the message runs up
                    ' to the next "<". For example, "Status 404 - /x/y</h1>" yields "/x/y".
                    intStrt = InStr(1, strRXD, "Status 404 -") + 13
                    intEnd = InStr(intStrt, strRXD, "<")
                    ErrMsg = "The requested resource (" & Mid$(strRXD, intStrt, intEnd - intStrt) & ") is unavailable."
                    Exit For

                ElseIf InStr(1, UCase$(strRXD), "RESULT OF STRING CONCATENATION IS TOO LONG") > 0 Then
                    ErrMsg = "RESULT OF STRING CONCATENATION IS TOO LONG"
                    Exit For

                ElseIf InStr(1, UCase$(strRXD), "MAXIMUM OPEN CURSORS EXCEEDED") > 0 Then
                    ErrMsg = "MAXIMUM OPEN CURSORS EXCEEDED"
                    Exit For

                ElseIf InStr(1, UCase$(strRXD), "TEMPORARILY UNAVAILABLE") Then
                    ErrMsg = "Server is temporarily unavailable!"
                    Exit For

                ElseIf strRXD = "" Then
                    GoTo Retry

                ElseIf InStr(1, UCase$(strRXD), "ERROR REPORT") > 0 Then
                    ErrMsg = "Error running servlet." & vbCrLf & _
                             "Contact NGS to report problem."
                    Exit For

                ElseIf InStr(1, UCase$(strRXD), "STREAM WAS NOT READABLE") > 0 Then
                    ' No Exit For here, so this and the other branches without one keep ErrMsg and
                    ' try again after the wait.
                    ErrMsg = "Stream was not readable!"

                ElseIf InStr(1, UCase$(strRXD), "ERROR:") > 0 Then
                    ' The +7 skips "ERROR:" and one space. The text up to the first line feed is
                    ' kept and its markup is removed, so "ERROR: ORA-1 bad</p>" followed by a
                    ' newline becomes "ORA-1 bad". If no line feed follows, Left with 0 leaves an
                    ' empty message. The request URL is put in front of the message.
                    ErrMsg = Mid$(strRXD, InStr(1, UCase$(strRXD), "ERROR:") + 7)
                    ErrMsg = Left(ErrMsg, InStr(2, ErrMsg, vbLf))
                    ErrMsg = Replace(ErrMsg, vbCr, "")
                    ErrMsg = Replace(ErrMsg, vbLf, "")
                    ErrMsg = Replace(ErrMsg, "</font>", "")
                    ErrMsg = Replace(ErrMsg, "</p>", "")
                    ErrMsg = strTXD & vbCrLf & ErrMsg

                ElseIf InStr(1, UCase$(strRXD), "UNABLE TO CONNECT TO THE DATABASE") > 0 Then
                    ErrMsg = "Unable to connect to the database!"

                ElseIf InStr(1, UCase$(strRXD), "UNABLE TO CONNECT TO THE REMOTE SERVER") > 0 Then
                    ErrMsg = "Unable to connect to the remote server!"

                ElseIf strRXD = vbNullChar Then
                    GoTo Retry

                ElseIf Right(strRXD, 1) = vbNullChar Then
                    GoTo Retry

                ElseIf Right(strRXD, 4) = "null" Then
                    ErrMsg = "null received from server." & vbCrLf & _
                             "Try later."
                    ' Leaves the Sub at once, so the wait cursor and the changed status bar are
                    ' not restored on this path.
                    Exit Sub

                ElseIf InStr(1, strRXD, "The remote name could not be resolved") > 0 Then
                    ErrMsg = "Unable to connect!"

                ElseIf InStr(1, strRXD, "The operation has timed out") > 0 Then
                    ErrMsg = strRXD & "!"

                Else
                    frmMain.sbStatusBar.Items(0).Text = ""
                    ' Reached both on success and when the request threw with a message no branch
                    ' matched. In the second case, the error text is removed from strRXD so that
                    ' callers see no data.
                    If ErrMsg <> "" Then strRXD = ""
                    Exit For
                End If

' The wait grows by 10 seconds with each pass: 10, then 20, then 30. The loop spins on the UI
' thread without processing messages, so the form does not respond while it waits.
Retry:
                intSleepTime = intSleepTime + 10
                frmMain.sbStatusBar.Items(0).Text = "Unable to connect.  Retrying in " & intSleepTime.ToString & " sec..."
                frmMain.Refresh()
                ' The clock time is used rather than Timer, which goes back to zero at midnight.
                dteTime = Date.UtcNow.AddSeconds(intSleepTime)
                Do While Date.UtcNow < dteTime
                Loop
            Next

            ' After a loop that ran through all its attempts, the counter stands at intRetrys + 1.
            ' This path is taken only when that value is 5, which means intRetrys was 4.
            If intIdx = 5 Then
                GoTo NextExitSub
            End If
            Cursor.Current = Cursors.Default
            frmMain.sbStatusBar.Items(0).Text = strStatusBarMsg

        Catch
            ' An unexpected exception leaves here with the cursor and status bar still in their
            ' busy state.
            ErrMsg = Err.Description
        End Try

        Exit Sub
NextExitSub:
        Cursor.Current = Cursors.Default
        frmMain.sbStatusBar.Items(0).Text = ""
        ' Appends "Unknown error" and the current Err.Description, which may be empty, to the last
        ' message from the loop.
        ErrMsg = ErrMsg & vbCrLf & Err.Description & "Unknown error"
    End Sub

    ''' <summary>
    ''' Downloads strTXD as raw bytes into b. Here intRetrys is the total number of attempts, so 0
    ''' makes no request and leaves b and ErrMsg as they were. The first success stops the loop.
    ''' </summary>
    Public Sub GetIntBinaryData(ByRef strTXD As String, _
                                ByRef b() As Byte, _
                                ByVal intRetrys As Integer, ByRef ErrMsg As String)
        Dim intIdx As Integer
        If strTXD = "" Then Exit Sub

        For intIdx = 1 To intRetrys
            Try
                ' The header is added in "name:value" form, which WebHeaderCollection.Add(String)
                ' accepts.
                WC.Headers.Add("User-Agent:Mozilla/5.0 (Windows; U; MSIE 9.0; Windows NT 9.0; en-US)")
                b = WC.DownloadData(strTXD)
                ErrMsg = ""
            Catch
                ErrMsg = "Unable to connect!"
                Continue For
            End Try
            Exit For
        Next

    End Sub

    ''' <summary>
    ''' Cancels whatever asynchronous operation the shared WebClient is running and stops the timer
    ''' so it does not fire again.
    ''' </summary>
    Private Sub tmr_tick(ByVal sender As Object, _
                         ByVal e As EventArgs)
        WC.CancelAsync()
        tmr.Stop()
    End Sub

    Private Sub wc_DownloadFileCompleted(ByVal sender As Object, _
    ByVal e As EventArgs)
        tmr.Stop()
    End Sub

    ''' <summary>
    ''' Asks an FTP server for the size of a file with the SIZE command and returns it in
    ''' lngFileSize. The request URI is strURI followed directly by strRmtDir, so the caller has to
    ''' supply the separators and the file name inside those two strings.
    ''' </summary>
    Public Sub FtpFileSize(ByVal strURI As String, ByVal strRmtDir As String, ByVal strUserName As String, _
                           ByVal strPassWord As String, ByVal blnKeepAlive As Boolean, ByVal strRmtFileName As String, _
                           ByRef lngFileSize As Long, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim ReqFTP As FtpWebRequest = DirectCast(FtpWebRequest.Create(strURI & strRmtDir), FtpWebRequest)
        Dim response As FtpWebResponse
        On Error GoTo ReqSizeErr

        ReqFTP.Timeout = intTimeOut * 1000                      'Milliseconds
        ReqFTP.KeepAlive = blnKeepAlive
        ReqFTP.Credentials = New NetworkCredential(strUserName, _
                                                          strPassWord)
        ReqFTP.Proxy.Credentials = CredentialCache.DefaultCredentials
        ReqFTP.Method = "SIZE"
        response = DirectCast(ReqFTP.GetResponse(), FtpWebResponse)
        ' On failure, lngFileSize is left unchanged. On success, ErrMsg is not cleared, so callers
        ' should reset it before calling.
        lngFileSize = response.ContentLength
        response.Close()
        Exit Sub

ReqSizeErr:
        ErrMsg = Err.Description
    End Sub

    ''' <summary>
    ''' Downloads strURI into strLocFileName, either blocking or asynchronously, with the progress
    ''' bar driven by DnLdPrgCH and DnLdCompleted. Errors from an asynchronous download do not reach
    ''' the Catch here; only DnLdCompleted sees them.
    ''' </summary>
    Public Sub FtpDnldFile(ByVal strUserName As String, ByVal strPassword As String, _
                          ByVal strURI As String, ByVal strDLFolder As String, ByRef strLocFileName As String, _
                          ByVal blnAsync As Boolean, ByRef ErrMsg As String)
        Dim uri As Uri

        If strURI = "" Then
            Exit Sub
        End If
        uri = New Uri(strURI)

        If (My.Computer.FileSystem.DirectoryExists(strDLFolder)) Then
            ' Changing the working directory makes a relative strLocFileName resolve inside
            ' strDLFolder.
            ChDir(strDLFolder)
        End If
        strDLFileName = strLocFileName
        WC.Proxy.Credentials = CredentialCache.DefaultCredentials
        Try
            ' Matches the 0–100 range of ProgressPercentage, which DnLdPrgCH copies straight into
            ' the bar.
            frmMain.PB.Maximum = 100

            WC.Headers.Add("User-Agent:Mozilla/5.0 (Windows; U; MSIE 9.0; Windows NT 9.0; en-US)")
            WC.Credentials = New NetworkCredential(strUserName, strPassword)

            If blnAsync = True Then
                ' The handlers are attached to the shared WebClient and stay attached after the
                ' download finishes.
                AddHandler WC.DownloadProgressChanged, AddressOf DnLdPrgCH
                AddHandler WC.DownloadFileCompleted, AddressOf DnLdCompleted
                frmMain.PB.Visible = True
                WC.DownloadFileAsync(uri, strLocFileName)
            Else
                frmMain.sbStatusBar.Items(0).Text = "Downloading " & strLocFileName
                WC.DownloadFile(uri, strLocFileName)
                frmMain.sbStatusBar.Items(0).Text = "Downloading complete. "
            End If
        Catch
            ' Replaces the shared client, which drops the headers, credentials and handlers set on
            ' the old one.
            WC = New WebClient
            ErrMsg = "Unable to connect!"
            frmMain.PB.Visible = False
            frmMain.sbStatusBar.Items(0).Text = "Error encountered."
        End Try
    End Sub

    Private Sub DnLdPrgCH(ByVal sender As System.Object, _
                     ByVal e As System.Net.DownloadProgressChangedEventArgs)
        frmMain.PB.Value = e.ProgressPercentage
    End Sub

    Private Sub DnLdCompleted(ByVal sender As System.Object, _
                     ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        ' A failed or cancelled download reports as the synchronous one does in FtpDnldFile.
        If e.Error IsNot Nothing Or e.Cancelled Then
            frmMain.sbStatusBar.Items(0).Text = "Error encountered."
        Else
            frmMain.sbStatusBar.Items(0).Text = "Download complete."
        End If
        frmMain.PB.Visible = False
    End Sub

    ''' <summary>
    ''' Uploads a local file to strRmtAddress with the FTP STOR method using the shared WebClient.
    ''' The server reply is decoded as ASCII and returned in strResponse. The reply or the error is
    ''' written to the log file held in gblArrLogFName(2).
    ''' </summary>
    Public Sub FtpUpldFile(ByVal strUserName As String, ByVal strPassword As String, _
                           ByRef strRmtAddress As String, ByRef strLocFileName As String, _
                           ByRef strResponse As String, ByRef ErrMsg As String)
        Dim bteResponse As Byte()

        frmMain.sbStatusBar.Items(0).Text = "Uploading data ..."
        WC.Credentials = New NetworkCredential(strUserName, strPassword)
        WC.Proxy.Credentials = CredentialCache.DefaultCredentials
        Try
            bteResponse = WC.UploadFile(strRmtAddress, "STOR", strLocFileName)
            ErrMsg = ""
            strResponse = System.Text.Encoding.ASCII.GetString(bteResponse)
            WriteToLog(gblArrLogFName(2), strResponse)
        Catch
            ErrMsg = Err.Description & vbCrLf & _
                     "Unable to connect!"
            WriteToLog(gblArrLogFName(2), ErrMsg)
        End Try

        frmMain.sbStatusBar.Items(0).Text = ""
    End Sub

    ''' <summary>
    ''' Lists an FTP directory, with names only or with full details, into arrLines. On error, only
    ''' ErrMsg is set and arrLines is left unchanged.
    ''' </summary>
    Public Sub FtpDirList(ByVal strRmtAddress As String, ByVal strUserName As String, ByVal strPassword As String, _
                          ByVal blnKeepAlive As Boolean, ByVal blnDetailed As Boolean, ByRef arrLines() As String, _
                          ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim strLine As String = ""
        Dim request As FtpWebRequest = DirectCast(FtpWebRequest.Create(strRmtAddress), FtpWebRequest)
        On Error GoTo ReqDirlistErr

        request.Timeout = intTimeOut * 1000                        'Milliseconds
        request.KeepAlive = blnKeepAlive
        request.Credentials = New NetworkCredential(strUserName, strPassword)
        If blnDetailed Then
            request.Method = WebRequestMethods.Ftp.ListDirectoryDetails
        Else
            request.Method = WebRequestMethods.Ftp.ListDirectory
        End If

        Dim response As FtpWebResponse = DirectCast(request.GetResponse(), FtpWebResponse)
        Dim reader As StreamReader = New StreamReader(response.GetResponseStream())

        Dim arrReader As New List(Of String)
        ' strLine starts as "" and is added before the first read, so arrLines(0) is always empty.
        ' A listing of "a.txt" and "b.txt" gives {"", "a.txt", "b.txt"}. ReadLine returns Nothing
        ' at the end of the stream, which stops the loop.
        While strLine IsNot Nothing
            arrReader.Add(strLine)
            strLine = reader.ReadLine()
        End While
        arrLines = arrReader.ToArray
        reader.Close()
        response.Close()

        Exit Sub

ReqDirlistErr:
        ErrMsg = Err.Description
    End Sub


    'Query web for available Photolist for Every photo in the database
    Public Sub GetIntPhotoListForAll(ByRef arrPIDs() As String, _
                                     ByRef arrPhotoData() As String, _
                                     ByVal intTimeOut As Integer, _
                                     ByRef ErrMsg As String, _
                                     Optional ByRef blnChangPB As Boolean = True)
        'This sub getsonly photos for pids where pid values are in a array.
        Dim intBatchStart As Integer = 0
        Dim intIdx As Short
        Dim intBatch As Short
        Dim intBatchPos As Short
        Dim arrLines() As String
        Dim strPhotoData As String = ""
        Dim strRXD As String = ""
        Dim strTXD As String = ""
        Dim intStrBeg As Integer
        ' Starts with an empty array (UBound -1), so each ReDim Preserve of UBound + 1 appends the
        ' next entry at index 0, 1, 2 and so on.
        ReDim arrPhotoData(-1)

        If blnChangPB Then
            frmMain.PB.Maximum = UBound(arrPIDs) + 1
            frmMain.PB.Visible = True
        End If

        ' Finds where the six-character PID sits inside the entries by trying start positions 1,
        ' 2, 6 and 7. The first entry with a valid PID at any of these positions fixes that offset
        ' for every entry. If no entry matches, the routine fails.
        For intIdx = 0 To UBound(arrPIDs)
            If isValidPID(Left(arrPIDs(intIdx), 6)) Then
                intStrBeg = 1
                GoTo BegingOfStr
            End If
            If isValidPID(Mid(arrPIDs(intIdx), 2, 6)) Then
                intStrBeg = 2
                GoTo BegingOfStr
            End If
            If isValidPID(Mid(arrPIDs(intIdx), 6, 6)) Then
                intStrBeg = 6
                GoTo BegingOfStr
            End If
            If isValidPID(Mid(arrPIDs(intIdx), 7, 6)) Then
                intStrBeg = 7
                GoTo BegingOfStr
            End If
        Next intIdx
        ErrMsg = "Location of pids not found in array."
        Exit Sub

BegingOfStr:
        ' Sends up to 10 requests of 100 space-separated PIDs each, so only the first 1000 entries
        ' are ever requested. Blank entries are skipped, and each request gets three attempts.
        For intBatch = 1 To 10
            strTXD = BaseUrl & "/get_image/get_imageWD?PID="
            For intBatchPos = 0 To 99
                If Trim(arrPIDs(intBatchPos + intBatchStart)) <> "" Then
                    strTXD = strTXD & Mid$(arrPIDs(intBatchPos + intBatchStart), intStrBeg, 6) & " "
                End If
                If intBatchPos + intBatchStart = UBound(arrPIDs) Then Exit For
            Next intBatchPos
            strTXD = Left(strTXD, Len(strTXD) - 1)        'Strip off last space
            GetIntData(strTXD, strRXD, intTimeOut, 2, ErrMsg)
            If ErrMsg = "" Then
                strRXD = Replace(strRXD, vbCr, "")            'Strip off carriage returns
                arrLines = Split(strRXD, vbLf)
                For intIdx = LBound(arrLines) To UBound(arrLines)
                    arrLines(intIdx) = Trim(arrLines(intIdx))
                    If arrLines(intIdx) = "" Then Continue For
                    ' Each table row becomes one entry, with the leading "<td>" removed and the
                    ' other cell tags turned into "|". For example, "<td>AB1234<td>x.jpg" becomes
                    ' "AB1234|x.jpg".
                    If Left(arrLines(intIdx), 4) = "<td>" Then
                        ReDim Preserve arrPhotoData(UBound(arrPhotoData) + 1)
                        strPhotoData = Mid(arrLines(intIdx), 5)
                        arrPhotoData(UBound(arrPhotoData)) = Replace(strPhotoData, "<td>", "|")
                    End If
                Next
            Else
                ' Both paths stop the batching. Rows from earlier batches are kept and still
                ' passed to SortStringList.
                If InStr(1, ErrMsg, "null") > 0 Or InStr(ErrMsg, "Unable to connect") > 0 Then
                    Exit For
                End If
                frmMain.sbStatusBar.Items(0).Text = ""
                Exit For
            End If

            ' Stops after the batch that reached the last index (an inner loop that ran through
            ' leaves intBatchPos at 100, one past its batch). Progress is only shown for the batches
            ' before it.
            If intBatchPos + intBatchStart = UBound(arrPIDs) And intBatchPos < 100 Then Exit For
            If blnChangPB Then
                If intBatchPos + intBatchStart < frmMain.PB.Maximum Then
                    frmMain.PB.Value = intBatchPos + intBatchStart
                End If
            End If
            frmMain.sbStatusBar.Items(0).Text = Str(intBatchPos + intBatchStart) & " downloaded so far..."
            frmMain.Refresh()
            ' With 250 entries (UBound 249), the first two batches leave intBatchPos at 100 and
            ' show progress of 100 and 200. The third batch stops at position 49, and 49 + 200 =
            ' 249 ends the loop.
            intBatchStart = intBatchStart + 100
        Next intBatch
        SortStringList(arrPhotoData, 1)

    End Sub

    'Query web for available Photolist for selected state and county
    Public Sub GetIntPhotolistStCo(ByVal strState As String, ByVal strCoFips As String, ByRef arrPhotoData() As String, _
                                   ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim intIdx As Integer
        Dim strPhotoData As String = ""
        Dim strRXD As String = ""
        Dim strTXD As String = ""
        Dim arrLines() As String

        strTXD = BaseUrl & "/get_image/get_imageWD?state=" & strState & "&county=" & strCoFips
        GetIntData(strTXD, strRXD, intTimeOut, 3, ErrMsg)
        If ErrMsg = "" Then
            strRXD = Replace(strRXD, vbCr, "")            'Strip off carriage returns
            arrLines = Split(strRXD, vbLf)
            For intIdx = LBound(arrLines) To UBound(arrLines)
                arrLines(intIdx) = Trim(arrLines(intIdx))
                If arrLines(intIdx) = "" Then Continue For
                If Left(arrLines(intIdx), 4) = "<td>" Then
                    ReDim Preserve arrPhotoData(UBound(arrPhotoData) + 1)
                    strPhotoData = Mid(arrLines(intIdx), 5)
                    strPhotoData = Replace(strPhotoData, "<td>", "|")
                    arrPhotoData(UBound(arrPhotoData)) = strPhotoData
                End If
            Next
        Else
            ' Either way, nothing is added to the array and ErrMsg stays set for the caller.
            If InStr(1, ErrMsg, "null") > 0 Or InStr(ErrMsg, "Unable to connect") > 0 Then
                Exit Sub
            End If
            frmMain.sbStatusBar.Items(0).Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Saves one photo as strFolder &amp; PhotoFile, so strFolder has to end with a path separator.
    ''' If strPhotoNum is already a full URL on the image host, it is fetched directly with one
    ''' attempt and the file name goes through FixFName2. Otherwise it is treated as an image ID and
    ''' requested from the server script with two attempts.
    ''' </summary>
    Public Sub GetIntPhotoFile(ByVal strPhotoNum As String, ByVal strFolder As String, ByVal PhotoFile As String, ByRef ErrMsg As String)
        Dim strTXD As String
        Dim B(0) As Byte
        Dim intFNum As Integer

        frmMain.sbStatusBar.Text = "Downloading " & PhotoFile & "..."

        If Left(strPhotoNum, 26) = "https://img.geocaching.com" Then
            GetIntBinaryData(strPhotoNum, B, 1, ErrMsg)
            PhotoFile = FixFName2(PhotoFile)
        Else
            strTXD = BaseUrl & "/cgi-bin/get_image.prl?PROCESSING=get_image&IID=" & strPhotoNum
            GetIntBinaryData(strTXD, B, 2, ErrMsg)
        End If
        ' If the download failed, no file is written.
        If ErrMsg <> "" Then Exit Sub

        intFNum = FreeFile()
        FileOpen(intFNum, strFolder & PhotoFile, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared)
        ' Writes the downloaded bytes as they are; Binary mode adds no header or length prefix for
        ' a byte array.
        FilePut(intFNum, B)
        FileClose(intFNum)
        ErrMsg = ""
    End Sub

End Module
