''' <summary>
''' A dialog for choosing units for distance/height, temperature, pressure and wind speed, plus
''' horizontal datum, vertical datum and SPC zone, which Okay appends as one record to the file
''' named by TraFileName through PrintURec. Load fills the unit lists with fixed choices and the
''' datum and zone lists from support files, then restores the last selections from saved settings.
''' FormClosing writes the selections back, so every close, Cancel included, keeps the current
''' choices for next time.
''' </summary>
Public Class dlgUnits
    Private Sub btnOkay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOkay.Click
        Dim intFileNo As Integer
        Dim strErrMsg As String
        'store the data in the UnitsRec 
        strErrMsg = ""
        On Error GoTo err1
        intFileNo = FreeFile()

        ' Append mode adds the record after whatever the file already holds, so each Okay click
        ' writes one more record.
        FileOpen(intFileNo, TraFileName, OpenMode.Append, OpenAccess.Write)
        ' The seven combo texts are passed in this fixed order.
        PrintURec(intFileNo, cboDistHtUnits.Text, cboSPCZone.Text, cboHorzDatum.Text, cboVDatum.Text, cboTempUnits.Text, cboPressUnits.Text, cboWindSpUnits.Text, strErrMsg)
        FileClose(intFileNo)

        ' Close raises FormClosing, so the settings are saved before the dialog goes away.
        Me.Close()
        Me.Hide()

        Exit Sub
err1:
        ' FileClose with no number closes every file opened with FileOpen, not only intFileNo.
        FileClose()
        MsgBox(Err.Description)
        Exit Sub

    End Sub

    Private Sub dlgUnits_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting(My.Application.Info.Title, Me.Name, "DistHtUnits", cboDistHtUnits.Text)
        SaveSetting(My.Application.Info.Title, Me.Name, "TempUnits", cboTempUnits.Text)
        SaveSetting(My.Application.Info.Title, Me.Name, "PressUnits", cboPressUnits.Text)
        SaveSetting(My.Application.Info.Title, Me.Name, "WindSpeedUnits", cboWindSpUnits.Text)
        SaveSetting(My.Application.Info.Title, Me.Name, "HDatum", cboHorzDatum.Text)
        SaveSetting(My.Application.Info.Title, Me.Name, "VDatum", cboVDatum.Text)
        SaveSetting(My.Application.Info.Title, Me.Name, "SPCZone", cboSPCZone.Text)
    End Sub

    Private Sub dlgUnits_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim err_info As String

        err_info = ""

        ' A failure in any load jumps to err1, skipping the remaining loads and the whole settings
        ' restore.
        On Error GoTo err1
        cboDistHtUnits.Items.Add("FEET")
        cboDistHtUnits.Items.Add("METERS")

        cboTempUnits.Items.Add("C")
        cboTempUnits.Items.Add("F")

        cboPressUnits.Items.Add("IN")
        cboPressUnits.Items.Add("MM")
        cboPressUnits.Items.Add("MB")

        cboWindSpUnits.Items.Add("KPH")
        cboWindSpUnits.Items.Add("MPH")

        LoadCombo(SupportFilePath + "Horizontal_Datum.dat", cboHorzDatum, 2, err_info)
        LoadCombo(SupportFilePath + "Vertical_Datum.dat", cboVDatum, 2, err_info)
        LoadComboPart(SupportFilePath + "zones.txt", cboSPCZone, 7, 4, err_info)

        ' Each GetSetting falls back to its default when nothing is saved yet, such as METERS on
        ' first run; Text is set directly, so a saved value need not be in the list.
        cboDistHtUnits.Text = GetSetting(My.Application.Info.Title, Me.Name, "DistHtUnits", "METERS")
        cboTempUnits.Text = GetSetting(My.Application.Info.Title, Me.Name, "TempUnits", "C")
        cboPressUnits.Text = GetSetting(My.Application.Info.Title, Me.Name, "PressUnits", "IN")
        cboWindSpUnits.Text = GetSetting(My.Application.Info.Title, Me.Name, "WindSpeedUnits", "KPH")
        cboHorzDatum.Text = GetSetting(My.Application.Info.Title, Me.Name, "HDatum", "NAD83")
        cboVDatum.Text = GetSetting(My.Application.Info.Title, Me.Name, "VDatum", "NAVD88")
        cboSPCZone.Text = GetSetting(My.Application.Info.Title, Me.Name, "SPCZone", "0000")

        Exit Sub
err1:
        FileClose()
        MsgBox(Err.Description & vbCrLf & err_info)
        Exit Sub
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub cboVDatum_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboVDatum.Leave
        ' Leaving the box keeps only the first two characters of its text, so typing NAVD88 leaves
        ' NA.
        cboVDatum.Text = Strings.Left(cboVDatum.Text, 2)
    End Sub

    Private Sub cboHorzDatum_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboHorzDatum.Leave
        cboHorzDatum.Text = Strings.Left(cboHorzDatum.Text, 2)
    End Sub

    Private Sub dlgUnits_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Resume Next lets a failed ShowHelp, such as a missing help file, pass silently.
        On Error Resume Next

        If e.KeyCode = Windows.Forms.Keys.F1 Then
            Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Calibrate.chm")
        ElseIf e.KeyCode = Windows.Forms.Keys.Escape Then
            ' Escape goes through the Cancel handler, so it also closes and saves settings.
            btnCancel_Click(btnCancel, New System.EventArgs())
        End If

        ' Every key is marked handled, not only F1 and Escape.
        e.Handled = True
    End Sub

End Class
