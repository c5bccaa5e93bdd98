Imports System.IO
Imports RegistryStudio.RegistryAccess

Partial Public Class frmMain

  Private AppPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
  Private reg As New RegistryStudio.RegistryAccess()
  Private KeyRegister As String = "SOFTWARE\Microsoft\Windows CE Services\Partners"
  Private PId As String
  Private PName As String
  Private PDesc As String

  Public Sub New()
    MyBase.New()

    '此調用是 Windows Form 設計器所必需的。
    InitializeComponent()

    '在 InitializeComponent() 調用之後添加任何初始化
  End Sub

#Region " Form Methods "

  Public Shared Sub Main()
    Dim mainForm As New frmMain()
    mainForm.ShowDialog()
    mainForm.Dispose()
  End Sub

  Private Sub cmdNew_Click(ByVal sender As System.Object, _
   ByVal e As System.EventArgs) Handles cmdNew.Click

    Dim answer As MsgBoxResult = MsgBox("Are you sure?" & vbCrLf & _
                                        "Do you realy want to Register new ActiveSync Connection!", MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
    If Not answer = vbYes Then
      Exit Sub
    End If

    reg.DeleteKey(HKEYConstants.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows CE Services\Partners\P1")
    cmdNew.Enabled = False
    lbInfo.Text = "After your Sysnchronize completed" & vbCrLf & "Please click Save Button"
    lbList.SelectedIndex = -1
    lbList.Enabled = False
    cmdSave.Visible = True
  End Sub

  Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      PId = reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, (KeyRegister & "\P1"), "PId")
      PName = reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, (KeyRegister & "\P1"), "PName")
      PDesc = reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, (KeyRegister & "\P1"), "PDesc")

      UpdatePartnerProfile(PName, PId, PName, PDesc)
      reg.DeleteKey(HKEYConstants.HKEY_LOCAL_MACHINE, (KeyRegister & "\P2"))

      GetConfigXml(PName)
      SetConfigXml(PName)

    Catch nExc As Exception
      MsgBox("Request to Connect ActiveSync before using this program", MsgBoxStyle.Exclamation)
    End Try
    lbInfo.Text = "Welcome to Multi Partnership Sync" & vbCrLf & "Please select your Synchronize profile."
  End Sub

  Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
    Dim CheckName As String = reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows CE Services\Partners\P1", "PName")
    If Not CheckName = "" Then
      storePartner()
      cmdSave.Visible = False
      cmdNew.Enabled = True
      lbList.Enabled = True
    Else
      MsgBox("Complete synchronize is require", MsgBoxStyle.Critical)
    End If
  End Sub

  Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    If cmdSave.Visible Or Not lbList.Enabled Then
      Dim answer As MsgBoxResult = MsgBox("Exit", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Exit")
      If answer = vbYes Then
        ExitApp()
      Else
        e.Cancel = True
        Exit Sub
      End If
    Else
      ExitApp()
    End If
  End Sub

  ''' <summary>
  ''' Writes the current partner back to the active partnership key before the application exits
  ''' </summary>
  Sub ExitApp()
    reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, (KeyRegister & "\P1"), "PId", PId, RegValueType.REG_DWORD)
    reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, (KeyRegister & "\P1"), "PName", PName, RegValueType.REG_SZ)
    reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, (KeyRegister & "\P1"), "PDesc", PDesc, RegValueType.REG_BINARY)
  End Sub

  ''' <summary>
  ''' Update the default Partner
  ''' </summary>
  Sub UpdatePartner(ByVal PartnerName As String)
    Dim _PId As String
    Dim _PName As String
    Dim _PDesc As String

    _PId = reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, ("SOFTWARE\Microsoft\Windows CE Services\Partners\MultiPartner Sync\" & PartnerName), "PId")
    _PName = reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, ("SOFTWARE\Microsoft\Windows CE Services\Partners\MultiPartner Sync\" & PartnerName), "PName")
    _PDesc = reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, ("SOFTWARE\Microsoft\Windows CE Services\Partners\MultiPartner Sync\" & PartnerName), "PDesc")

    reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, (KeyRegister & "\P1"), "PId", _PId, RegValueType.REG_DWORD)
    reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, (KeyRegister & "\P1"), "PName", _PName, RegValueType.REG_SZ)
    reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, (KeyRegister & "\P1"), "PDesc", _PDesc, RegValueType.REG_BINARY)
  End Sub

  ''' <summary>
  ''' Load the stored registry values of the given partner as the current partner
  ''' </summary>
  Sub SetDefaultPartner(ByVal PartnerName As String)
    PId = reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, ("SOFTWARE\Microsoft\Windows CE Services\Partners\MultiPartner Sync\" & PartnerName), "PId")
    PName = reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, ("SOFTWARE\Microsoft\Windows CE Services\Partners\MultiPartner Sync\" & PartnerName), "PName")
    PDesc = reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, ("SOFTWARE\Microsoft\Windows CE Services\Partners\MultiPartner Sync\" & PartnerName), "PDesc")
  End Sub

  Sub UpdatePartnerProfile(ByVal PartnerName As String, ByVal PId As String, ByVal PName As String, ByVal PDesc As String)

    Dim CheckPId As String = reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, ("SOFTWARE\Microsoft\Windows CE Services\Partners\MultiPartner Sync\" & PartnerName), "PId")

    If Not CheckPId = PId Then

      reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, ("SOFTWARE\Microsoft\Windows CE Services\Partners\MultiPartner Sync\" & PartnerName), "PId", PId, RegValueType.REG_DWORD)
      reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, ("SOFTWARE\Microsoft\Windows CE Services\Partners\MultiPartner Sync\" & PartnerName), "PName", PName, RegValueType.REG_SZ)
      reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, ("SOFTWARE\Microsoft\Windows CE Services\Partners\MultiPartner Sync\" & PartnerName), "PDesc", PDesc, RegValueType.REG_BINARY)
    End If

  End Sub

  Sub storePartner()
    Try
      Dim CurPId As String = reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows CE Services\Partners\P1", "PId")
      Dim CurPName As String = reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows CE Services\Partners\P1", "PName")
      Dim CurPDesc As String = reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows CE Services\Partners\P1", "PDesc")

      Dim CheckName As String = reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, ("SOFTWARE\Microsoft\Windows CE Services\Partners\MultiPartner Sync\" & CurPName), "PName")

      If CheckName = "" Then
        reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, ("SOFTWARE\Microsoft\Windows CE Services\Partners\MultiPartner Sync\" & CurPName), "PId", CurPId, RegValueType.REG_DWORD)
        reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, ("SOFTWARE\Microsoft\Windows CE Services\Partners\MultiPartner Sync\" & CurPName), "PName", CurPName, RegValueType.REG_SZ)
        reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, ("SOFTWARE\Microsoft\Windows CE Services\Partners\MultiPartner Sync\" & CurPName), "PDesc", CurPDesc, RegValueType.REG_BINARY)
      End If

      'read Config file
      Dim relPath As String = AppPath & "\config.xml"

      Dim flag As Boolean = False
      Dim ds As DataSet = New DataSet("MultiPartnership")
      ds.ReadXml(relPath)
      Dim CDataRow As DataRow
      Dim PartnershipName As String

      lbList.Items.Clear()
      For Each CDataRow In ds.Tables("MultiPartnerTB").Rows
        PartnershipName = CDataRow("Partnership").ToString.ToLower
        If PartnershipName = CurPName.ToLower Then
          flag = True
          lbList.Items.Add(CDataRow("Partnership").ToString & " : [Default]")
        Else
          lbList.Items.Add(CDataRow("Partnership").ToString)
        End If
      Next
      If Not flag Then
        ds.Clear()
        If File.Exists(relPath) Then
          ds.ReadXml(relPath)
        End If
        Dim row As DataRow = ds.Tables("MultiPartnerTB").NewRow
        row("Partnership") = CurPName
        ds.Tables("MultiPartnerTB").Rows.Add(row)
        ds.WriteXml(relPath)
        lbList.Items.Add(CurPName)
      End If
    Catch ex As Exception

    End Try

  End Sub

  Public Sub GetConfigXml(ByVal PartnerName As String)

    Dim relPath As String = AppPath & "\config.xml"

    If File.Exists(relPath) Then

    Else
      Dim ds As DataSet = New DataSet("MultiPartnership")

      ds.Tables.Add("MultiPartnerTB")
      Dim dt As DataTable = ds.Tables("MultiPartnerTB")

      dt.Columns.Add("Partnership", GetType(System.String))

      Dim row As DataRow
      row = ds.Tables("MultiPartnerTB").NewRow
      row("Partnership") = PartnerName

      ds.Tables("MultiPartnerTB").Rows.Add(row)

      ds.WriteXml(relPath)
    End If
  End Sub

  Public Sub SetConfigXml(ByVal PartnerName As String)
    Dim flag As Boolean = False
    Dim relPath As String = AppPath & "\config.xml"
    Dim ds As DataSet = New DataSet("MultiPartnership")
    Dim CDataRow As DataRow
    Dim PartnershipName As String

    lbList.Items.Clear()
    ds.ReadXml(relPath)
    For Each CDataRow In ds.Tables("MultiPartnerTB").Rows
      PartnershipName = CDataRow("Partnership").ToString.ToLower
      If PartnershipName = PartnerName.ToLower Then
        flag = True
        lbList.Items.Add(CDataRow("Partnership").ToString & " : [Default]")
      Else
        lbList.Items.Add(CDataRow("Partnership").ToString)
      End If
    Next
    If Not flag Then
      ds.Clear()
      If File.Exists(relPath) Then
        ds.ReadXml(relPath)
      End If
      Dim row As DataRow = ds.Tables("MultiPartnerTB").NewRow
      row("Partnership") = PartnerName
      ds.Tables("MultiPartnerTB").Rows.Add(row)
      ds.WriteXml(relPath)
    End If

  End Sub

  Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
    Dim aboutForm As New frmAbout
    aboutForm.ShowDialog()
  End Sub

  Private Sub mnuToDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToDefault.Click
    SetDefaultPartner(lbList.Text.Replace(" : [Default]", ""))
    SetConfigXml(lbList.Text.Replace(" : [Default]", ""))
  End Sub

  Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
    Dim relPath As String = AppPath & "\config.xml"
    Dim ds As DataSet = New DataSet("MultiPartnership")
    Dim CDataRow As DataRow
    Dim PartnershipName As String

    ds.ReadXml(relPath)
    For Each CDataRow In ds.Tables("MultiPartnerTB").Rows
      PartnershipName = CDataRow("Partnership").ToString.ToLower
      If PartnershipName = lbList.Text.Replace(" : [Default]", "").ToLower Then
        ds.Tables("MultiPartnerTB").Rows.Remove(CDataRow)
        Exit For
      End If
    Next
    ds.WriteXml(relPath)

    SetConfigXml(PName)

  End Sub

  Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
    If lbList.Text.IndexOf(" : [Default]") > 0 Then
      mnuToDefault.Enabled = False
      mnuDelete.Enabled = False
    Else
      mnuToDefault.Enabled = True
      mnuDelete.Enabled = True
    End If
  End Sub

  Private Sub lbList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbList.SelectedIndexChanged
    If Not lbList.Text = "" And cmdNew.Enabled Then
      UpdatePartner(lbList.Text.Replace(" : [Default]", ""))
      lbInfo.Text = "Multi Partnertship has been activated to" & vbCrLf & lbList.Text.Replace(" : [Default]", "")
    End If
  End Sub

#End Region

End Class
