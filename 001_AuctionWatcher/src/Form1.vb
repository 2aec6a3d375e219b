' Drives an embedded web browser through a seller's auction listings. It first pages through the
' selling list, adding one row per auction, then opens each auction's own page to fill in bids,
' access, watch and other counts, and logs a snapshot of each auction to the SQLite table "log".
' All of this runs from the DocumentComplete handler: BrowsFlag names the current stage, and each
' pass ends with a Navigate whose completion re-enters the handler. Cnt counts list pages and
' Count indexes the row whose auction page is loading. Rows can be exported to HTML or CSV, summed
' up in a statistics box, and looked up in the log by auction ID. Window size and position, column
' widths, the auto-reload interval, the violation option and the font size are read from
' setting.ini at load and written back on close.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Data.Common
Imports System.Data.SQLite     ' SQLiteDataAdapterをインポート
Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Stage flag tested by DocumentComplete: "SellingList" while paging through the list,
    ''' "PageData" while visiting each auction page, and "LoadEnd" once a run has finished. Column
    ''' sorting is allowed only in "LoadEnd".
    ''' </summary>
    Private BrowsFlag As String      ' ブラウザーフラグ
    ''' <summary>
    ''' Index of the row whose auction page is loading in the "PageData" stage. It is set to 0 when
    ''' that stage begins and rises by one per page, up to Items.Count - 1.
    ''' </summary>
    Private Count As Integer            ' カウント
    ''' <summary>
    ''' One-based page number of the selling list. Page 1 is loaded without an "apg" parameter, and
    ''' every later page passes this number as "apg".
    ''' </summary>
    Private Cnt As Integer = 1               ' ページカウント
    ''' <summary>
    ''' Login ID cut from the greeting on the first list page; it goes into the title bar and into
    ''' the footer of both exports.
    ''' </summary>
    Private UserId As Object            ' ユーザーID
    Private Version As String = "2.27"  ' バージョン情報
    ''' <summary>
    ''' Write connection for auclog.db. It is opened when a run begins its transaction and closed on
    ''' commit or rollback, so its State also tells whether a run's transaction is still live.
    ''' </summary>
    Private scn As SQLiteConnection      ' データベース接続
    ''' <summary>
    ''' Second connection to the same file, opened and closed around each log lookup, so reads never
    ''' use scn while it holds a run's transaction.
    ''' </summary>
    Private scn2 As SQLiteConnection     ' ログ照会用データベース接続
    ''' <summary>
    ''' Command bound to scn and reused for the BEGIN, COMMIT and ROLLBACK statements of a run.
    ''' </summary>
    Private comm As SQLiteCommand       ' SQLiteコマンド
    ''' <summary>
    ''' Log window. It may be Nothing or already disposed, and both cases are checked before it is
    ''' used.
    ''' </summary>
    Private logform As LogInfo          ' ログフォーム
    Private BrowserWrapper As BrowserWrapper ' ブラウザーラッパー
    ''' <summary>
    ''' Sort direction, flipped on every column click and reset to ascending by Reload.
    ''' </summary>
    Private ListViewSortOrder As SortOrder ' ソート

    Private Sub Brows_Status(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_StatusTextChangeEvent) Handles AxWebBrowser1.StatusTextChange
        ' ブラウザーステータス
        StatusBarPanel1.Text = e.text
    End Sub

    ''' <summary>
    ''' Prepares the database, restores the saved settings and then starts the first run by loading
    ''' page 1 of the selling list. From then on DocumentComplete carries the work forward.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' "auclog.db" and "./setting.ini" are kept in the startup folder, where the settings are
        ' saved, whatever working folder a shortcut names.
        Directory.SetCurrentDirectory(Application.StartupPath)

        'ブラウザーラッパー
        Me.BrowserWrapper = New BrowserWrapper(Me.AxWebBrowser1)
        ' バージョン情報
        Me.Text = "出品アナライザー" + Version

        ' SQLite データベースの設定
        If File.Exists("auclog.db") = False Then ' データベースが無い場合、新規作成
            ' On first start, creates the file and the log table. The primary key on (auction ID,
            ' update time) lets each auction keep one row per snapshot time.
            System.Data.SQLite.SQLiteConnection.CreateFile("auclog.db") ' データベースファイル新規作成
            scn = New SQLiteConnection("Data Source=auclog.db")
            Dim cmd As New SQLiteCommand("CREATE TABLE log('オークションID' text, '価格' text, '入札' integer, 'アクセス' integer, 'メール' integer, 'ウォッチ' integer, '違反申告' integer, '更新日時' text, PRIMARY KEY('オークションID', '更新日時'));", scn) ' テーブル作成
            Try
                scn.Open() ' データベースに接続
                cmd.ExecuteNonQuery() ' テーブル作成
                scn.Close() ' データベースを閉じる
            Catch ex As Exception
                MessageBox.Show("データベースファイルの作成に失敗しました。" + vbCrLf + vbCrLf + ex.ToString())
            End Try
            ' In both branches scn is left closed; only a run in DocumentComplete opens it.
            comm = New SQLiteCommand(scn) ' データベースコマンド
            scn2 = New SQLiteConnection("Data Source=auclog.db") ' データベース
        Else ' データベースが存在する場合
            scn = New SQLiteConnection("Data Source=auclog.db") ' データベース
            comm = New SQLiteCommand(scn) ' コマンド
            scn2 = New SQLiteConnection("Data Source=auclog.db") ' データベース
        End If

        ' 設定ファイルの読み込み
        Try
            ' LineInput drops line ends, so a holds every key run together, as in
            ' "[WindowWidth]=800[WindowHeight]=600". Each value therefore ends where the next "["
            ' begins, and that is the bound given to GetBetween below.
            If File.Exists("./setting.ini") = True Then
                Dim a As String = ""
                Dim m As Int16 = 0
                Dim i1 As Integer
                Dim i2 As Integer
                Dim column_widths As Object
                Dim file_number As Integer = FreeFile()
                FileOpen(file_number, "./setting.ini", OpenMode.Input)
                Do Until EOF(file_number)
                    a += LineInput(file_number)
                    m += 1
                Loop
                FileClose(file_number)

                ' A file without the window-position key uses the older layout, where values are
                ' cut by position between fixed markers. Every file Form1_UnLoad writes contains
                ' that key, so such files take the other branch.
                If a.IndexOf("[WindowPositionX]") = -1 Then
                    ' 2.11以降の設定ファイルの場合
                    i1 = InStr(a, "[ListViewWidth]=")
                    i2 = InStr(a, "[WindowWidth]=")
                    ' 16, 14 and 15 are the lengths of "[ListViewWidth]=", "[WindowWidth]=" and
                    ' "[WindowHeight]=". For example, with "[ListViewWidth]=" at position 1, the
                    ' widths start at position 17 and end just before "[WindowWidth]=".
                    column_widths = Mid(a, i1 + 16, i2 - i1 - 16)

                    i1 = InStr(a, "[WindowHeight]=")
                    Me.Width = Mid(a, i2 + 14, i1 - i2 - 14)
                    ' The height is everything after "[WindowHeight]=" up to the end of the text,
                    ' because no key follows it in this layout.
                    Me.Height = Mid(a, i1 + 15)
                Else
                    column_widths = StringControl.GetBetween(a, "[ListViewWidth]=", "[")
                    ' 2.17以降の設定ファイルの場合
                    Me.Width = StringControl.GetBetween(a, "[WindowWidth]=", "[")
                    Me.Height = StringControl.GetBetween(a, "[WindowHeight]=", "[")
                    i1 = StringControl.GetBetween(a, "[WindowPositionX]=", "[")
                    ' A negative position is skipped, so the form keeps its designer Left and Top.
                    If i1 >= 0 Then Me.Left = i1
                    i2 = StringControl.GetBetween(a, "[WindowPositionY]=", "[")
                    If i2 >= 0 Then Me.Top = i2

                    ' 2.25以降の設定ファイルの場合
                    If a.IndexOf("[ReloadTime]=") <> -1 Then
                        i1 = StringControl.GetBetween(a, "[ReloadTime]=", "[")
                        If i1 = 15 Then
                            MenuItem22_Click(Nothing, Nothing)
                        ElseIf i1 = 30 Then
                            MenuItem23_Click(Nothing, Nothing)
                        ElseIf i1 = 60 Then
                            MenuItem24_Click(Nothing, Nothing)
                        End If
                    End If
                    ' A value of 1 checks the ignore-violation item, which the row highlighting
                    ' and the HTML export both read.
                    If a.IndexOf("[IgnoreViolation]=") <> -1 Then
                        i1 = StringControl.GetBetween(a, "[IgnoreViolation]=", "[")
                        If i1 = 1 Then
                            MenuItem30.Checked = True
                        End If
                    End If

                    ' The text size is written last by Form1_UnLoad, so no "[" follows it to bound
                    ' the value. Only a positive size is applied. Sizes 16, 12 and 9 also check
                    ' their font menu item, matching the sizes that MenuItem18, 19 and 20 set.
                    Dim ifont As Integer = Int(StringControl.DeleteHead(a, "[TextSize]="))
                    If ifont > 0 Then
                        ListView1.Font = New Font("MS UI Gothic", ifont)
                        If ifont = 16 Then
                            MenuItem18.Checked = True
                        ElseIf ifont = 12 Then
                            MenuItem19.Checked = True
                        ElseIf ifont = 9 Then
                            MenuItem20.Checked = True
                        End If
                    End If
                End If

                ' The 15 saved widths map to columns 1 through 15; column 0, which holds the page
                ' URL, is neither saved nor restored. A missing or non-numeric value ends the loop
                ' in the silent catch, and later columns keep their designer widths.
                Dim widths() As Object = Split(column_widths, ",")
                Try
                    For m = 1 To 15
                        ListView1.Columns.Item(m).Width = Int(widths(m - 1))
                    Next m
                Catch ex As Exception
                End Try
                a = Nothing
                file_number = Nothing
                i1 = Nothing
                i2 = Nothing
                column_widths = Nothing
                widths = Nothing
                m = Nothing
            Else
                ' With no settings file, the small-text item is checked, and a program in the
                ' Plugin folder is started when that file exists.
                MenuItem20.Checked = True
                If File.Exists("./Plugin/jwv.exe") = True Then
                    Process.Start(Application.StartupPath + "\Plugin\jwv.exe", "YOUR_APP_ID 2")
                End If
            End If
        Catch ex As Exception
            ' Any failure while reading the settings deletes setting.ini and ends the program, so
            ' the next start takes the branch for a missing file and uses the defaults.
            MessageBox.Show("設定ファイル読み込みエラー。" + vbCrLf + vbCrLf + ex.ToString(), "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            File.Delete(Application.StartupPath + "\setting.ini")
            End
        End Try

        ' 更新開始
        Cnt = 1
        ' Starts the first run at page 1 in the "SellingList" stage. Nothing more happens until
        ' DocumentComplete fires for that page.
        BrowsFlag = "SellingList"
        StatusBarPanel2.Text = "出品リスト取得中"
        AxWebBrowser1.Navigate("http://openuser.auctions.yahoo.co.jp/jp/show/mystatus?select=selling")
    End Sub

    ''' <summary>
    ''' Starts a new run from the menu or from the auto-reload timer. It ends any run still in
    ''' progress, clears the rows and sets the list sort before loading page 1 again.
    ''' </summary>
    Private Sub Reload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        ' バージョン情報
        Me.Text = "出品アナライザー" + Version

        ' 更新開始
        ' A run still reading item pages commits what it has logged before the list is cleared.
        If scn.State = ConnectionState.Open Then
            comm.CommandText = "COMMIT TRANSACTION WRITE"
            comm.ExecuteNonQuery()
            scn.Close()
        End If
        ' Clearing the rows voids every Count index from the previous run; the new run sets Count
        ' back to 0 when its item-page stage begins.
        ListView1.Items.Clear()
        ListViewSortOrder = SortOrder.Ascending
        ' Gives Comparer column 14, the remaining-time column, with ascending order, and assigns
        ' it as the list's sorter for this run.
        Dim c As Comparer = New Comparer(14, ListViewSortOrder)
        ListView1.ListViewItemSorter = c
        Cnt = 1
        BrowsFlag = "SellingList"
        StatusBarPanel2.Text = "出品リスト取得中"
        AxWebBrowser1.Navigate("http://openuser.auctions.yahoo.co.jp/jp/show/mystatus?select=selling")
    End Sub

    ''' <summary>
    ''' Opens the URL held in column 0 through the shell, which passes it to its default handler.
    ''' Any quote inside the URL becomes %22, so the whole URL stays one quoted argument.
    ''' </summary>
    Private Sub Listview_WClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ' リストダブルクリック
        If Me.ListView1.SelectedItems.Count = 1 Then
            If ListView1.SelectedItems.Item(0).Text <> "" Then
                ' 既定のブラウザーで開く
                Dim objShellClass As Object = CreateObject("WScript.Shell")
                objShellClass.Run("""" + ListView1.SelectedItems.Item(0).Text.Replace("""", "%22") + """")
                objShellClass = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Core of a run. Each stage finishes with a Navigate, and that page's completion calls this
    ''' handler again. A run therefore moves through every list page in "SellingList", then every
    ''' auction page in "PageData", and ends in "LoadEnd".
    ''' </summary>
    Private Sub AxWebBrowser1_DocumentComplete(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles AxWebBrowser1.DocumentComplete
        ' ブラウザードキュメント認識
        If e.uRL.ToString().IndexOf("facebook") <> -1 Then
            Exit Sub
        End If
        If BrowsFlag = "SellingList" Then     '出品リスト
            Dim listing(5) As Object
            Dim i1 As Integer
            Dim i2 As Integer
            Dim rest As Object
            Dim end_page As Boolean = False
            Dim x_body As Object

            ' Removes sizcache and sizset attributes together with their numeric values, so the
            ' fixed tag strings searched below still match. For example, `<TD sizcache12="3"
            ' noWrap>` becomes `<TD noWrap>`.
            x_body = AxWebBrowser1.Document.body.innerHTML
            x_body = Regex.Replace(x_body, "\s+(sizcache\d+|sizset)=""\d+""", "")

            ' 抽出開始位置取得
            If Cnt = 1 Then
                ' On the first page only, takes up to 100 characters from a fixed offset after the
                ' greeting and cuts them before " さん" to get the login ID.
                i1 = InStr(x_body, "<B>こんにちは、")
                If i1 <> 0 Then
                    UserId = Mid(x_body, i1 + 10, 100)
                    i1 = InStr(UserId, " さん")
                    UserId = Mid(UserId, 1, i1 - 1)
                    Me.Text = "出品アナライザー" + Version + " : ログインID [ " + UserId + " ]"
                End If
                i1 = 0
            End If
            ' The header cell of the top-bidder column marks where the listings begin. When it is
            ' missing, the page is classified by the messages checked in order below.
            i1 = InStr(x_body, "最高額入札者</A></B></SMALL></TD>")
            If i1 = 0 Then
                ' 出品件数が0の場合
                If InStr(x_body, "出品中のオークションはありません。") <> Nothing Then
                    If Cnt = 1 Then
                        StatusBarPanel2.Text = ""
                        MessageBox.Show("出品中のオークションはありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    Else
                        end_page = True
                    End If
                ElseIf InStr(x_body, "一致するページはありませんでした。") <> Nothing Then
                    If Cnt = 1 Then
                        StatusBarPanel2.Text = ""
                        MessageBox.Show("出品中のオークションはありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    Else
                        end_page = True
                    End If
                ElseIf InStr(x_body, "<LEGEND>ログインフォーム</LEGEND>") <> Nothing Then
                    StatusBarPanel2.Text = ""
                    MessageBox.Show("ログイン後に「リスト更新 - 実行」をクリックしてください。" + vbCrLf + vbCrLf + "ログイン時「次回からIDの入力を省略」に必ずチェックを入れてください。", "未ログイン", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Dim loginWindow As New LoginForm
                    loginWindow.WebBrowser1.Navigate("http://login.yahoo.co.jp/config/login?.lg=jp&.intl=jp&.src=auc&.done=http://auctions.yahoo.co.jp/jp")
                    loginWindow.ShowDialog()
                    loginWindow.Dispose()
                    ' バージョン情報
                    Me.Text = "出品アナライザー" + Version
                    Exit Sub
                ElseIf InStr(x_body, "パスワードの再確認") <> Nothing Then
                    StatusBarPanel2.Text = ""
                    MessageBox.Show("パスワード入力後に「リスト更新 - 実行」をクリックしてください。", "パスワードの確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Dim loginWindow As New LoginForm
                    loginWindow.WebBrowser1.Navigate("http://openuser.auctions.yahoo.co.jp/jp/show/mystatus?select=selling")
                    loginWindow.ShowDialog()
                    loginWindow.Dispose()
                    ' バージョン情報
                    Me.Text = "出品アナライザー" + Version
                    Exit Sub
                ElseIf InStr(x_body, "利用登録ナビ") <> Nothing Then
                    StatusBarPanel2.Text = ""
                    MessageBox.Show("現在ログイン中のIDはオークション登録が行われていません。" + vbCrLf + "オークション登録されたIDでログイン後に「リスト更新 - 実行」をクリックしてください。" + vbCrLf + vbCrLf + "ログイン時「次回からIDの入力を省略」に必ずチェックを入れてください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Dim loginWindow As New LoginForm
                    loginWindow.WebBrowser1.Navigate("http://login.yahoo.co.jp/config/login?.lg=jp&.intl=jp&.src=auc&.done=http://auctions.yahoo.co.jp/jp")
                    loginWindow.ShowDialog()
                    loginWindow.Dispose()
                    ' バージョン情報
                    Me.Text = "出品アナライザー" + Version
                    Exit Sub
                ElseIf InStr(x_body, "取り消されたアクション") Or InStr(x_body, "ページが表示できません") Then
                    StatusBarPanel2.Text = ""
                    MessageBox.Show("出品リストにアクセスできませんでした。" + vbCrLf + "ネットワークの設定、セキュリティソフトの設定を確認してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' バージョン情報
                    Me.Text = "出品アナライザー" + Version
                    Exit Sub
                Else
                    ' A page matching none of the known cases ends the whole program after the
                    ' message.
                    StatusBarPanel2.Text = ""
                    MessageBox.Show("出品リストの取り込みに失敗しました（原因不明）" + vbCrLf + "※仕様が変更された可能性があります。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End
                End If
            Else
                ' 開始位置文字列の抽出
                rest = Mid(x_body, i1)
                ' 出品件数分データを取得
                Do
                    ' データの区切りを探す
                    i1 = InStr(rest, "http://page")
                    If i1 = 0 Then
                        Exit Do
                    Else
                        ' URL処理
                        rest = Mid(rest, i1)        'URL
                        i1 = InStr(rest, ">")
                        ' A length of i1 - 2 stops two characters short of ">", so both ">" and
                        ' the character just before it are dropped. For example, if ">" is at
                        ' position 30, the URL keeps its first 28 characters.
                        listing(0) = Mid(rest, 1, i1 - 2)
                        listing(4) = listing(0)
                        ' タイトル
                        i2 = InStr(rest, "</A>")
                        ' The title is everything between the first ">" and the first "</A>", so
                        ' any markup between them stays in the title.
                        listing(1) = Mid(rest, i1 + 1, i2 - i1 - 1)
                        ' オークションID
                        i1 = InStr(listing(0), "auction/")
                        ' 8 is the length of "auction/", so listing(0) keeps only the auction ID.
                        listing(0) = Mid(listing(0), i1 + 8)
                        ' 現在の価格
                        i1 = InStr(rest, "<TD noWrap align=right><B>")
                        ' A missing price cell or time cell ends the loop. The listing being
                        ' parsed is not added, nor is any listing after it on this page, but
                        ' paging still goes on.
                        If i1 = 0 Then
                            Exit Do
                        Else
                            ' 26 is the length of "<TD noWrap align=right><B>", so rest starts at
                            ' the price text itself.
                            rest = Mid(rest, i1 + 26)
                            i1 = InStr(rest, "</B></TD>")
                            listing(2) = Mid(rest, 1, i1 - 1)
                            ' 残り時間
                            i1 = InStr(rest, "<TD noWrap align=right>")
                            If i1 = 0 Then
                                Exit Do
                            Else
                                ' 23 is the length of "<TD noWrap align=right>". The
                                ' remaining-time text runs from there up to the next "<A".
                                rest = Mid(rest, i1 + 23)
                                i1 = InStr(rest, "<A")
                                listing(3) = Mid(rest, 1, i1 - 1)
                                ' listing(3) is a prefix of rest starting at position 1. Positions found
                                ' in listing(3) are therefore valid in rest, which is why Mid reads from
                                ' rest. The red/bold form keeps the trailing 分.
                                If listing(3) Like "*red><B>*" Then
                                    i1 = InStr(listing(3), "<B>")
                                    i2 = InStr(listing(3), "分")
                                    listing(3) = Mid(rest, i1 + 3, i2 - i1 - 2)
                                ElseIf listing(3) Like "*</FONT>" Then
                                    i1 = InStr(listing(3), "red>")
                                    i2 = InStr(listing(3), "</FONT>")
                                    listing(3) = Mid(rest, i1 + 4, i2 - i1 - 4)
                                End If
                                ' データの終わりに移動
                                i1 = InStr(rest, "</TD></TR>")
                                ' 10 is the length of "</TD></TR>". Moving rest past the row end
                                ' makes the next search start at the next listing.
                                rest = Mid(rest, i1 + 10)
                                ' 特殊文字を復元
                                listing(1) = listing(1).Replace("&quot;", """")
                                listing(1) = listing(1).Replace("&lt;", "<")
                                listing(1) = listing(1).Replace("&gt;", ">")
                                listing(1) = listing(1).Replace("&nbsp;", " ")
                                ' &amp; is decoded last, so "&amp;lt;" becomes "&lt;" rather than
                                ' "<".
                                listing(1) = listing(1).Replace("&amp;", "&")
                                ' リストに追加
                                Me.ListView1.Items.Add(New System.Windows.Forms.ListViewItem(New String() {listing(4), listing(0), listing(1), "-", "-", listing(2), "-", "-", "-", "-", "-", "-", "-", "-", listing(3), ""}))
                            End If
                        End If
                    End If
                Loop
                ' Once the page counter passes 60, paging stops and the run continues with the
                ' rows collected so far.
                If Cnt > 60 Then
                    MessageBox.Show("取得情報が上限の3000件を超えました。")
                    end_page = True
                End If
            End If
            ' end_page stays False for every page that had listings, so paging continues until a
            ' later page shows a "no auctions" message. For example, with listings on pages 1 to
            ' 3, page 4 reports none, end_page turns True, and the auction-page stage begins with
            ' Count = 0.
            If end_page = False Then
                ' 次のページ
                Cnt += 1
                AxWebBrowser1.Navigate("http://openuser.auctions.yahoo.co.jp/jp/show/mystatus?select=selling&apg=" + Cnt.ToString() + "")
            Else
                ' 全ページ解析完了
                If ListView1.Items.Count <> 0 Then
                    Count = 0
                    BrowsFlag = "PageData"
                    Try
                        ' Opens scn and begins one transaction that covers every insert in this
                        ' run. If this fails, the message is shown and the auction pages are still
                        ' visited; inserts run only while scn is open.
                        If scn.State <> ConnectionState.Open Then
                            scn.Open()
                        End If
                        comm.CommandText = "BEGIN TRANSACTION WRITE"
                        comm.ExecuteNonQuery()
                    Catch ex As Exception
                        MessageBox.Show("トランザクションが開始できません。" + vbCrLf + vbCrLf + ex.ToString())
                    End Try
                    StatusBarPanel2.Text = "詳細データ取得中(1/" + Me.ListView1.Items.Count.ToString + ")"
                    ' The first row's column 0 holds its auction URL, and loading it re-enters
                    ' this handler in the "PageData" stage.
                    AxWebBrowser1.Navigate(ListView1.Items.Item(0).Text)
                End If
            End If
        ElseIf BrowsFlag = "PageData" Then     ' オークション個別ページ
            ' rec holds the auction page fields: 0 access, 1 mail, 2 watch, 3 bids, 4 start price,
            ' 5 violation reports, 6 unanswered questions, 7 top bidder. parsed records whether
            ' every field was read.
            Dim rec(7) As String
            Dim end_time As String = ""
            Dim x_body As String
            Dim negotiations As String = ""
            Dim parsed As Boolean = False

            x_body = AxWebBrowser1.Document.body.innerHTML
            x_body = Regex.Replace(x_body, "\s+(sizcache\d+|sizset)=""\d+""", "")

            ' The fields are looked up in the order they appear on the page, and each GetBetween2
            ' reads x_body as it stands after the DeleteHead calls before it. Moving a step would
            ' change the text that the following steps see.
            Try
                ' 入札件数
                StringControl.DeleteHead(x_body, "<TH>入札件数</TH>")
                rec(3) = StringControl.GetBetween2(x_body, "Bids"">", "</")

                '個数
                StringControl.DeleteHead(x_body, "<TH>個数<BR>")
                StringControl.DeleteHead(x_body, "</TD>")
                ' The quantity is converted to Integer. Text that is not a number throws into the
                ' catch below and leaves parsed False.
                Dim quantity As Integer = StringControl.GetBetween2(x_body, ">", "</TD>")

                '開始価格
                StringControl.DeleteHead(x_body, "<TH>開始時の価格</TH>")
                rec(4) = StringControl.GetBetween2(x_body, "Price"">", "</TD>")

                ' 落札者（最高額入札者）
                StringControl.DeleteHead(x_body, "<TH>最高額入札者</TH>")
                StringControl.DeleteHead(x_body, "</TD>")
                rec(7) = StringControl.GetBetween2(x_body, "<TD>", "</TD>")
                ' "なし" means there is no bidder, which gives an empty cell. Otherwise the text
                ' becomes "name(rating)": "abc / 評価：12&..." is cut at "&" to give "abc(12)", and
                ' "abc / 12<BR>..." is cut at "<BR>" to give "abc(12)". The HTML export splits at
                ' "(" to get the name back.
                If rec(7).IndexOf("なし") = -1 Then
                    If rec(7).IndexOf("評価") <> -1 Then
                        rec(7) = rec(7).Substring(0, rec(7).IndexOf("&")).Replace(" / 評価：", "(") + ")"
                    Else
                        rec(7) = rec(7).Substring(0, rec(7).IndexOf("<BR>")).Replace(" / ", "(") + ")"
                    End If
                Else
                    rec(7) = ""
                End If

                ' 終了時刻
                StringControl.DeleteHead(x_body, "<TH>終了日時</TH>")
                StringControl.DeleteHead(x_body, "</TD>")
                ' The end time is the text between the "EndTime" marker and the next "<BR>".
                end_time = StringControl.GetBetween2(x_body, "EndTime"">", "<BR>")

                ' アクセス、メール、ウォッチリスト、違反申告
                StringControl.DeleteHead(x_body, "<TH vAlign=top>アクセス総数</TH>")
                rec(0) = StringControl.GetBetween2(x_body, "<TD>： ", "</TD>")
                ' On the page the watch count comes before the mail count, so rec(2) is read
                ' before rec(1).
                StringControl.DeleteHead(x_body, "<TH vAlign=top>ウォッチリストに追加された数</TH>")
                rec(2) = StringControl.GetBetween2(x_body, "<TD>： ", "</TD>")
                StringControl.DeleteHead(x_body, "友だちにメールを送られた数</A>")
                rec(1) = StringControl.GetBetween2(x_body, "<TD>： ", "</TD>")
                StringControl.DeleteHead(x_body, ">違反商品の申告をされた数</A>")
                StringControl.DeleteHead(x_body, "： ")
                rec(5) = StringControl.GetBetween2(x_body, """>", "</A>")

                ' 未回答質問
                If x_body.IndexOf("未回答の質問が<A") <> -1 Then
                    StringControl.DeleteHead(x_body, "未回答の質問が<A")
                    rec(6) = StringControl.GetBetween2(x_body, """>", "件</A>")
                Else
                    rec(6) = "0"
                End If
                ' 値下げ交渉
                If x_body.IndexOf("未対応の交渉が<A") <> -1 Then
                    StringControl.DeleteHead(x_body, "未対応の交渉が<A")
                    negotiations = StringControl.GetBetween2(x_body, """>", "件</A>")
                Else
                    negotiations = "0"
                End If

                ' データ書き込み
                Me.ListView1.Items(Count).SubItems(3).Text = rec(7)
                Me.ListView1.Items(Count).SubItems(4).Text = rec(4)
                Me.ListView1.Items(Count).SubItems(6).Text = quantity
                Me.ListView1.Items(Count).SubItems(7).Text = rec(3)
                Me.ListView1.Items(Count).SubItems(8).Text = rec(0)
                Me.ListView1.Items(Count).SubItems(9).Text = rec(1)
                Me.ListView1.Items(Count).SubItems(10).Text = rec(2)
                Me.ListView1.Items(Count).SubItems(11).Text = negotiations
                Me.ListView1.Items(Count).SubItems(12).Text = rec(5)
                Me.ListView1.Items(Count).SubItems(13).Text = rec(6)
                Me.ListView1.Items(Count).SubItems(15).Text = end_time
                ' parsed is set only after every cell is written. A throw partway through leaves
                ' the row partly updated, with no log insert and no highlight.
                parsed = True

            Catch ex As Exception
                MessageBox.Show("オークションページ解析中にエラーが発生しました。" + vbCrLf + "Yahoo!オークションのシステムに変更があった可能性があります。" + vbCrLf + vbCrLf + ex.ToString(), "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Try
                'データベースへの書き込み
                Dim insComm As New SQLiteCommand("INSERT INTO log VALUES(@id,@price,@bid,@access,@mail,@watch,@violation,@date);", scn)
                insComm.Parameters.AddWithValue("@id", Me.ListView1.Items(Count).SubItems(1).Text)
                insComm.Parameters.AddWithValue("@price", Me.ListView1.Items(Count).SubItems(5).Text)
                insComm.Parameters.AddWithValue("@bid", rec(3))
                insComm.Parameters.AddWithValue("@access", rec(0))
                insComm.Parameters.AddWithValue("@mail", rec(1))
                insComm.Parameters.AddWithValue("@watch", rec(2))
                insComm.Parameters.AddWithValue("@violation", rec(5))
                insComm.Parameters.AddWithValue("@date", DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss"))
                ' A page that failed to parse is not logged. While scn is closed, because the run's
                ' transaction could not begin or a failed insert rolled it back, the run logs nothing.
                If parsed AndAlso scn.State = ConnectionState.Open Then insComm.ExecuteNonQuery()
            Catch ex As Exception
                MessageBox.Show("データベースの更新に失敗しました。" + vbCrLf + vbCrLf + ex.ToString())
                ' After a failed insert, the whole run's transaction is rolled back and scn
                ' closed. No later page is logged, and the end of the run finds nothing to commit.
                If scn.State = ConnectionState.Open Then
                    comm.CommandText = "ROLLBACK TRANSACTION WRITE"
                    comm.ExecuteNonQuery()
                    scn.Close()
                End If
            End Try

            ' 状態に応じてハイライト
            If Not parsed Then
                ' A page that failed to parse leaves its row as it was.
            ElseIf rec(6) <> "0" Then
                ' 未回答の質問
                Me.ListView1.Items(Count).BackColor = Color.FromArgb(155, 255, 155)
            ElseIf rec(3) <> "0" Then
                ' 入札
                Me.ListView1.Items(Count).BackColor = Color.FromArgb(153, 192, 255)
            ElseIf MenuItem30.Checked = False AndAlso rec(5) <> "0" Then
                ' 違反申告
                Me.ListView1.Items(Count).BackColor = Color.FromArgb(255, 0, 0)
            ElseIf negotiations <> "0" Then
                ' 値下げ交渉
                Me.ListView1.Items(Count).BackColor = Color.FromArgb(255, 204, 0)
            End If

            ' After the last row, the run ends: the stage becomes "LoadEnd", and the transaction is
            ' committed and scn closed, unless a failed insert has rolled it back already.
            If Count + 1 < Me.ListView1.Items.Count Then
                ' Moves to the next row. The status shows a one-based position: Count 4 of 10 rows
                ' shows "(5/10)".
                Count += 1
                StatusBarPanel2.Text = "詳細データ取得中(" + (Count + 1).ToString + "/" + Me.ListView1.Items.Count.ToString + ")"
                AxWebBrowser1.Navigate(Me.ListView1.Items(Count).Text)
            Else
                StatusBarPanel2.Text = "出品データ取得完了(" + DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") + ")"
                ' "LoadEnd" enables column sorting and leaves the next DocumentComplete with no
                ' stage to act on.
                BrowsFlag = "LoadEnd"
                If scn.State = ConnectionState.Open Then
                    comm.CommandText = "COMMIT TRANSACTION WRITE"
                    comm.ExecuteNonQuery()
                    scn.Close()
                End If
            End If
        End If
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        'メニュー - 「終了」
        End
    End Sub

    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        'メニュー - バージョン情報
        MessageBox.Show("出品アナライザー" + Version + "　　　　", "バージョン情報", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        ' ホームページ
        Dim objShellClass As Object = CreateObject("WScript.Shell")
        ' Opens the home page in the shell's default handler.
        objShellClass.Run("""http://www.author-site.example/""")
        objShellClass = Nothing
    End Sub

    ''' <summary>
    ''' Writes the current rows as an HTML table. The default file name carries a timestamp, and
    ''' each cell is read by its column index.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' HTMLファイルに保存
        Me.SaveHtml.FileName = "出品リスト-" + Format(Now, "yyyyMMddHHmmss")
        If SaveHtml.ShowDialog() = DialogResult.OK Then
            Dim h As Object = "<html><head><title>■出品リスト■</title><style>td { font-size:11pt; }</style></head><body>" + vbCrLf
            h += "<table border=1 cellspacing=0 cellpadding=3 width=100%><tr align=center bgcolor=#CCCCCC><td nowrap><b>出品タイトル</td><td width=8% nowrap><b>最高入札者</td><td width=8% nowrap><b>開始価格</td><td width=8% nowrap><b>現在の価格</td><td width=3% nowrap><b>個数</td><td width=3% nowrap><b>入札数</td><td width=3% nowrap><b>アクセス</td><td width=3% nowrap><b>メール</td><td width=3% nowrap><b>ウォッチ</td><td width=3% nowrap><b>値下げ交渉</td><td width=3% nowrap><b>違反申告</td><td width=3% nowrap><b>未回答質問</td><td width=3% nowrap><b>残り時間</td><td width=13% nowrap><b>終了日時</td></tr>" + vbCrLf
            Dim bidder As String
            Dim file_number As Object
            For i1 As Integer = 0 To ListView1.Items.Count - 1
                ' An empty bidder cell becomes "<br>" so the table cell is not empty.
                If Me.ListView1.Items(i1).SubItems(3).Text = "" Then
                    bidder = "<br>"
                ElseIf Me.ListView1.Items(i1).SubItems(3).Text.IndexOf("(") = -1 Then
                    ' A row whose item page has not been read keeps its "-" placeholder, shown with no link.
                    bidder = Me.ListView1.Items(i1).SubItems(3).Text
                Else
                    ' The text before "(" is the bidder name used in the rating link. For example,
                    ' "abc(12)" links to the name "abc" and shows "abc(12)".
                    bidder = "<a href=""http://rating.auctions.yahoo.co.jp/jp/show/rating?userID=" + Me.ListView1.Items(i1).SubItems(3).Text.Substring(0, Me.ListView1.Items(i1).SubItems(3).Text.IndexOf("(")) + """ target=_blank>" + Me.ListView1.Items(i1).SubItems(3).Text + "</a>"
                End If
                ' Row colours follow the same priority as the highlighting in DocumentComplete:
                ' unanswered questions first, then bids, then violation reports unless they are
                ' ignored, then negotiations, and the first match decides. The title is
                ' HTML-encoded because it was decoded when the row was added.
                If Me.ListView1.Items(i1).SubItems(13).Text <> "0" Then
                    ' 未回答の質問
                    h += "<tr bgcolor=#9BFF9B><td><a href=http://page.auctions.yahoo.co.jp/jp/auction/" + Me.ListView1.Items(i1).SubItems(1).Text + " target=_blank>" + System.Net.WebUtility.HtmlEncode(Me.ListView1.Items(i1).SubItems(2).Text) + "</a></td><td align=center nowrap>" + bidder + "</td><td align=right nowrap>" + Me.ListView1.Items(i1).SubItems(4).Text + "</td><td align=right nowrap>" + Me.ListView1.Items(i1).SubItems(5).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(6).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(7).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(8).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(9).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(10).Text + "</td></td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(11).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(12).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(13).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(14).Text + "</td><td nowrap>" + Me.ListView1.Items(i1).SubItems(15).Text + "</td>" + vbCrLf
                ElseIf Me.ListView1.Items(i1).SubItems(7).Text <> "0" Then
                    ' 入札あり
                    h += "<tr bgcolor=#99CCFF><td><a href=http://page.auctions.yahoo.co.jp/jp/auction/" + Me.ListView1.Items(i1).SubItems(1).Text + " target=_blank>" + System.Net.WebUtility.HtmlEncode(Me.ListView1.Items(i1).SubItems(2).Text) + "</a></td><td align=center nowrap>" + bidder + "</td><td align=right nowrap>" + Me.ListView1.Items(i1).SubItems(4).Text + "</td><td align=right nowrap>" + Me.ListView1.Items(i1).SubItems(5).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(6).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(7).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(8).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(9).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(10).Text + "</td></td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(11).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(12).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(13).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(14).Text + "</td><td nowrap>" + Me.ListView1.Items(i1).SubItems(15).Text + "</td>" + vbCrLf
                ElseIf MenuItem30.Checked = False AndAlso Me.ListView1.Items(i1).SubItems(12).Text <> "0" Then
                    ' 違反申告
                    h += "<tr bgcolor=#FF0000><td><a href=http://page.auctions.yahoo.co.jp/jp/auction/" + Me.ListView1.Items(i1).SubItems(1).Text + " target=_blank>" + System.Net.WebUtility.HtmlEncode(Me.ListView1.Items(i1).SubItems(2).Text) + "</a></td><td align=center nowrap>" + bidder + "</td><td align=right nowrap>" + Me.ListView1.Items(i1).SubItems(4).Text + "</td><td align=right nowrap>" + Me.ListView1.Items(i1).SubItems(5).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(6).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(7).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(8).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(9).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(10).Text + "</td></td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(11).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(12).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(13).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(14).Text + "</td><td nowrap>" + Me.ListView1.Items(i1).SubItems(15).Text + "</td>" + vbCrLf
                ElseIf Me.ListView1.Items(i1).SubItems(11).Text <> "0" Then
                    ' 値下げ交渉
                    h += "<tr bgcolor=#FFCC00><td><a href=http://page.auctions.yahoo.co.jp/jp/auction/" + Me.ListView1.Items(i1).SubItems(1).Text + " target=_blank>" + System.Net.WebUtility.HtmlEncode(Me.ListView1.Items(i1).SubItems(2).Text) + "</a></td><td align=center nowrap>" + bidder + "</td><td align=right nowrap>" + Me.ListView1.Items(i1).SubItems(4).Text + "</td><td align=right nowrap>" + Me.ListView1.Items(i1).SubItems(5).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(6).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(7).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(8).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(9).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(10).Text + "</td></td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(11).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(12).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(13).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(14).Text + "</td><td nowrap>" + Me.ListView1.Items(i1).SubItems(15).Text + "</td>" + vbCrLf
                Else
                    ' その他
                    h += "<tr><td><a href=http://page.auctions.yahoo.co.jp/jp/auction/" + Me.ListView1.Items(i1).SubItems(1).Text + " target=_blank>" + System.Net.WebUtility.HtmlEncode(Me.ListView1.Items(i1).SubItems(2).Text) + "</a></td><td align=center nowrap>" + bidder + "</td><td align=right nowrap>" + Me.ListView1.Items(i1).SubItems(4).Text + "</td><td align=right nowrap>" + Me.ListView1.Items(i1).SubItems(5).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(6).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(7).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(8).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(9).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(10).Text + "</td></td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(11).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(12).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(13).Text + "</td><td align=center nowrap>" + Me.ListView1.Items(i1).SubItems(14).Text + "</td><td nowrap>" + Me.ListView1.Items(i1).SubItems(15).Text + "</td>" + vbCrLf
                End If
            Next i1
            ' The footer records when the file was written and the login ID.
            h += "</table>" + vbCrLf + "<p align=right><small>ファイル作成日時：" + Format(Now, "yyyy/MM/dd HH:mm:ss") + "<br>ユーザーID：" + UserId + "</small></p>"
            h += vbCrLf + "</body></html>"
            file_number = FreeFile()
            FileOpen(file_number, Me.SaveHtml.FileName, OpenMode.Output)
            Print(file_number, h)
            FileClose(file_number)
            ' Resets the current folder to the startup folder after the save dialog, so the
            ' relative "auclog.db" and "./setting.ini" paths still point there.
            Directory.SetCurrentDirectory(Application.StartupPath)
            MessageBox.Show(Me.SaveHtml.FileName + " に保存しました。", "ファイルの保存", MessageBoxButtons.OK, MessageBoxIcon.Information)
            h = Nothing
            file_number = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Writes the rows as quoted CSV. Quotes inside a title are doubled, column 0 (the URL) is left
    ''' out, and two footer rows record the save time and the login ID.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        ' CSVファイルに保存
        Me.SaveCsv.FileName = "出品リスト-" + Format(Now, "yyyyMMddHHmmss")
        If Me.SaveCsv.ShowDialog() = DialogResult.OK Then
            Dim c As Object = """オークションID"",""出品タイトル"",""最高入札者"",""開始価格"",""現在の価格"",""個数"",""入札数"",""アクセス"",""メール"",""ウォッチ"",""値下げ交渉"",""違反申告"",""未回答質問"",""残り時間"",""終了日時""" + vbCrLf
            For i As Integer = 0 To ListView1.Items.Count - 1
                c += """" + Me.ListView1.Items(i).SubItems(1).Text + """,""" + Me.ListView1.Items(i).SubItems(2).Text.Replace("""", """""") + """,""" + Me.ListView1.Items(i).SubItems(3).Text + """,""" + Me.ListView1.Items(i).SubItems(4).Text + """,""" + Me.ListView1.Items(i).SubItems(5).Text + """,""" + Me.ListView1.Items(i).SubItems(6).Text + """,""" + Me.ListView1.Items(i).SubItems(7).Text + """,""" + Me.ListView1.Items(i).SubItems(8).Text + """,""" + Me.ListView1.Items(i).SubItems(9).Text + """,""" + Me.ListView1.Items(i).SubItems(10).Text + """,""" + Me.ListView1.Items(i).SubItems(11).Text + """,""" + Me.ListView1.Items(i).SubItems(12).Text + """,""" + Me.ListView1.Items(i).SubItems(13).Text + """,""" + Me.ListView1.Items(i).SubItems(14).Text + """,""" + Me.ListView1.Items(i).SubItems(15).Text + """" + vbCrLf
            Next
            c += """ファイル作成日時"",""" + Format(Now, "yyyy/MM/dd HH:mm:ss") + """" + vbCrLf
            c += """ユーザーID"",""" + UserId + """" + vbCrLf
            Dim file_number As Object = FreeFile()
            FileOpen(file_number, Me.SaveCsv.FileName, OpenMode.Output)
            Print(file_number, c)
            FileClose(file_number)
            ' Resets the current folder after the save dialog, for the same relative paths as the
            ' HTML export.
            Directory.SetCurrentDirectory(Application.StartupPath)
            MessageBox.Show(Me.SaveCsv.FileName + " に保存しました。", "ファイルの保存", MessageBoxButtons.OK, MessageBoxIcon.Information)
            c = Nothing
            file_number = Nothing
        End If
    End Sub

    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        ' ログイン
        Dim loginWindow As New LoginForm
        loginWindow.WebBrowser1.Navigate("http://login.yahoo.co.jp/config/login?.lg=jp&.intl=jp&.src=auc&.done=http://auctions.yahoo.co.jp/jp")
        loginWindow.ShowDialog()
        loginWindow.Dispose()
    End Sub

    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        ' ログアウト
        Dim loginWindow As New LoginForm
        loginWindow.WebBrowser1.Navigate("http://login.yahoo.co.jp/config/login?.lg=jp&.intl=jp&logout=1&.src=auc&.done=http://auctions.yahoo.co.jp/jp")
        loginWindow.ShowDialog()
        loginWindow.Dispose()
    End Sub

    ''' <summary>
    ''' Saves the settings in the keyed layout that Form1_Load's newer branch reads. If writing
    ''' fails, the program ends.
    ''' </summary>
    Private Sub Form1_UnLoad(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        ' アンロード 設定保存
        Dim settings As Object
        Dim file_number As Integer
        Dim reload_time As Integer
        Dim ignore_violation As Integer

        Try
            reload_time = 0
            ' Maps the checked reload item back to minutes. With none checked, 0 is saved, and
            ' Form1_Load then leaves auto-reload off.
            If MenuItem22.Checked = True Then
                reload_time = 15
            ElseIf MenuItem23.Checked = True Then
                reload_time = 30
            ElseIf MenuItem24.Checked Then
                reload_time = 60
            End If

            ' 違反申告無視
            ignore_violation = 0
            If MenuItem30.Checked = True Then
                ignore_violation = 1
            End If
            ' Writes one key per line, for example "[WindowWidth]=800". The widths are those of
            ' columns 1 to 15, comma-separated, and "[TextSize]" comes last.
            settings = "[ListViewWidth]=" + ListView1.Columns.Item(1).Width.ToString + "," + ListView1.Columns.Item(2).Width.ToString() + "," + ListView1.Columns.Item(3).Width.ToString() + "," + ListView1.Columns.Item(4).Width.ToString() + "," + ListView1.Columns.Item(5).Width.ToString() + "," + ListView1.Columns.Item(6).Width.ToString() + "," + ListView1.Columns.Item(7).Width.ToString() + "," + ListView1.Columns.Item(8).Width.ToString() + "," + ListView1.Columns.Item(9).Width.ToString() + "," + ListView1.Columns.Item(10).Width.ToString() + "," + ListView1.Columns.Item(11).Width.ToString() + "," + ListView1.Columns.Item(12).Width.ToString() + "," + ListView1.Columns.Item(13).Width.ToString() + "," + ListView1.Columns.Item(14).Width.ToString() + "," + ListView1.Columns.Item(15).Width.ToString() + vbCrLf + "[WindowWidth]=" + Me.Size.Width.ToString + vbCrLf + "[WindowHeight]=" + Me.Size.Height.ToString + vbCrLf + "[WindowPositionX]=" + Me.Left.ToString + vbCrLf + "[WindowPositionY]=" + Me.Top.ToString + vbCrLf + "[ReloadTime]=" + reload_time.ToString + vbCrLf + "[IgnoreViolation]=" + ignore_violation.ToString + vbCrLf + "[TextSize]=" + ListView1.Font.Size.ToString + vbCrLf
            file_number = FreeFile()
            ' Uses the full startup path, so the file is written there whatever the current folder
            ' is.
            FileOpen(file_number, Application.StartupPath + "\setting.ini", OpenMode.Output)
            Print(file_number, settings)
            FileClose(file_number)
            settings = Nothing
            file_number = 0
        Catch ex As Exception
            MessageBox.Show("設定ファイルの書き込み中にエラーが発生しました。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Sorting is refused during a run because the auction-page stage writes rows by position. Each
    ''' click flips the direction whatever column is clicked: sorting column 5 ascending, then
    ''' clicking column 7, sorts column 7 descending.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' リストビューソート
        If BrowsFlag <> "LoadEnd" Then
            MessageBox.Show("読み込み中はソートできません。　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            If ListViewSortOrder = SortOrder.Ascending Then
                ListViewSortOrder = SortOrder.Descending
            Else
                ListViewSortOrder = SortOrder.Ascending
            End If
            Dim c As Comparer = New Comparer(e.Column, ListViewSortOrder)
            ListView1.ListViewItemSorter = c
        End If
    End Sub

    ''' <summary>
    ''' Sums quantity and current price over all rows. The price text is stripped of "," and " 円",
    ''' so "1,500 円" becomes 1500. For rows with bids, the expected amount is price × the smaller of
    ''' quantity and bids: quantity 3, 2 bids and price 1500 give 3000 expected against 4500 listed.
    ''' </summary>
    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        ' 統計情報
        Dim i As Integer = ListView1.Items.Count
        Dim total_num As Integer = 0
        Dim bcount As Integer = 0
        Dim total_price As Integer = 0
        Dim expected_price As Integer = 0
        Try
            Dim i1 As Integer = 0
            ' A row whose auction page was not read still holds "-", which fails Int; the whole
            ' summary is then dropped with an error message.
            For i1 = 0 To (i - 1)
                Dim num As Integer = Int(ListView1.Items(i1).SubItems(6).Text)
                Dim bids As Integer = Int(ListView1.Items(i1).SubItems(7).Text)
                Dim price As Integer = Int(ListView1.Items(i1).SubItems(5).Text.Replace(",", "").Replace(" 円", ""))
                total_price += (price * num)
                total_num += num
                If Int(ListView1.Items(i1).SubItems(7).Text) > 0 Then
                    bcount += 1
                    If num <= bids Then
                        expected_price += (price * num)
                    Else
                        expected_price += (price * bids)
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("データの処理中にエラーが発生しました。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Dim mes As String = "オークション数：" + i.ToString + vbCrLf
        mes += "入札のあるオークション数：" + bcount.ToString + vbCrLf
        mes += "出品商品数：" + total_num.ToString + vbCrLf
        ' Format "C" renders the amount in the current culture's currency style.
        mes += "出品金額：" + Format(total_price, "C") + vbCrLf
        mes += "落札予想金額：" + Format(expected_price, "C")
        ' The summary text is handed to StatisticalInfo.
        Dim s As New StatisticalInfo(mes)
    End Sub

    Private Sub MenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem18.Click
        ' 大きい文字
        MenuItem18.Checked = True
        MenuItem19.Checked = False
        MenuItem20.Checked = False
        ListView1.Font = New Font("MS UI Gothic", 16)
    End Sub

    Private Sub MenuItem19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem19.Click
        ' 中くらいの文字
        MenuItem18.Checked = False
        MenuItem19.Checked = True
        MenuItem20.Checked = False
        ListView1.Font = New Font("MS UI Gothic", 12)
    End Sub

    Private Sub MenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem20.Click
        ' 小さい文字
        MenuItem18.Checked = False
        MenuItem19.Checked = False
        MenuItem20.Checked = True
        ListView1.Font = New Font("MS UI Gothic", 9)
    End Sub

    Private Sub MenuItem22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem22.Click
        ' 15分自動更新
        MenuItem22.Checked = True
        MenuItem23.Checked = False
        MenuItem24.Checked = False
        MenuItem26.Enabled = True
        StatusBarPanel3.Text = "自動更新：15分"
        ' The interval is in milliseconds: 15 × 60 × 1000 = 900000.
        Timer1.Interval = 900000
        Timer1.Enabled = True
    End Sub

    Private Sub MenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem23.Click
        ' 30分自動更新
        MenuItem22.Checked = False
        MenuItem23.Checked = True
        MenuItem24.Checked = False
        MenuItem26.Enabled = True
        StatusBarPanel3.Text = "自動更新：30分"
        ' 30 × 60 × 1000 = 1800000 milliseconds.
        Timer1.Interval = 1800000
        Timer1.Enabled = True
    End Sub

    Private Sub MenuItem24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem24.Click
        ' 1時間自動更新
        MenuItem22.Checked = False
        MenuItem23.Checked = False
        MenuItem24.Checked = True
        MenuItem26.Enabled = True
        StatusBarPanel3.Text = "自動更新：1時間"
        ' 60 × 60 × 1000 = 3600000 milliseconds.
        Timer1.Interval = 3600000
        Timer1.Enabled = True
    End Sub

    Private Sub MenuItem26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem26.Click
        ' 更新しない
        MenuItem22.Checked = False
        MenuItem23.Checked = False
        MenuItem24.Checked = False
        ' Clears every interval item, disables this item and stops the timer; the saved reload
        ' time then becomes 0.
        MenuItem26.Enabled = False
        StatusBarPanel3.Text = "自動更新：無効"
        Timer1.Enabled = False
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' リロード
        Reload(Nothing, Nothing)
    End Sub

    ' ログ情報
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' Acts only when exactly one row is selected and the log window is open.
        If ListView1.SelectedItems.Count <> 1 Then Exit Sub
        If logform Is Nothing Then Exit Sub
        If logform.IsDisposed = True Then Exit Sub

        'データを読み込み
        Dim sda As SQLiteDataAdapter = New SQLiteDataAdapter("SELECT * FROM log WHERE オークションID = @id;", scn2)
        ' Looks the auction ID in cell 1 up through scn2, leaving scn and its transaction
        ' untouched.
        sda.SelectCommand.Parameters.AddWithValue("@id", ListView1.SelectedItems(0).SubItems(1).Text)
        Dim ds As DataSet = New DataSet
        Try
            scn2.Open()
            'SELECTしたデータを取得する
            sda.Fill(ds, "log")
            scn2.Close()
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
            scn2.Close()
            Exit Sub
        End Try

        'データを表示
        logform.Text = "ログ情報 - " + ListView1.SelectedItems(0).SubItems(2).Text
        logform.DataGridView1.DataSource = ds.Tables("log")
        ' With SELECT *, column 7 is the eighth table column, the update time. Its "yyyy/MM/dd
        ' HH:mm:ss" text sorts in time order, so sorting descending puts the newest snapshot
        ' first.
        logform.DataGridView1.Sort(logform.DataGridView1.Columns(7), System.ComponentModel.ListSortDirection.Descending)
    End Sub

    Private Sub MenuItem29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem29.Click
        ' ログ照会
        If logform Is Nothing Then
            logform = New LogInfo
        Else
            If logform.IsDisposed = True Then
                logform = New LogInfo
            End If
        End If
        logform.Show()
        ListView1_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    ' 違反申告無視
    Private Sub MenuItem30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem30.Click
        ' Toggles whether violation reports are ignored. The change reaches rows only when they
        ' are next highlighted, affects every later HTML export, and is saved on close.
        MenuItem30.Checked = Not MenuItem30.Checked
    End Sub
End Class
