Imports System.Data.SQLite
Imports Xunit

''' <summary>Job 1 (start) and 2c (site unreachable), in each program.</summary>
Public Class StartTests
    <Fact>
    Public Sub Start001_MakesTheLogAndEndsInTheNetworkMessage()
        OnUiThread(Sub()
                       FreshStart()
                       PointHttpAt(FreePort())
                       Using dialogs As New Dialogs()
                           Dim form As New AuctionWatcher.Form1()
                           form.Show()
                           Assert.True(WaitFor(Function() dialogs.Seen.Count > 0))
                           Assert.Contains("出品リストにアクセスできませんでした。", dialogs.Seen(0))
                           Assert.Equal("出品アナライザー2.27", form.Text)
                           Assert.IsType(Of AuctionWatcher_.BrowserWrapper)(form.AxWebBrowser1.ClientSite)
                           Assert.Equal("", form.StatusBarPanel2.Text)
                       End Using
                   End Sub)
        Using db As New SQLiteConnection("Data Source=" + IO.Path.Combine(StartFolder, "auclog.db"))
            db.Open()
            Assert.Equal("log", New SQLiteCommand("SELECT name FROM sqlite_master WHERE type = 'table'", db).ExecuteScalar())
        End Using
    End Sub

    <Fact>
    Public Sub Start002_EndsInTheNetworkMessage()
        OnUiThread(Sub()
                       FreshStart()
                       PointHttpAt(FreePort())
                       Using dialogs As New Dialogs()
                           Dim form As New AuctionWatcher_.Form1()
                           form.Show()
                           Assert.True(WaitFor(Function() dialogs.Seen.Count > 0))
                           Assert.Contains("出品リストにアクセスできませんでした。", dialogs.Seen(0))
                           Assert.Equal("オークションウォッチャー1.96", form.Text)
                           Assert.IsType(Of AuctionWatcher_.BrowserWrapper)(form.AxWebBrowser1.ClientSite)
                       End Using
                   End Sub)
    End Sub
End Class
