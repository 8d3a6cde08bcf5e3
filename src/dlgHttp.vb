Imports System.IO
Imports System.Net
Public Class dlgHttp
    Public strURL As String = ""
    ' The local name, relative to the program's folder (an absolute path is kept as it is).
    Public strHttpFile As String = ""

    ''' <summary>
    ''' Downloads strURL to strHttpFile before it returns, showing the kilobytes received in
    ''' pbrPercent (the caller sets its Maximum from the expected size). Returns False on any
    ''' failure, with the reason in lblStatus, and then leaves no file behind.
    ''' </summary>
    Public Function StartHttpDownload() As Boolean
        Dim strFile As String = ""
        Dim WR As WebRequest
        Dim WRes As WebResponse = Nothing
        Dim inStream As Stream = Nothing
        Dim outStream As FileStream = Nothing
        Dim buf(8191) As Byte
        Dim intRead As Integer
        Dim lngTotal As Long

        Try
            strFile = Path.Combine(My.Application.Info.DirectoryPath, strHttpFile)
            pbrPercent.Value = 0
            Me.Show()
            Me.Refresh()
            Application.DoEvents()

            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            WR = WebRequest.Create(strURL)
            WR.Proxy.Credentials = CredentialCache.DefaultCredentials
            If gblTimeOut > 0 Then WR.Timeout = gblTimeOut * 1000
            WRes = WR.GetResponse()
            inStream = WRes.GetResponseStream()
            outStream = New FileStream(strFile, FileMode.Create, FileAccess.Write)
            Do
                intRead = inStream.Read(buf, 0, buf.Length)
                If intRead = 0 Then Exit Do
                outStream.Write(buf, 0, intRead)
                lngTotal = lngTotal + intRead
                pbrPercent.Value = Math.Min(CInt(lngTotal \ 1024), pbrPercent.Maximum)
                Application.DoEvents()
            Loop
            outStream.Close()
            WRes.Close()
            Me.Hide()
            Return True

        Catch ex As Exception
            ' The form stays up with the reason, since some callers only stop.
            If outStream IsNot Nothing Then outStream.Close()
            If WRes IsNot Nothing Then WRes.Close()
            If outStream IsNot Nothing AndAlso File.Exists(strFile) Then File.Delete(strFile)
            lblStatus.Text = "Download failed: " & ex.Message
            SaveErrorInfo(ex.Message, strURL, Me.Name, "StartHttpDownload")
            Return False
        End Try
    End Function
End Class
