Partial Public Class frmMain
  Inherits System.Windows.Forms.Form

  'Form 重寫 Dispose 以清除組件列表。
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    MyBase.Dispose(disposing)
  End Sub

  '注意: 以下程序是 Windows Form 設計器所必需的
  '可以使用 Windows Form 設計器修改它。
  '不要使用程式碼編輯器修改它。
  Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
  Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
  Friend WithEvents cmdNew As System.Windows.Forms.Button
  Friend WithEvents lbInfo As System.Windows.Forms.Label
  Friend WithEvents lbList As System.Windows.Forms.ListBox
  Friend WithEvents cmdSave As System.Windows.Forms.Button
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
  Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
  Friend WithEvents mnuToDefault As System.Windows.Forms.MenuItem
  Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem

  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
    Me.MainMenu1 = New System.Windows.Forms.MainMenu
    Me.MenuItem1 = New System.Windows.Forms.MenuItem
    Me.PictureBox1 = New System.Windows.Forms.PictureBox
    Me.cmdNew = New System.Windows.Forms.Button
    Me.lbList = New System.Windows.Forms.ListBox
    Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
    Me.mnuToDefault = New System.Windows.Forms.MenuItem
    Me.mnuDelete = New System.Windows.Forms.MenuItem
    Me.lbInfo = New System.Windows.Forms.Label
    Me.cmdSave = New System.Windows.Forms.Button
    Me.Label1 = New System.Windows.Forms.Label
    '
    'MainMenu1
    '
    Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
    '
    'MenuItem1
    '
    Me.MenuItem1.Text = ""
    '
    'PictureBox1
    '
    Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
    Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
    Me.PictureBox1.Size = New System.Drawing.Size(160, 32)
    '
    'cmdNew
    '
    Me.cmdNew.Location = New System.Drawing.Point(8, 188)
    Me.cmdNew.Size = New System.Drawing.Size(224, 24)
    Me.cmdNew.Text = "Register New Partnership"
    '
    'lbList
    '
    Me.lbList.ContextMenu = Me.ContextMenu1
    Me.lbList.Location = New System.Drawing.Point(8, 70)
    Me.lbList.Size = New System.Drawing.Size(224, 114)
    '
    'ContextMenu1
    '
    Me.ContextMenu1.MenuItems.Add(Me.mnuToDefault)
    Me.ContextMenu1.MenuItems.Add(Me.mnuDelete)
    '
    'mnuToDefault
    '
    Me.mnuToDefault.Enabled = False
    Me.mnuToDefault.Text = "Set Default"
    '
    'mnuDelete
    '
    Me.mnuDelete.Enabled = False
    Me.mnuDelete.Text = "Delete"
    '
    'lbInfo
    '
    Me.lbInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.lbInfo.Location = New System.Drawing.Point(8, 220)
    Me.lbInfo.Size = New System.Drawing.Size(232, 40)
    Me.lbInfo.Text = "."
    '
    'cmdSave
    '
    Me.cmdSave.Location = New System.Drawing.Point(176, 15)
    Me.cmdSave.Size = New System.Drawing.Size(48, 32)
    Me.cmdSave.Text = "Save"
    Me.cmdSave.Visible = False
    '
    'Label1
    '
    Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
    Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.Label1.Location = New System.Drawing.Point(8, 50)
    Me.Label1.Size = New System.Drawing.Size(184, 14)
    Me.Label1.Text = "Connect to Computer Name"
    '
    'frmMain
    '
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.cmdSave)
    Me.Controls.Add(Me.lbInfo)
    Me.Controls.Add(Me.lbList)
    Me.Controls.Add(Me.cmdNew)
    Me.Controls.Add(Me.PictureBox1)
    Me.MaximizeBox = False
    Me.Menu = Me.MainMenu1
    Me.Text = "Multi Partnership Sync"

  End Sub

End Class
