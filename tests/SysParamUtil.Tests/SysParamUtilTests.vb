Public Class SysParamUtilTests

    <Fact>
    Public Sub MachineValueWrittenIsReadBack()
        clsSysParamUtil.SetMachineValue("TestKeyA", "first")
        clsSysParamUtil.SetIni("TESTKEYA", "second=with equals")
        Assert.Equal("second=with equals", clsSysParamUtil.GetMachineValue("testkeya"))
        Assert.Single(File.ReadAllLines(GetIniFilePath()).Where(Function(l) l.ToUpper.StartsWith("TESTKEYA=")))
        Assert.Equal("fallback", clsSysParamUtil.GetIni("NoSuchKey", "fallback"))
    End Sub

    <Fact>
    Public Sub UserRegistryValueWrittenIsReadBack()
        Dim value = Guid.NewGuid().ToString()
        clsSysParamUtil.SetRegistry("TestSetting", value)
        Assert.Equal(value, clsSysParamUtil.GetRegistry("TestSetting"))
        Assert.Equal("none", clsSysParamUtil.GetRegistry("NoSuchSetting", "none"))
    End Sub

    <Fact>
    Public Sub DsnDetailsComeFromTheOdbcKeyOfTheIniDsn()
        Using k = Registry.LocalMachine.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\TestDsn")
            k.SetValue("Server", "127.0.0.1,1433")
            k.SetValue("Database", "lockview")
        End Using
        clsSysParamUtil.SetIni("DSN", "TestDsn")
        Assert.Equal("127.0.0.1,1433", clsSysParamUtil.GetDatabaseServer())
        Assert.Equal("lockview", clsSysParamUtil.GetDatabaseName("TestDsn"))
    End Sub

End Class
