Imports System.IO
Imports BrasaLorAppCommonData

Public Module modSysParam
    Public Const LvDatabaseName As String = "Database"
    Public Const LvDatabaseServer As String = "Server"
    Public Const LvDatabaseTrustName As String = "Trusted_Connection"
    Public Const MyAppname As String = "Lockview5"
    Public Const MyCompanyname As String = "BrasaLor"
    Public Const MyLogName As String = "SysParam"
    Public Const OdbcIniKey As String = "SOFTWARE\ODBC\ODBC.INI\"
    Public Const SqlDatabaseUser As String = "LastUser"
    ''' <summary>
    ''' Get the registry subkey for database settings.
    ''' </summary>
    ''' <param name="DsnName">Data Source Name</param>
    ''' <returns>"SOFTWARE\ODBC\ODBC.INI\{DsnName}"</returns>
    Public Function GetDsnSubKey(DsnName As String) As String
        ' With no name, the DSN comes from the INI. If that entry is also missing, the path is the
        ' ODBC.INI root itself.
        If DsnName <> "" Then
            Return OdbcIniKey & DsnName
        Else
            Return OdbcIniKey & clsSysParamUtil.GetIni("DSN")
        End If
    End Function

    Public Function GetIniFilePath() As String
        ' Every INI read and write in this library goes through this one file.
        Return Path.Combine(clsCommonAppData.GetAppDataFolderPath(MyCompanyname, MyAppname), "Config.ini")
    End Function

    ''' <summary>
    ''' Write a message to the application log file.
    ''' </summary>
    ''' <param name="logName">Old log name override, SysParam</param>
    Public Sub NewLogThis(ByRef msg As String, logName As String)
        ' Every caller in this library passes "SysParam" as logName.
        lvAppLogging.clsAppLogging.LogToFile(msg, logName)
    End Sub
End Module
