Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>Jobs 4, 5, 6, 7, 10, 11, 12, 13, 14, 15 and 16, in each program, on a loaded list.</summary>
Public Class MenuTests
    Private Shared Sub Raise(ByVal control As Control, ByVal onEvent As String, ByVal e As EventArgs)
        control.GetType().GetMethod(onEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {e})
    End Sub

    <Theory, InlineData(1), InlineData(2)>
    Public Sub DoubleClickAndHomePageHandTheUrlToTheBrowser(ByVal part As Integer)
        Dim record As String = RecordBrowser()
        Using site As Site = Shop.Open()
            OnUiThread(Sub()
                           FreshStart()
                           Using w As New Window(part)
                               Assert.True(w.Reload())
                               w.Row("blue").Selected = True
                               Raise(w.List, "OnDoubleClick", EventArgs.Empty)
                               w.Click("ヘルプ(&H)", "ホームページ(&H)")
                           End Using
                       End Sub)
        End Using
        Assert.True(WaitFor(Function() File.ReadAllLines(record).Length = 2))
        Assert.Equal({"http://page.auctions.yahoo.co.jp/jp/auction/blue", If(part = 1, "http://www.author-site.example/", "http://www.homepage.example/")}, File.ReadAllLines(record).OrderBy(Function(l) l))
    End Sub

    <Theory, InlineData(1), InlineData(2)>
    Public Sub SaveAsHtmlWritesEveryRowInItsColourAndTheFooter(ByVal part As Integer)
        Using site As Site = Shop.Open()
            OnUiThread(Sub()
                           FreshStart()
                           Using w As New Window(part)
                               Assert.True(w.Reload())
                               w.Click("ファイル(&F)", "HTMLファイルに保存(&S)")
                               Dim html As String = SavedFile(w)
                               Assert.Contains("<tr bgcolor=#9BFF9B><td><a href=http://page.auctions.yahoo.co.jp/jp/auction/green target=_blank>", html)
                               Assert.Contains("<tr bgcolor=#99CCFF><td><a href=http://page.auctions.yahoo.co.jp/jp/auction/blue", html)
                               Assert.Contains("<a href=""http://rating.auctions.yahoo.co.jp/jp/show/rating?userID=bidder"" target=_blank>bidder(7)</a>", html)
                               Assert.Contains("<tr bgcolor=#FF0000><td><a href=http://page.auctions.yahoo.co.jp/jp/auction/red", html)
                               Assert.Contains(If(part = 1, "<tr bgcolor=#FFCC00><td>", "<tr><td>") + "<a href=http://page.auctions.yahoo.co.jp/jp/auction/orange", html)
                               Assert.Matches("ファイル作成日時：\d{4}/\d\d/\d\d \d\d:\d\d:\d\d<br>ユーザーID：shop</small>", html)
                           End Using
                       End Sub)
        End Using
    End Sub

    ''' <summary>The text of the file named in the saved message, which is then removed.</summary>
    Private Shared Function SavedFile(ByVal w As Window) As String
        Assert.True(WaitFor(Function() w.Dialogs.Seen.Last().Contains(" に保存しました。")))
        Dim message As String = w.Dialogs.Seen.Last()
        Dim saved As String = message.Substring(message.IndexOf("/"), message.IndexOf(" に保存しました。") - message.IndexOf("/"))
        SavedFile = File.ReadAllText(saved)
        File.Delete(saved)
    End Function

    <Theory, InlineData(1), InlineData(2)>
    Public Sub SaveAsCsvWritesAHeaderEveryRowAndTheFooter(ByVal part As Integer)
        Using site As Site = Shop.Open()
            OnUiThread(Sub()
                           FreshStart()
                           Using w As New Window(part)
                               Assert.True(w.Reload())
                               w.Click("ファイル(&F)", "CSVファイルに保存(&C)")
                               Dim lines() As String = SavedFile(w).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                               Assert.Equal(7, lines.Length)
                               Assert.StartsWith("""オークションID"",""出品タイトル"",""最高入札者""", lines(0))
                               Assert.StartsWith("""red"",""商品 red"","""",""100 円"",""30,000 円"",""2"",""0"",""10"",""1"",""3"",", lines(1))
                               Assert.Matches("^""ファイル作成日時"",""\d{4}/\d\d/\d\d \d\d:\d\d:\d\d""$", lines(5))
                               Assert.Equal("""ユーザーID"",""shop""", lines(6))
                           End Using
                       End Sub)
        End Using
    End Sub
End Class
