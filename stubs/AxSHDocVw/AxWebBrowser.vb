' Stand-in for the Internet Explorer WebBrowser ActiveX control, under the names its aximp-made
' wrapper (AxSHDocVw) gives it. It renders nothing: Navigate fetches the page over HTTP with the
' framework's WebRequest (so http_proxy is honoured), with one cookie container for every browser in
' the process, keeps the body markup for Document.body.innerHTML, shows the page as plain text, and
' raises StatusTextChange and then DocumentComplete on the UI thread, as the control does.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports System.Text.RegularExpressions
Imports System.Threading

Public Class DWebBrowserEvents2_DocumentCompleteEvent
    Public pDisp As Object
    Public uRL As Object

    Public Sub New(ByVal pDisp As Object, ByVal uRL As Object)
        Me.pDisp = pDisp
        Me.uRL = uRL
    End Sub
End Class

Public Class DWebBrowserEvents2_StatusTextChangeEvent
    Public text As String

    Public Sub New(ByVal text As String)
        Me.text = text
    End Sub
End Class

''' <summary>
''' The loaded document, read late-bound as Document.body.innerHTML.
''' </summary>
Public Class HTMLDocument
    Public ReadOnly body As HTMLBody

    Public Sub New(ByVal innerHTML As String)
        body = New HTMLBody(innerHTML)
    End Sub
End Class

Public Class HTMLBody
    Public ReadOnly innerHTML As String

    Public Sub New(ByVal innerHTML As String)
        Me.innerHTML = innerHTML
    End Sub
End Class

Public Class AxWebBrowser
    Inherits TextBox
    Implements ISupportInitialize

    Private Shared ReadOnly Cookies As New CookieContainer()
    Private ocx As Object
    Private navigation As Integer

    Public Property OcxState As AxHost.State
    Public ReadOnly Property Document As HTMLDocument
    ''' <summary>The client site handed to the control object's SetClientSite.</summary>
    Public Property ClientSite As Object

    Public Event DocumentComplete(ByVal sender As Object, ByVal e As DWebBrowserEvents2_DocumentCompleteEvent)
    Public Event StatusTextChange(ByVal sender As Object, ByVal e As DWebBrowserEvents2_StatusTextChangeEvent)

    Public Sub New()
        Multiline = True
        [ReadOnly] = True
        ScrollBars = ScrollBars.Vertical
    End Sub

    ''' <summary>
    ''' Returns at once; the page arrives later. A newer Navigate supersedes one still loading.
    ''' </summary>
    Public Sub Navigate(ByVal URL As String)
        Dim id As Integer = Interlocked.Increment(navigation)
        Dim ui As SynchronizationContext = If(SynchronizationContext.Current, New WindowsFormsSynchronizationContext())
        ThreadPool.QueueUserWorkItem(Sub()
                                         Dim page As String = Fetch(URL)
                                         ui.Post(Sub() Complete(id, URL, page), Nothing)
                                     End Sub)
    End Sub

    Private Shared Function Fetch(ByVal url As String) As String
        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            request.CookieContainer = Cookies
            Using response As WebResponse = request.GetResponse()
                Return ReadAll(response)
            End Using
        Catch ex As WebException When ex.Response IsNot Nothing
            Return ReadAll(ex.Response)
        Catch ex As Exception
            Return "<html><body><H1>ページが表示できません</H1>" + WebUtility.HtmlEncode(url + " : " + ex.Message) + "</body></html>"
        End Try
    End Function

    Private Shared Function ReadAll(ByVal response As WebResponse) As String
        Using reader As New StreamReader(response.GetResponseStream())
            Return reader.ReadToEnd()
        End Using
    End Function

    Private Sub Complete(ByVal id As Integer, ByVal url As String, ByVal page As String)
        If id <> navigation OrElse IsDisposed Then Return
        Dim body As Match = Regex.Match(page, "<body[^>]*>(.*)</body>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        _Document = New HTMLDocument(If(body.Success, body.Groups(1).Value, page))
        Text = WebUtility.HtmlDecode(Regex.Replace(Regex.Replace(_Document.body.innerHTML, "<(BR|/TR|/P|/H1)>", vbCrLf, RegexOptions.IgnoreCase), "<[^>]*>", ""))
        RaiseEvent StatusTextChange(Me, New DWebBrowserEvents2_StatusTextChangeEvent("ページが表示されました"))
        RaiseEvent DocumentComplete(Me, New DWebBrowserEvents2_DocumentCompleteEvent(GetOcx(), url))
    End Sub

    Public Function GetOcx() As Object
        If ocx Is Nothing Then ocx = New ControlObject(Me).GetTransparentProxy()
        Return ocx
    End Function

    Public ReadOnly Property Application As Object
        Get
            Return GetOcx()
        End Get
    End Property

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub

    ''' <summary>
    ''' There is no COM under Mono, so the control object that callers cast to their own OLE
    ''' interfaces is a transparent proxy: it takes any interface cast, keeps the site that
    ''' SetClientSite hands in, and does nothing for the other calls.
    ''' </summary>
    Private Class ControlObject
        Inherits RealProxy
        Implements IRemotingTypeInfo

        Private ReadOnly browser As AxWebBrowser

        Public Sub New(ByVal browser As AxWebBrowser)
            MyBase.New(GetType(MarshalByRefObject))
            Me.browser = browser
        End Sub

        Public Property TypeName As String Implements IRemotingTypeInfo.TypeName

        Public Function CanCastTo(ByVal fromType As Type, ByVal o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
            Return fromType.IsInterface
        End Function

        Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
            Dim methodCall As IMethodCallMessage = CType(msg, IMethodCallMessage)
            If methodCall.MethodName = "SetClientSite" Then browser.ClientSite = methodCall.Args(0)
            Return New ReturnMessage(Nothing, Nothing, 0, methodCall.LogicalCallContext, methodCall)
        End Function
    End Class
End Class
