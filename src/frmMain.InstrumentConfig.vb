' Reads an instrument's configuration settings and shows them as readable text. The menu handler
' first settles the instrument JSI. It prompts once and caches the value in gblIJSI, then loads
' the equipment data through GetEquipData and uses the make field to decide whether to go on. It
' passes a fixed list of 26 CONF queries to WildTS with the port, settings and timeout, and WildTS
' returns a reply array and an error string. Each reply is decoded by its leading four-character
' code, and the joined labels are shown through ViewFile. A runtime error or a non-empty error
' string ends in one handler that shows a message and logs through SaveErrorInfo.
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Relies on gblComPort and gblTSTimeOut being set elsewhere, and may set gblIJSI, so the JSI
    ''' prompt appears only while gblIJSI is still 0.
    ''' </summary>
    Private Sub mnuGetConfig_Click(sender As Object, e As EventArgs) Handles mnuGetConfig.Click
        Dim strResult As String = ""
        ' Both arrays have 26 slots, indices 0 to 25, and the decoding loop walks the same range,
        ' so adding a query means raising both bounds and the loop limit together.
        Dim strConfig(25) As String
        Dim strConfigResults(25) As String
        Dim strPortSettings As String = ""
        Dim intloop As Integer
        Dim intJSI As Integer
        Dim strEquipData As String = ""
        Dim strMake As String = ""
        Dim strModel As String = ""
        ' From here any runtime error jumps to Err_Handler with its text in Err.Description, for
        ' example an overflowing CInt or an out-of-range array index.
        On Error GoTo Err_Handler

        'Get the Instrument JSI
        If gblIJSI = 0 Then
            ' Val reads only the leading number of the typed text and yields 0 for empty,
            ' cancelled or non-numeric input, so typing 123abc looks up JSI 123 and a cancelled
            ' prompt looks up JSI 0.
            intJSI = CInt(Val(InputBox("Enter Instrument JSI:")))
            ' GetEquipData fills strEquipData and strResult through its arguments, and a non-empty
            ' strResult is taken as failure.
            GetEquipData(intJSI, strEquipData, strResult)
            If strResult <> "" Then
                GoTo Err_Handler
            Else
                ' The JSI is cached only after a lookup with no error text, so a bad entry leaves
                ' gblIJSI at 0 and the next click prompts again.
                gblIJSI = intJSI
            End If
        Else
            ' With a cached JSI the prompt is skipped, but the equipment data is still reloaded on
            ' every click.
            GetEquipData(gblIJSI, strEquipData, strResult)
        End If

        'Determine the make of the instrument
        strMake = Trim(Mid(strEquipData, 4, 8))
        strModel = Trim(Mid(strEquipData, 22, 8))
        ' The make is characters 4 to 11 of the equipment data, trimmed, and only LEICA continues.
        ' Any other make, including the empty make that Mid gives when the data is shorter than 4
        ' characters, shows a message and leaves without contacting the instrument.
        Select Case strMake
            Case "LEICA"
                strPortSettings = "9600,E,7,1"
                strConfig(0) = "GET/I/WI12" & vbCrLf
                strConfig(1) = "GET/I/WI13" & vbCrLf
                strConfig(2) = "GET/I/WI58" & vbCrLf
                strConfig(3) = "GET/I/WI59" & vbCrLf
            Case Else
                MsgBox("No configuration command built for this make!")
                Exit Sub
        End Select

        ' These 26 queries fill every slot from 0 to 25. The decoding below matches each reply by
        ' its leading code rather than by its slot, so their order does not affect the labels
        ' produced.
        strConfig(0) = "CONF/30" & vbCrLf
        strConfig(1) = "CONF/31" & vbCrLf
        strConfig(2) = "CONF/32" & vbCrLf
        strConfig(3) = "CONF/40" & vbCrLf
        strConfig(4) = "CONF/41" & vbCrLf
        strConfig(5) = "CONF/42" & vbCrLf
        strConfig(6) = "CONF/43" & vbCrLf
        strConfig(7) = "CONF/50" & vbCrLf
        strConfig(8) = "CONF/51" & vbCrLf
        strConfig(9) = "CONF/70" & vbCrLf
        strConfig(10) = "CONF/71" & vbCrLf
        strConfig(11) = "CONF/73" & vbCrLf
        strConfig(12) = "CONF/75" & vbCrLf
        strConfig(13) = "CONF/76" & vbCrLf
        strConfig(14) = "CONF/90" & vbCrLf
        strConfig(15) = "CONF/95" & vbCrLf
        strConfig(16) = "CONF/135" & vbCrLf
        strConfig(17) = "CONF/137" & vbCrLf
        strConfig(18) = "CONF/149" & vbCrLf
        strConfig(19) = "CONF/160" & vbCrLf
        strConfig(20) = "CONF/161" & vbCrLf
        strConfig(21) = "CONF/170" & vbCrLf
        strConfig(22) = "CONF/171" & vbCrLf
        strConfig(23) = "CONF/173" & vbCrLf
        strConfig(24) = "CONF/182" & vbCrLf
        strConfig(25) = "CONF/184" & vbCrLf

        strPortSettings = "9600,E,7,1"

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor	    	'change cursor
        ' WildTS gets the port, the settings string, the timeout and the command array. It returns
        ' replies in strConfigResults and error text in strResult, and an empty strResult is the
        ' only success signal checked here.
        WildTS(gblComPort, strPortSettings, gblTSTimeOut, strConfig, strConfigResults, strResult)
        System.Windows.Forms.Cursor.Current = Cursors.Default 			        'change cursor

        If strResult <> "" Then
            GoTo Err_Handler
        Else
            ' The limit of 25 matches the array bound, so all 26 replies are decoded in place.
            For intloop = 0 To 25
                ' Each reply is keyed by its first four characters, and most cases read the
                ' setting value from characters 6 to 9. For example, a reply starting 0041 whose
                ' characters 6 to 9 are 0001 becomes DISTANCE UNITS: US SURVEY FEET.
                Select Case Microsoft.VisualBasic.Left(strConfigResults(intloop), 4)
                    ' An empty reply stays empty and later shows as a blank line in the joined
                    ' output.
                    Case ""
                    ' In each If chain the final Else takes every value not tested before it, so
                    ' an unexpected value such as 0007 here is labelled LOUD.
                    Case "0030"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "BEEP: OFF"
                        Else
                            If Mid(strConfigResults(intloop), 6, 4) = "0001" Then
                                strConfigResults(intloop) = "BEEP: MEDIUM"
                            Else
                                strConfigResults(intloop) = "BEEP: LOUD"
                            End If
                        End If
                    Case "0031"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "DISPLAY AND CROSSHAIR ILLUMINATION: OFF"
                        Else
                            If Mid(strConfigResults(intloop), 6, 4) = "0001" Then
                                strConfigResults(intloop) = "DISPLAY AND CROSSHAIR ILLUMINATION: LOW"
                            Else
                                If Mid(strConfigResults(intloop), 6, 4) = "0002" Then
                                    strConfigResults(intloop) = "DISPLAY AND CROSSHAIR ILLUMINATION: MEDIUM"
                                Else
                                    strConfigResults(intloop) = "DISPLAY AND CROSSHAIR ILLUMINATION: BRIGHT"
                                End If
                            End If
                        End If
                    Case "0032"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "DISPLAY CONTRAST: LOW"
                        Else
                            If Mid(strConfigResults(intloop), 6, 4) = "0001" Then
                                strConfigResults(intloop) = "DISPLAY CONTRAST: LOW MEDIUM"
                            Else
                                If Mid(strConfigResults(intloop), 6, 4) = "0002" Then
                                    strConfigResults(intloop) = "DISPLAY CONTRAST: MEDIUM HIGH"
                                Else
                                    strConfigResults(intloop) = "DISPLAY CONTRAST: HIGH"
                                End If
                            End If
                        End If
                    Case "0040"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "ANGLE UNITS: GON"
                        Else
                            If Mid(strConfigResults(intloop), 6, 4) = "0001" Then
                                strConfigResults(intloop) = "ANGLE UNITS: DECIMAL DEGREES"
                            Else
                                If Mid(strConfigResults(intloop), 6, 4) = "0002" Then
                                    strConfigResults(intloop) = "ANGLE UNITS: DEG MIN SEC"
                                Else
                                    strConfigResults(intloop) = "ANGLE UNITS: MIL"
                                End If
                            End If
                        End If
                    ' Values 0000 to 0003 are tested one by one, and any other value is labelled
                    ' international feet/inches.
                    Case "0041"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "DISTANCE UNITS: METERS"
                        Else
                            If Mid(strConfigResults(intloop), 6, 4) = "0001" Then
                                strConfigResults(intloop) = "DISTANCE UNITS: US SURVEY FEET"
                            Else
                                If Mid(strConfigResults(intloop), 6, 4) = "0002" Then
                                    strConfigResults(intloop) = "DISTANCE UNITS: INTERNATIONAL FEET"
                                Else
                                    If Mid(strConfigResults(intloop), 6, 4) = "0003" Then
                                        strConfigResults(intloop) = "DISTANCE UNITS: US FEET/INCHES"
                                    Else
                                        strConfigResults(intloop) = "DISTANCE UNITS: INTERNATIONAL FEET/INCHES"
                                    End If
                                End If
                            End If
                        End If
                    ' Any value other than 0000 is labelled Fahrenheit.
                    Case "0042"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "TEMPERATURE UNIT: CELSIUS"
                        Else
                            strConfigResults(intloop) = "TEMPERATURE UNIT: FAHRENHEIT"
                        End If
                    Case "0043"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "PRESSURE UNIT: hPa"
                        Else
                            If Mid(strConfigResults(intloop), 6, 4) = "0001" Then
                                strConfigResults(intloop) = "PRESSURE UNIT: mmHg"
                            Else
                                If Mid(strConfigResults(intloop), 6, 4) = "0002" Then
                                    strConfigResults(intloop) = "PRESSURE UNIT: mBar"
                                Else
                                    If Mid(strConfigResults(intloop), 6, 4) = "0003" Then
                                        strConfigResults(intloop) = "PRESSURE UNIT: PSI"
                                    Else
                                        strConfigResults(intloop) = "PRESSURE UNIT: InchHg"
                                    End If
                                End If
                            End If
                        End If
                    ' Value 0002 and any value other than 0003 or 0004 both give the two-decimal
                    ' label.
                    Case "0050"
                        If Mid(strConfigResults(intloop), 6, 4) = "0002" Then
                            strConfigResults(intloop) = "ANGLE DISPLAYED DECIMALS: 123.12"
                        Else
                            If Mid(strConfigResults(intloop), 6, 4) = "0003" Then
                                strConfigResults(intloop) = "ANGLE DISPLAYED DECIMALS: 123.123"
                            Else
                                If Mid(strConfigResults(intloop), 6, 4) = "0004" Then
                                    strConfigResults(intloop) = "ANGLE DISPLAYED DECIMALS: 123.1234"
                                Else
                                    strConfigResults(intloop) = "ANGLE DISPLAYED DECIMALS: 123.12"
                                End If
                            End If
                        End If
                    Case "0051"
                        ' Only character 9, the last digit of the value field, is shown, so a
                        ' field of 0003 gives DISTANCE DISPLAYED DECIMALS: 3.
                        strConfigResults(intloop) = "DISTANCE DISPLAYED DECIMALS: " & Mid(strConfigResults(intloop), 9, 1)
                    ' Codes 0003 to 0005 map to 2400, 4800 and 9600, and every other code, lower
                    ' ones included, is labelled 19200.
                    Case "0070"
                        If Mid(strConfigResults(intloop), 6, 4) = "0003" Then
                            strConfigResults(intloop) = "BAUD RATE: 2400"
                        Else
                            If Mid(strConfigResults(intloop), 6, 4) = "0004" Then
                                strConfigResults(intloop) = "BAUD RATE: 4800"
                            Else
                                If Mid(strConfigResults(intloop), 6, 4) = "0005" Then
                                    strConfigResults(intloop) = "BAUD RATE: 9600"
                                Else
                                    strConfigResults(intloop) = "BAUD RATE: 19200"
                                End If
                            End If
                        End If
                    Case "0071"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "PARITY: NONE"
                        Else
                            If Mid(strConfigResults(intloop), 6, 4) = "0001" Then
                                strConfigResults(intloop) = "PARITY: ODD"
                            Else
                                strConfigResults(intloop) = "PARITY: EVEN"
                            End If
                        End If
                    Case "0073"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "TERMINATOR: CARRIAGE RETURN"
                        Else
                            strConfigResults(intloop) = "TERMINATOR: CARRIAGE RETURN/LINE FEED"
                        End If
                    Case "0075"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "PROTOCOL: WITHOUT"
                        Else
                            strConfigResults(intloop) = "PROTOCOL: GSI"
                        End If
                    Case "0076"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "OUTPUT TO MEMORY CARD"
                        Else
                            strConfigResults(intloop) = "OUTPUT TO SERIAL INTERFACE"
                        End If
                    Case "0090"
                        ' As with distance decimals, only the last digit of the value field is
                        ' kept, so 0004 gives BATTERY LEVEL 4.
                        strConfigResults(intloop) = "BATTERY LEVEL " & Mid(strConfigResults(intloop), 9, 1)
                    Case "0095"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "AUTO OFF: OFF"
                        Else
                            If Mid(strConfigResults(intloop), 6, 4) = "0001" Then
                                strConfigResults(intloop) = "AUTO OFF: ON"
                            Else
                                strConfigResults(intloop) = "AUTO OFF: SLEEP"
                            End If
                        End If
                    Case "0135"
                        ' The mask value itself is dropped and only a fixed label is kept.
                        strConfigResults(intloop) = "RECORDING MASK 1"
                    Case "0137"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "RS232 FORMAT LENGTH: GSI-8"
                        Else
                            strConfigResults(intloop) = "RS232 FORMAT LENGTH: GSI-16"
                        End If
                    Case "0149"
                        ' As with the recording mask, the value is discarded in favour of a fixed
                        ' label.
                        strConfigResults(intloop) = "DISPLAY MASK 1"
                    Case "0160"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "DISTANCE/COORDS INVALID"
                        Else
                            strConfigResults(intloop) = "DISTANCE/COORDS VALID"
                        End If
                    Case "0161"
                        ' EDM mode reads characters 8 and 9, the last two digits of the value
                        ' field. This inner Select has no Case Else, so a code not listed, such as
                        ' 08, leaves the raw reply in the output.
                        Select Case Mid(strConfigResults(intloop), 8, 2)
                            Case "00"
                                strConfigResults(intloop) = "EDM MODE: IR STANDARD"
                            Case "01"
                                strConfigResults(intloop) = "EDM MODE: IR FAST"
                            Case "02"
                                strConfigResults(intloop) = "EDM MODE: IR AVERAGE"
                            Case "03"
                                strConfigResults(intloop) = "EDM MODE: IR PRECISE/STANDARD"
                            Case "04"
                                strConfigResults(intloop) = "EDM MODE: IR TRACKING"
                            Case "05"
                                strConfigResults(intloop) = "EDM MODE: IR RAPID TRACKING"
                            Case "06"
                                strConfigResults(intloop) = "EDM MODE: RL STANDARD LONG RANGE"
                            Case "07"
                                strConfigResults(intloop) = "EDM MODE: RL STANDARD"
                            Case "09"
                                strConfigResults(intloop) = "EDM MODE: RL TRACKING"
                            Case "10"
                                strConfigResults(intloop) = "EDM MODE: IR TAPE"
                            Case "11"
                                strConfigResults(intloop) = "EDM MODE: RL AVERAGE LONG RANGE"
                            Case "12"
                                strConfigResults(intloop) = "EDM MODE: RL AVERAGE"
                        End Select
                    Case "0170"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "TELESCOPE: DIRECT"
                        Else
                            strConfigResults(intloop) = "TELESCOPE: INVERTED"
                        End If
                    Case "0171"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "ANGLE READING: CLOCKWISE"
                        Else
                            strConfigResults(intloop) = "ANGLE READING: COUNTERCLOCKWISE"
                        End If
                    Case "0173"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "COMPENSATOR: OFF"
                        Else
                            strConfigResults(intloop) = "COMPENSATOR: ON"
                        End If
                    Case "0182"
                        ' The version is only characters 8 and 9, so a field of 0012 gives
                        ' SOFTWARE VERSION: 12.
                        strConfigResults(intloop) = "SOFTWARE VERSION: " & Mid(strConfigResults(intloop), 8, 2)
                    Case "0184"
                        If Mid(strConfigResults(intloop), 6, 4) = "0000" Then
                            strConfigResults(intloop) = "ACTIVE APPLICATION RUNNING: NO"
                        Else
                            strConfigResults(intloop) = "ACTIVE APPLICATION RUNNING: YES"
                        End If
                    ' An unknown leading code pops up the raw reply and leaves it unchanged, so it
                    ' also appears as-is in the displayed list.
                    Case Else
                        MsgBox(strConfigResults(intloop))
                End Select
            Next

            If strResult = "" Then
                ' Joining with CR/LF puts each of the 26 entries, decoded, raw or blank, on its
                ' own line for ViewFile.
                ViewFile(Join(strConfigResults, vbCrLf), False, 0, "Configuration", "N", False)
            Else
                strResult = WildError(strResult)
                GoTo Err_Handler
            End If

            ' Leaving here keeps a successful run from falling through into the error handler
            ' below.
            Exit Sub
        End If
' Reached both by On Error for runtime errors and by the explicit GoTo lines when strResult is
' non-empty. In the GoTo case no runtime error has occurred, so the message relies on strResult
' for its detail.
Err_Handler:
        MsgBox(Err.Description & vbCrLf & strResult, vbOKOnly + vbCritical, "Get Configuration")
        ' The same description and result text are logged with the form name and a fixed handler
        ' label, and the procedure then ends without retrying.
        SaveErrorInfo(Err.Description, strResult, Me.Name, "mnuGetConfig.Click")
    End Sub
End Class
