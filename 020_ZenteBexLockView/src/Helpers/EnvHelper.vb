' Answers questions about the running environment and offers small utilities. It turns ODBC data
' source names with a fixed prefix into value and display pairs, and decides debug, dev or
' production mode from whether a debugger is attached. It also reads a registry flag, reports the
' assembly's version and file time, finds open forms by type and opens paths in Explorer. IsDev
' returns IsDebug, so both are true exactly when a debugger is attached.
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraEditors
Imports System.Diagnostics.Debugger
Imports System.IO
Imports System.Reflection
Imports ZenteBex.lvSysParamUtil
Imports ZenteBex.lvupdate.Helpers

Namespace Helpers
Public Module EnvHelper

    Public Const PrintExport As String = "Print/Export"

    Public Const FormatDate As String = "yyyy-MM-dd"
    Public Const FormatDateTime As String = "yyyy-MM-dd HH:mm:ss"

    Public Function GetDsns() As List(Of DisplayVal)
        ' Only names starting with "LockView5-" are kept, ignoring case, and Display drops that
        ' prefix: "LockView5-Main" shows as "Main" while Value keeps the full name.
        Return GetOdbcDsnNames() _
        .Where(Function(e) e.StartsWith("LockView5-", StringComparison.CurrentCultureIgnoreCase)) _
        .Select(Function(e) New DisplayVal With {
        .Value = e,
            .Display = e.Substring("LockView5-".Length)
        }) _
        .ToList()
    End Function

    Public Function HasMethod(obj As Object, methodName As String) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        ' Reflection by name alone sees only public methods, and it throws rather than returning
        ' True when the name is overloaded.
        Return obj.GetType().GetMethod(methodName) IsNot Nothing
    End Function

    Public Function IsDebug() As Boolean
        Return IsAttached()
    End Function

    Public Function IsDev() As Boolean
        Return IsDebug()
    End Function

    Public Function IsFileLocked(file As FileInfo) As Boolean
        Return UtilHelper.IsFileLocked(file)
    End Function

    Function IsFormOpen(Of T)() As Boolean
        Return Application.OpenForms.OfType(Of T)().Any()
    End Function

    Public Function IsProd() As Boolean
        ' Because IsDev equals IsDebug, this reduces to "no debugger attached".
        Return Not IsDebug() AndAlso Not IsDev()
    End Function

    Public Function IsPriralix() As Boolean
        Return clsSysParamUtil.GetRegistry("PRIRALIX", "False") = "True"
    End Function

    Public Function GetExecutingAssembly() As Assembly
        Return Assembly.GetExecutingAssembly()
    End Function

    Public Function GetBuildVersion(Optional [short] As Boolean = True) As String
        Dim parts As String() = GetExecutingAssembly().GetName().Version.ToString().Split("."c)
        Return If([short] = True, String.Format("v{0}.{1}.{2}", parts(0), parts(1), parts(2)), String.Format("v{0}.{1}.{2}.{3}", parts(0), parts(1), parts(2), parts(3)))
    End Function

    Public Function GetBuildDate() As String
        Return FileHelper.GetModifiedTime(GetExecutingAssembly().Location).ToString("dd MMMM, yyyy hh:mm:ss tt")
    End Function

    Public Function GetOpenForm(Of T)() As Object
        ' Returns Nothing when no form of type T is open, and callers must cast the Object result.
        Return If(IsFormOpen(Of T)(), Application.OpenForms.OfType(Of T)().FirstOrDefault(), Nothing)
    End Function

    Public Function GetStyle() As StyleController
        Dim ctrl = New StyleController()
        ctrl.Appearance.BackColor = Color.Transparent
        ctrl.LookAndFeel.UseDefaultLookAndFeel = False
        Return ctrl
    End Function

    ''' <summary>
    ''' Open the path in a windows explorer process.
    ''' </summary>
    ''' <param name="path">Path of specified program.</param>
    Public Sub OpenPath(path As String)
        Process.Start("explorer.exe", path)
    End Sub
End Module

Public Class DisplayVal
    Public Property Value As String
    Public Property Display As String
End Class
End Namespace
