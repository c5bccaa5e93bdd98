Imports System.Reflection
Imports MultiPartnerSync

''' <summary>
''' The jobs of frmMain as a user runs them, on a registry file written as ActiveSync would leave it
''' and config.xml beside the program. Paths that open a message box are left to a try by hand.
''' </summary>
Public Class FrmMainTests
    Implements IDisposable

    Private Const Partners As String = "SOFTWARE\Microsoft\Windows CE Services\Partners"
    Private reg As New RegistryStudio.RegistryAccess()
    Private registryFile As String = Path.GetTempFileName()
    Private configFile As String = Path.Combine(Path.GetDirectoryName(GetType(frmMain).Assembly.Location), "config.xml")
    Private form As frmMain

    Public Sub New()
        Environment.SetEnvironmentVariable("COREDLL_REGISTRY", registryFile)
        File.Delete(configFile)
        File.WriteAllText(registryFile, _
            "[HKEY_LOCAL_MACHINE\" & Partners & "\P1]" & vbLf & "PId=dword:305419896" & vbLf & _
            "PName=sz:OFFICEPC" & vbLf & "PDesc=binary:Office desktop" & vbLf & _
            "[HKEY_LOCAL_MACHINE\" & Partners & "\P2]" & vbLf & "PId=dword:1" & vbLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing Then form.Dispose()
        File.Delete(registryFile)
    End Sub

    Private Sub Start()
        form = New frmMain()
        form.Show()
    End Sub

    ''' <summary>Starts with a second partnership HOMEPC saved earlier beside OFFICEPC.</summary>
    Private Sub StartWithTwo()
        Start()
        reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Partners & "\P1", "PId", "8738", RegValueType.REG_DWORD)
        reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Partners & "\P1", "PName", "HOMEPC", RegValueType.REG_SZ)
        reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Partners & "\P1", "PDesc", "Home laptop", RegValueType.REG_BINARY)
        form.cmdSave.Visible = True
        form.cmdSave.PerformClick()
        form.Close()
        Start()
    End Sub

    Private Function Items() As String()
        Return form.lbList.Items.Cast(Of String)().ToArray()
    End Function

    Private Function P1Name() As String
        Return reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Partners & "\P1", "PName")
    End Function

    <Fact>
    Public Sub StartRecordsTheCurrentPartnershipAndListsItAsDefault()
        Start()

        Assert.Equal({"OFFICEPC : [Default]"}, Items())
        Assert.Contains("<Partnership>OFFICEPC</Partnership>", File.ReadAllText(configFile))
        Assert.Equal("305419896", reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Partners & "\MultiPartner Sync\OFFICEPC", "PId"))
        Assert.Equal("Office desktop", reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Partners & "\MultiPartner Sync\OFFICEPC", "PDesc"))
        Assert.Null(reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Partners & "\P2", "PId"))
        Assert.StartsWith("Welcome to Multi Partnership Sync", form.lbInfo.Text)
    End Sub

    <Fact>
    Public Sub SaveAfterANewSyncStoresTheNewPartnership()
        StartWithTwo()

        Assert.Equal({"OFFICEPC : [Default]", "HOMEPC"}, Items())
        Assert.Contains("<Partnership>HOMEPC</Partnership>", File.ReadAllText(configFile))
        Assert.Equal("Home laptop", reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Partners & "\MultiPartner Sync\HOMEPC", "PDesc"))
    End Sub

    <Fact>
    Public Sub SelectingAPartnershipActivatesIt()
        StartWithTwo()

        form.lbList.SelectedIndex = 1

        Assert.Equal("HOMEPC", P1Name())
        Assert.Equal("8738", reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Partners & "\P1", "PId"))
        Assert.EndsWith("HOMEPC", form.lbInfo.Text)
    End Sub

    <Fact>
    Public Sub SetDefaultMarksTheSelectedPartnershipAndExitKeepsIt()
        StartWithTwo()
        form.lbList.SelectedIndex = 1

        form.mnuToDefault.PerformClick()
        Assert.Equal({"OFFICEPC", "HOMEPC : [Default]"}, Items())

        form.lbList.SelectedIndex = 0
        form.Close()
        Assert.Equal("HOMEPC", P1Name())
    End Sub

    <Fact>
    Public Sub ExitWritesTheDefaultBackIntoP1()
        StartWithTwo()
        form.lbList.SelectedIndex = 1

        form.Close()

        Assert.Equal("OFFICEPC", P1Name())
    End Sub

    <Fact>
    Public Sub DeletedPartnershipStaysGoneAfterARestart()
        StartWithTwo()
        form.lbList.SelectedIndex = 1

        form.mnuDelete.PerformClick()
        Assert.Equal({"OFFICEPC : [Default]"}, Items())
        form.Close()
        Start()

        Assert.Equal({"OFFICEPC : [Default]"}, Items())
        Assert.DoesNotContain("HOMEPC", File.ReadAllText(configFile))
        Assert.Equal("OFFICEPC", P1Name())
    End Sub

    <Fact>
    Public Sub ContextMenuIsDisabledOnTheDefaultOnly()
        StartWithTwo()
        Dim popup As MethodInfo = GetType(ContextMenu).GetMethod("OnPopup", BindingFlags.NonPublic Or BindingFlags.Instance)

        form.lbList.SelectedIndex = 0
        popup.Invoke(form.ContextMenu1, {EventArgs.Empty})
        Assert.False(form.mnuToDefault.Enabled Or form.mnuDelete.Enabled)

        form.lbList.SelectedIndex = 1
        popup.Invoke(form.ContextMenu1, {EventArgs.Empty})
        Assert.True(form.mnuToDefault.Enabled And form.mnuDelete.Enabled)
    End Sub

    <Fact>
    Public Sub ClickOnTheLogoOpensAbout()
        Start()
        Dim aboutText As String = Nothing
        Dim timer As New Timer With {.Interval = 100, .Enabled = True}
        AddHandler timer.Tick, Sub()
                                   For Each about As frmAbout In Application.OpenForms.OfType(Of frmAbout)().ToArray()
                                       aboutText = about.txtInfo.Text
                                       about.Close()
                                   Next
                               End Sub

        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(form.PictureBox1, {EventArgs.Empty})
        timer.Dispose()

        Assert.StartsWith("Author: John Sample", aboutText)
    End Sub
End Class
