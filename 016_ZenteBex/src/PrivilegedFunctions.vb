' Runs as a command-line helper that does one privileged task per run. Main reads the function
' name from the first argument, checks the argument count, and dispatches to one of these tasks:
' launching a hidden command, creating or deleting a system ODBC DSN for the Access driver, or
' rewriting credential lines in an INI file. Failures are either thrown or returned as False; Main
' logs them through clsAppLogging and turns them into exit code 1, while success gives 0. Launched
' commands share the module-level LsHandle, which is set from the new process ID and reset to
' IntPtr.Zero right after.
Imports System.IO
Imports lvAppLogging.ZenteBex
Imports DorteTia.VBLibrary
Imports DorteTia.VB6Library

Module PrivilegedFunctions

    Public Enum DSNTypeConstants
        SystemDSN = 4
    End Enum
    ''' <summary>
    ''' Holds the process handle only between OpenProcess and CloseHandle in the launch sequences;
    ''' both sequences leave it as IntPtr.Zero.
    ''' </summary>
    Public LsHandle As IntPtr
    Public Const PROCESS_TERMINATE As Short = &H1S

    ' kernel32's OpenProcess and CloseHandle are not there under Mono: the same through Process.
    Public Function OpenProcess(ByVal dwDA As Integer, ByVal bIH As Integer, ByVal dwPID As Integer) As IntPtr
        ' dwDA and bIH are ignored. The handle comes from the Process for dwPID, and an unknown or
        ' already exited ID (ArgumentException) yields IntPtr.Zero instead of an exception.
        Try
            Return Process.GetProcessById(dwPID).Handle
        Catch ex As ArgumentException
            Return IntPtr.Zero
        End Try
    End Function
    Public Function CloseHandle(ByVal hObject As IntPtr) As Integer
        ' Nothing is released here; the result only mirrors the kernel call, 0 for a zero handle
        ' and 1 otherwise.
        Return If(hObject = IntPtr.Zero, 0, 1)
    End Function

    ' The attributes go as bytes: Mono cuts a String at its first NUL, and they are NUL-separated.
    Private Declare Function SQLConfigDataSource Lib "ODBCCP32.DLL" (ByVal hwndParent As Integer, ByVal fRequest As Integer, ByVal lpszDriver As String, ByVal lpszAttributes As Byte()) As Integer
    ''' <summary>
    ''' Request codes for SQLConfigDataSource: 4 adds a system DSN and 6 removes one.
    ''' </summary>
    Private Const ODBC_ADD_SYS_DSN As Short = 4
    Private Const ODBC_REMOVE_SYS_DSN As Short = 6

    <STAThread>
    Function Main() As Integer
        Dim sParts() As String
        Dim sFunction As String

        ' Element 0 is the program itself, so the function name sits at index 1 and the expected
        ' lengths below count both; for example, COMMANDLOCKSERVICE path switch name gives 5. With
        ' no arguments, sParts(1) throws and the Catch turns it into exit code 1.
        sParts = Environment.GetCommandLineArgs

        Try
            'Branch
            sFunction = sParts(1).ToUpper
            Select Case sFunction
                Case "COMMANDLOCKSERVICE"
                    If sParts.Length = 5 Then
                        CommandLockService(sParts(2), sParts(3), sParts(4))
                    Else
                        Throw New ArgumentException("Invalid number of parameters. Expected 5, got " & sParts.Length)
                    End If

                Case "CREATEDSN"
                    If sParts.Length = 4 Then
                        ' The empty Then means a True result just falls through to Return 0.
                        If CreateAccessODBC(sParts(2), sParts(3)) Then
                        Else
                            Throw New ArgumentException("CreateAccessODBC returned False; path: " & sParts(3))
                        End If
                    Else
                        Throw New ArgumentException("Invalid number of parameters. Expected 4, got " & sParts.Length)
                    End If

                Case "DELETEDSN"
                    If sParts.Length = 4 Then
                        If DeleteDSN(sParts(2), sParts(3)) Then
                        Else
                            Throw New ArgumentException("DeleteDSN returned False; driver: " & sParts(3))
                        End If
                    Else
                        Throw New ArgumentException("Invalid number of parameters. Expected 4, got " & sParts.Length)
                    End If

                Case "EDITXYNTINI"
                    If sParts.Length = 9 Then
                        If EditXyntINI(sParts(2), sParts(3), sParts(4), sParts(5), sParts(6), sParts(7), sParts(8)) Then
                        Else
                            Throw New ArgumentException("EditXyntINI returned False")
                        End If
                    Else
                        Throw New ArgumentException("Invalid number of parameters. Expected 9, got " & sParts.Length)
                    End If
                Case "INSTALLCRYPSVC"
                    ' There is no length check here: a missing path throws
                    ' IndexOutOfRangeException and ends in exit code 1.
                    Dim path As String = sParts(2)
                    clsAppLogging.LogToFile("Privileged Service Command: " & path)
                    ' With Wait set to False, Shell returns the new process ID at once, so the
                    ' program is not waited on.
                    LsHandle = OpenProcess(PROCESS_TERMINATE, 0, Shell(path, AppWinStyle.Hide, False))
                    CloseHandle(LsHandle)
                    LsHandle = IntPtr.Zero
                Case Else
                    Throw New ArgumentException("Unrecognized function name: " & sParts(1))
            End Select

        Catch ex As Exception
            ' Every error, including the argument errors thrown above, is logged with its stack
            ' trace and gives exit code 1.
            clsAppLogging.LogToFile(ex.ToString)
            Return 1
        End Try

        Return 0
    End Function

    Private Function EditXyntINI(ByVal name1 As String, ByVal domain1 As String,
          ByVal pass1 As String, ByVal name2 As String,
          ByVal domain2 As String, ByVal pass2 As String,
          ByVal path As String) As Boolean

        'Set the username, domain, and password for one or both processes

        Dim sLine As String = ""
        Dim sAll() As String
        Dim current, max, block As Integer

        On Error GoTo Whoa

        current = 0
        max = -1
        block = -1

        FileOpen(1, path, OpenMode.Input)
        ' The whole file is read in one piece and split on CRLF, so sAll holds every line before
        ' the file is reopened for writing.
        sAll = Split(InputString(1, CInt(LOF(1))), vbCrLf)
        FileClose(1)
        max = UBound(sAll)

        ' Output mode truncates the file immediately, so from here its contents exist only in
        ' sAll; an error while writing leaves only the lines printed so far.
        FileOpen(1, path, OpenMode.Output)
        'copy error traps
        Do Until block >= 0 Or current > max
            ' The first pass copies lines verbatim up to and including the first one containing
            ' PROCESS0 or PROCESS1, case-insensitively. If there is none, the file is written back
            ' unchanged and nothing is replaced.
            sLine = UCase(sAll(current))
            If InStr(1, sLine, "PROCESS0") > 0 Then
                block = 0
            ElseIf InStr(1, sLine, "PROCESS1") > 0 Then
                block = 1
            End If
            PrintLine(1, sAll(current))
            current += 1
        Loop
        Do While current <= max
            ' Keys are matched on their first six characters, uppercased, so "password=old" in the
            ' PROCESS0 block becomes "Password = " & pass1. Any block other than 0 takes the
            ' second set of values. Key checks come before the header checks, so a key line never
            ' switches block.
            sLine = UCase(Left(sAll(current), 6))
            If sLine = "USERNA" Then
                'print username
                If block = 0 Then
                    sAll(current) = "UserName = " & name1
                Else
                    sAll(current) = "UserName = " & name2
                End If
            ElseIf sLine = "DOMAIN" Then
                'print domain
                If block = 0 Then
                    sAll(current) = "Domain = " & domain1
                Else
                    sAll(current) = "Domain = " & domain2
                End If
            ElseIf sLine = "PASSWO" Then
                'Print password
                If block = 0 Then
                    sAll(current) = "Password = " & pass1
                Else
                    sAll(current) = "Password = " & pass2
                End If
            ElseIf InStr(1, UCase(sAll(current)), "PROCESS0") > 0 Then
                block = 0
            ElseIf InStr(1, UCase(sAll(current)), "PROCESS1") > 0 Then
                block = 1
            End If
            PrintLine(1, sAll(current))
            current += 1
        Loop

        FileClose(1)
        EditXyntINI = True
        Exit Function

Whoa:
        Dim ennum As Integer = Err.Number
        Dim desc As String = Err.Description
        ' Resume Next lets FileClose run even when file 1 was never opened.
        On Error Resume Next

        ' max is still -1 only if the failure happened before the file was read and split.
        If max < 0 Then
            'no lines
            clsAppLogging.LogToFile("Privileged Function 'EditXyntINI' failed to execute" & vbCrLf & ennum & " " & desc)
        Else
            clsAppLogging.LogToFile("Privileged Function 'EditXyntINI' failed to execute" & vbCrLf & ennum & " " & desc)
        End If

        FileClose(1)
        EditXyntINI = False

    End Function

    Private Sub CommandLockService(ByVal path As String, ByVal switch As String, ByVal name As String)
        Dim cmd As String = String.Format("{0} {1} {2}", path, switch, name)
        clsAppLogging.LogToFile("Privileged Service Command: " & cmd)
        ' This is the same launch sequence as INSTALLCRYPSVC, with the command built from the
        ' three arguments joined by single spaces.
        LsHandle = OpenProcess(PROCESS_TERMINATE, 0, Shell(cmd, AppWinStyle.Hide, False))
        CloseHandle(LsHandle)
        LsHandle = IntPtr.Zero
    End Sub

    Private Function CreateAccessODBC(ByVal name As String, ByVal path As String) As Boolean
        Dim strAttrib As String = ""

        Try
            ' Any existing DSN with this name is removed first and the result is ignored, so the
            ' add below starts with no entry of that name.
            DeleteDSN(name, "Microsoft Access Driver (*.mdb)")
            ' Each key=value pair ends in a NUL and the list ends with one more NUL; name X and
            ' path P give "DBQ=P\0DESCRIPTION=NewDSN\0DSN=X\0\0".
            strAttrib = "DBQ=" & path & vbNullChar
            strAttrib = strAttrib & "DESCRIPTION=NewDSN" & vbNullChar
            strAttrib = strAttrib & "DSN=" & name & vbNullChar

            ' A hwndParent of 0 shows no dialog, and a zero return from SQLConfigDataSource means
            ' failure.
            If SQLConfigDataSource(0, ODBC_ADD_SYS_DSN, "Microsoft Access Driver (*.mdb)", Text.Encoding.Default.GetBytes(strAttrib & vbNullChar)) = 0 Then
                Return False
            End If

        Catch ex As Exception
            clsAppLogging.LogToFile(ex.ToString)
            Return False
        End Try

        Return True

    End Function

    Private Function DeleteDSN(ByVal name As String, ByVal driver As String) As Boolean
        Dim strAttrib As String = ""

        Try
            strAttrib = "DSN=" & name & vbNullChar
            ' This uses the same NUL-separated, double-NUL-terminated layout as CreateAccessODBC,
            ' with DSN= as the only attribute; a zero return is reported as False.
            If SQLConfigDataSource(0, ODBC_REMOVE_SYS_DSN, driver, Text.Encoding.Default.GetBytes(strAttrib & vbNullChar)) = 0 Then
                Return False
            End If

        Catch ex As Exception
            clsAppLogging.LogToFile(ex.ToString)
            Return False
        End Try

        Return True

    End Function


End Module
