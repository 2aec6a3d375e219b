Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Runs a program's windows as the program does, on a UI thread of the test's own, with its HTTP
''' going to the auction site stand-in (or to a port where nothing listens).
''' </summary>
Friend Module Harness
    ''' <summary>The programs' start folder, which is their current folder when they run.</summary>
    Friend ReadOnly StartFolder As String = Application.StartupPath

    ''' <summary>
    ''' The one UI thread that every test's windows run on, as in a program: the framework posts the
    ''' browser's events to the thread that made the first window.
    ''' </summary>
    Private ReadOnly Work As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private ReadOnly UiThread As Thread = StartUiThread()

    Private Function StartUiThread() As Thread
        Dim ui As New Thread(Sub()
                                 Do
                                     Work.Take()()
                                 Loop
                             End Sub) With {.IsBackground = True}
        ui.Start()
        Return ui
    End Function

    Friend Sub OnUiThread(ByVal body As Action)
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim()
        Work.Add(Sub()
                     Try
                         Directory.SetCurrentDirectory(StartFolder)
                         body()
                     Catch ex As Exception
                         failure = ex
                     Finally
                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                             f.Dispose()
                         Next
                         done.Set()
                     End Try
                 End Sub)
        done.Wait()
        If failure IsNot Nothing Then Throw New Exception(failure.ToString())
    End Sub

    ''' <summary>Runs the body with a program's main window, started on a fresh start folder.</summary>
    ''' <param name="part">1 for 001_AuctionWatcher, 2 for 002_AuctionWatcher.</param>
    Friend Sub InWindow(ByVal part As Integer, ByVal body As Action(Of Window))
        OnUiThread(Sub()
                       FreshStart()
                       Using w As New Window(part)
                           body(w)
                       End Using
                   End Sub)
    End Sub

    ''' <summary>Pumps the UI thread's messages until the condition holds; False after the time is up.</summary>
    Friend Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30) As Boolean
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until condition()
            If DateTime.Now > deadline Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return True
    End Function

    Friend Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    ''' <summary>What http_proxy does for a started program: its HTTP goes through this port.</summary>
    Friend Sub PointHttpAt(ByVal port As Integer)
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" + port.ToString())
    End Sub

    ''' <summary>Records the URLs that the system's opener hands to the browser.</summary>
    Friend Function RecordBrowser() As String
        Dim record As String = Path.GetTempFileName()
        Dim browser As String = record + ".sh"
        File.WriteAllText(browser, "#!/bin/sh" + vbLf + "echo ""$1"" >> " + record + vbLf)
        Process.Start("chmod", "+x " + browser).WaitForExit()
        Environment.SetEnvironmentVariable("BROWSER", browser)
        Return record
    End Function
    ''' <summary>Removes what an earlier run left in the start folder: settings and the log database.</summary>
    Friend Sub FreshStart()
        File.Delete(Path.Combine(StartFolder, "setting.ini"))
        File.Delete(Path.Combine(StartFolder, "auclog.db"))
    End Sub
End Module

''' <summary>
''' Answers the modal windows that open while it lives (message boxes, the login window, save
''' dialogs): by default each is answered with its accept button or closed, a login window once its
''' page has loaded; Seen keeps their texts.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Friend ReadOnly Seen As New List(Of String)
    Private WithEvents Ticker As New System.Windows.Forms.Timer() With {.Interval = 100}

    Friend Sub New()
        Ticker.Start()
    End Sub

    Private Sub Ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Ticker.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(w) w.Modal AndAlso w.Visible).ToList()
            If f.Controls.OfType(Of AxSHDocVw.AxWebBrowser)().Any(Function(b) b.Text = "") Then Continue For
            Seen.Add(Describe(f))
            If f.AcceptButton IsNot Nothing Then
                f.AcceptButton.PerformClick()
            Else
                f.Close()
            End If
        Next
    End Sub

    ''' <summary>A window's title and text, with the message a message box keeps to itself.</summary>
    Friend Shared Function Describe(ByVal f As Form) As String
        Dim texts = f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f)))
        Return f.Text + ": " + String.Join(" ", texts) + " " + String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text))
    End Function

    Friend Sub Dispose() Implements IDisposable.Dispose
        Ticker.Dispose()
    End Sub
End Class

''' <summary>The auction site stand-in, run on a free port with the given seller and listings.</summary>
Friend Class Site
    Implements IDisposable

    Friend ReadOnly Port As Integer = FreePort()
    Private ReadOnly Server As Process

    Friend Sub New(ByVal seller As String, ByVal ParamArray listings() As String)
        Dim data As String = Path.Combine(Path.GetTempPath(), "listings-" + Port.ToString() + ".tsv")
        File.WriteAllLines(data, {seller}.Concat(listings))
        Server = Process.Start(New ProcessStartInfo("mono", "AuctionSite.exe " + Port.ToString() + " " + data) With {.UseShellExecute = False, .WorkingDirectory = StartFolder, .RedirectStandardOutput = True})
        Server.StandardOutput.ReadLine()
        PointHttpAt(Port)
    End Sub

    ''' <summary>One listing of each row colour, with prices and times left that sort apart.</summary>
    Friend Shared Function Shop() As Site
        Return New Site("shop", Listing("green", 1500, 0, 0, 1, 0, "3.00:00"), Listing("blue", 2300, 4, 1, 0, 0, "05:30"),
                        Listing("red", 30000, 0, 2, 0, 0, "00:45:30"), Listing("orange", 800, 0, 0, 0, 1, "1.00:30"))
    End Function

    ''' <summary>A data file line: ID, price, bids, violation reports, unanswered questions, negotiations, time left (d.hh:mm).</summary>
    Friend Shared Function Listing(ByVal id As String, ByVal price As Integer, ByVal bids As Integer, ByVal violations As Integer, ByVal unanswered As Integer, ByVal negotiations As Integer, ByVal left As String) As String
        Return String.Join(vbTab, id, "商品 " + id, "100", price.ToString(), "2", bids.ToString(), If(bids > 0, "bidder", ""), "7", "10", "3", "1", violations.ToString(), unanswered.ToString(), negotiations.ToString(), "+" + left)
    End Function

    Friend Sub Dispose() Implements IDisposable.Dispose
        Server.Kill()
        Server.WaitForExit()
    End Sub
End Class

''' <summary>A program's main window, started as the program starts it, used through its menus.</summary>
Friend Class Window
    Implements IDisposable

    Friend ReadOnly Form As Form
    Friend ReadOnly Dialogs As New Dialogs()

    ''' <param name="part">1 for 001_AuctionWatcher, 2 for 002_AuctionWatcher.</param>
    Friend Sub New(ByVal part As Integer)
        Form = If(part = 1, CType(New AuctionWatcher.Form1(), Form), New AuctionWatcher_.Form1())
        Form.Show()
    End Sub

    Friend ReadOnly Property List As ListView
        Get
            Return Form.Controls.OfType(Of ListView)().Single()
        End Get
    End Property

    Friend ReadOnly Property Browser As AxSHDocVw.AxWebBrowser
        Get
            Return Form.Controls.OfType(Of AxSHDocVw.AxWebBrowser)().Single()
        End Get
    End Property

    ''' <summary>Status bar panels: 0 the browser's status, 1 auto refresh, 2 progress.</summary>
    Friend Function Panel(ByVal index As Integer) As String
        Return Form.Controls.OfType(Of StatusBar)().Single().Panels(index).Text
    End Function

    Friend Function Row(ByVal id As String) As ListViewItem
        Return List.Items.Cast(Of ListViewItem)().Single(Function(r) r.SubItems(1).Text = id)
    End Function

    Friend Function MenuItem(ByVal ParamArray path() As String) As MenuItem
        Dim item As MenuItem = Nothing
        Dim items As Menu.MenuItemCollection = Form.Menu.MenuItems
        For Each text As String In path
            item = items.Cast(Of MenuItem)().Single(Function(m) m.Text = text)
            items = item.MenuItems
        Next
        Return item
    End Function

    Friend Sub Click(ByVal ParamArray path() As String)
        MenuItem(path).PerformClick()
    End Sub

    ''' <summary>Waits for the start's refresh to end in a message (and the login window), then refreshes.</summary>
    Friend Function Reload() As Boolean
        WaitFor(Function() Dialogs.Seen.Count > 0 OrElse Panel(2).StartsWith("出品データ取得完了"))
        Click("リスト更新(&R)", "実行")
        Return WaitFor(Function() Panel(2).StartsWith("出品データ取得完了"))
    End Function

    Friend Sub Dispose() Implements IDisposable.Dispose
        Dialogs.Dispose()
    End Sub
End Class
