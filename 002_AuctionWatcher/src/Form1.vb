Imports System.IO
Imports AxSHDocVw

''' <summary>
''' Main window that lists the signed-in user's selling auctions. It fills ListView1 in two
''' browser-driven phases, tracked by BrowsFlag: first the paged selling list, then each item's own
''' page for the detail columns. It also persists layout and options to setting.ini and exports the
''' list as HTML or CSV. Column 0 holds the item page URL. Columns 1 to 13 hold the ID, title, top
''' bidder, start price, current price, quantity, bids, access, mail, watch, violation reports,
''' unanswered questions and remaining time.
''' </summary>
Public Class Form1

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期化を InitializeComponent() 呼び出しの後で追加します。

    End Sub

    ''' <summary>
    ''' Phase marker shared by DocumentComplete and the sort handler: "SellingList" while list pages
    ''' load, "PageData" while item pages load, and "LoadEnd" once the last item page is done.
    ''' </summary>
    Private BrowsFlag As String
    ''' <summary>
    ''' Index of the ListView row whose item page is currently loading during the "PageData" phase.
    ''' </summary>
    Private Count As Integer
    ''' <summary>
    ''' Page number of the selling list being read. 1 means the first page, which is also where the
    ''' user ID is picked up.
    ''' </summary>
    Private Cnt As Integer = 1
    ''' <summary>
    ''' Login ID taken from the greeting on the first list page. It is shown in the title bar and
    ''' written into the footer of both exports.
    ''' </summary>
    Private UserId As Object
    Private Version As String = "1.96"

    Private BrowserWrapper As BrowserWrapper

    ''' <summary>
    ''' Direction shared by every column sort. Each header click flips it, so clicking a new column
    ''' also reverses the order.
    ''' </summary>
    Private ListViewSortOrder As System.Windows.Forms.SortOrder

    ''' <summary>
    ''' Mirrors the embedded browser's status text into the first status bar panel.
    ''' </summary>
    Private Sub Brows_Status(ByVal sender As System.Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_StatusTextChangeEvent) Handles AxWebBrowser1.StatusTextChange
        StatusBarPanel1.Text = e.text
    End Sub

    ''' <summary>
    ''' Restores saved settings, then starts the first phase by loading page 1 of the selling list.
    ''' Any settings error deletes the file and ends the program, so the next start runs with
    ''' defaults.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        BrowserWrapper = New BrowserWrapper(AxWebBrowser1)

        ' setting.ini is read from the startup folder, where it is saved, whatever working folder a
        ' shortcut names.
        Directory.SetCurrentDirectory(Application.StartupPath)

        Me.Text = "オークションウォッチャー" & Version

        '設定ファイル読み込み
        Dim temp1 As Integer
        Dim temp2 As Integer

        Try

            If File.Exists("./setting.ini") Then
                Dim c As Short = 0
                Dim setting As String = ""
                Dim ListViewColumnWidth As Object
                Dim i As Integer

                ' The lines are joined with no separator. Every value therefore runs straight into
                ' the next "[" key, which is why "[" serves as the end marker below.
                i = FreeFile()
                FileOpen(i, "./setting.ini", OpenMode.Input)
                While Not EOF(i)
                    setting = setting + LineInput(i)
                    c = c + 1
                End While
                FileClose(i)

                ' Files without a WindowPositionX key use the older fixed-order layout:
                ' ListViewWidth, WindowWidth, WindowHeight, with the height running to the end of
                ' the text.
                If setting.IndexOf("[WindowPositionX]") = -1 Then

                    'バージョン 1.5以前
                    temp1 = InStr(setting, "[ListViewWidth]=")
                    temp2 = InStr(setting, "[WindowWidth]=")
                    ' The offsets 16, 14 and 15 are the lengths of "[ListViewWidth]=",
                    ' "[WindowWidth]=" and "[WindowHeight]=". Each Mid starts right after its key
                    ' and stops at the next key's position.
                    ListViewColumnWidth = Mid(setting, temp1 + 16, temp2 - temp1 - 16)
                    temp1 = InStr(setting, "[WindowHeight]=")
                    Me.Width = Mid(setting, temp2 + 14, temp1 - temp2 - 14)
                    Me.Height = Mid(setting, temp1 + 15)

                Else

                    ' ListViewWidth is a comma-separated list of 13 widths, one for each of
                    ' columns 1 to 13, in the order the close handler writes them.
                    ListViewColumnWidth = StringControl.GetBetween(setting, "[ListViewWidth]=", "[")

                    Me.Width = StringControl.GetBetween(setting, "[WindowWidth]=", "[")
                    Me.Height = StringControl.GetBetween(setting, "[WindowHeight]=", "[")
                    Dim tmp1 As Integer = StringControl.GetBetween(setting, "[WindowPositionX]=", "[")
                    ' A window closed while minimized reports -32000 for Left and Top. Negative
                    ' saved values are skipped, so the designer position stays.
                    If tmp1 >= 0 Then Me.Left = tmp1
                    Dim tmp2 As Integer = StringControl.GetBetween(setting, "[WindowPositionY]=", "[")
                    If tmp2 >= 0 Then Me.Top = tmp2

                    'IndexOf 文字列中の文字/文字列を検索

                    If setting.IndexOf("[ReloadTime]=") <> -1 Then
                        ' The saved period is restored by calling the matching menu handler, which
                        ' checks the item and starts Timer1. The value 0, written when auto reload
                        ' is off, matches no branch and leaves the timer off.
                        Dim temp As Integer = StringControl.GetBetween(setting, "[ReloadTime]=", "[")
                        If temp = 15 Then
                            Me.MenuItem22_Click(Nothing, Nothing)
                        ElseIf temp = 30 Then
                            Me.MenuItem23_Click(Nothing, Nothing)
                        ElseIf temp = 60 Then
                            Me.MenuItem24_Click(Nothing, Nothing)
                        End If
                    End If

                    If setting.IndexOf("[IgnoreViolation]=") <> -1 Then
                        Dim temp As Integer = StringControl.GetBetween(setting, "[IgnoreViolation]=", "[")
                        ' 1 means violation reports are ignored. MenuItem30 controls the red row
                        ' color here and in the HTML export.
                        If temp = 1 Then
                            Me.MenuItem30.Checked = True
                        End If
                    End If

                    'テキストサイズの設定
                    Dim temp3 As Integer = Int(StringControl.DeleteHead(setting, "[TextSize]="))
                    If temp3 > 0 Then
                        Me.ListView1.Font = New System.Drawing.Font("MS UI Gothic", temp3)
                        If temp3 = 16 Then
                            Me.MenuItem18.Checked = True
                        ElseIf temp3 = 12 Then
                            Me.MenuItem19.Checked = True
                        ElseIf temp3 = 9 Then
                            Me.MenuItem20.Checked = True
                        End If
                    End If

                End If

                Dim cells(11) As Object

                ' Split yields one entry per saved width. Entry c-1 goes to column c, so column 0,
                ' the hidden URL column, keeps its designer width.
                cells = Split(ListViewColumnWidth, ",")

                'リストビューの幅を変更
                For c = 1 To 13
                    Me.ListView1.Columns(c).Width = Int(cells(c - 1))
                Next

                'setting変数開放
                setting = Nothing
                i = Nothing
                temp1 = Nothing
                temp2 = Nothing
                ListViewColumnWidth = Nothing
                cells = Nothing
                c = Nothing

            Else
                ' Without a settings file the 9-point menu item is checked. If a helper program
                ' exists in the Plugin folder, it is started with fixed arguments.
                MenuItem20.Checked = True
                If File.Exists("./Plugin/jwv.exe") Then
                    Diagnostics.Process.Start(Application.StartupPath & "\Plugin\jwv.exe", "PA026319 2")
                End If
            End If

        Catch ex As Exception
            ' Any parse or conversion failure lands here. The file is deleted before the program
            ' ends, so a corrupt file cannot block every later start.
            MessageBox.Show("設定ファイル読み込みエラー。" + vbCrLf + vbCrLf + ex.ToString, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            File.Delete("./setting.ini")
            End

        End Try

        ' Starts phase one: Cnt = 1 and BrowsFlag "SellingList" tell DocumentComplete to parse the
        ' page that this navigation loads.
        Cnt = 1
        BrowsFlag = "SellingList"
        StatusBarPanel2.Text = "出品リスト取得中"
        AxWebBrowser1.Navigate("http://openuser.auctions.yahoo.co.jp/jp/show/mystatus?select=selling")
    End Sub

    ''' <summary>
    ''' Clears the list and restarts both phases from page 1, whatever phase is running. The timer
    ''' also calls it, with Nothing arguments.
    ''' </summary>
    Private Sub Reload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        Me.Text = "オークションウォッチャー" & Version
        Me.ListView1.Items.Clear()
        Me.ListViewSortOrder = System.Windows.Forms.SortOrder.Ascending
        ' Sorts ascending on column 13, remaining time. Because ListViewSortOrder is reset to
        ' Ascending, the next header click sorts descending.
        Dim lvSorter As New Comparer(13, Me.ListViewSortOrder)
        Me.ListView1.ListViewItemSorter = lvSorter
        Cnt = 1
        BrowsFlag = "SellingList"
        StatusBarPanel2.Text = "出品リスト取得中"
        AxWebBrowser1.Navigate("http://openuser.auctions.yahoo.co.jp/jp/show/mystatus?select=selling")
    End Sub

    ''' <summary>
    ''' Opens the selected row's column 0 URL with the shell's default handler. Only a single
    ''' selection holding an absolute http or https URI is opened; anything else is ignored.
    ''' </summary>
    Private Sub Listview_WClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        If ListView1.SelectedItems.Count = 1 Then
            If ListView1.SelectedItems.Item(0).Text <> "" Then
                Dim pageUri As Uri = Nothing
                If Uri.TryCreate(ListView1.SelectedItems.Item(0).Text, UriKind.Absolute, pageUri) AndAlso
                   (pageUri.Scheme = Uri.UriSchemeHttp OrElse pageUri.Scheme = Uri.UriSchemeHttps) Then
                    CreateObject("WScript.Shell").Run("""" & pageUri.AbsoluteUri & """")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' One handler drives both phases. Each completed page is parsed, and the next navigation is
    ''' issued from here, so pages load one at a time until the phase ends. Parsing uses fixed HTML
    ''' markers, so a change in the site's markup changes what is found.
    ''' </summary>
    Private Sub AxWebBrowser1_DocumentComplete(ByVal sender As System.Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles AxWebBrowser1.DocumentComplete
        If Me.BrowsFlag = "SellingList" Then
            Dim PData(5) As Object
            Dim lastPage As Boolean = False
            Dim source As Object
            Dim temp1 As Integer
            Dim temp2 As Integer
            Dim data1 As Object

            source = AxWebBrowser1.Document.body.innerHTML
            ' The greeting is read only on page 1. It takes up to 100 characters after the
            ' greeting marker and cuts them at " さん" to get the user ID.
            If Cnt = 1 Then
                'ユーザーIDをタイトルバーに表示
                temp1 = InStr(source, "<B>こんにちは、")
                If temp1 <> 0 Then
                    UserId = Mid(source, temp1 + 10, 100)
                    temp1 = InStr(UserId, " さん")
                    UserId = Mid(UserId, 1, temp1 - 1)
                    Me.Text = "オークションウォッチャー" & Version & " : ログインID [ " & UserId & " ]"
                End If
                temp1 = Nothing
            End If
            'オークションリストの存在チェック
            'データの最初<TR bgColor=
            'データの最後<TD>-
            temp1 = InStr(source, "最高額入札者</A></B></SMALL></TD>")
            If temp1 = 0 Then
                If InStr(source, "出品中のオークションはありません。") <> 0 Then
                    ' An empty-list page on page 1 means nothing is being sold. On a later page it
                    ' only means the previous page was the last one.
                    If Cnt = 1 Then
                        StatusBarPanel2.Text = ""
                        MessageBox.Show("出品中のオークションはありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    Else
                        lastPage = True
                    End If
                ElseIf InStr(source, "一致するページはありませんでした。") <> 0 Then
                    If Cnt = 1 Then
                        StatusBarPanel2.Text = ""
                        MessageBox.Show("出品中のオークションはありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    Else
                        lastPage = True
                    End If
                Else
                    'セッションが切れてログインしていない?
                    If InStr(source, "ログインしたままにする") <> 0 Then
                        StatusBarPanel2.Text = ""
                        MessageBox.Show("ログイン後に「リスト更新 - 実行」をクリックしてください。" + vbCrLf + vbCrLf + "ログイン時「ログインしたままにする」に必ずチェックを入れてください。", "未ログイン", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        'ログインフォーム
                        Dim loginWindow As New LoginForm
                        loginWindow.AxWebBrowser1.Navigate("http://login.yahoo.co.jp/config/login?.lg=jp&.intl=jp&.src=auc&.done=http://auctions.yahoo.co.jp/jp")
                        loginWindow.ShowDialog()
                        loginWindow.Dispose()

                        Me.Text = "オークションウォッチャー" & Version
                        Exit Sub

                    ElseIf InStr(source, "パスワードの再確認") <> 0 Then
                        StatusBarPanel2.Text = ""
                        MessageBox.Show("パスワード入力後に「リスト更新 - 実行」をクリックしてください。", "パスワードの確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Dim loginWindow As New LoginForm
                        loginWindow.AxWebBrowser1.Navigate("http://openuser.auctions.yahoo.co.jp/jp/show/mystatus?select=selling")
                        loginWindow.ShowDialog()
                        loginWindow.Dispose()
                        Me.Text = "オークションウォッチャー" & Version
                        Exit Sub
                    ElseIf InStr(source, "利用登録ナビ") <> 0 Then
                        StatusBarPanel2.Text = ""
                        MessageBox.Show("現在ログイン中のIDはオークション登録が行われていません。" + vbCrLf + "オークション登録されたIDでログイン後に「リスト更新 - 実行」をクリックしてください。" + vbCrLf + vbCrLf + "ログイン時「次回からIDの入力を省略」に必ずチェックを入れてください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Dim loginWindow As New LoginForm
                        loginWindow.AxWebBrowser1.Navigate("http://login.yahoo.co.jp/config/login?.lg=jp&.intl=jp&.src=auc&.done=http://auctions.yahoo.co.jp/jp")
                        loginWindow.ShowDialog()
                        loginWindow.Dispose()
                        Me.Text = "オークションウォッチャー" & Version
                        Exit Sub
                    ElseIf InStr(source, "取り消されたアクション") Or InStr(source, "ページが表示できません") Then
                        StatusBarPanel2.Text = ""
                        MessageBox.Show("出品リストにアクセスできませんでした。" + vbCrLf + "ネットワークの設定、セキュリティソフトの設定を確認してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Me.Text = "オークションウォッチャー" & Version
                        Exit Sub
                    Else
                        StatusBarPanel2.Text = ""
                        MessageBox.Show("出品リストの取り込みに失敗しました（原因不明）" + vbCrLf + "※仕様が変更された可能性があります。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End
                    End If

                End If
            Else
                'レスポンスデータから余計な部分を削除
                data1 = Mid(source, temp1)

                ' Each pass consumes one table row from data1 and adds one ListView item. The loop
                ' stops when no item link remains or a row lacks its price or time cell.
                While True
                    temp1 = InStr(data1, "http://page")
                    If temp1 = 0 Then
                        Exit While
                    End If
                    data1 = Mid(data1, temp1)
                    temp1 = InStr(data1, ">")
                    ' Takes the link up to the "&gt;" but drops the one character just before it.
                    ' PData(4) keeps that full URL for column 0, and PData(0) is cut to the text
                    ' after "auction/", the ID shown in column 1.
                    PData(0) = Mid(data1, 1, temp1 - 2)
                    PData(4) = PData(0)
                    temp2 = InStr(data1, "</A>")
                    ' The link text between ">" and "</A>" is the title. Its HTML entities are
                    ' decoded further down.
                    PData(1) = Mid(data1, temp1 + 1, temp2 - temp1 - 1)
                    temp1 = InStr(PData(0), "auction/")
                    PData(0) = Mid(PData(0), temp1 + 8)
                    temp1 = InStr(data1, "<TD noWrap align=right><B>")
                    If temp1 = 0 Then
                        'オークションリストの存在チェック
                        'データの最後<TD>-
                        Exit While
                    End If
                    ' 26 is the length of the bold right-aligned cell marker. The text up to
                    ' "</B></TD>" becomes the current price in column 5.
                    data1 = Mid(data1, temp1 + 26)
                    temp1 = InStr(data1, "</B></TD>")
                    PData(2) = Mid(data1, 1, temp1 - 1)
                    temp1 = InStr(data1, "<TD noWrap align=right>")
                    If temp1 = 0 Then
                        'オークションリストの存在チェック
                        'データの最後<TD>-
                        Exit While
                    End If
                    ' 23 is the length of the plain right-aligned cell marker. The text up to the
                    ' next "<A" is the remaining time for column 13.
                    data1 = Mid(data1, temp1 + 23)
                    temp1 = InStr(data1, "<A")
                    PData(3) = Mid(data1, 1, temp1 - 1)

                    ' PData(3) is a prefix of data1 starting at position 1, so positions found in
                    ' PData(3) index data1 the same way. In the red bold form the cut runs from
                    ' just after "<B>" through "分": with "<B>" at 10 and "分" at 15, Mid(data1, 13,
                    ' 4) returns characters 13 to 16.
                    If (PData(3) Like "*red><B>*") Then
                        temp1 = InStr(PData(3), "<B>")
                        temp2 = InStr(PData(3), "分")
                        PData(3) = Mid(data1, temp1 + 3, temp2 - temp1 - 2)
                    ElseIf (PData(3) Like "*</FONT>") Then
                        temp1 = InStr(PData(3), "red>")
                        temp2 = InStr(PData(3), "</FONT>")
                        PData(3) = Mid(data1, temp1 + 4, temp2 - temp1 - 4)
                    End If

                    temp1 = InStr(data1, "</TD></TR>")
                    data1 = Mid(data1, temp1 + 10)
                    PData(1) = PData(1).Replace("&quot;", Chr(34))
                    PData(1) = PData(1).Replace("&lt;", "<")
                    PData(1) = PData(1).Replace("&gt;", ">")
                    PData(1) = PData(1).Replace("&nbsp;", " ")
                    ' "&amp;" is decoded last, so a title holding "&amp;lt;" becomes the literal
                    ' "&lt;" and is not decoded a second time into "<".
                    PData(1) = PData(1).Replace("&amp;", "&")
                    ' Creates all 14 cells at once. The detail columns hold "-" until their item
                    ' page is read in the next phase.
                    ListView1.Items.Add(New ListViewItem(New String() {PData(4), PData(0), PData(1), "-", "-", PData(2), "-", "-", "-", "-", "-", "-", "-", PData(3)}))

                End While
                ' Checked after parsing page Cnt, so reading stops once page 61 has been parsed.
                If Cnt > 60 Then
                    MessageBox.Show("取得情報が上限の3000件を超えました。")
                    lastPage = True
                End If
            End If

            ' Another list page is loaded with apg set to the next page number. When the list ends
            ' and has rows, phase two starts with row 0's URL; the nonzero Count converts to True.
            If lastPage = False Then
                Cnt = Cnt + 1
                AxWebBrowser1.Navigate("http://openuser.auctions.yahoo.co.jp/jp/show/mystatus?select=selling&apg=" + Cnt.ToString + "")
            Else
                If ListView1.Items.Count Then
                    Count = 0
                    BrowsFlag = "PageData"
                    StatusBarPanel2.Text = "詳細データ取得中(1/" + ListView1.Items.Count.ToString + ")"
                    AxWebBrowser1.Navigate(ListView1.Items(0).Text)
                End If
            End If

        ElseIf Me.BrowsFlag = "PageData" Then

            ' Slots: 0 access, 1 mail, 2 watch, 3 bids, 4 start price, 5 violation reports, 6
            ' unanswered questions, 7 top bidder. quantity is read separately as an Integer.
            Dim PageData(7)
            Dim PData As Object
            Dim quantity As Integer

            ' A page that cannot be read, such as an error page, is reported and its row left as it was.
            Try
                PData = AxWebBrowser1.Document.body.innerHTML
                ' Each value is read with GetBetween2 after a DeleteHead call naming its table
                ' label. The calls follow the order in which the labels appear on the item page.
                StringControl.DeleteHead(PData, "<TH class=decBg01>入札件数</TH>")
                PageData(3) = StringControl.GetBetween2(PData, "Bids"">", "</")
                StringControl.DeleteHead(PData, "<TH>個数<BR>")
                StringControl.DeleteHead(PData, "</TD>")
                quantity = StringControl.GetBetween2(PData, ">", "</TD>")
                StringControl.DeleteHead(PData, "<TH>開始時の価格</TH>")
                PageData(4) = StringControl.GetBetween2(PData, "Price"">", "</TD>")
                StringControl.DeleteHead(PData, "<TH>最高額入札者</TH>")
                StringControl.DeleteHead(PData, "</TD>")
                PageData(7) = StringControl.GetBetween2(PData, "<TD>", "</TD>")
                ' "なし" means no bidder, which leaves the cell empty. Otherwise the text becomes
                ' "name(score)": "abc / 評価：12&nbsp;..." is cut at "&", and " / 評価：" becomes "(",
                ' giving "abc(12)". The HTML export relies on the part before "(" being the user
                ' ID.
                If PageData(7).ToString.IndexOf("なし") = -1 Then
                    If PageData(7).ToString.IndexOf("評価") <> -1 Then
                        PageData(7) = PageData(7).ToString.Substring(0, PageData(7).ToString.IndexOf("&")).Replace(" / 評価：", "(") & ")"
                    Else
                        PageData(7) = PageData(7).ToString.Substring(0, PageData(7).ToString.IndexOf("<BR>")).Replace(" / ", "(") & ")"
                    End If
                Else
                    PageData(7) = ""
                End If

                StringControl.DeleteHead(PData, "<TH vAlign=top>アクセス総数</TH>")
                PageData(0) = StringControl.GetBetween2(PData, "<TD>： ", "</TD>")
                StringControl.DeleteHead(PData, "<TH vAlign=top>ウォッチリストに追加された数</TH>")
                PageData(2) = StringControl.GetBetween2(PData, "<TD>： ", "</TD>")
                StringControl.DeleteHead(PData, "友だちにメールを送られた数</A>")
                PageData(1) = StringControl.GetBetween2(PData, "<TD>： ", "</TD>")
                StringControl.DeleteHead(PData, ">違反商品の申告をされた数</A>")
                StringControl.DeleteHead(PData, "：")
                PageData(5) = StringControl.GetBetween2(PData, """>", "</A>")

                ' Pages without the unanswered-question link count as "0". That value is both
                ' shown and tested for the green row color.
                If PData.IndexOf("未回答の質問が<A") <> -1 Then
                    StringControl.DeleteHead(PData, "未回答の質問が<A")
                    PageData(6) = StringControl.GetBetween2(PData, """>", "件</A>")
                Else
                    PageData(6) = "0"
                End If

                ' Fills the detail cells of the row at index Count. Columns 5 and 13 keep the
                ' values taken from the list page.
                ListView1.Items(Count).SubItems(3).Text = PageData(7)
                ListView1.Items(Count).SubItems(4).Text = PageData(4)
                ListView1.Items(Count).SubItems(6).Text = quantity
                ListView1.Items(Count).SubItems(7).Text = PageData(3)
                ListView1.Items(Count).SubItems(8).Text = PageData(0)
                ListView1.Items(Count).SubItems(9).Text = PageData(1)
                ListView1.Items(Count).SubItems(10).Text = PageData(2)
                ListView1.Items(Count).SubItems(11).Text = PageData(5)
                ListView1.Items(Count).SubItems(12).Text = PageData(6)

                ' Color priority: green for unanswered questions, then blue for any bids, then red
                ' for violation reports. Red is applied only while MenuItem30 is unchecked. The
                ' HTML export repeats this priority.
                If Not PageData(6) = "0" Then
                    ListView1.Items(Count).BackColor = Color.FromArgb(155, 255, 155) '緑
                ElseIf Not PageData(3) = "0" Then
                    ListView1.Items(Count).BackColor = Color.FromArgb(153, 192, 255) '青
                ElseIf MenuItem30.Checked = False Then
                    If Not PageData(5) = "0" Then
                        ListView1.Items(Count).BackColor = Color.FromArgb(255, 0, 0) '赤
                    End If
                End If
            Catch ex As Exception
                ' A parse failure is reported and the row keeps its "-" cells. The advance below
                ' runs outside the Try, so the remaining rows are still fetched.
                MessageBox.Show("オークションページ解析中にエラーが発生しました。" + vbCrLf + "Yahoo!オークションのシステムに変更があった可能性があります。" + vbCrLf + vbCrLf + ex.ToString, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' Advances to the next row's page. After the last row, BrowsFlag becomes "LoadEnd",
            ' which is the only state in which column sorting is allowed.
            If Count + 1 < ListView1.Items.Count Then
                Count = Count + 1
                StatusBarPanel2.Text = "詳細データ取得中(" + (Count + 1).ToString + "/" + ListView1.Items.Count.ToString + ")"
                AxWebBrowser1.Navigate(ListView1.Items(Count).Text)
            Else
                StatusBarPanel2.Text = "出品データ取得完了(" + Date.Now.ToString("yyyy/MM/dd HH:mm:ss") + ")"

                BrowsFlag = "LoadEnd"

            End If
        End If

    End Sub

    ''' <summary>
    ''' Ends the program at once, without going through the form's close events.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        End
    End Sub

    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        MessageBox.Show("オークションウォッチャー" & Version & "　　　　", "バージョン情報", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Opens a fixed web page with the shell's default handler.
    ''' </summary>
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Dim WSH
        WSH = CreateObject("WScript.Shell")
        WSH.Run("""" & "http://www.homepage.example/" & """")
        WSH = Nothing
    End Sub

    ''' <summary>
    ''' Writes the list as an HTML table to the chosen file. It skips column 0 and puts the ID into
    ''' each title's link, and the rows use the same color priority as the on-screen list.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Dim targetfile, contents As Object
        Dim UlData As String
        Dim i As Integer

        'ファイル名
        Me.SaveHtml.FileName = "出品リスト-" + Format(Now(), "yyyyMMddHHmmss")

        If Me.SaveHtml.ShowDialog() = DialogResult.OK Then

            contents = "<html><head><title>■出品リスト■</title></head><body>" & vbCrLf
            contents = contents + "<table border=1 cellspacing=0 cellpadding=3 width=100%><tr align=center bgcolor=#CCCCCC>" +
                                       "<td nowrap><b>出品タイトル</td>" +
                                       "<td width=8% nowrap><b>最高入札者</td>" +
                                       "<td width=8% nowrap><b>開始価格</td>" +
                                       "<td width=8% nowrap><b>現在の価格</td>" +
                                       "<td width=5% nowrap><b>個数</td>" +
                                       "<td width=5% nowrap><b>入札数</td>" +
                                       "<td width=5% nowrap><b>アクセス</td>" +
                                       "<td width=5% nowrap><b>メール</td>" +
                                       "<td width=5% nowrap><b>ウォッチ</td>" +
                                       "<td width=5% nowrap><b>違反申告</td>" +
                                       "<td width=5% nowrap><b>未回答質問</td>" +
                                       "<td width=5% nowrap><b>残り時間</td></tr>" & vbCrLf

            For i = 0 To ListView1.Items.Count - 1
                ' An empty top-bidder cell becomes "<br>". A "name(score)" value becomes a link to
                ' the rating page for the name before "(": "abc(12)" links userID abc.
                If ListView1.Items(i).SubItems(3).Text = "" Then
                    UlData = "<br>"
                ElseIf ListView1.Items(i).SubItems(3).Text.IndexOf("(") = -1 Then
                    ' A row whose item page has not been read keeps its "-" placeholder, shown with no link.
                    UlData = ListView1.Items(i).SubItems(3).Text
                Else
                    UlData = "<a href=""http://rating.auctions.yahoo.co.jp/jp/show/rating?userID=" + ListView1.Items(i).SubItems(3).Text.Substring(0, ListView1.Items(i).SubItems(3).Text.IndexOf("(")) + """ target=_blank>" + ListView1.Items(i).SubItems(3).Text + "</a>"
                End If
                ' Green, blue, red or plain is chosen exactly as in the detail phase, with the
                ' same checks on columns 12, 7 and 11 and the MenuItem30 condition. Every branch
                ' writes the same twelve cells and differs only in the row's bgcolor.
                If (ListView1.Items(i).SubItems(12).Text <> "0") Then '緑
                    contents = contents + "<tr bgcolor=#9BFF9B>" _
                & "<td><a href=http://page.auctions.yahoo.co.jp/jp/auction/" + ListView1.Items(i).SubItems(1).Text + " target=_blank>" + ListView1.Items(i).SubItems(2).Text + "</a></td>" _
                + "<td align=center nowrap>" + UlData + "</td>" _
                + "<td align=right nowrap>" + ListView1.Items(i).SubItems(4).Text + "</td>" _
                + "<td align=right nowrap>" + ListView1.Items(i).SubItems(5).Text + "</td>" _
                + "<td align=center nowrap>" + ListView1.Items(i).SubItems(6).Text + "</td>" _
                + "<td align=center nowrap>" + ListView1.Items(i).SubItems(7).Text + "</td>" _
                + "<td align=center nowrap>" + ListView1.Items(i).SubItems(8).Text + "</td>" _
                + "<td align=center nowrap>" + ListView1.Items(i).SubItems(9).Text + "</td>" _
                + "<td align=center nowrap>" + ListView1.Items(i).SubItems(10).Text + "</td>" _
                + "</td><td align=center nowrap>" + ListView1.Items(i).SubItems(11).Text _
                + "</td><td align=center nowrap>" + ListView1.Items(i).SubItems(12).Text _
                + "</td><td align=center nowrap>" + ListView1.Items(i).SubItems(13).Text _
                + "</td>" + vbCrLf
                ElseIf (ListView1.Items(i).SubItems(7).Text <> "0") Then '青
                    contents = contents + "<tr bgcolor=#99CCFF>" _
                    & "<td><a href=http://page.auctions.yahoo.co.jp/jp/auction/" + ListView1.Items(i).SubItems(1).Text + " target=_blank>" + ListView1.Items(i).SubItems(2).Text + "</a></td>" _
                    + "<td align=center nowrap>" + UlData + "</td>" _
                    + "<td align=right nowrap>" + ListView1.Items(i).SubItems(4).Text + "</td>" _
                    + "<td align=right nowrap>" + ListView1.Items(i).SubItems(5).Text + "</td>" _
                    + "<td align=center nowrap>" + ListView1.Items(i).SubItems(6).Text + "</td>" _
                    + "<td align=center nowrap>" + ListView1.Items(i).SubItems(7).Text + "</td>" _
                    + "<td align=center nowrap>" + ListView1.Items(i).SubItems(8).Text + "</td>" _
                    + "<td align=center nowrap>" + ListView1.Items(i).SubItems(9).Text + "</td>" _
                    + "<td align=center nowrap>" + ListView1.Items(i).SubItems(10).Text + "</td>" _
                    + "</td><td align=center nowrap>" + ListView1.Items(i).SubItems(11).Text _
                    + "</td><td align=center nowrap>" + ListView1.Items(i).SubItems(12).Text _
                    + "</td><td align=center nowrap>" + ListView1.Items(i).SubItems(13).Text _
                    + "</td>" + vbCrLf
                ElseIf (MenuItem30.Checked = False) Then
                    If (ListView1.Items(i).SubItems(11).Text <> "0") Then  '赤
                        contents = contents + "<tr bgcolor=#FF0000>" _
                        & "<td><a href=http://page.auctions.yahoo.co.jp/jp/auction/" + ListView1.Items(i).SubItems(1).Text + " target=_blank>" + ListView1.Items(i).SubItems(2).Text + "</a></td>" _
                        + "<td align=center nowrap>" + UlData + "</td>" _
                        + "<td align=right nowrap>" + ListView1.Items(i).SubItems(4).Text + "</td>" _
                        + "<td align=right nowrap>" + ListView1.Items(i).SubItems(5).Text + "</td>" _
                        + "<td align=center nowrap>" + ListView1.Items(i).SubItems(6).Text + "</td>" _
                        + "<td align=center nowrap>" + ListView1.Items(i).SubItems(7).Text + "</td>" _
                        + "<td align=center nowrap>" + ListView1.Items(i).SubItems(8).Text + "</td>" _
                        + "<td align=center nowrap>" + ListView1.Items(i).SubItems(9).Text + "</td>" _
                        + "<td align=center nowrap>" + ListView1.Items(i).SubItems(10).Text + "</td>" _
                        + "</td><td align=center nowrap>" + ListView1.Items(i).SubItems(11).Text _
                        + "</td><td align=center nowrap>" + ListView1.Items(i).SubItems(12).Text _
                        + "</td><td align=center nowrap>" + ListView1.Items(i).SubItems(13).Text _
                        + "</td>" + vbCrLf
                    Else
                        contents = contents + "<tr>" _
                        & "<td><a href=http://page.auctions.yahoo.co.jp/jp/auction/" + ListView1.Items(i).SubItems(1).Text + " target=_blank>" + ListView1.Items(i).SubItems(2).Text + "</a></td>" _
                        + "<td align=center nowrap>" + UlData + "</td>" _
                        + "<td align=right nowrap>" + ListView1.Items(i).SubItems(4).Text + "</td>" _
                        + "<td align=right nowrap>" + ListView1.Items(i).SubItems(5).Text + "</td>" _
                        + "<td align=center nowrap>" + ListView1.Items(i).SubItems(6).Text + "</td>" _
                        + "<td align=center nowrap>" + ListView1.Items(i).SubItems(7).Text + "</td>" _
                        + "<td align=center nowrap>" + ListView1.Items(i).SubItems(8).Text + "</td>" _
                        + "<td align=center nowrap>" + ListView1.Items(i).SubItems(9).Text + "</td>" _
                        + "<td align=center nowrap>" + ListView1.Items(i).SubItems(10).Text + "</td>" _
                        + "</td><td align=center nowrap>" + ListView1.Items(i).SubItems(11).Text _
                        + "</td><td align=center nowrap>" + ListView1.Items(i).SubItems(12).Text _
                        + "</td><td align=center nowrap>" + ListView1.Items(i).SubItems(13).Text _
                        + "</td>" + vbCrLf
                    End If
                Else
                    contents = contents + "<tr>" _
                    & "<td><a href=http://page.auctions.yahoo.co.jp/jp/auction/" + ListView1.Items(i).SubItems(1).Text + " target=_blank>" + ListView1.Items(i).SubItems(2).Text + "</a></td>" _
                    + "<td align=center nowrap>" + UlData + "</td>" _
                    + "<td align=right nowrap>" + ListView1.Items(i).SubItems(4).Text + "</td>" _
                    + "<td align=right nowrap>" + ListView1.Items(i).SubItems(5).Text + "</td>" _
                    + "<td align=center nowrap>" + ListView1.Items(i).SubItems(6).Text + "</td>" _
                    + "<td align=center nowrap>" + ListView1.Items(i).SubItems(7).Text + "</td>" _
                    + "<td align=center nowrap>" + ListView1.Items(i).SubItems(8).Text + "</td>" _
                    + "<td align=center nowrap>" + ListView1.Items(i).SubItems(9).Text + "</td>" _
                    + "<td align=center nowrap>" + ListView1.Items(i).SubItems(10).Text + "</td>" _
                    + "</td><td align=center nowrap>" + ListView1.Items(i).SubItems(11).Text _
                    + "</td><td align=center nowrap>" + ListView1.Items(i).SubItems(12).Text _
                    + "</td><td align=center nowrap>" + ListView1.Items(i).SubItems(13).Text _
                    + "</td>" + vbCrLf
                End If
            Next i
            ' The footer records when the file was made and the login ID read on page 1.
            contents = contents + "</table>" + vbCrLf _
            + "<p align=right><small>ファイル作成日時：" + Format(Now(), "yyyy/MM/dd HH:mm:ss") + "<br>" + _
            "ユーザーID：" + UserId + "</small></p>" + vbCrLf _
            + "</body></html>"

            ' OpenMode.Output replaces any existing file of that name with the whole built text.
            targetfile = FreeFile()
            FileOpen(targetfile, SaveHtml.FileName, OpenMode.Output)
            Print(targetfile, contents)
            FileClose(targetfile)
            MessageBox.Show(SaveHtml.FileName + " に保存しました。", "ファイルの保存", MessageBoxButtons.OK, MessageBoxIcon.Information)
            contents = Nothing
            targetfile = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Writes every row as quoted CSV: the header, then columns 1 to 13, then rows for the creation
    ''' time and the user ID.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Dim targetfile, contents As Object
        Dim i As Integer

        'ファイル名
        Me.SaveCsv.FileName = "出品リスト-" + Format(Now(), "yyyyMMddHHmmss")

        If Me.SaveCsv.ShowDialog() = DialogResult.OK Then

            contents = """オークションID"",""出品タイトル"",""最高入札者"",""開始価格"",""現在の価格"",""個数"",""入札数"",""アクセス"",""メール"",""ウォッチ"",""違反申告"",""未回答質問"",""残り時間""" + vbCrLf

            For i = 0 To ListView1.Items.Count - 1

                ' Each field is wrapped in double quotes. The title has its own double quotes
                ' doubled, so a quote inside it stays within the field.
                contents = contents + """" + ListView1.Items(i).SubItems(1).Text + """,""" + ListView1.Items(i).SubItems(2).Text.Replace("""", """""") + """,""" _
                + ListView1.Items(i).SubItems(3).Text + """,""" _
                + ListView1.Items(i).SubItems(4).Text + """,""" + ListView1.Items(i).SubItems(5).Text + """,""" _
                + ListView1.Items(i).SubItems(6).Text + """,""" + ListView1.Items(i).SubItems(7).Text + """,""" _
                + ListView1.Items(i).SubItems(8).Text + """,""" + ListView1.Items(i).SubItems(9).Text + """,""" _
                + ListView1.Items(i).SubItems(10).Text + """,""" + ListView1.Items(i).SubItems(11).Text + """,""" _
                + ListView1.Items(i).SubItems(12).Text + """,""" + ListView1.Items(i).SubItems(13).Text + """" + vbCrLf
            Next i
            contents = contents + """ファイル作成日時"",""" + Format(Now(), "yyyy/MM/dd HH:mm:ss") + """" + vbCrLf _
            + """ユーザーID"",""" + UserId + """" + vbCrLf


            targetfile = FreeFile()
            FileOpen(targetfile, SaveCsv.FileName, OpenMode.Output)
            Print(targetfile, contents)
            FileClose(targetfile)
            MessageBox.Show(SaveCsv.FileName + " に保存しました。", "ファイルの保存", MessageBoxButtons.OK, MessageBoxIcon.Information)
            contents = Nothing
            targetfile = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Opens the login page in a modal window. The list is not reloaded afterwards.
    ''' </summary>
    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click

        'ログインフォーム
        Dim loginWindow As New LoginForm

        loginWindow.AxWebBrowser1.Navigate("http://login.yahoo.co.jp/config/login?.lg=jp&.intl=jp&.src=auc&.done=http://auctions.yahoo.co.jp/jp")
        loginWindow.ShowDialog()
        loginWindow.Dispose()

    End Sub

    ''' <summary>
    ''' Loads the same login page with a logout flag in a modal window.
    ''' </summary>
    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        'ログインフォーム
        Dim loginWindow As New LoginForm

        loginWindow.AxWebBrowser1.Navigate("http://login.yahoo.co.jp/config/login?.lg=jp&.intl=jp&logout=1&.src=auc&.done=http://auctions.yahoo.co.jp/jp")
        loginWindow.ShowDialog()
        loginWindow.Dispose()
    End Sub

#Region "設定ファイル書き込み"
    ''' <summary>
    ''' Saves layout and options as one "[Key]=value" line per key. The loader joins these lines and
    ''' reads each value up to the next "[", and TextSize is written last. A write failure is
    ''' reported and ends the program.
    ''' </summary>
    Private Sub Form1_UnLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        'ウィンドウの位置などの設定をファイルに保存する

        Dim SetData As Object
        Dim SetFile As Integer

        Try
            ' 0 means auto reload is off. The loader acts only on 15, 30 or 60, so 0 leaves the
            ' timer disabled on the next start.
            Dim ReloadTime As Integer = 0
            If Me.MenuItem22.Checked = True Then
                ReloadTime = 15
            ElseIf Me.MenuItem23.Checked = True Then
                ReloadTime = 30
            ElseIf Me.MenuItem24.Checked = True Then
                ReloadTime = 60
            End If

            Dim IgnoreViolation As Integer = 0
            If Me.MenuItem30.Checked = True Then
                IgnoreViolation = 1
            End If

            ' Columns 1 to 13 are written in order, matching the loop in Form1_Load that sets
            ' column c from entry c-1. Column 0's width is not saved.
            SetData = "[ListViewWidth]=" + Me.ListView1.Columns(1).Width.ToString + "," +
                                    Me.ListView1.Columns(2).Width.ToString + "," +
                                    Me.ListView1.Columns(3).Width.ToString + "," +
                                    Me.ListView1.Columns(4).Width.ToString + "," +
                                    Me.ListView1.Columns(5).Width.ToString + "," +
                                    Me.ListView1.Columns(6).Width.ToString + "," +
                                    Me.ListView1.Columns(7).Width.ToString + "," +
                                    Me.ListView1.Columns(8).Width.ToString + "," +
                                    Me.ListView1.Columns(9).Width.ToString + "," +
                                    Me.ListView1.Columns(10).Width.ToString + "," +
                                    Me.ListView1.Columns(11).Width.ToString + "," +
                                    Me.ListView1.Columns(12).Width.ToString + "," +
                                    Me.ListView1.Columns(13).Width.ToString + vbCrLf +
                                    "[WindowWidth]=" + (Me.Size.Width).ToString + vbCrLf +
                                    "[WindowHeight]=" + (Me.Size.Height).ToString + vbCrLf +
                                    "[WindowPositionX]=" + (Me.Left).ToString + vbCrLf +
                                    "[WindowPositionY]=" + (Me.Top).ToString + vbCrLf +
                                    "[ReloadTime]=" + ReloadTime.ToString + vbCrLf +
                                    "[IgnoreViolation]=" + IgnoreViolation.ToString + vbCrLf +
                                    "[TextSize]=" + Me.ListView1.Font.Size.ToString + vbCrLf

            SetFile = FreeFile()
            ' The absolute startup path matches the relative "./setting.ini" read in Form1_Load,
            ' because the load handler sets the startup folder as the current folder.
            FileOpen(SetFile, Application.StartupPath & "\setting.ini", OpenMode.Output)
            Print(SetFile, SetData)
            FileClose(SetFile)

            SetData = Nothing
            SetFile = Nothing

        Catch ex As Exception
            MessageBox.Show("設定ファイルの書き込み中にエラーが発生しました。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Sorting is refused until the detail phase has finished. Otherwise the direction flips and a
    ''' new sorter for the clicked column is assigned, and assigning it makes the ListView sort.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        If Not Me.BrowsFlag = "LoadEnd" Then
            MessageBox.Show("読み込み中はソートできません。　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Else
            If Me.ListViewSortOrder = System.Windows.Forms.SortOrder.Ascending Then
                Me.ListViewSortOrder = System.Windows.Forms.SortOrder.Descending
            Else
                Me.ListViewSortOrder = System.Windows.Forms.SortOrder.Ascending
            End If

            Dim lvSorter As New Comparer(e.Column, Me.ListViewSortOrder)
            Me.ListView1.ListViewItemSorter = lvSorter
        End If
    End Sub

    ''' <summary>
    ''' Totals the list. For rows with bids, the expected amount is the current price times the
    ''' smaller of quantity and bids: price 1000, quantity 3, bids 2 gives 2000. A "-" cell left by
    ''' an unread item page fails to convert, so only the error message appears.
    ''' </summary>
    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click

        Dim ListCount As Integer = ListView1.Items.Count
        Dim TotalNum As Integer = 0
        Dim AuctionNum As Integer = 0
        Dim TotalMoney As Integer = 0
        Dim ExpectedMoney As Integer = 0

        Try
            For i As Integer = 0 To ListCount - 1
                Dim Num As Integer = Int((Me.ListView1.Items(i).SubItems(6).Text))
                Dim Bid As Integer = Int((Me.ListView1.Items(i).SubItems(7).Text))
                ' Strips thousands separators and the " 円" suffix: "1,200 円" becomes 1200.
                Dim Price As Integer = Int((Me.ListView1.Items(i).SubItems(5).Text.Replace(",", "").Replace(" 円", "")))
                TotalMoney = TotalMoney + (Price * Num)
                TotalNum = TotalNum + Num
                If Int(Me.ListView1.Items(i).SubItems(7).Text) > 0 Then
                    AuctionNum = AuctionNum + 1
                    If Num <= Bid Then
                        ExpectedMoney = ExpectedMoney + (Price * Num)
                    Else
                        ExpectedMoney = ExpectedMoney + (Price * Bid)
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("データの処理中にエラーが発生しました。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Dim DialogText As String

        DialogText = "オークション数：" + ListCount.ToString + vbCrLf
        DialogText = DialogText + "入札のあるオークション数：" + AuctionNum.ToString + vbCrLf
        DialogText = DialogText + "出品商品数：" + TotalNum.ToString + vbCrLf
        ' Format "C" formats the totals as currency in the current culture.
        DialogText = DialogText + "出品金額：" + Format(TotalMoney, "C") + vbCrLf
        DialogText = DialogText + "落札予想金額：" + Format(ExpectedMoney, "C")


        Dim infowindow As New StatisticalInfo(DialogText)
    End Sub

    ''' <summary>
    ''' The three text-size items are mutually exclusive: each handler checks only its own item and
    ''' sets the list font to 16, 12 or 9 points. TextSize records the chosen size for the next
    ''' start.
    ''' </summary>
    Private Sub MenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem18.Click
        MenuItem18.Checked = True
        MenuItem19.Checked = False
        MenuItem20.Checked = False
        Me.ListView1.Font = New System.Drawing.Font("MS UI Gothic", 16)

    End Sub

    Private Sub MenuItem19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem19.Click
        MenuItem18.Checked = False
        MenuItem19.Checked = True
        MenuItem20.Checked = False
        Me.ListView1.Font = New System.Drawing.Font("MS UI Gothic", 12)

    End Sub

    Private Sub MenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem20.Click
        MenuItem18.Checked = False
        MenuItem19.Checked = False
        MenuItem20.Checked = True
        Me.ListView1.Font = New System.Drawing.Font("MS UI Gothic", 9)

    End Sub


    ''' <summary>
    ''' The three period items are mutually exclusive. Each one starts Timer1 with its interval in
    ''' milliseconds: 900000 is 15 minutes, 1800000 is 30 and 3600000 is 60. Each also enables the
    ''' disable item MenuItem26.
    ''' </summary>
    Private Sub MenuItem22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem22.Click
        MenuItem22.Checked = True
        MenuItem23.Checked = False
        MenuItem24.Checked = False
        MenuItem26.Enabled = True
        StatusBarPanel3.Text = "自動更新：15分"
        Timer1.Interval = 900000
        Timer1.Enabled = True
    End Sub

    Private Sub MenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem23.Click
        MenuItem22.Checked = False
        MenuItem23.Checked = True
        MenuItem24.Checked = False
        MenuItem26.Enabled = True
        StatusBarPanel3.Text = "自動更新：30分"
        Timer1.Interval = 1800000
        Timer1.Enabled = True
    End Sub

    Private Sub MenuItem24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem24.Click
        MenuItem22.Checked = False
        MenuItem23.Checked = False
        MenuItem24.Checked = True
        MenuItem26.Enabled = True
        StatusBarPanel3.Text = "自動更新：1時間"
        Timer1.Interval = 3600000
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Turns auto reload off: it clears all three period checks, stops Timer1 and greys out this
    ''' item until a period is chosen again.
    ''' </summary>
    Private Sub MenuItem26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem26.Click
        MenuItem22.Checked = False
        MenuItem23.Checked = False
        MenuItem24.Checked = False
        MenuItem26.Enabled = False
        StatusBarPanel3.Text = "自動更新：無効"
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Each tick reloads the whole list from page 1.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Reload(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Toggles ignoring violation reports. The check controls the red color for newly read rows and
    ''' in the HTML export, and it is saved as IgnoreViolation.
    ''' </summary>
    Private Sub MenuItem30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem30.Click

        MenuItem30.Checked = Not MenuItem30.Checked

    End Sub
End Class
