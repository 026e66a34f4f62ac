' Sets up the VB6 support library and offers VB6-style global objects and resource loading. The
' module's shared constructor creates the resource manager and initializes the library.
' EnsureVB6LibraryInitialization has an empty body, so calling it, as Startup does, only forces
' that constructor to run first. App6, Screen6, Forms6, Printer6 and Printers6 each create their
' object on first read and return the same one after that. The LoadRes functions turn VB6 resource
' types into name prefixes and share GetResourceFromID for lookup and type checks.
Option Explicit On
Option Strict On
#If Not NoVB6Library Then
Imports DorteTia.VB6Library
Imports System.Text.RegularExpressions
Friend Module VisualBasic6_Support
    Public Const APP6_HELPFILE As String = ""
    Public Const APP6_HELPCONTEXTID As Integer = 0
    Public Const APP6_TITLE As String = "notifier"
    Private Const APP6_UNIQUEID As Long = 1054275996943286
    Private m_App6 As DorteTia.VB6Library.VB6App
    Private m_Screen6 As DorteTia.VB6Library.VB6Screen
    Private m_Forms6 As DorteTia.VB6Library.VB6Forms
    Private m_Printer6 As DorteTia.VB6Library.VB6Printer
    Private m_Printers6 As DorteTia.VB6Library.VB6Printers
    Private resourceMan As System.Resources.ResourceManager
    Sub New()
        ' Resources come from the embedded set named after this module's namespace plus
        ' .Resources, in the running assembly.
        resourceMan = New System.Resources.ResourceManager(GetType(VisualBasic6_Support).Namespace + ".Resources", GetType(VisualBasic6_Support).Assembly)
        DorteTia.VB6Library.VB6SpecialMethods.InitializeLibrary(
            Application.OpenForms, My.Application.Info, APP6_HELPFILE, APP6_HELPCONTEXTID, APP6_UNIQUEID)
        VB6Config.DDEAppTitle = APP6_TITLE
    End Sub
    Public Sub EnsureVB6LibraryInitialization()
        ' call this method on the first module/class instance to ensure that
        ' the module constructor is called before any other Code is executed in this module/class
    End Sub
    Public ReadOnly Property App6() As VB6App
        Get
            If m_App6 Is Nothing Then
                m_App6 = New VB6App(System.Reflection.Assembly.GetExecutingAssembly, My.Application.Info)
            End If
            Return m_App6
        End Get
    End Property
    Public ReadOnly Property Screen6() As VB6Screen
        Get
            If m_Screen6 Is Nothing Then
                m_Screen6 = New VB6Screen(System.Reflection.Assembly.GetExecutingAssembly)
            End If
            Return m_Screen6
        End Get
    End Property
    Public ReadOnly Property Forms6() As VB6Forms
        Get
            If m_Forms6 Is Nothing Then
                m_Forms6 = New VB6Forms(System.Reflection.Assembly.GetExecutingAssembly, Application.OpenForms)
            End If
            Return m_Forms6
        End Get
    End Property
    Public Property Printer6() As VB6Printer
        Get
            If m_Printer6 Is Nothing Then
                m_Printer6 = New VB6Printer
            End If
            Return m_Printer6
        End Get
        Set(ByVal value As VB6Printer)
            ' Nothing is rejected. Assigning a different printer stores it and clears its
            ' PrinterObject, while assigning the current instance changes nothing.
            If value Is Nothing Then Throw New ArgumentException("Printer can't be Nothing")
            If m_Printer6 IsNot value Then
                m_Printer6 = value
                value.PrinterObject = Nothing
            End If
        End Set
    End Property
    Public ReadOnly Property Printers6() As VB6Printers
        Get
            If m_Printers6 Is Nothing Then
                m_Printers6 = New VB6Printers
            End If
            Return m_Printers6
        End Get
    End Property
    Public Function LoadResString6(ByVal id As Object) As String
        Return DirectCast(GetResourceFromID("str", id), String)
    End Function
    Public Function LoadResPicture6(ByVal id As Object, ByVal restype As Integer) As Object
        ' Choose is 1-based, so restype 0 maps to bmp, 1 to ico and 2 to cur.
        Return GetResourceFromID(CStr(Choose(restype + 1, "bmp", "ico", "cur")), id)
    End Function
    Public Function LoadResData6(ByVal id As Object, ByVal type As Object) As Object
        Dim restype As String = "?"
        ' A string type becomes the prefix plus an underscore, so CUSTOM gives CUSTOM_, and a
        ' numeric string such as "6" also takes this branch. A number picks a VB6 type code: 1 is
        ' cur, 2 bmp, 3 ico and 6 str, while 4 or 5 give ?. Anything else keeps ?.
        If TypeOf type Is String Then
            restype = type.ToString & "_"
        ElseIf IsNumeric(type.ToString) Then
            restype = CStr(Choose(CInt(type), "cur", "bmp", "ico", "?", "?", "str"))
        End If
        Return GetResourceFromID(restype, id)
    End Function
    Private Function GetResourceFromID(ByVal prefix As String, ByVal id As Object) As Object
        ' Every character other than letters, digits, underscore and dot becomes an underscore.
        ' For example, id "my icon" with prefix ico looks up icomy_icon.
        Dim resID As String = Regex.Replace(id.ToString, "[^A-Za-z0-9_.]", "_")
        Dim result As Object = resourceMan.GetObject(prefix + resID, Nothing)
        ' A resource found with the wrong type is discarded and not retried. Only a complete miss
        ' triggers the upper-case prefix lookup, and its result is not type-checked.
        If result IsNot Nothing Then
            ' check that the resource has the expected type
            Select Case (prefix)
                Case "str"
                    If Not (TypeOf result Is String) Then result = Nothing


                Case "bmp"
                    If Not (TypeOf result Is Drawing.Image) Then result = Nothing


                Case "ico"
                    If Not (TypeOf result Is Drawing.Image OrElse TypeOf result Is Drawing.Icon) Then result = Nothing


                Case "cur"
                    If Not (TypeOf result Is Cursor) Then result = Nothing


            End Select
        Else
            ' try again with an upper-case prefix
            result = resourceMan.GetObject(prefix.ToUpper & resID, Nothing)
        End If
        If result Is Nothing Then
            ' Error 326 covers both a missing resource and one of the wrong type.
            Err.Raise(326, , "Resource with identifier '" + resID + "' not found")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Because of Conditional DEBUG, calls and the evaluation of their arguments are dropped from
    ''' builds that lack that symbol.
    ''' </summary>
    <System.Diagnostics.Conditional("DEBUG")> Public Sub DebugPrintLine6(ByVal ParamArray args() As Object)
        DorteTia.VB6Library.VB6Methods.DebugPrintLine6(args)
    End Sub
    <System.Diagnostics.Conditional("DEBUG")> Public Sub DebugPrint6(ByVal ParamArray args() As Object)
        DorteTia.VB6Library.VB6Methods.DebugPrint6(args)
    End Sub
End Module
#End If
