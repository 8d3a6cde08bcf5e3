Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' The .des station file: fixed-length random-access records of Len(Desc) bytes, read and
''' written through the global Desc. Record 1 is the header (SSNum "0000"), the stations follow
''' with their serial numbers (10, 20, 30...). Widths are those of the values the program puts in
''' them: "ddmmss.sssss" latitudes, "dddmmss.sssss" longitudes, 30-character designations (the
''' .dat station name), and the header DescriptiveText of ConvertOldToTra (project columns 1-138,
''' "A" record 139-419, "B" record 420-1190, 27 and 18 blank columns to 1235, then ten columns
''' each for the latitude and longitude shifts).
''' </summary>
Module modDesc

    Public Structure DescRecord
        <VBFixedString(4)> Public SSNum As String 'station serial number, "0000" in the header
        <VBFixedString(30)> Public Designation As String
        <VBFixedString(6)> Public PID As String
        <VBFixedString(12)> Public Latitude As String 'ddmmss.sssss
        <VBFixedString(13)> Public Longitude As String 'dddmmss.sssss
        <VBFixedString(1)> Public Hemi1 As String 'N or S
        <VBFixedString(1)> Public Hemi2 As String 'W or E
        <VBFixedString(10)> Public OHt As String 'orthometric height
        <VBFixedString(10)> Public GHt As String 'geoid height
        <VBFixedString(1)> Public HOrder As String
        <VBFixedString(1)> Public HClass As String
        <VBFixedString(1)> Public VOrder As String
        <VBFixedString(1)> Public VClass As String
        <VBFixedString(1)> Public HSource As String 'O, A or S (scaled)
        <VBFixedString(1)> Public VSource As String
        <VBFixedString(2)> Public SurfMkr As String 'monument code
        <VBFixedString(2)> Public SurfSet As String 'setting code
        <VBFixedString(50)> Public Stamping As String
        <VBFixedString(1)> Public StabOver As String 'stability
        <VBFixedString(1)> Public Condition As String
        <VBFixedString(2)> Public HDat As String '"83"
        <VBFixedString(2)> Public VDatum As String '"88"
        <VBFixedString(2)> Public EDatum As String '"80"
        <VBFixedString(2)> Public State As String
        <VBFixedString(25)> Public County As String
        <VBFixedString(2)> Public Country As String
        <VBFixedString(4)> Public SPCSZone1 As String
        <VBFixedString(6)> Public VMNum As String
        <VBFixedString(6)> Public VMNum2 As String
        <VBFixedString(6)> Public VMNum3 As String
        <VBFixedString(6)> Public VMNum4 As String
        <VBFixedString(1)> Public DRCode As String
        <VBFixedString(1)> Public RecCode As String
        <VBFixedString(8)> Public MonDate As String 'yyyyMMdd
        <VBFixedString(8)> Public RcvrDate As String 'yyyyMMdd
        <VBFixedString(3)> Public RcvrCOP As String
        <VBFixedString(3)> Public MonCOP As String
        <VBFixedString(6)> Public RcvrAgcySymbol As String
        <VBFixedString(4)> Public BoxScore As String
        <VBFixedString(10)> Public RecHistory As String
        <VBFixedString(80)> Public HistoricalText As String
        <VBFixedString(1255)> Public DescriptiveText As String
    End Structure

    Public Desc As DescRecord

    ''' <summary>
    ''' Fills Desc with the record of station ssn (0 = header); status 0 when found, 1 when the
    ''' station or the file is not there (Desc unchanged), the error number when the file cannot
    ''' be read. Searches the file itself, so no ReIndex is needed, and closes only its own file
    ''' number.
    ''' </summary>
    Public Sub ReadRecord(ByVal strFile As String, ByRef intStatus As Integer, ByVal intSSN As Integer)
        Dim F1 As Integer
        Dim lngRec As Integer
        On Error GoTo errorHandler
        intStatus = 1
        ' FileOpen would create a missing file
        If Not File.Exists(strFile) Then Exit Sub
        F1 = FreeFile()
        FileOpen(F1, strFile, OpenMode.Random, OpenAccess.Read, OpenShare.Shared, Len(Desc))
        lngRec = FindRecord(F1, intSSN)
        If lngRec > 0 Then
            FileGet(F1, Desc, lngRec)
            intStatus = 0
        End If
        FileClose(F1)
        Exit Sub
errorHandler:
        intStatus = Err.Number
        SaveErrorInfo(Err.Description, strFile, "modDesc", "ReadRecord")
        If F1 > 0 Then FileClose(F1)
    End Sub

    ''' <summary>
    ''' Writes Desc as station ssn. blnNew appends it (the header, ssn 0, starts the file anew);
    ''' otherwise the record of that station is rewritten in place, and nothing is written when the
    ''' station is not in the file.
    ''' </summary>
    Public Sub WriteRecord(ByVal strFile As String, ByVal intSSN As Integer, ByVal blnNew As Boolean, ByRef ErrMsg As String)
        Dim F1 As Integer
        Dim lngRec As Integer
        On Error GoTo errorHandler
        If blnNew And intSSN = 0 And File.Exists(strFile) Then Kill(strFile)
        F1 = FreeFile()
        FileOpen(F1, strFile, OpenMode.Random, OpenAccess.ReadWrite, OpenShare.Shared, Len(Desc))
        If blnNew Then
            lngRec = LOF(F1) \ Len(Desc) + 1
        Else
            lngRec = FindRecord(F1, intSSN)
        End If
        If lngRec > 0 Then FilePut(F1, Desc, lngRec)
        FileClose(F1)
        Exit Sub
errorHandler:
        ErrMsg = "Unable to write to " & strFile & ": " & Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modDesc", "WriteRecord")
        If F1 > 0 Then FileClose(F1)
    End Sub

    ''' <summary>
    ''' RecordNumber(ssn) = record of each station (header 1, 0 when absent), LowSSN the lowest
    ''' station above 0, HighSSN the highest (both 0 when there are no stations).
    ''' </summary>
    Public Sub ReIndex(ByVal strFile As String, ByRef ErrMsg As String)
        Dim F1 As Integer
        Dim lngRec As Integer
        Dim intSSN As Integer
        Dim Rec As New DescRecord
        On Error GoTo errorHandler
        Array.Clear(RecordNumber, 0, RecordNumber.Length)
        LowSSN = 0
        HighSSN = 0
        F1 = FreeFile()
        FileOpen(F1, strFile, OpenMode.Random, OpenAccess.Read, OpenShare.Shared, Len(Desc))
        For lngRec = 1 To LOF(F1) \ Len(Desc)
            FileGet(F1, Rec, lngRec)
            intSSN = Val(Rec.SSNum)
            RecordNumber(intSSN) = lngRec
            If intSSN > 0 Then
                If LowSSN = 0 Or intSSN < LowSSN Then LowSSN = intSSN
                If intSSN > HighSSN Then HighSSN = intSSN
            End If
        Next
        FileClose(F1)
        Exit Sub
errorHandler:
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modDesc", "ReIndex")
        If F1 > 0 Then FileClose(F1)
    End Sub

    ''' <summary>
    ''' ReIndex of the open .des file: LowSSN and HighSSN.
    ''' </summary>
    Public Sub GetHighestSSN(ByRef ErrMsg As String)
        ReIndex(DesFile, ErrMsg)
    End Sub

    ''' <summary>
    ''' Every field of Desc to spaces of its width (a field left Nothing is written as NULs).
    ''' </summary>
    Public Sub ClearDescVariable()
        Dim Rec As ValueType = New DescRecord 'ValueType, not Object: VB would copy an Object at each call
        For Each fld As Reflection.FieldInfo In GetType(DescRecord).GetFields()
            fld.SetValue(Rec, Space(CType(fld.GetCustomAttributes(GetType(VBFixedStringAttribute), False)(0), VBFixedStringAttribute).Length))
        Next
        Desc = Rec
    End Sub

    ''' <summary>
    ''' Positions of the stations of strFile in decimal degrees, LatArr(ssn) north positive and
    ''' LonArr(ssn) west positive. The first station with a position is the look-at point: lat0,
    ''' lon0 and index 0 hold its distance from the equator and from Greenwich, NSFlag and EWFlag
    ''' its hemispheres. StartPt is its latitude and EndPt the station latitude farthest from it (both
    ''' from the equator, as lat0); TotalStns counts the stations with a position.
    ''' </summary>
    Public Sub GetLatLonLimits(ByVal strFile As String, ByRef lat0 As Double, ByRef lon0 As Double, ByRef EndPt As Double,
                               ByRef TotalStns As Double, ByRef StartPt As Double, ByRef NSFlag As String, ByRef EWFlag As String,
                               ByRef LatArr() As Double, ByRef LonArr() As Double)
        Dim F1 As Integer
        Dim lngRec As Integer
        Dim intSSN As Integer
        Dim Rec As New DescRecord
        Dim dblLat, dblLon As Double
        On Error GoTo errorHandler
        TotalStns = 0
        F1 = FreeFile()
        FileOpen(F1, strFile, OpenMode.Random, OpenAccess.Read, OpenShare.Shared, Len(Desc))
        For lngRec = 1 To LOF(F1) \ Len(Desc)
            FileGet(F1, Rec, lngRec)
            intSSN = Val(Rec.SSNum)
            If intSSN > 0 And Trim(Rec.Latitude) <> "" And Trim(Rec.Longitude) <> "" Then
                dblLat = DMSToRad(Rec.Latitude) * 180 / Math.PI
                dblLon = DMSToRad(Rec.Longitude) * 180 / Math.PI
                LatArr(intSSN) = If(Rec.Hemi1 = "S", -dblLat, dblLat)
                LonArr(intSSN) = If(Rec.Hemi2 = "E", -dblLon, dblLon)
                If TotalStns = 0 Then
                    lat0 = dblLat
                    lon0 = dblLon
                    NSFlag = If(Rec.Hemi1 = "S", "S", "N")
                    EWFlag = If(Rec.Hemi2 = "E", "E", "W")
                    LatArr(0) = dblLat
                    LonArr(0) = dblLon
                    StartPt = dblLat
                    EndPt = dblLat
                ElseIf Math.Abs(dblLat - StartPt) > Math.Abs(EndPt - StartPt) Then
                    EndPt = dblLat
                End If
                TotalStns = TotalStns + 1
            End If
        Next
        FileClose(F1)
        Exit Sub
errorHandler:
        SaveErrorInfo(Err.Description, strFile, "modDesc", "GetLatLonLimits")
        If F1 > 0 Then FileClose(F1)
    End Sub

    ''' <summary>
    ''' Record number of station ssn in the open file F1, 0 when absent.
    ''' </summary>
    Private Function FindRecord(ByVal F1 As Integer, ByVal intSSN As Integer) As Integer
        Dim lngRec As Integer
        Dim Rec As New DescRecord
        For lngRec = 1 To LOF(F1) \ Len(Desc)
            FileGet(F1, Rec, lngRec)
            If Trim(Rec.SSNum) <> "" And Val(Rec.SSNum) = intSSN Then Return lngRec
        Next
        Return 0
    End Function
End Module
