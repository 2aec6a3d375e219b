''' <summary>
''' The statistics window: it shows itself with the text Form1 computes from the list.
''' </summary>
Public Class StatisticalInfo
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label

    ''' <summary>
    ''' Construction alone puts the window on screen, so callers need not call Show.
    ''' </summary>
    Public Sub New(ByVal text As String)
        MyBase.New()
        InitializeComponent()
        Label1.Text = text
        Show()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(12)
        '
        'StatisticalInfo
        '
        Me.ClientSize = New System.Drawing.Size(320, 150)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "StatisticalInfo"
        Me.Text = "統計情報"
        Me.ResumeLayout(False)
    End Sub
End Class
