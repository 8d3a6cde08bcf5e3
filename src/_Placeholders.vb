' TEMPORARY placeholders so the build runs while the real code is written; each region goes
' when its area lands. Not part of the program.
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
