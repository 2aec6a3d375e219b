' Stand-in for the auction site and its sign-in, which cannot be had here. The programs reach it as
' their HTTP proxy (http_proxy=http://127.0.0.1:PORT): each request carries the absolute URL that
' Form1 names, and its host and path choose the page. Every page is rendered from a tab-separated
' data file of the seller's listings, in the markup that both Form1s read.
' Usage: AuctionSite.exe PORT [DATAFILE]   (DATAFILE defaults to listings.tsv beside the exe)
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions

Module Program
    Private Const PageSize As Integer = 50
    Private Seller As String
    Private ReadOnly Listings As New List(Of String())
    Private ReadOnly Sessions As New HashSet(Of String)

    Sub Main(ByVal args() As String)
        Dim started As DateTime = DateTime.Now
        Dim dataFile As String = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "listings.tsv"))
        For Each line As String In File.ReadAllLines(dataFile).Where(Function(l) l <> "" AndAlso Not l.StartsWith("#"))
            If Seller Is Nothing Then
                Seller = line.Trim()
            Else
                Dim fields() As String = line.Split(ControlChars.Tab)
                ' The end time is a date, or "+d.hh:mm" counted from the start of the site.
                fields(14) = If(fields(14).StartsWith("+"), started + TimeSpan.Parse(fields(14).Substring(1)), DateTime.Parse(fields(14))).ToString("o")
                Listings.Add(fields)
            End If
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        listener.Start()
        Console.WriteLine("auction site stand-in for " + Seller + " on port " + args(0))
        Do
            ' Connections are served one after another on this single thread, so a client that
            ' connects and sends nothing holds every later request back; the real site answers
            ' many clients at once.
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Try
                    ' A proxy request: "GET http://host/path?query HTTP/1.1", then the headers.
                    Dim reader As New StreamReader(stream, Encoding.ASCII)
                    Dim url As New Uri(reader.ReadLine().Split(" "c)(1))
                    Dim headers As New StringBuilder()
                    Dim header As String = reader.ReadLine()
                    Do While header <> ""
                        headers.AppendLine(header)
                        header = reader.ReadLine()
                    Loop
                    Dim status As String = "200 OK"
                    Dim setCookie As String = ""
                    Dim session As String = Regex.Match(headers.ToString(), "^Cookie:.*\bsession=(\w+)", RegexOptions.Multiline Or RegexOptions.IgnoreCase).Groups(1).Value
                    Dim page() As Byte = Encoding.UTF8.GetBytes(Render(url, Sessions.Contains(session), session, status, setCookie))
                    Dim head() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 " + status + vbCrLf + "Content-Type: text/html; charset=utf-8" + vbCrLf +
                        "Content-Length: " + page.Length.ToString() + vbCrLf + setCookie + "Connection: close" + vbCrLf + vbCrLf)
                    stream.Write(head, 0, head.Length)
                    stream.Write(page, 0, page.Length)
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            End Using
        Loop
    End Sub

    Private Function Render(ByVal url As Uri, ByVal signedIn As Boolean, ByVal session As String, ByRef status As String, ByRef setCookie As String) As String
        If url.Host = "login.yahoo.co.jp" AndAlso url.AbsolutePath = "/config/login" Then
            If url.Query.Contains("logout=1") Then
                Sessions.Remove(session)
                setCookie = "Set-Cookie: session=; Domain=.yahoo.co.jp; Path=/; Expires=Thu, 01 Jan 1970 00:00:00 GMT" + vbCrLf
                Return Html("<P>ログアウトしました。</P>")
            End If
            ' Any request to this path signs in at once and issues a new session cookie, with no
            ' ID or password checked, unlike the real site's sign-in, which asks for them.
            Dim token As String = Guid.NewGuid().ToString("N")
            Sessions.Add(token)
            setCookie = "Set-Cookie: session=" + token + "; Domain=.yahoo.co.jp; Path=/" + vbCrLf
            Return Html("<P>" + Encode(Seller) + " さん、ログインしました。</P>")
        ElseIf url.Host = "openuser.auctions.yahoo.co.jp" AndAlso url.AbsolutePath = "/jp/show/mystatus" Then
            If Not signedIn Then
                Return Html("<FORM><FIELDSET><LEGEND>ログインフォーム</LEGEND>ID とパスワードを入力してください。<BR><INPUT type=checkbox> ログインしたままにする</FIELDSET></FORM>")
            End If
            Dim apg As Match = Regex.Match(url.Query, "\bapg=(\d+)")
            Return Html("<B>こんにちは、 " + Encode(Seller) + " さん</B>" + SellingList(If(apg.Success, Integer.Parse(apg.Groups(1).Value), 1)))
        ElseIf url.Host = "page.auctions.yahoo.co.jp" AndAlso url.AbsolutePath.StartsWith("/jp/auction/") Then
            Dim item() As String = Listings.FirstOrDefault(Function(l) l(0) = url.AbsolutePath.Substring(12))
            If item IsNot Nothing Then Return ItemPage(item)
        End If
        status = "404 Not Found"
        Return Html("<P>ページが見つかりません。</P>")
    End Function

    Private Function SellingList(ByVal apg As Integer) As String
        Dim selling As List(Of String()) = Listings.Where(Function(l) DateTime.Parse(l(14)) > DateTime.Now).ToList()
        If selling.Count = 0 Then Return "<P>出品中のオークションはありません。</P>"
        Dim rows As List(Of String()) = selling.Skip((apg - 1) * PageSize).Take(PageSize).ToList()
        If rows.Count = 0 Then Return "<P>一致するページはありませんでした。</P>"
        Dim list As New StringBuilder("<TABLE><TR><TD><B><SMALL>商品名</SMALL></B></TD><TD><B><SMALL>現在の価格</SMALL></B></TD><TD><B><SMALL><A href=""/jp/show/mystatus?select=selling"">残り時間 / 最高額入札者</A></B></SMALL></TD></TR>")
        For Each l As String() In rows
            list.Append("<TR><TD><A href=""http://page.auctions.yahoo.co.jp/jp/auction/" + l(0) + """>" + Encode(l(1)) + "</A></TD>" +
                        "<TD noWrap align=right><B>" + Yen(l(3)) + "</B></TD>" +
                        "<TD noWrap align=right>" + Remaining(DateTime.Parse(l(14))) + "<A href=""/jp/show/edit?aID=" + l(0) + """>編集</A></TD></TR>")
        Next
        Return list.Append("</TABLE>").ToString()
    End Function

    Private Function Remaining(ByVal ends As DateTime) As String
        Dim left As TimeSpan = ends - DateTime.Now
        If left.TotalDays >= 1 Then Return Math.Floor(left.TotalDays).ToString() + " 日"
        If left.TotalHours >= 1 Then Return "<FONT color=red>" + Math.Floor(left.TotalHours).ToString() + " 時間</FONT>"
        Return "<FONT color=red><B>" + Math.Floor(left.TotalMinutes).ToString() + " 分</B></FONT>"
    End Function

    ''' <summary>Fields: 0 ID, 1 title, 2 start price, 3 price, 4 quantity, 5 bids, 6 bidder, 7 rating,
    ''' 8 access, 9 watch, 10 mail, 11 violation reports, 12 unanswered questions, 13 negotiations, 14 end.</summary>
    Private Function ItemPage(ByVal l() As String) As String
        Dim page As New StringBuilder("<H1>" + Encode(l(1)) + "</H1><TABLE>")
        page.Append("<TR><TH>入札件数</TH><TD>：</TD><TD><A href=""/jp/show/bid_hist?aID=" + l(0) + "#Bids"">" + l(5) + "</A></TD></TR>")
        page.Append("<TR><TH>個数<BR><SMALL>(残り)</SMALL></TH><TD>：</TD><TD>" + l(4) + "</TD></TR>")
        page.Append("<TR><TH>開始時の価格</TH><TD>：</TD><TD class=""StartPrice"">" + Yen(l(2)) + "</TD></TR>")
        page.Append("<TR><TH>最高額入札者</TH><TD>：</TD><TD>" + If(l(6) = "", "なし", Encode(l(6)) + " / 評価：" + l(7) + "&nbsp;<SMALL>(評価)</SMALL>") + "</TD></TR>")
        page.Append("<TR><TH>終了日時</TH><TD>：</TD><TD class=""EndTime"">" + DateTime.Parse(l(14)).ToString("yyyy年MM月dd日 HH時mm分") + "<BR></TD></TR>")
        page.Append("<TR><TH vAlign=top>アクセス総数</TH><TD>： " + l(8) + "</TD></TR>")
        page.Append("<TR><TH vAlign=top>ウォッチリストに追加された数</TH><TD>： " + l(9) + "</TD></TR>")
        page.Append("<TR><TH vAlign=top><A href=""/jp/show/mail"">友だちにメールを送られた数</A></TH><TD>： " + l(10) + "</TD></TR>")
        page.Append("<TR><TH vAlign=top><A href=""/jp/show/report"">違反商品の申告をされた数</A></TH><TD>： <A href=""/jp/show/report?aID=" + l(0) + """>" + l(11) + "</A></TD></TR></TABLE>")
        If l(12) <> "0" Then page.Append("<P>未回答の質問が<A href=""/jp/show/qanda?aID=" + l(0) + """>" + l(12) + "件</A>あります。</P>")
        If l(13) <> "0" Then page.Append("<P>未対応の交渉が<A href=""/jp/show/offer?aID=" + l(0) + """>" + l(13) + "件</A>あります。</P>")
        Return Html(page.ToString())
    End Function

    Private Function Yen(ByVal price As String) As String
        Return Integer.Parse(price).ToString("#,0") + " 円"
    End Function

    Private Function Encode(ByVal text As String) As String
        Return text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
    End Function

    Private Function Html(ByVal body As String) As String
        Return "<HTML><HEAD><TITLE>オークション</TITLE></HEAD><BODY>" + body + "</BODY></HTML>"
    End Function
End Module
