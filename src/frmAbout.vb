' Shows an About dialog with the application title and version, builds a plain-text report of
' machine details, and offers tools over the program's settings under HKCU "Software\VB and VBA
' Program Settings\<title>". The report goes into strSysInfo while dlgTrouble is visible and is
' otherwise shown through ViewFile. The registry button fills frmTreeView by recursing through
' that key, and the clear button deletes the whole key after confirmation. Form position and size
' are restored on load and saved on closing.
Imports Microsoft.Win32

Friend Class frmAbout
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set only by cmdSysInfo_Click, and only while dlgTrouble is visible; otherwise it keeps its
    ''' previous value.
    ''' </summary>
    Public strSysInfo As String = ""

    Public Sub cmdSysInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSysInfo.Click
        ' A failing step is skipped and the report carries on, so a failed DNS lookup leaves
        ' IPAddress empty instead of stopping the report.
        On Error Resume Next

        Dim I As Integer
        Dim Desc As String = "Computer Information: " & vbCrLf
        Dim Info As String = "Serial Ports: "
        Dim PortName As String
        For Each PortName In My.Computer.Ports.SerialPortNames
            Info = Info & PortName & " "
        Next PortName

        Dim IPAddress As String = ""
        Dim host As Net.IPHostEntry = Net.Dns.GetHostEntry(Net.Dns.GetHostName())
        Dim ip As Net.IPAddress
        ' Only the first IPv4 address is kept and IPv6 entries are passed over; with no IPv4
        ' address the line shows an empty value.
        For Each ip In host.AddressList()
            If ip.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
                IPAddress = ip.ToString()
                Exit For
            End If
        Next ip

        Desc = Desc & "Local IP Address: " & IPAddress & vbCrLf
        Desc = Desc & "User Name: " & My.User.Name & vbCrLf
        Desc = Desc & "Computer Name: " & My.Computer.Name & vbCrLf
        Desc = Desc & "Operating System Version: " & My.Computer.Info.OSVersion & vbCrLf
        Desc = Desc & "Operating System Name: " & My.Computer.Info.OSFullName & vbCrLf
        Desc = Desc & "Operating System Platform: " & My.Computer.Info.OSPlatform & vbCrLf
        ' The pattern groups digits, so 8589934592 becomes "8,589,934,592" where the culture's
        ' group separator is a comma.
        Desc = Desc & "Total Physical Memory: " & Format(My.Computer.Info.TotalPhysicalMemory, "###,###,###,###") & " bytes" & vbCrLf
        Desc = Desc & "Available Physical Memory: " & Format(My.Computer.Info.AvailablePhysicalMemory, "###,###,###,###") & " bytes" & vbCrLf
        Desc = Desc & "Total Virtual Memory: " & Format(My.Computer.Info.TotalVirtualMemory, "###,###,###,###") & " bytes" & vbCrLf
        Desc = Desc & "Available Virtual Memory: " & Format(My.Computer.Info.AvailableVirtualMemory, "###,###,###,###") & " bytes" & vbCrLf
        Desc = Desc & ".net Framework Version: " & System.Runtime.InteropServices.RuntimeEnvironment.GetSystemVersion & vbCrLf
        ' Reads from the same settings key that btnRegistry shows and btnClearReg deletes, and
        ' falls back to "30" when no value is stored.
        Desc = Desc & "Internet Timeout: " & GetSetting(My.Application.Info.Title, "Settings", "Timeout", "30") & " Sec." & vbCrLf

        Desc = Desc & Info & vbCrLf
        Desc = Desc & "Number of Monitors: " & gblMonitors.ToString & vbCrLf
        ' Monitors are numbered from 1 for display, while AllScreens is zero-based, hence I - 1;
        ' WorkingArea leaves out taskbars and docked bars.
        For I = 1 To gblMonitors
            Desc = Desc & "Monitor " & I.ToString & ": " & System.Windows.Forms.Screen.AllScreens(I - 1).WorkingArea.Width.ToString & "x" & System.Windows.Forms.Screen.AllScreens(I - 1).WorkingArea.Height.ToString & vbCrLf
        Next I

        'Characteristics
        Desc = Desc & "Standard Time zone: " & System.TimeZone.CurrentTimeZone.StandardName & vbCrLf
        Desc = Desc & "Daylight Time zone: " & System.TimeZone.CurrentTimeZone.DaylightName & vbCrLf

        ' Chooses where the report goes: it is kept for the troubleshooting dialog while that
        ' dialog is open, and shown to the user otherwise.
        If dlgTrouble.Visible = True Then
            strSysInfo = Desc
        Else
            ViewFile(Desc, False, 0, "", "N", False)
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub frmAbout_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        SaveFormLocationSize(Me)
    End Sub

    Private Sub frmAbout_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub frmAbout_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        LoadFormLocationSize(Me)

        Me.Text = "About " & My.Application.Info.Title
        ' Major uses "#0" and Minor uses "00", so version 2.5 with revision "17" reads "Version
        ' 2.05.17".
        Me.lblVersion.Text = "Version " & My.Application.Info.Version.Major.ToString("#0") _
                & "." & My.Application.Info.Version.Minor.ToString("00") & "." & gblRevision
        Me.lblTitle.Text = My.Application.Info.Title
        Me.lblDescription.Text = ""
    End Sub

    Private Sub btnRegistry_Click(sender As Object, e As System.EventArgs) Handles btnRegistry.Click
        On Error Resume Next

        Dim key As Microsoft.Win32.RegistryKey

        key = Registry.CurrentUser

        ' Add Node
        frmTreeView.TreeView1.Nodes.Add(New TreeNode(My.Application.Info.Title))

        ' Enumerate the program's registry keys under HKCU
        EnumRegKeys("Software\VB and VBA Program Settings\" & My.Application.Info.Title, frmTreeView.TreeView1.Nodes(0))

        ' Expand all nodes of the TreeView
        frmTreeView.TreeView1.ExpandAll()

        frmTreeView.Show()
    End Sub

    ''' <summary>
    ''' Walks the key depth first, opening each level read-only; a level that raises
    ''' SecurityException is added as a leaf named after the last path segment. For example,
    ''' "...\Title" with subkey "Settings" gets a child node "Settings" and a recursive call on
    ''' "...\Title\Settings".
    ''' </summary>
    Private Sub EnumRegKeys(ByVal Path As String, ByVal node As TreeNode)
        Dim Key As RegistryKey = Nothing
        Try
            Key = Registry.CurrentUser.OpenSubKey(Path, False)
        Catch ex As System.Security.SecurityException
            Dim Index As Integer = Path.LastIndexOf("\"c)
            ' Add node and then do nothing...
            node.Nodes.Add(Path.Substring(Index + 1))
        Finally
            If (Key IsNot Nothing) AndAlso (Key.SubKeyCount > 0) Then
                For Each subKeyName As String In Key.GetSubKeyNames()
                    ' Moving node down and then back to its Parent makes each sibling subkey
                    ' attach under the same parent instead of nesting under the previous sibling.
                    node = node.Nodes.Add(subKeyName)
                    EnumRegKeys(Path & "\" & subKeyName, node)
                    node = node.Parent
                Next
            End If
        End Try
    End Sub

    Private Sub btnClearReg_Click(sender As Object, e As System.EventArgs) Handles btnClearReg.Click
        On Error GoTo Err_Handler
        Dim strMsg As String
        Dim msgVal As MsgBoxResult

        strMsg = "Warning " & vbCrLf & _
            "This will clear window locations, sizes, MRU File list and program defaults!" & vbCrLf & _
            "   Continue?"

        ' DefaultButton2 makes No the default, so pressing Enter does not clear the settings.
        msgVal = MsgBox(strMsg, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Clear Program Registry Settings")
        If msgVal = MsgBoxResult.No Then Exit Sub

        ' If the key is absent, DeleteSubKeyTree raises an error, which Err_Handler reports and logs.
        My.Computer.Registry.CurrentUser.DeleteSubKeyTree("Software\VB and VBA Program Settings\" & My.Application.Info.Title)

        dlgSplashMsg.lblMsg.Text = "Done!"
        dlgSplashMsg.Show()
        ' This exit keeps the success path from falling into Err_Handler.
        Exit Sub
Err_Handler: MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, "", Me.Name, "btnClearReg.Click")
    End Sub

    ''' <summary>
    ''' The About form closes before the troubleshooting dialog opens; while dlgTrouble is visible,
    ''' cmdSysInfo_Click stores its report in strSysInfo instead of displaying it.
    ''' </summary>
    Private Sub btnTrouble_Click(sender As Object, e As System.EventArgs) Handles btnTrouble.Click
        Me.Close()
        dlgTrouble.Show()
    End Sub
End Class
