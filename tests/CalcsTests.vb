' modCalcs: the formatting, angle, geodesy, unit and time-zone rules the records and jobs rest on.
Imports System.Globalization
Imports System.Threading

Public Class CalcsTests

    <Fact>
    Public Sub FormattingKeepsRecordColumns()
        Dim ciSaved As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            ' a culture with a decimal comma must not change the records
            Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
            Assert.Equal("   3.1416", Fmt(3.14159, "###0.0000")) ' padded to the mask width
            Assert.Equal("  7", Fmt(7S, "##0"))
            Assert.Equal("0012", Fmt(12, "0000"))
            Assert.Equal(" 104.9", Fmt("104.9", "###0.0")) ' numeric text, as the logger import passes
            Assert.Equal("  12.5", Fmt(12.5F, "###0.0"))
            Assert.Equal("     ", Fmt(Nothing, "##0.0")) ' an empty grid cell
            Assert.Equal("    ", Fmt("  ", "###0"))
            Assert.Equal("12345.0", Fmt(12345, "##0.0")) ' wider than the mask: never cut
            Assert.Equal(" 1.5", Fmt4(1.5, "#0.0"))
        Finally
            Thread.CurrentThread.CurrentCulture = ciSaved
        End Try
        Assert.Equal("AB  ", Fmt3("AB", 4))
        Assert.Equal("ABC", Fmt3("ABCDEF", 3))
        Assert.Equal("   ", Fmt3(Nothing, 3))
        Assert.Equal("  7", Fmt5("7", 3))
        Assert.Equal("123.46", Fmt2("123.456", 2))
        Assert.Equal(5S, NumDec("385323.12340", True))
        Assert.Equal(0S, NumDec("385323", True))
        Assert.Equal("AB C", RemNull("AB" & Chr(0) & "C"))
    End Sub

    <Fact>
    Public Sub AnglesReadAndWriteTheirForms()
        Dim dblRad As Double = (38 + 53 / 60 + 23.3 / 3600) * Math.PI / 180
        Dim strOut As String = ""
        Assert.Equal(dblRad, DMSToRad("385323.30000"), 12) ' packed latitude of the .des file
        Assert.Equal(dblRad, DMSToRad(" 38 53 23.3 "), 12) ' spaced
        Assert.Equal((77 + 0 / 60 + 32.6 / 3600) * Math.PI / 180, DMSToRad("0770032.60000"), 12) ' packed longitude
        Assert.Equal((123 + 45 / 60 + 30 / 3600) * Math.PI / 180, DMSToRad("123.4530"), 12) ' azimuth of a .dat file
        Assert.Equal(0.0, DMSToRad(""))
        ' style 4 packed, as Convert writes the .des positions back
        RadToDMS(dblRad, strOut, 4, 1, False, False)
        Assert.Equal("385323.3", strOut)
        RadToDMS((77 + 59 / 60 + 59.99999 / 3600) * Math.PI / 180, strOut, 4, 2, False, True)
        Assert.Equal("0780000.00", strOut) ' seconds carry into minutes and degrees
        Assert.True(IsValidDMS("385323.30000", 90))
        Assert.False(IsValidDMS("386023.3", 90)) ' 60 minutes
        Assert.False(IsValidDMS("0950000", 90))
        Assert.True(IsValidDMS("0950000", 360))
    End Sub

    <Fact>
    Public Sub GeodesicsOnGrs80()
        ' Reference by numerical integration of the geodesic equations on GRS 80 with a shooting
        ' solution (independent of Vincenty's series): 39 44 21 N 104 59 03 W to 34 03 08 N
        ' 118 14 37 W is 1337812.5709 m, azimuth 246.010476913 deg, back azimuth 58.017321923 deg.
        Dim lat1 As Double = DMSToRad("394421"), lon1 As Double = -DMSToRad("1045903")
        Dim lat2 As Double = DMSToRad("340308"), lon2 As Double = -DMSToRad("1181437")
        Dim az12, az21, dist As Double
        Dim ErrMsg As String = "old"
        GeoInv2(lat1, lon1, lat2, lon2, az12, az21, dist, ErrMsg)
        Assert.Equal("", ErrMsg)
        Assert.Equal(1337812.5709, dist, 3)
        Assert.Equal(246.010476913, az12 * 180 / Math.PI, 6)
        Assert.Equal(58.017321923, az21 * 180 / Math.PI, 6)
        ' GeoInv takes the longitudes positive west, as the .des file holds them
        GeoInv(lat1, -lon1, lat2, -lon2, az12, az21, dist)
        Assert.Equal(1337812.5709, dist, 3)
        ' the forward problem lands back on point 2
        Dim latF, lonF, azBack As Double
        GeoFwd2(lat1, lon1, latF, lonF, 246.010476913 * Math.PI / 180, azBack, 1337812.5709)
        Assert.Equal(lat2, latF, 9)
        Assert.Equal(lon2, lonF, 9)
        ' radius of curvature: meridian (az 0) and prime vertical (az 90) at 45 deg
        Assert.Equal(6367381.816, EarthRad(Math.PI / 4, 0), 2)
        Assert.Equal(6388838.290, EarthRad(Math.PI / 4, Math.PI / 2), 2)
    End Sub

    <Fact>
    Public Sub WeatherUnitsAndRanges()
        Assert.Equal(100.0, FtoC(212), 9)
        Assert.Equal(760.0, MBToMM(1013.25), 3)
        Assert.Equal(760.0, INToMM(29.92126), 3)
        Assert.Equal(1013.25, MMToMB(760), 3)
        Assert.Equal(1013.25, PSIToMB(14.69595), 2)
        ' each unit has its own range (421-788 mmHg): inches and millibars never overlap, so
        ' Convert can guess the unit of an unmarked reading
        Assert.True(isValidPress(421, "MM") And isValidPress(788, "MM"))
        Assert.False(isValidPress(420.9, "MM") Or isValidPress(788.1, "MM"))
        Assert.True(isValidPress(29.92, "IN") And isValidPress(1013.2, "MB"))
        Assert.False(isValidPress(1013.2, "IN") Or isValidPress(29.92, "MB") Or isValidPress(760, ""))
        Assert.True(IsValidTemp(55, "C") And IsValidTemp(-4, "F"))
        Assert.False(IsValidTemp(100, "C") Or IsValidTemp(-4.1, "F") Or IsValidTemp(20, ""))
        Assert.False(isValidHumid(100.1))
        Assert.Equal(100.0, RelHumid(20, 20), 6)
        Dim rh As Double = RelHumid(25, 18)
        Assert.InRange(rh, 49.0, 52.0)
        Assert.Equal(18.0, TWet(25, rh), 4)
    End Sub

    <Fact>
    Public Sub TimeZoneLetterInForceAtTheLocation()
        Dim strSaved As String = SupportFilePath
        Dim ErrMsg As String = ""
        Dim strState As String = "", strCountry As String = ""
        Dim strCode As String = "", strName As String = ""
        Dim blnDst As Boolean
        Try
            SupportFilePath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c) & "\" ' ends in "\" as in the program
            ' Convert reads the state name of a .dat file, then its country
            GetState("maryland", strState, ErrMsg)
            GetCountry(strState, strCountry)
            Assert.Equal("MD US", strState & " " & strCountry)
            GetTZ(strCountry, strState, "", #1/15/2020 10:00:00 AM#, strCode, strName, blnDst, ErrMsg)
            Assert.Equal("R EST False", strCode & " " & strName & " " & blnDst.ToString) ' UTC-5
            GetTZ(strCountry, strState, "", #7/15/2020 10:00:00 AM#, strCode, strName, blnDst, ErrMsg)
            Assert.Equal("Q EDT True", strCode & " " & strName & " " & blnDst.ToString) ' UTC-4
            Assert.Equal("", ErrMsg)
            GetTZ("US", "AZ", "", #7/15/2020#, strCode, strName, blnDst, ErrMsg)
            Assert.Equal("T", strCode) ' Arizona keeps MST in summer
            GetTZ("US", "FL", "ESCAMBIA", #3/8/2020 1:59:00 AM#, strCode, strName, blnDst, ErrMsg)
            Assert.Equal("S", strCode) ' a county line (CST) wins over its state's (EST)
            GetTZ("US", "FL", "", #3/8/2020 2:00:00 AM#, strCode, strName, blnDst, ErrMsg)
            Assert.Equal("Q", strCode) ' daylight time from 2:00 on the second Sunday of March
            GetTZ("US", "ZZ", "", #7/15/2020#, strCode, strName, blnDst, ErrMsg)
            Assert.NotEqual("", ErrMsg)
            Assert.Equal("", strCode)
            GetState("ATLANTIS", strState, ErrMsg)
            Assert.NotEqual("", ErrMsg)
        Finally
            SupportFilePath = strSaved
        End Try
    End Sub
End Class
