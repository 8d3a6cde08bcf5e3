' Prints a text file or a string through frmMain.PrintDoc, one array entry per printed line.
' PrintFile reads the file's lines with FTA and wraps long lines. It then rebuilds the array so
' each wrapped piece is its own entry. PrintString only splits its text into lines.
Imports System.IO

Module modPrintUtil

    ''' <summary>
    ''' Print text file documents including text files
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="strHeader"></param>
    ''' <remarks></remarks>
    Public Sub PrintFile(strFileName As String, strHeader As String)

        Dim strBuf() As String
        Dim i As Integer
        Dim k As Integer
        Dim ErrMsg As String
        Dim strFileType As String
        Dim strTextToPrint As String
        Dim strToAdd As String

        ErrMsg = ""
        strFileType = ""
        strTextToPrint = ""
        strToAdd = ""
        ReDim strBuf(0)

        ' If the file exists then start printing
        '
        If File.Exists(strFileName) Then

            If FileLen(strFileName) > 0 Then

                FTA(strFileName, strBuf, strFileType, ErrMsg, False)

                For i = LBound(strBuf) To UBound(strBuf)
                    ' Wrap longer lines at 132 characters
                    '
                    If Len(strBuf(i)) > 132 And InStr(strBuf(i), " ") > 1 Then
                        strTextToPrint = strBuf(i)
                        strToAdd = ""
                        Do While Len(strTextToPrint) > 132
                            ' Finds the last space at or before column 132. For a 140-character
                            ' line with its only space at 120, the first piece is 119 characters
                            ' and the remaining 20 carry over. The space itself is dropped. If no
                            ' space is found, k is 0 and the rest stays unbroken.
                            k = InStrRev(strTextToPrint, " ", 132)
                            If k = 0 Then Exit Do
                            strToAdd = strToAdd & Left(strTextToPrint, k - 1) & vbLf
                            strTextToPrint = Mid(strTextToPrint, k + 1)
                        Loop
                        strBuf(i) = strToAdd & strTextToPrint
                    End If
                Next
                ' Joining and re-splitting on line feeds turns the line feeds added while wrapping
                ' into separate array entries.
                strTextToPrint = Join(strBuf, vbLf)
                strBuf = Split(strTextToPrint, vbLf)

                If ErrMsg = "" Then
                    frmMain.PrintDoc(strHeader, "", strBuf, ErrMsg)
                    If ErrMsg <> "" Then MsgBox(ErrMsg)
                Else
                    MsgBox(ErrMsg)
                End If

            End If


        Else
            MsgBox("File " & strFileName & " not found!")
        End If

    End Sub


    ''' <summary>
    ''' Prints a string, one printed line for each of its lines
    ''' </summary>
    ''' <param name="strTextToPrint"></param>
    ''' <remarks></remarks>
    Public Sub PrintString(strTextToPrint As String, strHeader As String, ByRef ErrMsg As String)

        Dim strBuf() As String

        ' Removing carriage returns first means text with CRLF or with bare LF endings both split
        ' into lines without a trailing CR.
        strTextToPrint = Replace(strTextToPrint, vbCr, "")
        strBuf = Split(strTextToPrint, vbLf)

        frmMain.PrintDoc(strHeader, "", strBuf, ErrMsg)

    End Sub

End Module
