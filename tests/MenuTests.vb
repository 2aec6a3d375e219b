Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>Opening a page, the exports, sort, text size, auto refresh, ignoring violations, settings, home page, version and exit, in each program, on a loaded list.</summary>
Public Class MenuTests
    ''' <summary>
    ''' Calls the control's protected On... method by reflection, so the event fires as it would
    ''' from the user; GetMethod also finds the protected methods that Control declares, and a
    ''' misspelt name gives Nothing and fails at Invoke.
    ''' </summary>
    Private Shared Sub Raise(ByVal control As Control, ByVal onEvent As String, ByVal e As EventArgs)
        control.GetType().GetMethod(onEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {e})
    End Sub

    <Theory, InlineData(1), InlineData(2)>
    Public Sub DoubleClickAndHomePageHandTheUrlToTheBrowser(ByVal part As Integer)
        ' RecordBrowser points BROWSER at a script that appends each URL it is given to the
        ' returned file, so the opener's hand-offs can be read back.
        Dim record As String = RecordBrowser()
        Using server As Site = Site.Shop()
            InWindow(part, Sub(w)
                Assert.True(w.Reload())
                w.Row("blue").Selected = True
                ' The blue row is selected first, so the double-click is expected to open that
                ' listing's item page.
                Raise(w.List, "OnDoubleClick", EventArgs.Empty)
                w.Click("ヘルプ(&H)", "ホームページ(&H)")
            End Sub)
        End Using
        ' The opener runs as separate processes that may finish after the window is gone, so the
        ' file is polled here for both lines; sorting then puts the item page URL first (its host
        ' starts with p, the home page's with w), whatever order they arrived in.
        Assert.True(WaitFor(Function() File.ReadAllLines(record).Length = 2))
        Assert.Equal({"http://page.auctions.yahoo.co.jp/jp/auction/blue", If(part = 1, "http://www.author-site.example/", "http://www.homepage.example/")}, File.ReadAllLines(record).OrderBy(Function(l) l))
    End Sub

    <Theory, InlineData(1), InlineData(2)>
    Public Sub SaveAsHtmlWritesEveryRowInItsColourAndTheFooter(ByVal part As Integer)
        ' In Site.Shop's data, green has an unanswered question, blue four bids and one violation
        ' report, red two violation reports and orange a negotiation; 001 is expected to colour
        ' orange #FFCC00 while 002 leaves it plain.
        Using server As Site = Site.Shop()
            InWindow(part, Sub(w)
                Assert.True(w.Reload())
                w.Click("ファイル(&F)", "HTMLファイルに保存(&S)")
                Dim html As String = SavedFile(w)
                Assert.Contains("<tr bgcolor=#9BFF9B><td><a href=http://page.auctions.yahoo.co.jp/jp/auction/green target=_blank>", html)
                Assert.Contains("<tr bgcolor=#99CCFF><td><a href=http://page.auctions.yahoo.co.jp/jp/auction/blue", html)
                ' Only blue has bids, so only it has a bidder, and 7 is the rating that Listing
                ' writes for every listing.
                Assert.Contains("<a href=""http://rating.auctions.yahoo.co.jp/jp/show/rating?userID=bidder"" target=_blank>bidder(7)</a>", html)
                Assert.Contains("<tr bgcolor=#FF0000><td><a href=http://page.auctions.yahoo.co.jp/jp/auction/red", html)
                Assert.Contains(If(part = 1, "<tr bgcolor=#FFCC00><td>", "<tr><td>") + "<a href=http://page.auctions.yahoo.co.jp/jp/auction/orange", html)
                ' The user ID is the seller name that Site.Shop writes as the data file's first
                ' line.
                Assert.Matches("ファイル作成日時：\d{4}/\d\d/\d\d \d\d:\d\d:\d\d<br>ユーザーID：shop</small>", html)
            End Sub)
        End Using
    End Sub

    <Theory, InlineData(1), InlineData(2)>
    Public Sub SaveAsHtmlWhileLoadingWritesTheRowsNotYetRead(ByVal part As Integer)
        Using server As Site = Site.Shop()
            InWindow(part, Sub(w)
                Assert.True(w.Reload())
                Threading.Thread.Sleep(1100) ' 001 logs a refresh under its second
                ' The site answers one request at a time, so a connection that sends nothing holds the item pages back.
                Dim idle As Net.Sockets.TcpClient = Nothing
                ' Set up before the refresh so that, on the first page load after the progress
                ' panel reads 詳細データ取得中, an idle connection is opened; the site then sits reading
                ' that connection's request line, and the later item pages wait behind it.
                AddHandler w.Browser.DocumentComplete, Sub() If idle Is Nothing AndAlso w.Panel(2).StartsWith("詳細データ取得中") Then idle = New Net.Sockets.TcpClient("127.0.0.1", server.Port)
                w.Click("リスト更新(&R)", "実行")
                Assert.True(WaitFor(Function() idle IsNot Nothing))
                w.Click("ファイル(&F)", "HTMLファイルに保存(&S)")
                ' A row whose item page has not been read yet is expected to show - in that column
                ' of the export.
                Assert.Contains("</a></td><td align=center nowrap>-</td>", SavedFile(w))
                ' Closing the idle connection makes the site's ReadLine return Nothing, so its
                ' request parsing throws, is caught and logged, and the site goes on to the
                ' waiting item pages, letting the refresh finish.
                idle.Close()
                Assert.True(WaitFor(Function() w.Panel(2).StartsWith("出品データ取得完了")))
            End Sub)
        End Using
    End Sub

    ''' <summary>The text of the file named in the saved message, which is then removed.</summary>
    Private Shared Function SavedFile(ByVal w As Window) As String
        ' Dialogs answers the message box and keeps its text in Seen; the path runs from the first
        ' slash to the suffix, so "…: /tmp/a.html に保存しました。" gives /tmp/a.html, which needs an
        ' absolute path and no slash earlier in the text.
        Assert.True(WaitFor(Function() w.Dialogs.Seen.Last().Contains(" に保存しました。")))
        Dim message As String = w.Dialogs.Seen.Last()
        Dim saved As String = message.Substring(message.IndexOf("/"), message.IndexOf(" に保存しました。") - message.IndexOf("/"))
        SavedFile = File.ReadAllText(saved)
        ' Deleted so exports do not pile up between runs.
        File.Delete(saved)
    End Function

    <Theory, InlineData(1), InlineData(2)>
    Public Sub SaveAsCsvWritesAHeaderEveryRowAndTheFooter(ByVal part As Integer)
        Using server As Site = Site.Shop()
            InWindow(part, Sub(w)
                Assert.True(w.Reload())
                w.Click("ファイル(&F)", "CSVファイルに保存(&C)")
                ' Splitting on CRLF with RemoveEmptyEntries drops blank lines, leaving the header,
                ' four rows, the creation time and the user ID: seven lines.
                Dim lines() As String = SavedFile(w).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                Assert.Equal(7, lines.Length)
                Assert.StartsWith("""オークションID"",""出品タイトル"",""最高入札者""", lines(0))
                ' Red is expected as the first row; its price 30000 appears as 30,000 円, and with
                ' no bids its bidder field is empty.
                Assert.StartsWith("""red"",""商品 red"","""",""100 円"",""30,000 円"",""2"",""0"",""10"",""1"",""3"",", lines(1))
                Assert.Matches("^""ファイル作成日時"",""\d{4}/\d\d/\d\d \d\d:\d\d:\d\d""$", lines(5))
                Assert.Equal("""ユーザーID"",""shop""", lines(6))
            End Sub)
        End Using
    End Sub

    Private Shared Function Ids(ByVal w As Window) As IEnumerable(Of String)
        ' Column 1 holds the auction ID; ToList takes the order at the moment of the call, before
        ' a later sort can change it.
        Return w.List.Items.Cast(Of ListViewItem)().Select(Function(r) r.SubItems(1).Text).ToList()
    End Function

    <Theory, InlineData(1), InlineData(2)>
    Public Sub ColumnClicksSortAndFlipButAreRefusedWhileLoading(ByVal part As Integer)
        Using server As Site = Site.Shop()
            InWindow(part, Sub(w)
                Assert.True(w.Reload())
                Threading.Thread.Sleep(1100) ' 001 logs a refresh under its second
                ' The refresh is started and left running, so the next column click comes while
                ' loading and is expected to be refused with a message.
                w.Click("リスト更新(&R)", "実行")
                Raise(w.List, "OnColumnClick", New ColumnClickEventArgs(1))
                Assert.Contains("読み込み中はソートできません。", w.Dialogs.Seen.Last())
                Assert.True(WaitFor(Function() w.Panel(2).StartsWith("出品データ取得完了")))
                Raise(w.List, "OnColumnClick", New ColumnClickEventArgs(5))
                ' With Site.Shop's prices of 30000, 2300, 1500 and 800, this order is highest
                ' price first; the second click on the same column reverses it.
                Assert.Equal({"red", "blue", "green", "orange"}, Ids(w))
                Raise(w.List, "OnColumnClick", New ColumnClickEventArgs(5))
                Assert.Equal({"orange", "green", "blue", "red"}, Ids(w))
                Raise(w.List, "OnColumnClick", New ColumnClickEventArgs(1))
                ' The IDs in reverse alphabetical order.
                Assert.Equal({"red", "orange", "green", "blue"}, Ids(w))
                Raise(w.List, "OnColumnClick", New ColumnClickEventArgs(w.List.Columns.Count - 1))
                ' Shortest time left first: red 45 min 30 s, blue 5 h 30 min, orange 1 day 30 min,
                ' green 3 days, as TimeSpan.Parse reads Listing's values.
                Assert.Equal({"red", "blue", "orange", "green"}, Ids(w))
            End Sub)
        End Using
    End Sub

    <Theory, InlineData(1), InlineData(2)>
    Public Sub TextSizeSetsTheListFontAndChecksItsItem(ByVal part As Integer)
        ' Nothing listens on a fresh free port, so the start's fetch fails and the test needs no
        ' site.
        PointHttpAt(FreePort())
        InWindow(part, Sub(w)
            w.Click("オプション(&O)", "文字サイズ", "大")
            Assert.Equal(16, w.List.Font.Size)
            ' 大 is expected to be the first of the three size items and the only one checked.
            Assert.Equal({True, False, False}, w.MenuItem("オプション(&O)", "文字サイズ").MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Checked))
            w.Click("オプション(&O)", "文字サイズ", "中")
            Assert.Equal(12, w.List.Font.Size)
            Assert.True(w.MenuItem("オプション(&O)", "文字サイズ", "中").Checked)
        End Sub)
    End Sub

    <Theory, InlineData(1), InlineData(2)>
    Public Sub AutoRefreshSetsTheTimerThatReloadsAndNoRefreshStopsIt(ByVal part As Integer)
        Using server As Site = Site.Shop()
            InWindow(part, Sub(w)
                Assert.True(w.Reload())
                w.Click("オプション(&O)", "自動更新", "15分")
                ' Timer1 is fetched by reflection as a non-public instance property of the main
                ' window.
                Dim timer As Timer = CType(w.Form.GetType().GetProperty("Timer1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(w.Form), Timer)
                Assert.True(w.MenuItem("オプション(&O)", "自動更新", "15分").Checked)
                Assert.Equal("自動更新：15分", w.Panel(1))
                Assert.True(timer.Enabled)
                ' 15 minutes is 15 × 60 × 1000 = 900000 ms.
                Assert.Equal(900000, timer.Interval)
                ' A row is removed and the interval cut to 100 ms so the timer fires within the
                ' wait; the list is back to four rows only if the timer's refresh reread the
                ' listings.
                w.List.Items.RemoveAt(0)
                Threading.Thread.Sleep(1100)
                timer.Interval = 100
                Assert.True(WaitFor(Function() w.List.Items.Count = 4 AndAlso w.Panel(2).StartsWith("出品データ取得完了")))
                w.Click("オプション(&O)", "自動更新", "更新しない")
                Assert.False(timer.Enabled)
                Assert.False(w.MenuItem("オプション(&O)", "自動更新", "15分").Checked)
                Assert.Equal("自動更新：無効", w.Panel(1))
            End Sub)
        End Using
    End Sub

    <Theory, InlineData(1, "項目の反転"), InlineData(2, "反転の設定")>
    Public Sub IgnoringViolationsTakesRedFromTheNextRefreshAndTheHtml(ByVal part As Integer, ByVal menu As String)
        Using server As Site = Site.Shop()
            InWindow(part, Sub(w)
                Assert.True(w.Reload())
                ' Checking the option is expected not to recolour rows at once: red stays 255, 0,
                ' 0 until the next refresh.
                w.Click("オプション(&O)", menu, "違反申告を無視する")
                Assert.True(w.MenuItem("オプション(&O)", menu, "違反申告を無視する").Checked)
                Assert.Equal(Drawing.Color.FromArgb(255, 0, 0), w.Row("red").BackColor)
                Threading.Thread.Sleep(1100)
                Assert.True(w.Reload())
                ' After the refresh the red listing takes the list's own background, and the
                ' export loses #FF0000.
                Assert.Equal(w.List.BackColor, w.Row("red").BackColor)
                w.Click("ファイル(&F)", "HTMLファイルに保存(&S)")
                Assert.DoesNotContain("#FF0000", SavedFile(w))
            End Sub)
        End Using
    End Sub

    <Theory, InlineData(1), InlineData(2)>
    Public Sub SettingsWrittenOnCloseAreRestoredOnTheNextStart(ByVal part As Integer)
        ' Uses OnUiThread rather than InWindow because two windows open in turn and FreshStart
        ' must run only before the first.
        OnUiThread(Sub()
                       FreshStart()
                       PointHttpAt(FreePort())
                       Using w As New Window(part)
                           w.Click("オプション(&O)", "文字サイズ", "中")
                           w.Click("オプション(&O)", "自動更新", "30分")
                           w.Click("オプション(&O)", If(part = 1, "項目の反転", "反転の設定"), "違反申告を無視する")
                           w.Form.Bounds = New Drawing.Rectangle(40, 30, 900, 500)
                           w.List.Columns(2).Width = 150
                           ' Closing is expected to write setting.ini into the start folder, which
                           ' the next line checks.
                           w.Form.Close()
                       End Using
                       Assert.True(File.Exists(Path.Combine(StartFolder, "setting.ini")))
                       Directory.SetCurrentDirectory(Path.GetTempPath()) ' started from a shortcut that names another working folder
                       Using w As New Window(part)
                           ' Bounds, column width, font size, menu checks and the auto refresh
                           ' panel are all expected back from the file.
                           Assert.Equal(New Drawing.Rectangle(40, 30, 900, 500), w.Form.Bounds)
                           Assert.Equal(150, w.List.Columns(2).Width)
                           Assert.Equal(12, w.List.Font.Size)
                           Assert.True(w.MenuItem("オプション(&O)", "文字サイズ", "中").Checked)
                           Assert.True(w.MenuItem("オプション(&O)", "自動更新", "30分").Checked)
                           Assert.Equal("自動更新：30分", w.Panel(1))
                           Assert.True(w.MenuItem("オプション(&O)", If(part = 1, "項目の反転", "反転の設定"), "違反申告を無視する").Checked)
                       End Using
                   End Sub)
    End Sub

    <Theory, InlineData(1), InlineData(2)>
    Public Sub TheOlderSettingsLayoutIsRead(ByVal part As Integer)
        OnUiThread(Sub()
                       FreshStart()
                       PointHttpAt(FreePort())
                       ' In the older layout each value follows its bracketed key on the same
                       ' line; the test expects the second listed width, 140, on Columns(2).
                       File.WriteAllText(Path.Combine(StartFolder, "setting.ini"), "[ListViewWidth]=91,140,102,85,85,43,51,51,43,48,69,65,51,69,120" + vbCrLf + "[WindowWidth]=800" + vbCrLf + "[WindowHeight]=400" + vbCrLf)
                       Using w As New Window(part)
                           Assert.Equal(New Drawing.Size(800, 400), w.Form.Size)
                           Assert.Equal(140, w.List.Columns(2).Width)
                       End Using
                   End Sub)
    End Sub

    ''' <summary>
    ''' Dialogs.Describe puts the window title first, hence the バージョン情報: prefix; the name and
    ''' version are expected followed by full-width spaces.
    ''' </summary>
    <Theory, InlineData(1, "出品アナライザー2.27"), InlineData(2, "オークションウォッチャー1.96")>
    Public Sub VersionInfoShowsTheNameAndVersion(ByVal part As Integer, ByVal nameAndVersion As String)
        PointHttpAt(FreePort())
        InWindow(part, Sub(w)
            w.Click("ヘルプ(&H)", "バージョン情報(&V)")
            Assert.StartsWith("バージョン情報: ", w.Dialogs.Seen.Last())
            Assert.Contains(nameAndVersion + "　　　　", w.Dialogs.Seen.Last())
        End Sub)
    End Sub

    <Theory, InlineData("AuctionWatcher.exe", "2\.27$"), InlineData("AuctionWatcher_.exe", "1\.96$")>
    Public Sub ExitEndsTheProgram(ByVal exe As String, ByVal title As String)
        ' A real process under mono, outside the harness, with http_proxy at a port where nothing
        ' listens, so the start cannot reach a site.
        Dim info As New ProcessStartInfo("mono", exe) With {.UseShellExecute = False, .WorkingDirectory = StartFolder}
        info.EnvironmentVariables("http_proxy") = "http://127.0.0.1:" + FreePort().ToString()
        Using program As Process = Process.Start(info)
            ' The start ends in the network message: answer it, then ファイル→終了(X); again while keys go astray.
            For attempt As Integer = 1 To 10
                If program.WaitForExit(2000) Then Exit For
                ' xdotool matches visible window titles as regular expressions: ^OK$ for the
                ' message box, then the title pattern ending in the version for the main window,
                ' where Alt+F then X chooses exit.
                Process.Start("xdotool", "search --onlyvisible --name ^OK$ windowfocus key Return").WaitForExit()
                Process.Start("xdotool", "search --onlyvisible --name " + title + " windowfocus key alt+f x").WaitForExit()
            Next
            ' Read before any kill, so a program still running after ten attempts of up to two
            ' seconds each fails the test but does not outlive it.
            Dim ended As Boolean = program.HasExited
            If Not ended Then program.Kill()
            Assert.True(ended)
        End Using
    End Sub
End Class
