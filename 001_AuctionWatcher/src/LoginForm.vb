''' <summary>
''' The login window: its browser shows the site's login or logout page, and the session it opens
''' or ends is the main window's too.
''' </summary>
Public Class LoginForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents WebBrowser1 As AxSHDocVw.AxWebBrowser

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.WebBrowser1 = New AxSHDocVw.AxWebBrowser()
        Me.SuspendLayout()
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Name = "WebBrowser1"
        '
        'LoginForm
        '
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Name = "LoginForm"
        Me.Text = "ログイン"
        Me.ResumeLayout(False)
    End Sub
End Class
