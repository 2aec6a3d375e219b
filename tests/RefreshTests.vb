Imports System.Data.SQLite
Imports System.Drawing
Imports System.Linq
Imports System.Windows.Forms
Imports Xunit

''' <summary>Refresh (signed out, no listings), log in and out, statistics, the log window and the browser status, with the site stand-in, in each program that has them.</summary>
Public Class RefreshTests
    ''' <summary>52 listings, so the list runs to a second page, four of them coloured.</summary>
    Private Shared Function ShopOf52() As Site
        ' The four named listings come first so that each colour and each remaining-time form is
        ' present. The 48 plain ones bring the total to 52, which is enough to need a second page.
        Dim rows As New List(Of String) From {
            Site.Listing("green", 1500, 0, 0, 1, 0, "3.00:00"),
            Site.Listing("blue", 2300, 4, 1, 0, 0, "05:30"),
            Site.Listing("red", 3000, 0, 2, 0, 0, "00:45:30"),
            Site.Listing("orange", 800, 0, 0, 0, 1, "1.00:30")}
        ' Each plain listing gets its own name and price, so "plain1" costs 101 and "plain48"
        ' costs 148. They all share the same time and have zeros in the other fields.
        rows.AddRange(Enumerable.Range(1, 48).Select(Function(i) Site.Listing("plain" + i.ToString(), 100 + i, 0, 0, 0, 0, "2.00:00")))
        Return New Site("seller52", rows.ToArray())
    End Function

    ''' <summary>
    ''' The test runs once for each program. The few expectations that differ between them are
    ''' chosen with If(part = 1, ...).
    ''' </summary>
    <Theory, InlineData(1), InlineData(2)>
    Public Sub FreshStart_AsksToSignIn_ThenRefreshReadsEveryPageAndItem(ByVal part As Integer)
        Using server As Site = ShopOf52()
            InWindow(part, Sub(w)
                Assert.True(w.Reload())
                Assert.Contains("ログイン後に「リスト更新 - 実行」をクリックしてください。", w.Dialogs.Seen(0))
                Assert.Contains("seller52 さん、ログインしました。", w.Dialogs.Seen(1))
                ' Only two dialogs appear: the request to sign in and the sign-in confirmation. So
                ' a full refresh across both pages raised no error dialog.
                Assert.Equal(2, w.Dialogs.Seen.Count)
                Assert.EndsWith(" : ログインID [ seller52 ]", w.Form.Text)
                Assert.Equal("ページが表示されました", w.Panel(0))
                ' All 52 rows being present shows that the refresh read the second page of the
                ' list as well as the first.
                Assert.Equal(52, w.List.Items.Count)
                Dim blue As ListViewItem = w.Row("blue")
                ' The first two cells are skipped and the next seven are compared in order. The
                ' price appears with a thousands separator, so 2300 is shown as "2,300 円".
                Assert.Equal({"商品 blue", "bidder(7)", "100 円", "2,300 円", "2", "4", "10"}, blue.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Skip(2).Take(7).Select(Function(c) c.Text))
                ' The remaining-time cell is last in program 2 and second to last in program 1.
                ' Here "05:30" is shown as "5 時間", without the 30 minutes.
                Assert.Equal("5 時間", blue.SubItems(w.List.Columns.Count - If(part = 1, 2, 1)).Text)
                Assert.Equal(Color.FromArgb(155, 255, 155), w.Row("green").BackColor)
                Assert.Equal(Color.FromArgb(153, 192, 255), blue.BackColor)
                Assert.Equal(Color.FromArgb(255, 0, 0), w.Row("red").BackColor)
                ' Program 2 gives the orange listing no colour of its own, so its row keeps the
                ' list's background colour.
                Assert.Equal(If(part = 1, Color.FromArgb(255, 204, 0), w.List.BackColor), w.Row("orange").BackColor)
                ' The first row holds red's "00:45:30", the shortest remaining time. Under an
                ' hour, it is shown in minutes only.
                Assert.Equal("45 分", w.List.Items(0).SubItems(w.List.Columns.Count - If(part = 1, 2, 1)).Text)
            End Sub)
        End Using
        ' This check runs after the window and the site are closed. Only program 1 keeps a log,
        ' with one row per listing read, so one refresh of 52 listings leaves 52 rows.
        If part = 1 Then Assert.Equal(52L, LogRows())
    End Sub

    <Theory, InlineData(1), InlineData(2)>
    Public Sub ItemPagesThatCannotBeReadAreReportedAndTheRunStillEnds(ByVal part As Integer)
        Using server As New Site("seller", Site.Listing("a", 100, 0, 0, 0, 0, "01:00"), Site.Listing("b", 100, 0, 0, 0, 0, "02:00"), Site.Listing("c", 100, 0, 0, 0, 0, "03:00"))
            InWindow(part, Sub(w)
                Assert.True(w.Reload())
                ' Waiting just over a second keeps the run started below from sharing a log time
                ' with the load done by Reload.
                Threading.Thread.Sleep(1100) ' 001 logs a refresh under its second
                ' The site is out of reach from the moment its list has been read.
                AddHandler w.Browser.DocumentComplete, Sub() If w.Panel(2).StartsWith("詳細データ取得中") Then PointHttpAt(FreePort())
                w.Click("リスト更新(&R)", "実行")
                ' Reaching the completed status shows that the run still ends after its item pages
                ' failed.
                Assert.True(WaitFor(Function() w.Panel(2).StartsWith("出品データ取得完了")))
                Assert.Contains("オークションページ解析中にエラーが発生しました。", w.Dialogs.Seen.Last())
                ' The unread listing's cell holds "-". ComparerTests shows that this text cannot
                ' be sorted as a number.
                Assert.Equal("-", w.Row("c").SubItems(3).Text)
            End Sub)
        End Using
    End Sub

    ''' <summary>
    ''' Only program 1 writes a log, so this test is a Fact and not a Theory.
    ''' </summary>
    <Fact>
    Public Sub ALogRowThatCannotBeWrittenRollsTheRunsLogBackAndTheRunStillEnds()
        Using server As New Site("seller", Site.Listing("b", 100, 0, 0, 0, 0, "01:00"), Site.Listing("a", 100, 0, 0, 0, 0, "02:00"), Site.Listing("c", 100, 0, 0, 0, 0, "03:00"))
            InWindow(1, Sub(w)
                ' Waiting for the two startup dialogs first means the only dialog added later is
                ' the one from the refresh.
                Assert.True(WaitFor(Function() w.Dialogs.Seen.Count = 2))
                ' The log already holds "a" at every second of the next minute, as a second copy of the program would write it.
                Using db As New SQLiteConnection("Data Source=auclog.db"), insert As New SQLiteCommand("INSERT INTO log (オークションID, 更新日時) VALUES ('a', @date)", db)
                    db.Open()
                    insert.Parameters.Add("@date", Data.DbType.String)
                    ' Sixty rows, one second apart from now, cover the whole next minute.
                    ' Whichever second the refresh writes "a" under, a row for "a" at that time
                    ' already exists, and the test relies on that write failing.
                    For s As Integer = 0 To 59
                        insert.Parameters(0).Value = DateTime.Now.AddSeconds(s).ToString("yyyy/MM/dd HH:mm:ss")
                        insert.ExecuteNonQuery()
                    Next
                End Using
                Assert.True(w.Reload())
                Assert.True(WaitFor(Function() w.Dialogs.Seen.Count > 2, 1))
                ' Exactly one new dialog appears, and it is the database error. So nothing else
                ' was reported.
                Assert.Equal(3, w.Dialogs.Seen.Count)
                Assert.Contains("データベースの更新に失敗しました。", w.Dialogs.Seen(2))
            End Sub)
        End Using
        ' Only the 60 inserted rows remain, so the rows for "b" and "c" from the same run were
        ' removed together with the failed one.
        Assert.Equal(60L, LogRows())
    End Sub

    ''' <summary>Rows in 001's log.</summary>
    Private Shared Function LogRows() As Long
        Using db As New SQLiteConnection("Data Source=" + IO.Path.Combine(StartFolder, "auclog.db"))
            db.Open()
            ' COUNT(*) comes back from SQLite as a 64-bit integer, hence CLng and the Long
            ' expectations such as 52L and 60L.
            Return CLng(New SQLiteCommand("SELECT COUNT(*) FROM log", db).ExecuteScalar())
        End Using
    End Function

    <Theory, InlineData(1), InlineData(2)>
    Public Sub LogoutEndsTheMainWindowsSessionAndLoginOpensIt(ByVal part As Integer)
        Using server As New Site("seller", Site.Listing("a1", 100, 0, 0, 0, 0, "1.00:00"))
            InWindow(part, Sub(w)
                Assert.True(w.Reload())
                w.Click("リンク(&L)", "ログアウト")
                Assert.Contains("ログアウトしました。", w.Dialogs.Seen.Last())
                w.Click("リスト更新(&R)", "実行")
                ' Two dialogs exist at start and the logout adds a third. So five dialogs means
                ' the refresh added two, and the first of these is at index 3.
                Assert.True(WaitFor(Function() w.Dialogs.Seen.Count = 5))
                Assert.Contains("未ログイン", w.Dialogs.Seen(3))
                w.Click("リンク(&L)", "ログイン")
                Assert.True(w.Reload())
                ' After signing in again, a reload lists the single listing once more.
                Assert.Equal(1, w.List.Items.Count)
            End Sub)
        End Using
    End Sub

    <Theory, InlineData(1), InlineData(2)>
    Public Sub ASellerWithNoListingsIsToldSo(ByVal part As Integer)
        Using server As New Site("nobody")
            InWindow(part, Sub(w)
                ' Waiting for the two startup dialogs first makes the message from the run land at
                ' index 2.
                Assert.True(WaitFor(Function() w.Dialogs.Seen.Count = 2))
                w.Click("リスト更新(&R)", "実行")
                Assert.True(WaitFor(Function() w.Dialogs.Seen.Count = 3))
                Assert.Contains("出品中のオークションはありません。", w.Dialogs.Seen(2))
                Assert.Equal(0, w.List.Items.Count)
            End Sub)
        End Using
    End Sub

    <Theory, InlineData(1), InlineData(2)>
    Public Sub StatisticsAreComputedFromTheRows(ByVal part As Integer)
        Using server As New Site("seller", Site.Listing("a", 1000, 0, 0, 0, 0, "1.00:00"), Site.Listing("b", 500, 1, 0, 0, 0, "1.00:00"), Site.Listing("c", 2000, 3, 0, 0, 0, "1.00:00"))
            InWindow(part, Sub(w)
                Assert.True(w.Reload())
                w.Click("オプション(&O)", "情報ウィンドウ", "統計情報")
                ' Describe gathers the statistics window's text, so the checks below are substring
                ' and pattern matches.
                Dim text As String = Dialogs.Describe(Application.OpenForms.OfType(Of AuctionWatcher_.StatisticalInfo)().Single())
                Assert.Contains("オークション数：3", text)
                Assert.Contains("入札のあるオークション数：2", text)
                Assert.Contains("出品商品数：6", text)
                ' \D* lets any non-digit text, such as a unit, sit between the label and the
                ' amount, so only the formatted figure is fixed.
                Assert.Matches("出品金額：\D*7,000", text)
                Assert.Matches("落札予想金額：\D*4,500", text)
            End Sub)
        End Using
    End Sub

    ''' <summary>
    ''' Only program 1 has the log window, so this test is a Fact.
    ''' </summary>
    <Fact>
    Public Sub LogWindowShowsTheSelectedAuctionsRowsNewestFirstAndFollowsTheSelection()
        Using server As New Site("seller", Site.Listing("a", 1000, 0, 0, 0, 0, "1.00:00"), Site.Listing("b", 500, 1, 0, 0, 0, "2.00:00"))
            InWindow(1, Sub(w)
                Assert.True(w.Reload())
                ' The pause puts the second reload's rows under a later second, so "a" gets two
                ' rows with different times.
                Threading.Thread.Sleep(1100)
                Assert.True(w.Reload())
                w.Row("a").Selected = True
                w.Click("オプション(&O)", "情報ウィンドウ", "ログ情報")
                Dim log As AuctionWatcher.LogInfo = Application.OpenForms.OfType(Of AuctionWatcher.LogInfo)().Single()
                Assert.Equal("ログ情報 - 商品 a", log.Text)
                Dim grid As DataGridView = log.Controls.OfType(Of DataGridView)().Single()
                Assert.Equal(2, grid.Rows.Count)
                ' Column 7 is compared as ordinal text, and the first row must sort after the
                ' second.
                Assert.True(String.CompareOrdinal(CStr(grid.Rows(0).Cells(7).Value), CStr(grid.Rows(1).Cells(7).Value)) > 0)
                w.Row("b").Selected = True
                ' Selecting another row retitles the window that is already open, without
                ' reopening it.
                Assert.Equal("ログ情報 - 商品 b", log.Text)
            End Sub)
        End Using
        ' Two reloads of two listings each leave four rows.
        Assert.Equal(4L, LogRows())
    End Sub
End Class
