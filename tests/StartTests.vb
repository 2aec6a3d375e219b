Imports System.Data.SQLite
Imports Xunit

''' <summary>The start, and a refresh with the site unreachable, in each program.</summary>
Public Class StartTests
    ''' <summary>
    ''' Each program shows its own title in the window.
    ''' </summary>
    <Theory, InlineData(1, "出品アナライザー2.27"), InlineData(2, "オークションウォッチャー1.96")>
    Public Sub StartSetsTheBrowsersSiteAndEndsInTheNetworkMessage(ByVal part As Integer, ByVal title As String)
        ' The site is out of reach from the start, so the first fetch of the list fails.
        PointHttpAt(FreePort())
        InWindow(part, Sub(w)
            ' The status reads as list-fetching as soon as the window opens, before the error
            ' dialog appears.
            Assert.Equal("出品リスト取得中", w.Panel(2))
            Assert.True(WaitFor(Function() w.Dialogs.Seen.Count > 0))
            Assert.Contains("出品リストにアクセスできませんでした。", w.Dialogs.Seen(0))
            Assert.Equal(title, w.Form.Text)
            Assert.IsType(Of AuctionWatcher_.BrowserWrapper)(w.Browser.ClientSite)
            ' After the failure, the status panel is cleared.
            Assert.Equal("", w.Panel(2))
        End Sub)
        If part = 1 Then
            Using db As New SQLiteConnection("Data Source=" + IO.Path.Combine(StartFolder, "auclog.db"))
                db.Open()
                ' ExecuteScalar gives the first table listed, which must be "log" even after the
                ' failed start.
                Assert.Equal("log", New SQLiteCommand("SELECT name FROM sqlite_master WHERE type = 'table'", db).ExecuteScalar())
            End Using
        End If
    End Sub
End Class
