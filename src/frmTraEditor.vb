' Shows one fixed-column survey record as an editable two-column grid and rebuilds the record from
' the edited cells. A caller passes the line to SetUpForm. SetUpForm reads the type from the first
' character, cuts each field out by column position into grid rows, and picks a per-row key-check
' string and a form height. Keystrokes in the value column go through TextBox_KeyPress, which
' looks up that row's check character. cmdSave puts the line back together from rows 1 onward in
' the same columns, leaves it in Tag and hides the form; Exit and Escape leave Tag empty, so the
' caller reads Tag after the form is hidden.
Imports System.ComponentModel
Friend Class frmTraEditor
	
	'INPUT SECTION
    '''''''''''''
    ' Record is passed to form with SetUpForm
    ' editing data grid
	
	'OUTPUT SECTION
    '''''''''''''
    ' RecNum : Record number
    'Tag:  Record
	
    Dim blnDropKey As Boolean
	''' <summary>
	''' Count of field rows below the header row for the current type. SetUpForm uses it to size the
	''' form, and for every listed type it equals the length of strKeySet.
	''' </summary>
	Dim NumItems As Short
    Public strFileName As String
	''' <summary>
	''' One character per field row: character k belongs to grid row k, because row 0 is the header.
	''' TextBox_KeyPress passes the value of that character to CheckKeyPress.
	''' </summary>
	Dim strKeySet As String
    ''' <summary>
    ''' Row index of the cell most recently left in the grid, set by DGV1_CellLeave, so
    ''' btnKeyBd_Click knows which value to open in the keyboard dialog.
    ''' </summary>
    Dim intRow As Integer

    ''' <summary>
    ''' Record is read by column with Mid, so a short line gives shorter or empty field values
    ''' rather than an error. RecNum is only shown in the header row; cmdSave does not read it back.
    ''' </summary>
    Public Sub SetUpForm(ByRef Record As String, ByRef RecNum As Integer)
        Dim strRecType As String
        On Error GoTo ErrHandler
        '********************************************************************************
        'SETS UP TEXT FOR LABELS AND SIZES OBJECTS TO THE LENGTH OF THE DATA BEING DISPLAYED
        strRecType = UCase(Microsoft.VisualBasic.Left(Record, 1))
        ' A blank first character means the type is unknown, so the user is asked for it. A blank
        ' answer exits, and the grid keeps whatever the previous call put in it.
        If strRecType = " " Then
            strRecType = UCase(InputBox("Record type blank." & vbCrLf & "Enter record type:", My.Application.Info.Title))
            If Trim(strRecType) = "" Then
                Exit Sub
            End If
        End If
        ' Row 0 is the header, and its second cell ends with the type letter, which cmdSave
        ' recovers with Right(..., 1); for example "Record Type = D" gives "D". Field rows start
        ' at index 1.
        DGV1.Rows.Clear()
        DGV1.Rows.Add("Record Number = " & RecNum.ToString,
                      "Record Type = " & strRecType)

        ' Each case adds its field rows in a fixed order that cmdSave relies on by index. For B,
        ' E, L and any unlisted type no field rows are added, and NumItems and strKeySet keep the
        ' values the previous call left.
        Select Case strRecType
            Case "1", "2"
                Text = "Instrument"
                NumItems = 18
                ' An Inst.par line, in the columns frmInstParEditor reads and saves. Mid positions
                ' are 1-based, and each field starts where the previous one ends. Manufacturer
                ' covers 4-21, so Model starts at 22.
                DGV1.Rows.Add("JSI (nnn)", Microsoft.VisualBasic.Left(Record, 3))
                DGV1.Rows.Add("Manufacturer (18a/n)", Mid(Record, 4, 18))
                DGV1.Rows.Add("Model (8a/n)", Mid(Record, 22, 8))
                DGV1.Rows.Add("Type", Mid(Record, 30, 22))
                DGV1.Rows.Add("Serial Number", Mid(Record, 52, 10))
                DGV1.Rows.Add("Plate Bubble (sec/2mm)", Mid(Record, 62, 5))
                DGV1.Rows.Add("BBK Code", Mid(Record, 67, 3))
                DGV1.Rows.Add("Ang Res", Mid(Record, 70, 4))
                DGV1.Rows.Add("Units", Mid(Record, 74, 1))
                DGV1.Rows.Add("Dist Res", Mid(Record, 75, 4))
                DGV1.Rows.Add("Units of Dist Res", Mid(Record, 79, 2))
                DGV1.Rows.Add("Ht trib to center of scope", Mid(Record, 81, 6))
                DGV1.Rows.Add("Ht Units", Mid(Record, 87, 2))
                DGV1.Rows.Add("Constant", Mid(Record, 90, 7))
                DGV1.Rows.Add("Refractive Index", Mid(Record, 98, 6))
                DGV1.Rows.Add("Std Err", Mid(Record, 105, 4))
                DGV1.Rows.Add("Std Err (PPM)", Mid(Record, 110, 4))
                DGV1.Rows.Add("Lambda (microns)", Mid(Record, 115, 6))
                ' The key checks of the same fields in frmInstParEditor.
                strKeySet = "143331114142422222"
            Case "A"
                Text = "Angle Set"
                NumItems = 13

                ' Column 1 holds the type letter, so fields start at column 2. Column 10 is
                ' skipped before the direction, which starts at 11.
                DGV1.Rows.Add("Occupied Pt", Mid(Record, 2, 4))
                DGV1.Rows.Add("Sighted Pt", Mid(Record, 6, 4))
                DGV1.Rows.Add("Direction DDD MM SS.s", Mid(Record, 11, 11))
                DGV1.Rows.Add("Set Num", Mid(Record, 23, 2))
                DGV1.Rows.Add("Spread", Mid(Record, 26, 5))
                DGV1.Rows.Add("Ht of Target", Mid(Record, 35, 6))
                DGV1.Rows.Add("Obs Initials", Mid(Record, 42, 3))
                DGV1.Rows.Add("JSI Inst", Mid(Record, 46, 3))
                DGV1.Rows.Add("Weather Code", Mid(Record, 50, 5))
                DGV1.Rows.Add("Ht of Inst", Mid(Record, 55, 6))
                DGV1.Rows.Add("Date", Mid(Record, 61, 10))
                DGV1.Rows.Add("Time", Mid(Record, 72, 8))
                DGV1.Rows.Add("Time Zone", Mid(Record, 80, 1))
                ' Thirteen characters, one for each row above; for example row 3 (Direction) takes
                ' the third character.
                strKeySet = "1191994109884"
            Case "B"
            Case "C"
                Text = "Coordinate Record"
                NumItems = 6
                ' Column 6 separates SSN from Northing, and column 41 separates the elevation code
                ' from the geoid height.
                DGV1.Rows.Add("SSN", Mid(Record, 2, 4))
                DGV1.Rows.Add("Northing", Mid(Record, 7, 12))
                DGV1.Rows.Add("Easting", Mid(Record, 19, 12))
                DGV1.Rows.Add("Elevation", Mid(Record, 31, 9))
                DGV1.Rows.Add("Elev Code", Mid(Record, 40, 1))
                DGV1.Rows.Add("Geoid Ht", Mid(Record, 42, 8))
                strKeySet = "199932"
            Case "D"
                Text = "Distance Record"
                NumItems = 19

                DGV1.Rows.Add("Opt SSN", Mid(Record, 2, 4))
                DGV1.Rows.Add("Fpt SSN", Mid(Record, 6, 4))

                DGV1.Rows.Add("Slope (M)", Mid(Record, 11, 9))
                ' The offsets are written as arithmetic: (9 * 2) + 2 = 20 and (9 * 3) + 3 = 30. So
                ' Slope covers 11-19, Horiz Corrected 20-28 and Horiz Chk 30-39, with column 29
                ' left blank.
                DGV1.Rows.Add("Horiz Corrected (M)", Mid(Record, (9 * 2) + 2, 9))
                DGV1.Rows.Add("Horiz (M) Chk", Mid(Record, (9 * 3) + 3, 10))
                DGV1.Rows.Add("Dist Type", Mid(Record, 40, 1))
                DGV1.Rows.Add("Occasion", Mid(Record, 41, 1))

                DGV1.Rows.Add("Obs Init", Mid(Record, 42, 3))
                DGV1.Rows.Add("Inst JSI", Mid(Record, 46, 3))

                DGV1.Rows.Add("Weather Code", Mid(Record, 50, 5))
                DGV1.Rows.Add("Target JSI", Mid(Record, 56, 3))
                DGV1.Rows.Add("Set Number", Mid(Record, 59, 2))
                DGV1.Rows.Add("Date", Mid(Record, 61, 10))
                DGV1.Rows.Add("Time", Mid(Record, 72, 8))
                DGV1.Rows.Add("Time Zone", Mid(Record, 80, 1))
                DGV1.Rows.Add("Replications", Mid(Record, 81, 2))
                DGV1.Rows.Add("Std Err", Mid(Record, 83, 4))
                DGV1.Rows.Add("Offset", Mid(Record, 87, 4))
                DGV1.Rows.Add("PPM", Mid(Record, 91, 5))

                strKeySet = "1199941410118841922"
            Case "E"
            Case "H"
                Text = "Height Record"
                NumItems = 13

                DGV1.Rows.Add("Opt SSN", Mid(Record, 2, 4))
                DGV1.Rows.Add("Fpt SSN", Mid(Record, 6, 4))

                DGV1.Rows.Add("Tripod Ht Opt", Mid(Record, 11, 8))
                DGV1.Rows.Add("Tripod Ht Fpt", Mid(Record, 20, 8))
                DGV1.Rows.Add("Ht of Inst", Mid(Record, 28, 7))
                DGV1.Rows.Add("Ht of Target", Mid(Record, 35, 7))
                DGV1.Rows.Add("Obs Init", Mid(Record, 42, 3))
                DGV1.Rows.Add("JSI Inst", Mid(Record, 46, 3))
                DGV1.Rows.Add("Weather Code", Mid(Record, 50, 5))
                DGV1.Rows.Add("JSI Target", Mid(Record, 56, 3))
                DGV1.Rows.Add("Date", Mid(Record, 61, 10))
                DGV1.Rows.Add("Time", Mid(Record, 72, 8))
                DGV1.Rows.Add("Time Zone", Mid(Record, 80, 1))
                strKeySet = "1199994101881"
            Case "I"
                Text = "Instrument Record"
                NumItems = 16

                ' Make starts at column 3 rather than 2, which leaves column 2 blank after the
                ' type letter.
                DGV1.Rows.Add("Make", Mid(Record, 3, 18))
                DGV1.Rows.Add("Model", Mid(Record, 22, 8))
                DGV1.Rows.Add("Serial", Mid(Record, 31, 10))
                DGV1.Rows.Add("Ang Res", Mid(Record, 42, 4))
                DGV1.Rows.Add("JSI", Mid(Record, 46, 3))
                DGV1.Rows.Add("NGS Equip Code", Mid(Record, 50, 3))
                DGV1.Rows.Add("Inst Type", Mid(Record, 54, 22))
                DGV1.Rows.Add("Distance Res", Mid(Record, 76, 4))
                DGV1.Rows.Add("Units", Mid(Record, 80, 2))
                DGV1.Rows.Add("Height", Mid(Record, 82, 5))
                DGV1.Rows.Add("Units", Mid(Record, 87, 2))
                DGV1.Rows.Add("Constant", Mid(Record, 90, 7))
                DGV1.Rows.Add("Refractive index", Mid(Record, 98, 6))
                DGV1.Rows.Add("Std Err", Mid(Record, 105, 4))
                DGV1.Rows.Add("Std Err (PPM)", Mid(Record, 110, 4))
                DGV1.Rows.Add("Lambda", Mid(Record, 115, 6))
                strKeySet = "8881113949429999"

            Case "J"
                Text = "Job Record"
                NumItems = 5

                DGV1.Rows.Add("Description", Mid(Record, 3, 38))
                DGV1.Rows.Add("Program Version", Mid(Record, 42, 18))
                DGV1.Rows.Add("File Creation Date", Mid(Record, 61, 10))
                DGV1.Rows.Add("File Creation Time", Mid(Record, 72, 8))
                DGV1.Rows.Add("Time Zone", Mid(Record, 80, 1))
                strKeySet = "89884"
            Case "L"
            Case "N"
                ' Everything from column 3 onward, up to 78 characters, is a single field.
                NumItems = 1
                Text = "Note"
                DGV1.Rows.Add("Note (78 Char)", Mid(Record, 3, 78))
                strKeySet = "8"
            Case "P"
                NumItems = 4
                Text = "Party Chief Record"
                ' Columns 2-6 and 48-58 are not shown. cmdSave writes spaces there.
                DGV1.Rows.Add("Name", Mid(Record, 7, 34))
                DGV1.Rows.Add("Agency Symbol", Mid(Record, 42, 6))
                DGV1.Rows.Add("State Code", Mid(Record, 59, 2))
                DGV1.Rows.Add("Order/Class", Mid(Record, 62, 2))
                strKeySet = "4443"

            Case "T"
                Text = "Text Record"
                NumItems = 2
                DGV1.Rows.Add("Point Number", Mid(Record, 2, 4))
                DGV1.Rows.Add("Text for Pt", Mid(Record, 7, 74))
                strKeySet = "18"
            Case "U"
                Text = "Units Record"
                NumItems = 7

                ' As with P, columns 2-6 are skipped.
                DGV1.Rows.Add("Dist Units", Mid(Record, 7, 6))
                DGV1.Rows.Add("Proj Zone", Mid(Record, 14, 4))
                DGV1.Rows.Add("Horz Datum", Mid(Record, 19, 6))
                DGV1.Rows.Add("Vert Datum", Mid(Record, 26, 6))
                DGV1.Rows.Add("Temp Scale", Mid(Record, 33, 1))
                DGV1.Rows.Add("Press Units", Mid(Record, 35, 2))
                DGV1.Rows.Add("Wind Speed Units", Mid(Record, 38, 3))
                strKeySet = "4133444"
        End Select
        ' The height grows by 22 per field row on a base of 233. For example, a C record's 6 rows
        ' give 6 * 22 + 233 = 365.
        Height = NumItems * 22 + 233
        Exit Sub
' Any error while the grid is being built closes all files opened with FileOpen and shows the
' message. The grid stays filled as far as it got.
ErrHandler:
        FileClose()
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub
    ''' <summary>
    ''' An empty Tag is the cancel result, the same as Escape. The form is hidden, not closed, so
    ''' the caller can still read Tag.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles cmdExit.Click
        Tag = ""
        Hide()
    End Sub
    ''' <summary>
    ''' Each case first trims the value cells of its field rows and writes the trimmed text back. It
    ''' then appends formatted fields so that each one lands in the column SetUpForm reads, with
    ''' literal spaces and Space(n) filling the gaps. A type with no case here leaves strLine empty,
    ''' so Tag ends up empty, as with Exit.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles cmdSave.Click

        Dim strRecType As String
        Dim strLine As String
        Dim i As Short
        strLine = ""
        strRecType = ""
        On Error GoTo ErrHandler
        '**************************************************************
        '  Save rec type and number.
        '
        strRecType = Microsoft.VisualBasic.Right(DGV1.Rows(0).Cells(1).Value, 1)
        Select Case strRecType
            Case "C"

                For i = 1 To 6
                    DGV1.Rows(CType(i, Integer)).Cells(1).Value = Trim(DGV1.Rows(CType(i, Integer)).Cells(1).Value)
                Next i

                ' C layout: the type letter and the four-digit SSN fill columns 1-5 and the space
                ' fills 6. When each Fmt result has the width of its pattern, Northing starts at
                ' 7, Easting at 19 and Elevation at 31.
                strLine = strRecType & Fmt(DGV1.Rows(1).Cells(1).Value, "0000")
                strLine = strLine & " " & Fmt(DGV1.Rows(2).Cells(1).Value, "######0.####")
                strLine = strLine & Fmt(DGV1.Rows(3).Cells(1).Value, "######0.####")
                strLine = strLine & Fmt(DGV1.Rows(4).Cells(1).Value, "###0.####")
                strLine = strLine & Fmt3(DGV1.Rows(5).Cells(1).Value, 1)
                strLine = strLine & " " & Fmt(DGV1.Rows(6).Cells(1).Value, "####.###")

            Case "D"

                For i = 1 To 19
                    DGV1.Rows(CType(i, Integer)).Cells(1).Value = Trim(DGV1.Rows(CType(i, Integer)).Cells(1).Value)
                Next i
                ' D layout: the two SSNs end at column 9 and a space fills 10. The three distances
                ' then run 11-19 and 20-28, a space, then 30-39, as in SetUpForm. Rows 6-8 follow
                ' directly in 40, 41 and 42-44.
                strLine = strRecType & Fmt(DGV1.Rows(1).Cells(1).Value, "0000")
                strLine = strLine & Fmt(DGV1.Rows(2).Cells(1).Value, "0000")
                strLine = strLine & " " & Fmt(DGV1.Rows(3).Cells(1).Value, "###0.0000")
                strLine = strLine & Fmt(DGV1.Rows(4).Cells(1).Value, "####.####")
                strLine = strLine & " " & Fmt(DGV1.Rows(5).Cells(1).Value, "#####.####")
                strLine = strLine & Fmt3(DGV1.Rows(6).Cells(1).Value, 1)
                strLine = strLine & Fmt3(DGV1.Rows(7).Cells(1).Value, 1)
                strLine = strLine & Fmt3(DGV1.Rows(8).Cells(1).Value, 3)

                strLine = strLine & " " & Fmt(DGV1.Rows(9).Cells(1).Value, "000")
                strLine = strLine & " " & Fmt(DGV1.Rows(10).Cells(1).Value, "#####")
                strLine = strLine & " " & Fmt(DGV1.Rows(11).Cells(1).Value, "000")
                strLine = strLine & Fmt(DGV1.Rows(12).Cells(1).Value, "##")
                strLine = strLine & Fmt3(DGV1.Rows(13).Cells(1).Value, 10)
                strLine = strLine & " " & Fmt3(DGV1.Rows(14).Cells(1).Value, 8)
                strLine = strLine & Fmt3(DGV1.Rows(15).Cells(1).Value, 1)
                strLine = strLine & Fmt(DGV1.Rows(16).Cells(1).Value, "##")
                strLine = strLine & Fmt(DGV1.Rows(17).Cells(1).Value, "##.#")
                strLine = strLine & Fmt(DGV1.Rows(18).Cells(1).Value, "##.#")
                strLine = strLine & Fmt(DGV1.Rows(19).Cells(1).Value, "###.#")

            Case "H"

                For i = 1 To 13
                    DGV1.Rows(CType(i, Integer)).Cells(1).Value = Trim(DGV1.Rows(CType(i, Integer)).Cells(1).Value)
                Next i
                ' H layout: the Space(2) before the date fills 59-60, so the date starts at 61 and
                ' matches Mid(Record, 61, 10).
                strLine = strRecType & Fmt(DGV1.Rows(1).Cells(1).Value, "0000")
                strLine = strLine & Fmt(DGV1.Rows(2).Cells(1).Value, "0000")
                strLine = strLine & " " & Fmt(DGV1.Rows(3).Cells(1).Value, "#0.00000")
                strLine = strLine & " " & Fmt(DGV1.Rows(4).Cells(1).Value, "#0.00000")
                strLine = strLine & Fmt(DGV1.Rows(5).Cells(1).Value, "#0.0000")
                strLine = strLine & Fmt(DGV1.Rows(6).Cells(1).Value, "#0.0000")
                strLine = strLine & Fmt3(DGV1.Rows(7).Cells(1).Value, 3)
                strLine = strLine & " " & Fmt(DGV1.Rows(8).Cells(1).Value, "###")
                strLine = strLine & " " & Fmt(DGV1.Rows(9).Cells(1).Value, "#####")
                strLine = strLine & " " & Fmt(DGV1.Rows(10).Cells(1).Value, "###")
                strLine = strLine & Space(2) & Fmt3(DGV1.Rows(11).Cells(1).Value, 10)
                strLine = strLine & " " & Fmt3(DGV1.Rows(12).Cells(1).Value, 8)
                strLine = strLine & Fmt3(DGV1.Rows(13).Cells(1).Value, 1)
            Case "1", "2"

                For i = 1 To 18
                    DGV1.Rows(CType(i, Integer)).Cells(1).Value = Trim(DGV1.Rows(CType(i, Integer)).Cells(1).Value)
                Next i
                ' The Inst.par layout, as frmInstParEditor saves it: the JSI (whose first digit is
                ' the type) in 1-3, then each field in the columns SetUpForm reads.
                strLine = Fmt(DGV1.Rows(1).Cells(1).Value, "000")
                ' The Fmt3 widths 18, 8, 22 and 10 match the Mid lengths read for Manufacturer,
                ' Model, Type and Serial Number, so these fields join with no separators.
                strLine = strLine & Fmt3(DGV1.Rows(2).Cells(1).Value, 18)
                strLine = strLine & Fmt3(DGV1.Rows(3).Cells(1).Value, 8)
                strLine = strLine & Fmt3(DGV1.Rows(4).Cells(1).Value, 22)
                strLine = strLine & Fmt3(DGV1.Rows(5).Cells(1).Value, 10)
                strLine = strLine & Fmt(DGV1.Rows(6).Cells(1).Value, "00000")
                strLine = strLine & Fmt(DGV1.Rows(7).Cells(1).Value, "000")
                strLine = strLine & Fmt(DGV1.Rows(8).Cells(1).Value, "0000")
                strLine = strLine & Fmt3(DGV1.Rows(9).Cells(1).Value, 1)
                strLine = strLine & Fmt(DGV1.Rows(10).Cells(1).Value, "0000")
                strLine = strLine & Fmt3(DGV1.Rows(11).Cells(1).Value, 2)
                strLine = strLine & Fmt3(DGV1.Rows(12).Cells(1).Value, 6)
                strLine = strLine & Fmt3(DGV1.Rows(13).Cells(1).Value, 2)
                ' Ht Units ends at column 88 and this space fills 89, so Constant starts at 90.
                ' Each later space skips one column in the same way, giving starts of 98, 105, 110
                ' and 115.
                strLine = strLine & " " & Fmt3(DGV1.Rows(14).Cells(1).Value, 7)
                strLine = strLine & " " & Fmt3(DGV1.Rows(15).Cells(1).Value, 6)
                strLine = strLine & " " & Fmt(DGV1.Rows(16).Cells(1).Value, "00.0")
                strLine = strLine & " " & Fmt(DGV1.Rows(17).Cells(1).Value, "00.0")
                strLine = strLine & " " & Fmt3(DGV1.Rows(18).Cells(1).Value, 6)
            Case "I"

                For i = 1 To 16
                    DGV1.Rows(CType(i, Integer)).Cells(1).Value = Trim(DGV1.Rows(CType(i, Integer)).Cells(1).Value)
                Next i

                strLine = strRecType & " " & Fmt3(DGV1.Rows(1).Cells(1).Value, 18)
                strLine = strLine & " " & Fmt3(DGV1.Rows(2).Cells(1).Value, 8)
                strLine = strLine & " " & Fmt3(DGV1.Rows(3).Cells(1).Value, 10)
                strLine = strLine & " " & Fmt(DGV1.Rows(4).Cells(1).Value, "0000")
                strLine = strLine & Fmt(DGV1.Rows(5).Cells(1).Value, "000")
                strLine = strLine & " " & Fmt(DGV1.Rows(6).Cells(1).Value, "000")
                strLine = strLine & " " & Fmt3(DGV1.Rows(7).Cells(1).Value, 22)
                strLine = strLine & Fmt(DGV1.Rows(8).Cells(1).Value, "0000")
                strLine = strLine & Fmt3(DGV1.Rows(9).Cells(1).Value, 2)
                strLine = strLine & Fmt(DGV1.Rows(10).Cells(1).Value, ".0000")
                strLine = strLine & Fmt3(DGV1.Rows(11).Cells(1).Value, 2)
                strLine = strLine & " " & Fmt(DGV1.Rows(12).Cells(1).Value, "##.####")
                strLine = strLine & " " & Fmt(DGV1.Rows(13).Cells(1).Value, "###.##")
                strLine = strLine & " " & Fmt(DGV1.Rows(14).Cells(1).Value, "##.#")
                strLine = strLine & " " & Fmt(DGV1.Rows(15).Cells(1).Value, "##.#")
                strLine = strLine & " " & Fmt(DGV1.Rows(16).Cells(1).Value, "0.0000")
            Case "J"

                For i = 1 To 5
                    DGV1.Rows(CType(i, Integer)).Cells(1).Value = Trim(DGV1.Rows(CType(i, Integer)).Cells(1).Value)
                Next i
                strLine = strRecType & " " & Fmt3(DGV1.Rows(1).Cells(1).Value, 38)
                strLine = strLine & " " & Fmt3(DGV1.Rows(2).Cells(1).Value, 18)
                strLine = strLine & " " & Fmt3(DGV1.Rows(3).Cells(1).Value, 10)
                strLine = strLine & " " & Fmt3(DGV1.Rows(4).Cells(1).Value, 8)
                strLine = strLine & Fmt3(DGV1.Rows(5).Cells(1).Value, 1)
            Case "N"
                ' The note is trimmed and written after one space with no fixed width, so the line
                ' length follows the text.
                strLine = strRecType & " " & Trim(DGV1.Rows(1).Cells(1).Value)
            Case "P"

                For i = 1 To 4
                    DGV1.Rows(CType(i, Integer)).Cells(1).Value = Trim(DGV1.Rows(CType(i, Integer)).Cells(1).Value)
                Next i
                ' Space(5) puts the name at column 7, and Space(11) later skips 48-58, so State
                ' Code lands at 59.
                strLine = strRecType & Space(5) & Fmt3(DGV1.Rows(1).Cells(1).Value, 34)
                strLine = strLine & " " & Fmt3(DGV1.Rows(2).Cells(1).Value, 6)
                strLine = strLine & Space(11) & Fmt3(DGV1.Rows(3).Cells(1).Value, 2)
                strLine = strLine & " " & Fmt3(DGV1.Rows(4).Cells(1).Value, 2)
            Case "T"

                For i = 1 To 2
                    DGV1.Rows(CType(i, Integer)).Cells(1).Value = Trim(DGV1.Rows(CType(i, Integer)).Cells(1).Value)
                Next i
                ' The four-digit point number fills columns 2-5, so after one space the text
                ' starts at 7.
                strLine = strRecType & Fmt(DGV1.Rows(1).Cells(1).Value, "0000")
                strLine = strLine & " " & Fmt3(DGV1.Rows(2).Cells(1).Value, 74)
            Case "U"

                For i = 1 To 7
                    DGV1.Rows(CType(i, Integer)).Cells(1).Value = Trim(DGV1.Rows(CType(i, Integer)).Cells(1).Value)
                Next i
                ' Space(5) puts Dist Units at column 7, as with the P record.
                strLine = strRecType & Space(5) & Fmt3(DGV1.Rows(1).Cells(1).Value, 6)
                strLine = strLine & " " & Fmt3(DGV1.Rows(2).Cells(1).Value, 4)
                strLine = strLine & " " & Fmt3(DGV1.Rows(3).Cells(1).Value, 6)
                strLine = strLine & " " & Fmt3(DGV1.Rows(4).Cells(1).Value, 6)
                strLine = strLine & " " & Fmt3(DGV1.Rows(5).Cells(1).Value, 1)
                strLine = strLine & " " & Fmt3(DGV1.Rows(6).Cells(1).Value, 2)
                strLine = strLine & " " & Fmt3(DGV1.Rows(7).Cells(1).Value, 3)
        End Select
        ' Tag carries the rebuilt line out to the caller. On the error path below, Tag is left as
        ' it was.
        Tag = strLine
        Hide()
        Exit Sub
ErrHandler:
        MsgBox(Err.Description, vbOKOnly, "Save")
        Hide()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Shows the Insert/Overwrite state in status item 1 and Num Lock in item 0. The KeyUp handler
    ''' repeats this, so the display follows the keys as they are toggled.
    ''' </summary>
    Private Sub frmTraEditor_Activated(ByVal Sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        If Control.IsKeyLocked(Keys.Insert) Then
            SB.Items.Item(1).Text = "Insert"
        Else
            SB.Items.Item(1).Text = "Overwrite"
        End If
        If Control.IsKeyLocked(Keys.NumLock) Then
            SB.Items.Item(0).Text = "Num Lock"
        Else
            SB.Items.Item(0).Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Escape gives the same empty Tag as cmdExit. F1 opens the help file in the application folder
    ''' at the topic on editing the .tra file.
    ''' </summary>
    Private Sub frmTraEditor_KeyDown(ByVal Sender As Object, ByVal eventArgs As KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Escape Then
            KeyCode = 0
            Tag = ""
            Hide()
        ElseIf KeyCode = System.Windows.Forms.Keys.F1 Then
            KeyCode = 0
            Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Calibrate.chm", HelpNavigator.Topic, "EditingData.html#Editing_the_.tra File")
        End If
    End Sub
    Private Sub frmTraEditor_Load(ByVal Sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Paired with SaveFormLocationSize in FormClosing.
        LoadFormLocationSize(Me)
    End Sub


    Private Sub DGV1_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DGV1.CellEndEdit

        Dim iY As Integer = DGV1.CurrentCell.RowIndex
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Up in the grid also queues a Tab keystroke through SendKeys. The Tab goes to whichever
    ''' control has focus when it is processed.
    ''' </summary>
    Private Sub Cell_Keydown(Sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DGV1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Up
                SendKeys.Send("{tab}")
        End Select
    End Sub

    ''' <summary>
    ''' The same status-bar refresh as the Activated and KeyUp handlers, but with errors ignored.
    ''' </summary>
    Private Sub TBKeyUp()
        On Error Resume Next
        If Control.IsKeyLocked(Keys.Insert) Then
            SB.Items.Item(1).Text = "Insert"
        Else
            SB.Items.Item(1).Text = "Overwrite"
        End If
        If Control.IsKeyLocked(Keys.NumLock) Then
            SB.Items.Item(0).Text = "Num Lock"
        Else
            SB.Items.Item(0).Text = ""
        End If
    End Sub

    Private Sub frmTraEditor_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If Control.IsKeyLocked(Keys.Insert) Then
            SB.Items.Item(1).Text = "Insert"
        Else
            SB.Items.Item(1).Text = "Overwrite"
        End If
        If Control.IsKeyLocked(Keys.NumLock) Then
            SB.Items.Item(0).Text = "Num Lock"
        Else
            SB.Items.Item(0).Text = ""
        End If
    End Sub

    Private Sub DGV1_EditingControlShowing(sender As Object,
        e As DataGridViewEditingControlShowingEventArgs) Handles DGV1.EditingControlShowing

        ' Only the value column (index 1) gets the key filter, because column 0 holds the field
        ' labels. The editing control is cast to TextBox, so the value column must use text cells.
        If DGV1.CurrentCell.ColumnIndex = 1 And Not e.Control Is Nothing Then
            Dim box As TextBox = CType(e.Control, TextBox)
            AddHandler box.KeyPress, AddressOf TextBox_KeyPress
        End If
    End Sub
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim intKeyType As Integer
        Dim i As Integer


        ' The row index picks the check character. In a D record, row 3 (Slope) reads
        ' Mid(strKeySet, 3, 1) = "9", and Val turns it into 9 for CheckKeyPress.
        i = DGV1.CurrentRow.Index
        intKeyType = Val(Mid(strKeySet, i, 1))

        CheckKeyPress(e, intKeyType)

        ' The keystroke is dropped when blnDropKey is True after the check. Clearing it afterwards
        ' stops one rejected key from blocking the next.
        e.Handled = blnDropKey
        blnDropKey = False

    End Sub
    Private Sub btnKeyBd_Click(sender As Object, e As EventArgs) Handles btnKeyBd.Click
        ' Opens the keyboard dialog on the value of the row last left in the grid. Whatever the
        ' dialog leaves in its Tag then replaces that cell's text.
        dlgKeyBd.txtEntry.Text = DGV1.Rows(intRow).Cells(1).Value
        dlgKeyBd.ShowDialog(Me)
        DGV1.Rows(intRow).Cells(1).Value = dlgKeyBd.Tag
    End Sub

    Private Sub DGV1_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles DGV1.CellLeave
        ' e.RowIndex is the row being left, and it is kept for btnKeyBd_Click.
        intRow = e.RowIndex
    End Sub

    Private Sub frmTraEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Stores the form's position and size for LoadFormLocationSize to use on the next load.
        SaveFormLocationSize(Me)
    End Sub
End Class
