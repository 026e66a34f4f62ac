' Reads name=value settings from a fixes file once, when the class is first used, and exposes them
' through typed properties and functions that fall back to caller or built-in defaults when a name
' is absent. Every getter goes through ReadFixValue, which looks the name up in the shared
' ValueDict and converts the stored text on each call. The shared constructor must finish filling
' ValueDict before it checks AppendTrace, because that check reads the same dictionary. Trace
' writes timestamped lines to the Debug output and appends them to a trace file, gated by the
' TraceLevel setting.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

<CLSCompliant(False)> _
Public Class DebugHelpers
    Private Const FIX_FILENAME As String = "c:\VBMigrationPartner.fixes"
    Private Const TRACE_FILENAME As String = "c:\VBMigrationPartner.trace"

    ''' <summary>
    ''' Both the fixes loading and the trace-file reset run only when the fixes file exists.
    ''' </summary>
    Shared Sub New()
        ' initialize secret fixes
        If File.Exists(FIX_FILENAME) Then
            Dim fixes As String()
            Dim fix As String
            Try
                ' read all fixes from the file
                fixes = File.ReadAllLines(FIX_FILENAME)
                For Each fix In fixes
                    ' The lazy name stops at the first '=' with trailing spaces dropped, while the
                    ' value keeps everything after it, so "TraceLevel = 2" stores "TraceLevel" and
                    ' " 2". A line with nothing after '=' does not match and is skipped.
                    Dim m As Match = Regex.Match(fix, "^(?<name>.+?)\s*=(?<value>.+)$", RegexOptions.IgnoreCase)
                    If m.Success Then
                        ' store the value associated with the fix
                        If Not ValueDict.ContainsKey(m.Groups("name").Value) Then _
                            ValueDict.Add(m.Groups("name").Value, m.Groups("value").Value)
                    End If
                Next
            Catch ex As Exception
                ' ignore errors
            End Try
            ' clear the trace file
            Try
                If File.Exists(TRACE_FILENAME) Then
                    ' AppendTrace reads ValueDict, so this only sees the file's setting because
                    ' the loop above has already run.
                    If AppendTrace Then
                        File.AppendAllText(TRACE_FILENAME, String.Format("{0}{1}{0}{0}", Environment.NewLine, New String("-"c, 100)))
                    Else
                        File.Delete(TRACE_FILENAME)
                    End If
                End If
            Catch ex As Exception
                ' ignore errors
            End Try
        End If
    End Sub

    Private Shared ValueDict As New StringDictionary(Of String)
    Private Shared m_DisabledPragmaRegex As Regex

    Public Overloads Shared Function ReadFixValue(Of T)(ByVal fixName As String, ByVal defaultValue As T) As T
        Dim strValue As String = Nothing
        If ValueDict.TryGetValue(fixName, strValue) Then
            ' The test looks at the runtime type of defaultValue, so an Encoding is recognised
            ' only when the default passed in is not Nothing.
            If TypeOf defaultValue Is Encoding Then
                defaultValue = CType(DirectCast(CreateEncoding(strValue), Object), T)
            Else
                ' Text that cannot be converted to T raises an exception to the caller.
                defaultValue = CType(Convert.ChangeType(strValue, GetType(T)), T)
            End If
        End If
        Return defaultValue
    End Function

    Public Overloads Shared Function ReadFixValue(ByVal fixName As String, ByVal defaultValue As Boolean) As Boolean
        Dim strValue As String = Nothing
        If ValueDict.TryGetValue(fixName, strValue) Then
            ' The value is trimmed first because stored values keep the spaces after '='. Any text
            ' other than "True" gives False.
            defaultValue = EqualStrings(strValue.Trim(), "True")
        End If
        Return defaultValue
    End Function

    Private Shared Function CreateEncoding(ByVal encodingName As String) As Encoding
        encodingName = encodingName.Trim()
        ' Names are matched after trimming and lower-casing, so " UTF8 " selects Encoding.UTF8. An
        ' empty value returns Nothing, which replaces the caller's default.
        Select Case encodingName.ToLower()
            Case ""
                Return Nothing
            Case "utf7"
                Return Encoding.UTF7
            Case "utf8"
                Return Encoding.UTF8
            Case "utf32"
                Return Encoding.UTF32
            Case "unicode"
                Return Encoding.Unicode
            Case "ascii"
                Return Encoding.ASCII
            Case "bigendianunicode"
                Return Encoding.BigEndianUnicode
            Case Else
                ' the name is a numeric codepage
                Dim codePage As Integer
                ' A value such as "1252" is parsed and passed to Encoding.GetEncoding. Any other
                ' unrecognised text gives Encoding.Default.
                If Integer.TryParse(encodingName, codePage) Then
                    Return Encoding.GetEncoding(codePage)
                End If
                ' fallback
                Return Encoding.Default
        End Select
    End Function

    Public Shared Sub ConditionalBreak(ByVal level As Integer, ByVal message As String)
        Trace(level, message)
        If VB6SpecialMethods.ConditionalBreak(1) Then Debugger.Break()
    End Sub

    Public Shared ReadOnly Property TraceLevel As Integer
        Get
            ' The default of 0 turns tracing off entirely.
            Return ReadFixValue(Of Integer)("TraceLevel", 0)
        End Get
    End Property

    Public Shared ReadOnly Property ConditionalBreakLevel As Integer
        Get
            Return ReadFixValue(Of Integer)("ConditionalBreakLevel", 3)
        End Get
    End Property

    Public Shared ReadOnly Property AppendTrace As Boolean
        Get
            Return ReadFixValue("AppendTrace", False)
        End Get
    End Property

    Public Shared ReadOnly Property SplashScreen As Boolean
        Get
            Return ReadFixValue("SplashScreen", True)
        End Get
    End Property

    Public Shared ReadOnly Property AssemblyNoLock As Boolean
        Get
            Return ReadFixValue("AssemblyNoLocks", False)
        End Get
    End Property

    Public Shared ReadOnly Property DisableIsNot As Boolean
        Get
            Return ReadFixValue("DisableIsNot", False)
        End Get
    End Property

    Public Shared Function VSTarget(ByVal defaultValue As String) As String
        Return ReadFixValue(Of String)("VSTarget", defaultValue)
    End Function

    Public Shared Function TextFileEncoding(ByVal defaultValue As Encoding) As Encoding
        Return ReadFixValue(Of Encoding)("TextFileEncoding", defaultValue)
    End Function

    Public Shared Function ProjectFileEncoding(ByVal defaultValue As Encoding) As Encoding
        Return ReadFixValue(Of Encoding)("ProjectFileEncoding", defaultValue)
    End Function

    Public Shared Function ResFileEncoding(ByVal defaultValue As Encoding) As Encoding
        ' The caller's default is returned only when the name is absent. A non-null Encoding is
        ' passed below so the TypeOf test in ReadFixValue sends the text to CreateEncoding.
        If Not ValueDict.ContainsKey("ResFileEncoding") Then Return defaultValue
        Return ReadFixValue(Of Encoding)("ResFileEncoding", Encoding.Default)
    End Function

    Public Shared Function FrxFileEncoding(ByVal defaultValue As Encoding) As Encoding
        Return ReadFixValue(Of Encoding)("FrxFileEncoding", defaultValue)
    End Function

    Public Shared Function ConvertIconsToImages() As Boolean
        Return ReadFixValue("ConvertIconsToImages", True)
    End Function

    Public Shared Function ButtonImageSize() As Integer
        Return ReadFixValue("ButtonImageSize", 0)
    End Function

    Public Shared Function SaveIconsAsBitmap() As Boolean
        Return ReadFixValue("SaveIconsAsBitmap", False)
    End Function

    Public Shared ReadOnly Property DisabledPragmasRegex As Regex
        Get
            ' The regex is built once and cached, so later changes to the setting are not seen.
            If m_DisabledPragmaRegex Is Nothing Then
                Try
                    Dim pattern As String = ReadFixValue(Of String)("DisabledPragmas", "")
                    ' The anchors make the pattern match a whole name. The empty default gives
                    ' "^$", which matches only an empty string.
                    m_DisabledPragmaRegex = New Regex("^" + pattern + "$", RegexOptions.IgnoreCase)
                Catch ex As Exception
                    ' A pattern that fails to compile falls back to the same match-only-empty
                    ' regex.
                    m_DisabledPragmaRegex = New Regex("^$")
                End Try
            End If
            Return m_DisabledPragmaRegex
        End Get
    End Property

    Public Shared Function AxImpPattern(ByVal n As Integer, ByVal defaultPattern As String) As String
        ' For example, n = 2 reads the setting "AxImpPattern2".
        Dim fixName As String = String.Format("AxImpPattern{0}", n)
        Return ReadFixValue(Of String)(fixName, defaultPattern)
    End Function

    Public Shared Function AutoCollectLevel() As Integer
        Return ReadFixValue(Of Integer)("AutoCollectLevel", 0)
    End Function

    Public Shared Function ShowTimeInLog() As Boolean
        Return ReadFixValue("ShowTimeInLog", False)
    End Function

    Public Shared Function FireballUsesENUS() As Boolean
        Return ReadFixValue("FireballUsesENUS", False)
    End Function

    Public Shared Function UseLoadFrom() As Boolean
        Return ReadFixValue("UseLoadFrom", False)
    End Function

    Public Shared Function PrintFormUsesSize() As Boolean
        Return ReadFixValue("PrintFormUsesSize", False)
    End Function

    Public Shared Function LoadFilesOnStartup() As String
        Return ReadFixValue(Of String)("LoadFilesOnStartup", ".*")
    End Function

    <Conditional("TRACE")> _
    Public Shared Sub Trace(ByVal level As Integer, ByVal message As String, ByVal ParamArray args() As String)
        ' A message is written only when its level is at or below TraceLevel. With TraceLevel 2, a
        ' level-3 call is dropped.
        If level <= TraceLevel Then Trace(message, args)
    End Sub

    <Conditional("TRACE")> _
    Public Shared Sub Trace(ByVal message As String, ByVal ParamArray args() As String)
        If TraceLevel = 0 Then Exit Sub
        ' Formatting errors and file errors are swallowed so tracing never interrupts the caller.
        On Error Resume Next
        message = String.Format(message, args)
        ' prepend with timestamp
        message = "[" & Format6(Now(), "yy/MM/dd hh:mm:ss") & "] " & message
        ' write to the Debug log
        Debug.WriteLine(message)
        ' write to the trace file
        Using sw As New StreamWriter(TRACE_FILENAME, True)
            sw.WriteLine(message)
        End Using
    End Sub

    Public Shared Sub GCCollect(Optional ByVal level As Integer = 1)
        ' With the default AutoCollectLevel of 0, the default level 1 never forces a collection.
        If level <= AutoCollectLevel() Then
            GC.Collect()
            ' Waiting for finalizers lets the memory figure below reflect objects released by
            ' them.
            GC.WaitForPendingFinalizers()
            Trace("Forced GC. Total memory = {0}", GC.GetTotalMemory(False).ToString())
        End If
    End Sub
End Class
