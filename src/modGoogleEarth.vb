Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Globalization

''' <summary>
''' KML 2.2 writers for View > Google Earth. Each prints on the caller's open file number; the
''' caller writes the closing Document and kml tags. Text goes through XmlText, so the file is
''' plain ASCII whatever the code page FileOpen writes in.
''' </summary>
Module modGoogleEarth

    ''' <summary>
    ''' XML declaration, kml and Document with a name and description, the "StnPt" style of the
    ''' placemarks (icon and label scale strScale) and the "WhtLin" style of the lines.
    ''' </summary>
    Public Sub GoogleHdr(ByVal F1 As Integer, ByVal strScale As String)
        PrintLine(F1, "<?xml version=""1.0"" encoding=""UTF-8""?>")
        PrintLine(F1, "<kml xmlns=""http://www.opengis.net/kml/2.2"">")
        PrintLine(F1, "<Document>")
        PrintLine(F1, "<name>" & XmlText(Path.GetFileName(DesFile)) & "</name>")
        PrintLine(F1, "<description>" & XmlText("Stations and measured lines of " & DesFile) & "</description>")
        PrintLine(F1, "<Style id=""StnPt""><IconStyle><scale>" & XmlText(strScale) & "</scale></IconStyle>" &
                  "<LabelStyle><scale>" & XmlText(strScale) & "</scale></LabelStyle></Style>")
        PrintLine(F1, "<Style id=""WhtLin""><LineStyle><color>ffffffff</color><width>2</width></LineStyle></Style>")
    End Sub

    ''' <summary>
    ''' Where Google Earth looks first: decimal degrees (east and north positive), range in metres,
    ''' tilt and heading in degrees.
    ''' </summary>
    Public Sub GoogleLookAt(ByVal F1 As Integer, ByVal dblLat As Double, ByVal dblLon As Double, ByVal dblRange As Double,
                            ByVal dblTilt As Double, ByVal dblHeading As Double)
        PrintLine(F1, "<LookAt><longitude>" & KmlNum(dblLon) & "</longitude><latitude>" & KmlNum(dblLat) &
                  "</latitude><altitude>0</altitude><heading>" & KmlNum(dblHeading) & "</heading><tilt>" &
                  KmlNum(dblTilt) & "</tilt><range>" & KmlNum(dblRange) & "</range></LookAt>")
    End Sub

    ''' <summary>
    ''' One placemark at a station: strLat "ddmmss.sssss" and strLon "dddmmss.sssss" with their
    ''' hemispheres (S and W negative), the station's attributes in the description. The mark type,
    ''' the from list, the image name and the project folder the caller passes are not shown.
    ''' </summary>
    Public Sub GooglePlacePt(ByVal F1 As Integer, ByVal strName As String, ByVal strPID As String, ByVal strDesig As String,
                             ByVal strHemi1 As String, ByVal strLat As String, ByVal strHemi2 As String, ByVal strLon As String,
                             ByVal strOHt As String, ByVal strHOrder As String, ByVal strVOrder As String, ByVal strVSource As String,
                             ByVal strType As String, ByVal strNum As String, ByRef arrFrom() As String,
                             ByVal strSurfMkr As String, ByVal strSurfSet As String, ByVal strStamping As String,
                             ByVal strStab As String, ByVal strCond As String, ByVal strImage As String, ByVal strProjDir As String,
                             ByVal strVMNums As String, ByRef ErrMsg As String)
        Dim dblLat, dblLon As Double
        Dim strDescr As String

        dblLat = DMSToRad(strLat) * 180 / Math.PI
        dblLon = DMSToRad(strLon) * 180 / Math.PI
        If strHemi1 = "S" Then dblLat = -dblLat
        If strHemi2 = "W" Then dblLon = -dblLon
        ' The description is HTML: each value is escaped once for HTML, the whole once for XML.
        strDescr = "Station " & XmlText(Replace(strNum, "--", "")) & "<br>Designation: " & XmlText(strDesig) &
            "<br>PID: " & XmlText(strPID) &
            "<br>Latitude: " & XmlText(strLat & strHemi1) & "  Longitude: " & XmlText(strLon & strHemi2) &
            "<br>Height: " & XmlText(strOHt) & "  Horizontal order: " & XmlText(strHOrder) &
            "  Vertical order: " & XmlText(strVOrder) & "  Vertical source: " & XmlText(strVSource) &
            "<br>Marker: " & XmlText(strSurfMkr) & "  Setting: " & XmlText(strSurfSet) & "  Stamping: " & XmlText(strStamping) &
            "<br>Stability: " & XmlText(strStab) & "  Condition: " & XmlText(strCond) &
            "<br>VM numbers: " & XmlText(strVMNums)
        Try
            PrintLine(F1, "<Placemark>")
            PrintLine(F1, "<name>" & XmlText(strName) & "</name>")
            PrintLine(F1, "<description>" & XmlText(strDescr) & "</description>")
            PrintLine(F1, "<styleUrl>#StnPt</styleUrl>")
            PrintLine(F1, "<Point><coordinates>" & KmlNum(dblLon) & "," & KmlNum(dblLat) & ",0</coordinates></Point>")
            PrintLine(F1, "</Placemark>")
        Catch ex As Exception
            ErrMsg = "Unable to write to kml file!"
        End Try
    End Sub

    ''' <summary>
    ''' One line from point 1 to point 2 (decimal degrees, east and north positive) in style
    ''' strStyle; blnTessellate makes it follow the ground.
    ''' </summary>
    Public Sub GooglePlotLine(ByVal F1 As Integer, ByVal strName As String, ByVal dblLat1 As Double, ByVal dblLon1 As Double,
                              ByVal dblLat2 As Double, ByVal dblLon2 As Double, ByVal strStyle As String, ByRef ErrMsg As String,
                              ByVal blnTessellate As Boolean)
        Try
            PrintLine(F1, "<Placemark>")
            PrintLine(F1, "<name>" & XmlText(strName) & "</name>")
            PrintLine(F1, "<styleUrl>#" & XmlText(strStyle) & "</styleUrl>")
            PrintLine(F1, "<LineString><tessellate>" & If(blnTessellate, "1", "0") & "</tessellate><coordinates>" &
                      KmlNum(dblLon1) & "," & KmlNum(dblLat1) & ",0 " & KmlNum(dblLon2) & "," & KmlNum(dblLat2) &
                      ",0</coordinates></LineString>")
            PrintLine(F1, "</Placemark>")
        Catch ex As Exception
            ErrMsg = "Unable to write to kml file!"
        End Try
    End Sub

    ''' <summary>
    ''' Runs the Google Earth program with the .kml file. The program is the "GoogleEarthPath"
    ''' setting, by default where Google Earth Pro installs on Windows.
    ''' </summary>
    Public Sub StartGoogleEarth(ByVal strKMLFile As String, ByRef ErrMsg As String)
        Dim strProgram As String
        strProgram = GetSetting(My.Application.Info.Title, "Settings", "GoogleEarthPath",
                                "C:\Program Files\Google\Google Earth Pro\client\googleearth.exe")
        Try
            Process.Start(New ProcessStartInfo(strProgram, """" & strKMLFile & """") With {.UseShellExecute = False})
        Catch ex As Exception
            ErrMsg = "Unable to start Google Earth (" & strProgram & "): " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Text escaped for XML, characters above 127 as character references, control characters
    ''' (the NULs of unset .des fields) as spaces.
    ''' </summary>
    Private Function XmlText(ByVal strText As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In System.Security.SecurityElement.Escape(strText & "")
            If AscW(c) > 127 Then
                sb.Append("&#" & AscW(c) & ";")
            ElseIf AscW(c) < 32 Then
                sb.Append(" "c)
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString
    End Function

    Private Function KmlNum(ByVal dblValue As Double) As String
        Return dblValue.ToString("0.#########", CultureInfo.InvariantCulture)
    End Function
End Module
