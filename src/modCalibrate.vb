Imports System.IO
Imports System.Math

Module modCalibrate
    Public blnManager As Boolean 'manager has been designated
    Public blnUnits As Boolean 'units has been designated
    Public blnWeather As Boolean 'weather has been designated
    Public BBKFileName As String
    Public RptFileName As String 'report file name
    Public gblDistUnits As String 'distance units for this session (C=Chains, M=Meters, I=International feet, U=US Survey feet)
    ''' <summary>
    ''' CompareMeasurements sets this to the instrument of each group it closes, so after that call
    ''' it holds the instrument of the last group.
    ''' </summary>
    Public gblIJSI As Short 'instrument JSI
    Public gblRJSI As Short 'reflector JSI
    Public gblComPort As String 'holds path assigned to Comm. Port
    Public gblTSTimeOut As Short                             'time out value for total station.
    Public gblTempUnits As String 'temperature units
    Public gblPressUnits As String 'pressure units
    Public gblWindUnits As String 'wind units
    Public gblObs As String 'observer's initials
    Public gblElev0MTS As Double 'elevation error in m per 100 m difference in elevation, from table 5 of F-544

    Public Sub CorrectSlopeDist(ByRef arrFile() As String, ByRef arrInst() As String, ByRef arrDesig() As String,
       ByRef arrElev() As Double, intInstNum As Integer, ByRef strBLDesig As String, ByRef strErrRpt As String)
        Dim X As Integer 'counter
        Dim intPt1, intPt2 As Integer 'points in arrFile
        Dim dblHiInstrum, dblHiRefl, dblAz12, dblAz21, D1, dblGeoDist As Double 'variables for work
        Dim dblLat(0 To 2), dblLon(0 To 2) As Double 'latitude, longitude in radians
        Dim DHorz, CorrSD As Double 'horizontal distance, corrected slope distance
        Dim strTemp As String
        Dim PPM, dblWavelength, dblRefIdx As Double
        Dim sngTemp(0 To 2) As Double 'temperature
        Dim sngPress(0 To 2) As Double 'pressure
        Dim sngHumid(0 To 2) As Double 'humidity

        strTemp = ""
        Dim strDesFile As String
        Dim intStatus As Integer

        strDesFile = DesFile
        ' ReadRecord fills the shared Desc structure, and every later call overwrites it, so its
        ' fields are copied out straight after each call. The record for LowSSN supplies
        ' arrElev(0), which is later passed to ReduceToHz as H0.
        ReadRecord(strDesFile, intStatus, LowSSN)
        arrElev(0) = Val(Desc.OHt) 'used to default height of instrument, if set.
        For X = LBound(arrFile) To UBound(arrFile)
            Select Case Left(arrFile(X), 1)
                Case "D"
                    ' 100 for temperature and 0 for pressure and humidity mark "not read" for each
                    ' end of the line. Slots 1 and 2 are reset for every D record. Slot 0, the
                    ' value actually used, is not reset, so when neither end gives a reading the
                    ' previous record's average stays in force (zero before any was set). A real
                    ' reading of exactly 100 also counts as not read.
                    sngTemp(1) = 100
                    sngTemp(2) = 100
                    sngPress(1) = 0
                    sngPress(2) = 0
                    sngHumid(1) = 0
                    sngHumid(2) = 0
                    ' Point numbers come from columns 2-5 and 6-9; Val turns a blank field into 0.
                    intPt1 = Val(Mid(arrFile(X), 2, 4))
                    intPt2 = Val(Mid(arrFile(X), 6, 4))
                    ' The instrument number in columns 46-48 decides which D records get their
                    ' points looked up and checked, and intInstNum 0 takes them all. Only this
                    ' lookup is filtered: the weather parsing and the reduction below run for
                    ' every D record.
                    If Val(Mid(arrFile(X), 46, 3)) = intInstNum Or intInstNum = 0 Then
                        'get designation, elevation, and lat/lon of first point
                        'same with 2nd point
                        ReadRecord(strDesFile, intStatus, intPt1)
                        ' A status of 0 means the record was found. The point's designation and
                        ' elevation go into the arrays, and its position, converted to radians,
                        ' goes into slot 1 for the geodetic inverse.
                        If intStatus = 0 Then
                            arrDesig(intPt1) = Trim(Desc.Designation)
                            arrElev(intPt1) = Val(Desc.OHt)
                            dblLat(1) = DMSToRad(Desc.Latitude)
                            dblLon(1) = DMSToRad(Desc.Longitude)
                            ' RemNull is applied before the blank test, so a designation padded
                            ' with null characters also counts as missing.
                            If Trim(RemNull(Desc.Designation)) = "" Then
                                strErrRpt = strErrRpt & "Point " & intPt1.ToString & " has no designation!" & vbCrLf
                            End If
                            ' Positions with source "O" or "A" pass without comment. "S" is
                            ' reported as scaled and any other code as no position. These are
                            ' warnings only, and the values are still used.
                            If Desc.HSource = "S" Then
                                strErrRpt = strErrRpt & "Point " & intPt1.ToString & " has a scaled position!" & vbCrLf
                            ElseIf Desc.HSource <> "O" And Desc.HSource <> "A" Then
                                strErrRpt = strErrRpt & "Point " & intPt1.ToString & " has no position!" & vbCrLf
                            End If
                            ' Elevations feed the height terms of ReduceToHz, so a zero or one
                            ' above 4000 m is reported, but the computation goes on with it.
                            If Val(Desc.OHt) = 0 Then
                                strErrRpt = strErrRpt & "Point " & intPt1.ToString & " has a zero elevation!" & vbCrLf
                            ElseIf Val(Desc.OHt) > 4000 Then
                                strErrRpt = strErrRpt & "Point " & intPt1.ToString & " has an elevation > 4000 meters!" & vbCrLf
                            End If
                        Else
                            strErrRpt = strErrRpt & "Point " & intPt1.ToString & " not found in description file!" & vbCrLf
                            ' dblAz12 is the azimuth argument later passed to ReduceToHz, so it needs
                            ' some value for EarthRad even when the point is missing.
                            dblLat(1) = PI / 4 'dummy values to continue computations
                            dblAz12 = PI / 4
                        End If
                        ' The second point gets the same checks. GeoInv runs only when both points
                        ' were found, producing dblAz12 for the earth-radius step; if point 2 is
                        ' missing, dblAz12 keeps whatever value it held before.
                        ReadRecord(strDesFile, intStatus, intPt2)
                        If intStatus = 0 Then
                            arrDesig(intPt2) = Trim(Desc.Designation)
                            dblLat(2) = DMSToRad(Desc.Latitude)
                            dblLon(2) = DMSToRad(Desc.Longitude)
                            arrElev(intPt2) = Val(Desc.OHt)
                            If Trim(RemNull(Desc.Designation)) = "" Then
                                strErrRpt = strErrRpt & "Point " & intPt2.ToString & " has no designation!" & vbCrLf
                            End If
                            If Desc.HSource = "S" Then
                                strErrRpt = strErrRpt & "Point " & intPt2.ToString & " has a scaled position!" & vbCrLf
                            ElseIf Desc.HSource <> "O" And Desc.HSource <> "A" Then
                                strErrRpt = strErrRpt & "Point " & intPt2.ToString & " has no position!" & vbCrLf
                            End If
                            If Val(Desc.OHt) = 0 Then
                                strErrRpt = strErrRpt & "Point " & intPt2.ToString & " has a zero elevation!" & vbCrLf
                            ElseIf Val(Desc.OHt) > 4000 Then
                                strErrRpt = strErrRpt & "Point " & intPt2.ToString & " has an elevation > 4000 meters!" & vbCrLf
                            End If
                            GeoInv(dblLat(1), dblLon(1), dblLat(2), dblLon(2), dblAz12, dblAz21, dblGeoDist)
                        Else
                            strErrRpt = strErrRpt & "Point " & intPt2.ToString & " not found in description file!" & vbCrLf
                        End If
                    End If
                    ' A W record directly after the D record is taken as the weather at the first
                    ' point, and one two lines on as the weather at the second. Temperature is in
                    ' columns 5-9 with its unit in 10, pressure in 12-17 with its unit in 18-19,
                    ' and humidity in 21-23. Fahrenheit is turned into Celsius, millibars or
                    ' inches into millimetres, and any other pressure unit is taken as
                    ' millimetres, which are the units RefIndex receives.
                    If UBound(arrFile) >= X + 1 Then 'if there is a W record
                        If Left(arrFile(X + 1), 1) = "W" Then
                            sngTemp(1) = Val(Mid(arrFile(X + 1), 5, 5))
                            If Mid(arrFile(X + 1), 10, 1) = "F" Then sngTemp(1) = FtoC(sngTemp(1))
                            If Not IsValidTemp(sngTemp(1), "C") Then strErrRpt = strErrRpt & "Invalid temperature:" & vbCrLf & arrFile(X + 1) & vbCrLf
                            sngPress(1) = Val(Mid(arrFile(X + 1), 12, 6))
                            If Mid(arrFile(X + 1), 18, 2) = "MB" Then
                                sngPress(1) = MBToMM(sngPress(1))
                            ElseIf Mid(arrFile(X + 1), 18, 2) = "IN" Then
                                sngPress(1) = INToMM(sngPress(1))
                            End If
                            If Not isValidPress(sngPress(1), "MM") Then strErrRpt = strErrRpt & "Invalid pressure:" & vbCrLf & arrFile(X + 1) & vbCrLf
                            sngHumid(1) = Val(Mid(arrFile(X + 1), 21, 3))
                            If Not isValidHumid(sngHumid(1)) Then strErrRpt = strErrRpt & "Invalid humidity:" & vbCrLf & arrFile(X + 1) & vbCrLf
                        End If
                    End If
                    If UBound(arrFile) >= X + 2 Then 'if there is a second W record
                        If Left(arrFile(X + 2), 1) = "W" Then
                            sngTemp(2) = Val(Mid(arrFile(X + 2), 5, 5))
                            If Mid(arrFile(X + 2), 10, 1) = "F" Then sngTemp(2) = FtoC(sngTemp(2))
                            If Not IsValidTemp(sngTemp(2), "C") Then strErrRpt = strErrRpt & "Invalid temperature:" & vbCrLf & arrFile(X + 2) & vbCrLf
                            sngPress(2) = Val(Mid(arrFile(X + 2), 12, 6))
                            If Mid(arrFile(X + 2), 18, 2) = "MB" Then
                                sngPress(2) = MBToMM(sngPress(2))
                            ElseIf Mid(arrFile(X + 2), 18, 2) = "IN" Then
                                sngPress(2) = INToMM(sngPress(2))
                            End If
                            If Not isValidPress(sngPress(2), "MM") Then strErrRpt = strErrRpt & "Invalid pressure:" & vbCrLf & arrFile(X + 2) & vbCrLf
                            sngHumid(2) = Val(Mid(arrFile(X + 2), 21, 3))
                            If Not isValidHumid(sngHumid(2)) Then strErrRpt = strErrRpt & "Invalid humidity:" & vbCrLf & arrFile(X + 2) & vbCrLf
                        End If
                    End If

                    ' Each quantity is averaged over both ends when both were read; otherwise the
                    ' one end that was read is used. Example: 18.0 at point 1 and 22.0 at point 2
                    ' give sngTemp(0) = 20.0, and with only point 1 read it is 18.0.
                    If sngTemp(1) <> 100 Then 'if a temperature was read for point 1...
                        If sngTemp(2) <> 100 Then 'and also a temperature for point 2
                            sngTemp(0) = (sngTemp(1) + sngTemp(2)) / 2 'use average for both points
                        Else
                            sngTemp(0) = sngTemp(1) 'or else use value for only point 1
                        End If
                    Else
                        If sngTemp(2) <> 100 Then
                            If sngTemp(1) <> 100 Then
                                sngTemp(0) = (sngTemp(1) + sngTemp(2)) / 2
                            Else
                                sngTemp(0) = sngTemp(2)
                            End If
                        Else
                            ' With no temperature at either end the record is reported: as invalid
                            ' when a W record stands two lines on, otherwise as not found. Error
                            ' records (column 40 "E") are exempt because they are skipped below.
                            If X + 2 < UBound(arrFile) Then 'if there IS another record
                                If Left(arrFile(X + 2), 1) = "W" Then
                                    strErrRpt = strErrRpt & "Invalid temperature:" & vbCrLf & arrFile(X + 2) & vbCrLf
                                Else
                                    If Mid(arrFile(X), 40, 1) <> "E" Then
                                        strErrRpt = strErrRpt & "Temperature not found:" & vbCrLf & arrFile(X) & vbCrLf
                                    End If
                                End If
                            Else
                                If Mid(arrFile(X), 40, 1) <> "E" Then
                                    strErrRpt = strErrRpt & "Temperature not found:" & vbCrLf & arrFile(X) & vbCrLf
                                End If
                            End If
                        End If
                    End If
                    ' Pressure follows the same rules, with 0 as the "not read" mark.
                    If sngPress(1) <> 0 Then
                        If sngPress(2) <> 0 Then
                            sngPress(0) = (sngPress(1) + sngPress(2)) / 2
                        Else
                            sngPress(0) = sngPress(1)
                        End If
                    Else
                        If sngPress(2) <> 0 Then
                            If sngPress(1) <> 0 Then
                                sngPress(0) = (sngPress(1) + sngPress(2)) / 2
                            Else
                                sngPress(0) = sngPress(2)
                            End If
                        Else
                            If X + 2 < UBound(arrFile) Then 'if there IS another record
                                If Left(arrFile(X + 2), 1) = "W" Then
                                    strErrRpt = strErrRpt & "Invalid pressure:" & vbCrLf & arrFile(X + 2) & vbCrLf
                                Else
                                    If Mid(arrFile(X), 40, 1) <> "E" Then
                                        strErrRpt = strErrRpt & "Pressure not found:" & vbCrLf & arrFile(X) & vbCrLf
                                    End If
                                End If
                            Else
                                If Mid(arrFile(X), 40, 1) <> "E" Then
                                    strErrRpt = strErrRpt & "Pressure not found:" & vbCrLf & arrFile(X) & vbCrLf
                                End If
                            End If
                        End If
                    End If
                    ' Humidity is averaged the same way, but missing humidity is never reported;
                    ' it only falls back to the default below.
                    If sngHumid(1) <> 0 Then
                        If sngHumid(2) <> 0 Then
                            sngHumid(0) = (sngHumid(1) + sngHumid(2)) / 2
                        Else
                            sngHumid(0) = sngHumid(1)
                        End If
                    Else
                        If sngHumid(2) <> 0 Then
                            If sngHumid(1) <> 0 Then
                                sngHumid(0) = (sngHumid(1) + sngHumid(2)) / 2
                            Else
                                sngHumid(0) = sngHumid(2)
                            End If
                        Else 'set to a "default" of 50% relative humidity.
                            sngHumid(0) = 50
                        End If
                    End If
                    'read sloped distance from arrFile, correct for PPM, reduce to horizontal
                    'and save the horizontal distance back into arrFile
                    If Mid(arrFile(X), 40, 1) = "U" Or Mid(arrFile(X), 40, 1) = " " Then
                        If Len(arrFile(X)) < 94 Then arrFile(X) = arrFile(X) & Space(94 - Len(strTemp))
                        ' Only records with a blank or "U" in column 40 are reduced. The raw slope
                        ' distance is read from columns 11-19, and the horizontal distance is
                        ' written back from column 20, which is where CompareMeasurements later
                        ' reads it. The PPM goes in from column 91.
                        D1 = Val(Mid(arrFile(X), 11, 9))
                        Debug.Print("Raw slope distance: " & Fmt(D1, "###0.0000"))
                        ' A distance of zero or over 2000 m is reported, but the record is still
                        ' corrected and reduced.
                        If D1 = 0 Or D1 > 2000 Then
                            strErrRpt = strErrRpt & "Invalid distance:" & vbCrLf & arrFile(X) & vbCrLf
                        End If
                        ' RefIndex returns 0 when any input is outside its accepted ranges, for
                        ' example on a first D record with no weather, where the averages are
                        ' still 0. The distance is then left uncorrected and the run goes on.
                        PPM = RefIndex(sngTemp(0), sngPress(0), sngHumid(0), dblWavelength, dblRefIdx) 'Calculate refractive index for wavelength
                        Debug.Print("PPM: " & Fmt(PPM, "##0.0"))
                        arrFile(X) = Left(arrFile(X), 90) & Fmt(PPM, "##0.0")
                        ' PPM is in parts per million of the distance: D1 = 1000.0000 m with PPM
                        ' 7.2 gives CorrSD = 1000 + 7.2 x 1000 x 10^-6 = 1000.0072 m.
                        CorrSD = D1 + ((PPM * D1) * 10 ^ -6)
                        Debug.Print("Corrected slope distance: " & Fmt(CorrSD, "###0.0000"))
                        ' The heights come from the last H record read, and arrElev(0) is the
                        ' reference height that the result is reduced to. dblAz12 holds the azimuth
                        ' from GeoInv, used only for the earth radius.
                        DHorz = ReduceToHz(dblLat(1), dblAz12, arrElev(0), arrElev(intPt1), dblHiInstrum, arrElev(intPt2), _
                           dblHiRefl, CorrSD)
                        Debug.Print("Horizontal distance: " & Fmt(DHorz, "###0.0000"))
                        Debug.Print("")
                        'insert horizontal distance after last known digit of slope distance
                        arrFile(X) = Left(arrFile(X), 19) & Fmt(DHorz, "###0.0000") & Mid(arrFile(X), 29)
                    ElseIf Mid(arrFile(X), 40, 1) = "E" Then 'an error record
                        'go on to next record
                    ElseIf Mid(arrFile(X), 40, 1) = "T" Then

                    End If

                ' H records set the heights used by every following D record until the next H
                ' record. Each height is the sum of two fields: instrument from columns 11-18 and
                ' 28-34, reflector from 20-27 and 35-41. A zero total is reported but still used.
                Case "H"
                    intPt1 = Val(Mid(arrFile(X), 2, 4))
                    intPt2 = Val(Mid(arrFile(X), 6, 4))
                    dblHiInstrum = Val(Mid(arrFile(X), 11, 8)) + Val(Mid(arrFile(X), 28, 7))
                    dblHiRefl = Val(Mid(arrFile(X), 20, 8)) + Val(Mid(arrFile(X), 35, 7))
                    If dblHiInstrum = 0 Then strErrRpt = strErrRpt & "Height of instrument above mark is zero!" _
                        & vbCrLf & arrFile(X) & vbCrLf
                    If dblHiRefl = 0 Then strErrRpt = strErrRpt & "Height of reflector above mark is zero!" _
                        & vbCrLf & arrFile(X) & vbCrLf

                Case "I"
                    arrInst(Val(Mid(arrFile(X), 46, 3))) = arrFile(X) 'arrInst holds all Info recs by instrument number
                    ' Only records with "8" in column 50 carry the refraction index (columns
                    ' 98-103) and the carrier wavelength (columns 115-120), and these stay in
                    ' force for all later D records. RefIndex compares the index with (Ng - 1) x
                    ' 10^6, so it is on that scale, and uses the wavelength as L, whose accepted
                    ' range there is 0 to 1.
                    If Mid(arrFile(X), 50, 1) = "8" Then
                        dblRefIdx = Val(Mid(arrFile(X), 98, 6)) 'read in index of refraction
                        If dblRefIdx < 253 Or dblRefIdx > 311 Then
                            strErrRpt = strErrRpt & "Invalid index of ref: " & dblRefIdx.ToString & vbCrLf & arrFile(X) & vbCrLf
                        End If
                        dblWavelength = Val(Mid(arrFile(X), 115, 6)) 'read in carrier wavelength
                        If dblWavelength < 0.55 Or dblWavelength > 0.91 Then
                            strErrRpt = strErrRpt & "Invalid carrier wavelength: " & dblWavelength.ToString & vbCrLf & arrFile(X) & vbCrLf
                        End If
                    End If
                ' The J record gives the baseline designation from columns 3-26 through
                ' strBLDesig; a later J record overwrites it.
                Case "J"
                    strBLDesig = Mid(arrFile(X), 3, 24)
                    If Trim(strBLDesig) = "" Then strErrRpt = strErrRpt & "No CBL designation!" & vbCrLf & arrFile(X) & vbCrLf
                Case Else

            End Select
        Next

    End Sub

    ''' <summary>
    ''' Builds (Ng - 1) x 10^6 from the carrier wavelength L, temperature t, pressure p and relative
    ''' humidity H, and returns the instrument's reference value n minus it, in parts per million.
    ''' CorrectSlopeDist passes degrees Celsius and millimetres. A positive result lengthens the
    ''' measured distance there.
    ''' </summary>
    Public Function RefIndex(t As Double, p As Double, H As Double, L As Double, n As Double) As Double 'Calculates the index of refraction for distance to ppm correction
        Dim b As Double = 0.003661
        ' Any input out of range returns 0, so the caller applies no correction at all rather than
        ' an extreme one. The pressure bounds of 421 to 788 are on the millimetre scale the
        ' callers pass.
        If t < -20 Or t > 55 Or p < 421 Or p > 788 Or H < 0 Or H > 100 Or L < 0 Or L > 1 Then Return 0 'knockout factors
        Dim es As Double, e As Double, Ns As Double, Ng As Double 'internal variables
        es = 10 ^ (8.07131 - 1730.63 / (233.426 + t)) 'saturation vapor pressure
        e = es * H / 100 'partial pressure of water vapor
        ' Ns depends only on the wavelength. For L = 0.86 the bracket is 2876.04 + 66.07 + 1.24 =
        ' 2943.35, so Ns - 1 = 0.000294335.
        Ns = 1 + ((2876.04 + (48.864 / L ^ 2) + (0.68 / L ^ 4)) * 10 ^ -7)
        ' Ng scales Ns - 1 for temperature through 1 + b*t and for pressure by p / 760, then
        ' subtracts a water-vapour term. Continuing with t = 20, p = 760 and H = 50: 1 + b*t =
        ' 1.07322 and the dry part is 274.25 ppm; es is about 17.47 and e about 8.74, giving 0.45
        ' ppm. So (Ng - 1) x 10^6 is about 273.81.
        Ng = 1 + ((Ns - 1) / (1 + (b * t))) * (p / 760) - (5.5 * e / (1 + (b * t))) * 10 ^ -8
        ' With n = 281 the example returns about 281 - 273.81 = 7.2 ppm.
        Return n - ((Ng - 1) * 10 ^ 6) 'return ppm correction
    End Function

    ''' <summary>
    ''' Turns a corrected slope distance D0 between two marks into a horizontal distance at the
    ''' reference height H0. The latitude and azimuth are used only to choose the earth radius
    ''' through EarthRad. H1 and H2 are the mark elevations, and Hi1 and Hi2 the instrument and
    ''' reflector heights above them.
    ''' </summary>
    Public Function ReduceToHz(ByVal PhiRad As Double, AzRad As Double, H0 As Double, H1 As Double, Hi1 As Double, _
        H2 As Double, Hi2 As Double, D0 As Double) As Double
        Dim k As Double = 0.18 'mean refraction coeff, for correcting curvature for arc
        Dim RadEarth, D5, HRInM, HTInM As Double
        Dim D5H, DHeight As Double
        RadEarth = EarthRad(PhiRad, AzRad)
        ' The refraction coefficient k shortens the path by a cubic term. For D0 = 1000 m and a
        ' radius near 6,371,000 m the term is 0.1476 x 10^9 / (12 x 4.059 x 10^13), about
        ' 0.0000003 m.
        D5 = D0 - (k - (k ^ 2)) * (D0 ^ 3 / (12 * RadEarth ^ 2)) 'reduce distance for pseudo-curvature
        ' The arc of radius R/k is replaced by its chord; the sine form gives a chord slightly
        ' shorter than D5.
        D5H = 2 * (RadEarth / k) * Sin(D5 / (2 * (RadEarth / k))) 'curvature (chord) correction
        ' HRInM and HTInM are the heights of the instrument and the reflector above H0. Their
        ' difference is removed from the chord by Pythagoras, and dividing by the two (1 + h/R)
        ' factors scales the result to height H0. If both ends sit at H0, the result is the chord
        ' itself.
        HRInM = H1 + Hi1 - H0
        HTInM = H2 + Hi2 - H0
        DHeight = HRInM - HTInM
        ' If DHeight is larger than D5H the argument is negative, and Math.Sqrt then returns NaN.
        ReduceToHz = Math.Sqrt((D5H ^ 2 - DHeight ^ 2) / ((1 + HRInM / RadEarth) * (1 + HTInM / RadEarth)))
    End Function

    ''' <summary>
    ''' Reverses the last step of ReduceToHz: it scales a horizontal distance D5 at height H0 up to
    ''' the mark heights H1 and H2 and adds their difference back, giving a mark-to-mark distance.
    ''' Unlike ReduceToHz it has no instrument heights and no curvature or refraction term. With H1
    ''' = H2 = H0 it returns D5 unchanged.
    ''' </summary>
    Public Function HZToMM(PhiRad As Double, AzRad As Double, D5 As Double, H0 As Double, H1 As Double, H2 As Double) As Double
        Dim RadEarth As Double
        RadEarth = EarthRad(PhiRad, AzRad) 'calculate earth radius in meters
        Return Math.Sqrt(D5 ^ 2 * (1 + (H1 - H0) / RadEarth) * (1 + (H2 - H0) / RadEarth) + (H1 - H2) ^ 2)
    End Function

    'Least squares adjustment of the distances measured between all pairs of points on a baseline.
    'Input is arrRD(1 to n), the reduced distances. The routine returns arrAHD(0 to n): arrAHD(0) is the adjusted
    'constant and arrAHD(1 to n) the adjusted horizontal distances; StdErr is the standard error in mm, and ErrMsg
    'an error message, if needed. n must be 3, 6, 10, 15, 21 or 28 (3 to 8 points).
    Public Sub AdjDistances(ByRef arrRD() As Double, ByRef arrAHD() As Double, ByRef StdErr As Double, ByRef ErrMsg As String)

        Dim i As Integer
        Dim n As Integer
        Dim V(), VSq() As Double
        Dim SumVSq As Double

        ' n is the upper bound, so arrRD(0) is ignored and the count must equal m(m-1)/2 for m = 3
        ' to 8 points. arrRD is ordered by from-point, then to-point; for four points that is 1-2,
        ' 1-3, 1-4, 2-3, 2-4, 3-4. This order is why each entry after those from point 1 is a
        ' difference of two distances from point 1.
        n = UBound(arrRD)
        ReDim V(0 To n), VSq(0 To n)
        ReDim arrAHD(0 To n)
        ErrMsg = ""

        ' Each case is the closed-form solution for its point count. It computes arrAHD(0) first,
        ' then the m - 1 distances from point 1, each of which uses arrAHD(0), and last the
        ' remaining distances as differences of those.
        Select Case n
            Case 3
                ' Three-point example: RD = 100.002, 200.001 and 100.003 give c = -(100.002 +
                ' 100.003 - 200.001) = -0.004, AHD(1) = 99.998, AHD(2) = 199.997 and AHD(3) =
                ' 99.999.
                arrAHD(0) = -1 * (arrRD(1) + arrRD(3) - arrRD(2))
                arrAHD(1) = 1 / 3 * (2 * arrAHD(0) + 2 * arrRD(1) + (arrRD(2) - arrRD(3)))
                arrAHD(2) = 1 / 3 * (4 * arrAHD(0) + 2 * arrRD(2) + (arrRD(1) + arrRD(3)))
                arrAHD(3) = arrAHD(2) - arrAHD(1)
            Case 6
                arrAHD(0) = -1 / 2 * (arrRD(1) + arrRD(4) + arrRD(6) - arrRD(3))
                arrAHD(1) = 1 / 4 * (2 * arrAHD(0) + 2 * arrRD(1) + (arrRD(2) - arrRD(4) + arrRD(3) - arrRD(5)))
                arrAHD(2) = 1 / 4 * (4 * arrAHD(0) + 2 * arrRD(2) + (arrRD(1) + arrRD(4) + arrRD(3) - arrRD(6)))
                arrAHD(3) = 1 / 4 * (6 * arrAHD(0) + 2 * arrRD(3) + (arrRD(1) + arrRD(5) + arrRD(2) + arrRD(6)))
                arrAHD(4) = arrAHD(2) - arrAHD(1)
                arrAHD(5) = arrAHD(3) - arrAHD(1)
                arrAHD(6) = arrAHD(3) - arrAHD(2)

            Case 10
                arrAHD(0) = -1 / 10 * (3 * (arrRD(1) + arrRD(5) + arrRD(8) + arrRD(10) - arrRD(4)) + _
                (arrRD(2) + arrRD(9) - arrRD(7) + arrRD(6) - arrRD(3)))
                arrAHD(1) = 1 / 5 * (2 * arrAHD(0) + 2 * arrRD(1) + (arrRD(2) - arrRD(5) + arrRD(3) - arrRD(6) + arrRD(4) - _
                    arrRD(7)))
                arrAHD(2) = 1 / 5 * (4 * arrAHD(0) + 2 * arrRD(2) + (arrRD(1) + arrRD(5) + arrRD(3) - arrRD(8) + arrRD(4) - _
                    arrRD(9)))
                arrAHD(3) = 1 / 5 * (6 * arrAHD(0) + 2 * arrRD(3) + (arrRD(1) + arrRD(6) + arrRD(2) + arrRD(8) + arrRD(4) - _
                    arrRD(10)))
                arrAHD(4) = 1 / 5 * (8 * arrAHD(0) + 2 * arrRD(4) + (arrRD(1) + arrRD(7) + arrRD(2) + arrRD(9) + arrRD(3) + _
                    arrRD(10)))
                arrAHD(5) = arrAHD(2) - arrAHD(1)
                arrAHD(6) = arrAHD(3) - arrAHD(1)
                arrAHD(7) = arrAHD(4) - arrAHD(1)
                arrAHD(8) = arrAHD(3) - arrAHD(2)
                arrAHD(9) = arrAHD(4) - arrAHD(2)
                arrAHD(10) = arrAHD(4) - arrAHD(3)
            Case 15
                arrAHD(0) = -1 / 10 * (2 * (arrRD(1) + arrRD(6) + arrRD(10) + arrRD(13) + arrRD(15) - arrRD(5)) + _
                (arrRD(2) + arrRD(11) - arrRD(4) + arrRD(7) + arrRD(14) - arrRD(9)))
                arrAHD(1) = 1 / 6 * (2 * arrAHD(0) + 2 * arrRD(1) + (arrRD(2) - arrRD(6) + arrRD(3) - arrRD(7) + arrRD(4) - _
                    arrRD(8) + arrRD(5) - arrRD(9)))
                arrAHD(2) = 1 / 6 * (4 * arrAHD(0) + 2 * arrRD(2) + (arrRD(1) + arrRD(6) + arrRD(3) - arrRD(10) + arrRD(4) - _
                    arrRD(11) + arrRD(5) - arrRD(12)))
                arrAHD(3) = 1 / 6 * (6 * arrAHD(0) + 2 * arrRD(3) + (arrRD(1) + arrRD(7) + arrRD(2) + arrRD(10) + arrRD(4) - _
                    arrRD(13) + arrRD(5) - arrRD(14)))
                arrAHD(4) = 1 / 6 * (8 * arrAHD(0) + 2 * arrRD(4) + (arrRD(1) + arrRD(8) + arrRD(2) + arrRD(11) + arrRD(3) + _
                    arrRD(13) + arrRD(5) - arrRD(15)))
                arrAHD(5) = 1 / 6 * (10 * arrAHD(0) + 2 * arrRD(5) + (arrRD(1) + arrRD(9) + arrRD(2) + arrRD(12) + arrRD(3) + _
                    arrRD(14) + arrRD(4) + arrRD(15)))
                arrAHD(6) = arrAHD(2) - arrAHD(1)
                arrAHD(7) = arrAHD(3) - arrAHD(1)
                arrAHD(8) = arrAHD(4) - arrAHD(1)
                arrAHD(9) = arrAHD(5) - arrAHD(1)
                arrAHD(10) = arrAHD(3) - arrAHD(2)
                arrAHD(11) = arrAHD(4) - arrAHD(2)
                arrAHD(12) = arrAHD(5) - arrAHD(2)
                arrAHD(13) = arrAHD(4) - arrAHD(3)
                arrAHD(14) = arrAHD(5) - arrAHD(3)
                arrAHD(15) = arrAHD(5) - arrAHD(4)
            Case 21
                arrAHD(0) = -1 / 35 * (5 * (arrRD(1) + arrRD(7) + arrRD(12) + arrRD(16) + arrRD(19) + arrRD(21) - arrRD(6)) + _
                    3 * (arrRD(2) + arrRD(13) + arrRD(20) - arrRD(11) + arrRD(8) + arrRD(17) - arrRD(5)) + (arrRD(3) + _
                    arrRD(18) - arrRD(15) + arrRD(14) - arrRD(10) + arrRD(9) - arrRD(4)))
                arrAHD(1) = 1 / 7 * (2 * arrAHD(0) + 2 * arrRD(1) + (arrRD(2) - arrRD(7) + arrRD(3) - arrRD(8) + arrRD(4) - _
                    arrRD(9) + arrRD(5) - arrRD(10) + arrRD(6) - arrRD(11)))
                arrAHD(2) = 1 / 7 * (4 * arrAHD(0) + 2 * arrRD(2) + (arrRD(1) + arrRD(7) + arrRD(3) - arrRD(12) + arrRD(4) - _
                    arrRD(13) + arrRD(5) - arrRD(14) + arrRD(6) - arrRD(15)))
                arrAHD(3) = 1 / 7 * (6 * arrAHD(0) + 2 * arrRD(3) + (arrRD(1) + arrRD(8) + arrRD(2) + arrRD(12) + arrRD(4) - _
                    arrRD(16) + arrRD(5) - arrRD(17) + arrRD(6) - arrRD(18)))
                arrAHD(4) = 1 / 7 * (8 * arrAHD(0) + 2 * arrRD(4) + (arrRD(1) + arrRD(9) + arrRD(2) + arrRD(13) + arrRD(3) + _
                    arrRD(16) + arrRD(5) - arrRD(19) + arrRD(6) - arrRD(20)))
                arrAHD(5) = 1 / 7 * (10 * arrAHD(0) + 2 * arrRD(5) + (arrRD(1) + arrRD(10) + arrRD(2) + arrRD(14) + arrRD(3) + _
                    arrRD(17) + arrRD(4) + arrRD(19) + arrRD(6) - arrRD(21)))
                arrAHD(6) = 1 / 7 * (12 * arrAHD(0) + 2 * arrRD(6) + (arrRD(1) + arrRD(11) + arrRD(2) + arrRD(15) + arrRD(3) + _
                    arrRD(18) + arrRD(4) + arrRD(20) + arrRD(5) + arrRD(21)))
                arrAHD(7) = arrAHD(2) - arrAHD(1)
                arrAHD(8) = arrAHD(3) - arrAHD(1)
                arrAHD(9) = arrAHD(4) - arrAHD(1)
                arrAHD(10) = arrAHD(5) - arrAHD(1)
                arrAHD(11) = arrAHD(6) - arrAHD(1)
                arrAHD(12) = arrAHD(3) - arrAHD(2)
                arrAHD(13) = arrAHD(4) - arrAHD(2)
                arrAHD(14) = arrAHD(5) - arrAHD(2)
                arrAHD(15) = arrAHD(6) - arrAHD(2)
                arrAHD(16) = arrAHD(4) - arrAHD(3)
                arrAHD(17) = arrAHD(5) - arrAHD(3)
                arrAHD(18) = arrAHD(6) - arrAHD(3)
                arrAHD(19) = arrAHD(5) - arrAHD(4)
                arrAHD(20) = arrAHD(6) - arrAHD(4)
                arrAHD(21) = arrAHD(6) - arrAHD(5)
            Case 28
                arrAHD(0) = -1 / 28 * (3 * (arrRD(1) + arrRD(8) + arrRD(14) + arrRD(19) + arrRD(23) + arrRD(26) + arrRD(28) - _
                    arrRD(7)) + 2 * (arrRD(2) + arrRD(15) + arrRD(24) - arrRD(6) + arrRD(9) + arrRD(20) + arrRD(27) - _
                    arrRD(13)) + (arrRD(3) + arrRD(21) - arrRD(12) + arrRD(10) + arrRD(25) - arrRD(18) + arrRD(16) - arrRD(5)))
                arrAHD(1) = 1 / 8 * (2 * arrAHD(0) + 2 * arrRD(1) + (arrRD(2) - arrRD(8) + arrRD(3) - arrRD(9) + arrRD(4) - _
                    arrRD(10) + arrRD(5) - arrRD(11) + arrRD(6) - arrRD(12) + arrRD(7) - arrRD(13)))
                arrAHD(2) = 1 / 8 * (4 * arrAHD(0) + 2 * arrRD(2) + (arrRD(1) + arrRD(8) + arrRD(3) - arrRD(14) + arrRD(4) - _
                    arrRD(15) + arrRD(5) - arrRD(16) + arrRD(6) - arrRD(17) + arrRD(7) - arrRD(18)))
                arrAHD(3) = 1 / 8 * (6 * arrAHD(0) + 2 * arrRD(3) + (arrRD(1) + arrRD(9) + arrRD(2) + arrRD(14) + arrRD(4) - _
                    arrRD(19) + arrRD(5) - arrRD(20) + arrRD(6) - arrRD(21) + arrRD(7) - arrRD(22)))
                arrAHD(4) = 1 / 8 * (8 * arrAHD(0) + 2 * arrRD(4) + (arrRD(1) + arrRD(10) + arrRD(2) + arrRD(15) + arrRD(3) + _
                    arrRD(19) + arrRD(5) - arrRD(23) + arrRD(6) - arrRD(24) + arrRD(7) - arrRD(25)))
                arrAHD(5) = 1 / 8 * (10 * arrAHD(0) + 2 * arrRD(5) + (arrRD(1) + arrRD(11) + arrRD(2) + arrRD(16) + arrRD(3) + _
                    arrRD(20) + arrRD(4) + arrRD(23) + arrRD(6) - arrRD(26) + arrRD(7) - arrRD(27)))
                arrAHD(6) = 1 / 8 * (12 * arrAHD(0) + 2 * arrRD(6) + (arrRD(1) + arrRD(12) + arrRD(2) + arrRD(17) + arrRD(3) + _
                    arrRD(21) + arrRD(4) + arrRD(24) + arrRD(5) + arrRD(26) + arrRD(7) - arrRD(28)))
                arrAHD(7) = 1 / 8 * (14 * arrAHD(0) + 2 * arrRD(7) + (arrRD(1) + arrRD(13) + arrRD(2) + arrRD(18) + arrRD(3) + _
                        arrRD(22) + arrRD(4) + arrRD(25) + arrRD(5) + arrRD(27) + arrRD(6) + arrRD(28)))
                arrAHD(8) = arrAHD(2) - arrAHD(1)
                arrAHD(9) = arrAHD(3) - arrAHD(1)
                arrAHD(10) = arrAHD(4) - arrAHD(1)
                arrAHD(11) = arrAHD(5) - arrAHD(1)
                arrAHD(12) = arrAHD(6) - arrAHD(1)
                arrAHD(13) = arrAHD(7) - arrAHD(1)
                arrAHD(14) = arrAHD(3) - arrAHD(2)
                arrAHD(15) = arrAHD(4) - arrAHD(2)
                arrAHD(16) = arrAHD(5) - arrAHD(2)
                arrAHD(17) = arrAHD(6) - arrAHD(2)
                arrAHD(18) = arrAHD(7) - arrAHD(2)
                arrAHD(19) = arrAHD(4) - arrAHD(3)
                arrAHD(20) = arrAHD(5) - arrAHD(3)
                arrAHD(21) = arrAHD(6) - arrAHD(3)
                arrAHD(22) = arrAHD(7) - arrAHD(3)
                arrAHD(23) = arrAHD(5) - arrAHD(4)
                arrAHD(24) = arrAHD(6) - arrAHD(4)
                arrAHD(25) = arrAHD(7) - arrAHD(4)
                arrAHD(26) = arrAHD(6) - arrAHD(5)
                arrAHD(27) = arrAHD(7) - arrAHD(5)
                arrAHD(28) = arrAHD(7) - arrAHD(6)

            ' Any other count sets ErrMsg and returns with arrAHD all zero from the ReDim and
            ' StdErr untouched.
            Case Else
                ErrMsg = "Invalid number of distances (" & n.ToString & ")" & vbCrLf & "Must be 3, 6, 10, 15, 21, or 28"
                ErrMsg = ErrMsg & vbCrLf & "Check for and remove 0 distance records, if present."
                Exit Sub
        End Select

        'Calculate residuals
        For i = 1 To n
            ' The model is measured distance + constant = adjusted distance, so each residual is
            ' the adjusted distance minus the measured one minus the constant, times 1000 to turn
            ' metres into millimetres. In the three-point example every residual is 0, because
            ' three distances fit three unknowns exactly, and StdErr comes out 0.
            V(i) = (arrAHD(i) - arrRD(i) - arrAHD(0)) * 1000 'residual in mm
            VSq(i) = V(i) ^ 2
            SumVSq = SumVSq + VSq(i)
        Next i
        StdErr = (Math.Sqrt(SumVSq / (n - 1))) 'standard error in mm
    End Sub

    ''' <summary>
    ''' Averages consecutive strings that share their first nine characters, taking the distance as
    ''' the number from character 10 on. The input must start at index 0 and be ordered so that
    ''' equal keys sit together. Each run becomes one entry of arrMnDist from index 1, and index 0
    ''' is unused. Example: two neighbouring strings with the same key and distances 100.001 and
    ''' 100.003 give one mean of 100.002. ErrMsg is never set.
    ''' </summary>
    Public Sub ComputeMeanDist(ByRef arrDist() As String, ByRef arrMnDist() As Double, ByRef ErrMsg As String)
        Dim i, count, n As Integer
        Dim dblSum As Double

        'compute mean distance(s) and put in arrMnDist
        For i = LBound(arrDist) To UBound(arrDist)
            ' At index 0 the output array is created afresh, which discards anything the caller
            ' passed in.
            If i = 0 Then 'first time through
                count = 1
                dblSum = Val(Mid(arrDist(i), 10))
                n = 1 'number of distinct distances
                ReDim arrMnDist(0 To n)
                arrMnDist(n) = dblSum
                Debug.Print(n.ToString & " " & arrMnDist(n).ToString)
            Else
                ' The running mean is rewritten after each addition, so the last entry is complete
                ' even though no step follows the final string.
                If Left(arrDist(i), 9) = Left(arrDist(i - 1), 9) Then
                    count = count + 1
                    dblSum = dblSum + Val(Mid(arrDist(i), 10))
                    arrMnDist(n) = dblSum / count
                Else
                    n = n + 1
                    ReDim Preserve arrMnDist(0 To n)
                    count = 1
                    dblSum = Val(Mid(arrDist(i), 10))
                    arrMnDist(n) = dblSum
                End If
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Returns the name of the town in Towns.txt, within state strState, that lies closest to the
    ''' given latitude and longitude in radians. It returns an empty string when no town qualifies.
    ''' </summary>
    Function NearestTown(strState As String, PhiRad As Double, LamRad As Double) As String
        Dim i As Integer
        Dim arrRawFile(0) As String
        Dim strInfo As String = ""
        Dim strErrMsg As String = ""
        Dim strTName As String
        Dim Dist0 As Double 'shortest distance found so far
        Dim strPath As String = SupportFilePath & "Towns.txt"

        FTA(strPath, arrRawFile, strInfo, strErrMsg, False)
        'Find the nearest town in the state
        strTName = ""
        ' Dist0 starts at 200000, so only towns closer than that can be chosen.
        Dist0 = 200000
        For i = LBound(arrRawFile) To UBound(arrRawFile)
            ' Town lines are fixed-width: the name in columns 1-28, a "-" in column 29 for
            ' southern latitudes, latitude degrees, minutes and seconds in 30-35, longitude in
            ' 36-42 and the state code in 46-47.
            If Mid(arrRawFile(i), 46, 2) = strState Then
                Dim dblLatInDeg, dblLongInDeg, Az12, Az21, Dist As Double
                Dim dblLatInRad, dblLongInRad As Double
                ' Degrees, minutes and seconds are summed: 38, 53 and 30 give 38 + 53/60 +
                ' 30/3600, about 38.8917 degrees.
                dblLatInDeg = Val(Mid(arrRawFile(i), 30, 2)) + Val(Mid(arrRawFile(i), 32, 2)) / 60 + Val(Mid(arrRawFile(i), _
                   34, 2)) / 3600
                If Mid(arrRawFile(i), 29, 1) = "-" Then dblLatInDeg = -dblLatInDeg
                dblLongInDeg = Val(Mid(arrRawFile(i), 36, 3)) + Val(Mid(arrRawFile(i), 39, 2)) / 60 + Val(Mid(arrRawFile(i), _
                   41, 2)) / 3600
                dblLatInRad = DegToRad(dblLatInDeg)
                dblLongInRad = DegToRad(dblLongInDeg)
                'Now get the distance between the town and the reference location (PhiRad, LamRad)
                GeoInv2(PhiRad, -LamRad, dblLatInRad, -dblLongInRad, Az12, Az21, Dist, strErrMsg)
                ' Keeps the smallest positive distance. Dist > 0 skips a zero result, and because
                ' the test is strict the earlier line wins a tie.
                If Dist > 0 And Dist < Dist0 Then
                    Dist0 = Dist
                    strTName = Trim(Left(arrRawFile(i), 28))
                End If
            End If
        Next i
        Return strTName
    End Function

    Public Sub ConvertOldToTra(ByVal strOldFName As String, ByRef ErrMsg As String)
        'Converts an old-format .dat file to a .tra file and, if no .des file is loaded,
        'writes a .des file with the points and their positions.

        Dim blnTZFlag, blnDoDescFile, blnSloped1 As Boolean
        Dim dblDist As Double
        Dim intPt1, intInstJSI As Integer
        Dim sngPress1, sngPress2, sngHumid As Single
        Dim dblDist2, dblLat1, dblLon1, dblLat2, dblLon2, dblAzFromPt2, dblDist3 As Double
        Dim intStatus As Integer
        Dim arrInRaw(0) As String
        Dim arrPtsName(0) As String
        Dim ShortDesig As String = ""
        Dim dblWavelength, dblRefIdx As Double
        Dim dtmTime As Date
        Dim R As Integer
        Dim RawSlopeDist As Double
        Dim strAccInfo As String = ""
        Dim i, intPt2, intReflJSI As Integer
        Dim strBRec As String = ""
        Dim strARec As String = ""
        Dim strPos As String = ""
        Dim strAz As String = ""
        Dim EqTab2Used As String = ""
        Dim strHumid As String = ""
        Dim strHPosDef As String = ""
        Dim sngElev, sngInstOffset, sngReflOffset, sngAvgTemp, sngAvgPress, sngPPM, sngInstHt, sngReflHt, sngTemp1 As Single
        Dim BWDCode As String = ""
        Dim strInfo As String = ""
        Dim TSCode As String = ""
        Dim strTraFile As String = ""
        Dim RefCode As String = ""
        Dim obsDate As String = ""
        Dim obsTime As String = ""
        Dim strChief As String = ""
        Dim PressCode As String = ""
        Dim sngTemp2 As Single
        Dim EqCode As String = ""
        Dim PtRemarks As String = ""
        Dim strTemp2 As String = ""
        Dim TempCode As String = ""
        Dim strTimeZone As String = ""
        Dim strTZName As String = ""
        Dim strWeatherCode As String = ""
        Dim EqTab1Used As String = ""

        ' An empty DesFile means no description file is loaded. blnDoDescFile then also controls
        ' the header record, the point records and the positions pass at the end.
        If DesFile = "" Then blnDoDescFile = True
        'Get the names of the new files
        If InStr(strOldFName, ".") > 0 Then
            ' The name is lowercased before ".dat" is replaced, so the new names are lowercase. A
            ' name with a dot but no ".dat" comes back unchanged, which the next test catches.
            strTraFile = Replace(LCase(strOldFName), ".dat", ".tra")
            If blnDoDescFile Then DesFile = Replace(LCase(strOldFName), ".dat", ".des")
        Else
            strTraFile = strOldFName & ".tra"
            If blnDoDescFile Then DesFile = strOldFName & ".des"
        End If

        ' Equal names mean the input was not a .dat file; stopping here keeps the output file from
        ' being opened over the input.
        If LCase(strTraFile) = LCase(strOldFName) Then
            ErrMsg = "Not an old format"
            Exit Sub
        End If

        'Old flat file
        FTA(strOldFName, arrInRaw, strInfo, ErrMsg, False)
        ' Both answers are uppercased. The party chief goes into the P record, and the agency into
        ' gblAgency and the description header.
        strChief = UCase(InputBox("Enter Party Chief Name:", "Convert .dat File", "Pat R. Surveyor"))
        gblAgency = UCase(InputBox("Enter Agency:", "Convert .dat File", "NGS"))
        If ErrMsg <> "" Then Exit Sub

        'Open the .tra file for writing
        R = FreeFile()
        ' FreeFile picks an unused file number. Opening for output replaces any existing .tra of
        ' that name, and FileClose after the loop closes it.
        FileOpen(R, strTraFile, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)

        'Retrieve some information that we will use for all subsequent records
        i = LBound(arrInRaw)
        ' The first line supplies the state name (columns 42-61), the county (22-41) and the
        ' baseline name for the J record (2-21). The globals set here are reused by GetTZ and the
        ' description records.
        GetState(Trim(Mid(arrInRaw(i), 42, 20)), gblState, ErrMsg)
        GetCountry(gblState, gblCountry)
        gblCounty = Trim(Mid(arrInRaw(i), 22, 20))
        PrintJRec(R, Trim(Mid(arrInRaw(i), 2, 20)), ErrMsg) 'print J record
        PrintPRec(R, strChief, "", gblState, "", ErrMsg) 'print P record
        ' The U record fixes the units for the rest of the file, and the data below are converted
        ' to match it; for example, pressures flagged "M" become millibars.
        PrintURec(R, "METERS", strHPosDef, "NAD83", "NAVD88", "C", "MB", "KPH", ErrMsg) 'print U record
        If blnDoDescFile Then
            ClearDescVariable()
            'Get the approximate position from the first lines of the file
            For i = LBound(arrInRaw) To 10
                If Mid(arrInRaw(i), 2, 12) = "APPROX. POS." Then
                    ' The 23 characters from column 37 hold latitude and longitude digits. A point
                    ' is inserted after the sixth latitude and the seventh longitude character,
                    ' and the hemispheres are fixed as north and west. Columns 60-66 form the
                    ' azimuth string, which the last pass uses to lay off the points.
                    strPos = Mid(arrInRaw(i), 37, 23)
                    Desc.Latitude = Left(strPos, 6) & "." & Mid(strPos, 7, 5)
                    Desc.Hemi1 = "N"
                    Desc.Longitude = Mid(strPos, 12, 7) & "." & Mid(strPos, 19, 5)
                    Desc.Hemi2 = "W"
                    Desc.OHt = Space(10)
                    Desc.RcvrCOP = Fmt3(gblCOP, 3)
                    strAz = Mid(arrInRaw(i), 60, 3) & "." & Mid(arrInRaw(i), 63, 4)
                End If
            Next
            Desc.MonDate = Space(8)
            ' The first six characters of arrInRaw(15) give the date. A two-digit year above 50
            ' gets the prefix "19", otherwise "20".
            If UBound(arrInRaw) > 15 Then
                If Val(Left(arrInRaw(15), 2)) > 50 Then
                    Desc.RcvrDate = "19" & Left(arrInRaw(15), 6)
                Else
                    Desc.RcvrDate = "20" & Left(arrInRaw(15), 6)
                End If
            End If
            ' An empty accession on the data-set form is filled with a default type and the number
            ' from columns 2-6 of arrInRaw(1). The form's fields are then packed at fixed widths
            ' into strAccInfo.
            If Trim(My.Forms.frmDataSet.txtAccession.Text) = "" Then
                My.Forms.frmDataSet.cboAccType.Text = "GTZ"
                My.Forms.frmDataSet.txtAccession.Text = Mid(arrInRaw(1), 2, 5)
            End If
            strAccInfo = Space(34) & Fmt3(My.Forms.frmDataSet.cboAccType.Text, 3) & Fmt3(My.Forms.frmDataSet.txtAccession.Text, 8) _
                & Fmt3(My.Forms.frmDataSet.txtLine.Text, 4) & Fmt3(My.Forms.frmDataSet.txtJobCode.Text, 2) _
                & Fmt3(My.Forms.frmDataSet.cboAgcyGrp.Text, 1) & Fmt3(My.Forms.frmDataSet.cboAgency.Text, 6) _
                & Fmt3(My.Forms.frmDataSet.txtAgcyName.Text, 80)
            strARec = "A" & Fmt3(Mid(arrInRaw(LBound(arrInRaw)), 2, 20), 280)
            strBRec = "B" & Fmt3("TRANSLATED FROM A DAT FILE", 770)
            Desc.SSNum = "0000"
            Desc.State = gblState
            Desc.County = gblCounty
            Desc.Country = gblCountry
            Desc.RcvrAgcySymbol = gblAgency
            Desc.RcvrCOP = gblObs
            ' DescriptiveText is a fixed-width join of the accession block, the A and B records,
            ' padding and the shift globals, so its pieces must keep their widths.
            Desc.DescriptiveText = strAccInfo & strARec & strBRec & Space(27) & Space(18) & gblLatShift & gblLonShift
            Desc.VDatum = "88"
            Desc.HClass = " "
            Desc.VOrder = " "
            Desc.VClass = " "
            gblVOrder = " "
            gblVClass = " "
            Desc.BoxScore = Format(LastSSN, "0000")
            Desc.HDat = "83"
            Desc.EDatum = "80"
            Desc.RecHistory = ""
            Desc.HistoricalText = ""
            ' Record 0 is the header. Point records follow at 10, 20 and so on as they are read.
            WriteRecord(DesFile, 0, blnDoDescFile, ErrMsg)
            blnDoDescFile = True
        End If
        'Now loop through rest of file, converting data records
        For i = LBound(arrInRaw) + 1 To UBound(arrInRaw)
            ' Records are told apart by their first character: an empty line, a space (point), P,
            ' R, or anything else as a data record.
            Select Case Left(arrInRaw(i), 1)
                Case ""
                    Continue For
                Case " " 'point record
                    ' Point records need a digit in column 2. Points are numbered in order of
                    ' appearance and written as number x 10, so the third point becomes 30. Data
                    ' records multiply their point numbers by 10 the same way, so they must follow
                    ' the same numbering.
                    If IsNumeric(Mid(arrInRaw(i), 2, 1)) Then
                        ShortDesig = Mid(arrInRaw(i), 2, 5)
                        intPt1 = intPt1 + 1
                        ReDim Preserve arrPtsName(0 To intPt1)
                        PtRemarks = Mid(arrInRaw(i), 7, 30) 'station name
                        ' The elevation joins columns 60-63 and 64-66 with a point, so "0123" and
                        ' "456" give 123.456.
                        sngElev = Val(Mid(arrInRaw(i), 60, 4) & "." & Mid(arrInRaw(i), 64, 3))
                        PrintTRec(R, intPt1 * 10, PtRemarks, ErrMsg)
                        printCRec(R, intPt1 * 10, 0, 0, sngElev, "", 0, ErrMsg)
                        If blnDoDescFile Then
                            Desc.SSNum = Fmt(intPt1 * 10, "0000")
                            Desc.DRCode = "R"
                            Desc.RecCode = "M"
                            Desc.Designation = PtRemarks
                            Desc.OHt = Fmt(sngElev, "###0.000")
                            Desc.Condition = "G"
                            Desc.HSource = "O"
                            WriteRecord(DesFile, intPt1 * 10, blnDoDescFile, ErrMsg)
                        End If
                    End If
                Case "P" 'get instrument recs
                    PtRemarks = Mid(arrInRaw(i), 4, 6)
                    intInstJSI = 0
                    GetEquipData(intInstJSI, PtRemarks, ErrMsg)
                    If ErrMsg <> "" Then Exit Sub
                    PrintIRec(R, intInstJSI, ErrMsg)
                    If ErrMsg <> "" Then Exit Sub
                Case "R" 'get reflector recs
                    PtRemarks = Mid(arrInRaw(i), 4, 6)
                    If Len(PtRemarks) < 6 Then PtRemarks = PtRemarks & Space(6 - Len(PtRemarks))
                    intReflJSI = 0
                    GetEquipData(intReflJSI, PtRemarks, ErrMsg)
                    If ErrMsg <> "" Then Exit Sub
                    PrintIRec(R, intReflJSI, ErrMsg)
                    If ErrMsg <> "" Then Exit Sub
                    blnSloped1 = True
                Case Else 'data record
                    ' Data records at indices up to 5 are skipped.
                    If i > 5 Then
                        'Get to and from pts, date, time, heights, instrument and reflector
                        intPt1 = Val(Left(arrInRaw(i), 2))
                        intPt2 = Val(Mid(arrInRaw(i), 3, 2))
                        obsDate = Mid(arrInRaw(i), 5, 2) & "-" & Mid(arrInRaw(i), 7, 2) & "-"
                        ' Two-digit years below 50 are placed in the 2000s, the others in the
                        ' 1900s.
                        If Val(Mid(arrInRaw(i), 9, 2)) < 50 Then
                            obsDate = obsDate & "20" & Mid(arrInRaw(i), 9, 2)
                        Else
                            obsDate = obsDate & "19" & Mid(arrInRaw(i), 9, 2)
                        End If
                        obsTime = Mid(arrInRaw(i), 11, 2) & ":" & Mid(arrInRaw(i), 13, 2) & ":00" 'no seconds available
                        PtRemarks = "#" & obsDate & " " & obsTime & "#"
                        dtmTime = CDate(PtRemarks)
                        GetTZ(gblCountry, gblState, gblCounty, dtmTime, strTimeZone, strTZName, blnTZFlag, ErrMsg)
                        TSCode = Mid(arrInRaw(i), 17, 6)
                        ' Heights are metres plus millimetres, so "01" and "523" give 1.523.
                        sngInstHt = Val(Mid(arrInRaw(i), 35, 2)) + Val(Mid(arrInRaw(i), 37, 3) / 1000)
                        RefCode = Mid(arrInRaw(i), 42, 6)
                        sngReflHt = Val(Mid(arrInRaw(i), 60, 2)) + Val(Mid(arrInRaw(i), 62, 3) / 1000)
                        ' The slope distance joins columns 65-68 and 69-73 with a point. CDbl is
                        ' used here rather than Val, so a field that cannot be parsed raises an
                        ' exception.
                        RawSlopeDist = CDbl(Mid(arrInRaw(i), 65, 4) & "." & Mid(arrInRaw(i), 69, 5))
                        intInstJSI = 0
                        PtRemarks = TSCode
                        GetEquipData(intInstJSI, PtRemarks, ErrMsg)
                        ' PtRemarks went in as the instrument code and is now read as the
                        ' equipment record. The offset in its columns 81-86 is taken off the
                        ' height and kept separately for the H record.
                        sngInstHt = sngInstHt - Val(Mid(PtRemarks, 81, 6))
                        sngInstOffset = Val(Mid(PtRemarks, 81, 6))
                        ' The refraction index and the carrier wavelength come from the same columns
                        ' that CorrectSlopeDist reads them from.
                        dblRefIdx = Val(Mid(PtRemarks, 98, 6))
                        dblWavelength = Val(Mid(PtRemarks, 115, 6))
                        intReflJSI = 0
                        PtRemarks = RefCode
                        GetEquipData(intReflJSI, PtRemarks, ErrMsg)
                        If Not blnSloped1 Then
                            PrintIRec(R, intReflJSI, ErrMsg)
                            If ErrMsg <> "" Then Exit Sub
                            blnSloped1 = True
                        End If
                        sngReflHt = sngReflHt - Val(Mid(PtRemarks, 81, 6))
                        sngReflOffset = Val(Mid(PtRemarks, 81, 6))
                        ' Column 74 gives the code for the D record: blank becomes "U", H, G and R
                        ' are copied, and "S" or any other value keeps the previous record's code.
                        Select Case Mid(arrInRaw(i), 74, 1)
                            Case " "
                                BWDCode = "U"
                            Case "S"
                            Case "H"
                                BWDCode = "H"
                            Case "G"
                                BWDCode = "G"
                            Case "R"
                                BWDCode = "R"
                        End Select
                        ' A "1" in column 80 means the next line is a W record. i is advanced
                        ' here, so the loop's own step then skips that line.
                        If Mid(arrInRaw(i), 80, 1) = 1 Then 'if there is a W record
                            i = i + 1
                            sngTemp1 = Val(Mid(arrInRaw(i), 16, 3) & "." & Mid(arrInRaw(i), 19, 1))
                            If Mid(arrInRaw(i), 20, 1) = "F" Then sngTemp1 = FtoC(sngTemp1)
                            sngTemp2 = Val(Mid(arrInRaw(i), 22, 3) & "." & Mid(arrInRaw(i), 25, 1))
                            If Mid(arrInRaw(i), 26, 1) = "F" Then sngTemp2 = FtoC(sngTemp2)
                            ' Relative humidity is derived by RelHumid from the two temperatures
                            ' in columns 16-19 and 22-25, each converted from Fahrenheit when
                            ' flagged.
                            sngHumid = RelHumid(sngTemp1, sngTemp2)
                            strHumid = Fmt(sngHumid, "#00")
                            ' Weather for point 1: the temperature text comes from columns 28-31
                            ' (kept in PtRemarks) and the pressure from 33-38. A blank pressure
                            ' unit is inferred by trying inches first, then millibars, and "M"
                            ' values are converted to millibars.
                            PtRemarks = Mid(arrInRaw(i), 28, 3) & "." & Mid(arrInRaw(i), 31, 1)
                            TempCode = Mid(arrInRaw(i), 32, 1)
                            If TempCode = " " Then TempCode = "C"
                            sngPress1 = Val(Mid(arrInRaw(i), 33, 4) & "." & Mid(arrInRaw(i), 37, 2))
                            PressCode = Mid(arrInRaw(i), 39, 1)
                            If PressCode = " " Then
                                If isValidPress(sngPress1, "IN") Then
                                    PressCode = "IN"
                                ElseIf isValidPress(sngPress1, "MB") Then
                                    PressCode = "MB"
                                End If
                            ElseIf PressCode = "M" Then
                                sngPress1 = MMToMB(sngPress1)
                                PressCode = "MB"
                            End If
                            ' Point 2 uses columns 41-44 and 46-51 by the same rules. TempCode and
                            ' PressCode now hold the second point's codes, and both W records and
                            ' the averaged pressure use them.
                            strTemp2 = Mid(arrInRaw(i), 41, 3) & "." & Mid(arrInRaw(i), 44, 1)
                            TempCode = Mid(arrInRaw(i), 45, 1)
                            If TempCode = " " Then TempCode = "C"
                            sngPress2 = Val(Mid(arrInRaw(i), 46, 4) & "." & Mid(arrInRaw(i), 50, 2))
                            PressCode = Mid(arrInRaw(i), 52, 1)
                            If PressCode = " " Then
                                If isValidPress(sngPress2, "IN") Then
                                    PressCode = "IN"
                                ElseIf isValidPress(sngPress2, "MB") Then
                                    PressCode = "MB"
                                End If
                            ElseIf PressCode = "M" Then
                                sngPress2 = MMToMB(sngPress2)
                                PressCode = "MB"
                            End If
                        End If
                        ' Temperatures are averaged from their text values and pressures as
                        ' numbers. The average pressure is converted to millimetres for RefIndex,
                        ' the same unit CorrectSlopeDist passes.
                        sngAvgTemp = (Val(PtRemarks) + Val(strTemp2)) / 2
                        sngAvgPress = (sngPress1 + sngPress2) / 2 'average of the pressures at both ends
                        If PressCode = "MB" Then sngAvgPress = MBToMM(sngAvgPress)
                        If PressCode = "IN" Then sngAvgPress = INToMM(sngAvgPress)
                        ' The refraction index and the wavelength are those of this record's
                        ' instrument, so each distance gets its own PPM, which is written into the
                        ' D record.
                        sngPPM = RefIndex(sngAvgTemp, sngAvgPress, sngHumid, dblWavelength, dblRefIdx)
                        dtmTime = CDate(obsDate & " " & obsTime)
                        ' The H record receives the heights with the offsets taken off, and the
                        ' offsets themselves. The D record receives the raw slope distance, so
                        ' CorrectSlopeDist can do the reduction later.
                        PrintHRec(R, intPt1 * 10, intPt2 * 10, sngInstHt, sngReflHt, sngInstOffset, sngReflOffset, gblObs, intInstJSI, "     ", intReflJSI, dtmTime, ErrMsg)

                        'Print D record
                        PrintDRec(R, intPt1 * 10, intPt2 * 10, CStr(RawSlopeDist), "", BWDCode, gblObs, intInstJSI, "     ", intReflJSI, "", obsDate, obsTime, strTimeZone, 0, 0, 0, sngPPM, ErrMsg)
                        'Print W records
                        If Mid(arrInRaw(i - 1), 80, 1) = 1 Then
                            ' i now points at the W line, so the flag for these W records is read
                            ' from i - 1.
                            PrintWRec(R, "", PtRemarks, TempCode, Fmt(sngPress1, "###0.0"), PressCode, strHumid, EqCode, EqTab1Used, EqTab2Used, strWeatherCode, intPt1 * 10, "", 0, dtmTime, ErrMsg)
                            PrintWRec(R, "", strTemp2, TempCode, Fmt(sngPress2, "###0.0"), PressCode, strHumid, EqCode, EqTab1Used, EqTab2Used, strWeatherCode, intPt2 * 10, "", 0, dtmTime, ErrMsg)
                        End If
                    End If
            End Select

        Next

        ' FileClose without arguments closes every open file, including the .tra just written,
        ' before it is read back.
        FileClose()

        'Now compute positions of the points in the new .des file from the .tra file
        If blnDoDescFile Then
            Dim arrTraFile(0) As String
            ' The new .tra is read back so GetDistance can find distances by point number.
            FTA(strTraFile, arrTraFile, strInfo, ErrMsg, False)
            If ErrMsg <> "" Then Exit Sub
            Dim dblAzFromPt1 As Double = DMSToRad(strAz)
            Dim intSSN As Integer
            ' Len(Desc) is the fixed record length of the description file.
            Dim lngRecLen As Long = Len(Desc)
            If File.Exists(DesFile) Then
                ' The number of records is the file length divided by the fixed record length.
                ' Record 1 is the header, so points 10 to 10 times (records - 1) follow it.
                Dim intRecCount As Integer = CInt(FileLen(DesFile) / lngRecLen)
                For i = 1 To intRecCount - 1
                    ClearDescVariable()
                    intSSN = i * 10
                    ReadRecord(DesFile, intStatus, intSSN)
                    ' The record for point 10 gives the start position, and it is read whatever
                    ' intStatus is. Every other point's position is computed from it and the
                    ' azimuth.
                    If i = 1 Then
                        dblLat1 = DMSToRad(Desc.Latitude)
                        dblLon1 = DMSToRad(Desc.Longitude)
                    ElseIf intStatus = 0 Then
                        ' Every point's distance is taken from point 10 and laid off along the
                        ' same azimuth. The points are assumed to lie on one straight line from
                        ' point 1. The slope distance is used: the D records have no horizontal
                        ' distance yet, so GetDistance's "Distance not found!" is no error here.
                        GetDistance(arrTraFile, intInstJSI, 10, intSSN, "U", dblDist, dblDist2, dblDist3, strInfo)
                        GeoFwd2(dblLat1, -dblLon1, dblLat2, dblLon2, dblAzFromPt1, dblAzFromPt2, dblDist)
                        dblLon2 = -dblLon2 'GeoFwd2 takes longitudes positive east
                        RadToDMS(dblLat2, Desc.Latitude, 4, 1, False, False)
                        RadToDMS(dblLon2, Desc.Longitude, 4, 1, False, True)
                        Desc.HSource = "O"
                        Desc.HDat = "83"
                        Desc.VDatum = "88"
                        WriteRecord(DesFile, intSSN, False, ErrMsg)
                    End If
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Report rows are fixed-width: from-point, to-point, instrument, file line number, F or B and
    ''' the horizontal distance, followed by the mean, the residual and the allowance in
    ''' millimetres.
    ''' </summary>
    Public Sub CompareMeasurements(ByRef arrRpt() As String, ByRef ErrMsg As String, Optional blnUseManSpecs As Boolean = True)

        'Reads the open .tra file and reports, for each line, the differences between the measured
        'horizontal distances and their mean, flagging those outside the allowed error.
        Dim arrDesig(0 To 9999) As String
        ' These arrays are sized for point numbers up to 9999 and instrument numbers up to 999
        ' because CorrectSlopeDist indexes them by those numbers.
        Dim dblElev(0 To 9999) As Double
        Dim arrTrav(0) As String
        Dim arrInst(0 To 999) As String
        Dim HoldVal As Double
        Dim R, R0, R1, R9 As Integer
        Dim strDesig As String = ""
        Dim strTemp1 As String = ""
        Dim strInfo As String = ""
        Dim strMsgToUser As String = ""

        ErrMsg = ""
        'Now load trav file
        If TraFileName = "" Then
            ErrMsg = "No .tra file open!"
            Exit Sub
        End If

        'Then load it, correct the slope distances and list the D records
        FTA(TraFileName, arrTrav, strInfo, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub
        ' intInstNum 0 makes CorrectSlopeDist look up and check the points of every D record.
        CorrectSlopeDist(arrTrav, arrInst, arrDesig, dblElev, 0, strDesig, strMsgToUser)
        R9 = 0
        ' Row 0 is kept for the header, which is set after sorting so it stays at the top.
        ReDim arrRpt(0 To R9)
        arrRpt(R9) = ""
        For R = LBound(arrTrav) To UBound(arrTrav)
            If Left(arrTrav(R), 1) = "D" Then
                R9 = R9 + 1
                ReDim Preserve arrRpt(0 To R9)
                ' The lower point number always comes first, so measurements of a line in both
                ' directions share a key. The row is marked F when the D record went from the
                ' lower to the higher number and B otherwise. R + 1 is the 1-based line of the
                ' record in the file.
                If Val(Mid(arrTrav(R), 2, 4)) < Val(Mid(arrTrav(R), 6, 4)) Then
                    arrRpt(R9) = Mid(arrTrav(R), 2, 4) + "  " + Mid(arrTrav(R), 6, 4) + "  " + Mid(arrTrav(R), 46, 3) + "  " _
                        + Fmt4(R + 1, "##0") + "  F  "
                Else
                    arrRpt(R9) = Mid(arrTrav(R), 6, 4) + "  " + Mid(arrTrav(R), 2, 4) + "  " + Mid(arrTrav(R), 46, 3) + "  " _
                        + Fmt4(R + 1, "##0") + "  B  "
                End If
                ' Columns 20-28 hold the horizontal distance that CorrectSlopeDist wrote. In the
                ' row it starts at column 26, which assumes the line-number field is three
                ' characters wide.
                arrRpt(R9) &= Mid(arrTrav(R), 20, 9) + "  "
            End If
        Next R
        ' The grouping below merges only neighbouring rows whose first ten characters (both point
        ' numbers) match, so it depends on this sort putting the rows of one pair together.
        SortStringList(arrRpt, 1)
        arrRpt(0) = "FROM   TO  INST LINE F/B    HORZ       MEAN     RES  ALLOW"
        'Now calculate mean between successive records if they are from the same 2 pts
        Dim SumSlDist, dblMean1, dblSigma2 As Double
        Dim intStart, intCount As Integer

        ' Walks the rows and closes a group when the pair changes. A group's mean is appended to
        ' all its rows, so a row is complete only once its group has closed.
        For R0 = 1 To UBound(arrRpt)
            If intStart = 0 Then
                intStart = R0
                SumSlDist = Val(Mid(arrRpt(R0), 26, 9))
                intCount = 1
            ElseIf Mid(arrRpt(R0), 1, 10) = Mid(arrRpt(R0 - 1), 1, 10) Then 'if same pts
                SumSlDist = SumSlDist + Val(Mid(arrRpt(R0), 26, 9))
                intCount = intCount + 1
            Else
                ' The instrument of the group's first row is put into gblIJSI.
                gblIJSI = Val(Mid(arrRpt(intStart), 13, 3))
                ' The comparison uses nothing of the equipment record, so an instrument missing
                ' from Inst.par is no error of it (strInfo takes the lookup's message).
                GetEquipData(gblIJSI, strTemp1, strInfo)
                dblMean1 = SumSlDist / intCount
                ' The allowance combines 0.0017 m and 1 ppm of the mean in quadrature, in
                ' millimetres: a 1000 m mean gives sqrt(0.0017^2 + 0.001^2) x 1000, about 1.97 mm,
                ' printed as 2.0.
                dblSigma2 = Sqrt((0.0017 ^ 2 + (dblMean1 * 10 ^ -6) ^ 2)) * 1000
                For R1 = intStart To R0 - 1
                    HoldVal = (Val(Mid(arrRpt(R1), 26, 9)) - dblMean1) * 1000
                    arrRpt(R1) &= Fmt4(dblMean1, "###0.0000") & "  " & Fmt4(HoldVal, "#0.0") _
                    & "  " & Fmt4(dblSigma2, "#0.0")
                    ' A residual larger than the allowance in either direction marks the row FAIL;
                    ' a residual equal to it passes.
                    If Math.Abs(HoldVal) > dblSigma2 Then
                        arrRpt(R1) &= "  * FAIL *"
                    End If
                Next
                intStart = R0
                SumSlDist = Val(Mid(arrRpt(R0), 26, 9))
                intCount = 1
            End If
        Next
        ' The last group is closed here, because the loop closes a group only when a different
        ' pair follows.
        gblIJSI = Val(Mid(arrRpt(intStart), 13, 3))
        GetEquipData(gblIJSI, strTemp1, strInfo)
        dblMean1 = SumSlDist / intCount
        dblSigma2 = Math.Sqrt((0.0017 ^ 2 + (dblMean1 * 10 ^ -6) ^ 2)) * 1000
        For R1 = intStart To UBound(arrRpt)
            HoldVal = (Val(Mid(arrRpt(R1), 26, 9)) - dblMean1) * 1000
            arrRpt(R1) &= Fmt4(dblMean1, "###0.0000") & "  " & Fmt4(HoldVal, "#0.0") _
            & "  " & Fmt4(dblSigma2, "#0.0")
            If Math.Abs(HoldVal) > dblSigma2 Then
                arrRpt(R1) &= "  * FAIL *"
            End If
        Next
    End Sub


End Module
