' Hosts a text editor around the txtEdit box. Its menus, read-only state and typing rules are
' reapplied on each activation from EditFileMode, which must be set, with EditFileName and
' blnUnix, before the form is activated. Edits are tracked through ChangesNotSaved plus a length
' baseline (OrgTextLen) taken at activation and after a save; the close paths compare against it
' and may call mnuSaveFile_Click, then read ChangesNotSaved to learn whether the save went
' through. Saving and printing rewrite line breaks according to blnUnix or the text's own breaks.
' Find Next and Replace share lngStart as the search position, which a click in the box also
' moves, and in PID mode a click hands back the start of the clicked line through Me.Tag.
Imports System.IO

Partial Friend Class frmEdit
    Inherits Form
    ''' <summary>
    ''' Uppercasing flag read by the KeyPress filter; Activated seeds it per mode but then
    ''' overwrites it with the real Caps Lock state, and KeyUp flips it on each Caps Lock release.
    ''' </summary>
    Private blnCapsOn As Boolean
    ''' <summary>
    ''' Only drives the Insert/Overwrite label in status panel 4; Load starts it True and each
    ''' Insert key release flips it.
    ''' </summary>
    Private blnInsert As Boolean
    ''' <summary>
    ''' Mirrors Num Lock for status panel 2, read in Activated and flipped in KeyUp.
    ''' </summary>
    Private blnNumLock As Boolean
    ''' <summary>
    ''' Selects LF-only output on save and the UNIX/DOS label in status panel 5.
    ''' </summary>
    Public blnUnix As Boolean
    ''' <summary>
    ''' Set by typing and by commands that change the text; the close paths prompt on it.
    ''' mnuSaveFile_Click clears it after writing or on empty text and leaves it as it was on a
    ''' cancelled dialog or an error.
    ''' </summary>
    Public ChangesNotSaved As Boolean
    ''' <summary>
    ''' Compared against View, Edit, AllChar, Linebyline, PIDList and PID; any other value leaves
    ''' the designer's menu setup unchanged on activation and takes the last branch of the click
    ''' handler.
    ''' </summary>
    Public EditFileMode As String
    ''' <summary>
    ''' Target path for Save; an empty value, or one containing CR LF, makes Save ask for a name
    ''' first. Its last three characters also pick help topics and Linebyline features.
    ''' </summary>
    Public EditFileName As String
    Public ErrText As String
    ''' <summary>
    ''' Zero-based offset where Find Next's search begins; a hit moves it past the match, a miss
    ''' sets it to 0, and a click in the box sets it from the caret.
    ''' </summary>
    Private lngStart As Integer
    Private OldCaption As String
    ''' <summary>
    ''' Text length at the last activation or save; a different length at close counts as an unsaved
    ''' change even when ChangesNotSaved is clear.
    ''' </summary>
    Private OrgTextLen As Integer
    ''' <summary>
    ''' Last searched text, taken from txtFind by Find Next.
    ''' </summary>
    Private strFind As String
    ''' <summary>
    ''' Copy of the whole text taken just before cut, paste, line delete and replace-all.
    ''' </summary>
    Private strLastDTxt As String

    Public Function GetCurrentLine() As Integer
        ' Returns a 1-based line number of the current position in the RTF box
        ' System defines SelectionStart as 0-based position in box

        Dim pos As Integer
        pos = txtEdit.SelectionStart
        ' GetLineFromCharIndex counts lines from 0, so a caret on the third line gives 2 and the
        ' function returns 3.
        GetCurrentLine = txtEdit.GetLineFromCharIndex(pos) + 1
    End Function

    Public Function GetCurrentCol() As Integer
        ' Returns  a 1-based column number of current position
        Dim currline, pos As Integer
        pos = txtEdit.SelectionStart
        currline = txtEdit.GetLineFromCharIndex(pos)
        ' The column is the caret's offset from the first character of its line, plus 1: a caret
        ' at index 7 on a line starting at index 5 gives 7 - 5 + 1 = 3.
        GetCurrentCol = pos - txtEdit.GetFirstCharIndexFromLine(currline) + 1
    End Function


    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        ' Hides the search panel and lets the box take the space it used.
        fraSearchNReplace.Visible = False
        txtEdit.Height = Me.ClientRectangle.Height - sb.Height
    End Sub
    ''' <summary>
    ''' Case-insensitive forward search: both the text and the search string are uppercased, and the
    ''' search runs from lngStart. Each hit selects the match and moves lngStart just past it, so
    ''' repeated calls walk the matches in order. With text abcABC and bc from lngStart 0, the first
    ''' call selects index 1 and sets lngStart to 3, the second selects index 4 and sets 6, and the
    ''' third misses and resets to 0.
    ''' </summary>
    Public Sub cmdFindNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFindNext.Click
        Dim lngPos As Integer
        On Error Resume Next

        ' Focus first so the selection made below is shown in the box.
        txtEdit.Focus()
        strFind = txtFind.Text
        ' InStr is 1-based, so lngStart + 1 begins the search at zero-based index lngStart.
        lngPos = InStr(lngStart + 1, UCase(txtEdit.Text), UCase(strFind))
        ' A miss selects nothing, so Replace has nothing to overwrite, and the next search starts
        ' again from the top.
        If lngPos = 0 Then
            txtEdit.SelectionLength = 0
            lngStart = 0
            Exit Sub
        End If
        ' Back to the box's zero-based positions: a hit at InStr position 5 starts the selection
        ' at index 4.
        txtEdit.SelectionStart = lngPos - 1

        lngStart = txtEdit.SelectionStart + Len(strFind)
        txtEdit.SelectionLength = Len(strFind) ' Selection of text
    End Sub

    ''' <summary>
    ''' Hide does not raise FormClosing, so no save prompt or position save happens here, and the
    ''' form keeps its text.
    ''' </summary>
    Private Sub cmdOkay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOkay.Click
        Me.Hide()
    End Sub
    Private Sub cmdReplace_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdReplace.Click
        ' Only a match that Find Next selected is replaced; after a miss nothing is selected.
        If txtEdit.SelectionLength > 0 Then txtEdit.SelectedText = txtReplace.Text : ChangesNotSaved = True

        ' Moves on to the next match. lngStart was set from the found text's length, so when the
        ' replacement is longer the next search starts inside it: replacing ab at index 10 with
        ' xyz leaves lngStart at 12, within the new xyz.
        Call cmdFindNext_Click(cmdFindNext, New EventArgs())
    End Sub

    Private Sub cmdReplaceAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdReplaceAll.Click
        Dim intAns As Integer
        intAns = MsgBox("This will replace all occurrences!" & vbCrLf & "Continue?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2)

        ' No is also the default button.
        If intAns = MsgBoxResult.No Then Exit Sub

        strLastDTxt = txtEdit.Text ' Save backup text
        ' Replace compares case-sensitively by default, so it changes only exact-case occurrences,
        ' while Find Next matches any case. An empty find text returns the text unchanged.
        txtEdit.Text = Replace(txtEdit.Text, txtFind.Text, txtReplace.Text)
        ' Marked here, as a return to the form resets the length baseline (OrgTextLen).
        ChangesNotSaved = True

    End Sub
    ''' <summary>
    ''' Runs on every activation, not only the first, so each return to the form reapplies the
    ''' mode's menus and resets OrgTextLen to the current length. The branch for EditFileMode
    ''' decides the read-only state, which line commands and panels appear, and whether the Okay
    ''' button and maximize box are offered; afterwards the lock-key panels and the line-ending
    ''' label are refreshed. Errors jump to L0, which shows and logs the message and skips the
    ''' remaining steps.
    ''' </summary>
    Private Sub frmEdit_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        ' Sets up the form for the type of edit function being done
        On Error GoTo L0

        ' Hidden first; only the Linebyline branch can show it again, for lvl or bok files.
        mnuRecomp.Visible = False
        ' View: read-only box; the Edit menu, cut, paste and the line commands are hidden.
        If EditFileMode = "View" Then
            blnCapsOn = True
            mnuFile.Visible = True
            mnuEdit.Visible = False
            mnuSearch.Visible = True
            pmnuCut.Visible = False
            pmnuCopy.Visible = True
            pmnuPaste.Visible = False
            txtEdit.ReadOnly = True
            mnuInsLine.Visible = False
            pmnuInsertLine.Visible = False
            mnuDelLine.Visible = False
            pmnuDeleteLine.Visible = False
            mnuEditLine.Visible = False
            pmnuEditLine.Visible = False
            mnuWrapText.Visible = True
            sb.Visible = True
            cmdOkay.Visible = False
            OrgTextLen = Len(txtEdit.Text)
            Me.MaximizeBox = True
        ElseIf EditFileMode = "Edit" Then
            blnCapsOn = True
            mnuFile.Visible = True
            mnuEdit.Visible = True
            mnuSearch.Visible = True
            pmnuCut.Visible = True
            pmnuCopy.Visible = True
            pmnuPaste.Visible = True
            txtEdit.ReadOnly = False
            mnuInsLine.Visible = False
            mnuDelLine.Visible = False
            mnuEditLine.Visible = False
            mnuWrapText.Visible = True
            sb.Visible = True
            cmdOkay.Visible = False
            OrgTextLen = Len(txtEdit.Text)
            Me.MaximizeBox = True

        ElseIf EditFileMode = "AllChar" Then
            ' AllChar is the one mode whose typed characters the KeyPress filter never drops;
            ' lowercase stays lowercase unless Caps Lock is on.
            blnCapsOn = False
            mnuFile.Visible = True
            mnuEdit.Visible = True
            mnuSearch.Visible = True
            pmnuCut.Visible = True
            pmnuCopy.Visible = True
            pmnuPaste.Visible = True
            txtEdit.ReadOnly = False
            mnuInsLine.Visible = False
            mnuDelLine.Visible = False
            mnuEditLine.Visible = False
            mnuWrapText.Visible = True
            sb.Visible = True
            cmdOkay.Visible = False
            OrgTextLen = Len(txtEdit.Text)
            Me.MaximizeBox = True

        ElseIf EditFileMode = "Linebyline" Then
            ' Linebyline: the Edit menu is hidden and the insert, delete and edit line commands
            ' are shown; word wrap is not offered.
            blnCapsOn = True
            mnuFile.Visible = True
            mnuEdit.Visible = False
            txtEdit.ReadOnly = False
            mnuSearch.Visible = True
            mnuInsLine.Enabled = True
            mnuDelLine.Enabled = True
            mnuEditLine.Enabled = True
            mnuInsLine.Visible = True
            pmnuInsertLine.Visible = True
            mnuDelLine.Visible = True
            pmnuDeleteLine.Visible = True
            mnuEditLine.Visible = True
            mnuWrapText.Visible = False
            sb.Visible = True
            cmdOkay.Visible = False
            OrgTextLen = Len(txtEdit.Text)
            ' Strings.Right takes the last three characters of the whole name, so both
            ' C:\a\run.lvl and a name ending in xbok qualify; no dot is required.
            If LCase(Strings.Right(EditFileName, 3)) = "lvl" Or LCase(Strings.Right(EditFileName, 3)) = "bok" Then mnuRecomp.Visible = True
            Me.MaximizeBox = True
        ElseIf EditFileMode = "PIDList" Then
            blnCapsOn = True
            mnuFile.Visible = False
            mnuEdit.Visible = False
            mnuSearch.Visible = False
            pmnuCut.Visible = True
            pmnuCopy.Visible = True
            pmnuPaste.Visible = True
            txtEdit.ReadOnly = False
            mnuInsLine.Visible = False
            mnuDelLine.Visible = False
            mnuEditLine.Visible = False
            mnuWrapText.Visible = False
            sb.Visible = False
            cmdOkay.Visible = True
            OrgTextLen = Len(txtEdit.Text)
            Me.MaximizeBox = False
        ElseIf EditFileMode = "PID" Then
            blnCapsOn = True
            mnuFile.Visible = True
            mnuEdit.Visible = False
            mnuSearch.Visible = False
            pmnuCut.Visible = False
            pmnuCopy.Visible = False
            pmnuPaste.Visible = False
            txtEdit.ReadOnly = False
            mnuInsLine.Visible = False
            mnuDelLine.Visible = False
            mnuEditLine.Visible = False
            mnuWrapText.Visible = False
            sb.Visible = False
            cmdOkay.Visible = True
            OrgTextLen = Len(txtEdit.Text)
            Me.MaximizeBox = False
        End If

        ' Without a file on disk, the designer caption stays.
        If System.IO.File.Exists(EditFileName) Then
            Me.Text = EditFileName
        End If

        ' Status panels used by this form: 0 line, 1 column, 2 Num Lock, 3 Caps Lock, 4
        ' Insert/Overwrite, 5 line-ending style.
        If Control.IsKeyLocked(Keys.NumLock) Then
            sb.Items(2).Text = "Num Lock"
            blnNumLock = True
        Else
            sb.Items(2).Text = ""
            blnNumLock = False
        End If

        ' The real Caps Lock state replaces the per-mode value set above, in every mode.
        If Control.IsKeyLocked(Keys.CapsLock) Then
            sb.Items(3).Text = "Caps Lock"
            blnCapsOn = True
        Else
            sb.Items(3).Text = ""
            blnCapsOn = False
        End If

        If blnUnix Then
            sb.Items(5).Text = "UNIX"
        Else
            sb.Items(5).Text = "DOS"
        End If

        ' Each activation sets the box font back to frmMain's font.
        txtEdit.Font = frmMain.Font

        Exit Sub

' Shows and logs the error; the steps after the failing one are skipped.
L0:
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, "", Me.Name, "frmEdit.Activated")
    End Sub

    ''' <summary>
    ''' Form-level keys: Escape goes through the close command and its save prompt, F1 opens a help
    ''' file chosen by the application title, and F3 opens the search panel. The box's own KeyUp
    ''' handler also reacts to Escape and F3.
    ''' </summary>
    Private Sub frmEdit_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode
            Case Keys.Escape
                Call mnuCloseEditor_Click(mnuCloseEditor, New System.EventArgs())
            Case Keys.F1
                Select Case My.Application.Info.Title
                    Case "WinDesc"
                        System.Windows.Forms.Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Windesc.chm", HelpNavigator.Topic, "About.htm")
                    Case "Translev"
                        ' For Translev the topic follows the last three characters of
                        ' EditFileName, and any other ending opens the welcome page. Titles not
                        ' listed open no help.
                        Select Case LCase(Strings.Right(EditFileName, 3))
                            Case "abs"
                                System.Windows.Forms.Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Translev.chm", HelpNavigator.Topic, "Abstracts.htm#viewing_the_abstract_file")
                            Case "lvl"
                                System.Windows.Forms.Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Translev.chm", HelpNavigator.Topic, "LvlFile.htm#editing_lvl_files")
                            Case "hgz"
                                System.Windows.Forms.Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Translev.chm", HelpNavigator.Topic, "VertObs.htm#editing_the_bluebook_file")
                            Case Else
                                System.Windows.Forms.Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Translev.chm", HelpNavigator.Topic, "welcome.htm")
                        End Select
                    Case "DSWorld"
                        System.Windows.Forms.Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\DSWorld.chm", HelpNavigator.Topic, "About.htm")
                End Select
            Case Keys.F3
                Call mnuFind_Click(mnuFind, New EventArgs())
        End Select


    End Sub

    ''' <summary>
    ''' Filters typed characters by ASCII code. Codes 0 and 8, space, Enter, * - . /, digits and
    ''' capitals pass; lowercase letters are uppercased in Edit, Linebyline, PID and PIDList and
    ''' whenever blnCapsOn is set. Anything else beeps and is dropped, except in AllChar mode.
    ''' </summary>
    Private Sub frmEdit_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MyBase.KeyPress
        Dim KeyAscii As Integer = Asc(e.KeyChar)

        Select Case KeyAscii
            Case 0, 8, 32
                ' Pass backspace and space
            Case 13, 42, 45, 46, 47
                ' Pass-thru return and special keys: *, -, ., /
            Case 48 To 57
                ' Pass-thru numeric chars
            Case 65 To 90
                ' Pass-thru uppercase letters
            Case 97 To 122
                ' Alphabetics lowercase
                If blnCapsOn Or EditFileMode = "PIDList" Or EditFileMode = "Edit" Or EditFileMode = "PID" Or EditFileMode = "Linebyline" Then
                    ' Subtracting 32 maps a lowercase code to its capital: a (97) becomes A (65).
                    KeyAscii = KeyAscii - 32
                End If
            Case Else
                ' In AllChar the code is left as typed, so punctuation and other characters reach
                ' the box.
                If EditFileMode <> "AllChar" Then
                    Beep()
                    KeyAscii = 0
                End If
        End Select
        ' The possibly changed character replaces the typed one; code 0 also marks the key
        ' handled, so nothing is inserted.
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Flips the stored lock flags on each Num Lock or Caps Lock release instead of reading the key
    ''' state, so the panels match the keys only if Activated read the true state first.
    ''' </summary>
    Private Sub frmEdit_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyUp
        Dim KeyCode As Integer = e.KeyCode

        Select Case KeyCode
            Case Keys.NumLock
                If blnNumLock Then
                    blnNumLock = False
                    sb.Items(2).Text = ""
                Else
                    blnNumLock = True
                    sb.Items(2).Text = "Num Lock"
                End If
            Case Keys.CapsLock
                If blnCapsOn Then
                    blnCapsOn = False
                    sb.Items(3).Text = ""
                Else
                    blnCapsOn = True
                    sb.Items(3).Text = "Caps Lock"
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Remembers the caption, starts with Paste disabled until a copy or cut enables it, restores
    ''' the saved location and size, and starts in Insert mode.
    ''' </summary>
    Private Sub frmEdit_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load


        On Error Resume Next
        OldCaption = Me.Text

        mnuPaste.Enabled = False

        LoadFormLocationSize(Me)

        sb.Items(4).Text = "Insert"
        blnInsert = True

        ' Activated runs after Load and hides mnuRecomp again unless the Linebyline branch shows
        ' it, so this setting holds only until then.
        If My.Application.Info.Title = "Translev" Then
            mnuRecomp.Visible = True
        End If


    End Sub

    ''' <summary>
    ''' Runs for any close, including Me.Close in the menu commands. Only Edit and Linebyline ask
    ''' about saving; other modes close without a prompt.
    ''' </summary>
    Private Sub frmEdit_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        Dim intAns As Integer
        Dim blnCancel As Boolean = False

        If EditFileMode <> "PIDList" Then
            SaveFormLocationSize(Me)
        End If

        ' The length check catches edits that were not flagged, but not ones that keep the length,
        ' such as replacing one character with another.
        If Len(txtEdit.Text) <> OrgTextLen Then ChangesNotSaved = True
        If ChangesNotSaved = True Then
            If EditFileMode = "Edit" Or EditFileMode = "Linebyline" Then
                intAns = MsgBox("Save Changes?", MsgBoxStyle.YesNoCancel, My.Application.Info.Title)
                If intAns = MsgBoxResult.Cancel Then
                    blnCancel = True
                ElseIf intAns = MsgBoxResult.Yes Then
                    Call mnuSaveFile_Click(mnuSaveFile, New System.EventArgs())
                    ' A cancelled or failed save leaves ChangesNotSaved set and keeps the form open.
                    blnCancel = ChangesNotSaved
                End If
            End If
        End If
        e.Cancel = blnCancel

    End Sub

    ''' <summary>
    ''' Keeps the form at least 260 tall and sizes the box to fill the client area. It leaves room
    ''' for the status bar and the menu height, and also for the search panel's height when the
    ''' panel is open. The panel is pinned a fixed 129 units above the bottom edge, as in
    ''' mnuFind_Click.
    ''' </summary>
    Private Sub frmEdit_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        On Error Resume Next
        If Me.Height < 260 Then Me.Height = 260
        With txtEdit
            ' At 21 or less the heights are left as they are.
            If Me.ClientRectangle.Height > 21 Then
                If fraSearchNReplace.Visible Then
                    .Height = Me.ClientRectangle.Height - (sb.Height + MainMenu1.Height + fraSearchNReplace.Height)
                    fraSearchNReplace.Top = Me.ClientRectangle.Height - 129
                Else
                    .Height = Me.ClientRectangle.Height - (sb.Height + MainMenu1.Height)
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Clears the global activity flag matching the instance's Name; a name other than the four
    ''' listed clears nothing.
    ''' </summary>
    Private Sub frmEdit_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed

        Select Case Me.Name
            Case "frmErrors"
                blnErrFormActive = False
            Case "frmHisText"
                blnHistTextFormActive = False
            Case "frmDiscrep"
                blnDiscrepFormActive = False
            Case "frmWebRec"
                blnWebRecFormActive = False
        End Select

    End Sub
    ''' <summary>
    ''' Close command used by the menu and by Escape. It flags a length change against OrgTextLen,
    ''' then asks about saving in any mode except View. Cancel keeps the form; Yes saves and keeps
    ''' the form when the save did not finish; No discards.
    ''' </summary>
    Public Sub mnuCloseEditor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCloseEditor.Click
        ' close this form
        Dim intAns As Integer

        If Len(txtEdit.Text) <> OrgTextLen Then ChangesNotSaved = True
        If ChangesNotSaved And EditFileMode <> "View" Then
            intAns = MsgBox("Save Changes?", MsgBoxStyle.YesNoCancel, My.Application.Info.Title)
            If intAns = MsgBoxResult.Cancel Then

                Exit Sub
            ElseIf intAns = MsgBoxResult.Yes Then

                Call mnuSaveFile_Click(mnuSaveFile, New System.EventArgs())
                ' A cancelled or failed save leaves ChangesNotSaved set: the editor stays open.
                If ChangesNotSaved Then Exit Sub
            End If
        End If
        ' Cleared before Close, so the FormClosing handler asks again only if its own length check
        ' finds a difference.
        ChangesNotSaved = False
        Me.Close()
    End Sub
    Public Sub mnuCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCopy.Click, CopyToolStripMenuItem.Click
        ' Clipboard.SetText rejects an empty string, so with no selection nothing is done and the
        ' clipboard keeps what it held.
        If txtEdit.SelectedText = "" Then Exit Sub
        My.Computer.Clipboard.Clear()
        My.Computer.Clipboard.SetText(txtEdit.SelectedText)
        ' After a copy, Cut and Copy stay disabled and Paste enabled until a paste switches them
        ' back.
        mnuCut.Enabled = False
        mnuCopy.Enabled = False
        mnuPaste.Enabled = True
    End Sub

    Public Sub mnuCut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCut.Click, CutToolStripMenuItem.Click
        Dim lngOldStart As Integer

        ' As in Copy, no selection leaves the clipboard and the text as they were.
        If txtEdit.SelectedText = "" Then Exit Sub
        My.Computer.Clipboard.Clear()
        strLastDTxt = txtEdit.Text ' Save backup text 
        ' The start is kept so the caret can be put back at the place of the cut.
        lngOldStart = txtEdit.SelectionStart
        My.Computer.Clipboard.SetText(txtEdit.SelectedText)
        ' Removes the selected text from the box once it is on the clipboard.
        txtEdit.SelectedText = ""
        ChangesNotSaved = True
        txtEdit.SelectionStart = lngOldStart
        mnuCut.Enabled = False
        mnuCopy.Enabled = False
        mnuPaste.Enabled = True

    End Sub
    ''' <summary>
    ''' Deletes the current selection, which in Linebyline mode a click sets to the whole clicked
    ''' line, and puts it on the clipboard with CR LF pairs removed. lvl files are renumbered
    ''' through frmMain.Renumlines after the removal.
    ''' </summary>
    Public Sub mnuDelLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDelLine.Click
        Dim intSelStart As Integer
        Dim strTemp As String = ""
        ' The backup is taken before the empty-selection check, so even a refused delete replaces
        ' it.
        strLastDTxt = txtEdit.Text ' Save backup text
        strTemp = txtEdit.SelectedText

        If strTemp = "" Then
            MsgBox("No data selected!")
            Exit Sub ' no data selected
        End If
        strTemp = Replace(strTemp, vbCrLf, "")   'Unselect cr-lf

        My.Computer.Clipboard.SetText(strTemp)  ' Put on clipboard
        intSelStart = txtEdit.SelectionStart
        txtEdit.SelectedText = ""
        ChangesNotSaved = True

        If LCase(Strings.Right(EditFileName, 3)) = "lvl" Then  'Renumber lvl files
            frmMain.Renumlines()
        End If
        ' The caret is restored only when that offset still lies inside the text; after a delete
        ' at the end, the box keeps its own caret.
        If intSelStart < Len(txtEdit.Text) Then     ' Set position in text
            txtEdit.SelectionStart = intSelStart
        End If

    End Sub
    ''' <summary>
    ''' Shows the current line in panel 0 and passes a file extension to frmMain.SetupEditor. Stored
    ''' names that begin with bfile, or end in .final or .86, are passed as .bfl; others pass their
    ''' own extension, which is empty for a name without one.
    ''' </summary>
    Public Sub mnuEditLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditLine.Click
        Dim strFileExt As String = ""
        On Error Resume Next
        ' GetExtension keeps the dot, so run.86 gives .86.
        strFileExt = System.IO.Path.GetExtension(EditFileName)
        sb.Items(0).Text = "Line  " & GetCurrentLine().ToString

        ' Decide whether to add "extensions" to the edit file:   advanced .BFL extensions
        If Strings.Left(LCase(EditFileName), 5) = "bfile" Then
            strFileExt = ".bfl"
        Else
            If LCase(strFileExt) = ".final" Then
                strFileExt = ".bfl"
            Else
                If LCase(strFileExt) = ".86" Then
                    strFileExt = ".bfl"
                End If
            End If
        End If
        frmMain.SetupEditor(strFileExt)

    End Sub
    ''' <summary>
    ''' Prints the selection, or the whole text when nothing is selected, by writing it to PFile.tmp
    ''' in the application data folder and passing that file to PrintFile. Each print overwrites the
    ''' same file.
    ''' </summary>
    Public Sub mnuFilePrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFilePrint.Click
        Dim intFileNo As Integer
        Dim strData As String = ""

        On Error GoTo errHandler

        If txtEdit.SelectionLength > 0 Then
            strData = txtEdit.SelectedText
        Else
            strData = txtEdit.Text
        End If
        ' Text with LF but no CR gets CR LF breaks, so a LF b is written as a CR LF b.
        If InStr(strData, Chr(10)) > 0 And InStr(strData, Chr(13)) = 0 Then
            strData = Replace(strData, Chr(10), vbCrLf)
        End If

        intFileNo = FreeFile()
        FileOpen(intFileNo, gblAppDataFolder & "PFile.tmp", OpenMode.Output)
        Print(intFileNo, strData)
        FileClose(intFileNo)
        PrintFile(gblAppDataFolder & "PFile.tmp", "")

        Exit Sub

errHandler:
        ' FileClose with no argument closes every file opened through FileOpen, including one left
        ' open by the error.
        FileClose()
        MsgBox(Err.Description, , "Print File From Edit Form")
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuFiliePrint.Click")

    End Sub
    Public Sub mnuFind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFind.Click
        On Error Resume Next

        fraSearchNReplace.Visible = True

        If Me.ClientRectangle.Height > 167 Then
            txtEdit.Height = Me.ClientRectangle.Height - (sb.Height + MainMenu1.Height + fraSearchNReplace.Height)
            fraSearchNReplace.Top = Me.ClientRectangle.Height - 129
        End If
    End Sub

    Public Sub mnuInsLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuInsLine.Click
        frmMain.InsertLine()
    End Sub
    Public Sub mnuPaste_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPaste.Click, PasteToolStripMenuItem.Click

        strLastDTxt = txtEdit.Text ' Save backup text
        txtEdit.SelectedText = My.Computer.Clipboard.GetText
        ' Marked here, as a return to the form resets the length baseline (OrgTextLen).
        ChangesNotSaved = True
        mnuCut.Enabled = True
        mnuCopy.Enabled = True
        mnuPaste.Enabled = False
    End Sub
    ''' <summary>
    ''' Same output path as mnuFilePrint_Click, but only for a selection and with no line-break
    ''' conversion; with nothing selected it does nothing.
    ''' </summary>
    Public Sub mnuPrintSelText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPrintSelText.Click
        Dim intFileNo As Integer
        Dim strData As String = ""

        On Error GoTo errHandler

        If txtEdit.SelectionLength > 0 Then
            strData = txtEdit.SelectedText
        Else
            Exit Sub
        End If

        intFileNo = FreeFile()
        FileOpen(intFileNo, gblAppDataFolder & "PFile.tmp", OpenMode.Output)
        Print(intFileNo, strData)
        FileClose(intFileNo)
        PrintFile(gblAppDataFolder & "PFile.tmp", "")

        Exit Sub

errHandler:
        FileClose()
        MsgBox(Err.Description, , "Print Selected Text")
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuPrintSelText.Click")

    End Sub
    ''' <summary>
    ''' Recomputes fixed-column level records line by line. B lines reset the running sums, O lines
    ''' shift the running height difference TempLT1, S lines add their readings and are renumbered,
    ''' and E lines are rebuilt from the sums; other lines are only padded or trimmed. All positions
    ''' below are 1-based columns as Mid reads them.
    ''' </summary>
    Public Sub mnuRecomp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRecomp.Click
        ' Recompute write data
        Dim strLines() As String
        Dim lngLine As Integer
        Dim intCount As Integer
        Dim dblFrontRdg2 As Double
        Dim TempLT1 As Double
        Dim TempLT2 As Double
        Dim dblBz As Double
        Dim dblBackDzSum As Double
        Dim dblDzTotal As Double
        Dim dblDzDiff As Double
        Dim dblPZSum As Double
        Dim strSaveLine As String = ""

        Dim dblFrontRdg As Double
        Dim dblBackRdg2 As Double
        Dim dblFrontDzSum As Double
        Dim dblPZ As Double
        Dim dblmB As Double
        Dim dblBackRdg As Double

        Dim dblBfFSum As Double
        Dim dblFbSum As Double
        Dim dblPZAvg As Double
        Dim dblmBAvg As Double

        On Error GoTo errHandler

        ' Split on LF alone; the edited array is joined with LF at the end.
        strLines = Split(txtEdit.Text, Chr(10)) ' Split by lines

        For lngLine = LBound(strLines) To UBound(strLines)

            ' Every line ends up 92 columns or longer. Shorter ones are padded with spaces, so a
            ' 60-character line gains 32 trailing spaces; longer ones are cut to 92 unless they
            ' start with P.
            If Len(strLines(lngLine)) < 92 Then
                strLines(lngLine) = strLines(lngLine) & Space(92 - Len(strLines(lngLine)))  ' Pad line
            Else
                If Strings.Left(strLines(lngLine), 1) <> "P" Then    ' Trim line to 92 columns
                    strLines(lngLine) = Strings.Left(strLines(lngLine), 92)
                End If
            End If

            'Do each type of line:
            Select Case Strings.Left(strLines(lngLine), 1)
                ' Start of a block: the sums and the count restart, so each E line reports only
                ' the S lines since the last B.
                Case "B"
                    intCount = 0
                    dblDzDiff = 0
                    dblFrontDzSum = 0
                    dblBackDzSum = 0
                    dblPZSum = 0
                    dblBz = 0
                    TempLT1 = 0
                    dblFbSum = 0
                    dblBfFSum = 0
                    TempLT2 = 0
                    dblBackRdg = 0
                    dblBackRdg2 = 0

                ' O lines: the value in columns 8-15 is subtracted from TempLT1 when column 25 is
                ' A and added when it is B. The value in 32-39 works the other way: added for A in
                ' column 49, subtracted for B. A zero or blank value, or another letter, changes
                ' nothing; 1.25 in 8-15 with A in 25 lowers TempLT1 by 1.25.
                Case "O"
                    ' Observation header record
                    If Val(Mid(strLines(lngLine), 8, 8)) <> 0 Then
                        If Mid(strLines(lngLine), 25, 1) = "A" Then
                            ' Recompute accumulated height difference based on orientation of roadbond
                            TempLT1 = TempLT1 - Val(Mid(strLines(lngLine), 8, 8))
                        ElseIf Mid(strLines(lngLine), 25, 1) = "B" Then
                            TempLT1 = TempLT1 + Val(Mid(strLines(lngLine), 8, 8))
                        End If
                    End If
                    If Val(Mid(strLines(lngLine), 32, 8)) <> 0 Then
                        If Mid(strLines(lngLine), 49, 1) = "A" Then
                            TempLT1 = TempLT1 + Val(Mid(strLines(lngLine), 32, 8))
                        ElseIf Mid(strLines(lngLine), 49, 1) = "B" Then
                            TempLT1 = TempLT1 - Val(Mid(strLines(lngLine), 32, 8))
                        End If
                    End If

                ' S lines: front reading in 5-12, front dz in 22-26, back reading in 27-34, back
                ' dz in 44-48, PZ in 50-54 and mB in 56-60. The dz, PZ and mB values are summed,
                ' and this line's PZ and mB are also kept for the E test.
                Case "S"
                    intCount = intCount + 1
                    dblFrontRdg = Val(Mid(strLines(lngLine), 5, 8)) ' front rod reading
                    dblFrontDzSum = dblFrontDzSum + Val(Mid(strLines(lngLine), 22, 5))   'front dz
                    dblBackRdg = Val(Mid(strLines(lngLine), 27, 8)) ' Back Rod rdg
                    dblBackDzSum = dblBackDzSum + Val(Mid(strLines(lngLine), 44, 5))
                    dblPZ = Val(Mid(strLines(lngLine), 50, 5))
                    dblPZSum = dblPZSum + dblPZ
                    dblmB = Val(Mid(strLines(lngLine), 56, 5))
                    dblBz = dblBz + dblmB

                    ' Columns 2-4 are replaced by the running count formatted through
                    ' modCalcs.Fmt, and the rest from column 5 is kept; the checks below read this
                    ' rebuilt line.
                    strLines(lngLine) = "S" & modCalcs.Fmt(intCount, "##0") & Mid(strLines(lngLine), 5)
                    ' A second reading pair is present when columns 79 and 87 both hold a decimal
                    ' point; its values are read from 78-84 and 86-92.
                    If Mid(strLines(lngLine), 79, 1) = "." And Mid(strLines(lngLine), 87, 1) = "." Then
                        ' A line without the second pair sets both to 0, so the sums below add
                        ' nothing for it.
                        dblFrontRdg2 = Val(Mid(strLines(lngLine), 78, 7))
                        dblBackRdg2 = Val(Mid(strLines(lngLine), 86, 7))

                        ' With both pairs, the mean of the two differences is added: front 1.5,
                        ' back 1.2, front2 1.6 and back2 1.3 give (0.3 + 0.3) / 2 = 0.3.
                        TempLT1 = TempLT1 + (dblFrontRdg - dblBackRdg + dblFrontRdg2 - dblBackRdg2) / 2
                    Else
                        TempLT1 = TempLT1 + dblFrontRdg - dblBackRdg
                        dblFrontRdg2 = 0 : dblBackRdg2 = 0
                    End If

                    ' The pair order alternates by line. On odd counts the first pair goes to
                    ' dblFbSum and the second to dblBfFSum; on even counts it is the other way
                    ' round.
                    If intCount Mod 2 = 1 Then
                        dblFbSum = dblFbSum + dblFrontRdg - dblBackRdg
                        dblBfFSum = dblBfFSum + dblFrontRdg2 - dblBackRdg2
                    Else
                        dblFbSum = dblFbSum + dblFrontRdg2 - dblBackRdg2
                        dblBfFSum = dblBfFSum + dblFrontRdg - dblBackRdg
                    End If

                    ' TempLT2 sums the first-pair differences only, whatever the line's parity.
                    TempLT2 = TempLT2 + dblFrontRdg - dblBackRdg

                ' E lines: the dz difference and total come from the summed dz values, and the PZ
                ' and mB averages divide their sums by the S count. With no S line since the last
                ' B, the count is 0 and these Double divisions give NaN or infinity instead of an
                ' error.
                Case "E"
                    'Station Record 
                    dblDzDiff = dblFrontDzSum - dblBackDzSum
                    dblDzTotal = dblFrontDzSum + dblBackDzSum
                    dblPZAvg = dblPZSum / intCount
                    dblmBAvg = dblBz / intCount
                    strSaveLine = strLines(lngLine)

                    ' The rebuilt line keeps columns 1-48, then the count, dz difference, dz total
                    ' and TempLT1, separated by spaces.
                    strLines(lngLine) = Strings.Left(strSaveLine, 48) & modCalcs.Fmt(intCount, "##0") & " " & modCalcs.Fmt(dblDzDiff, "##0.0") & " " & modCalcs.Fmt(dblDzTotal, "###0.0") & " " & modCalcs.Fmt(TempLT1, "###0.00000") & " "

                    ' Whether averages are written depends on the PZ and mB of the last S line
                    ' read, not on the sums. With averages, the old text from column 89 follows;
                    ' otherwise the old text from column 77.
                    If dblPZ <> 0 Or dblmB <> 0 Then
                        strLines(lngLine) = strLines(lngLine) & modCalcs.Fmt(dblPZAvg, "##0.0") & " " & modCalcs.Fmt(dblmBAvg, "##0.0") & " " & Mid(strSaveLine, 89)
                    Else
                        strLines(lngLine) = strLines(lngLine) & Mid(strSaveLine, 77)
                    End If

                    ' For bok files, when the last S line's second back reading is positive, an N
                    ' line with the two alternating sums and TempLT2 is appended after the E line
                    ' inside the same array item, so the join adds it as a new line.
                    If LCase(Strings.Right(EditFileName, 3)) = "bok" And dblBackRdg2 > 0 Then
                        strLines(lngLine) = strLines(lngLine) & Chr(10) & "N BF = " & dblFbSum.ToString("###0.00000")
                        strLines(lngLine) = strLines(lngLine) & "  FB = " & dblBfFSum.ToString("###0.00000")
                        strLines(lngLine) = strLines(lngLine) & "  aFB = " & TempLT2.ToString("###0.00000")
                    End If

            End Select

        Next lngLine

        txtEdit.Text = Join(strLines, Chr(10))
        ' Marked changed directly, since the recomputed text may keep its length.
        ChangesNotSaved = True

        Exit Sub

errHandler:
        FileClose()
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuRecomp.Click")
    End Sub
    ''' <summary>
    ''' Saves, then closes. FormClosing prompts again only if the save left ChangesNotSaved set, for
    ''' example after a cancelled file dialog, and only in Edit or Linebyline mode.
    ''' </summary>
    Public Sub mnuSaveAndExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSaveAndExit.Click
        Call mnuSaveFile_Click(mnuSaveFile, New System.EventArgs())
        Me.Close()
    End Sub

    ''' <summary>
    ''' Asks for a new path, converts line breaks according to blnUnix and writes through STF. The
    ''' chosen path becomes EditFileName, so later saves go there. The last folder is read from and
    ''' written to the application's settings under LastDesDirectory.
    ''' </summary>
    Public Sub mnuSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSaveAs.Click
        Dim strText As String = ""
        Dim strErrMsg As String = ""
        Dim DR As DialogResult
        Dim strLastDir As String = ""

        On Error GoTo errHandler
        strLastDir = GetSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", "")
        With SFD1
            .Title = "Save File As..."
            If Directory.Exists(strLastDir) Then
                .InitialDirectory = strLastDir
            Else
                .InitialDirectory = "c:\"
            End If
            ' Text containing Retrieval Date, in that exact case, is offered only as .dat.
            If InStr(1, txtEdit.Text, "Retrieval Date") > 0 Then
                .DefaultExt = "dat" : .Filter = "dat (*.dat)|*.dat"
            Else
                .DefaultExt = "txt" : .Filter = "txt (*.txt)|*.txt|all files (*.*)|*.*"
            End If

            DR = .ShowDialog()
            If DR = System.Windows.Forms.DialogResult.OK Then
                EditFileName = .FileName
            Else
                Exit Sub
            End If
        End With

        strText = txtEdit.Text
        ' UNIX drops every CR. DOS turns LF into CR LF only when the text has no CR at all, so
        ' text that already has some CR is written as it is.
        If blnUnix Then
            strText = Replace(strText, Chr(13), "")
        Else
            If Not InStr(strText, Chr(13)) > 0 Then
                strText = Replace(strText, Chr(10), vbCrLf)
            End If
        End If

        Dim strSaveFile As String = SFD1.FileName
        STF(strSaveFile, strText, strErrMsg)
        ' STF reports failure by returning a nonempty strErrMsg. The last folder is remembered only
        ' on success.
        If strErrMsg <> "" Then
            FileClose()
            MsgBox(Err.Description & vbCrLf & strErrMsg, MsgBoxStyle.Exclamation, "File Save As")
            SaveErrorInfo(Err.Description, strErrMsg, Me.Name, "mnuSaveAs.Click")

        Else
            ' Stored with a trailing backslash, as a folder path.
            strLastDir = System.IO.Path.GetDirectoryName(SFD1.FileName) & "\"
            SaveSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", strLastDir)
        End If

        Exit Sub

errHandler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & strErrMsg, MsgBoxStyle.Exclamation, "File Save As")
        SaveErrorInfo(Err.Description, strErrMsg, Me.Name, "mnuSaveAs.Click")
    End Sub


    ''' <summary>
    ''' Writes the box to EditFileName, first asking for a path when there is none. The outcome is
    ''' signalled through ChangesNotSaved: cleared after writing or on empty text, left as it was
    ''' when the dialog is cancelled or an error occurs. The close and exit paths read it after
    ''' calling this.
    ''' </summary>
    Public Sub mnuSaveFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSaveFile.Click
        Dim strFile As String = ""
        Dim FileNo As Integer
        Dim strLastDir As String = ""
        Dim strTempOut As String = ""

        On Error GoTo errHandler

        strLastDir = GetSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", "")

        ' A name containing CR LF is handled like a missing name.
        If InStr(1, EditFileName, vbCrLf) > 0 Or EditFileName = "" Then
            With SFD1
                If Directory.Exists(strLastDir) Then
                    .InitialDirectory = strLastDir
                Else
                    .InitialDirectory = "c:\"
                End If
                .Filter = "All Files (*.*)|*.*"
                .Title = "Save File As..."
                .DefaultExt = "txt"
                Dim DR As DialogResult = SFD1.ShowDialog()
                If DR = System.Windows.Forms.DialogResult.OK Then
                    EditFileName = SFD1.FileName
                Else
                    Exit Sub
                End If
            End With
        End If

        ' An existing file is sent to the Recycle Bin before the new one is written.
        If File.Exists(EditFileName) Then
            My.Computer.FileSystem.DeleteFile(EditFileName, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
        End If

        If txtEdit.Text <> "" Then
            FileNo = FreeFile()
            FileOpen(FileNo, EditFileName, OpenMode.Output)
            ' UNIX output turns CR LF into LF. DOS output removes every CR and then turns each LF
            ' into CR LF, so mixed breaks become uniform: a CR LF b LF c is written as a CR LF b
            ' CR LF c.
            If blnUnix Then
                Print(FileNo, Replace(txtEdit.Text, vbCrLf, Chr(10)))
            Else
                strTempOut = txtEdit.Text
                strTempOut = Replace(strTempOut, Chr(13), "")
                strTempOut = Replace(strTempOut, Chr(10), vbCrLf)
                Print(FileNo, strTempOut)
            End If
            FileClose(FileNo)

            frmMain.UpdateFiles()
            Me.Text = "File Editor     Changes Saved!"

            ' New baseline for the length check at close.
            OrgTextLen = Len(txtEdit.Text)

        Else
            MsgBox("No data to save!")
        End If

        ChangesNotSaved = False
        Exit Sub

errHandler:
        ' Only a message is shown; ChangesNotSaved keeps its value, so callers treat the save as
        ' not done.
        MsgBox(Err.Description & vbCrLf & strFile, MsgBoxStyle.OkOnly, "Save File")

    End Sub

    ''' <summary>
    ''' Lets the user pick a font through frmMain's font dialog and applies it to this box only.
    ''' </summary>
    Public Sub mnuToolsFont_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsFont.Click
        On Error GoTo errHandler
        Dim DR As DialogResult

        DR = frmMain.FtD1.ShowDialog
        If DR = System.Windows.Forms.DialogResult.OK Then
            txtEdit.Font = frmMain.FtD1.Font
        End If
        Exit Sub

errHandler:
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuToolsFont.Click")
    End Sub
    ''' <summary>
    ''' Sorts the lines by a user-chosen column through SortStringList. Val turns non-numeric input
    ''' into 0, and 0 or a negative number does nothing. A number too large for a Short raises an
    ''' overflow, which the handler reports and logs.
    ''' </summary>
    Public Sub mnuToolsSort_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsSort.Click
        Dim arrData() As String
        Dim intColNum As Short
        Dim strTempOut As String = ""

        On Error GoTo errHandler

        intColNum = Val(InputBox("Enter sort column:", "Sort report", "1", -1, -1))

        If intColNum > 0 Then
            ' Split on LF and joined back with LF after SortStringList.
            arrData = Split(txtEdit.Text, Chr(10)) 'Convert string into a string array.
            SortStringList(arrData, intColNum)
            txtEdit.Text = Join(arrData, Chr(10))  'Convert from array to string.
            ' A sort keeps the length, so the close check would not see it.
            ChangesNotSaved = True
        End If

        Exit Sub

errHandler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & strTempOut)
        SaveErrorInfo(Err.Description, strTempOut, Me.Name, "mnuToolsSort.Click")
    End Sub
    ''' <summary>
    ''' Undoes one step and clears the undo buffer, so no further Undo is possible until the text
    ''' changes; TextChanged then re-enables the menu item.
    ''' </summary>
    Public Sub mnuUndo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuUndo.Click
        'undo last text change
        On Error Resume Next

        If txtEdit.CanUndo() Then
            txtEdit.Undo() 'Undo the last action.
            txtEdit.ClearUndo()  'Clear redo buffers.
            mnuUndo.Enabled = False
            mnuRedo.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Context-menu items forward to the main-menu handlers, passing the main-menu item as sender.
    ''' </summary>
    Public Sub pmnuCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pmnuCopy.Click
        Call mnuCopy_Click(mnuCopy, New System.EventArgs())
    End Sub
    Public Sub pmnuCut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pmnuCut.Click
        Call mnuCut_Click(mnuCut, New System.EventArgs())
    End Sub
    Public Sub pmnuDeleteLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pmnuDeleteLine.Click
        Call mnuDelLine_Click(mnuDelLine, New System.EventArgs())
    End Sub

    Public Sub pmnuEditLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pmnuEditLine.Click
        Call mnuEditLine_Click(mnuEditLine, New System.EventArgs())
    End Sub

    Public Sub pmnuInsertLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pmnuInsertLine.Click
        Call mnuInsLine_Click(mnuInsLine, New System.EventArgs())
    End Sub
    Public Sub pmnuPaste_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pmnuPaste.Click
        Call mnuPaste_Click(mnuPaste, New System.EventArgs())
    End Sub
    ''' <summary>
    ''' Behaviour follows the mode. Linebyline selects the whole clicked line, and PID hands back
    ''' the first six characters of the clicked line and hides the form. Every other mode updates
    ''' the line and column panels and moves the Find Next start to the caret. A click at offset 0
    ''' does nothing in the two line modes.
    ''' </summary>
    Private Sub txtEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles txtEdit.Click
        Dim intCol As Integer
        Dim intSelStart As Integer
        Dim intLin As Integer
        Dim intNLPos As Integer
        Dim intNLPos1 As Integer
        Dim intLength As Integer
        Dim strData As String = ""
        Dim strSearchFor As String = ""

        On Error Resume Next

        If EditFileMode = "Linebyline" Then

            intSelStart = txtEdit.SelectionStart
            If intSelStart > 0 Then

                ' intSelStart is the caret's zero-based offset, used here as a 1-based position,
                ' so both searches begin at the character just before the caret. intNLPos1 is then
                ' the zero-based start of the line and intNLPos one past its ending LF. For text
                ' ab LF cd LF ef with the caret at 4, the next LF is at 6 and the previous at 3,
                ' so the selection starts at index 3 with length 3: cd and its LF.
                intNLPos = InStr(intSelStart, txtEdit.Text, Chr(10)) ' Find previous/Next Carriage Return or Linefeed
                intNLPos1 = InStrRev(txtEdit.Text, Chr(10), intSelStart) 'Don't use any end, or problem on first line

                ' On the last line there is no following LF: in the text above, caret 7 gives a
                ' previous LF at 6 and the end at length 8, selecting ef.
                If intNLPos = 0 And intNLPos1 > 0 Then  ' Special case for end of file
                    intNLPos = Len(txtEdit.Text)
                ElseIf intNLPos < intNLPos1 Then
                    MsgBox("Text problem in this line")
                    Exit Sub
                End If

                intLength = intNLPos - intNLPos1  ' Length of the current line in chars

                txtEdit.SelectionStart = intNLPos1
                txtEdit.SelectionLength = intLength
                strData = txtEdit.SelectedText
                If Strings.Left(strData, 1) = " " Then
                    txtEdit.SelectionStart = intNLPos1 - 1 'Get "P"
                    txtEdit.SelectionLength = intLength
                End If

                mnuInsLine.Enabled = True
                mnuDelLine.Enabled = True
                mnuEditLine.Enabled = True
            End If
        ElseIf EditFileMode = "PID" Then

            ' Same line-start search as above. The six characters from the start of the line go
            ' into Me.Tag, and the form hides but stays loaded.
            intSelStart = txtEdit.SelectionStart
            If intSelStart > 0 Then

                intNLPos = InStr(intSelStart, txtEdit.Text, Chr(10)) ' Find previous/Next Carriage Return or Linefeed
                intNLPos1 = InStrRev(txtEdit.Text, Chr(10), intSelStart)
                txtEdit.SelectionStart = intNLPos1
                txtEdit.SelectionLength = 6
                strData = txtEdit.SelectedText
                If Strings.Left(strData, 1) = " " Then
                    txtEdit.SelectionStart = intNLPos1 - 1 'Get "P"
                    txtEdit.SelectionLength = 6
                End If
                Me.Tag = txtEdit.SelectedText
                Me.Hide()

            End If
        Else

            intLin = GetCurrentLine()
            intCol = GetCurrentCol()

            sb.Items(0).Text = "Line  " & Str(intLin)
            sb.Items(1).Text = "Col  " & Str(intCol)
            ' Find Next then searches from zero-based index caret + 1, so a match beginning right
            ' at the caret is passed over.
            lngStart = txtEdit.SelectionStart + 1
        End If

    End Sub
    Private Sub txtEdit_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtEdit.DoubleClick
        ' Double-click runs the line-edit command through its menu item.
        mnuEditLine.PerformClick()
    End Sub
    Private Sub txtEdit_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtEdit.KeyDown

        Select Case e.KeyCode
            Case Keys.Insert
            Case Keys.Delete
                ' The selection is removed here, where it starts, and the key is not passed on.
                If Len(txtEdit.SelectedText) > 0 Then txtEdit.SelectedText = "" : e.SuppressKeyPress = True
            Case Keys.V
        End Select

    End Sub

    ''' <summary>
    ''' Escape closes through the close command, Insert toggles the Insert/Overwrite label and F3
    ''' runs Find Next. Every other key, arrows and Shift included, sets ChangesNotSaved. The line
    ''' and column panels are refreshed after each key except Escape.
    ''' </summary>
    Private Sub txtEdit_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtEdit.KeyUp
        Dim lin As Integer
        Dim col As Integer

        If e.KeyCode = Keys.Escape Then

            mnuCloseEditor.PerformClick()

        Else
            If e.KeyCode = Keys.Insert Then

                If blnInsert = True Then
                    blnInsert = False
                    sb.Items(4).Text = "Overwrite"
                Else
                    blnInsert = True
                    sb.Items(4).Text = "Insert"
                End If

            ElseIf e.KeyCode = Keys.F3 Then
                cmdFindNext.PerformClick()
            Else
                ChangesNotSaved = True
            End If
            lin = GetCurrentLine()
            col = GetCurrentCol()
            sb.Items(0).Text = "Line  " & Str(lin)
            sb.Items(1).Text = "Col  " & Str(col)
        End If

    End Sub

    Private Sub txtEdit_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtEdit.MouseUp
        Dim intButton As Integer

        ' e.Button holds MouseButtons flags; dividing by 1048576, the Left value, gives 1 for
        ' left, 2 for right and 4 for middle, so only a right-button release opens the context
        ' menu at the pointer.
        intButton = e.Button \ 1048576

        If intButton = 2 Then
            Me.ContextMenuStrip1.Show(txtEdit, e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Sizes and places the form inside the working area of its screen. A width that fits with 20
    ''' to spare is used, plus 20 when the height will not fit, and the form is right-aligned or
    ''' centred; otherwise it spans the whole width. With blnWordWrap the width is left alone, but
    ''' the left edge is still computed from intwidth. On a 1920 x 1040 area at 0,0, width 800 and
    ''' height 600, centred both ways, give Left 560 and Top 220.
    ''' </summary>
    Public Sub SizeForm(ByVal intwidth As Integer, ByVal intHeight As Integer, ByVal blnRt As Boolean, ByVal blnCenterHeight As Boolean, Optional ByVal blnWordWrap As Boolean = False)

        Dim WA As Rectangle = Screen.FromControl(Me).WorkingArea

        If intwidth + 20 < WA.Width Then
            If intHeight > WA.Height Then intwidth = intwidth + 20
            If Not blnWordWrap Then Me.Width = intwidth
            'Set left alighnment
            If blnRt Then
                Me.Left = WA.X + WA.Width - intwidth
            ElseIf blnRt = False Then
                Me.Left = WA.X + (WA.Width - intwidth) \ 2
            End If
        Else
            Me.Width = WA.Width
            Me.Left = WA.X
        End If

        If intHeight < WA.Height Then
            Me.Height = intHeight
            If blnCenterHeight Then
                Me.Top = (WA.Height - intHeight) \ 2
            ElseIf WA.Height - intHeight > Me.Top Then
                Me.Top = WA.Height - intHeight
            End If
        Else
            Me.Height = WA.Height
            Me.Top = WA.Y
        End If
    End Sub

    ''' <summary>
    ''' Moves the caret to the start of a typed line number, counting from 1, and scrolls it into
    ''' view. A number larger than the line count does nothing. For 0 or less the loop never runs,
    ''' and the calls that then fail are passed over by On Error Resume Next, leaving the caret in
    ''' place.
    ''' </summary>
    Private Sub btnGotoLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGotoLine.Click, mnuGotoLine.Click
        On Error Resume Next

        Dim arrLines() As String = txtEdit.Lines
        Dim myLineNum As Integer = Val(InputBox("Enter line number:", "", "", -1, -1))
        Dim J As Integer
        Dim I As Integer

        If arrLines.Length < myLineNum Then
            Exit Sub
        End If

        ' J adds each line's length plus one break character, ending just past the target line's
        ' break: for lines ab, cde and f with target 2, J = 3 + 4 = 7.
        For I = 0 To myLineNum - 1
            J = J + (arrLines(I).Length + 1)
        Next

        txtEdit.Select(J - 1, 0)
        txtEdit.ScrollToCaret()
        txtEdit.SelectionStart = J - arrLines(I - 1).Length - 1
        sb.Items(0).Text = "Line  " & Str(myLineNum)

    End Sub

    ''' <summary>
    ''' Popup items forward through the PerformClick of the matching main-menu items.
    ''' </summary>
    Private Sub mnuPUEditLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPUEditLine.Click
        mnuEditLine.PerformClick()
    End Sub

    Private Sub mnuPUInsertLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPUInsertLine.Click
        mnuInsLine.PerformClick()
    End Sub

    Private Sub mnuPUDeleteLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPUDeleteLine.Click
        mnuDelLine.PerformClick()

    End Sub

    Private Sub mnuPUPrintSelText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPUPrintSelText.Click
        mnuPrintSelText.PerformClick()
    End Sub

    Private Sub mnuPUGoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPUGoto.Click
        mnuGotoLine.PerformClick()
    End Sub

    Private Sub mnuRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRedo.Click
        On Error Resume Next

        ' One redo, then Redo stays disabled until the next Undo enables it.
        If txtEdit.CanRedo Then
            txtEdit.Redo() 'Redo the last action
            mnuRedo.Enabled = False
        End If

    End Sub

    Private Sub txtEdit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEdit.TextChanged
        ' Any change, including replacements done in code, re-enables Undo.
        mnuUndo.Enabled = True
    End Sub

    Private Sub mnuSendTroubleRpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSendTroubleRpt.Click
        dlgTrouble.ShowDialog()

    End Sub

    Private Sub mnuWrapText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWrapText.Click
        ' The menu caption names the mode the next click switches to. Turning wrap on also makes
        ' the background white, and turning it off leaves the colour as it is.
        If txtEdit.WordWrap = True Then
            txtEdit.WordWrap = False
            mnuWrapText.Text = "Wrap Text"
        Else
            txtEdit.WordWrap = True
            mnuWrapText.Text = "Scroll Text"
            txtEdit.BackColor = Color.White
        End If
    End Sub

End Class
