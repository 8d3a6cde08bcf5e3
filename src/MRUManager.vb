Option Strict Off
Option Explicit On

''' <summary>
''' Keeps the list of recently used files under a menu item: one item per file, whose Text is the
''' full path, and a last item "Clear list" that empties it. The list is saved with SaveSetting
''' under the application title, so it survives a restart.
''' </summary>
Public Class MRUManager
    Private Const MaxFiles As Integer = 8
    Private Const ClearText As String = "Clear list"
    Private m_Menu As ToolStripMenuItem
    Private m_AppTitle As String
    Private m_OnClick As EventHandler
    Private m_Files As New List(Of String)

    Public Sub New(ByVal menu As ToolStripMenuItem, ByVal appTitle As String, ByVal onClick As EventHandler)
        m_Menu = menu
        m_AppTitle = appTitle
        m_OnClick = onClick
        For i As Integer = 1 To MaxFiles
            Dim strFile As String = GetSetting(m_AppTitle, "RecentFiles", "File" & i, "")
            If strFile <> "" Then m_Files.Add(strFile)
        Next
        Refresh()
    End Sub

    'Puts the file at the top of the list.
    Public Sub AddRecentFile(ByVal strFile As String)
        RemoveFromList(strFile)
        m_Files.Insert(0, strFile)
        If m_Files.Count > MaxFiles Then m_Files.RemoveAt(MaxFiles)
        Save()
    End Sub

    Public Sub RemoveRecentFile(ByVal strFile As String)
        RemoveFromList(strFile)
        Save()
    End Sub

    Private Sub RemoveFromList(ByVal strFile As String)
        m_Files.RemoveAll(Function(f) String.Compare(f, strFile, True) = 0)
    End Sub

    Private Sub Save()
        For i As Integer = 1 To MaxFiles
            SaveSetting(m_AppTitle, "RecentFiles", "File" & i, If(i <= m_Files.Count, m_Files(i - 1), ""))
        Next
        Refresh()
    End Sub

    Private Sub Refresh()
        m_Menu.DropDownItems.Clear()
        For Each strFile As String In m_Files
            Dim item As New ToolStripMenuItem(strFile)
            If m_OnClick IsNot Nothing Then AddHandler item.Click, m_OnClick
            m_Menu.DropDownItems.Add(item)
        Next
        Dim clearItem As New ToolStripMenuItem(ClearText)
        AddHandler clearItem.Click, AddressOf ClearList
        m_Menu.DropDownItems.Add(clearItem)
        m_Menu.Enabled = True
    End Sub

    Private Sub ClearList(ByVal sender As Object, ByVal e As EventArgs)
        m_Files.Clear()
        Save()
    End Sub
End Class
