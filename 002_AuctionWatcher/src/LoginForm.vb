''' <summary>
''' The login window: its browser shows the site's login or logout page, and the session it opens
''' or ends is the main window's too.
''' </summary>
Public Class LoginForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents AxWebBrowser1 As AxSHDocVw.AxWebBrowser

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.AxWebBrowser1 = New AxSHDocVw.AxWebBrowser()
        Me.SuspendLayout()
        '
        'AxWebBrowser1
        '
        Me.AxWebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AxWebBrowser1.Name = "AxWebBrowser1"
        '
        'LoginForm
        '
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.AxWebBrowser1)
        Me.Name = "LoginForm"
        Me.Text = "ログイン"
        Me.ResumeLayout(False)
    End Sub
End Class
