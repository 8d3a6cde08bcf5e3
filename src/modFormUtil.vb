Option Strict On
Option Explicit On

''' <summary>
''' Window placement is kept with SaveSetting and GetSetting under the application title, with the
''' form's Name as the section. Forms with an empty Name are never saved or restored.
''' </summary>
Module modFormUtil

    '********************************************************************************
    'Purpose:	Determine what monitor the form is on.
    '
    'Inputs:	oForm: active form
    '
    'Outputs:	Number = monitor form is on
    '
    'Assumptions:
    '
    'Modification history:
    '
    '    00/00/00  XXX - Original code
    '    02/16/11  Corrected issue, if form is minimized return 1
    '              IF STATEMENT NEVER HAS A VALUE OF NULL
    '
    '********************************************************************************
    Public Function GetActiveMonitor(ByVal oForm As System.Windows.Forms.Form) As Integer
        ' An unnamed form has no settings section, so 1 is returned without reading settings or
        ' moving the form. A minimized form also gives 1.
        If oForm.Name = "" Then
            Return 1
        End If


        If oForm.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
            If gblMonitors = 4 Then

                ' Calling this moves the form. Left is overwritten with the saved Left4 value, and
                ' the monitor is judged from that saved value, not from where the form was. This
                ' function has no error trap, so a non-numeric setting makes CInt throw to the
                ' caller.
                oForm.Left = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Left4", "0"))

                ' The thresholds are running sums of working-area widths in AllScreens order,
                ' compared with a strict greater-than. With three 1920-pixel screens, Left 4000
                ' exceeds 3840 and gives 3, but Left exactly 1920 still gives 1. This branch needs
                ' at least three entries in AllScreens, or the index throws.
                If oForm.Left > System.Windows.Forms.Screen.AllScreens(0).WorkingArea.Width + System.Windows.Forms.Screen.AllScreens(1).WorkingArea.Width + System.Windows.Forms.Screen.AllScreens(2).WorkingArea.Width Then
                    Return 4
                ElseIf oForm.Left > System.Windows.Forms.Screen.AllScreens(0).WorkingArea.Width + System.Windows.Forms.Screen.AllScreens(1).WorkingArea.Width Then
                    Return 3
                ElseIf oForm.Left > System.Windows.Forms.Screen.AllScreens(0).WorkingArea.Width Then
                    Return 2
                Else
                    Return 1
                End If
            ElseIf gblMonitors = 3 Then
                oForm.Left = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Left3", "0"))
                If oForm.Left > System.Windows.Forms.Screen.AllScreens(0).WorkingArea.Width + System.Windows.Forms.Screen.AllScreens(1).WorkingArea.Width Then
                    Return 3
                ElseIf oForm.Left > System.Windows.Forms.Screen.AllScreens(0).WorkingArea.Width Then
                    Return 2
                Else
                    Return 1
                End If
            ElseIf gblMonitors = 2 Then
                oForm.Left = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Left2", "0"))
                ' The two-monitor case measures against the primary screen rather than
                ' AllScreens(0).
                If oForm.Left > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width Then
                    Return 2
                Else
                    Return 1
                End If
            Else
                Return 1
            End If
        Else
            Return 1
        End If

    End Function

    '********************************************************************************
    'Purpose:		Get the Desktop Size
    '
    'Inputs:		X - Y
    '
    'Outputs:		X = width  of desktop,
    '				Y = height of desktop
    '
    'Assumptions:
    '
    'Modification history:
    '
    '    00/00/00  XXX - Original code
    '    02/17/11  Find the largest resolution for all screens
    '              try to find the largest resolution for all screens
    '
    '              for reference
    '              if 2   screen min=1024 * 768   max=1920 * 1080
    '              if 3   screen min=3072 * 1200  max=3840 * 1080
    '              if 4   screen min=3840 * 1600  max=3840 * 1600
    '
    '              Display screen default resolution greater than 2 will
    '              take all huge black screen.
    '              Such as 1080 max  4 screens would look like 4 times
    '              larger than one screen.
    '
    '********************************************************************************
    Public Sub GetDesktopSize(ByRef X As Integer, ByRef Y As Integer, ByRef intMaxWd As Integer, ByRef intMaxHt As Integer)
        Dim i As Integer
        Dim intTempWidth As Integer
        Dim intTempHeight As Integer

        ''Max Width and Height for all screens

        X = 0
        Y = 0

        For i = 0 To System.Windows.Forms.Screen.AllScreens.Length - 1

            intTempWidth = intTempWidth + System.Windows.Forms.Screen.AllScreens(i).Bounds.Width

            ' intMaxWd and intMaxHt are not reset here and can only grow. Callers must pass 0, or
            ' a floor they want kept. X is the sum of every screen's Bounds width and Y is the
            ' tallest Bounds height, both including the taskbar. For 1920x1080 beside 1280x1024
            ' this gives X 3200, Y 1080, intMaxWd 1920 and intMaxHt 1080.
            If intMaxWd < System.Windows.Forms.Screen.AllScreens(i).Bounds.Width Then
                intMaxWd = System.Windows.Forms.Screen.AllScreens(i).Bounds.Width
            End If

            If System.Windows.Forms.Screen.AllScreens(i).Bounds.Height > intTempHeight Then
                intTempHeight = System.Windows.Forms.Screen.AllScreens(i).Bounds.Height
            End If

            If intMaxHt < System.Windows.Forms.Screen.AllScreens(i).Bounds.Height Then
                intMaxHt = System.Windows.Forms.Screen.AllScreens(i).Bounds.Height
            End If

        Next

        X = intTempWidth

        Y = intTempHeight
    End Sub

    '********************************************************************************
    'Purpose:		This subroutine sets the top, left, height and width
    '				values in the registry from the user's last session
    '
    'Inputs:		Form (current)
    '
    'Outputs:
    '
    'Assumptions:
    '
    'Modification history:
    '
    '    00/00/00  XXX - Original code
    '    02/21/11  Modify code to find location of screen.
    '              modified using monitor information stored in registry
    '    01/09/13  added check for for = Minimize
    '            - changed screen logic to reflect changes in svc version
    '    05/46/2019  Changed title bar of forms to icon of svc form.
    '********************************************************************************
    Public Sub LoadFormLocationSize(ByRef oForm As System.Windows.Forms.Form)
        Dim lngMaxWidth As Integer
        Dim lngTotalWidth As Integer
        Dim lngMaxHeight As Integer
        Dim lngTotalHeight As Integer

        ' Any failing step, such as a non-numeric saved value in CInt, is skipped and the next
        ' line runs. The form then keeps its current value for that property.
        On Error Resume Next

        ' Load the settings

        If oForm.Name = "frmMain" Then
        Else
            ' Every form except frmMain takes frmMain's icon. An unnamed form stops here, before
            ' its title or position is set, because its settings would have no section name.
            oForm.Icon = frmMain.Icon

            If oForm.Name = "" Then
                Exit Sub
            End If
        End If

        If oForm.Text = "" Then
            ' Minor is padded to two digits. Major 2, Minor 5 and gblRevision "3" give the title
            ' followed by "2.05.3".
            oForm.Text = My.Application.Info.Title & " " & My.Application.Info.Version.Major.ToString("#0") & "." & My.Application.Info.Version.Minor.ToString("00") & "." & gblRevision
        End If


        If oForm.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
            If gblMonitors = 4 Then
                ' A saved position is applied only where the form's Top or Left is still 0.
                ' frmViewIt always takes its saved position and size, and frmBrowser always takes
                ' its saved size.
                If oForm.Top = 0 Or oForm.Name = "frmViewIt" Then
                    oForm.Top = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Top4", "0"))
                End If

                If oForm.Left = 0 Or oForm.Name = "frmViewIt" Then
                    oForm.Left = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Left4", "0"))
                End If

                ' Size is restored only for forms with a maximize box, matching the save side, so
                ' other forms keep their designed size. With no saved setting the size defaults to
                ' 640 by 480.
                If oForm.MaximizeBox Then
                    If oForm.Width = 0 Or oForm.Name = "frmViewIt" Then
                        oForm.Width = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Width4", "640"))
                    End If
                    If oForm.Height = 0 Or oForm.Name = "frmViewIt" Then
                        oForm.Height = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Height4", "480"))
                    End If

                    If oForm.Width = 0 Or oForm.Name = "frmBrowser" Then
                        oForm.Width = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Width4", "640"))
                    End If

                    If oForm.Height = 0 Or oForm.Name = "frmBrowser" Then
                        oForm.Height = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Height4", "480"))
                    End If
                End If
            ElseIf gblMonitors = 3 Then
                If oForm.Top = 0 Or oForm.Name = "frmViewIt" Then
                    oForm.Top = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Top3", "0"))
                End If

                If oForm.Left = 0 Or oForm.Name = "frmViewIt" Then
                    oForm.Left = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Left3", "0"))
                End If

                If oForm.MaximizeBox Then
                    If oForm.Width = 0 Or oForm.Name = "frmViewIt" Then
                        oForm.Width = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Width3", "640"))
                    End If
                    If oForm.Height = 0 Or oForm.Name = "frmViewIt" Then
                        oForm.Height = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Height3", "480"))
                    End If

                    If oForm.Width = 0 Or oForm.Name = "frmBrowser" Then
                        oForm.Width = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Width3", "640"))
                    End If

                    If oForm.Height = 0 Or oForm.Name = "frmBrowser" Then
                        oForm.Height = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Height3", "480"))
                    End If
                End If
            ElseIf gblMonitors = 2 Then
                If oForm.Top = 0 Or oForm.Name = "frmViewIt" Then
                    oForm.Top = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Top2", "0"))
                End If

                If oForm.Left = 0 Or oForm.Name = "frmViewIt" Then
                    oForm.Left = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Left2", "0"))
                End If

                If oForm.MaximizeBox Then
                    If oForm.Width = 0 Or oForm.Name = "frmViewIt" Then
                        oForm.Width = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Width2", "640"))
                    End If
                    If oForm.Height = 0 Or oForm.Name = "frmViewIt" Then
                        oForm.Height = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Height2", "480"))
                    End If

                    If oForm.Width = 0 Or oForm.Name = "frmBrowser" Then
                        oForm.Width = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Width2", "640"))
                    End If

                    If oForm.Height = 0 Or oForm.Name = "frmBrowser" Then
                        oForm.Height = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Height2", "480"))
                    End If
                End If
            Else
                If oForm.Top = 0 Or oForm.Name = "frmViewIt" Then
                    oForm.Top = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Top", "0"))
                End If

                If oForm.Left = 0 Or oForm.Name = "frmViewIt" Then
                    oForm.Left = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Left", "0"))
                End If

                If oForm.MaximizeBox Then
                    If oForm.Width = 0 Or oForm.Name = "frmViewIt" Then
                        oForm.Width = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Width", "640"))
                    End If
                    If oForm.Height = 0 Or oForm.Name = "frmViewIt" Then
                        oForm.Height = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Height", "480"))
                    End If

                    If oForm.Width = 0 Or oForm.Name = "frmBrowser" Then
                        oForm.Width = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Width", "640"))
                    End If

                    If oForm.Height = 0 Or oForm.Name = "frmBrowser" Then
                        oForm.Height = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Height", "480"))
                    End If
                End If
            End If
        End If


        'Make sure the form top and left is not offscreen.
        GetDesktopSize(lngTotalWidth, lngTotalHeight, lngMaxWidth, lngMaxHeight)

        ' These checks run even for minimized forms, after any restore. Left is tested against the
        ' summed width of all screens, Top against the tallest screen, and size against the
        ' largest single screen. With 1920x1080 and 1280x1024 monitors, Left 3300 becomes 0 and a
        ' width of 2500 becomes 1920.
        If oForm.Left > lngTotalWidth Then oForm.Left = 0

        If oForm.Top > lngTotalHeight Then oForm.Top = 0

        If oForm.Width > lngMaxWidth Then
            oForm.Width = lngMaxWidth
        End If

        If oForm.Height > lngMaxHeight Then
            oForm.Height = lngMaxHeight
        End If

        'workstation and overflow to second monitor.
        If oForm.Top < 0 Then
            ' A negative Top is kept when the form sits right of the primary screen's working
            ' width, since another monitor may lie above the primary. On the primary screen it is
            ' pulled to 0.
            If oForm.Left < System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width Then
                'Form was put on screen 1.
                oForm.Top = 0
            End If
        End If

    End Sub

    '********************************************************************************
    'Purpose:		This subroutine stores the top, left, height and width
    '				values in the registry for the user's next session
    '
    'Inputs:		Form (current)
    '
    'Outputs:
    '
    'Assumptions:
    '
    'Modification history:
    '
    '    00/00/00  XXX - Original code
    '    02/17/11  If form is minimized it does not save the size and location.
    '    02/21/11  Modified to save location of form
    '              saving height and width corrupted x & y coordinate of screen
    '    04/05/11  The call to save the settings has a difference in verison
    '
    '********************************************************************************
    Public Sub SaveFormLocationSize(ByRef oForm As System.Windows.Forms.Form)
        ' A failed SaveSetting is skipped silently, and the remaining keys are still written.
        On Error Resume Next
        If oForm.Name = "" Then
            Exit Sub
        End If
        ' A minimized form is skipped so its minimized position and size never overwrite the saved
        ' restored values.
        If oForm.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then


            ' Key names written here must match those read in LoadFormLocationSize and
            ' GetActiveMonitor. The suffix is 4, 3 or 2 by monitor count, with no suffix for any
            ' other count.
            If gblMonitors = 4 Then
                SaveSetting(My.Application.Info.Title, oForm.Name, "Top4", oForm.Top.ToString)

                ' A negative Left is never written, so the last non-negative value stays saved.
                ' Top is saved even when negative in the multi-monitor branches, but not in the
                ' single-monitor branch.
                If Not oForm.Left < 0 Then
                    SaveSetting(My.Application.Info.Title, oForm.Name, "Left4", oForm.Left.ToString)
                End If

                If oForm.MaximizeBox Then
                    If oForm.Height > 0 Then
                        SaveSetting(My.Application.Info.Title, oForm.Name, "Height4", oForm.Height.ToString)
                    End If

                    If oForm.Width > 0 Then
                        SaveSetting(My.Application.Info.Title, oForm.Name, "Width4", oForm.Width.ToString)
                    End If
                End If
            ElseIf gblMonitors = 3 Then
                SaveSetting(My.Application.Info.Title, oForm.Name, "Top3", oForm.Top.ToString)

                If Not oForm.Left < 0 Then
                    SaveSetting(My.Application.Info.Title, oForm.Name, "Left3", oForm.Left.ToString)
                End If

                If oForm.MaximizeBox Then
                    If oForm.Height > 0 Then
                        SaveSetting(My.Application.Info.Title, oForm.Name, "Height3", oForm.Height.ToString)
                    End If

                    If oForm.Width > 0 Then
                        SaveSetting(My.Application.Info.Title, oForm.Name, "Width3", oForm.Width.ToString)
                    End If
                End If
            ElseIf gblMonitors = 2 Then
                SaveSetting(My.Application.Info.Title, oForm.Name, "Top2", oForm.Top.ToString)

                If Not oForm.Left < 0 Then
                    SaveSetting(My.Application.Info.Title, oForm.Name, "Left2", oForm.Left.ToString)
                End If

                If oForm.MaximizeBox Then
                    If oForm.Height > 0 Then
                        SaveSetting(My.Application.Info.Title, oForm.Name, "Height2", oForm.Height.ToString)
                    End If

                    If oForm.Width > 0 Then
                        SaveSetting(My.Application.Info.Title, oForm.Name, "Width2", oForm.Width.ToString)
                    End If
                End If
            Else
                If Not oForm.Top < 0 Then
                    SaveSetting(My.Application.Info.Title, oForm.Name, "Top", oForm.Top.ToString)
                End If

                If Not oForm.Left < 0 Then
                    SaveSetting(My.Application.Info.Title, oForm.Name, "Left", oForm.Left.ToString)
                End If

                If oForm.MaximizeBox Then
                    If oForm.Height > 0 Then
                        SaveSetting(My.Application.Info.Title, oForm.Name, "Height", oForm.Height.ToString)
                    End If

                    If oForm.Width > 0 Then
                        SaveSetting(My.Application.Info.Title, oForm.Name, "Width", oForm.Width.ToString)
                    End If
                End If
            End If
        End If
    End Sub

    '********************************************************************************
    'Purpose:		This subroutine initializes forms and controls.
    '				Mainly It is used after a state of something happens in the records.
    '				It resets the form for looking up for or adding records.
    '				For example, it is reset to allow a new search before a Find is done
    '				for add of a record.
    '
    'Inputs:		frm form
    '				blnChangeBackground sets background to color or not
    '				blnDisplayHidden add this code to display the screen elements that are
    '				hidden by default
    '
    'Outputs:
    '
    'Assumptions:
    '
    'Modification history:
    '
    '    09/10/02  Original code
    '    03/08/15  For loop instead of foreach
    '    04/28/15  Changed to foreach loop
    '********************************************************************************
    Public Sub ClearAform(ByRef frm As System.Windows.Forms.Form, ByVal blnChangeBackColor As Boolean, Optional ByVal blnDisplayHidden As Boolean = True)
        ' Only one level of nesting is walked. Controls inside a GroupBox or Panel are handled,
        ' but those inside a container within a container are not. Buttons and labels inside
        ' containers are not made visible. Setting Text raises TextChanged on each cleared
        ' control.
        For Each C As System.Windows.Forms.Control In frm.Controls
            If TypeOf C Is System.Windows.Forms.GroupBox Or TypeOf C Is System.Windows.Forms.Panel Then
                If blnDisplayHidden Then
                    C.Visible = True
                End If
                For Each C1 As System.Windows.Forms.Control In C.Controls
                    If TypeOf C1 Is System.Windows.Forms.TextBox Or TypeOf C1 Is System.Windows.Forms.ComboBox Or TypeOf C1 Is System.Windows.Forms.ListBox Then
                        C1.Text = ""
                        If blnChangeBackColor Then
                            C1.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483643)
                            C1.ForeColor = System.Drawing.ColorTranslator.FromOle(-2147483640)
                        End If
                        If blnDisplayHidden Then
                            C1.Visible = True
                        End If
                    End If
                Next
            ElseIf TypeOf C Is System.Windows.Forms.TextBox Or TypeOf C Is System.Windows.Forms.ComboBox Or TypeOf C Is System.Windows.Forms.ListBox Then
                C.Text = ""
                If blnChangeBackColor Then
                    C.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483643)
                    C.ForeColor = System.Drawing.ColorTranslator.FromOle(-2147483640)
                End If
                If blnDisplayHidden Then
                    C.Visible = True
                End If
            ElseIf TypeOf C Is System.Windows.Forms.Button Or TypeOf C Is System.Windows.Forms.Label Then
                If blnDisplayHidden Then
                    C.Visible = True
                End If
            End If
        Next
    End Sub

    '********************************************************************************
    'Purpose:		Determine if form is visible.
    '
    'Inputs:		strFormName
    '
    'Outputs:		Boolean
    '
    'Assumptions:
    '
    'Modification history:
    '
    '    00/00/00  XXX - Original code
    '
    '********************************************************************************
    Public Function IsFormVisible(ByVal strFormName As String) As Boolean
        Dim Frmx As System.Windows.Forms.Form
        IsFormVisible = False
        ' Only the first open form with that name decides the result. The result is False when no
        ' form with that name is open.
        For Each Frmx In My.Application.OpenForms
            If Frmx.Name = strFormName Then
                IsFormVisible = Frmx.Visible
                Exit For
            End If
        Next
    End Function

    '********************************************************************************
    'Purpose:		This subroutine closes the specified open form.
    '
    'Inputs:		specified form
    '				tag 'x'
    '
    'Outputs:
    '
    'Assumptions:
    '
    'Modification history:
    '
    '    00/00/00  XXX - Original code
    '
    '********************************************************************************
    Public Sub CloseForm(ByVal strFormName As String, ByVal strTag As String)
        Dim Frmx As System.Windows.Forms.Form

        'loop thru open frmx collection.
        For Each Frmx In My.Application.OpenForms
            ' The Exit For right after Close is needed because closing removes the form from
            ' OpenForms, which would otherwise break the enumeration. Only the first match is
            ' closed.
            If Frmx.Name = strFormName And Frmx.Tag Is strTag Then
                Frmx.Close()
                Exit For
            End If
        Next

    End Sub

    '********************************************************************************
    'Purpose:		This function returns the loaded form's location and size.
    '
    'Inputs:		strForm - delimited string name|left|top|width|height
    '				form (x)
    '
    'Outputs:
    '
    'Assumptions:
    '
    'Modification history:
    '
    '    00/00/00  XXX - Original code
    '
    '********************************************************************************
    Public Sub GetFormLocation(ByRef arrFormSizes() As String)
        Dim Frmx As System.Windows.Forms.Form
        Dim i As Int32

        ' With no open forms the array still has one element, left as Nothing.
        ReDim arrFormSizes(0)

        For Each Frmx In My.Application.OpenForms
            ReDim Preserve arrFormSizes(i)
            ' Each entry holds six fields, with Visible as True or False, for example
            ' "frmMain|0|0|800|600|True".
            arrFormSizes(i) = Frmx.Name & "|" & Frmx.Left.ToString & "|" & Frmx.Top.ToString & "|" & Frmx.Width.ToString & "|" & Frmx.Height.ToString & "|" & Frmx.Visible.ToString
            i = i + 1
        Next

    End Sub

    '********************************************************************************
    'Purpose:		This subroutine closes all forms except for the mainframe screen.
    '
    'Inputs:
    '
    'Outputs:
    '
    'Assumptions:
    '
    'Modification history:
    '
    '    00/00/00  XXX - Original code
    '
    '********************************************************************************
    Public Sub CloseAllForms()

        Dim Frmx As System.Windows.Forms.Form
        On Error Resume Next

        ' A copy of the list is walked, as each Close takes a form out of OpenForms.
        For Each Frmx In My.Application.OpenForms.Cast(Of System.Windows.Forms.Form).ToList()
            If Frmx.Name <> "frmMain" Then Frmx.Close()
        Next
    End Sub

    '********************************************************************************
    'Purpose:		This subroutine moves all open forms within the screen area.
    '
    'Inputs:
    '
    'Outputs:
    '
    'Assumptions:
    '
    'Modification history:
    '
    '    00/00/00  XXX - Original code
    '
    '********************************************************************************
    Public Sub MoveOpenForms()

        Dim Frmx As System.Windows.Forms.Form
        Dim Location As New System.Drawing.Point

        Location.X = 0 'change this to move a form within the screen
        Location.Y = 0

        For Each Frmx In My.Application.OpenForms
            ' Every open form, frmMain included, is moved to 0,0, the top-left corner of the
            ' primary screen.
            Frmx.Location = Location
        Next

        Exit Sub

    End Sub

    '********************************************************************************
    'Purpose:		Determine the number of forms with the same name.
    '
    'Inputs:		form
    '
    'Outputs:		Number of forms
    '
    'Assumptions:
    '
    'Modification history:
    '
    '    00/00/00  XXX - Original code
    '    01/19/04  Code was executing even if did not meet condition of form name matching
    '
    '********************************************************************************
    Public Function FormNumber(ByVal strFormName As String) As Int32
        Dim Frmx As System.Windows.Forms.Form

        For Each Frmx In My.Application.OpenForms
            ' This relies on the function result starting at 0, so it returns 0 when no form
            ' matches.
            If Frmx.Name = strFormName Then FormNumber = FormNumber + 1
        Next

    End Function

    '********************************************************************************
    'Purpose:		Determine if Form is loaded
    '
    'Inputs:		strFormName
    '
    'Outputs:		Boolean
    '
    'Assumptions:
    '
    'Modification history:
    '
    '    00/00/00  XXX - Original code
    '
    '********************************************************************************
    Public Function IsFormLoaded(ByVal strFormName As String) As Boolean
        Dim Frmx As System.Windows.Forms.Form

        'it is false until proven true!
        For Each Frmx In My.Application.OpenForms
            If Frmx.Name = strFormName Then IsFormLoaded = True
        Next
    End Function

    '********************************************************************************
    'Purpose:		This subroutine clears all combo boxes on a form.
    '
    'Inputs:		form (x)
    '
    'Outputs:
    '
    'Assumptions:
    '
    'Modification history:
    '
    '    00/00/00  XXX - Original code
    '
    '********************************************************************************
    Public Sub ClearDropDowns(ByRef frm As System.Windows.Forms.Form)
        For Each C As System.Windows.Forms.Control In frm.Controls
            If TypeOf C Is System.Windows.Forms.ComboBox Then
                ' Only the item list is emptied, and only one level of nesting is walked, so combo
                ' boxes in nested containers keep their items.
                CType(C, System.Windows.Forms.ComboBox).Items.Clear()
            ElseIf TypeOf C Is System.Windows.Forms.GroupBox Or TypeOf C Is System.Windows.Forms.Panel Then
                For Each CC As System.Windows.Forms.Control In C.Controls
                    If TypeOf CC Is System.Windows.Forms.ComboBox Then
                        CType(CC, System.Windows.Forms.ComboBox).Items.Clear()
                    End If
                Next
            End If
        Next
    End Sub

    '********************************************************************************
    'Purpose:		This subroutine unchecks all checkboxes on a form.
    '
    'Inputs:		form (x)
    '
    'Outputs:
    '
    'Assumptions:
    '
    'Modification history:
    '
    '    00/00/00  XXX - Original code
    '
    '********************************************************************************
    Public Sub ClearCheckBoxes(ByRef frm As System.Windows.Forms.Form)
        For Each C As System.Windows.Forms.Control In frm.Controls
            If TypeOf C Is System.Windows.Forms.GroupBox Or TypeOf C Is System.Windows.Forms.Panel Then
                For Each CC As System.Windows.Forms.Control In C.Controls
                    If TypeOf CC Is System.Windows.Forms.CheckBox Then
                        ' Setting Checked raises CheckedChanged when the value changes, so those
                        ' handlers run during the clear.
                        CType(CC, System.Windows.Forms.CheckBox).Checked = False
                    End If
                Next
            ElseIf TypeOf C Is System.Windows.Forms.CheckBox Then
                CType(C, System.Windows.Forms.CheckBox).Checked = False
            End If
        Next

    End Sub

    '********************************************************************************
    'Purpose:		This subroutine clears all text boxes on a form.
    '
    'Inputs:		form (x)
    '
    'Outputs:
    '
    'Assumptions:
    '
    'Modification history:
    '
    '    00/00/00  XXX - Original code
    '
    '********************************************************************************
    Public Sub ClearTextBoxes(ByRef frm As System.Windows.Forms.Form)
        For Each C As System.Windows.Forms.Control In frm.Controls
            If TypeOf C Is System.Windows.Forms.GroupBox Or TypeOf C Is System.Windows.Forms.Panel Then
                C.Visible = True
                For Each CC As System.Windows.Forms.Control In C.Controls
                    ' TypeOf TextBox matches TextBox and its subclasses only. RichTextBox and
                    ' MaskedTextBox derive from TextBoxBase and are not cleared. Unlike
                    ' ClearAform, colors and visibility are always reset here, containers
                    ' included, and only one level of nesting is walked.
                    If TypeOf CC Is System.Windows.Forms.TextBox Then
                        CC.Text = ""
                        CC.BackColor = System.Drawing.SystemColors.Window
                        CC.ForeColor = System.Drawing.SystemColors.WindowText
                        CC.Visible = True
                    End If
                Next
            ElseIf TypeOf C Is System.Windows.Forms.TextBox Then
                C.Text = ""
                C.BackColor = System.Drawing.SystemColors.Window
                C.ForeColor = System.Drawing.SystemColors.WindowText
                C.Visible = True
            End If
        Next

    End Sub

    '********************************************************************************
    'Purpose:		This subroutine retrieves the forms list.
    '
    'Inputs:		frmList<System.Type> (Namespace: System)
    '
    'Outputs:
    '
    'Assumptions:	
    '
    'Modification history:
    '
    '    01/30/2015  Added header, error, cleaned up offsets
    '
    '********************************************************************************
    Public Sub GetFormCollection(ByRef frmList As List(Of System.Type))
        Dim arrCurrentAssembly() As System.Reflection.Assembly = AppDomain.CurrentDomain.GetAssemblies()
        For Each asmbConfig As System.Reflection.Assembly In arrCurrentAssembly
            Dim arrFormTypes() As Type = asmbConfig.GetTypes
            For Each frmTypX As Type In arrFormTypes
                ' Only types whose direct base is Form are added, so a form derived from another
                ' form class is left out. Results are appended to frmList, which must already
                ' exist and is not cleared. GetTypes throws if an assembly holds a type that
                ' cannot load, and nothing here catches it.
                If frmTypX.BaseType Is GetType(System.Windows.Forms.Form) Then
                    frmList.Add(frmTypX)
                End If
            Next
        Next
    End Sub

    Public Function GetFormsLoaded() As String
        Dim Frmx As System.Windows.Forms.Form
        Dim strFrms As String = ""
        For Each Frmx In My.Application.OpenForms
            ' Each name ends with vbNewLine, so the result has a trailing newline and is empty
            ' when no forms are open.
            strFrms &= Frmx.Name & vbNewLine
        Next

        Return strFrms
    End Function

    Public Function GetFormsVisible() As String
        Dim Frmx As System.Windows.Forms.Form
        Dim strFrms As String = ""
        For Each Frmx In My.Application.OpenForms
            If Frmx.Visible Then
                strFrms &= Frmx.Name & vbNewLine
            End If
        Next

        Return strFrms
    End Function

End Module
