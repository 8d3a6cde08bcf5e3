Option Strict Off
Option Explicit On

''' <summary>
''' The total station link: the equipment records of Inst.par and the serial exchange with the
''' instrument (GSI commands, one reply line per command).
''' </summary>
Module modTSInterface

    ''' <summary>
    ''' Returns in strEquipRec the line of SupportFilePath &amp; "Inst.par" for intJSI (columns 1-3,
    ''' as frmInstParEditor saves them: make 4-21, model 22-29, type 30-51, serial 52-61 ...).
    ''' A JSI of 0 looks the equipment up by the code passed in strEquipRec, matched against the
    ''' serial number (columns 52-61), and returns its JSI too.
    ''' ErrMsg tells when the file or the line is not there.
    ''' </summary>
    Public Sub GetEquipData(ByRef intJSI As Short, ByRef strEquipRec As String, ByRef ErrMsg As String)
        Dim strFile As String = SupportFilePath & "Inst.par"
        Dim arrInst(0) As String
        Dim strFileType As String = ""
        Dim i As Integer

        FTA(strFile, arrInst, strFileType, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub

        For i = LBound(arrInst) To UBound(arrInst)
            If Trim(arrInst(i)) <> "" Then
                If intJSI = 0 Then
                    If Trim(Mid(arrInst(i), 52, 10)) = Trim(strEquipRec) Then
                        intJSI = Val(Left(arrInst(i), 3))
                        strEquipRec = arrInst(i)
                        Exit Sub
                    End If
                ElseIf Val(Left(arrInst(i), 3)) = intJSI Then
                    strEquipRec = arrInst(i)
                    Exit Sub
                End If
            End If
        Next

        If intJSI = 0 Then
            ErrMsg = "Equipment " & Trim(strEquipRec) & " not found in " & strFile & "!"
        Else
            ErrMsg = "JSI " & intJSI.ToString & " not found in " & strFile & "!"
        End If
    End Sub

    ''' <summary>
    ''' Opens strPort with strSettings ("baud,parity,data bits,stop bits", e.g. "9600,E,7,1"),
    ''' sends each non-empty command (already ended by CR LF) and puts the reply line, CR LF
    ''' stripped, in strReplies at the same index. intTimeOut is the wait for each reply in
    ''' seconds. ErrMsg holds the port error, the timeout, or the first @W/@E code the instrument
    ''' answered (WildError turns it into text).
    ''' </summary>
    Public Sub WildTS(ByVal strPort As String, ByVal strSettings As String, ByVal intTimeOut As Short,
                      ByRef strCommands() As String, ByRef strReplies() As String, ByRef ErrMsg As String)
        Dim arrSet() As String = Split(strSettings, ",")
        Dim objPort As System.IO.Ports.SerialPort = Nothing
        Dim objParity As System.IO.Ports.Parity = System.IO.Ports.Parity.None
        Dim i As Integer

        ErrMsg = ""
        ReDim strReplies(UBound(strCommands))
        Select Case UCase(arrSet(1))
            Case "E"
                objParity = System.IO.Ports.Parity.Even
            Case "O"
                objParity = System.IO.Ports.Parity.Odd
        End Select

        Try
            objPort = New System.IO.Ports.SerialPort(strPort, CInt(arrSet(0)), objParity, CInt(arrSet(2)),
                                                    If(arrSet(3) = "2", System.IO.Ports.StopBits.Two, System.IO.Ports.StopBits.One))
            objPort.NewLine = vbCrLf
            objPort.ReadTimeout = intTimeOut * 1000
            objPort.WriteTimeout = intTimeOut * 1000
            objPort.Open()
            For i = LBound(strCommands) To UBound(strCommands)
                If strCommands(i) <> "" Then
                    objPort.Write(strCommands(i))
                    strReplies(i) = objPort.ReadLine()
                    If Left(strReplies(i), 1) = "@" And ErrMsg = "" Then ErrMsg = Trim(strReplies(i))
                End If
            Next
        Catch ex As TimeoutException
            ErrMsg = "No reply from the instrument on " & strPort & " within " & intTimeOut.ToString & " s."
        Catch ex As Exception
            ErrMsg = ex.Message
        Finally
            If objPort IsNot Nothing Then objPort.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Text for an error WildTS returned: the instrument's @Wnnn (warning) and @Ennn (error)
    ''' codes, or a port error, which is named as such.
    ''' </summary>
    Public Function WildError(ByVal strMsg As String) As String
        Select Case Left(strMsg, 2)
            Case "@W"
                If Mid(strMsg, 3, 3) = "127" Then Return "Instrument warning 127: invalid command."
                If Mid(strMsg, 3, 3) = "100" Then Return "Instrument warning 100: instrument busy."
                Return "Instrument warning " & Mid(strMsg, 3) & "."
            Case "@E"
                Return "Instrument error " & Mid(strMsg, 3) & "."
            Case Else
                Return "Serial port " & gblComPort & ": " & strMsg
        End Select
    End Function

End Module
