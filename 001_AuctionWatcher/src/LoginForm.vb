''' <summary>
''' The login window of 002, whose browser this program calls WebBrowser1.
''' </summary>
Public Class LoginForm
    Inherits AuctionWatcher_.LoginForm

    Friend ReadOnly Property WebBrowser1 As AxSHDocVw.AxWebBrowser
        Get
            Return CType(Controls(0), AxSHDocVw.AxWebBrowser)
        End Get
    End Property
End Class
