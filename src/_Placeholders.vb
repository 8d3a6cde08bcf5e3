' TEMPORARY placeholders so the build runs while the real code is written; each region goes
' when its area lands. Not part of the program.
#Region "PH-A modCalcs"
Module modCalcs
    Public Function CheckKeyPress(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function ChkOrganCode(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function CnvDt(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function CnvDt2(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function DMSToDeg(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function DMSToRad(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function DaysToDate(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function DegToDMS(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function DegToRad(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function EarthRad(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function FirstWord(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function Fmt(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function Fmt2(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function Fmt3(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function Fmt4(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function Fmt5(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function FtoC(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GeoFwd2(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GeoInv(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GeoInv2(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GetAgcyGrpCode(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GetCountry(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GetFixedString(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GetLatLonFromText(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GetState(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GetTZ(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GetVarString(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function INToMM(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function IsAlpha(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function IsInCo(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function IsValidDMS(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function IsValidSetting(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function IsValidTemp(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function MBToMM(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function MMToMB(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function MnStdDev(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function NumDec(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function PSIToMB(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function Quad(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function RadToDMS(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function RelHumid(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function RemDupsAndBlanksInArray(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function RemLeadZeros(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function RemNull(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function SortStringList(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function TWet(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function isValidDate(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function isValidHumid(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function isValidPID(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function isValidPress(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function isValidVMNum(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function tzCode(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function StringCount(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function CharacterCount(ParamArray a() As Object) As Object
        Return Nothing
    End Function
End Module
#End Region

#Region "PH-B des"
Module modDesPH
    Public Desc As Object
    Public Function ClearDescVariable(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GetHighestSSN(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GetLatLonLimits(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function ReIndex(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function ReadRecord(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function WriteRecord(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GoogleHdr(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GoogleLookAt(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GooglePlacePt(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function GooglePlotLine(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function StartGoogleEarth(ParamArray a() As Object) As Object
        Return Nothing
    End Function
End Module
#End Region

#Region "PH-D ts"
Module modTSInterface
    Public Function GetEquipData(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function WildTS(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function WildError(ParamArray a() As Object) As Object
        Return Nothing
    End Function
End Module
Public Class frmShootDist
    Inherits System.Windows.Forms.Form
    Public lblTriHt As Object
    Public lblInstBegin As Object
    Public lblInstEnd As Object
    Public lblRefBegin As Object
    Public lblRefEnd As Object
    Public lblTemp As Object
    Public lblPress As Object
    Public lblHumid As Object
    Public lblComp As Object
    Public lblDistance As Object
    Public txtTriHtFrom As Object
    Public txtTriHtTo As Object
    Public txtTempFromBefore As Object
    Public txtTempFromAfter As Object
    Public txtTempToBefore As Object
    Public txtTempToAfter As Object
    Public txtPressFromBefore As Object
    Public txtPressFromAfter As Object
    Public txtPressToBefore As Object
    Public txtPressToAfter As Object
    Public txtHumidFromBefore As Object
    Public txtHumidFromAfter As Object
    Public txtHumidToBefore As Object
    Public txtHumidToAfter As Object
    Public txtComp As Object
    Public txtCorrSlopeDist As Object
    Public txtReplications As Object
    Public btnShoot As Object
    Public btnOK As Object
End Class
#End Region
