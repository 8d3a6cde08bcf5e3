Imports System.Math

Partial Module modIntData

    ''' <summary>
    ''' Gets datasheet data for a list of PIDs and converts it to the old datasheet format
    ''' </summary>
    ''' <param name="arrPidList"></param>
    ''' <param name="DShtData"></param>
    ''' <param name="strDBVersion"></param>
    ''' <param name="intTimeOut"></param>
    ''' <param name="ErrMsg"></param>
    ''' <remarks></remarks>
    Public Sub GetIntDsdata1(ByRef arrPidList() As String, ByRef DShtData As String, ByRef strDBVersion As String,
                            intTimeOut As Integer, ByRef ErrMsg As String)
        Dim i As Short
        Dim posStart As Integer
        Dim posEnd As Integer
        Dim posFound As Integer
        Dim idx As Short
        Dim intRequest As Short
        Dim sPage As String
        Dim sPIDList As String
        Dim strURL As String

        sPage = ""
        sPIDList = ""
        strURL = ""
        DShtData = ""

        frmMain.PB.Maximum = UBound(arrPidList)
        frmMain.PB.Value = 0
        frmMain.sbStatusBar.Items(0).Text = " Retrieving data..."
        intRequest = 1

        ' At most 100 requests of up to 100 PIDs each are made.
        Do While intRequest <= 100
            strURL = BaseUrl & "/cgi-bin/ds_mark.prl?PidBox="
            sPIDList = ""
            ' Each pass covers entries idx to idx+99 and skips empty entries. Exit For leaves i on
            ' the last index so the check further down can see the end of the list.
            For i = 0 To 99
                If arrPidList(i + idx) <> "" Then sPIDList = sPIDList & arrPidList(i + idx) & ","
                If i + idx = UBound(arrPidList) Then Exit For
            Next
            ' Drops the trailing comma, e.g. "A1,B2," becomes "A1,B2". A batch of blank entries
            ' has nothing to ask, and the empty address makes GetIntData return no data.
            If sPIDList <> "" Then strURL = strURL & Left(sPIDList, Len(sPIDList) - 1) Else strURL = ""
            GetIntData(strURL, sPage, intTimeOut, 1, ErrMsg)


            ' ---- Put back carriage return characters where only line feeds came back
            '
            If InStr(sPage, vbCr) = 0 And InStr(sPage, vbLf) > 0 Then sPage = Replace(sPage, vbLf, vbCrLf)

            ' ---- Look for the start of datasheet data (from a template evidently)
            '
            posFound = InStr(sPage, "PROGRAM = ")
            ' Keeping the text from "PROGRAM = " on means every block begins with its own header
            ' line, which is stripped after the loop.
            If posFound > 0 Then
                sPage = Mid(sPage, posFound)
            Else
                ErrMsg = "No datasheet data returned!" & vbCrLf & "Try again later."
                Exit Sub
            End If

            '  ---- Look for the ending and chop off the unwanted extra stuff
            '
            posFound = InStr(sPage, "*** retrieval complete.")
            If posFound > 0 Then sPage = Left(sPage, posFound - 1)

            ' A block whose fetch set ErrMsg is discarded and ends the loop; blocks already
            ' appended stay in DShtData.
            If ErrMsg = "" Then
                DShtData = DShtData & sPage
            Else
                Exit Do ' Timeout or such
            End If

            ' This is tested before idx advances, so it compares against the block just fetched.
            ' A For that ran through leaves i at 100, one past the block.
            If i + idx = UBound(arrPidList) And i < 100 Then
                Exit Do ' End of PID list
            End If

            ' ---- Update progress meter
            '
            idx = idx + 100
            ' A ProgressBar throws if Value exceeds Maximum, so the value is only moved while
            ' still below it.
            If i + idx < frmMain.PB.Maximum Then frmMain.PB.Value = i + idx
            frmMain.sbStatusBar.Items(0).Text = Str(idx) & " downloaded so far..."
            intRequest = intRequest + 1
        Loop

        ' ---- Take the database version line from the first datasheet and remove it from the data
        '
        posStart = InStr(1, DShtData, "PROGRAM =")
        ' The header line runs to its line feed.
        If posStart > 0 Then posEnd = InStr(posStart, DShtData, vbLf)
        If posEnd > posStart Then
            ' The length counts both ends, e.g. start 1 and line feed at 30 give 30 characters,
            ' line feed included.
            strDBVersion = Mid(DShtData, posStart, posEnd - posStart + 1)

            ' Every block starts with a header line, and Replace removes each copy identical to
            ' the first.
            DShtData = Replace(DShtData, strDBVersion, "")
        End If
        ' Filters
        '
        DShtData = RemoveHyperlink(DShtData)
        If Trim(DShtData) = "" Then DShtData = Trim(DShtData)

    End Sub


    ''' <summary>
    ''' Get a mark web page from the internet
    ''' </summary>
    ''' <param name="strPid"></param>
    ''' <param name="arrWebPage"></param>
    ''' <param name="ErrMsg"></param>
    ''' <remarks></remarks>
    Public Sub GetGeocacPage(strPid As String, ByRef arrWebPage() As String, ByRef ErrMsg As String)
        Dim strURL As String
        Dim strWebPage As String

        strURL = "https://www.geocaching.com/mark/details.aspx?PID=" & strPid
        strWebPage = ""
        GetIntData(strURL, strWebPage, gblTimeOut, 1, ErrMsg)

        If ErrMsg <> "" Then Exit Sub

        ' CR is stripped so Split on LF gives the same lines for CRLF and LF pages.
        strWebPage = Replace(strWebPage, vbCr, "")
        arrWebPage = Split(strWebPage, vbLf)

    End Sub


    ''' <summary>
    ''' Gets photo data for a given mark from the internet
    ''' </summary>
    ''' <param name="strPid">PID of mark</param>
    ''' <param name="arrPhotoList">List of photos in the input string format</param>
    ''' <param name="strLat">Latitude of photo (obtained from geocaching.com photo list)</param>
    ''' <param name="strLon">Longitude of photo</param>
    ''' <param name="ErrMsg">Any error message</param>
    ''' <remarks></remarks>
    Public Sub GetGeocacPhotoData(strPid As String, ByRef arrPhotoList() As String, ByRef strLat As String, ByRef strLon As String, ByRef ErrMsg As String)
        Dim arrPictureDesc() As String
        Dim arrWebPage() As String
        Dim bFoundNE As Boolean
        Dim dtDate As Date
        Dim i As Integer
        Dim k As Integer
        Dim n As Integer
        Dim dtStr As String
        Dim strDesignation As String
        Dim strPhotoDesc As String
        Dim strImageNum As String
        Dim strURL As String
        Dim strWebPage As String
        Dim strCoordText As String

        ' ---- Read data from geocaching.com
        '
        strDesignation = ""
        dtStr = ""
        strCoordText = ""
        strPhotoDesc = ""
        strImageNum = ""
        strURL = "https://www.geocaching.com/mark/details.aspx?PID=" & strPid
        strWebPage = ""
        GetIntData(strURL, strWebPage, gblTimeOut, 1, ErrMsg)

        If ErrMsg <> "" Then Exit Sub

        ' The list is reset to one empty entry and stays that way when the page has no photos.
        ReDim arrPhotoList(0)

        ' ---- Look for photos and other highlighted data
        '
        strWebPage = Replace(strWebPage, vbCr, "")
        arrWebPage = Split(strWebPage, vbLf)

        For i = LBound(arrWebPage) To UBound(arrWebPage)
            arrWebPage(i) = Replace(arrWebPage(i), vbTab, "")
            arrWebPage(i) = Trim(arrWebPage(i))

            ' ---- Look for photo version of date of last use
            '
            If Left(arrWebPage(i), 13) = "<td><img src=" Then
                ' The date follows "nbsp;" (5 characters). CDate throws if that text is not a
                ' date.
                dtStr = Mid(arrWebPage(i), InStr(arrWebPage(i), "nbsp;") + 5)
                dtStr = Replace(dtStr, "</td>", "")
                dtDate = CDate(dtStr)
                dtStr = Format(dtDate, "yyyyMMdd")
            End If

            ' ---- Get mark designation
            '
            If InStr(arrWebPage(i), "_Designation") > 0 Then
                ' Skips the 12-character marker plus the two characters after it.
                strDesignation = Mid(arrWebPage(i), InStr(arrWebPage(i), "_Designation") + 14)
                strDesignation = Replace(strDesignation, "</span></dd>", "")
                strDesignation = Replace(strDesignation, " ", "_")
            End If

            ' ---- Get coordinates from geocaching.com
            '
            If strCoordText = "" Then
                If Left(arrWebPage(i), 3) = "<p>" Or Left(arrWebPage(i), 2) = "N " Or Right(arrWebPage(i), 4) = "</p>" Then
                    If InStr(arrWebPage(i), ChrW(176)) > 0 Then
                        ' ---- Get lat/long from geocaching datasheet
                        '
                        strCoordText = Mid(arrWebPage(i), InStr(arrWebPage(i), ChrW(176)) - 4, 40)
                        strCoordText = Replace(strCoordText, "<p>", "")
                        strCoordText = Replace(strCoordText, "</p>", "")
                        ' Degree, minute and quote marks become spaces so degrees, minutes and
                        ' seconds are space-separated.
                        strCoordText = Replace(strCoordText, ChrW(176), " ")
                        strCoordText = Replace(strCoordText, "'", " ")
                        strCoordText = Replace(strCoordText, "&quot;", " ")
                        strCoordText = Trim(strCoordText)

                        ' A "<br" is cut off only when it lies past position 10, so short text is
                        ' left whole.
                        If InStr(strCoordText, "<br") > 10 Then
                            strCoordText = Left(strCoordText, InStrRev(strCoordText, "<br") - 1)
                        End If

                        If Right(strCoordText, 1) = "." Then
                            strCoordText = Left(strCoordText, Len(strCoordText) - 1)
                        End If

                        GetLatLonFromText(strCoordText, strLat, strLon, bFoundNE, ErrMsg)
                    Else
                        ' ---- If no degree symbols, see if the format is N 36.123, W 79.456
                        '
                        strCoordText = arrWebPage(i)
                        GetLatLonFromText(strCoordText, strLat, strLon, bFoundNE, ErrMsg)
                    End If
                    If strLat = "" Then strCoordText = ""

                    If ErrMsg <> "" Then
                        strLat = ""
                        strLon = ""
                    End If

                End If
            End If

            ' ---- Get photo data
            '
            If Left(arrWebPage(i), 18) = "<h5>[Photos:]</h5>" Then
                ' Drops the 18-character heading and the 8 characters after it.
                arrWebPage(i) = Mid(arrWebPage(i), 27)
                arrPictureDesc = Split(arrWebPage(i), "<a href=")

                For k = LBound(arrPictureDesc) To UBound(arrPictureDesc)
                    strImageNum = Left(arrPictureDesc(k), InStr(arrPictureDesc(k), " class=") - 1)
                    strImageNum = Replace(strImageNum, """", "")

                    ' Skips "alt=" and the 10 characters after it.
                    strPhotoDesc = Mid(arrPictureDesc(k), InStr(arrPictureDesc(k), "alt=") + 14)
                    strPhotoDesc = Left(strPhotoDesc, InStr(strPhotoDesc, "</a>") - 1)

                    ' n starts at 0, so the first photo fills the empty entry made by the ReDim
                    ' above.
                    ReDim Preserve arrPhotoList(n)

                    ' Fields are PID|designation|date|description|image. Designation and date come
                    ' from lines already read, so they are empty if the page lists photos before
                    ' them.
                    arrPhotoList(n) = strPid & "|" & strDesignation & "|" & dtStr & "|" & strPhotoDesc & "|" & strImageNum
                    n = n + 1
                Next
            End If
        Next

    End Sub


    ''' <summary>
    ''' Retrieves a CORS datasheet page from the web
    ''' </summary>
    ''' <param name="strCORSID"></param>
    ''' <param name="strDataSheet"></param>
    ''' <param name="ErrMsg"></param>
    ''' <remarks></remarks>
    Public Sub GetCORSDataSheet(strCORSID As String, ByRef strDataSheet As String, ByRef ErrMsg As String)

        Dim strURL As String

        strURL = BaseUrl & "/cgi-bin/ds_cors.prl?CorsSelected=|" & strCORSID & "&CorsTypeSelected=Arp"
        GetIntData(strURL, strDataSheet, gblTimeOut, 3, ErrMsg)

        ' On error the caller gets an empty datasheet rather than a partial page.
        If ErrMsg <> "" Then
            strDataSheet = ""
            Exit Sub
        End If


    End Sub


    ''' <summary>
    ''' Retrieves a CORS accuracies page from the web
    ''' </summary>
    ''' <param name="strCORSID"></param>
    ''' <param name="ErrMsg"></param>
    ''' <remarks></remarks>
    Public Sub GetCORSAccuracies(strCORSID As String, ByRef ErrMsg As String)

        Dim strPage As String
        Dim strURL As String

        strURL = BaseUrl & "/cgi-cors/CorsSidebarSelect.prl?site=" & strCORSID & "&option=Time%20Series%20(short-term)"
        strPage = ""

    End Sub


    ''' <summary>
    ''' Do reverse goecode lookup to GNIS database
    ''' </summary>
    ''' <param name="dblPhiRad">Lat in radians</param>
    ''' <param name="dblLamRad">Lon in radians</param>
    ''' <param name="strOutputType">Output from code; pjson, json</param>
    ''' <param name="strFeatureTypes">"StreetAddress""PointOfInterest""Locality""ArchaeologicalHistoricSite""Bay""Basin""Bench""Bend""Canal""Cape""Channel""Civil""Cliff""Crater""Crossing""Falls""Flat""Forest""Gap""Glacier""Lake""Lava""Military""Park""Range""Rapids""Reserve""Ridge""School""Sea""Summit""Valley""Woods"</param>
    ''' <param name="strData">Output string</param>
    ''' <param name="ErrMsg"></param>
    ''' <remarks></remarks>
    Public Sub ReverseGeoCode(dblPhiRad As Double, dblLamRad As Double, strOutputType As String,
                              strFeatureTypes As String, ByRef strData As String, ByRef ErrMsg As String)

        Dim strURL As String
        Dim strLat As String
        Dim strLon As String


        strLat = ""
        strLon = ""

        strURL = "http://geocode.arcgis.com/arcgis/rest/services/World/GeocodeServer/reverseGeocode?"
        ' Radians to degrees, e.g. 0.6283 rad gives 36.0.
        strLat = (dblPhiRad / PI * 180).ToString()
        strLon = (dblLamRad / PI * 180).ToString()

        ' Empty arguments fall back to StreetAddress and pjson.
        If strFeatureTypes = "" Then strFeatureTypes = "StreetAddress"
        If strOutputType = "" Then strOutputType = "pjson"

        ' The location is given as longitude first, then latitude.
        strURL = strURL & "f=" & strOutputType & "&" & strFeatureTypes & "&location=" & strLon & "," & strLat

        GetIntData(strURL, strData, gblTimeOut, 3, ErrMsg)

    End Sub


    ''' <summary>
    ''' Get magnetic declination from NOAA NGDC site
    ''' </summary>
    ''' <param name="dblLat">Latitude</param>
    ''' <param name="dblLon">Longitude</param>
    ''' <returns>Magnetic declination, or 0 if the request fails or the reply has too few fields</returns>
    ''' <remarks></remarks>
    Public Function MagneticDeclination(dblLat As Double, dblLon As Double) As Double

        Dim arrOutput() As String
        Dim strURL As String
        Dim strInOutput As String
        Dim ErrMsg As String

        strURL = "https://www.ngdc.noaa.gov/geomag-web/calculators/calculateDeclination?"
        strInOutput = ""
        ErrMsg = ""

        strURL = strURL & "lat1=" & dblLat.ToString & "&lon1=" & dblLon.ToString & "&resultFormat=csv"

        GetIntData(strURL, strInOutput, gblTimeOut, 3, ErrMsg)

        If ErrMsg <> "" Then
            Return 0.0#
        End If

        ' The reply is CSV, and its fifth field is read as the declination.
        arrOutput = Split(strInOutput, ",")

        If UBound(arrOutput) < 4 Then
            Return 0.0#
        Else
            ' Val reads the leading number and gives 0 when the field is not numeric.
            Return Val(arrOutput(4))
        End If

    End Function


End Module
