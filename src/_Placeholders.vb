' TEMPORARY placeholders so the build runs while the real code is written; each region goes
' when its area lands. Not part of the program.
#Region "PH-A modCalcs"
Partial Module modCalcs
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

#Region "PH-C forms"
Public Class frmDataSet
    Inherits System.Windows.Forms.Form
    Public txtProjTitle As Object
    Public txtCOPName As Object
    Public txtLine As Object
    Public txtComment As Object
    Public txtAccession As Object
    Public cboAccType As Object
    Public txtJobCode As Object
    Public cboAgcyGrp As Object
    Public cboAgency As Object
    Public txtAgcyName As Object
    Public Function Clearform(ParamArray a() As Object) As Object
        Return Nothing
    End Function
    Public Function SetUpForm(ParamArray a() As Object) As Object
        Return Nothing
    End Function
End Class
Public Class frmOptions
    Inherits System.Windows.Forms.Form
    Public cboChoices As Object
End Class
Public Class frmSelectPoints
    Inherits System.Windows.Forms.Form
    Public lstPoints As Object
End Class
Public Class dlgKeyBd
    Inherits System.Windows.Forms.Form
    Public txtEntry As Object
End Class
Public Class frmTreeView
    Inherits System.Windows.Forms.Form
    Public TreeView1 As Object
End Class
Public Class dlgSplashMsg
    Inherits System.Windows.Forms.Form
    Public lblMsg As Object
End Class
Public Class frmLogin
    Inherits System.Windows.Forms.Form
    Public LoginSucceeded As Object
End Class
Public Class frmRegister
    Inherits System.Windows.Forms.Form
End Class
Public Class dlgHttp
    Inherits System.Windows.Forms.Form
    Public strURL As Object
    Public strHttpFile As Object
    Public Label1 As Object
    Public pbrPercent As Object
    Public Function StartHttpDownload(ParamArray a() As Object) As Object
        Return Nothing
    End Function
End Class
#End Region
