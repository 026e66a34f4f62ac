' Locates and opens the application's Access databases, each identified by a DsnType. Each type
' maps to a registry value holding its file path and to an ODBC data source name.
' EstablishMdbConnection reads the path, sends the user to the database form when the path is
' missing, and then binds the connection to the named source. Creating and deleting data sources
' is handed to the bundled Privilege.exe, whose exit code reports success.
Imports System.IO
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvSysParamUtil.clsSysParamUtil

Module modDSN
    Enum DsnType
        Lv
        Bcp
        Mfr
        Preset
        Import
        Merge1
        Merge2
        Transient
    End Enum

    ''' <summary>
    ''' Returns True only when a stored path exists on disk and SetConnObject succeeds. Every
    ''' failure shows a message and returns False instead of throwing.
    ''' </summary>
    Public Function EstablishMdbConnection(ByRef conn As DorteTia.LightODBC.ADOConnection, type As DsnType) As Boolean
        Try
            Dim path As String = GetDsnPath(type)
            If path = "" OrElse Not File.Exists(path) Then
                FormHelper.ModalMsgInfo("A required database is not defined. Click 'OK' to open database tool.")
                If ChooseDsnPath(type) Then
                    ' The connection is closed only when the user actually stored a new path.
                    If conn.State = ConnectionState.Open Then conn.Close()
                    path = GetDsnPath(type)
                End If
            End If

            ' Checked again because the form may have left the path empty or pointing at a missing
            ' file.
            If path <> "" AndAlso File.Exists(path) Then
                Return SqlDb.SetConnObject(GetDsnName(type), conn)
            Else
                FormHelper.ModalMsgError("The Database has not been defined.")
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Only Bcp, Preset, Lv and Mfr have templates, and Bcp and Mfr share batch.tpl. The other
    ''' types return "".
    ''' </summary>
    Public Function GetMdbTemplateName(type As DsnType) As String
        Dim templatename As String = ""
        Select Case type
            Case DsnType.Bcp
                templatename = "batch.tpl"
            Case DsnType.Preset
                templatename = "Presets.tpl"
            Case DsnType.Lv
                templatename = "LockView5.tpl"
            Case DsnType.Mfr
                templatename = "batch.tpl"
        End Select

        Return templatename
    End Function

    ''' <summary>
    ''' For example, Bcp gives "BatchCodeDSN" and Lv gives "Lockview5DSN".
    ''' </summary>
    Public Function GetDsnName(type As DsnType) As String
        Return GetDsnDescription(type) + "DSN"
    End Function

    Public Function GetDsnDescription(type As DsnType) As String
        Dim name As String = ""
        Select Case type
            Case DsnType.Bcp
                name = "BatchCode"
            Case DsnType.Preset
                name = "Config"
            Case DsnType.Import
                name = "Import"
            Case DsnType.Lv
                name = "Lockview5"
            Case DsnType.Mfr
                name = "Manuf"
            Case DsnType.Merge1
                name = "Merge1"
            Case DsnType.Merge2
                name = "Merge2"
            Case DsnType.Transient
                name = "Transient"
        End Select

        Return name
    End Function

    ''' <summary>
    ''' Gives the registry value name under which each type's file path is kept; Lv uses the plain
    ''' name "DSN".
    ''' </summary>
    Public Function GetDsnPathKeyName(type As DsnType) As String
        Dim keyname As String = ""

        Select Case type
            Case DsnType.Bcp
                keyname = "BCPPath"
            Case DsnType.Preset
                keyname = "PresetPath"
            Case DsnType.Import
                keyname = "ImportPath"
            Case DsnType.Lv
                keyname = "DSN"
            Case DsnType.Mfr
                keyname = "ManufPath"
            Case DsnType.Merge1
                keyname = "MergePath1"
            Case DsnType.Merge2
                keyname = "MergePath2"
            Case DsnType.Transient
                keyname = "TempPath"
        End Select

        Return keyname
    End Function

    ''' <summary>
    ''' Passes "" as the fallback, which the callers treat as "not set".
    ''' </summary>
    Public Function GetDsnPath(type As DsnType) As String
        Return GetRegistry(GetDsnPathKeyName(type), "")
    End Function

    ''' <summary>
    ''' The form learns which database to edit from its Tag. Success means only that a non-empty
    ''' path is stored afterwards, not that the file exists. Errors are logged and return False.
    ''' </summary>
    Public Function ChooseDsnPath(type As DsnType) As Boolean
        Try
            frmSetMSAccessDb.Tag = type
            frmSetMSAccessDb.Show(1, Nothing)

            Return GetDsnPath(type) <> ""
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
        Return False
    End Function

    Public Sub StoreDsnPath(type As DsnType, path As String)
        SetRegistry(GetDsnPathKeyName(type), path)
    End Sub

    ''' <summary>
    ''' Runs Privilege.exe from the application folder with arguments such as CreateDSN BatchCodeDSN
    ''' followed by the quoted path. It waits with no overall limit, checking every five seconds,
    ''' and treats exit code 0 as success. The process handle is closed in Finally even when
    ''' starting or waiting throws.
    ''' </summary>
    Public Function CreateAccessODBC(name As String, path As String) As Boolean
        Dim proc As Process = Nothing
        Try
            proc = Process.Start(New ProcessStartInfo() With {
                                .FileName = IO.Path.Combine(GetAppPath(), "Privilege.exe"),
                                 .Arguments = $"CreateDSN {name} {Chr(34)}{path}{Chr(34)}",
                                 .CreateNoWindow = True})

            Do
                ' keep waiting
            Loop While Not proc.WaitForExit(5000)

            Return proc.ExitCode = 0
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            If proc IsNot Nothing Then proc.Close()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Follows the same pattern as CreateAccessODBC with the DeleteDSN command, quoting the driver
    ''' name as that method quotes the path.
    ''' </summary>
    Public Function DeleteDSN(name As String, driver As String) As Boolean
        Dim proc As Process = Nothing
        Try
            proc = Process.Start(New ProcessStartInfo() With {
                                .FileName = IO.Path.Combine(GetAppPath(), "Privilege.exe"),
                                 .Arguments = $"DeleteDSN {name} {Chr(34)}{driver}{Chr(34)}",
                                 .CreateNoWindow = True})

            Do
                ' keep waiting
            Loop While Not proc.WaitForExit(5000)

            Return proc.ExitCode = 0
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            If proc IsNot Nothing Then proc.Close()
        End Try
        Return False
    End Function
End Module
