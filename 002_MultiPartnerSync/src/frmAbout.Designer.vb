Partial Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtInfo As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAbout))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtInfo = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(128, Byte), CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(57, 16)
        Me.Label1.Size = New System.Drawing.Size(169, 16)
        Me.Label1.Text = "Multi Partnership Sync"
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(57, 35)
        Me.Label2.Size = New System.Drawing.Size(172, 13)
        Me.Label2.Text = "v1.2"
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(56, 58)
        Me.Label3.Size = New System.Drawing.Size(176, 16)
        Me.Label3.Text = ".NET Compact Framework"
        Me.txtInfo.AcceptsReturn = True
        Me.txtInfo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.txtInfo.Location = New System.Drawing.Point(3, 87)
        Me.txtInfo.Multiline = True
        Me.txtInfo.ReadOnly = True
        Me.txtInfo.Size = New System.Drawing.Size(234, 202)
        Me.txtInfo.Text = ""
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(16, 24)
        Me.PictureBox1.Size = New System.Drawing.Size(38, 36)
        Me.ClientSize = New System.Drawing.Size(240, 295)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.txtInfo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Text = "About Synchronize"

    End Sub

End Class
