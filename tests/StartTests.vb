' The start job: the main form, Calibrate.ini read by CheckLoadFiles, and the recent-file list.
Public Class StartTests

    <Fact>
    Public Sub StartReadsIniAndKeepsRecentFiles()
        Dim frm As New frmMain
        Dim ErrLoc As String = ""
        frm.CheckLoadFiles(ErrLoc)
        Assert.Equal("", ErrLoc)
        Assert.StartsWith("HTTP://127.0.0.1", BaseUrl)
        Assert.StartsWith("FTP://", BaseFtp)

        Dim menu As New ToolStripMenuItem("Recent")
        Dim title As String = "CalibrateTest" & Guid.NewGuid.ToString("N")
        Dim mru As New MRUManager(menu, title, Nothing)
        mru.AddRecentFile("/data/a.tra")
        mru.AddRecentFile("/data/b.tra")
        ' a second manager, as after a restart, reads the same list back, newest first
        Dim menu2 As New ToolStripMenuItem("Recent")
        Dim mru2 As New MRUManager(menu2, title, Nothing)
        Assert.Equal(New String() {"/data/b.tra", "/data/a.tra", "Clear list"},
                     menu2.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray())
        menu2.DropDownItems(2).PerformClick()
        Assert.Equal(1, menu2.DropDownItems.Count)
        DeleteSetting(title)
        frm.Dispose()
    End Sub
End Class
