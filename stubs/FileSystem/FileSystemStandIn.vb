' Stand-in for one member of the Visual Basic runtime under Mono: My.Computer.FileSystem.DeleteFile
' with UIOption and RecycleOption throws DirectoryNotFoundException in Mono's runtime, so here it
' deletes the file directly (there is no recycle bin to send it to). Every other member the program
' calls is handed on to the runtime's own FileSystemProxy unchanged.
Imports Microsoft.VisualBasic.FileIO

Namespace My

    Partial Friend Class MyComputer
        Private ReadOnly m_FileSystem As New FileSystemStandIn

        Public Shadows ReadOnly Property FileSystem As FileSystemStandIn
            Get
                Return m_FileSystem
            End Get
        End Property
    End Class

    Friend Class FileSystemStandIn
        Private ReadOnly m_Real As Global.Microsoft.VisualBasic.MyServices.FileSystemProxy =
            New Global.Microsoft.VisualBasic.Devices.ServerComputer().FileSystem

        Public Sub DeleteFile(ByVal file As String, ByVal showUI As UIOption, ByVal recycle As RecycleOption)
            If Not Global.System.IO.File.Exists(file) Then Throw New Global.System.IO.FileNotFoundException("Could not find file '" & file & "'.", file)
            Global.System.IO.File.Delete(file)
        End Sub

        Public Sub DeleteFile(ByVal file As String)
            m_Real.DeleteFile(file)
        End Sub

        Public Property CurrentDirectory As String
            Get
                Return m_Real.CurrentDirectory
            End Get
            Set(ByVal value As String)
                m_Real.CurrentDirectory = value
            End Set
        End Property

        Public Function FileExists(ByVal file As String) As Boolean
            Return m_Real.FileExists(file)
        End Function

        Public Function DirectoryExists(ByVal directory As String) As Boolean
            Return m_Real.DirectoryExists(directory)
        End Function

        Public Function ReadAllText(ByVal file As String) As String
            Return m_Real.ReadAllText(file)
        End Function

        Public Function GetFiles(ByVal directory As String, ByVal searchType As SearchOption, ByVal ParamArray wildcards() As String) As Global.System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Return m_Real.GetFiles(directory, searchType, wildcards)
        End Function

        Public Function GetDriveInfo(ByVal drive As String) As Global.System.IO.DriveInfo
            Return m_Real.GetDriveInfo(drive)
        End Function

        Public ReadOnly Property SpecialDirectories As Global.Microsoft.VisualBasic.MyServices.SpecialDirectoriesProxy
            Get
                Return m_Real.SpecialDirectories
            End Get
        End Property
    End Class
End Namespace
