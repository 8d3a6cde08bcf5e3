' Menu handlers and a startup helper for the main form, all working against shared form state such
' as TraFileName, gblIJSI and the path settings. The atmospheric import matches timed readings
' from a datalogger CSV to the D lines of the open traverse file and inserts a W line after each
' matched D line. CheckLoadFiles reads Calibrate.ini into the path and URL settings, mnuFont
' applies and stores the form font, and mnuGetInstSet queries a Leica instrument over the serial
' port and appends its settings to the traverse file. FTA and ATF move whole files to and from
' string arrays. Each handler sends failures to its local bottom label, which shows the message
' and logs it through SaveErrorInfo.
Imports System.IO
Imports System.Math
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub mnuToolsImportAtm_Click(sender As Object, e As EventArgs) Handles mnuToolsImportAtm.Click
        ' Width of the match window in seconds after a D line's time. For a D line at 10:00:00, a
        ' reading at 10:00:29 matches and one at 10:00:30 does not.
        Const MAX_SEARCH As Double = 30
        Dim tra() As String
        Dim ErrMsg As String = ""
        Dim InstFile As String = ""
        Dim FileType As String = ""
        Dim s, t As Long
        Dim atmdata() As String
        Dim readvals() As String
        Dim blnStartRead, bln1stVer As Boolean
        Dim Humidity As Single
        Dim BaroPressure, Temperature As Single
        Dim DLineTime As Date
        Dim ParsedReading As String = ""
        Dim LastpassThru As Long = 0
        Dim WriteDesc As String = ""
        Dim InstJSI As String = Space(3)
        Dim FreeOrInst As String = " "
        Dim Instid As String = Space(4)
        Dim strDate As String = ""
        Dim strTime As String = ""
        Dim ReadingTime As Date

        ReDim atmdata(0)
        ReDim readvals(0)
        ReDim tra(0)

        On Error GoTo bottom
        If TraFileName = "" Then
            MsgBox("Open .tra file first!")
            Exit Sub
        End If
        If Not File.Exists(TraFileName) Then
            MsgBox("Traverse file not found!")
            Exit Sub
        End If
        ' The traverse is loaded whole so W lines can be joined onto their D line elements and
        ' written back in one ATF call.
        Call FTA(TraFileName, tra, FileType, ErrMsg, False)
        If ErrMsg <> "" Then GoTo bottom
        With OFD1
            .Title = "Import Atmospheric Data"
            .FileName = ""
            .Filter = "Comma delim (*.csv)|*.csv"
            .ShowDialog()
        End With
        ' An empty entry becomes three spaces, and a JSI is written in three digits, so the W line
        ' keeps its fixed column layout.
        InstJSI = InputBox("Enter JSI of datalogger:", "Input Datalogger File", "")
        If InstJSI = "" Then
            InstJSI = Space(3)
        End If


        InstFile = OFD1.FileName
        ' "prism" is tested first, so a file name that contains both words is treated as the
        ' reflector logger.
        If InStr(LCase(InstFile), "prism") > 0 Then
            FreeOrInst = "R"
        ElseIf InStr(LCase(InstFile), "inst") > 0 Then
            FreeOrInst = "I"
        Else
            ' Only an exact "I" selects the instrument columns. Any other answer uses the
            ' reflector columns.
            FreeOrInst = InputBox("Enter location of datalogger (I for instrument, R for reflector:", "Input Datalogger Data", "I")
        End If

        Call FTA(InstFile, atmdata, FileType, ErrMsg, False)
        If ErrMsg <> "" Then GoTo bottom
        For s = LBound(tra) To UBound(tra)
            If Strings.Left(tra(s), 1) = "D" Then
                ' The D line's time is taken from characters 61 to 79. A value CDate cannot parse
                ' raises an error and jumps to bottom before ATF runs, so the traverse file is
                ' left unchanged.
                DLineTime = CDate(Mid(tra(s), 61, 19))
                If FreeOrInst = "I" Then
                    Instid = Mid(tra(s), 2, 4)
                Else
                    Instid = Mid(tra(s), 6, 4)
                End If
                ' The logger file's first line decides which of the two CSV layouts is parsed.
                If InStr(atmdata(0), "%EXPORT Omega Engineering Data") > 0 Then
                    bln1stVer = True
                End If
                ' A search that resumes past the header row, after a match, reads rows from its
                ' first one; a search from the top starts reading at the header.
                blnStartRead = LastpassThru > 0
                ' Each search resumes at the row that matched the previous D line, so D lines are
                ' expected in time order. Because t is not advanced past a match, one reading can
                ' also serve the next D line if it falls in that line's window.
                For t = LastpassThru To UBound(atmdata)
                    ' Quotes are stripped so the section markers are found and the comma-split
                    ' fields hold bare values.
                    atmdata(t) = Replace(atmdata(t), """", "")
                    If bln1stVer Then
                        If InStr(atmdata(t), " Reading Number ") > 0 Then
                            ' t moves to the row after the marker, and that row is parsed as a
                            ' reading in the same pass. A marker on the last row makes t + 1 out
                            ' of range, and the error goes to bottom.
                            readvals = Split(atmdata(t + 1), ",")
                            blnStartRead = True
                            t = t + 1
                        ElseIf InStr(atmdata(t), "[End Reading]") > 0 Then
                            blnStartRead = False
                            ' The end marker stops the search for this D line only. The next D
                            ' line searches again from LastpassThru.
                            Exit For
                        End If
                        If blnStartRead Then
                            atmdata(t) = Replace(atmdata(t), """", "")
                            readvals = Split(atmdata(t), ",")
                            If UBound(readvals) > 5 Then
                                ' ParseExact is given no format provider, so the current culture
                                ' is used with the fixed pattern.
                                ReadingTime = Date.ParseExact(readvals(1), "yyyy-MM-dd HH:mm:ss", Nothing)
                            End If
                        End If
                    Else
                        If InStr(atmdata(t), "[Reading]") > 0 Then
                            readvals = Split(atmdata(t + 1), ",")
                            blnStartRead = True
                            t = t + 1
                        ElseIf InStr(atmdata(t), "[End Reading]") > 0 Then
                            blnStartRead = False
                            Exit For
                        End If
                        If blnStartRead Then
                            readvals = Split(atmdata(t), ",")
                            If UBound(readvals) > 0 Then
                                ' In this layout the second column holds a numeric day count,
                                ' which DaysToDate turns into a Date.
                                ReadingTime = DaysToDate(Val(readvals(1)))
                            End If
                        End If
                    End If
                    If ReadingTime >= DLineTime And ReadingTime < DateAdd("s", MAX_SEARCH, DLineTime) Then
                        ' First layout reads columns 2, 4 and 6; the other reads 2, 5 and 8. The
                        ' value written with the H suffix is the one read into Humidity.
                        If bln1stVer And UBound(readvals) > 5 Then
                            Temperature = Val(readvals(2))
                            Humidity = Val(readvals(4))
                            BaroPressure = Val(readvals(6))
                            BaroPressure = PSIToMB(BaroPressure) 'changed to mb

                        ElseIf UBound(readvals) > 7 Then
                            Temperature = Val(readvals(2))
                            Humidity = Val(readvals(5))
                            BaroPressure = Val(readvals(8))
                            BaroPressure = PSIToMB(BaroPressure) 'changed to mb
                        End If
                        If FreeOrInst = "I" Then
                            Instid = Mid(tra(s), 2, 4)
                        Else
                            Instid = Mid(tra(s), 6, 4)
                        End If
                        strDate = Format(ReadingTime, "MM-dd-yyyy")
                        strTime = Format(ReadingTime, "HH:mm:ss")
                        ' Character 80 of the D line, just past its time field, is carried to the
                        ' end of the W line.
                        WriteDesc = Mid(tra(s), 80, 1)
                        ParsedReading = "W" & Space(3) & Fmt(Temperature.ToString, "##0.0") & "C " & Fmt(BaroPressure.ToString, "###0.0") & "MB " & Fmt(Humidity.ToString, "#00") & "H" & Space(20) & Instid & Space(7) & Fmt(InstJSI, "000") & "  " & strDate & " " & strTime & WriteDesc
                        ' The W line is joined into the D line's own element, so the indexes of
                        ' the other lines do not move and ATF writes both lines.
                        tra(s) = tra(s) & vbCrLf & ParsedReading
                        LastpassThru = t
                        Exit For
                    End If
                Next t
            End If
        Next s
        ' The traverse file is rewritten in place only after every D line has been processed
        ' without error.
        Call ATF(TraFileName, tra, FileType, ErrMsg, 0)
        If ErrMsg <> "" Then GoTo bottom
        MsgBox("Import complete!")
        Exit Sub
bottom:
        ' FileClose with no arguments closes every file the program has open, including any left
        ' open by FTA when it failed.
        FileClose()
        MsgBox(Err.Description & vbCrLf & ErrMsg)
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "mnuToolsImportAtm.Click")
    End Sub
    ''' <summary>
    ''' Errors from FTA come back through the ByRef ErrMsg to the caller. This method does not check
    ''' ErrMsg itself.
    ''' </summary>
    Public Sub CheckLoadFiles(ByRef ErrMsg As String)
        Dim ff(0) As String
        Dim s As Short
        Dim strFileType As String = ""
        Dim KeyWord As String = ""
        Dim Value As String = ""
        On Error GoTo bottom

        Call FTA(My.Application.Info.DirectoryPath & "\Calibrate.ini", ff, strFileType, ErrMsg, False)

        For s = LBound(ff) To UBound(ff)
            ' A line is split at its first "=". A line with no "=" gives an empty keyword, which
            ' no Case matches, so it is ignored. For repeated keys, the last line wins.
            Dim eq As Short = InStr(1, ff(s), "=")
            ' The keyword keeps its "=" and both parts are upper-cased, which is why each Case
            ' label ends in "=". Stored values are upper case too.
            KeyWord = UCase(Strings.Left(ff(s), eq))
            Value = UCase(Mid(ff(s), eq + 1))
            Select Case KeyWord

                Case "BASE FTP="
                    BaseFtp = Value

                Case "BASE URL="
                    BaseUrl = Value

                Case "SUPPORT FILE PATH="
                    SupportFilePath = Value
                    ' The value is joined directly to "inst.dat", so it must end in a path
                    ' separator. If the file is not found there, the program directory with a
                    ' trailing "\" is used instead.
                    If Not My.Computer.FileSystem.FileExists(SupportFilePath & "inst.dat") Then
                        SupportFilePath = My.Application.Info.DirectoryPath & "\"
                    End If
                Case "HELP FILE="
                    ' A help file path is stored only if the file exists. Otherwise the previous
                    ' HelpFilePath stays.
                    If My.Computer.FileSystem.FileExists(Value) Then
                        HelpFilePath = Value
                    End If
            End Select
        Next
        Exit Sub
bottom:
        MsgBox(Err.Description)
        Call SaveErrorInfo(Err.Description, "", Me.Name, "frmMain.CheckLoadFiles")
        Exit Sub
    End Sub
    Private Sub mnuFont_Click(sender As Object, e As EventArgs) Handles mnuFont.Click
        Dim DResult As DialogResult
        Dim FontName As String = ""
        On Error GoTo bottom
        ' A cancelled dialog keeps the current font, but the name and size below are still saved
        ' again.
        DResult = FtD1.ShowDialog()
        If DResult = Windows.Forms.DialogResult.OK Then
            Me.Font = FtD1.Font
        End If
        FontName = Me.Font.Name
        Dim FontSize As Single = Me.Font.Size
        ' Settings are stored under the application title, in a section named after the form.
        SaveSetting(My.Application.Info.Title, Me.Name, "FontName", FontName)
        SaveSetting(My.Application.Info.Title, Me.Name, "FontSize", FontSize.ToString)
        Exit Sub
bottom:
        MsgBox(Err.Description)
        Call SaveErrorInfo(Err.Description, "", Me.Name, "mnuFont.Click")
        Exit Sub
    End Sub
    Private Sub mnuGetInstSet_Click(sender As Object, e As EventArgs) Handles mnuGetInstSet.Click
        Dim ppms, addcons As Single
        Dim Commands(3) As String
        Dim TSData(3) As String
        Dim TSParams As String = ""
        Dim ErrMsg As String = ""
        Dim InstPtr As Integer
        Dim wildinstname As String = ""
        Dim wildmake As String = ""
        Dim wildmodel As String = ""
        Dim stroutput As String = ""
        Dim WildSer As String = ""
        Dim WildType As String = ""

        On Error GoTo bottom
        ' The first JSI that GetEquipData accepts is kept in gblIJSI, so later calls skip the
        ' prompt.
        If gblIJSI = 0 Then
            InstPtr = Val(InputBox("Enter Instrument JSI:", ""))
            Call modTSInterface.GetEquipData(InstPtr, wildinstname, ErrMsg)
            If ErrMsg <> "" Then
                GoTo bottom
            End If
            gblIJSI = InstPtr
        Else
            Call modTSInterface.GetEquipData(gblIJSI, wildinstname, ErrMsg)
        End If
        ' The make is read from characters 4 to 11 of the equipment record. Only LEICA continues,
        ' and any other make leaves silently, before the wait cursor is set.
        wildmake = Trim(Mid(wildinstname, 4, 8))
        wildmodel = Trim(Mid(wildinstname, 22, 8))
        Select Case wildmake
            Case "LEICA"
                TSParams = "9600,E,7,1"
                Commands(0) = "GET/I/WI12" & vbCrLf
                Commands(1) = "GET/I/WI13" & vbCrLf
                Commands(2) = "GET/I/WI58" & vbCrLf
                Commands(3) = "GET/I/WI59" & vbCrLf
            Case Else
                Exit Sub
        End Select
        Cursor.Current = Cursors.WaitCursor
        ' The four commands are sent in order, and TSData(i) receives the reply to Commands(i).
        ' The serial, type, constant and ppm are read from those reply positions below.
        Call modTSInterface.WildTS(gblComPort, TSParams, gblTSTimeOut, Commands, TSData, ErrMsg)
        If ErrMsg <> "" Then
            ErrMsg = modTSInterface.WildError(ErrMsg)
            GoTo bottom
        End If

        ' Replies are parsed only when the first one starts with "*". Otherwise WildSer stays
        ' empty and the check below reports the wrong mode.
        If Strings.Left(TSData(0), 1) = "*" Then
            WildSer = Format(Mid(TSData(0), 9), "")
            WildType = RemLeadZeros(Mid(TSData(1), 9))
            ' The scaling is traced here. If the text from character 8 is "+0000150", Val gives
            ' 150 and addcons is 15.0. For ppm, 1250 divided by 10000 gives 0.125, which is shown
            ' as "0.1".
            addcons = Val(Mid(TSData(2), 8)) / 10
            ppms = Val(Mid(TSData(3), 8)) / 10000

        End If
        If WildSer = "" Then
            ErrMsg = "No data returned." & vbCrLf & "Instrument in wrong mode!"
            GoTo bottom
        End If

        stroutput = "INSTRUMENT SERIAL: " & WildSer
        stroutput = stroutput & vbCrLf & "INSTRUMENT TYPE: " & WildType
        stroutput = stroutput & vbCrLf & "ADDITIONAL CONSTANT: " & Format(addcons, "###0.0")
        stroutput = stroutput & vbCrLf & "PPM: " & Format(ppms, "###0.0")

        MsgBox(stroutput)
        Dim fnum As Integer
        fnum = FreeFile()
        ' Print adds no line ending, so the four pieces form one N line appended to the traverse,
        ' ended by PrintLine.
        FileOpen(fnum, TraFileName, OpenMode.Append, , , -1)
        Print(fnum, "N INSTRUMENT SERIAL: " & WildSer)
        Print(fnum, "  INSTRUMENT TYPE: " & WildType)
        Print(fnum, "  ADDITIONAL CONSTANT: " & Format(addcons, "###0.0"))
        PrintLine(fnum, "  PPM: " & Format(ppms, "###0.0"))
        FileClose(fnum)
        Cursor.Current = Cursors.Default
        Exit Sub
bottom:
        ' The cursor is reset here as well because an error can occur after the wait cursor was
        ' set.
        FileClose()
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description & vbCrLf & ErrMsg, MsgBoxStyle.Exclamation, "Get Instrument Data")
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "mnuGetInstSet.Click")
    End Sub

End Class
