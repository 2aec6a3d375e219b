''' <summary>
''' The log window: Form1 fills DataGridView1 with the selected auction's rows from auclog.db.
''' </summary>
Public Class LogInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the window; read-only, with no blank row for adding entries.
    ''' </summary>
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        '
        'LogInfo
        '
        Me.ClientSize = New System.Drawing.Size(720, 300)
        Me.Controls.Add(Me.DataGridView1)
        Me.Name = "LogInfo"
        Me.Text = "ログ情報"
        Me.ResumeLayout(False)
    End Sub
End Class
