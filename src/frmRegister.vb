Imports System.IO
Public Class frmRegister
    Private Sub frmRegister_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Filled in the same way as the trouble report, which saves the same two settings.
        txtEmail.Text = GetSetting(My.Application.Info.Title, "Settings", "Email", "")
        txtName.Text = GetSetting(My.Application.Info.Title, "Settings", "SubmitterName", "")
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim ErrMsg As String = ""
        On Error GoTo Err_Handler

        ' The name is what "Registered" keeps, and an empty setting means not registered.
        If Trim(txtName.Text) = "" Then
            MsgBox("Please enter your name.", MsgBoxStyle.Exclamation, "Product Registration")
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        SendRegistration(ErrMsg)
        Cursor.Current = Cursors.Default
        If ErrMsg <> "" Then GoTo Err_Handler

        MsgBox("Thank you for registering " & My.Application.Info.Title & ".", MsgBoxStyle.Information, "Product Registration")
        Me.Close()
        Exit Sub
Err_Handler:
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description & vbNewLine & ErrMsg, MsgBoxStyle.Exclamation, "Product Registration")
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "btnOK_Click")
    End Sub

    ''' <summary>
    ''' Writes the name and e-mail to register.txt in gblAppDataFolder, uploads it by FTP to
    ''' BaseFtp under a time-stamped name the way the trouble report does, and then saves the name
    ''' as the "Registered" setting. The local file goes once it is sent. Any failure is returned
    ''' in ErrMsg and leaves the setting unchanged.
    ''' </summary>
    Public Sub SendRegistration(ByRef ErrMsg As String)
        Dim strFile As String = gblAppDataFolder & "register.txt"
        Dim ServerDir As String = ""
        Dim str1 As String = ""
        Dim Email As String = txtEmail.Text
        Dim strBody As String = ""

        SaveSetting(My.Application.Info.Title, "Settings", "SubmitterName", txtName.Text)
        If Email = "" Then
            ' Used as the anonymous FTP password, as in the trouble report.
            Email = "DSWorldUser@survey.example"
        Else
            SaveSetting(My.Application.Info.Title, "Settings", "Email", txtEmail.Text)
        End If

        strBody = "Name: " & txtName.Text & vbNewLine &
                  "Email: " & Email & vbNewLine &
                  "Program: " & My.Application.Info.Title & vbNewLine &
                  "Version: " & My.Application.Info.Version.Major.ToString("#0") & "." & My.Application.Info.Version.Minor.ToString("00") & "." & gblRevision & vbNewLine &
                  "Date: " & Format(Now(), "yyyy-MM-dd HH:mm:ss") & vbNewLine
        STF(strFile, strBody, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        ServerDir = BaseFtp & Format(Now(), "MMdd-HHmmss") & "-register.txt"
        FtpUpldFile("anonymous", Email, ServerDir, strFile, str1, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        SaveSetting(My.Application.Info.Title, "Settings", "Registered", txtName.Text)
        If File.Exists(strFile) Then Kill(strFile)
    End Sub
End Class
