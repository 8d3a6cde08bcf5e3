Public Class frmDataSet
    ''' <summary>
    ''' Blanks every field, so a new data set does not inherit the last one's values.
    ''' </summary>
    Public Sub Clearform()
        txtProjTitle.Text = ""
        txtCOPName.Text = ""
        txtLine.Text = ""
        txtComment.Text = ""
        txtAccession.Text = ""
        cboAccType.Text = ""
        txtJobCode.Text = ""
        cboAgcyGrp.Text = ""
        cboAgency.Text = ""
        txtAgcyName.Text = ""
    End Sub

    ''' <summary>
    ''' "des": reads the header record (SSN 0) of DesFile. Its state, county and country become
    ''' gblState, gblCounty and gblCountry for the P record and the time zone. Fields still blank
    ''' are filled from the project header in the descriptive text: accession type 35-37, number
    ''' 38-45, line 46-49, job code 50-51, agency group 52, agency 53-58, agency name 59-138 and
    ''' the title after the "A" at 139.
    ''' </summary>
    Public Sub SetUpForm(ByVal strMode As String)
        Dim intStatus As Integer
        Dim strHdr As String

        On Error GoTo ErrHand
        Select Case strMode
            Case "des"
                ' Status 0 means the header was found; otherwise the globals are left as they were.
                ReadRecord(DesFile, intStatus, 0)
                If intStatus <> 0 Then Exit Sub
                gblState = Desc.State
                gblCounty = Trim(Desc.County)
                gblCountry = Desc.Country
                strHdr = Desc.DescriptiveText
                If Trim(txtProjTitle.Text) = "" Then txtProjTitle.Text = Trim(Mid(strHdr, 140, 38))
                If Trim(cboAccType.Text) = "" Then cboAccType.Text = Trim(Mid(strHdr, 35, 3))
                If Trim(txtAccession.Text) = "" Then txtAccession.Text = Trim(Mid(strHdr, 38, 8))
                If Trim(txtLine.Text) = "" Then txtLine.Text = Trim(Mid(strHdr, 46, 4))
                If Trim(txtJobCode.Text) = "" Then txtJobCode.Text = Trim(Mid(strHdr, 50, 2))
                If Trim(cboAgcyGrp.Text) = "" Then cboAgcyGrp.Text = Trim(Mid(strHdr, 52, 1))
                If Trim(cboAgency.Text) = "" Then cboAgency.Text = Trim(Mid(strHdr, 53, 6))
                If Trim(txtAgcyName.Text) = "" Then txtAgcyName.Text = Trim(Mid(strHdr, 59, 80))
        End Select
        Exit Sub
ErrHand:
        MsgBox(Err.Description & vbCrLf & DesFile, MsgBoxStyle.Exclamation)
        SaveErrorInfo(Err.Description, DesFile, Me.Name, "SetUpForm")
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    ' The accession number takes digits only.
    Private Sub txtAccession_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtAccession.KeyPress
        CheckKeyPress(e, 1)
    End Sub

    ' The codes are upper case, like the text boxes.
    Private Sub cbo_Leave(sender As Object, e As EventArgs) Handles cboAccType.Leave, cboAgcyGrp.Leave, cboAgency.Leave
        sender.Text = UCase(Trim(sender.Text))
    End Sub
End Class
