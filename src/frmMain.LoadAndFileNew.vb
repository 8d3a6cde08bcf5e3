' Sets up the main form and creates new project files. Load restores settings from the registry,
' resets the menus and asks the user a series of startup questions. FormClosing saves the form
' font, which Load reads back at the end. mnuFileNew_Click takes the user through several steps in
' order: pick a .tra file, pick a .des file, fill in the data set form, write the header records,
' then choose units. Values are passed between steps through shared module-level variables such as
' TraFileName, DesFile and gblState. GetDescripFname confirms or replaces a description file name
' through its ByRef argument.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Menu Items "
#End Region

    ''' <summary>
    ''' Saves the font under a section named after the form; frmMain_Load reads these same keys
    ''' back, with Courier New at 10 as the defaults.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting(My.Application.Info.Title, Me.Name, "FontName", Me.Font.Name)
        SaveSetting(My.Application.Info.Title, Me.Name, "FontSize", Me.Font.Size.ToString)

    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim hours As Double, i As Short
        Dim ErrLoc, msg, txt, sDate As String
        Dim sName As String = ""
        Dim answer As Short
        Dim prevDate, currentdate As DateTime
        Dim daynightmsg As String = ""
        Dim FontName As String = ""
        Dim FontSize As Single
        Dim lastcheck As String = vbNullString
        Dim lastdate As String = vbNullString
        Dim cboText As String = vbNullString
        Dim cboSelected As String = vbNullString
        Dim cboList As String = vbNullString
        Dim Choice As String = vbNullString
        Dim Choices As String = vbNullString
        Dim PreviousSession As String = vbNullString
        Dim UserName As String = vbNullString

        ' Later replaced by Application.StartupPath, so CheckLoadFiles sees that value.
        SupportFilePath = My.Application.Info.DirectoryPath & "\"
        '*-Sets up Recent Menu - Recently used files
        mruMan = New MRUManager(mnuRecent, My.Application.Info.Title, m_Recent)
        gblRevision = "00"
        ' From here on, an error in any statement is skipped and Load carries on with the next
        ' one, so a failing Main or registry read does not stop the form from opening.
        On Error Resume Next
        Call Main()
        LoadFormLocationSize(Me)
        ' A saved position past the primary screen's height or width, for example from a monitor
        ' no longer attached, is reset to the top-left corner so the window stays reachable.
        If Me.Top > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Or _
            Me.Left > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width Then
            Me.Left = 0
            Me.Top = 0
        End If
        ' These menus stay disabled until mnuFileNew_Click has chosen a .des file.
        mnuFilePrint.Enabled = False 'Make sure these guys are disabled at startup
        mnuView.Enabled = False
        mnuMeas.Enabled = False 'We only enable this after filenew
        mnuAnalyze.Enabled = False
        mnuAdjust.Enabled = False
        mnuTools.Enabled = False
        UserName = My.User.Name
        If InStr(UserName, "\") > 0 Then
            UserName = Mid(UserName, InStrRev(UserName, "\") + 1)
        End If
        currentdate = Now
        sDate = currentdate.ToShortDateString
        ' Timer counts seconds since midnight, so 14:30 gives 52200 / 3600 = 14.5 hours, which
        ' selects "afternoon".
        hours = DateAndTime.Timer / 3600
        If hours < 12 Then
            daynightmsg = "morning"
        ElseIf hours < 18 Then
            daynightmsg = "afternoon"
        Else
            daynightmsg = "evening"
        End If

        SupportFilePath = Application.StartupPath & "\"
        '-------------------------------------------------------
        CheckLoadFiles(ErrLoc) 'checks for Calibrate related files and copies them to windows if not there
        '-------------------------------------------------------
        If ErrLoc <> "" Then 'If there are ErrLoc then elements are not on users computer
            MsgBox(Err.Description & vbCrLf & ErrLoc) 'exit on error, display error
        End If

        ' The default is today's date, so on a first run the gap is 0 days and no update prompt
        ' appears.
        lastdate = GetSetting(My.Application.Info.Title, "Settings", "LastUpdate", sDate)

        ' If the stored text is not a date, prevDate keeps its default minimum value, so the day
        ' difference is very large and the prompt is shown.
        If IsDate(lastdate) Then
            prevDate = CDate(lastdate)
        End If

        ' Prompts when 30 or more days have passed; today's date is saved only when the user
        ' declines the update check.
        If Not DateDiff(DateInterval.Day, prevDate, currentdate) < 30 Then
            Dim msgLastUpdate As String = "Good " & daynightmsg & " " & UserName & "." & vbCrLf & "It has been a month or more since you last checked for updates." & vbCrLf & "Would you like to check now?"
            answer = MsgBox(msgLastUpdate, MsgBoxStyle.YesNo, My.Application.Info.Title)
            If answer = MsgBoxResult.Yes Then
                mnuWebToolsUpdateProg_Click(mnuWebToolsUpdateProg, New EventArgs)
            Else
                lastdate = currentdate.ToShortDateString
                SaveSetting(My.Application.Info.Title, "Settings", "LastUpdate", lastdate)
            End If
        End If


        ' Yes hides Adjust, shows Analyze and clears blnManager; No does the opposite.
        answer = MsgBox("Are you testing an EDMI over a published CBL?", MsgBoxStyle.YesNo, "Type of User")
        If answer = MsgBoxResult.Yes Then
            blnManager = False
            mnuAdjust.Visible = False
            mnuAnalyze.Visible = True
        Else
            blnManager = True
            mnuAdjust.Visible = True
            mnuAnalyze.Visible = False
        End If
        'internet timeout, total station port and timeout: settings the user can change
        gblTimeOut = Val(GetSetting(My.Application.Info.Title, "Settings", "Timeout", "30"))
        gblComPort = GetSetting(My.Application.Info.Title, "Settings", "ComPort", "COM1")
        gblTSTimeOut = Val(GetSetting(My.Application.Info.Title, "Settings", "TSTimeout", "10"))

        '-------------------------------------------------------
        Dim regName As String = GetSetting(My.Application.Info.Title, "Settings", "Registered", "")
        If regName = "" Then 'Then we have not registered
            answer = MsgBox("If you register this product, you will be notified of" & vbCrLf & "  any important updates and announcements." & vbCrLf & "Your info will be kept confidential." & vbCrLf & "Would you Like to register Calibrate?", MsgBoxStyle.YesNo, "Product Registration")
            If answer = MsgBoxResult.Yes Then
                mnuHelpRegister.PerformClick()

            End If
        End If

        ' The font is restored last, after every startup dialog, and the width is then fixed at
        ' 485.
        FontName = GetSetting(My.Application.Info.Title, Me.Name, "FontName", "Courier New")
        FontSize = Val(GetSetting(My.Application.Info.Title, Me.Name, "FontSize", "10"))
        Me.Font = New Font(FontName, FontSize)
        Me.Width = 485
    End Sub
    Public Sub mnuFileNew_Click(sender As Object, e As EventArgs) Handles mnuFileNew.Click

        Dim tFDesc As Integer
        Dim ErrLoc As String = ""
        Dim projTitle As String = ""
        Dim COPName As String = ""
        Dim PrevForm As String = ""


        ' Any runtime error jumps to bad, which closes open files, shows the message and logs it.
        On Error GoTo bad
        With SFD1
            .FileName = ""
            .Filter = "Tra Files (*.tra)|*.tra"
            .Title = "Create Tra File"
            .InitialDirectory = GetSetting(My.Application.Info.Title, "Settings", "LastTraDirectory", "")
            .DefaultExt = "tra"
            .OverwritePrompt = True
            ' Cancelling here leaves all earlier state unchanged.
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End With
        If SFD1.FileName = "" Then
            Exit Sub
        End If

        ' TraFileName and the directory settings are set, and an existing file is recycled, before
        ' the .des prompt; cancelling that prompt does not undo these changes.
        TraFileName = SFD1.FileName 'return filename to other sub.
        CurrentDirectory = Path.GetDirectoryName(TraFileName) 'Set the current directory

        gblProjTitle = ""
        gblState = ""
        frmDataSet.Clearform()
        'If the file exists delete it and start again
        If System.IO.File.Exists(TraFileName) Then
            My.Computer.FileSystem.DeleteFile(SFD1.FileName, UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin)
        End If
        SaveSetting(My.Application.Info.Title, "Settings", "LastTraFullname", TraFileName)
        SaveSetting(My.Application.Info.Title, "Settings", "LastTraDirectory", Path.GetDirectoryName(TraFileName) & "\")

        With OFD1 'bring up dialog
            .FileName = ""
            .Filter = "WinDesc Files (*.des)|*.des"
            .Title = "Use .des File"
            .InitialDirectory = GetSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", Path.GetDirectoryName(TraFileName) & "\")
            .DefaultExt = "des"
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End With
        DesFile = OFD1.FileName 'return filename to other sub.


        SaveSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", Path.GetDirectoryName(DesFile) & "\")
        ' Cuts the four characters of ".des" and adds new suffixes, so C:\job\site.des gives
        ' site.hdr, site.inx, site_des.err, site_poi.csv and site_cbl.bbk in the same folder.
        HdrFile = Strings.Left(DesFile, Len(DesFile) - 4) & ".hdr"
        InxFile = Strings.Left(DesFile, Len(DesFile) - 4) & ".inx"
        ErrFile = Strings.Left(DesFile, Len(DesFile) - 4) & "_des.err"
        POIFile = Strings.Left(DesFile, Len(DesFile) - 4) & "_poi.csv"
        BbkObsFile = Strings.Left(DesFile, Len(DesFile) - 4) & "_cbl.bbk"

        If DesFile = "" Then
            Beep()
        Else
            mnuEdit.Enabled = True
            mnuView.Enabled = True
            mnuMeas.Enabled = True
            mnuAnalyze.Enabled = True
            mnuAdjust.Enabled = True
            mnuTools.Enabled = True
            mnuFilePrint.Enabled = True
            frmDataSet.txtLine.Text = ""
            frmDataSet.txtProjTitle.Text = ""
            frmDataSet.txtComment.Text = ""
            frmOptions.cboChoices.Items.Clear()
            frmSelectPoints.lstPoints.Items.Clear()
        End If

        ClearDescVariable()

        Call frmDataSet.SetUpForm("des")

        ' Shown modally, so the title and COP name below are read only after the user closes the
        ' data set form.
        frmDataSet.ShowDialog(Me)
        projTitle = frmDataSet.txtProjTitle.Text
        COPName = frmDataSet.txtCOPName.Text

        ' FreeFile supplies an unused file number; Output mode creates or truncates the file, and
        ' the J record is written before the P record.
        tFDesc = FreeFile()
        FileOpen(tFDesc, TraFileName, OpenMode.Output, OpenAccess.Write, OpenShare.Shared) 'Open Tra File
        Call PrintJRec(tFDesc, projTitle, ErrLoc)
        Call PrintPRec(tFDesc, COPName, "", gblState, "", ErrLoc)

        ' With no argument, FileClose closes every file opened through FileOpen.
        FileClose()

        '*-If there was an error then Exit Sub without saying this stuff
        If ErrLoc <> "" Then
            Exit Sub
        End If


        dlgUnits.ShowDialog(Me)

        mnuMeas.Enabled = True 'Can make measurements since a new file is opened/created
        Exit Sub
bad:
        FileClose()
        MsgBox(Err.Description & vbCrLf & "Error creating new Tra file.", MsgBoxStyle.Critical)

        Call SaveErrorInfo(Err.Description, ErrLoc, Me.Name, "mnuFileNew.Click")


    End Sub

    Public Sub GetDescripFname(ByRef Ext As String, ByRef DFile As String)
        Dim ErrLoc As String = ""
        Dim answer As Short
        On Error GoTo bad
        ' Uses the TraDirectory key, which is separate from the LastTraDirectory key written by
        ' mnuFileNew_Click, and falls back to c:\ if that folder does not exist.
        Dim tDir As String = GetSetting(My.Application.Info.Title, "Settings", "TraDirectory", "")
        If IO.Directory.Exists(tDir) Then
            OFD1.InitialDirectory = tDir
            SFD1.InitialDirectory = tDir
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If
        ' If DFile is empty, answer stays 0; File.Exists on an empty name is false, so the dialog
        ' opens without asking.
        If DFile <> "" Then
            answer = MsgBox("Use this description file:" & vbCrLf & DFile & " ?", MsgBoxStyle.YesNo, My.Application.Info.Title)
        End If
        ' A named file that exists is kept only if the user answers Yes; otherwise the user picks
        ' a new one.
        If Not System.IO.File.Exists(DFile) Or answer = MsgBoxResult.No Then
            With OFD1
                .Filter = "(Description Files)|*.des"
                .Title = "Open Description File"
                .InitialDirectory = ""
                .FileName = ""
                .DefaultExt = "des"
                ' The dialog result is not checked; because FileName was cleared first, Cancel
                ' gives DFile an empty string.
                .ShowDialog()
            End With
            DFile = OFD1.FileName
        End If
        '-----------------------------------
        Exit Sub
bad:
        FileClose()
        MsgBox(Err.Description & vbCrLf & ErrLoc)

        Call SaveErrorInfo(Err.Description, ErrLoc, Me.Name, "GetDescriptionFname")


    End Sub
    Public Sub UpdateFiles()

    End Sub
    Public Sub Renumlines()

    End Sub
    Private Sub mnuFileExit_Click(sender As Object, e As EventArgs) Handles mnuFileExit.Click
        ' Closing raises FormClosing, which saves the font settings.
        Me.Close()

    End Sub


End Class
