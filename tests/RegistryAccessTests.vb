<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' RegistryAccess as its caller uses it, through the coredll stand-in, each test on a registry file
''' of its own.
''' </summary>
Public Class RegistryAccessTests
    Private Const Key As String = "SOFTWARE\Microsoft\Windows CE Services\Partners\P1"
    Private reg As New RegistryStudio.RegistryAccess()

    Public Sub New()
        Environment.SetEnvironmentVariable("COREDLL_REGISTRY", Path.GetTempFileName())
    End Sub

    <Fact>
    Public Sub SavedValuesOfEachTypeComeBack()
        reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Key, "PName", "OFFICEPC", RegValueType.REG_SZ)
        reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Key, "PDesc", "Office desktop", RegValueType.REG_BINARY)
        reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Key, "PId", "305419896", RegValueType.REG_DWORD)
        reg.SaveSetting(HKEYConstants.HKEY_CURRENT_USER, Key, "PName", "HOMEPC", RegValueType.REG_SZ)

        Assert.Equal("OFFICEPC", reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Key, "PName"))
        Assert.Equal("Office desktop", reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Key, "PDesc"))
        Assert.Equal("305419896", reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Key, "PId"))
        Assert.Equal("HOMEPC", reg.GetSetting(HKEYConstants.HKEY_CURRENT_USER, Key, "PName"))

        reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Key, "PName", "A LONGER NAME", RegValueType.REG_SZ)
        Assert.Equal("A LONGER NAME", reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Key, "PName"))
    End Sub

    <Fact>
    Public Sub MissingValueOrKeyGivesNothing()
        reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Key, "PName", "OFFICEPC", RegValueType.REG_SZ)

        Assert.Null(reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Key, "PId"))
        Assert.Null(reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Key & "\Missing", "PName"))
    End Sub

    <Fact>
    Public Sub DeleteKeyRemovesTheKeyAndWhatLiesBelowIt()
        reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Key, "PName", "OFFICEPC", RegValueType.REG_SZ)
        reg.SaveSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Key & "\Sub", "PName", "HOMEPC", RegValueType.REG_SZ)

        reg.DeleteKey(HKEYConstants.HKEY_LOCAL_MACHINE, Key)

        Assert.Null(reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Key, "PName"))
        Assert.Null(reg.GetSetting(HKEYConstants.HKEY_LOCAL_MACHINE, Key & "\Sub", "PName"))
        Assert.DoesNotContain("P1", File.ReadAllText(Environment.GetEnvironmentVariable("COREDLL_REGISTRY")))
    End Sub
End Class
