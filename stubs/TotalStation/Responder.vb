' Stand-in for the Leica total station on the serial port: socat joins this program's standard
' input and output to a pseudo-terminal whose other end is the "serial port" Calibrate opens.
' Each command line (ended by CR LF) gets one reply line in the instrument's GSI form, from the
' values in the file named on the command line (read again for every command):
'   GET/I/WI12 serial, WI13 type, WI58 additive constant (tenths of a mm), WI59 ppm (1/10000),
'   GET/M/WI31 and GET/M/WI32 measure the distance to the current target (tenths of a mm),
'   CONF/nn the setting nn as "00nn/000v" (CONF/90 the battery level),
'   anything else @W127 (invalid command). With Power=OFF it reads commands and stays silent.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO

Module Responder

    Sub Main(ByVal args As String())
        Dim strLine As String
        Do
            strLine = Console.In.ReadLine()
            If strLine Is Nothing Then Exit Do
            strLine = strLine.Trim()
            If strLine = "" Then Continue Do
            Dim values As Dictionary(Of String, String) = ReadValues(args(0))
            If Value(values, "Power") = "OFF" Then Continue Do
            Console.Out.Write(Answer(strLine, values) & vbCrLf)
            Console.Out.Flush()
        Loop
    End Sub

    Private Function ReadValues(ByVal strFile As String) As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each strLine As String In File.ReadAllLines(strFile)
            Dim intEq As Integer = strLine.IndexOf("="c)
            If Not strLine.StartsWith("#") AndAlso intEq > 0 Then
                values(strLine.Substring(0, intEq).Trim()) = strLine.Substring(intEq + 1).Trim()
            End If
        Next
        Return values
    End Function

    Private Function Value(ByVal values As Dictionary(Of String, String), ByVal strKey As String) As String
        Dim strValue As String = ""
        If values.TryGetValue(strKey, strValue) Then Return strValue.ToUpperInvariant()
        Return ""
    End Function

    Private Function Number(ByVal values As Dictionary(Of String, String), ByVal strKey As String) As Double
        Dim dblValue As Double
        Double.TryParse(Value(values, strKey), NumberStyles.Float, CultureInfo.InvariantCulture, dblValue)
        Return dblValue
    End Function

    ''' <summary>A GSI word: "*", word index, four info characters, sign, 16 digits.</summary>
    Private Function Word(ByVal strIndex As String, ByVal strInfo As String, ByVal dblValue As Double) As String
        Dim strSign As String = If(dblValue < 0, "-", "+")
        Return "*" & strIndex & strInfo & strSign & Math.Round(Math.Abs(dblValue)).ToString("0000000000000000", CultureInfo.InvariantCulture)
    End Function

    Private Function Answer(ByVal strCmd As String, ByVal values As Dictionary(Of String, String)) As String
        Select Case strCmd.ToUpperInvariant()
            Case "GET/I/WI12"
                Return Word("12", "....", Number(values, "Serial"))
            Case "GET/I/WI13"
                Return Word("13", "....", Number(values, "Type"))
            Case "GET/I/WI58"
                Return Word("58", "..16", Number(values, "Constant") * 10)
            Case "GET/I/WI59"
                Return Word("59", "..16", Number(values, "PPM") * 10000)
            Case "GET/M/WI31"
                Return Word("31", "..06", Number(values, "Distance") * 10000)
            Case "GET/M/WI32"
                Return Word("32", "..06", Number(values, "Distance") * 10000)
        End Select
        If strCmd.StartsWith("CONF/", StringComparison.OrdinalIgnoreCase) Then
            Dim intSetting As Integer
            If Integer.TryParse(strCmd.Substring(5), intSetting) Then
                Dim strSetting As String = Value(values, "CONF" & intSetting.ToString())
                If intSetting = 90 Then strSetting = "000" & Value(values, "Battery")
                If strSetting = "" Then strSetting = "0000"
                Return intSetting.ToString("0000") & "/" & strSetting
            End If
        End If
        Return "@W127"
    End Function

End Module
