' TEMPORARY placeholders so the build runs while the real code is written; each region goes
' when its area lands. Not part of the program.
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
