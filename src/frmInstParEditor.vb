Option Strict Off
Option Explicit On
Imports System.Windows.Forms.DataGridView
Friend Class frmInstParEditor

	Dim blnDropKey As Boolean
	Dim NumItems As Short

	Public strFileName As String
    Private strKeySet As String
    Dim intRow As Integer

    Public Sub SetUpForm(ByRef Record As String, ByRef RecNum As Integer)

        On Error GoTo ErrHand
        ' Clearing first lets the same form instance be set up again without rows piling up.
        DGV1.Rows.Clear()
        ' the first row is the rec# and is not editable
        DGV1.Rows.Add("Record Number = " & RecNum.ToString, "")
        DGV1.Rows(0).ReadOnly = True
        Me.Text = "Instrument Parameters"
        ' This also sizes the window: 18 * 22 + 222 + 11 = 629 pixels tall.
        NumItems = 18

        'The Instrument parameters file (inst.par) consists of a number of H&S records.
        'Each record has the following format:

        'Columns Length Contents                                                 Format
        '  1 - 3    3    Job-spec Inst Num (nnn)                                  Alpha
        '  4 - 29   26   Instrument Make                                          Alpha
        ' 30 - 51   22   Instrument Type                                          Alpha
        ' 52 - 61   10   Instrument Serial number                                 Alpha
        ' 62 - 66    5   Plate bubble sec/2mm x 1000                             xxxxx
        ' 67 - 69    3   leveling Uncertainty Code                               xxx
        ' 70 - 73    4   Angle resolution x 100                                  deg
        ' 74 - 75    2   Angle Units                                             Alpha
        ' 76 - 79    4   Distance resolution x 10                                mm
        ' 80 - 81    2   Distance Units                                          Alpha
        ' 82 - 87    6   Instrument height constant (stored int mm)              xxxxxx
        ' 88 - 89    2   Height Units                                            Alpha
        ' 90 - 97    8   Prism offset constant (stored in m)                     xxxxx.xx
        ' 99-104     6   Default Preset Index                                    xxxxxx
        '106-109     4   Additive constant error for uncertainty (m)             xxxxx
        '111-114     4   Parts per million error for uncertainty  (mm / 1000m)    xxxxx
        '115-120    6   Instrument Group Ref Num (nnnnnnnn)                      Numeric
        ' 121-132   12   reserved

        DGV1.Rows.Add("Job-spec Inst Num (nnn)", Mid(Record, 1, 3))
        ' Mid positions are 1-based. A short record gives a shorter or empty field instead of an
        ' error.
        DGV1.Rows.Add("Make", Mid(Record, 4, 18))
        DGV1.Rows.Add("Model", Mid(Record, 22, 8))
        DGV1.Rows.Add("Type", Mid(Record, 30, 22))
        DGV1.Rows.Add("Serial Num", Mid(Record, 52, 10))
        DGV1.Rows.Add("Plate bubble sec/2mm x 1000", Mid(Record, 62, 5))
        DGV1.Rows.Add("BBK Code", Mid(Record, 67, 3))
        DGV1.Rows.Add("Ang Res x100", Mid(Record, 70, 4))
        DGV1.Rows.Add("Units", Mid(Record, 74, 1))
        DGV1.Rows.Add("Dist Res x10", Mid(Record, 75, 4))
        DGV1.Rows.Add("Units", Mid(Record, 79, 2))

        DGV1.Rows.Add("Ht", Mid(Record, 81, 6))
        DGV1.Rows.Add("Units", Mid(Record, 87, 2))

        DGV1.Rows.Add("Offset (prism only)", Mid(Record, 89, 8)) '8
        DGV1.Rows.Add("Preset Index", Mid(Record, 98, 6)) '6
        DGV1.Rows.Add("Const Err", Mid(Record, 105, 4)) '4
        DGV1.Rows.Add("PPM err", Mid(Record, 110, 4)) '4
        DGV1.Rows.Add("Group Ref Index", Mid(Record, 115, 6)) '6

        ' One character per data row, in row order. Adding, removing or reordering grid rows needs
        ' this string changed to match.
        strKeySet = "143331114142422222" ' use this to set which characters we modify
        ' KEY: 1=modify, 3=number,uppercase, 4=number or decimal, 5=number or -,
        ' 6=Y or N, 7=Alpha (implemented as Char > 64 and <91 because Upper/lower cases changed later), 9=Either - in space out
        Me.Height = (NumItems) * 22 + 222 + 11

        Exit Sub
ErrHand: 'UPGRADE_NOTE: Close was upgraded to FileSystem.FileClose.
        ' Closes every file opened with FileOpen before the error is reported.
        FileSystem.FileClose()
        MsgBox(Information.Err.Description, MsgBoxStyle.Exclamation)

    End Sub


	Private Sub cmdExit_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles cmdExit.Click
		''UPGRADE_WARNING: The Tag property of the base class is dependant upon a "Hide" action here.
        Me.Tag = "" 'scrap the changes
		' Hide keeps the instance alive so the caller can still read Tag, where an empty Tag means
		' cancel.
		Me.Hide()
	End Sub

    Private Sub cmdSave_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        ' trim all entries, then format each one to its fixed width in the record
        Dim retStr As String
        Dim i As Short
        retStr = ""
        On Error GoTo ErrHandler

        ' Only rows 1 to 18 are trimmed. Row 0 holds the record number and is not part of the
        ' output.
        For i = 1 To 18
            DGV1.Rows.Item(i).Cells.Item(1).Value = Trim(DGV1.Rows.Item(i).Cells.Item(1).Value)
        Next i


        ' The append order sets each field's column in the record, so moving one line shifts every
        ' later field.
        retStr = Fmt(DGV1.Rows.Item(1).Cells.Item(1).Value, "000") ' job spec num
        retStr = retStr & Fmt3(DGV1.Rows.Item(2).Cells.Item(1).Value, 18) ' make
        retStr = retStr & Fmt3(DGV1.Rows.Item(3).Cells.Item(1).Value, 8) ' model
        retStr = retStr & Fmt3(DGV1.Rows.Item(4).Cells.Item(1).Value, 22) ' type
        retStr = retStr & Fmt3(DGV1.Rows.Item(5).Cells.Item(1).Value, 10) ' serial num
        retStr = retStr & Fmt(DGV1.Rows.Item(6).Cells.Item(1).Value, "00000") ' Plate bubble sec/2mm x 1000
        retStr = retStr & Fmt(DGV1.Rows.Item(7).Cells.Item(1).Value, "000") ' BBK Code
        retStr = retStr & Fmt(DGV1.Rows.Item(8).Cells.Item(1).Value, "0000") ' Ang Res x100
        retStr = retStr & Fmt3(DGV1.Rows.Item(9).Cells.Item(1).Value, 1) ' angle units
        retStr = retStr & Fmt(DGV1.Rows.Item(10).Cells.Item(1).Value, "0000") ' Dist Res x10
        retStr = retStr & Fmt3(DGV1.Rows.Item(11).Cells.Item(1).Value, 2) ' distance units
        retStr = retStr & Fmt3(DGV1.Rows.Item(12).Cells.Item(1).Value, 6) ' ht
        retStr = retStr & Fmt3(DGV1.Rows.Item(13).Cells.Item(1).Value, 2) ' ht units
        ' From here on each field is preceded by one space, and the width given excludes it, so
        ' the offset takes 1 + 7 = 8 columns.
        retStr = retStr & " " & Fmt3(DGV1.Rows.Item(14).Cells.Item(1).Value, 7) ' offset
        retStr = retStr & " " & Fmt3(DGV1.Rows.Item(15).Cells.Item(1).Value, 6) ' preset index
        retStr = retStr & " " & Fmt(DGV1.Rows.Item(16).Cells.Item(1).Value, "00.0") ' const err
        retStr = retStr & " " & Fmt(DGV1.Rows.Item(17).Cells.Item(1).Value, "00.0") ' ppm err

        retStr = retStr & " " & Fmt3(DGV1.Rows.Item(18).Cells.Item(1).Value, 6) ' group ref index

        ' pass the info back
        ''UPGRADE_WARNING: The Tag property of the base class is dependant upon a "Hide" action here.
        Me.Tag = retStr
        ' Tag now carries the formatted record line back to the caller.
        Me.Hide()
        Exit Sub

ErrHandler:
        MsgBox(Information.Err.Description, MsgBoxStyle.OkOnly, "Save")
        Me.Hide()
    End Sub

    ' simple general support routines
    Private Sub frmInstParEditor_Activated(ByVal Sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        ' SB.Items(1) is Panel1 and SB.Items(0) is Panel0, in the order they were added.
        If Control.IsKeyLocked(Keys.Insert) Then SB.Items(1).Text = "Insert" Else SB.Items(1).Text = "Overwrite"

        If Control.IsKeyLocked(Keys.NumLock) Then SB.Items(0).Text = "Num Lock" Else SB.Items(0).Text = ""
    End Sub

    Private Sub frmInstParEditor_KeyDown(ByVal Sender As Object, ByVal eventArgs As KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)

        Select Case KeyCode
            Case System.Windows.Forms.Keys.Escape ' ESC key
                KeyCode = 0
                ' this tag signals any routine that expects a response that we're canceling
                ''UPGRADE_WARNING: The Tag property of the base class is dependant upon a "Hide" action here.
                Me.Tag = ""
                ' Escape gives the same empty-Tag cancel as the Cancel button. KeyPreview is on,
                ' so this runs even while the grid has focus.
                Me.Hide()
            Case System.Windows.Forms.Keys.F1
                KeyCode = 0
                ' The help file is looked up in the executable's folder.
                Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Calibrate.chm", HelpNavigator.Topic, "EditingData.html#Editing_the_inst.par_File")
        End Select
    End Sub

    Private Sub frmInstParEditor_Load(ByVal Sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Me.WindowState = CShort(GetSetting(My.Application.Info.Title, Me.Name, "WindowState", CStr(FormWindowState.Normal)))
        If Me.WindowState = FormWindowState.Normal Then
            ' Two-monitor setups keep their own position keys so they never overwrite the
            ' single-monitor ones.
            If gblMonitors = 2 Then
                Me.Top = CSng(GetSetting(My.Application.Info.Title, Me.Name, "Top2", "0"))
                Me.Left = CSng(GetSetting(My.Application.Info.Title, Me.Name, "Left2", "0"))
            Else
                Me.Top = CSng(GetSetting(My.Application.Info.Title, Me.Name, "Top", "0"))
                Me.Left = CSng(GetSetting(My.Application.Info.Title, Me.Name, "Left", "0"))
            End If
        End If

        ' A saved position past the bottom or right edge of the primary screen is reset to 0
        ' rather than opening out of view.
        If Me.Top > Screen.PrimaryScreen.Bounds.Height Then Me.Top = 0
        If Me.Left > Screen.PrimaryScreen.Bounds.Width Then Me.Left = 0

    End Sub

    Private Sub frmInstParEditor_FormClosed(ByVal Sender As Object, ByVal eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Positions are saved only for a normal window, so minimized or maximized coordinates
        ' never get stored.
        If WindowState = FormWindowState.Normal Then
            If gblMonitors = 2 Then
                ' Negative positions are not saved, so the last non-negative value stays in place.
                If Top >= 0 Then SaveSetting(My.Application.Info.Title, Name, "Top2", Top.ToString)
                If Left >= 0 Then SaveSetting(My.Application.Info.Title, Name, "Left2", Left.ToString)
                SaveSetting(My.Application.Info.Title, Name, "Height2", Height.ToString)
                SaveSetting(My.Application.Info.Title, Name, "Width2", Width.ToString)
            Else
                If Top >= 0 Then SaveSetting(My.Application.Info.Title, Name, "Top", Top.ToString)
                If Left >= 0 Then SaveSetting(My.Application.Info.Title, Name, "Left", Left.ToString)
                SaveSetting(My.Application.Info.Title, Name, "Height", Height.ToString)
                SaveSetting(My.Application.Info.Title, Name, "Width", Width.ToString)
            End If
        End If
    End Sub
    Private Sub DGV1_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV1.CellEndEdit
        Dim intVal As Integer
        intVal = DGV1.CurrentCell.RowIndex
        On Error Resume Next
    End Sub

    Private Sub Cell_Keydown(ByVal Sender As Object, ByVal e As KeyEventArgs) Handles DGV1.KeyDown

        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Up
                SendKeys.Send("{tab}")
        End Select

    End Sub

    Private Sub TBKeyUp()
        If Control.IsKeyLocked(Keys.Insert) Then SB.Items(1).Text = "Insert" Else SB.Items(1).Text = "Overwrite"

        If Control.IsKeyLocked(Keys.NumLock) Then SB.Items(0).Text = "Num Lock" Else SB.Items(0).Text = ""
    End Sub
    Private Sub frmInstParEditor_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyUp
        If Control.IsKeyLocked(Keys.Insert) Then SB.Items(1).Text = "Insert" Else SB.Items(1).Text = "Overwrite"

        If Control.IsKeyLocked(Keys.NumLock) Then SB.Items(0).Text = "Num Lock" Else SB.Items(0).Text = ""
    End Sub

    Private Sub DGV1_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles DGV1.EditingControlShowing
        ' Is this the cell you want to Monitor keystrokes.
        If DGV1.CurrentCell.ColumnIndex = 1 And e.Control IsNot Nothing Then
            ' Column 1 is a text box column, so its editing control is a TextBox subclass and the
            ' cast holds.
            Dim tb As TextBox = CType(e.Control, TextBox)
            ' attach it.
            AddHandler tb.KeyPress, AddressOf TextBox_KeyPress

        End If
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

        'Get the row that the cell currently being edited exists in
        Dim rowNum As Integer = Me.DGV1.CurrentRow.Index

        ' From the same row, find the key type
        Dim intKeyType As Integer = CInt(Val(Mid(strKeySet, rowNum, 1))) ' from the strKeySet string

        ' Grid row N takes character N of strKeySet, so row 2 (Make) gets key type 4. Row 0 is
        ' read-only and never reaches here.
        CheckKeyPress(e, CShort(intKeyType))

        ' True drops the typed character. blnDropKey is then cleared so one rejected key never
        ' carries over to the next press.
        e.Handled = blnDropKey

        blnDropKey = False
    End Sub

    ' this form will use a the KEYB Form with slightly different defaults (the calibration defaults do not apply)
    Private Sub btnKeyBd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKeyBd.Click
        ' pass the current content to the editor
        dlgKeyBd.txtEntry.Text = DGV1.Rows(intRow).Cells.Item(1).Value

        dlgKeyBd.ShowDialog(Me)
        ' put the edited string back
        DGV1.Rows(intRow).Cells.Item(1).Value = dlgKeyBd.Tag
    End Sub

    Private Sub DGV1_CellLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DGV1.CellLeave
        ' Clicking KEYB takes focus from the grid, so this fires first and intRow holds the row
        ' being edited. Before any cell has been left it is 0, the record-number row.
        intRow = e.RowIndex

    End Sub
End Class
