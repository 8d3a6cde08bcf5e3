' Sets up the program at startup and supplies shared file, path, list and combo-box helpers for
' the rest of the program. Main writes the browser-emulation registry value, refuses a second
' running instance, builds gblAppDataFolder and the log paths in gblArrLogFName, then shows the
' splash form for four seconds. DOSToUnix and UnixToDOS later put their temp file in
' gblAppDataFolder, so they depend on Main having run first. FTA reads a file into a line array
' and reports its line-break style, which ATF accepts back when writing; RemoveLastLine and three
' of the combo loaders build on FTA. Many routines report failure through a ByRef ErrMsg string
' rather than by raising, most of the On Error handlers record the failure through SaveErrorInfo,
' and several helpers drive controls on frmMain directly, so that form must be loaded.
Imports System.IO

Module modFU

    ''' <summary>
    ''' Set once by Main to the per-user folder for this product, or to the program folder as a
    ''' fallback, and always ending in a backslash so file names can be appended directly; the
    ''' conversion routines keep their temp file here.
    ''' </summary>
    Public gblAppDataFolder As String
    Public gblOutputFolder As String
    ''' <summary>
    ''' Filled by Main at indexes 1 to 14, each a fixed name under gblAppDataFolder, so these paths
    ''' are valid only after Main has run.
    ''' </summary>
    Public gblArrLogFName(14) As String
    ''' <summary>
    ''' Number of screens, counted once at startup in Main.
    ''' </summary>
    Public gblMonitors As Int16

    Public blnWorkOffline As Boolean
    ''' <summary>
    ''' Strips the extension only when the last dot comes after the last backslash: "C:\a\b.txt"
    ''' (slash 5, dot 7) gives "C:\a\b", while "C:\a.b\c" (dot 5, slash 6) and a name with neither
    ''' character (both 0) come back unchanged.
    ''' </summary>
    Public Function GetBaseFName(ByVal strFileName As String) As String
        Dim intDot As Int16
        Dim intSlash As Int16

        intDot = InStrRev(strFileName, ".")
        intSlash = InStrRev(strFileName, "\")

        If intSlash < intDot Then
            GetBaseFName = Left$(strFileName, intDot - 1)       ' Remove extension
        Else
            GetBaseFName = strFileName                          ' Do not remove extension
        End If

    End Function

    ''' <summary>
    ''' Makes the per-user browser emulation value for this program's executable match the major
    ''' version read from the machine-wide key, rewriting it only when it is missing or different.
    ''' Every failure, including the exceptions thrown inside for an unreadable or too-old version,
    ''' ends in the empty Catch, so the caller is never told anything.
    ''' </summary>
    Public Sub EnsureBrowserEmulationEnabled()
        Dim appName = My.Application.Info.AssemblyName
        Dim keyname = "Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION"
        Dim keyname2 = "HKEY_CURRENT_USER\" & keyname
        Dim target = ""
        Dim version As String = ""
        Try
            ' svcUpdateVersion is tried first and Version only when it is absent; if the key
            ' itself is missing, OpenSubKey returns Nothing and the GetValue call throws, which
            ' the empty Catch absorbs.
            Dim verobj = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Microsoft\Internet Explorer").GetValue("svcUpdateVersion")
            If verobj Is Nothing Then
                verobj = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Microsoft\Internet Explorer").GetValue("Version")
            End If
            Dim intVersion As Integer
            If verobj IsNot Nothing Then
                ' Only the text before the first dot is kept, so "12.3.4" becomes "12" and "9.5"
                ' becomes "9"; a value with no dot makes IndexOf return -1 and Substring throw,
                ' which also ends in the Catch.
                version = verobj.ToString.Substring(0, verobj.ToString.IndexOf("."))
                Select Case version
                    Case "7"
                        intVersion = 7000 'IE7. 
                    Case "8"
                        intVersion = 8888 'IE8.
                    Case "9"
                        intVersion = 9999 'IE9. requires SP1 though
                    Case "10"
                        intVersion = 10001 'IE10.
                    Case Else
                        ' Majors not listed above reach this branch: 6 or lower throws, 11 or
                        ' higher all receive the same value, and text CInt can't parse throws;
                        ' both throws end in the empty Catch.
                        If CInt(version) < 11 Then
                            Throw New Exception("IE Version no supported")
                        End If
                        intVersion = 11001 'IE11.
                End Select
            Else
                Throw New Exception("Registry error")
            End If
            ' target was inferred as String from its "" initialiser, so the stored value arrives
            ' as text and CInt turns it back into a number for the comparison; Nothing means the
            ' value or the key doesn't exist yet.
            target = Microsoft.Win32.Registry.GetValue(keyname2, appName & ".exe", Nothing)
            If target Is Nothing OrElse CInt(target) <> intVersion Then
                ' SetValue creates the key path under HKEY_CURRENT_USER when it doesn't exist, so
                ' no earlier setup of the key is needed.
                Microsoft.Win32.Registry.SetValue(keyname2, appName & ".exe", intVersion)
                'this line solves error in VS2013 that keypress are inputed more than once
                Microsoft.Win32.Registry.SetValue(keyname2, appName & ".vshost.exe", intVersion)
            End If
        Catch
        End Try

    End Sub


    Sub Main()
        EnsureBrowserEmulationEnabled() 'do set registry key
        '*** execute only one instance of this program
        On Error Resume Next
        ' From here on any failing statement is skipped and the next one runs. The count includes
        ' this process itself, so more than one process with the same name means another copy is
        ' already running.
        If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then
            MessageBox.Show("Already running! - Exiting")
            ' Exit Sub follows Application.Exit so none of the folder setup or splash code below
            ' runs in the second copy.
            Application.Exit()
            Exit Sub
        End If

        gblMonitors = System.Windows.Forms.Screen.AllScreens.Length

        '*** establish gblAppDataFolder
        gblAppDataFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        If InStr(gblAppDataFolder, "Roaming") > 0 Then
            gblAppDataFolder = Left$(gblAppDataFolder, InStr(gblAppDataFolder, "Roaming")) & "oaming\" & My.Application.Info.ProductName & "\"
        Else
            If InStr(gblAppDataFolder, "Local") > 0 Then
                gblAppDataFolder = Left$(gblAppDataFolder, InStr(gblAppDataFolder, "Local")) & "ocal\" & My.Application.Info.ProductName & "\"
            Else
                If InStr(gblAppDataFolder, "LocalLow") > 0 Then
                    gblAppDataFolder = Left$(gblAppDataFolder, InStr(gblAppDataFolder, "LocalLow")) & "ocalLow\" & My.Application.Info.ProductName & "\"
                Else        'use local folder
                    ' Neither name was found, so the program's own folder is used and the logs and
                    ' temp file sit next to the executable.
                    gblAppDataFolder = My.Application.Info.DirectoryPath & "\"
                End If
            End If
        End If
        ' Created here because the log paths below and the temp file in the conversion routines
        ' assume the folder exists; with Resume Next in force, a failed creation is skipped
        ' without any message.
        If Not Directory.Exists(gblAppDataFolder) Then
            MkDir(gblAppDataFolder)
        End If

        ' The array is addressed by position only, so any code reading these paths depends on each
        ' index keeping the name assigned here.
        gblArrLogFName(1) = gblAppDataFolder & "CountyCorr.log"
        gblArrLogFName(2) = gblAppDataFolder & "FTP.log"
        gblArrLogFName(3) = gblAppDataFolder & "GPXSubmit.log"
        gblArrLogFName(4) = gblAppDataFolder & "HHSubmit.log"
        gblArrLogFName(5) = gblAppDataFolder & "PhotoSubmit.log"
        gblArrLogFName(6) = gblAppDataFolder & "PhotoTrSubmit.log"
        gblArrLogFName(7) = gblAppDataFolder & "RecoverySubmit.log"
        gblArrLogFName(8) = gblAppDataFolder & "MkTypeCorrection.log"
        gblArrLogFName(9) = gblAppDataFolder & "LogoCorrection.log"
        gblArrLogFName(10) = gblAppDataFolder & "StampingCorrection.log"
        gblArrLogFName(11) = gblAppDataFolder & "SettingClass.log"
        gblArrLogFName(12) = gblAppDataFolder & "Designation.log"
        gblArrLogFName(13) = gblAppDataFolder & "TextProblem.log"
        gblArrLogFName(14) = gblAppDataFolder & "FPR.log"

        'end establish gblAppDataFolder

        'a Splash Screen ist set and so it ist shown
        frmNGSSplash.Show()
        ' Refresh and DoEvents paint the form now, because the wait loop below keeps the thread
        ' busy and processes no window messages until it ends.
        frmNGSSplash.Refresh()
        Application.DoEvents()

        'waiting loop, that the Splash Screen remains shown for 4 seconds
        Dim dtimVerzoegerung As Date = System.DateTime.Now.AddSeconds(4)

        ' Spins on the CPU until the deadline four seconds ahead has passed; meanwhile the splash
        ' stays visible but cannot repaint or respond.
        Do While (System.DateTime.Compare(dtimVerzoegerung, System.DateTime.Now) > 0)
            '** intentionally left blank
        Loop

        'Now we hidden the Splash Screen and release it 
        frmNGSSplash.Hide()
        frmNGSSplash.Dispose()

    End Sub

    ''' <summary>
    ''' Reads a whole text file into arrFile, one element per line, and sets strFileType to DOS, MAC
    ''' or UNIX from the line breaks it finds. Missing and zero-length files only set ErrMsg and
    ''' leave arrFile and strFileType as they were. A file ending in a line break yields an empty
    ''' last element, because Split keeps the text after the final separator. With blnAddToArray the
    ''' existing lines come first in the result.
    ''' </summary>
    Public Sub FTA(ByRef strFileName As String, _
                             ByRef arrFile() As String, _
                             ByRef strFileType As String, _
                             ByRef ErrMsg As String, _
                             Optional blnAddToArray As Boolean = False)
        Dim fi As Int16
        Dim fs As Int16
        Dim ft As Int16
        Dim strFiles As String = ""
        Dim strFileCon As String = ""
        Dim strOrigCon As String = ""
        Dim i As Int16
        Dim u As Int16
        Dim j As Integer = 0
        ' Read failures jump to errorHandler, which turns the common VB file error numbers into
        ' readable messages and records them.
        On Error GoTo errorHandler
        ErrMsg = ""

        If Not File.Exists(strFileName) Then
            ErrMsg = strFileName & " file not found!"
            Exit Sub
        Else
            If FileLen(strFileName) = 0 Then
                ErrMsg = strFileName & " file empty!"
                Exit Sub
            End If

            strFileCon = My.Computer.FileSystem.ReadAllText(strFileName)
            ' Any CR decides between DOS and MAC: CR with LF is DOS, CR alone is MAC. Mixed files
            ' count as DOS, and removing every CR there turns a lone CR into no break at all, so
            ' "a" CR "b" LF "c" becomes the lines "ab" and "c".
            If InStr(1, strFileCon, vbCr) > 0 Then   'file is DOS or MAC
                If InStr(1, strFileCon, vbLf) > 0 Then   'file is DOS
                    strFileType = "DOS"
                    strFileCon = Replace(strFileCon, vbCr, "")
                    If blnAddToArray Then
                        ' The old lines are joined with the same separator and the new text is
                        ' appended with nothing between, so the last old line and the first new
                        ' line merge unless the old array ends with an empty element: {"a","b"}
                        ' plus "c" LF "d" gives {"a","bc","d"}, while {"a",""} gives
                        ' {"a","c","d"}. The MAC and UNIX branches follow the same rule.
                        strOrigCon = Join(arrFile, vbLf)
                        strFileCon = strOrigCon & strFileCon
                    End If
                    arrFile = Split(strFileCon, vbLf)
                Else                                   'file is MAC
                    strFileType = "MAC"
                    If blnAddToArray Then
                        strOrigCon = Join(arrFile, vbCr)
                        strFileCon = strOrigCon & strFileCon
                    End If
                    arrFile = Split(strFileCon, vbCr)
                End If
            Else
                'file is UNIX or single line
                If InStr(1, strFileCon, vbLf) > 0 Then   'file is UNIX
                    strFileType = "UNIX"
                    If blnAddToArray Then
                        strOrigCon = Join(arrFile, vbLf)
                        strFileCon = strOrigCon & strFileCon
                    End If
                    arrFile = Split(strFileCon, vbLf)
                Else                                   'file is single line
                    If blnAddToArray Then
                        ' A one-line file is appended as a new element and strFileType keeps the
                        ' caller's value; without blnAddToArray the type is reported as DOS.
                        ReDim Preserve arrFile(UBound(arrFile) + 1)
                        arrFile(UBound(arrFile)) = strFileCon
                    Else
                        strFileType = "DOS"
                        ReDim arrFile(0)
                        arrFile(0) = strFileCon
                    End If
                End If
            End If
        End If
        Exit Sub
errorHandler:
        FileClose()
        Select Case Err.Number
            Case 53
                ErrMsg = "File " & strFileName & " not found!"
            Case 70
                ErrMsg = "Permission to open " & strFileName & " denied."
            Case 75
                ErrMsg = "Unable to read from " & strFileName
            Case Else
                ErrMsg = Err.Description
        End Select
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "FTA")
    End Sub
    ''' <summary>
    ''' Reads a whole file into strFiCon exactly as stored, keeping its original line breaks. ErrMsg
    ''' is cleared on success and set when the file is missing or the read fails; in both failure
    ''' cases strFiCon keeps its previous value.
    ''' </summary>
    Public Sub FTS(ByRef strFileName As String, _
                             ByRef strFiCon As String, _
                             ByRef ErrMsg As String)
        Dim fi As Int16  'file number
        Dim fs As Int16  'file size
        Dim strFiles As String = ""
        Dim i As Int16
        Dim j As Integer = 0
        On Error GoTo errorHandler
        If File.Exists(strFileName) Then
            strFiCon = My.Computer.FileSystem.ReadAllText(strFileName)
            strFiles = Replace(strFiles, vbCr, "")
            strFiles = Replace(strFiles, vbLf, " ")
            ErrMsg = ""
        Else
            ErrMsg = strFileName & " file not found!"
        End If
        Exit Sub
errorHandler:
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "FTS")
    End Sub
    ''' <summary>
    ''' Writes strFiCon to strFileName, replacing any existing content; Print adds no line break, so
    ''' the file holds exactly the text given. An empty file name is rejected with a message before
    ''' anything is opened.
    ''' </summary>
    Public Sub STF(ByRef strFileName As String, _
                             ByRef strFiCon As String, _
                             ByRef ErrMsg As String)
        Dim fi As Int16
        On Error GoTo errorHandler
        ErrMsg = ""
        If StrComp(strFileName, "") = 0 Then
            ErrMsg = "Filename not specified!"
        Else
            fi = FreeFile()
            FileOpen(fi, strFileName, OpenMode.Output)
            Print(fi, strFiCon)
            FileClose(fi)
        End If
        Exit Sub
errorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "STF")
    End Sub

    ''' <summary>
    ''' Writes arrFile as text lines using the separator for strFileType, compared without regard to
    ''' case, with "" meaning DOS. When intMaxLines is 0 or the array's upper bound is below it, one
    ''' file gets every line plus a trailing separator; otherwise the lines are spread over numbered
    ''' files built from the name and its extension, and strFileName itself is not written.
    ''' </summary>
    Public Sub ATF(ByVal strFileName As String, _
                             ByRef arrFile() As String, _
                             ByVal strFileType As String, _
                             ByRef ErrMsg As String, _
                             Optional ByVal intMaxLines As Integer = 0)
        Dim fi As Int16
        Dim strFileCon As String = ""
        Dim strLineFeed As String = ""
        Dim strNewFName As String = ""
        Dim strFileExt As String = ""
        Dim i As Integer
        Dim intJ As Integer
        Dim intDot As Integer = InStrRev(strFileName, ".")
        Dim intFiC As Integer = 1

        On Error GoTo errorHandler
        ErrMsg = ""
        fi = FreeFile()

        ' Testing intMaxLines = 0 here also keeps the Mod in the chunk loop from ever dividing by
        ' zero. With intMaxLines 3, an array with upper bound 2 (three lines) still goes to a
        ' single file, and upper bound 3 starts chunking.
        If intMaxLines = 0 Or UBound(arrFile) < intMaxLines Then
            Select Case UCase$(strFileType)
                Case "UNIX"
                    strFileCon = Join(arrFile, vbLf)
                    ' The trailing separator is added only when the joined text doesn't already
                    ' end with one, so an array read by FTA from a file ending in a break, whose
                    ' last element is empty, is written back with a single final break instead of
                    ' two.
                    If Right(strFileCon, 1) <> vbLf Then
                        strFileCon = strFileCon & vbLf
                    End If
                Case "MAC"
                    strFileCon = Join(arrFile, vbCr)
                    If Right(strFileCon, 1) <> vbCr Then
                        strFileCon = strFileCon & vbCr
                    End If
                Case "DOS", "WINDOWS", "PC", ""
                    strFileCon = Join(arrFile, vbCrLf)
                    If Right(strFileCon, 2) <> vbCrLf Then
                        strFileCon = strFileCon & vbCrLf
                    End If
                Case Else
                    ErrMsg = "Invalid file type!"
                    Exit Sub
            End Select
            ' OpenMode.Output truncates an existing file and Print adds nothing, so the separators
            ' joined above are the only line breaks written.
            FileOpen(fi, strFileName, OpenMode.Output)
            Print(fi, strFileCon)
            FileClose(fi)
        Else        'writing out in separate chunks
            Select Case UCase$(strFileType)
                Case "UNIX"
                    strLineFeed = vbLf
                Case "MAC"
                    strLineFeed = vbCr
                Case "DOS", "WINDOWS", "PC", ""
                    strLineFeed = vbCrLf
            End Select
            If intDot = 0 Then
                intDot = Len(strFileName)
                strFileExt = ".txt"
            Else
                strFileExt = Mid$(strFileName, intDot)
            End If
            ' Chunk names put the counter before the extension: "C:\out.txt" becomes
            ' "C:\out1.txt", "C:\out2.txt" and so on, which is the series DeleteFileSeries
            ' removes.
            strNewFName = Left$(strFileName, intDot - 1)

            FileOpen(fi, strNewFName & intFiC.ToString & strFileExt, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
            For intJ = LBound(arrFile) To UBound(arrFile)
                ' The switch happens when intJ + 1 is a multiple of intMaxLines, before that line
                ' is printed, so the first file gets one line fewer than the rest: with
                ' intMaxLines 3 and indexes 0 to 6, file 1 holds 0 to 1, file 2 holds 2 to 4 and
                ' file 3 holds 5 to 6.
                If ((intJ + 1) Mod intMaxLines = 0) Then    'time to write out to a new file
                    FileClose(fi)
                    intFiC = intFiC + 1
                    FileOpen(fi, strNewFName & intFiC.ToString & strFileExt, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
                End If
                ' Every line, the last included, gets its separator here; OpenShare.Shared lets
                ' other readers open a chunk while it is being written.
                Print(fi, arrFile(intJ) & strLineFeed)
            Next
            FileClose(fi)
        End If
        Exit Sub
errorHandler:
        FileClose()
        Select Case Err.Number
            Case 53
                ErrMsg = "File " & strFileName & " not found!"
            Case 70
                ErrMsg = "Permission to open " & strFileName & " denied."
            Case 75
                ErrMsg = "Unable to write to " & strFileName
            Case Else
                ErrMsg = Err.Description
        End Select
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "ATF")
    End Sub

    ''' <summary>
    ''' Removes a file and the numbered chunk files ATF's splitting makes from the same name, trying
    ''' suffixes 1 to 200; a name without a dot returns at once and nothing is deleted.
    ''' </summary>
    Public Sub DeleteFileSeries(strFileName As String)
        Dim intI As Integer
        Dim strNewFName As String = ""
        Dim intDot As Integer = InStrRev(strFileName, ".")
        Dim strFileExt As String = ""
        Dim strNewFileName As String = ""

        If intDot = 0 Then Exit Sub

        strFileExt = Mid$(strFileName, intDot)
        strNewFName = Left$(strFileName, intDot - 1)
        If File.Exists(strFileName) Then
            File.Delete(strFileName)
        End If

        For intI = 1 To 200
            strNewFileName = strNewFName & intI.ToString & strFileExt
            If File.Exists(strNewFileName) Then
                Kill(strNewFileName)            'Does not delete original
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies the lines of each listed file into strCombFileName, which is opened for Output and so
    ''' starts empty, skipping names that don't exist or equal the target name. Lines that are
    ''' non-empty and contain no "@" are always copied; empty lines and lines containing "@" are
    ''' copied only from files whose names end in "-tx.txt". ErrMsg ends up holding the message from
    ''' the last FTA call unless the handler replaces it.
    ''' </summary>
    Public Sub CombineTextFiles(ByRef arrFileNames() As String, _
                                ByRef strCombFileName As String, _
                                ByRef ErrMsg As String)
        Dim strFileCon() As String = New String(0) {}
        Dim fi As Int16
        Dim i As Int16
        Dim J As Int16
        Dim strFType As String = ""
        Dim strSaveName As String = ""

        On Error GoTo errorHandler

        frmMain.sbStatusBar.Items(0).Text = "Combining files"
        fi = FreeFile()
        frmMain.PB.Visible = True
        ' The bar's maximum comes from the open-file dialog's selection, not from arrFileNames, so
        ' the values set below stay in range only when arrFileNames has no more entries than that
        ' selection; a larger value makes the ProgressBar raise and the handler ends the run.
        frmMain.PB.Maximum = UBound(frmMain.OFD1.FileNames) + 1
        frmMain.PB.Value = 0
        FileOpen(fi, strCombFileName, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        For i = LBound(arrFileNames) To UBound(arrFileNames)
            If File.Exists(arrFileNames(i)) And arrFileNames(i) <> strCombFileName Then
                ' FTA leaves the array as it was for a file that is empty or fails to read, so the
                ' previous file's lines are cleared first.
                ReDim strFileCon(-1)
                FTA(arrFileNames(i), strFileCon, strFType, ErrMsg)
                For J = LBound(strFileCon) To UBound(strFileCon)
                    If strFileCon(J) <> "" And InStr(strFileCon(J), "@") = 0 Then
                        'assume this text is control information - include it for now
                        PrintLine(fi, strFileCon(J))
                    Else
                        If Right(arrFileNames(i), 7) = "-tx.txt" Then
                            PrintLine(fi, strFileCon(J))
                        End If
                    End If
                Next J
                frmMain.PB.Value = i + 1
            End If
        Next i
        FileClose(fi)
        frmMain.PB.Visible = False
        Exit Sub
errorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "CombineTextFiles")
    End Sub

    ''' <summary>
    ''' Rewrites a file whose only line breaks are CRs so each CR becomes CR LF, and swaps one
    ''' character code for another in the same pass. Files that contain any LF, or no CR at all, are
    ''' left untouched with ErrMsg empty.
    ''' </summary>
    Public Sub MacToDOS(ByRef strFileName As String, _
                        ByRef ErrMsg As String)
        Dim fi As Int16
        Dim fl As Integer
        Dim strFilConMac As String = ""
        ErrMsg = ""
        On Error GoTo errorHandler
        ' The file is read in Binary mode into a string pre-filled with one space per byte,
        ' because FileGet fills a string up to its current length.
        fl = FileLen(strFileName)
        fi = FreeFile()
        FileOpen(fi, strFileName, OpenMode.Binary)
        strFilConMac = Space(fl)
        FileGet(fi, strFilConMac)
        FileClose(fi)

        If InStr(1, strFilConMac, vbLf) = 0 And InStr(1, strFilConMac, vbCr) > 0 Then
            ' A file whose first character is "D" with "." at positions 5 and 8 is exempt from
            ' conversion; UTD applies the same test.
            If Left$(strFilConMac, 1) = "D" And Mid$(strFilConMac, 5, 1) = "." And Mid$(strFilConMac, 8, 1) = "." Then
                Exit Sub
            End If
            ' "a" CR "b" CR becomes "a" CR LF "b" CR LF, and OpenMode.Output below truncates the
            ' file before the longer text is written.
            strFilConMac = Replace(strFilConMac, vbCr, vbCrLf)
            strFilConMac = Replace(strFilConMac, Chr(161), Chr(248))    'replace diamond char with degree char
            FileOpen(fi, strFileName, OpenMode.Output)
            Print(fi, strFilConMac)
            FileClose(fi)
        End If
        Exit Sub
errorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "MacToDOS")
    End Sub

    ''' <summary>
    ''' Removes every CR from a file in place, whatever its current break style: "a" CR LF "b"
    ''' becomes "a" LF "b", but a file using CR alone loses its breaks, so "a" CR "b" becomes "ab".
    ''' Unlike MacToDOS and UTD there is no exemption test.
    ''' </summary>
    Public Sub DTU(ByRef strFileName As String, _
                        ByRef ErrMsg As String)
        'Replaces CR with nothing
        Dim fi As Int16
        Dim fl As Integer
        Dim strFilConMac As String = ""
        On Error GoTo errorHandler
        ErrMsg = ""
        fl = FileLen(strFileName)
        fi = FreeFile()
        FileOpen(fi, strFileName, OpenMode.Binary)
        strFilConMac = Space(fl)
        FileGet(fi, strFilConMac)
        FileClose(fi)

        strFilConMac = Replace(strFilConMac, vbCr, "")
        FileOpen(fi, strFileName, OpenMode.Output)
        Print(fi, strFilConMac)
        FileClose(fi)
        Exit Sub
errorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "DTU")
    End Sub

    ''' <summary>
    ''' Removes every CR from a file so CR LF breaks become LF. Files whose names end in "dsc",
    ''' compared without case, are copied character by character into the temp file and then swapped
    ''' in; any other file is read whole, stripped and rewritten.
    ''' </summary>
    Public Sub DOSToUnix(ByRef strFileName As String, _
                         ByRef ErrMsg As String)
        Dim strFileCon As String = ""
        Dim strFileConUnix As String = ""
        Dim fi As Int16
        Dim intLOF As Integer
        Dim i As Integer
        Dim j As Integer
        Dim intBegin As Integer
        Dim strFileName2 As String
        Dim sngDelim As Single
        Dim CountOfCode As Int64 = 0
        Dim blnOnlyChars As Boolean = True
        Dim Buff As String
        Dim strTempFile As String = ""
        Dim fi2 As Int16

        ErrMsg = ""

        On Error GoTo errorHandler
        Dim fname As String = "c:\test.xml"
        If My.Computer.FileSystem.FileExists(strFileName) Then
            If File.GetAttributes(strFileName) = FileAttributes.ReadOnly Then
                ErrMsg = strFileName & " is read-only!"
                Exit Sub
            End If
        End If

        '*** use temp file for conversion

        strTempFile = gblAppDataFolder & "Temp.$$$"
        ' The temp name is the same one UnixToDOS uses, so a leftover from an earlier run is
        ' removed first; the path relies on gblAppDataFolder having been set by Main.
        If File.Exists(strTempFile) Then
            Kill(strTempFile)
        End If

        fi = FreeFile()
        'determine file type
        If LCase(Right$(strFileName, 3)) = "dsc" Then     'binary
            sngDelim = DateAndTime.Timer                            'begin binary conversion
            FileOpen(fi, strFileName, OpenMode.Binary)
            fi2 = FreeFile()
            FileOpen(fi2, strTempFile, OpenMode.Binary)

            ' One character is read per FileGet into the one-character buffer; the loop leaves as
            ' soon as EOF turns true after a read, so a read that hit the end is never written.
            Do While Not EOF(fi)
                Buff = " "
                FileGet(fi, Buff)
                If EOF(fi) Then
                    Exit Do
                End If
                If Buff = vbCr Then      'remove CR
                    j = j + 1
                Else
                    FilePut(fi2, Buff)
                End If
                i = i + 1
                ' The bar moves one step per 100 characters and stops at its maximum, so a file
                ' longer than Maximum times 100 characters leaves the bar full instead of raising
                ' an error.
                If i Mod 100 = 0 Then
                    If frmMain.PB.Value < frmMain.PB.Maximum Then
                        frmMain.PB.Value = frmMain.PB.Value + 1
                    End If
                End If
            Loop
            FileClose(fi, fi2)
            ' The original is deleted before the temp file is renamed onto its name; if the rename
            ' fails after Kill, only the temp file holds the data.
            Kill(strFileName)
            Rename(strTempFile, strFileName)
            sngDelim = DateAndTime.Timer - sngDelim             'end binary conversion
        Else
            'assume file is sequential
            sngDelim = DateAndTime.Timer                        'begin text conversion
            If strFileName <> "" Then
                FileOpen(fi, strFileName, OpenMode.Input)
                ' InputString reads LOF characters, the whole file, in one call; the file is then
                ' deleted and recreated because Binary mode does not truncate, and the shorter
                ' stripped text would otherwise leave old bytes at the end.
                strFileCon = InputString(fi, LOF(fi))
                FileClose(fi)
                strFileCon = Replace(strFileCon, vbCr, "")
                Kill(strFileName)
                FileOpen(fi, strFileName, OpenMode.Binary)
                FilePut(fi, strFileCon)
                FileClose(fi)
            End If
            sngDelim = DateAndTime.Timer - sngDelim             'end text conversion
        End If
        Exit Sub
errorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "DOSToUnix")
    End Sub

    ''' <summary>
    ''' Converts a file whose only line breaks are LF to CR LF in place; files containing any CR or
    ''' no LF are left as they are, and so is a file matching the same leading "D" and dot pattern
    ''' MacToDOS exempts.
    ''' </summary>
    Public Sub UTD(ByRef strFileName As String, _
                   ByRef ErrMsg As String)
        Dim fi As Int16
        Dim fl As Integer
        Dim strFilTextUnix As String = ""
        ErrMsg = ""
        On Error GoTo errorHandler
        fl = FileLen(strFileName)
        fi = FreeFile()
        FileOpen(fi, strFileName, OpenMode.Binary)
        strFilTextUnix = Space(fl)
        FileGet(fi, strFilTextUnix)
        FileClose(fi)

        If InStr(1, strFilTextUnix, vbLf) > 0 And InStr(1, strFilTextUnix, vbCr) = 0 Then
            If Left$(strFilTextUnix, 1) = "D" And Mid$(strFilTextUnix, 5, 1) = "." And Mid$(strFilTextUnix, 8, 1) = "." Then
                Exit Sub
            End If
            strFilTextUnix = Replace(strFilTextUnix, vbLf, vbCrLf)
            FileOpen(fi, strFileName, OpenMode.Output)
            Print(fi, strFilTextUnix)
            FileClose(fi)
        End If
        Exit Sub
errorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "UTD")
    End Sub

    ''' <summary>
    ''' Converts a file to CR LF breaks by one of three paths: "dsc" files character by character
    ''' through the temp file, text files over 10,000,000 bytes line by line through the temp file,
    ''' and smaller text files in memory. Msg is only assigned in the error handler.
    ''' </summary>
    Public Sub UnixToDOS(ByRef strFilename As String, _
                         ByRef Msg As String)
        Dim strFileCon As String = ""
        Dim strErrMsg As String = ""
        Dim fi As Int16
        Dim fo As Int16
        Dim intLOF As Integer
        Dim Buff As String
        Dim i As Integer
        Dim j As Integer
        Dim strTempFile As String = ""

        On Error GoTo errorHandler

        If My.Computer.FileSystem.FileExists(strFilename) Then
            Dim attr As FileAttributes = File.GetAttributes(strFilename)
            If attr = FileAttributes.ReadOnly Then
                strErrMsg = strFilename & " is read-only!"
                Exit Sub
            End If
        End If

        '*** use temp file for conversion

        strTempFile = gblAppDataFolder & "Temp.$$$"
        If File.Exists(strTempFile) Then
            Kill(strTempFile)
        End If

        fi = FreeFile()
        'determine file type
        If LCase(Right$(strFilename, 3)) = "dsc" Then     'binary

            FileOpen(fi, strFilename, OpenMode.Binary)      'begin binary open here
            fo = FreeFile()                                 'begin binary write here
            FileOpen(fo, strTempFile, OpenMode.Binary)

            Do While Not EOF(fi)
                Buff = " "
                FileGet(fi, Buff)
                If EOF(fi) Then
                    Exit Do
                End If
                ' An LF becomes CR LF and any CR is discarded, so existing CR LF pairs come out
                ' unchanged and a lone CR disappears: "a" CR LF "b" LF gives "a" CR LF "b" CR LF.
                If Buff = vbLf Then
                    Buff = vbCr & Buff
                    FilePut(fo, Buff)
                    j = j + 1
                ElseIf Buff = vbCr Then
                    'do nothing
                Else
                    FilePut(fo, Buff)
                End If

NextLoop:       '*** comes here if last byte is vbCR
                i = i + 1
                If i Mod 100 = 0 Then
                    If frmMain.PB.Value < frmMain.PB.Maximum Then
                        frmMain.PB.Value = frmMain.PB.Value + 1
                    End If
                End If
            Loop
            FileClose(fi, fo)
            Kill(strFilename)
            Rename(strTempFile, strFilename)
        Else
            'sequential files here
            'if file is greater than 10 MB use File.Open for the input and output.
            If FileLen(strFilename) > 10000000 Then
                ' ReadLine ends a line at CR, LF or CR LF and PrintLine writes CR LF after each,
                ' so this path also converts CR-only files and always ends the file with a line
                ' break.
                Dim SR As StreamReader = New System.IO.StreamReader(strFilename)
                Dim strData As String
                FileOpen(fi, strTempFile, OpenMode.Output)
                Do While Not SR.EndOfStream
                    strData = SR.ReadLine()
                    PrintLine(fi, strData)
                Loop
                FileClose(fi)
                SR.Close()
                SR = Nothing
                Kill(strFilename)
                Rename(strTempFile, strFilename)
            Else
                ' Smaller files are rewritten only when they contain an LF, so a file with CR
                ' breaks alone is left as it is here, unlike on the large-file path.
                strFileCon = My.Computer.FileSystem.ReadAllText(strFilename)
                If InStr(1, strFileCon, vbLf) > 0 Then
                    ' CRs are removed first so existing CR LF pairs don't become CR CR LF when
                    ' every LF is expanded.
                    strFileCon = Replace(strFileCon, vbCr, "")
                    strFileCon = Replace(strFileCon, vbLf, vbCrLf)
                    ' Deleted before reopening because Binary mode does not truncate an existing
                    ' file.
                    Kill(strFilename)
                    FileOpen(fi, strFilename, OpenMode.Binary)
                    FilePut(fi, strFileCon)
                    FileClose(fi)
                End If
            End If
        End If
        Exit Sub
errorHandler:
        FileClose()
        Msg = Err.Description
        SaveErrorInfo(Err.Description, strErrMsg, "ModFU", "UnixToDOS")

    End Sub

    ''' <summary>
    ''' Classifies a file by extension first (.dsc, .jpg, .bmp, compared without case) and otherwise
    ''' by reading its whole content. A zero-length file gives "UNDETERMINED" and any failure
    ''' returns the error text as the result, so callers must compare the return value against these
    ''' exact strings.
    ''' </summary>
    Public Function FType(ByRef strFileName As String) As String
        Dim fi As Int16  'file number
        Dim fs As Int16  'file size
        Dim strFiles As String = ""
        Dim intLOF As Integer
        On Error GoTo errorHandler
        fi = FreeFile()
        ' The file is opened even when the extension alone decides the type, so a missing or
        ' locked .jpg still returns the error string.
        FileOpen(fi, strFileName, OpenMode.Binary)
        intLOF = LOF(fi)

        If LCase$(Right(strFileName, 4)) = ".dsc" Then
            FType = "BINARY"
        ElseIf LCase$(Right(strFileName, 4)) = ".jpg" Then
            FType = "PHOTO"
        ElseIf LCase$(Right(strFileName, 4)) = ".bmp" Then
            FType = "BITMAP"
        Else
            If intLOF > 0 Then
                strFiles = Space(intLOF)
                FileGet(fi, strFiles)
                ' Tests run in order: a fixed maker string means PHOTO, then a NUL means BINARY,
                ' then any CR means "TEXT - DOS" (CR-only files included), then any LF means "TEXT
                ' - UNIX", and text with no breaks at all counts as BINARY.
                If InStr(1, strFiles, "Panasonic") > 0 Then
                    FType = "PHOTO"
                ElseIf InStr(1, strFiles, vbNullChar) > 0 Then
                    FType = "BINARY"
                ElseIf InStr(1, strFiles, vbCr) > 0 Then
                    FType = "TEXT - DOS"
                ElseIf InStr(1, strFiles, vbLf) > 0 Then
                    FType = "TEXT - UNIX"
                Else
                    FType = "BINARY"
                End If
            Else
                FType = "UNDETERMINED"
            End If
        End If
        ' FileClose with no arguments closes every file number opened through FileOpen, not just
        ' the one used here.
        FileClose()
        Exit Function
errorHandler:
        FileClose()
        FType = "Error checking file!"
        SaveErrorInfo(Err.Description, FType, "ModFU", "FType")
        Exit Function
    End Function

    ''' <summary>
    ''' Splits a path into server, drive letter, folder, base name and extension by scanning for the
    ''' last backslash and the last dot: "C:\dir\file.txt" gives SlashPos 7 and DotPos 12, so PName
    ''' "C:\dir\", FName "file" and Ext "txt" without its dot. A name with no dot gets an empty Ext
    ''' and the whole last segment as FName.
    ''' </summary>
    Public Sub GetPathFileDir(ByRef FullName As String, _
                              ByRef Server As String, _
                              ByRef Dletter As String, _
                              ByRef PName As String, _
                              ByRef FName As String, _
                              ByRef Ext As String)
        Dim SlashPos As Int16
        Dim DotPos As Int16
        Dim i As Int16
        Dim P As String = ""
        Dim intLen As Int16

        ' For a "\\" path Server is everything before the third backslash, "\\srv" from
        ' "\\srv\share\f.txt"; with no backslash after the first two, Server keeps the caller's
        ' value, and Dletter is set only for non-network paths.
        If Left$(FullName, 2) = "\\" Then   'beginning of network name
            intLen = Len(FullName)
            For i = 3 To intLen
                If Mid(FullName, i, 1) = "\" Then
                    Server = Left(FullName, i - 1)
                    Exit For
                End If
            Next
        Else
            Server = ""
        End If
        If Server = "" Then
            If InStr(FullName, ":") <> 0 Then
                ' The drive letter is the character just before the first colon, with "C" assumed
                ' when there is no colon.
                Dletter = Mid(FullName, InStr(FullName, ":") - 1, 1)
            Else
                Dletter = "C"
            End If
        End If

        For i = 1 To Len(FullName)
            P = Mid$(FullName, i, 1)
            If P = "\" Then SlashPos = i
            If P = "." Then DotPos = i
        Next i
        If DotPos = 0 Then DotPos = Len(FullName) + 1
        PName = Left$(FullName, SlashPos)
        FName = Mid$(FullName, SlashPos + 1, DotPos - SlashPos - 1)
        Ext = Mid$(FullName, DotPos + 1)
    End Sub

    ''' <summary>
    ''' Removes only the extension while keeping the folder: "C:\dir\f.txt" gives "C:\dir\f"; an
    ''' empty name returns an empty string.
    ''' </summary>
    Public Function GetPathFNameWOExt(ByRef Fullname As String) As String
        If Fullname = "" Then
            GetPathFNameWOExt = ""
        Else
            GetPathFNameWOExt = Path.GetDirectoryName(Fullname) & "\" & System.IO.Path.GetFileNameWithoutExtension(Fullname)
        End If
    End Function

    ''' <summary>
    ''' Same rule as in GetPathFileDir: the character before the first colon, or "C" when there is
    ''' none.
    ''' </summary>
    Public Function DriveLetter(ByRef strPath As String) As String
        If InStr(strPath, ":") > 0 Then
            DriveLetter = Mid(strPath, InStr(strPath, ":") - 1, 1)

        Else
            DriveLetter = "C"
        End If
    End Function

    ''' <summary>
    ''' Fills arrFiles with the sorted bare names of the files in a folder that match the extension,
    ''' and sets intFi to the index of the file picked in frmMain.OFD1 when that name is among them;
    ''' otherwise intFi keeps the caller's value. With blnPromptForDirectory the folder comes from
    ''' the file chosen in the dialog, and a folder that doesn't exist is replaced by "c:\" before
    ''' either path.
    ''' </summary>
    Public Sub GetFileList(ByRef strDirectory As String, _
                           ByVal strFileExt As String, _
                           ByRef arrFiles() As String, _
                           ByRef intFi As Integer, _
                           ByVal blnPromptForDirectory As Boolean, _
                           ByRef ErrMsg As String)
        Dim intI As Integer
        Dim strFileName As String = ""
        On Error GoTo errorHandler
        ErrMsg = ""

        If Not Directory.Exists(strDirectory) Then
            strDirectory = "c:\"
        End If
        If blnPromptForDirectory Then
            ' An empty or "*.*" extension becomes "*", so both the dialog filter and the search
            ' below use "*.*".
            If strFileExt = "" Or strFileExt = "*.*" Then
                strFileExt = "*"
            End If

            With frmMain.OFD1
                .Filter = "*." & strFileExt & "| *." & strFileExt
                .Title = "Open File"
                .FileName = ""
                .InitialDirectory = strDirectory
                .DefaultExt = strFileExt
                .ShowDialog()
            End With
            If frmMain.OFD1.FileName = "" Then
                ErrMsg = "No file selected!"
                Exit Sub
            End If
            ' strDirectory is ByRef, so the caller's variable is updated to the chosen file's
            ' folder with a trailing backslash.
            strDirectory = Path.GetDirectoryName(frmMain.OFD1.FileName) & "\"
        Else
            If Not Directory.Exists(strDirectory) Then
                ErrMsg = "Directory does not exist"
                Exit Sub
            End If
        End If
        frmMain.ToolStripStatusLabel1.Text = "Getting file list ..."
        Application.DoEvents()
        ' Without the prompt this is whatever name the dialog held from its last use, so intFi is
        ' set only if that earlier pick lies in this folder.
        strFileName = Path.GetFileName(frmMain.OFD1.FileName)
        ' ChDir changes the process-wide current directory, which affects every later relative
        ' path in the program.
        ChDir(strDirectory)

        ' Directory.GetFiles returns full paths, which the loop below reduces to bare names before
        ' comparing them with the dialog's name.
        arrFiles = Directory.GetFiles(strDirectory, "*." & strFileExt)
        SortStringList(arrFiles, 1)     'SortOrder is irrelevant
        For intI = LBound(arrFiles) To UBound(arrFiles)
            arrFiles(intI) = Path.GetFileName(arrFiles(intI))
            If arrFiles(intI) = strFileName Then
                intFi = intI
            End If
        Next intI
        frmMain.ToolStripStatusLabel1.Text = ""
        Exit Sub
errorHandler:
        FileClose()
        frmMain.ToolStripStatusLabel1.Text = ""
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modFU", "GetFileList")
    End Sub

    ''' <summary>
    ''' Lists the bare names of .jpg files whose names begin with strPID, sorted by SortStringList;
    ''' there is no error handling, so a missing folder raises to the caller.
    ''' </summary>
    Public Sub GetPhotoFileListByPID(ByRef strDirectory As String, _
                           ByVal strPID As String, _
                           ByRef arrFiles() As String)
        Dim intI As Integer

        arrFiles = Directory.GetFiles(strDirectory, strPID & "*.jpg")
        SortStringList(arrFiles, 1)     'SortOrder is irrelevant
        For intI = LBound(arrFiles) To UBound(arrFiles)
            arrFiles(intI) = Path.GetFileName(arrFiles(intI))
        Next intI
        frmMain.ToolStripStatusLabel1.Text = ""

    End Sub

    ''' <summary>
    ''' Replaces spaces with underscores in the file-name part only, leaving folder names as they
    ''' are: "C:\my dir\a b.txt" becomes "C:\my dir\a_b.txt". If the text contains any "/", the last
    ''' "/" marks the end of the folder part and backslashes are ignored.
    ''' </summary>
    Public Function FixFName(ByRef strFileName As String) As String
        '*** replace blanks in FileName with underline
        Dim intPos As Int16
        Dim strFName As String = ""
        Dim strPath As String = ""

        If InStr(1, strFileName, "/") > 0 Then
            intPos = InStrRev(strFileName, "/")
        Else
            intPos = InStrRev(strFileName, "\")
        End If
        If intPos > 0 Then
            strPath = Left$(strFileName, intPos)    'we just keep the path for the folder
            strFName = Mid$(strFileName, intPos + 1)
            strFName = Replace(strFName, " ", "_")
            FixFName = strPath & strFName
        Else
            strFName = strFileName
            strFName = Replace(strFName, " ", "_")
            FixFName = strFName
        End If

    End Function

    ''' <summary>
    ''' Turns any text into a single file name by replacing both path separators and the reserved
    ''' characters &lt; &gt; : " | ? * with "_": "C:\a/b?" becomes "C__a_b_".
    ''' </summary>
    Public Function FixFName2(ByRef strFileName As String) As String
        Dim strTemp As String = strFileName

        strTemp = Replace(strFileName, "\", "_")
        strTemp = Replace(strTemp, "/", "_")
        strTemp = Replace(strTemp, "<", "_")
        strTemp = Replace(strTemp, ">", "_")
        strTemp = Replace(strTemp, ":", "_")
        strTemp = Replace(strTemp, """", "_")
        strTemp = Replace(strTemp, "|", "_")
        strTemp = Replace(strTemp, "?", "_")
        strTemp = Replace(strTemp, "*", "_")
        Return strTemp
    End Function

    ''' <summary>
    ''' The base name is upper-cased with spaces turned into underscores and the extension
    ''' lower-cased, while the folder part keeps its case: "c:\pics\my pic.JPG" gives intPos 8 and
    ''' intPosDot 15, hence "c:\pics\MY_PIC.jpg". strFileName is ByRef, so the caller's variable is
    ''' trimmed too.
    ''' </summary>
    Public Function FixPicName(ByRef strFileName As String) As String
        Dim intPos As Int16
        Dim intPosDot As Int16
        Dim strFName As String = ""
        Dim strExt As String = ""
        Dim strPath As String = ""

        strFileName = Trim(strFileName)
        If InStr(1, strFileName, "/") > 0 Then
            intPos = InStrRev(strFileName, "/")
            strPath = Left$(strFileName, intPos)    'we just keep the path for the folder, base name is extension
            strFName = Mid$(strFileName, intPos + 1)
        ElseIf InStr(1, strFileName, "\") > 0 Then
            intPos = InStrRev(strFileName, "\")
            strPath = Left$(strFileName, intPos)    'we just keep the path for the folder, base name is extension
            strFName = Mid$(strFileName, intPos + 1)
        Else
            strFName = strFileName
            strPath = ""
        End If

        intPosDot = InStrRev(strFileName, ".")
        ' Only a dot after the last separator counts as an extension; otherwise the whole name is
        ' upper-cased and keeps its spaces.
        If intPosDot > intPos Then
            strFName = UCase(Left(strFName, intPosDot - intPos - 1))
            strFName = Replace(strFName, " ", "_")
            strExt = LCase(Mid$(strFileName, intPosDot + 1))
            FixPicName = strPath & strFName & "." & strExt
        Else
            FixPicName = UCase(strFName)                                'not really good
        End If
    End Function

    ''' <summary>
    ''' Returns the part after the last separator, extension included, with the same "/" precedence
    ''' as FixFName; text without separators comes back whole.
    ''' </summary>
    Public Function GetFNameExt(ByRef strFileName As String) As String
        Dim intPos As Int16
        If InStr(1, strFileName, "/") > 0 Then
            intPos = InStrRev(strFileName, "/")
        Else
            intPos = InStrRev(strFileName, "\")
        End If
        GetFNameExt = Mid$(strFileName, intPos + 1)
    End Function

    ''' <summary>
    ''' Sorts a text file's lines in place, dropping blank lines and any line equal to the previous
    ''' one written. Files containing CR LF are split on it and rewritten with CR LF; any other file
    ''' is split on LF and rewritten with LF, so a CR-only file is handled as one long line.
    ''' </summary>
    Public Sub SortFile(ByRef strFileName As String, _
                        ByRef ErrMsg As String)
        Dim fi As Int16
        Dim i As Integer
        Dim strFileCon As String = ""
        Dim strLastLine As String = ""
        Dim arrText() As String
        Dim blnUnix As Boolean
        ErrMsg = ""
        On Error GoTo errorHandler

        fi = FreeFile()
        FileOpen(fi, strFileName, OpenMode.Input)
        strFileCon = InputString(fi, LOF(fi))
        FileClose(fi)
        If InStr(strFileCon, vbCrLf) > 0 Then
            arrText = Split(strFileCon, vbCrLf)
            blnUnix = False
        Else
            arrText = Split(strFileCon, vbLf)
            blnUnix = True
        End If

        SortStringList(arrText, 1)      'SortOrder is irrelevant
        fi = FreeFile()
        FileOpen(fi, strFileName, OpenMode.Output)
        For i = LBound(arrText) To UBound(arrText)
            ' Only a line equal to the last one written is skipped, so duplicates disappear
            ' completely only when SortStringList leaves equal lines next to each other; blank
            ' lines don't update strLastLine.
            If arrText(i) <> strLastLine Then     'no duplicates
                If Trim(arrText(i)) <> "" Then    'don't print out empty lines
                    If blnUnix Then
                        Print(fi, arrText(i) & vbLf)
                    Else
                        PrintLine(fi, arrText(i))
                    End If
                    strLastLine = arrText(i)
                End If
            End If
        Next i
        FileClose(fi)
        Exit Sub
errorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modFU", "SortFile")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Collects lower-cased names of the files in strDirName whose last three characters equal
    ''' strExt, ignoring case, so strExt is expected as three characters without a dot, and every
    ''' "~" is removed from the names kept. The array always ends with one empty element: two
    ''' matches give three elements, the last being "".
    ''' </summary>
    Public Sub GetFileNameArray(ByRef strDirName As String, _
                                ByRef strExt As String, _
                                ByRef arrFileNames() As String, _
                                ByRef ErrMsg As String)
        Dim k As Int16
        Dim strName As String = ""
        If Trim(strDirName) = "" Then
            ErrMsg = "Folder not found!"
            Exit Sub
        End If
        On Error GoTo errorHandler
        ErrMsg = ""
        ReDim arrFileNames(0)
        If Not Directory.Exists(strDirName) Then
            ErrMsg = "Folder not found!"
            Exit Sub
        End If
        ChDir(strDirName)
        strName = Dir(strDirName, FileAttribute.Normal)
        strName = Replace(strName, "~", "")
        ' Each Dir() with no argument returns the next name of the listing started above, and an
        ' empty string ends it.
        Do While strName <> ""
            If LCase$(Right$(strName, 3)) = LCase$(strExt) Then
                k = k + 1
                ReDim Preserve arrFileNames(k)
                arrFileNames(k - 1) = LCase$(strName)
            End If
            strName = Dir()
            strName = Replace(strName, "~", "")
        Loop
        Exit Sub
errorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modFU", "GetFileNameArray")
    End Sub

    ''' <summary>
    ''' Copies arrInput into arrOutput without CR and LF characters, keeping only elements that are
    ''' not blank afterwards; kept elements retain their own spaces. {"a" CR, "  ", "b"} gives {"a",
    ''' "b"}, and an all-blank input leaves arrOutput as one empty element. ErrMsg is written only
    ''' on failure.
    ''' </summary>
    Public Sub RemBlanksInArray(ByRef arrInput() As String, _
                                ByRef arrOutput() As String, _
                                ByRef ErrMsg As String)
        Dim i As Integer
        Dim K As Integer
        Dim strTemp As String
        On Error GoTo errorHandler
        ReDim arrOutput(0)

        K = LBound(arrInput) - 1                  'already assumes array starts with zero
        For i = LBound(arrInput) To UBound(arrInput)
            strTemp = arrInput(i)                           'if no blank return entire string element
            strTemp = Replace(arrInput(i), vbCr, "")
            strTemp = Replace(strTemp, vbLf, "")
            If Trim(strTemp) <> "" Then
                K = K + 1
                ReDim Preserve arrOutput(K)
                arrOutput(K) = strTemp
            End If
        Next
        Exit Sub
errorHandler:
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modFU", "RemBlanksInArray")
    End Sub

    ''' <summary>
    ''' Appends strData plus CR LF, creating the file if it doesn't exist; there is no error
    ''' handler, so a bad path or a locked file raises to the caller.
    ''' </summary>
    Public Sub WriteToLog(ByVal strLogFileName As String, _
                          ByVal strData As String)
        'writes out text line to optional log file
        Dim fi As Int16
        fi = FreeFile()
        FileOpen(fi, strLogFileName, OpenMode.Append, OpenAccess.Write)
        PrintLine(fi, strData)
        FileClose(fi)
    End Sub

    ''' <summary>
    ''' True as soon as one "*.err" file is found directly in strDirectory; subfolders are not
    ''' searched, and a missing folder raises to the caller.
    ''' </summary>
    Public Function ErrorFilesExist(ByRef strDirectory As String) As Boolean
        ErrorFilesExist = False
        Dim strFileName As String
        For Each strFileName In My.Computer.FileSystem.GetFiles(strDirectory, FileIO.SearchOption.SearchTopLevelOnly, "*.err")
            If My.Computer.FileSystem.FileExists(strFileName) Then
                ErrorFilesExist = True
                Exit Function
            End If
        Next
        Exit Function
    End Function

    ''' <summary>
    ''' Deletes every zero-length file directly in strDirectory and returns True; on any error it
    ''' records the failure and returns False, with files deleted before the error staying deleted.
    ''' </summary>
    Public Function KillEmptyFile(ByRef strDirectory As String) As Boolean
        Dim strFile As String
        On Error GoTo ErrHandler
        For Each strFile In My.Computer.FileSystem.GetFiles(strDirectory, FileIO.SearchOption.SearchTopLevelOnly)
            If FileLen(strFile) = 0 Then       'empty file
                My.Computer.FileSystem.DeleteFile(strFile)
            End If
        Next
        Return True
ErrHandler:
        SaveErrorInfo(Err.Description, "", "modFU", "KillEmptyFile")
        Return False        'failure
    End Function

    ''' <summary>
    ''' Returns the volume's total free bytes as a Double; TotalFreeSpace ignores per-user quotas,
    ''' unlike AvailableFreeSpace.
    ''' </summary>
    Public Function FreeDiskSpace(sDriveLetter As String) As Double
        Dim di As DriveInfo
        di = My.Computer.FileSystem.GetDriveInfo(sDriveLetter)
        Return di.TotalFreeSpace
    End Function
    ''' <summary>
    ''' Only the key "SpecAppDir" is recognised; any other value returns an empty string.
    ''' </summary>
    Public Function GetSpecFolder(strFolderType As String) As String
        Select Case strFolderType
            Case "SpecAppDir"
                Return My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Fills cbo with the non-blank lines of a file read by FTA, each right-trimmed and with
    ''' semicolons turned into spaces, then widens the drop-down to the longest line times the font
    ''' size. The list is cleared before reading, so a file FTA can't read leaves the combo empty
    ''' with ErrMsg set.
    ''' </summary>
    Public Sub LoadCombo(strSrcFileName As String, _
                         ByRef cbo As ComboBox, _
                         intChar As Integer, _
                         ByRef ErrMsg As String)
        '*** if intChar is between 1 and FontSize then actual number of characters is used to truncate text
        Dim i As Integer
        Dim mFontSize As Int16
        Dim mLen As Int16
        Dim strLine As String = ""
        Dim strFileType As String = ""
        Dim arrText(0) As String

        ' The Single font size ends up in an Int16, which rounds it: a size of 8.25 becomes 8, so
        ' a longest line of 30 characters gives a drop-down 240 pixels wide.
        mFontSize = Val(cbo.Font.Size)
        cbo.Items.Clear()

        FTA(strSrcFileName, arrText, strFileType, ErrMsg)
        If ErrMsg <> "" Then
            Exit Sub
        Else
            For i = LBound(arrText) To UBound(arrText)
                arrText(i) = Replace(arrText(i), ";", " ")
                If Trim(arrText(i)) <> "" Then
                    cbo.Items.Add(RTrim(arrText(i)))
                End If
                If Len(RTrim(arrText(i))) > mLen Then
                    mLen = Len(RTrim(arrText(i)))
                End If
            Next
        End If
        If mLen > 0 Then
            cbo.DropDownWidth = mLen * mFontSize
        End If

        '*** if intChar is > 0 then truncate length of text

        If intChar > 0 Then
            ' Only the current text is cut to intChar characters; the list items keep their full
            ' length.
            cbo.Text = Trim(Left$(cbo.Text, intChar))       'take first characters but also remove semicolon
            cbo.Text = Replace(cbo.Text, ";", "")
        End If

    End Sub

    ''' <summary>
    ''' Fills cbo with a fixed-width slice of each non-blank line: intLength characters from column
    ''' intStartCol, counted from 1, so intStartCol must be at least 1 or Mid$ raises with no
    ''' handler. A length of 0 means 80, and the drop-down is the slice length times 9 pixels, 720
    ''' for the default.
    ''' </summary>
    Public Sub LoadComboPart(strSrcFileName As String, _
                         ByRef cbo As ComboBox, _
                         intStartCol As Int16, _
                         intLength As Int16, _
                         ByRef ErrMsg As String)
        Dim i As Integer
        Dim strLine As String = ""
        Dim strFileType As String = ""
        Dim arrText(0) As String

        If intLength = 0 Then
            intLength = 80
        End If
        cbo.Items.Clear()

        FTA(strSrcFileName, arrText, strFileType, ErrMsg)
        If ErrMsg <> "" Then
            Exit Sub
        Else
            For i = LBound(arrText) To UBound(arrText)
                If Trim(arrText(i)) <> "" Then
                    cbo.Items.Add(Mid$(arrText(i), intStartCol, intLength))
                End If
            Next
        End If
        cbo.DropDownWidth = intLength * 9
    End Sub

    ''' <summary>
    ''' Rebuilds cbo from the lines whose slice at intMatchCol equals strMatch, or from every line
    ''' when strMatch is empty; each item is the slice at intCol1, with semicolons turned into
    ''' spaces, plus a space and the slice at intCol2 when intCol2 is above 0. The box's current
    ''' text is kept and put back after the list is rebuilt.
    ''' </summary>
    Public Sub LoadComboCat(strSrcFileName As String, _
                         ByRef cbo As ComboBox, _
                         ByVal strMatch As String, _
                         ByVal intMatchCol As Integer, _
                         ByVal intMatchColWidth As Integer, _
                         ByVal intCol1 As Integer, _
                         ByVal intCol1Width As Integer, _
                         ByVal intCol2 As Integer, _
                         ByVal intCol2Width As Integer, _
                         ByRef ErrMsg As String)
        Dim i As Integer
        Dim strLine As String = ""
        Dim strText As String = ""
        Dim strFileType As String = ""
        Dim arrText(0) As String
        Dim intLen As Int16

        strText = Trim(cbo.Text)
        cbo.Items.Clear()

        FTA(strSrcFileName, arrText, strFileType, ErrMsg)
        If ErrMsg <> "" Then
            Exit Sub
        Else
            For i = LBound(arrText) To UBound(arrText)
                ' A line "TX Austin     Travis" matched on column 1 width 2 against "TX", with
                ' intCol1 4 width 6 and intCol2 15 width 6, yields the item "Austin Travis".
                If Mid$(arrText(i), intMatchCol, intMatchColWidth) = strMatch Or strMatch = "" Then
                    strLine = Mid$(arrText(i), intCol1, intCol1Width)
                    strLine = Replace(strLine, ";", " ")
                    If intCol2 > 0 Then
                        strLine = strLine & " " & Mid$(arrText(i), intCol2, intCol2Width)
                        ' The width uses the whole trimmed line and is tracked only when a second
                        ' column is shown, so without intCol2 the drop-down width is left as it
                        ' was.
                        If intLen < Len(Trim(arrText(i))) Then
                            intLen = Len(Trim(arrText(i)))
                        End If
                    End If
                    If Trim(strLine) <> "" Then
                        cbo.Items.Add(strLine)
                    End If
                End If
            Next
        End If
        cbo.Text = strText
        If intLen > 0 Then
            cbo.DropDownWidth = intLen * 9
        End If
    End Sub

    ''' <summary>
    ''' Fills cbo with entries cut from Country.dat in SupportFilePath, defaulting that path to the
    ''' program folder when empty. Records start with "RA*;", "RB*;" or "RC*;" markers; a State list
    ''' takes the "RB*;" records inside the named "RA*;" block and a County list the "RC*;" records
    ''' inside the named "RB*;" block. Nothing is loaded when strRegion is blank, even for Country,
    ''' and the earlier text (or "US" for an empty Country box) is restored only if items were
    ''' added.
    ''' </summary>
    Public Sub LoadComboRegion(ByRef cbo As ComboBox, _
                               ByVal strCboType As String, _
                               ByVal strRegion As String)
        Dim arrLines() As String
        Dim strErrMsg As String = ""
        Dim fi As Int16
        Dim i As Integer
        Dim intLine As Integer
        Dim intLen As Int16
        Dim intStart As Integer
        Dim intEnd As Integer
        Dim strText As String = ""
        Dim strDefText As String = ""
        Dim arrText(0) As String
        On Error GoTo errorHandler

        strDefText = Trim(cbo.Text)
        If strCboType = "Country" Then
            If Trim(strDefText) = "" Then
                strDefText = "US"
            End If
        End If
        If SupportFilePath = "" Then
            SupportFilePath = My.Application.Info.DirectoryPath & "\"
        End If
        ' FTS keeps the CR LF breaks the offsets below rely on; a missing file ends the routine
        ' quietly with the list untouched.
        FTS(SupportFilePath & "Country.dat", strText, strErrMsg)
        If strErrMsg <> "" Then
            Exit Sub
        End If

        cbo.Items.Clear()
        If Trim(strRegion) <> "" Then
            Select Case strCboType
                Case "Country"
                    ' The whole file is split on the country marker, so each piece begins with
                    ' that country's own line.
                    arrText = Split(strText, "RA*;")
                Case "State"
                    ' A region that isn't found makes InStr return 0, and InStr with a start of 0
                    ' raises, so the handler shows the "Unable to load" message. The + 2 moves
                    ' past the CR LF ending the region's own line.
                    intStart = InStr(strText, "RA*;" & strRegion)
                    intStart = InStr(intStart, strText, vbCrLf) + 2
                    intEnd = InStr(intStart, strText, "RA*")
                    ' The last country's block runs to the end of the text.
                    If intEnd = 0 Then
                        intEnd = Len(strText) + 1
                    End If
                    strText = Mid$(strText, intStart, intEnd - intStart)
                    arrText = Split(strText, "RB*;")
                Case "County"
                    intStart = InStr(strText, "RB*;" & strRegion)
                    intStart = InStr(intStart, strText, vbCrLf) + 2
                    intEnd = InStr(intStart, strText, "RB*")
                    ' A county block ends at the next state marker or the next country marker,
                    ' whichever comes first.
                    If InStr(intStart, strText, "RA*") > 0 And InStr(intStart, strText, "RA*") < intEnd Then
                        intEnd = InStr(intStart, strText, "RA*")
                    End If
                    ' The last state's block runs to the end of the text.
                    If intEnd = 0 Then
                        intEnd = Len(strText) + 1
                    End If
                    strText = Mid$(strText, intStart, intEnd - intStart)
                    arrText = Split(strText, "RC*;")
            End Select
            For i = LBound(arrText) To UBound(arrText)
                If strCboType = "County" Then
                    ' intLine is the item length: the position of the piece's CR LF minus a fixed
                    ' offset. For a piece whose CR LF starts at position 20, a county item is the
                    ' 14 characters from position 5, and a country or state item is its first two
                    ' characters, a space and the 15 characters from position 4; pieces without CR
                    ' LF give a negative length and are skipped.
                    intLine = InStr(arrText(i), vbCrLf) - 6
                    If intLine > 0 Then
                        cbo.Items.Add(Mid$(arrText(i), 5, intLine))
                    End If
                Else
                    intLine = InStr(arrText(i), vbCrLf) - 5
                    If intLine > 0 Then
                        cbo.Items.Add(Left(arrText(i), 2) & " " & Mid$(arrText(i), 4, intLine))
                    End If
                End If
                If intLen < intLine Then
                    intLen = intLine
                End If
            Next
            If intLen > 0 Then
                cbo.DropDownWidth = intLen * 9
            End If
        End If
        If cbo.Items.Count = 0 Then
            cbo.Text = ""
        Else
            cbo.Text = strDefText
        End If
        '*** select all text when picklist is filled
        cbo.SelectionStart = 0
        Exit Sub
errorHandler:
        MsgBox("Unable to load " & strCboType & " combobox" & vbCrLf & strErrMsg)
        SaveErrorInfo(Err.Description, strErrMsg, "modFU", "LoadComboRegion")
    End Sub

    ''' <summary>
    ''' Replaces each entry with the part after its last backslash, in place; entries without a
    ''' backslash, and ErrMsg, are left unchanged.
    ''' </summary>
    Public Sub RemPathFromFileArray(ByRef arrFile() As String, _
                                    ByRef ErrMsg As String)
        Dim i As Int16
        Dim intPos As Int16
        Dim strName As String = ""
        For i = LBound(arrFile) To UBound(arrFile)
            intPos = InStrRev(arrFile(i), "\")  'added for Directory Info
            If intPos > 0 Then
                arrFile(i) = Mid$(arrFile(i), intPos + 1)
            End If
        Next
    End Sub

    Public Function GetUserName() As String
        Dim i As Int16
        Dim strTemp As String = ""
        strTemp = My.User.Name
        i = InStr(strTemp, "\")
        If i > 0 Then
            strTemp = Mid$(strTemp, i + 1)
        End If
        Return strTemp
    End Function

    ''' <summary>
    ''' Kills every running process with the given name, given without ".exe", and waits up to one
    ''' second for each to end. It returns True whenever it finishes; a process that can't be killed
    ''' raises to the caller instead.
    ''' </summary>
    Public Function KillProcess(strProcName As String) As Boolean
        Dim aProc As Process
        For Each aProc In Process.GetProcessesByName(strProcName)
            aProc.Kill()
            aProc.WaitForExit(1000)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Keeps printable ASCII characters 32 to 126 and replaces every other character with
    ''' strReplacement, which may be empty or several characters long: "a" TAB "b" with "_" gives
    ''' "a_b".
    ''' </summary>
    Public Function DelBadCharInString(ByRef strInput As String, strReplacement As String) As String
        Dim intI As Integer
        Dim strChar As String = ""
        Dim strOutput As String = ""
        Dim intAsc As Integer
        For intI = 1 To Len(strInput)
            strChar = Mid$(strInput, intI, 1)
            intAsc = Asc(strChar)
            Select Case intAsc
                Case 32 To 126
                    strOutput = strOutput & strChar
                Case Else
                    strOutput = strOutput & strReplacement
            End Select
        Next
        Return strOutput
    End Function

    ''' <summary>
    ''' Writes a report listing every character of InFile, one line each, with its 1-based position,
    ''' a name and its code in columns starting at 14 and 40, followed by the total count. Codes 32
    ''' to 125 are shown as the character itself, while 4, 5 and 126 match no named case and are
    ''' labelled "Other".
    ''' </summary>
    Public Sub AnalyzeFile(ByRef InFile As String, _
                        ByRef OutFile As String)
        Dim strCharName As String
        Dim fi As Int16
        Dim fo As Int16
        Dim strChar As String
        Dim intAsc As Int16
        Dim lngCount As Integer
        fi = FreeFile()
        FileOpen(fi, InFile, OpenMode.Binary)
        fo = FreeFile()
        FileOpen(fo, OutFile, OpenMode.Output)
        PrintLine(fo, "Position", TAB(14), "Char", TAB(40), "Ascii Code")
        Do While Not EOF(fi)
            strChar = " "
            FileGet(fi, strChar)
            lngCount = lngCount + 1
            If lngCount Mod 1000 = 0 Then
                ' Every 1000 characters the bar is set to the count divided by 1000, so its
                ' Maximum must be at least the file length over 1000 or the assignment raises;
                ' there is no handler here.
                frmMain.PB.Value = lngCount \ 1000
            End If
            strCharName = ""
            intAsc = Asc(strChar)
            Select Case intAsc
                Case 0
                    strCharName = "Null"
                Case 1
                    strCharName = "SOH"
                Case 2
                    strCharName = "SOT"
                Case 3
                    strCharName = "EOT"
                Case 6
                    strCharName = "ACK"
                Case 7
                    strCharName = "Bell"
                Case 8
                    strCharName = "Bsp"
                Case 9
                    strCharName = "H Tab"
                Case 10
                    strCharName = "LF"
                Case 11
                    strCharName = "V Tab"
                Case 12
                    strCharName = "FF"
                Case 13
                    strCharName = "CR"
                Case 14
                    strCharName = "Shift out"
                Case 15
                    strCharName = "Shift in"
                Case 16
                    strCharName = "Data link escape"
                Case 17
                    strCharName = "Device control 1"
                Case 18
                    strCharName = "Device control 2"
                Case 19
                    strCharName = "Device control 3"
                Case 20
                    strCharName = "Device control 4"
                Case 21
                    strCharName = "NAC"
                Case 22
                    strCharName = "Synchronous idic"
                Case 23
                    strCharName = "End of transmission block"
                Case 24
                    strCharName = "Cancel"
                Case 25
                    strCharName = "End of medium"
                Case 26
                    strCharName = "Substitute"
                Case 27
                    strCharName = "Escape"
                Case 28
                    strCharName = "File separator"
                Case 29
                    strCharName = "Group separator"
                Case 30
                    strCharName = "Record separator"
                Case 31
                    strCharName = "Unit separator"
                Case 32 To 125
                    strCharName = strChar
                Case 127
                    strCharName = "Delete"
                Case 128 To 175
                    strCharName = "Extended ASCII character"
                Case 176
                    strCharName = "Degree symbol"
                Case 177 To 255
                    strCharName = "Extended ASCII character"
                Case Else
                    strCharName = "Other"
            End Select
            If strCharName <> "" Then
                Print(fo, lngCount)
                Print(fo, TAB(14), strCharName)
                PrintLine(fo, TAB(40), intAsc)
            End If
        Loop
        PrintLine(fo, "")
        PrintLine(fo, lngCount.ToString("###,###,##0"), TAB(13), "Characters checked.")
        FileClose(fi, fo)
    End Sub

    ''' <summary>
    ''' Appends the user's email address as a line, ending it with CR LF when blnDos is set and LF
    ''' otherwise. The address comes from the saved "Email" setting; if none is saved the user is
    ''' asked, and only an answer containing "@" is saved. Anything else, a cancelled prompt
    ''' included, falls back to user name, "@" and computer name, which is not saved, so the prompt
    ''' appears again next time.
    ''' </summary>
    Public Sub AddEmailToFile(strFileName As String, _
                              blnDos As Boolean, _
                              ByRef ErrMsg As String)
        Dim strEmail As String = GetSetting(My.Application.Info.Title, "Settings", "Email")
        Dim fo As Int16
        On Error GoTo errorHandler
        strEmail = GetSetting(My.Application.Info.Title, "Settings", "Email")
        If strEmail = "" Then
            strEmail = InputBox("Please enter your email address:")
            If InStr(strEmail, "@") > 0 Then
                SaveSetting(My.Application.Info.Title, "Settings", "Email", strEmail)
            Else
                strEmail = GetUserName() & "@" & My.Computer.Name
            End If
        End If
        fo = FreeFile()
        FileOpen(fo, strFileName, OpenMode.Append)
        If blnDos Then
            PrintLine(fo, strEmail)
        Else
            Print(fo, strEmail & vbLf)
        End If
        FileClose(fo)
        Exit Sub
errorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modFU", "AddEmailToFile")
    End Sub

    ''' <summary>
    ''' Drops the last line and rewrites the file in the line-ending style FTA found. "a" CRLF "b",
    ''' and "a" CRLF "b" CRLF, become "a" CRLF.
    ''' </summary>
    Public Sub RemoveLastLine(strFileName As String, _
                              ByRef ErrMsg As String)
        Dim arrText() As String
        Dim strText As String = ""
        Dim intI As Integer
        ReDim arrText(0)
        FTA(strFileName, arrText, strText, ErrMsg)
        ' intI becomes the new upper bound, one below the current one, so {"a","b"} keeps only
        ' "a". A one-line file gives intI -1 and an empty array, and ATF then writes a file
        ' holding only a line break.
        intI = UBound(arrText) - 1
        ' A trailing line break gives an empty last element, which goes with the last line.
        If UBound(arrText) > 0 And arrText(UBound(arrText)) = "" Then intI = intI - 1
        ReDim Preserve arrText(intI)
        ATF(strFileName, arrText, strText, ErrMsg)
    End Sub

    Public Sub CapAllText(ByRef arrOfText() As String)
        Dim intI As Integer
        For intI = LBound(arrOfText) To UBound(arrOfText)
            arrOfText(intI) = UCase(arrOfText(intI))
        Next
    End Sub

    ''' <summary>
    ''' Opens a new frmEdit showing either a file (blnFile True, FName is the path) or the text held
    ''' in FName itself, with CR LF turned into LF for display and blnUnix recording which break the
    ''' source used. intMode picks View, Edit or AllChar shown modeless for even values and modal
    ''' for odd ones; any other mode builds the form without showing it.
    ''' </summary>
    Public Sub ViewFile(ByRef FName As String, _
                        ByVal blnFile As Boolean, _
                        ByVal intMode As Int16, _
                        ByVal strCaption As String, _
                        Optional ByVal strOrient As String = "N", _
                        Optional ByVal blnWordWrap As Boolean = False)
        Dim strFileType As String = ""
        Dim arrLines() As String
        Dim intLastLine As Integer
        Dim intLine As Integer
        Dim strErrMsg As String = ""
        Dim frmNew As New frmEdit
        ' The saved font size, default 10, gives an estimated character width of 90 percent of it,
        ' stored as an Integer: size 10 gives 9 pixels.
        Dim intFontSize As Integer = Val(GetSetting(My.Application.Info.Title, "Settings", "Font Size", "10"))
        Dim intWidth As Integer
        Dim intMaxLen As Int16
        Dim intCompWidth As Int16
        Dim rcScreen As Rectangle = Screen.PrimaryScreen.WorkingArea
        Dim strIn As String = ""
        '*** determine width of form = five percent for borders etc. plus number of chars * width of each char
        intWidth = intFontSize * 0.9

        On Error GoTo errorHandler

        frmNew.txtEdit.WordWrap = blnWordWrap

        If blnWordWrap Then
            frmNew.mnuWrapText.Text = "Scroll Text"
        Else
            frmNew.mnuWrapText.Text = "Wrap Text"
        End If

        If blnFile Then                             '*** if we are using files
            If File.Exists(FName) Then
                frmNew.EditFileName = FName
                frmNew.Tag = FName
                frmNew.Text = strCaption
                FTS(FName, strIn, strErrMsg)
                If strErrMsg <> "" Then
                    Exit Sub
                End If
                If InStr(strIn, vbCrLf) > 0 Then
                    frmNew.txtEdit.Text = Replace(strIn, vbCrLf, vbLf)
                    frmNew.blnUnix = False
                Else
                    frmNew.txtEdit.Text = strIn
                    frmNew.blnUnix = True
                End If
            Else
                strErrMsg = "File not found!"
                Exit Sub
            End If
        Else                                        '*** we are using text variable instead
            If InStr(FName, vbCrLf) > 0 Then
                frmNew.txtEdit.Text = Replace(FName, vbCrLf, vbLf)
                frmNew.blnUnix = False
            Else
                If InStr(FName, vbLf) > 0 Then
                    frmNew.txtEdit.Text = FName
                    frmNew.blnUnix = True
                Else                                'we arbitrarily make this DOS
                    frmNew.txtEdit.Text = FName
                    frmNew.blnUnix = False
                End If
            End If
            frmNew.Tag = "Text"
        End If
        frmNew.Text = strCaption
        If InStr(frmNew.txtEdit.Text, vbLf) > 0 Then
            ' Only the first 1001 lines, indexes 0 to 1000, are measured for the longest line, but
            ' intLastLine is the full upper bound, so long text still gets a tall form.
            arrLines = Split(frmNew.txtEdit.Text, vbLf)
            intLastLine = UBound(arrLines)
            For intLine = LBound(arrLines) To UBound(arrLines)
                If Len(arrLines(intLine)) > intMaxLen Then
                    intMaxLen = Len(arrLines(intLine))
                End If
                If intLine = 1000 Then      'check only first 1000 lines!
                    Exit For
                End If
            Next intLine
        Else
            intMaxLen = Len(frmNew.txtEdit.Text)    'only one line
        End If
        intCompWidth = rcScreen.Width \ 8
        If strCaption = "Mark Data" Then
            intCompWidth = 80           'file is too wide
        End If

        frmNew.ChangesNotSaved = False
        frmNew.Name = "frmViewIt"
        If frmNew.WindowState <> FormWindowState.Minimized Then     'size form only if not minimized!!
            ' Height is (intLastLine + 5) times 17 and width a character count times intWidth:
            ' with font 10, 40 lines and a longest line of 70 characters, "N" asks for (70 + 5) ×
            ' 9 = 675 by (39 + 5) × 17 = 748, while "P" and "L" use fixed widths of 85 and 137
            ' characters.
            Select Case strOrient
                Case "P"        'large font portrait
                    frmNew.SizeForm(85 * intWidth, (intLastLine + 5) * 17, False, True, blnWordWrap)
                Case "L"        'large font landscape
                    frmNew.SizeForm(137 * intWidth, (intLastLine + 5) * 17, False, True, blnWordWrap)
                Case "N"        'narrow height
                    frmNew.SizeForm((intMaxLen + 5) * intWidth, (intLastLine + 5) * 17, False, True, blnWordWrap)
                Case Else
            End Select
        End If

        Select Case intMode
            Case 0
                frmNew.EditFileMode = "View"    'quick viewing - normal font
                frmNew.Show()                   'just show it
            Case 1
                frmNew.EditFileMode = "View"    'quick viewing - normal font
                frmNew.ShowDialog()             'user needs to verify input
            Case 2
                frmNew.EditFileMode = "Edit"
                frmNew.Show()                   'just show it
            Case 3
                frmNew.EditFileMode = "Edit"
                frmNew.ShowDialog()
            Case 4
                frmNew.EditFileMode = "AllChar"         'same as EditFileMode but shows end of line characters - for debugging
                frmNew.Show()
            Case 5
                frmNew.EditFileMode = "AllChar"         'same as EditFileMode but shows end of line characters - for debugging
                frmNew.ShowDialog()
        End Select
        Exit Sub
errorHandler:
        FileClose()
        MsgBox(strErrMsg & vbCrLf & Err.Description, , "View File")
        SaveErrorInfo(Err.Description, strErrMsg, "modFU", "ViewFile")
    End Sub

    ''' <summary>
    ''' Records the latest error in the program's "ErrorInfo" settings section, overwriting the
    ''' previous one, so only the most recent failure is kept, stamped to the minute as
    ''' yyyyMMdd-HHmm. If storing fails, the user sees that failure's message rather than the
    ''' original error.
    ''' </summary>
    Public Sub SaveErrorInfo(ByVal strErrorDescription As String, _
                     ByVal strErrMsg As String, _
                     ByVal strFormName As String, _
                     ByVal strAction As String)
        On Error GoTo handler
        SaveSetting(My.Application.Info.Title, "ErrorInfo", "LastErrDesc", strErrorDescription)
        SaveSetting(My.Application.Info.Title, "ErrorInfo", "LastErrMsg", strErrMsg)
        SaveSetting(My.Application.Info.Title, "ErrorInfo", "LastErrDt", Format(Now, "yyyyMMdd-HHmm"))
        SaveSetting(My.Application.Info.Title, "ErrorInfo", "LastErrForm", strFormName)
        SaveSetting(My.Application.Info.Title, "ErrorInfo", "LastErrProc", strAction)
        Exit Sub
handler:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Collects full paths of files matching the pattern strExt, such as "*.txt", in strDirectory
    ''' and all its subfolders. An upper bound above 1000 means 1002 or more files, which are
    ''' refused with ErrMsg set and arrFiles left as one empty element, the same result as when
    ''' nothing matches. GetFiles runs outside the Try, so a missing or inaccessible folder raises
    ''' to the caller.
    ''' </summary>
    Public Sub DirSearch(strDirectory As String, _
                         strExt As String, _
                         ByRef arrFiles() As String, _
                         ByRef ErrMsg As String)
        Dim intI As Integer
        arrFiles = New String(0) {}
        Dim di As New IO.DirectoryInfo(strDirectory)
        Dim aryFi As IO.FileInfo() = di.GetFiles(strExt, IO.SearchOption.AllDirectories)
        If UBound(aryFi) > 1000 Then
            ErrMsg = "Number of files exceeds 1000"
            Exit Sub
        End If
        Try
            Dim fi As IO.FileInfo
            For Each fi In aryFi
                ' The array grows by one per file, so it ends with exactly one element for each
                ' file found.
                ReDim Preserve arrFiles(intI)
                arrFiles(intI) = fi.FullName
                intI = intI + 1
            Next
        Catch ex As Exception
            ErrMsg = ex.Message
        End Try
    End Sub

End Module
