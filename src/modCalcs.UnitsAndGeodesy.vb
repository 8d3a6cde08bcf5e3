Option Explicit On

Imports System.Globalization
Imports System.Math
Partial Module modCalcs

#Region "Units"
    ''' <summary>
    ''' Degrees Fahrenheit to degrees Celsius.
    ''' </summary>
    Public Function FtoC(ByVal dblF As Double) As Double
        Return (dblF - 32) * 5 / 9
    End Function

    ''' <summary>
    ''' Millibars (hPa) to millimetres of mercury (1 mmHg = 1.33322387415 mb).
    ''' </summary>
    Public Function MBToMM(ByVal dblMB As Double) As Double
        Return dblMB / 1.33322387415
    End Function

    ''' <summary>
    ''' Inches of mercury to millimetres of mercury.
    ''' </summary>
    Public Function INToMM(ByVal dblIN As Double) As Double
        Return dblIN * 25.4
    End Function

    ''' <summary>
    ''' Millimetres of mercury to millibars.
    ''' </summary>
    Public Function MMToMB(ByVal dblMM As Double) As Double
        Return dblMM * 1.33322387415
    End Function

    ''' <summary>
    ''' Pounds per square inch to millibars (1 psi = 68.9475729 mb).
    ''' </summary>
    Public Function PSIToMB(ByVal dblPSI As Double) As Double
        Return dblPSI * 68.9475729
    End Function

    ''' <summary>
    ''' Relative humidity in percent (0 to 100) from dry- and wet-bulb temperatures in degrees C,
    ''' by the psychrometer formula at standard pressure (1013.25 mb) with saturation vapour
    ''' pressures from the Magnus formula.
    ''' </summary>
    Public Function RelHumid(ByVal dblDryC As Double, ByVal dblWetC As Double) As Double
        Dim dblE As Double
        dblE = SatVapPress(dblWetC) - 0.000653 * (1 + 0.000944 * dblWetC) * 1013.25 * (dblDryC - dblWetC)
        Return Max(0, Min(100, 100 * dblE / SatVapPress(dblDryC)))
    End Function

    ''' <summary>
    ''' Wet-bulb temperature in degrees C for a dry-bulb temperature and a relative humidity in
    ''' percent: the inverse of RelHumid.
    ''' </summary>
    Public Function TWet(ByVal dblTempC As Double, ByVal dblRH As Double) As Double
        Dim dblLow As Double = dblTempC - 60
        Dim dblHigh As Double = dblTempC
        Dim dblMid As Double
        Dim i As Integer
        For i = 1 To 60
            dblMid = (dblLow + dblHigh) / 2
            If RelHumid(dblTempC, dblMid) < dblRH Then dblLow = dblMid Else dblHigh = dblMid
        Next i
        Return (dblLow + dblHigh) / 2
    End Function

    ''' <summary>
    ''' Saturation vapour pressure over water in mb at a temperature in degrees C (Magnus).
    ''' </summary>
    Private Function SatVapPress(ByVal dblTempC As Double) As Double
        Return 6.112 * Exp(17.62 * dblTempC / (243.12 + dblTempC))
    End Function
#End Region

#Region "Angles"
    ''' <summary>
    ''' DMS text to radians. Forms: packed DDMMSS.sssss or DDDMMSS.sssss (more than three digits
    ''' before the point: the last two are seconds, the two before minutes); spaced
    ''' "DD MM SS.s"; azimuth "DDD.MMSS" (three digits or fewer before the point). A leading "-"
    ''' negates; blank text gives 0.
    ''' </summary>
    Public Function DMSToRad(ByVal strDMS As String) As Double
        Return DegToRad(DMSToDeg(strDMS))
    End Function

    ''' <summary>
    ''' DMS text (the forms of DMSToRad) to decimal degrees.
    ''' </summary>
    Public Function DMSToDeg(ByVal strDMS As String) As Double
        Dim dblD, dblM, dblS As Double
        Dim blnNeg As Boolean
        SplitDMS(strDMS, dblD, dblM, dblS, blnNeg)
        DMSToDeg = dblD + dblM / 60 + dblS / 3600
        If blnNeg Then DMSToDeg = -DMSToDeg
    End Function

    ''' <summary>
    ''' Degrees to radians.
    ''' </summary>
    Public Function DegToRad(ByVal dblDeg As Double) As Double
        Return dblDeg * PI / 180
    End Function

    ''' <summary>
    ''' Radians to DMS text; see DegToDMS.
    ''' </summary>
    Public Sub RadToDMS(ByVal dblRad As Double, ByRef strDMS As String, ByVal intStyle As Integer,
                        ByVal intDecimals As Integer, ByVal blnDeg3 As Boolean, ByVal blnLon As Boolean)
        DegToDMS(dblRad * 180 / PI, strDMS, intStyle, intDecimals, blnDeg3, blnLon)
    End Sub

    ''' <summary>
    ''' Degrees to DMS text with intDecimals decimals of a second. Styles: 2 "DD MM SS.s",
    ''' 3 "DD-MM-SS.s", 4 (and any other) packed "DDMMSS.s". Degrees take three digits for a
    ''' longitude (blnLon) or a direction (blnDeg3), else two, with leading zeros; a negative
    ''' angle starts with "-".
    ''' </summary>
    Public Sub DegToDMS(ByVal dblDeg As Double, ByRef strDMS As String, ByVal intStyle As Integer,
                        ByVal intDecimals As Integer, ByVal blnDeg3 As Boolean, ByVal blnLon As Boolean)
        Dim dblSec As Double
        Dim dblD, dblM As Double
        Dim strD, strM, strS As String

        ' Rounding the whole angle in seconds first carries 59.99999" into the next minute.
        dblSec = Round(Abs(dblDeg) * 3600, intDecimals, MidpointRounding.AwayFromZero)
        dblD = Fix(dblSec / 3600)
        dblSec -= dblD * 3600
        dblM = Fix(dblSec / 60)
        dblSec -= dblM * 60
        strD = dblD.ToString(If(blnDeg3 Or blnLon, "000", "00"), CultureInfo.InvariantCulture)
        strM = dblM.ToString("00", CultureInfo.InvariantCulture)
        strS = dblSec.ToString("00" & If(intDecimals > 0, "." & New String("0"c, intDecimals), ""), CultureInfo.InvariantCulture)
        Select Case intStyle
            Case 2
                strDMS = strD & " " & strM & " " & strS
            Case 3
                strDMS = strD & "-" & strM & "-" & strS
            Case Else
                strDMS = strD & strM & strS
        End Select
        If dblDeg < 0 And dblSec + dblM + dblD > 0 Then strDMS = "-" & strDMS
    End Sub

    ''' <summary>
    ''' Splits DMS text into degrees, minutes and seconds (see DMSToRad). False when the text is
    ''' blank or holds anything but digits, one point, blanks and a leading sign.
    ''' </summary>
    Private Function SplitDMS(ByVal strDMS As String, ByRef dblD As Double, ByRef dblM As Double,
                              ByRef dblS As Double, ByRef blnNeg As Boolean) As Boolean
        Dim arrParts() As String
        Dim strInt, strFrac As String
        Dim intPos As Integer

        dblD = 0 : dblM = 0 : dblS = 0
        strDMS = Trim(RemNull(strDMS))
        blnNeg = Left(strDMS, 1) = "-"
        If blnNeg Or Left(strDMS, 1) = "+" Then strDMS = Trim(Mid(strDMS, 2))
        If strDMS = "" Then Return False

        If InStr(strDMS, " ") > 0 Then
            arrParts = strDMS.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            dblD = Val(arrParts(0))
            If UBound(arrParts) >= 1 Then dblM = Val(arrParts(1))
            If UBound(arrParts) >= 2 Then dblS = Val(arrParts(2))
            Return UBound(arrParts) <= 2 And strDMS Like "*[0-9]*" And Not strDMS Like "*[!0-9. ]*" _
                And Not strDMS Like "*.*.*"
        End If

        intPos = InStr(strDMS, ".")
        If intPos > 0 Then
            strInt = Left(strDMS, intPos - 1)
            strFrac = Mid(strDMS, intPos + 1)
        Else
            strInt = strDMS
            strFrac = ""
        End If
        If Len(strInt) > 3 Then
            dblS = Val(Right(strInt, 2) & "." & strFrac)
            dblM = Val(Mid(strInt, Len(strInt) - 3, 2))
            dblD = Val(Left(strInt, Len(strInt) - 4))
        Else
            strFrac = strFrac.PadRight(4, "0"c)
            dblD = Val(strInt)
            dblM = Val(Left(strFrac, 2))
            dblS = Val(Mid(strFrac, 3, 2) & "." & Mid(strFrac, 5))
        End If
        Return Not (strInt & strFrac) Like "*[!0-9]*" And strInt & strFrac <> ""
    End Function

    ''' <summary>
    ''' The USGS 7.5-minute quadrangle of a position given as DMS text (north latitude, west
    ''' longitude, as the .des file holds them): latitude degrees (2), longitude degrees (3), the
    ''' row letter A-H from the south and the column 1-8 from the east of the one-degree cell;
    ''' e.g. 38 53 23 N, 77 00 33 W gives "38077H1".
    ''' </summary>
    Public Function Quad(ByVal strLat As String, ByVal strLon As String) As String
        Dim dblLat As Double = DMSToDeg(strLat)
        Dim dblLon As Double = DMSToDeg(strLon)
        Return Fix(dblLat).ToString("00") & Fix(dblLon).ToString("000") &
            Chr(65 + CInt(Fix((dblLat - Fix(dblLat)) * 8))) & CStr(1 + CInt(Fix((dblLon - Fix(dblLon)) * 8)))
    End Function

    ''' <summary>
    ''' Latitude and longitude in decimal degrees (text, "." decimal, south and west negative) from
    ''' text such as "N 38 53.123 W 077 02.456", "N 38 53 23.1 W 77 0 32.6" or "N 36.123, W 79.456".
    ''' bFoundNE is True when both a latitude (N/S) and a longitude (E/W) letter were found;
    ''' ErrMsg when either position is missing.
    ''' </summary>
    Public Sub GetLatLonFromText(ByVal strText As String, ByRef strLat As String, ByRef strLon As String,
                                 ByRef bFoundNE As Boolean, ByRef ErrMsg As String)
        Dim arrTok() As String
        Dim lstLat As New List(Of Double)
        Dim lstLon As New List(Of Double)
        Dim lstCur As List(Of Double) = Nothing
        Dim strTok As String
        Dim intSignLat As Integer = 1
        Dim intSignLon As Integer = 1
        Dim blnLat, blnLon As Boolean

        ErrMsg = ""
        strLat = ""
        strLon = ""
        arrTok = UCase(Replace(strText, ",", " ")).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        For Each strTok In arrTok
            Select Case Left(strTok, 1)
                Case "N", "S"
                    blnLat = True
                    If strTok.StartsWith("S") Then intSignLat = -1
                    lstCur = lstLat
                    strTok = Mid(strTok, 2)
                Case "E", "W"
                    blnLon = True
                    If strTok.StartsWith("W") Then intSignLon = -1
                    lstCur = lstLon
                    strTok = Mid(strTok, 2)
            End Select
            If strTok <> "" And lstCur IsNot Nothing And IsNumeric(strTok) Then lstCur.Add(Val(strTok))
        Next
        bFoundNE = blnLat And blnLon
        If lstLat.Count = 0 Or lstLon.Count = 0 Then
            ErrMsg = "No latitude and longitude found!"
            Exit Sub
        End If
        strLat = (intSignLat * DegOfParts(lstLat)).ToString(CultureInfo.InvariantCulture)
        strLon = (intSignLon * DegOfParts(lstLon)).ToString(CultureInfo.InvariantCulture)
    End Sub

    Private Function DegOfParts(ByVal lstParts As List(Of Double)) As Double
        DegOfParts = lstParts(0)
        If lstParts.Count > 1 Then DegOfParts += lstParts(1) / 60
        If lstParts.Count > 2 Then DegOfParts += lstParts(2) / 3600
    End Function
#End Region

#Region "Geodesy"
    ' GRS 80 ellipsoid: semi-major axis (m) and flattening.
    Private Const GRS80_A As Double = 6378137.0#
    Private Const GRS80_F As Double = 1 / 298.257222101

    ''' <summary>
    ''' Inverse problem with longitudes positive west (as the .des file holds them): geodesic
    ''' azimuths (radians from north, clockwise) and distance (metres) between two points.
    ''' </summary>
    Public Sub GeoInv(ByVal dblLat1 As Double, ByVal dblLon1 As Double, ByVal dblLat2 As Double, ByVal dblLon2 As Double,
                      ByRef dblAz12 As Double, ByRef dblAz21 As Double, ByRef dblDist As Double)
        Dim strErr As String = ""
        GeoInv2(dblLat1, -dblLon1, dblLat2, -dblLon2, dblAz12, dblAz21, dblDist, strErr)
    End Sub

    ''' <summary>
    ''' Inverse problem on GRS 80 (Vincenty's iteration), longitudes positive east, radians:
    ''' forward azimuth at point 1, azimuth from point 2 back to point 1 (0 to 2 pi) and the
    ''' geodesic distance in metres. Equal points give 0. ErrMsg when the iteration does not
    ''' converge (nearly antipodal points).
    ''' </summary>
    Public Sub GeoInv2(ByVal dblLat1 As Double, ByVal dblLon1 As Double, ByVal dblLat2 As Double, ByVal dblLon2 As Double,
                       ByRef dblAz12 As Double, ByRef dblAz21 As Double, ByRef dblDist As Double, ByRef ErrMsg As String)
        Dim b As Double = GRS80_A * (1 - GRS80_F)
        Dim dblL, dblLam, dblLamPrev As Double
        Dim U1, U2, sinU1, cosU1, sinU2, cosU2 As Double
        Dim sinLam, cosLam, sinSig, cosSig, dblSig, sinAlf, cos2Alf, cos2SigM, C As Double
        Dim uSq, A, BB, dSig As Double
        Dim i As Integer

        ErrMsg = ""
        dblAz12 = 0 : dblAz21 = 0 : dblDist = 0
        dblL = NormPi(dblLon2 - dblLon1)
        U1 = Atan((1 - GRS80_F) * Tan(dblLat1))
        U2 = Atan((1 - GRS80_F) * Tan(dblLat2))
        sinU1 = Sin(U1) : cosU1 = Cos(U1)
        sinU2 = Sin(U2) : cosU2 = Cos(U2)
        dblLam = dblL
        For i = 1 To 200
            sinLam = Sin(dblLam) : cosLam = Cos(dblLam)
            sinSig = Sqrt((cosU2 * sinLam) ^ 2 + (cosU1 * sinU2 - sinU1 * cosU2 * cosLam) ^ 2)
            If sinSig = 0 Then Exit Sub
            cosSig = sinU1 * sinU2 + cosU1 * cosU2 * cosLam
            dblSig = Atan2(sinSig, cosSig)
            sinAlf = cosU1 * cosU2 * sinLam / sinSig
            cos2Alf = 1 - sinAlf ^ 2
            cos2SigM = If(cos2Alf <> 0, cosSig - 2 * sinU1 * sinU2 / cos2Alf, 0)
            C = GRS80_F / 16 * cos2Alf * (4 + GRS80_F * (4 - 3 * cos2Alf))
            dblLamPrev = dblLam
            dblLam = dblL + (1 - C) * GRS80_F * sinAlf *
                (dblSig + C * sinSig * (cos2SigM + C * cosSig * (-1 + 2 * cos2SigM ^ 2)))
            If Abs(dblLam - dblLamPrev) < 0.000000000001 Then Exit For
        Next i
        If i > 200 Then
            ErrMsg = "GeoInv2: no convergence (nearly antipodal points)"
            Exit Sub
        End If

        uSq = cos2Alf * (GRS80_A ^ 2 - b ^ 2) / b ^ 2
        A = 1 + uSq / 16384 * (4096 + uSq * (-768 + uSq * (320 - 175 * uSq)))
        BB = uSq / 1024 * (256 + uSq * (-128 + uSq * (74 - 47 * uSq)))
        dSig = BB * sinSig * (cos2SigM + BB / 4 * (cosSig * (-1 + 2 * cos2SigM ^ 2) -
            BB / 6 * cos2SigM * (-3 + 4 * sinSig ^ 2) * (-3 + 4 * cos2SigM ^ 2)))
        dblDist = b * A * (dblSig - dSig)
        dblAz12 = Norm2Pi(Atan2(cosU2 * sinLam, cosU1 * sinU2 - sinU1 * cosU2 * cosLam))
        dblAz21 = Norm2Pi(Atan2(cosU1 * sinLam, -sinU1 * cosU2 + cosU1 * sinU2 * cosLam) + PI)
    End Sub

    ''' <summary>
    ''' Direct problem on GRS 80 (Vincenty), longitudes positive east, radians and metres: the
    ''' point at dblDist along azimuth dblAz12 from point 1, and the azimuth from it back to
    ''' point 1.
    ''' </summary>
    Public Sub GeoFwd2(ByVal dblLat1 As Double, ByVal dblLon1 As Double, ByRef dblLat2 As Double, ByRef dblLon2 As Double,
                       ByVal dblAz12 As Double, ByRef dblAz21 As Double, ByVal dblDist As Double)
        Dim b As Double = GRS80_A * (1 - GRS80_F)
        Dim U1, sinU1, cosU1, sig1, sinAlf, cos2Alf, uSq, A, BB As Double
        Dim dblSig, dblSigPrev, sinSig, cosSig, cos2SigM, dSig, dblTmp, dblLam, C As Double
        Dim i As Integer

        U1 = Atan((1 - GRS80_F) * Tan(dblLat1))
        sinU1 = Sin(U1) : cosU1 = Cos(U1)
        sig1 = Atan2(Tan(U1), Cos(dblAz12))
        sinAlf = cosU1 * Sin(dblAz12)
        cos2Alf = 1 - sinAlf ^ 2
        uSq = cos2Alf * (GRS80_A ^ 2 - b ^ 2) / b ^ 2
        A = 1 + uSq / 16384 * (4096 + uSq * (-768 + uSq * (320 - 175 * uSq)))
        BB = uSq / 1024 * (256 + uSq * (-128 + uSq * (74 - 47 * uSq)))

        dblSig = dblDist / (b * A)
        For i = 1 To 200
            cos2SigM = Cos(2 * sig1 + dblSig)
            sinSig = Sin(dblSig) : cosSig = Cos(dblSig)
            dSig = BB * sinSig * (cos2SigM + BB / 4 * (cosSig * (-1 + 2 * cos2SigM ^ 2) -
                BB / 6 * cos2SigM * (-3 + 4 * sinSig ^ 2) * (-3 + 4 * cos2SigM ^ 2)))
            dblSigPrev = dblSig
            dblSig = dblDist / (b * A) + dSig
            If Abs(dblSig - dblSigPrev) < 0.000000000001 Then Exit For
        Next i
        cos2SigM = Cos(2 * sig1 + dblSig)
        sinSig = Sin(dblSig) : cosSig = Cos(dblSig)

        dblTmp = sinU1 * sinSig - cosU1 * cosSig * Cos(dblAz12)
        dblLat2 = Atan2(sinU1 * cosSig + cosU1 * sinSig * Cos(dblAz12), (1 - GRS80_F) * Sqrt(sinAlf ^ 2 + dblTmp ^ 2))
        dblLam = Atan2(sinSig * Sin(dblAz12), cosU1 * cosSig - sinU1 * sinSig * Cos(dblAz12))
        C = GRS80_F / 16 * cos2Alf * (4 + GRS80_F * (4 - 3 * cos2Alf))
        dblLon2 = dblLon1 + dblLam - (1 - C) * GRS80_F * sinAlf *
            (dblSig + C * sinSig * (cos2SigM + C * cosSig * (-1 + 2 * cos2SigM ^ 2)))
        dblAz21 = Norm2Pi(Atan2(sinAlf, -dblTmp) + PI)
    End Sub

    ''' <summary>
    ''' Radius of curvature (metres) of the GRS 80 ellipsoid at a latitude in an azimuth (radians):
    ''' Euler's formula from the meridian and prime-vertical radii.
    ''' </summary>
    Public Function EarthRad(ByVal dblLatRad As Double, ByVal dblAzRad As Double) As Double
        Dim e2 As Double = GRS80_F * (2 - GRS80_F)
        Dim W As Double = Sqrt(1 - e2 * Sin(dblLatRad) ^ 2)
        Dim M As Double = GRS80_A * (1 - e2) / W ^ 3
        Dim N As Double = GRS80_A / W
        Return M * N / (N * Cos(dblAzRad) ^ 2 + M * Sin(dblAzRad) ^ 2)
    End Function

    Private Function NormPi(ByVal dblAng As Double) As Double
        Do While dblAng > PI : dblAng -= 2 * PI : Loop
        Do While dblAng < -PI : dblAng += 2 * PI : Loop
        Return dblAng
    End Function

    Private Function Norm2Pi(ByVal dblAng As Double) As Double
        Do While dblAng >= 2 * PI : dblAng -= 2 * PI : Loop
        Do While dblAng < 0 : dblAng += 2 * PI : Loop
        Return dblAng
    End Function
#End Region

#Region "Statistics"
    ''' <summary>
    ''' Mean, sample standard deviation and count of the numeric entries of arrValues (blank
    ''' entries are skipped). dblTol is the tolerance the caller works to; every value counts. ErrMsg
    ''' is cleared, or set when there is no value.
    ''' </summary>
    Public Sub MnStdDev(ByRef arrValues() As String, ByVal dblTol As Double, ByRef dblMean As Double,
                        ByRef dblSD As Double, ByRef intN As Integer, ByRef ErrMsg As String)
        Dim dblSum As Double
        Dim dblSumSq As Double
        Dim strVal As String

        ErrMsg = ""
        dblMean = 0 : dblSD = 0 : intN = 0
        For Each strVal In arrValues
            If Trim(strVal) <> "" Then
                intN += 1
                dblSum += Val(strVal)
            End If
        Next
        If intN = 0 Then
            ErrMsg = "No values for the mean!"
            Exit Sub
        End If
        dblMean = dblSum / intN
        For Each strVal In arrValues
            If Trim(strVal) <> "" Then dblSumSq += (Val(strVal) - dblMean) ^ 2
        Next
        If intN > 1 Then dblSD = Sqrt(dblSumSq / (intN - 1))
    End Sub
#End Region

End Module
