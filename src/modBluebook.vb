''' <summary>
''' Writes one fixed-layout text record per call to an already-open file, choosing the layout from
''' the record code in the first array element. Each record starts with a six-digit sequence number,
''' a "*", the record code and another "*", followed by fields placed at fixed columns with TAB. The
''' module-level counter intSeqNum links calls: the "aa" header resets it, and most other codes
''' advance it by 10 before writing. So callers must send "aa" first and keep each file's records in
''' order. Codes 91, 92 and 93 neither read nor change the counter, and an unmatched code writes
''' nothing.
''' </summary>
Module modBluebook
    ''' <summary>
    ''' Lives as long as the module and is shared by every file written through it. It starts at 0,
    ''' so a detail record sent before any "aa" gets 000010.
    ''' </summary>
    Private intSeqNum As Integer
    ''' <summary>
    ''' FNum must be a file number already opened for output. arrItems(0) holds the record code and
    ''' arrItems(1) onward hold field values in column order. An array shorter than the chosen case
    ''' reads throws IndexOutOfRangeException, possibly after part of the line is already written.
    ''' </summary>
    Public Sub CreateHBbkRec(ByVal FNum As Short, ByVal arrItems() As String)
        ' Read once per call, but only the "aa" header uses it. It is local time.
        Dim t As Date = Now()
        ' Codes are compared as exact, case-sensitive strings. Anything not listed falls through
        ' without output and leaves the counter alone.
        Select Case arrItems(0)
            Case "aa"
                ' Resetting to 10 gives the header 000010. The next detail record adds 10 first,
                ' so it gets 000020, the one after 000030, and so on.
                intSeqNum = 10
                Print(FNum, intSeqNum.ToString("000000") & "*" & arrItems(1) & "*HZTLOBS")
                ' TAB(n) moves to column n before the next item. If the line is already past n,
                ' output moves to column n on a new line. So a field longer than its slot shifts
                ' or breaks the fixed layout.
                Print(FNum, TAB(19), arrItems(2), TAB(25), arrItems(3), TAB(67), arrItems(4))
                ' Print leaves the line open across calls. Only PrintLine ends the record, so
                ' every case finishes with one.
                PrintLine(FNum, TAB(73), Format(t, "yyyyMMdd"))
            Case "10"
                intSeqNum += 10
                ' Example: after a header, arrItems {"10","ABC"} writes "000020*10*ABC".
                PrintLine(FNum, intSeqNum.ToString("000000") & "*10*" & arrItems(1))
            Case "11"
                intSeqNum += 10
                PrintLine(FNum, intSeqNum.ToString("000000") & "*11*" & arrItems(1))
            Case "12"
                intSeqNum += 10
                ' Items 1 to 3 are joined with no separator, so their widths must already be fixed
                ' by the caller.
                Print(FNum, intSeqNum.ToString("000000") & "*12*" & arrItems(1) & arrItems(2) & arrItems(3))
                Print(FNum, TAB(26), arrItems(4), TAB(44), arrItems(5), TAB(47), arrItems(6))
                PrintLine(FNum, TAB(76), arrItems(7), TAB(77), arrItems(8), TAB(79), arrItems(9))
            Case "13"
                intSeqNum += 10
                Print(FNum, intSeqNum.ToString("000000") & "*13*" & arrItems(1), TAB(35), arrItems(2))
                PrintLine(FNum, TAB(51), arrItems(3), TAB(61), arrItems(4), TAB(71), arrItems(5))
            Case "25"
                intSeqNum += 10
                Print(FNum, intSeqNum.ToString("000000") & "*25*" & arrItems(1), TAB(15), arrItems(2))
                Print(FNum, TAB(25), arrItems(3), TAB(28), arrItems(4), TAB(31), arrItems(5))
                PrintLine(FNum, TAB(33), arrItems(6))
            Case "26"
                intSeqNum += 10
                PrintLine(FNum, intSeqNum.ToString("000000") & "*26*" & arrItems(1))
            Case "27"
                intSeqNum += 10
                Print(FNum, intSeqNum.ToString("000000") & "*27*" & arrItems(1), TAB(15), arrItems(2))
                Print(FNum, TAB(21), arrItems(3), TAB(25), arrItems(4), TAB(30), arrItems(5))
                Print(FNum, TAB(34), arrItems(6), TAB(35), arrItems(7), TAB(39), arrItems(8))
                Print(FNum, TAB(40), arrItems(9), TAB(43), arrItems(10), TAB(49), arrItems(11))
                PrintLine(FNum, TAB(51), arrItems(12), TAB(56), arrItems(13))
            Case "28"
                intSeqNum += 10
                Print(FNum, intSeqNum.ToString("000000") & "*28*" & arrItems(1), TAB(17), arrItems(2))
                Print(FNum, TAB(21), arrItems(3), TAB(24), arrItems(4), TAB(32), arrItems(5))
                Print(FNum, TAB(37), arrItems(6), TAB(38), arrItems(7), TAB(39), arrItems(8))
                PrintLine(FNum, TAB(40), arrItems(9), TAB(43), arrItems(10))
            Case "29"
                intSeqNum += 10
                PrintLine(FNum, intSeqNum.ToString("000000") & "*29*" & arrItems(1))
            Case "50"
                intSeqNum += 10
                ' Codes "50" and "52" use the same column layout and differ only in the code text.
                Print(FNum, intSeqNum.ToString("000000") & "*50*" & arrItems(1), TAB(15), arrItems(2))
                Print(FNum, TAB(20), arrItems(3), TAB(23), arrItems(4), TAB(26), arrItems(5))
                Print(FNum, TAB(30), arrItems(6), TAB(35), arrItems(7), TAB(41), arrItems(8))
                Print(FNum, TAB(45), arrItems(9), TAB(46), arrItems(10), TAB(50), arrItems(11))
                Print(FNum, TAB(54), arrItems(12), TAB(59), arrItems(13), TAB(60), arrItems(14))
                Print(FNum, TAB(62), arrItems(15), TAB(64), arrItems(16), TAB(73), arrItems(17))
                PrintLine(FNum, TAB(74), arrItems(18), TAB(77), arrItems(19))
            Case "52"
                intSeqNum += 10
                Print(FNum, intSeqNum.ToString("000000") & "*52*" & arrItems(1), TAB(15), arrItems(2))
                Print(FNum, TAB(20), arrItems(3), TAB(23), arrItems(4), TAB(26), arrItems(5))
                Print(FNum, TAB(30), arrItems(6), TAB(35), arrItems(7), TAB(41), arrItems(8))
                Print(FNum, TAB(45), arrItems(9), TAB(46), arrItems(10), TAB(50), arrItems(11))
                Print(FNum, TAB(54), arrItems(12), TAB(59), arrItems(13), TAB(60), arrItems(14))
                Print(FNum, TAB(62), arrItems(15), TAB(64), arrItems(16), TAB(73), arrItems(17))
                PrintLine(FNum, TAB(74), arrItems(18), TAB(77), arrItems(19))
            Case "55"
                intSeqNum += 10
                PrintLine(FNum, intSeqNum.ToString("000000") & "*55*" & arrItems(1))
            Case "70"
                intSeqNum += 10
                Print(FNum, intSeqNum.ToString("000000") & "*70*" & arrItems(1), TAB(14), arrItems(2))
                Print(FNum, TAB(17), arrItems(3), TAB(21), arrItems(4), TAB(23), arrItems(5))
                PrintLine(FNum, TAB(41), arrItems(6), TAB(63), arrItems(7), TAB(71), arrItems(8))
            Case "72"
                intSeqNum += 10
                Print(FNum, intSeqNum.ToString("000000") & "*72*" & arrItems(1), TAB(17), arrItems(2))
                PrintLine(FNum, TAB(45), arrItems(3))
            Case "80"
                intSeqNum += 10
                Print(FNum, intSeqNum.ToString("000000") & "*80*" & arrItems(1), TAB(15), arrItems(2))
                Print(FNum, TAB(45), arrItems(3), TAB(56), arrItems(4), TAB(57), arrItems(5))
                Print(FNum, TAB(69), arrItems(6), TAB(77), arrItems(7), TAB(79), arrItems(8))
                PrintLine(FNum, TAB(82), arrItems(9), TAB(83), arrItems(10))
            Case "86"
                intSeqNum += 10
                Print(FNum, intSeqNum.ToString("000000") & "*86*" & arrItems(1), TAB(17), arrItems(2))
                Print(FNum, TAB(24), arrItems(3), TAB(25), arrItems(4), TAB(27), arrItems(5))
                Print(FNum, TAB(28), arrItems(6), TAB(30), arrItems(7), TAB(36), arrItems(8))
                Print(FNum, TAB(43), arrItems(9), TAB(46), arrItems(10), TAB(53), arrItems(11))
                PrintLine(FNum, TAB(54), arrItems(12), TAB(56), arrItems(13), TAB(57), arrItems(14))
            Case "91"
                ' Codes 91 and 92 take their leading field from arrItems(1) instead of the
                ' counter, so the remaining fields shift up one index.
                Print(FNum, arrItems(1) & "*91*" & arrItems(2), TAB(21), arrItems(3), TAB(31), arrItems(4))
                PrintLine(FNum, TAB(41), arrItems(5), TAB(51), arrItems(6), TAB(65), arrItems(7))
            Case "92"
                Print(FNum, arrItems(1) & "*92*" & arrItems(2), TAB(17), arrItems(3), TAB(23), arrItems(4))
                Print(FNum, TAB(33), arrItems(5), TAB(43), arrItems(6), TAB(53), arrItems(7))
                PrintLine(FNum, TAB(67), arrItems(8))
            Case "93"
                ' Six spaces fill the sequence-number width so the "*93*" marker lines up with
                ' other records.
                PrintLine(FNum, Space(6) & "*93*" & arrItems(1), TAB(19), arrItems(2))
            Case "zz"
                intSeqNum += 10
                ' Unlike the other codes, no "*" follows the number, so arrItems(1) is written
                ' directly after the six digits.
                PrintLine(FNum, intSeqNum.ToString("000000") & arrItems(1))
        End Select
    End Sub
End Module
