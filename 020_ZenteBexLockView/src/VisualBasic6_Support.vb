Option Strict On

Imports DorteTia.VB6Library
Imports DorteTia.VBPowerPack

''' <summary>
''' This module contains several functions that are intended to ease the API
''' level port between VB6 and VB.NET
''' </summary>
Friend Module VisualBasic6_Support

   Public Const APP6_HELPFILE As String = "" 'the default HelpFile of the application
   Public Const APP6_HELPCONTEXTID As Integer = 0 'the default HelpContextID of the application
   Public Const APP6_TITLE As String = "lockview" 'the default DDEAppTitle of the application

   'generate a unique ID for this assembly - will be used by the single-instance-detection
   Private Const APP6_UNIQUEID As Long = 15158238179246006L

   Private m_App6 As VB6App
   Private m_Screen6 As VB6Screen
   Private m_Forms6 As VB6Forms
   Private m_Printer6 As VB6PrinterPP
   Private m_Printers6 As VB6PrintersPP
   Private m_dao_DBEngine_DefInstance As dao.DBEngine
   ''' <summary>
   ''' The resource base name is this module's namespace plus ".Resources".
   ''' </summary>
   Private resourceMan As New System.Resources.ResourceManager(GetType(VisualBasic6_Support).Namespace & ".Resources", GetType(VisualBasic6_Support).Assembly)

   'initialization
   Sub New()
      'initialize the library by the passing application parameters
      Call VB6SpecialMethods.InitializeLibrary(Application.OpenForms,
                                               My.Application.Info, APP6_HELPFILE, APP6_HELPCONTEXTID, APP6_UNIQUEID)
      ' Set after InitializeLibrary so this title is not replaced by the library's
      ' initialization.
      VB6Config.DDEAppTitle = APP6_TITLE
   End Sub

   ''' <summary>
   ''' This function will be empty but is used by Visual Basic Migration Partner
   ''' to ensure that  the initialization code of this module is called
   ''' </summary>
   Public Sub EnsureVB6LibraryInitialization()
   End Sub

   ''' <summary>
   ''' Return the default VB6App instance
   ''' </summary>
   Public ReadOnly Property App6 As VB6App
      Get
         ' Created on first access and then reused for the rest of the process.
         If (m_App6 Is Nothing) Then
            m_App6 = New VB6App(System.Reflection.Assembly.GetExecutingAssembly, My.Application.Info)
         End If
         Return m_App6
      End Get
   End Property

   ''' <summary>
   ''' Return the default VB6Screen instance
   ''' </summary>
   Public ReadOnly Property Screen6 As VB6Screen
      Get
         If (m_Screen6 Is Nothing) Then
            m_Screen6 = New VB6Screen(System.Reflection.Assembly.GetExecutingAssembly)
         End If
         Return m_Screen6
      End Get
   End Property

   ''' <summary>
   ''' Return the default VB6Forms instance
   ''' </summary>
   Public ReadOnly Property Forms6 As VB6Forms
      Get
         If (m_Forms6 Is Nothing) Then
            m_Forms6 = New VB6Forms(System.Reflection.Assembly.GetExecutingAssembly, Application.OpenForms)
         End If
         Return m_Forms6
      End Get
   End Property

   ''' <summary>
   ''' Return the default VB6PrinterPP instance
   ''' </summary>
   Public Property Printer6 As VB6PrinterPP
      Get
         If (m_Printer6 Is Nothing) Then
            m_Printer6 = New VB6PrinterPP
         End If
         Return m_Printer6
      End Get
      Set(value As VB6PrinterPP)
         ' Nothing is rejected, so the getter's lazy creation is only needed before the first
         ' assignment.
         If (value Is Nothing) Then
            Throw New ArgumentException("Printer can't be Nothing")
         End If
         ' Assigning the instance already held does nothing. PrinterObject is cleared only when
         ' a different printer replaces it.
         If (Not m_Printer6 Is value) Then
            m_Printer6 = value
            value.PrinterObject = Nothing
         End If
      End Set
   End Property

   ''' <summary>
   ''' Return the default VB6PrintersPP instance
   ''' </summary>
   Public ReadOnly Property Printers6 As VB6PrintersPP
      Get
         If (m_Printers6 Is Nothing) Then
            m_Printers6 = New VB6PrintersPP
         End If
         Return m_Printers6
      End Get
   End Property

   ''' <summary>
   ''' Return the default DBEngine instance
   ''' </summary>
   Public ReadOnly Property dao_DBEngine_DefInstance As dao.DBEngine
      Get
         If (m_dao_DBEngine_DefInstance Is Nothing) Then
            ' The DAO engine is created through its COM class and returned through the DBEngine
            ' interface.
            m_dao_DBEngine_DefInstance = New dao.DBEngineClass
         End If
         Return m_dao_DBEngine_DefInstance
      End Get
   End Property


   ''' <summary>
   ''' VB6-like LoadResString() function
   ''' </summary>
   ''' <param name="id">the string-id</param>
   ''' <returns>the data on success.
   ''' Otherwise this functions raises an error</returns>
   Public Function LoadResString6(id As Object) As String
      ' Looks up "str" plus the id with no separator. For example, id 101 reads resource
      ' "str101".
      Return DirectCast(GetResourceFromID("str", id), String)
   End Function

   ''' <summary>
   ''' VB6-like LoadResPicture() function
   ''' </summary>
   ''' <param name="id">the picture-id</param>
   ''' <param name="restype">0 - Bitmap
   ''' 1 - Icon/Image
   ''' 2 - Cursor</param>
   ''' <returns>the data on success.
   ''' Otherwise this functions raises an error</returns>
   Public Function LoadResPicture6(id As Object, restype As Integer) As Object
      ' Choose is 1-based, hence restype + 1. Restype 0 gives "bmp", 1 gives "ico" and 2 gives
      ' "cur".
      Return GetResourceFromID(CStr(Choose(restype + 1, "bmp", "ico", "cur")), id)
   End Function

   ''' <summary>
   ''' VB6-like LoadResData() function
   ''' </summary>
   ''' <param name="id">the data-id</param>
   ''' <param name="type"></param>
   ''' <returns>the data on success.
   ''' Otherwise this functions raises an error</returns>
   Public Function LoadResData6(id As Object, type As Object) As Object
      ' "?" stays as the prefix when type is neither a string nor numeric.
      Dim prefix As String = "?"

      If (TypeOf type Is String) Then
         ' A string type gets an underscore. For example, type "CUSTOM" with id 5 looks up
         ' "CUSTOM_5".
         prefix = type.ToString & "_"
      ElseIf (IsNumeric(type.ToString)) Then
         'resource-type can be derived from VB6-Constant
         prefix = CStr(Choose(CInt(type), "cur", "bmp", "ico", "?", "?", "str"))
      End If

      Return GetResourceFromID(prefix, id)
   End Function

   Private Function GetResourceFromID(prefix As String, id As Object) As Object
      ' Every character outside letters, digits, "_" and "." becomes "_". For example, "my
      ' pic-1" becomes "my_pic_1".
      Dim res_name As String = System.Text.RegularExpressions.Regex.Replace(id.ToString, "[^A-Za-z0-9_.]", "_")

      'try to get the resource with the original name
      Dim res_value As Object = resourceMan.GetObject(prefix & res_name, Nothing)
      If (Not res_value Is Nothing) Then
         ' The type check applies only to a hit on the original name. A value found by the
         ' upper-cased fallback is returned unchecked.
         Select Case prefix
            Case "str"
               ' Exit Select keeps the value. Falling through to the assignment discards a
               ' value of the wrong type.
               If (TypeOf res_value Is String) Then Exit Select
               'invalid data-type
               res_value = Nothing
               Exit Select
            Case "bmp"
               If (TypeOf res_value Is Image) Then Exit Select
               'invalid data-type
               res_value = Nothing
               Exit Select
            Case "ico"
               If (TypeOf res_value Is Image OrElse TypeOf res_value Is Icon) Then Exit Select
               'invalid data-type
               res_value = Nothing
               Exit Select
            Case "cur"
               If (TypeOf res_value Is System.Windows.Forms.Cursor) Then Exit Select
               'invalid data-type
               res_value = Nothing
               Exit Select
         End Select
      Else
         'try to get the resource with the upper-cased name
         res_value = resourceMan.GetObject(prefix.ToUpper & res_name, Nothing)
      End If

      ' A missing or wrongly typed resource raises error 326 instead of returning Nothing.
      If (res_value Is Nothing) Then
         'error not found
         Err.Raise(326, , "Resource with identifier '" & res_name & "' not found")
      End If

      Return res_value
   End Function

   ''' <summary>
   ''' VB6-like Debug.Print() function: writes message
   ''' in the output window followed by a carriage return.
   ''' First argument may be a format control
   ''' </summary>
   ''' <param name="args">arguments to be written</param>
   <System.Diagnostics.Conditional("DEBUG")>
   Public Sub DebugPrintLine6(ParamArray args As Object())
      VB6Methods.DebugPrintLine6(args)
   End Sub

   ''' <summary>
   ''' VB6-like Debug.Print() function: writes message
   ''' in the output window WITHOUT a carriage return.
   ''' First argument may be a format control
   ''' </summary>
   ''' <param name="args">arguments to be written</param>
   <System.Diagnostics.Conditional("DEBUG")>
   Public Sub DebugPrint6(ParamArray args As Object())
      VB6Methods.DebugPrint6(args)
   End Sub

End Module
