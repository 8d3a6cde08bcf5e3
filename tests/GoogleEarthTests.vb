Imports System.Xml

' View > Google Earth: the .kml written beside the .des and the viewer started on it.
Public Class GoogleEarthTests

    <Fact>
    Public Sub ViewGoogleEarthWritesKmlOfStationsAndLinesAndStartsViewer()
        Dim strDir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(strDir)
        ' The space and the ampersand in the name must carry through to the .kml path, which is
        ' built by changing only the extension.
        DesFile = Path.Combine(strDir, "base & co.des")
        TraFileName = Path.Combine(strDir, "base & co.tra")
        ' WriteDes returns an empty string on success.
        Assert.Equal("", DesTests.WriteDes(DesFile))

        Dim frm As New frmMain
        ' No file is opened through the menus, so the menu item is enabled directly.
        frm.mnuViewGE.Enabled = True
        ' with no .tra the export stops with a message; the next one, with it, writes the .kml
        Using c As New ModalCloser
            frm.mnuViewGE.PerformClick()
            ' Two D records give lines from 001 to 002 and from 003 to 002, between the three
            ' stations of the .des.
            File.WriteAllText(TraFileName, "D00100020   30.0000" & vbCrLf & "D00300020   30.0000" & vbCrLf)
            frm.mnuViewGE.PerformClick()
            ' Only the first click, made with no .tra present, shows a message.
            Assert.Equal(1, c.Seen.Count)
            Assert.Contains("file not found!", c.Seen(0))
        End Using
        frm.Dispose()

        Dim strKml As String = Path.Combine(strDir, "base & co.kml")
        Dim doc As New XmlDocument
        doc.Load(strKml)
        Dim ns As New XmlNamespaceManager(doc.NameTable)
        ns.AddNamespace("k", "http://www.opengis.net/kml/2.2")
        ' Coords splits each coordinates node on spaces and then on commas, keeps longitude and
        ' latitude, rounds them to 6 places and flattens them: {lon, lat} for a Point, and four
        ' numbers for a two-point LineString.
        Dim Coords = Function(xpath As String) doc.SelectNodes(xpath, ns).Cast(Of XmlNode).
            Select(Function(n) n.InnerText.Split(" "c).Select(Function(p) p.Split(","c).Take(2).
            Select(Function(v) Math.Round(Double.Parse(v, Globalization.CultureInfo.InvariantCulture), 6))).
            SelectMany(Function(p) p).ToArray()).ToArray()
        Dim pts = Coords("//k:Placemark/k:Point/k:coordinates")
        Assert.Equal(3, pts.Length)
        Assert.Equal({-105.0, 39.75}, pts(0))
        Assert.Equal({-105.008333, 39.758333}, pts(1))
        Assert.Equal({-105.016667, 39.766667}, pts(2))
        Dim lines = Coords("//k:Placemark/k:LineString/k:coordinates")
        Assert.Equal(2, lines.Length)
        Assert.Equal({-105.0, 39.75, -105.008333, 39.758333}, lines(0))
        Assert.Equal({-105.008333, 39.758333, -105.016667, 39.766667}, lines(1))
        ' This is the fifth Placemark name in document order.
        Assert.Equal("CBL 100 - CBL 200", doc.SelectNodes("//k:Placemark/k:name", ns)(4).InnerText)

        ' the viewer program of the setting received the file
        Dim strLog As String = Path.Combine(Path.GetDirectoryName(GetSetting("Calibrate", "Settings", "GoogleEarthPath")), "opened.log")
        For i As Integer = 1 To 100 ' the viewer runs on its own: wait for its line
            ' LastOrDefault copes with a log that exists but is still empty.
            If File.Exists(strLog) AndAlso File.ReadAllLines(strLog).LastOrDefault() = strKml Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(strKml, File.ReadAllLines(strLog).Last())
        Directory.Delete(strDir, True)
    End Sub
End Class
