' Sets up the VB6 compatibility library once, in the module's shared constructor, and keeps lazily
' created App, Screen, Forms, Printer and Printers objects for the rest of the program. The
' LoadRes functions build a resource name from a type prefix and a cleaned-up id, then look it up
' in the assembly's embedded Resources through one shared ResourceManager. If no resource is
' found, or a found one has the wrong type, error 326 is raised. The debug print helpers forward
' to the library, and calls to them are compiled away outside DEBUG builds.
Option Explicit On

Imports DorteTia.VB6Library
Friend Module VisualBasic6_Support
#Disable Warning IDE0079 ' Remove unnecessary suppression
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

    ' You can modify these constants; they are only used once
    Public Const APP6_HELPFILE As String = ""
    Public Const APP6_HELPCONTEXTID As Integer = 0
    Public Const APP6_TITLE As String = "jcoldll"

    ' Do not modify
    Private Const APP6_UNIQUEID As Long = 868902806134454

    ' VB6Library initialization; required, and only once
    Sub New()
        ' Runs once, before the module is first used; other classes call the empty
        ' EnsureVB6LibraryInitialization to force this to happen.
        VB6SpecialMethods.InitializeLibrary(System.Windows.Forms.Application.OpenForms, My.Application.Info, APP6_HELPFILE, APP6_HELPCONTEXTID, APP6_UNIQUEID)
        VB6Config.DDEAppTitle = APP6_TITLE
    End Sub

    ' Necessary to trigger the shared constructor in the VB 2012+ compilers
    Public Sub EnsureVB6LibraryInitialization()
    End Sub

    Private m_App6 As VB6App
    Public ReadOnly Property App6() As VB6App
        Get
            ' Created on first read and reused after that; the Screen6, Forms6, Printer6 and
            ' Printers6 getters follow the same pattern.
            If m_App6 Is Nothing Then m_App6 = New VB6App(System.Reflection.Assembly.GetExecutingAssembly, My.Application.Info)
            Return m_App6
        End Get
    End Property
    Private m_Screen6 As VB6Screen
    Public ReadOnly Property Screen6() As VB6Screen
        Get
            If m_Screen6 Is Nothing Then m_Screen6 = New VB6Screen(System.Reflection.Assembly.GetExecutingAssembly)
            Return m_Screen6
        End Get
    End Property
    Private m_Forms6 As VB6Forms
    Public ReadOnly Property Forms6() As VB6Forms
        Get
            If m_Forms6 Is Nothing Then m_Forms6 = New VB6Forms(System.Reflection.Assembly.GetExecutingAssembly, System.Windows.Forms.Application.OpenForms)
            Return m_Forms6
        End Get
    End Property
    Private m_Printer6 As VB6Printer
    Public Property Printer6() As VB6Printer
        Get
            If m_Printer6 Is Nothing Then m_Printer6 = New VB6Printer
            Return m_Printer6
        End Get
        Set(ByVal value As VB6Printer)
            If value Is Nothing Then Throw New ArgumentException("Printer can't be Nothing")
            ' Storing a different printer also sets that printer's PrinterObject to Nothing;
            ' assigning the printer already held changes nothing.
            If m_Printer6 IsNot value Then m_Printer6 = value : value.PrinterObject = Nothing
        End Set
    End Property
    Private m_Printers6 As VB6Printers
    Public ReadOnly Property Printers6() As VB6Printers
        Get
            If m_Printers6 Is Nothing Then m_Printers6 = New VB6Printers
            Return m_Printers6
        End Get
    End Property

    Public Function LoadResString6(ByVal id As Object) As String
        Return DirectCast(GetResourceFromID("str", id), String)
    End Function
    Public Function LoadResPicture6(ByVal id As Object, ByVal restype As Integer) As Object
        ' Choose is 1-based, so restype 0, 1 and 2 map to "bmp", "ico" and "cur"; for example,
        ' restype 1 gives index 2, which is "ico".
        Return GetResourceFromID(Choose(restype + 1, "bmp", "ico", "cur"), id)
    End Function
    Public Function LoadResData6(ByVal id As Object, ByVal type As Object) As Object
        Dim prefix As String = "?"
        If TypeOf type Is String Then
            ' A string type becomes a custom prefix such as "name_"; the type check in
            ' GetResourceFromID does not apply to it, since that check matches only the exact
            ' prefixes.
            prefix = type.ToString() & "_"
        ElseIf IsNumeric(type.ToString()) Then
            ' Numeric types map 1 to "cur", 2 to "bmp", 3 to "ico" and 6 to "str"; 4 and 5 give
            ' the placeholder "?".
            prefix = Choose(CInt(type), "cur", "bmp", "ico", "?", "?", "str")
        End If
        Return GetResourceFromID(prefix, id)
    End Function
    Private resourceMan As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(VisualBasic6_Support).Namespace & ".Resources", GetType(VisualBasic6_Support).Assembly)
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Private Function GetResourceFromID(ByVal prefix As String, ByVal id As Object) As Object
        ' Any character other than a letter, digit, underscore or dot becomes an underscore, so id
        ' "my key-1" gives "my_key_1", and a string resource with id 101 is looked up as "str101".
        Dim name As String = System.Text.RegularExpressions.Regex.Replace(id.ToString(), "[^A-Za-z0-9_.]", "_")
        ' If the exact-prefix lookup finds a resource of the wrong type, res is cleared and the
        ' upper-case retry is skipped, so the error below is raised.
        Dim res As Object = resourceMan.GetObject(prefix & name) ' VB6 instead performs a case-insensitive lookup
        If res IsNot Nothing Then
            Select Case prefix
                Case "str" : If Not (TypeOf res Is String) Then res = Nothing
                Case "bmp" : If Not (TypeOf res Is System.Drawing.Image) Then res = Nothing
                Case "ico" : If Not (TypeOf res Is System.Drawing.Image OrElse TypeOf res Is System.Drawing.Icon) Then res = Nothing
                Case "cur" : If Not (TypeOf res Is System.Windows.Forms.Cursor) Then res = Nothing
            End Select
        Else
            ' The fallback tries the upper-case prefix, such as "STR101", and does no type check
            ' on the result.
            res = resourceMan.GetObject(prefix.ToUpper() & name) ' VB6 instead performs a case-insensitive lookup
        End If
        If res Is Nothing Then Err.Raise(326, , "Resource with identifier '" & name & "' not found")
        Return res
    End Function

    ''' <summary>
    ''' Conditional("DEBUG") removes calls to this method from callers compiled without DEBUG.
    ''' </summary>
    <System.Diagnostics.Conditional("DEBUG")>
    Public Sub DebugPrintLine6(ByVal ParamArray args() As Object)
        VB6Methods.DebugPrintLine6(args)
    End Sub
    <System.Diagnostics.Conditional("DEBUG")>
    Public Sub DebugPrint6(ByVal ParamArray args() As Object)
        VB6Methods.DebugPrint6(args)
    End Sub
End Module
