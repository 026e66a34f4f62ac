' Exposes application-level information and services to converted code. Identity and version data
' come from the client assembly's name, location and assembly attributes. The constructor that
' takes an assembly sets up a machine-wide named semaphore once per process, PrevInstance reports
' whether that semaphore already existed, and Finalize gives the held slot back. StartLogging
' stores a mode and a target, and LogEvent later reads them to choose between the Windows event
' log and a text file. Many VB6 members remain only as fixed values, and their setters pass
' non-default assignments to VB6Errors.UnsupportedMember.
Option Strict On
Option Explicit On

Imports System.Diagnostics
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Reflection
Imports System.Threading
Imports System.IO

<VB6Object("VB.App")>
Public Class VB6App
   ''' <summary>
   ''' StartLogging substitutes this name when file logging is requested without a target, and
   ''' LogToFile recognises it only by exact match to relocate it.
   ''' </summary>
   Private Const VB6LOGNAME As String = "vbevents.log"              ' Name of VB Log File
   Private Const NETSOURCENAME As String = ""           ' Name of VB Source entry in NT event log

   ''' <summary>
   ''' Source for every name, path, version and attribute property below; both constructors set it
   ''' together with ClientAssembly.
   ''' </summary>
   Private Info As AssemblyInfo
   Private ClientAssembly As Assembly

   ''' <summary>
   ''' Takes the assembly and info from VB6SpecialMethods and never touches the semaphore, so
   ''' PrevInstance keeps whatever shared value an earlier construction left.
   ''' </summary>
   Public Sub New()
      Info = VB6SpecialMethods.ClientInfo
      ClientAssembly = VB6SpecialMethods.ClientAssembly
   End Sub

   Public Sub New(ByVal clientAssembly As Assembly, ByVal info As AssemblyInfo)
      ' Runs the parameterless constructor first, then overwrites both fields with the arguments,
      ' so the arguments win.
      Me.New
      Me.ClientAssembly = clientAssembly
      Me.Info = info

      ' m_PrevInstaceIsValid is Shared, so only the first instance built through this constructor
      ' in a process creates and waits on the semaphore; later instances return here and read the
      ' same m_PrevInstance.
      If m_PrevInstaceIsValid Then Exit Sub
      m_PrevInstaceIsValid = True

      Dim mutexname As String
      Dim WasNew As Boolean = False

      ' Colons and backslashes are stripped from the name. For example, Path C:\Apps\Tool with
      ' EXEName Tool gives VB6App_CAppsToolTool.
      mutexname = String.Format("VB6App_{0}\{1}", Path, EXEName).Replace(":", "").Replace("\", "")

      ' Opens the named system semaphore, or creates it, with MAXCOUNT as both its initial and its
      ' maximum count; WasNew returns False when a semaphore with this name already existed.
      mySemaphore = New Threading.Semaphore(MAXCOUNT, MAXCOUNT, mutexname, WasNew)
      ' Takes one of the 10000 slots; because the count starts at its maximum, this returns at
      ' once unless every slot is already held.
      mySemaphore.WaitOne()
      ' A semaphore that already existed means another running copy with the same folder and
      ' executable name.
      m_PrevInstance = Not WasNew
   End Sub

   Protected Overrides Sub Finalize()
      ' Only the instance that created the semaphore holds a slot, so only it releases one; every
      ' other instance has mySemaphore set to Nothing.
      If mySemaphore IsNot Nothing Then mySemaphore.Release()
      MyBase.Finalize()
   End Sub

   Public ReadOnly Property EXEName() As String
      Get
         ' With no client assembly the name is empty, and that empty value also feeds into the
         ' semaphore name.
         If ClientAssembly Is Nothing Then Return ""
         Return ClientAssembly.GetName.Name
      End Get
   End Property

   Public ReadOnly Property Path() As String
      Get
         If ClientAssembly Is Nothing Then Return ""
         ' Returns the directory only, with no trailing separator; for example,
         ' C:\Apps\Tool\Tool.exe gives C:\Apps\Tool.
         Return System.IO.Path.GetDirectoryName(ClientAssembly.Location)
      End Get
   End Property

   Public ReadOnly Property hInstance() As Integer
      Get
         ' Returns the client process Id, not a module handle.
         Return VB6SpecialMethods.ClientProcess.Id
      End Get
   End Property

   Private Shared m_PrevInstaceIsValid As Boolean         ' shared if PrevInstance is valid
   Private Shared m_PrevInstance As Boolean               ' shared for all apps on this machine...
   Public ReadOnly Property PrevInstance() As Boolean
      Get
         Return m_PrevInstance
      End Get
   End Property

   Public ReadOnly Property ThreadID() As Integer
      Get
         ' Returns the operating-system id of the calling thread; both logging helpers include it
         ' in each message.
         Return AppDomain.GetCurrentThreadId()
      End Get
   End Property

   Public Property HelpFile() As String
      Get
         ' Kept on VB6SpecialMethods, so every VB6App instance reads and writes the same value.
         Return VB6SpecialMethods.ClientHelpFile
      End Get
      Set(ByVal value As String)
         VB6SpecialMethods.ClientHelpFile = value
      End Set
   End Property

   Public ReadOnly Property StartMode() As VBRUN.ApplicationStartConstants
      Get
         Dim ext As String

         ext = System.IO.Path.GetExtension(ClientAssembly.Location)
         ' Lower-cased so that .EXE also matches; any other extension, such as .dll, reports
         ' automation start.
         Select Case ext.ToLower
            Case ".exe" : Return VBRUN.ApplicationStartConstants.vbSModeStandalone
            Case Else : Return VBRUN.ApplicationStartConstants.vbSModeAutomation
         End Select
      End Get
   End Property

   <Obsolete("The UnattendedApp property isn't supported. This replacement property always returns False."),
    VB6Annotation(WarningID:=VB6WarningID.App_UnattendedApp)>
   Public ReadOnly Property UnattendedApp() As Boolean
      Get
         Return False
      End Get
   End Property

   ''' <summary>
   ''' Get the flag passed to StartLogging() except when a LogEvent occurrs
   ''' during a StartLogging() when App.StartLogging(, vbLogToFile) occurs.
   ''' </summary>
   Public ReadOnly Property LogMode() As Integer
      Get
         Return m_LogMode
      End Get
   End Property

   ''' <summary>
   ''' Get the target passed to StartLogging() event when a LogEvent occurrs
   ''' during a  StartLogging() event when App.StartLogging(, vbLogToFile) occurs.
   ''' </summary>
   Public ReadOnly Property LogPath() As String
      Get
         Return m_LogPath
      End Get
   End Property

   ''' <summary>
   ''' Mode 0 with an empty path means StartLogging has not been called, and LogEvent then chooses
   ''' its destination by platform.
   ''' </summary>
   Private m_LogMode As Integer = 0
   Private m_LogPath As String = ""
   ''' <summary>
   ''' Starts the logging of events into the destination specified by logTarget.
   ''' </summary>
   ''' <param name="logTarget">Specifies the object to write to when logging is enabled. If logMode is vbLogToFile, the logTarget argument specifies the name of a file and must be present.</param>
   ''' <param name="logModes">Specifies the kinds of logs that will be included.</param>
   Public Sub StartLogging(ByVal logTarget As String, ByVal logModes As Integer)
      m_LogMode = logModes
      ' Bit 2 requests file output. For example, StartLogging("", 2) stores vbevents.log, while
      ' StartLogging("C:\x.log", 2) keeps the given path.
      If ((LogMode And 2) <> 0) AndAlso (String.IsNullOrEmpty(logTarget)) Then
         m_LogPath = VB6LOGNAME
      Else
         m_LogPath = logTarget
      End If
   End Sub

   <VB6Annotation(WarningID:=VB6WarningID.App_LogEvent)>
   Public Sub LogEvent(ByVal logBuffer As String, Optional ByVal eventType As Integer = EventLogEntryType.Information)
      ' On Windows NT platforms mode 0 writes to the event log; on other platforms it writes to
      ' the file at LogPath.
      If LogMode = 0 Then
         If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            LogToEventLog(logBuffer, eventType)
         Else
            LogToFile(logBuffer, eventType)
         End If
      Else
         ' Only the low two bits choose the target. For example, 18 gives 2, so it writes to file
         ' and bit 16 requests overwrite; 3 goes to the event log; 1, or 16 alone, logs nothing.
         If (LogMode And 3) = 2 Then
            ' The vbLogAutoMsgBox argument isn't supported, but this code follows the VB4-5-6 logic
            LogToFile(logBuffer, eventType, overwrite:=((LogMode And 16) = 16))
         ElseIf (LogMode And 3) = 3 Then
            LogToEventLog(logBuffer, eventType)
         End If
      End If
   End Sub

   ''' <summary>
   ''' Shared across instances, so the overwrite deletion happens at most once per process; the flag
   ''' turns False only after an overwrite call has run.
   ''' </summary>
   Private Shared m_FirstLog As Boolean = True

   Private Sub LogToEventLog(ByVal logBuffer As String, Optional ByVal eventType As Integer = EventLogEntryType.Information)
      Dim TheEvent As EventLog = Nothing
      Dim Buffer As String
      Try
         Dim appName As String

         appName = ClientAssembly.GetName.Name
         Buffer = String.Format("The VB Application identified by the event source logged this Application {0}: Thread ID: {1} ,Logged: {2}", appName, ThreadID.ToString, logBuffer)
         TheEvent = New EventLog()

         ' Register the App as an Event Source.
         If Not EventLog.SourceExists(".NET Application") Then
            ' Registering a source needs rights to the event log registration, and any exception
            ' here or in WriteEntry is swallowed by the empty Catch, so failures never reach the
            ' caller.
            EventLog.CreateEventSource(".NET Application", "Application")
         End If
         TheEvent.Source = ".NET Application"
         ' The event id is always 1. The Integer type is cast to EventLogEntryType, where for
         ' example 1 is Error and 4 is Information.
         TheEvent.WriteEntry(Buffer, CType(eventType, EventLogEntryType), 1)
      Catch
      Finally
         If TheEvent IsNot Nothing Then
            ' Disposing in Finally releases the EventLog even when the write failed.
            TheEvent.Dispose()
         End If
      End Try
   End Sub

   Private Sub LogToFile(ByVal logBuffer As String, Optional ByVal eventType As Integer = EventLogEntryType.Information, Optional ByVal overwrite As Boolean = False)
      Dim Buffer As String
      Dim targetPath As String = LogPath
      Dim parentPath As String
      ' Only the default name is redirected. With the system folder at C:\Windows\System32, the
      ' file becomes C:\Windows\vbevents.log; any other LogPath is used exactly as given.
      If targetPath = VB6LOGNAME Then
         parentPath = My.Computer.FileSystem.GetParentPath(Environment.GetFolderPath(Environment.SpecialFolder.System))
         targetPath = System.IO.Path.Combine(parentPath, targetPath)
      End If
      Dim TheEvent As StreamWriter
      If m_FirstLog Then
         If overwrite Then
            If My.Computer.FileSystem.FileExists(targetPath) Then                              ' Is there already a log to overwrite?
               My.Computer.FileSystem.DeleteFile(targetPath, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)   ' Then, delete the file.
            End If
            m_FirstLog = False
         End If
      End If
      ' Pads the type name to 11 characters, so Error gets six trailing spaces; the Application
      ' slot carries the target path.
      Buffer = String.Format("{0} Application {1}: Thread ID: {2} ,Logged: {3}", CType(eventType, EventLogEntryType).ToString.PadRight(11), targetPath, ThreadID.ToString, logBuffer)
      ' Opens the file in append mode and creates it if absent, so after a deletion above this
      ' starts a fresh file.
      TheEvent = My.Computer.FileSystem.OpenTextFileWriter(targetPath, True)
      Try
         TheEvent.Write(Buffer & Environment.NewLine)
      Finally
         If TheEvent IsNot Nothing Then
            TheEvent.Dispose()
         End If
      End Try
   End Sub

#Region "VB6 application information"
   Public ReadOnly Property Comments() As String
      Get
         ' GetCustomAttribute returns Nothing when the assembly lacks the attribute, and the
         ' property then yields an empty string; the attribute-based properties below follow the
         ' same pattern.
         Dim att As System.Reflection.AssemblyDescriptionAttribute = GetCustomAttribute(Of System.Reflection.AssemblyDescriptionAttribute)(ClientAssembly)
         If att IsNot Nothing Then
            Return att.Description
         End If
         Return ""
      End Get
   End Property

   Public ReadOnly Property CompanyName() As String
      Get
         Dim att As System.Reflection.AssemblyCompanyAttribute = GetCustomAttribute(Of System.Reflection.AssemblyCompanyAttribute)(ClientAssembly)
         If att IsNot Nothing Then
            Return att.Company
         End If
         Return ""
      End Get
   End Property

   Public ReadOnly Property FileDescription() As String
      Get
         ' Reads AssemblyTitleAttribute, the same attribute the Title property returns.
         Dim att As System.Reflection.AssemblyTitleAttribute = GetCustomAttribute(Of System.Reflection.AssemblyTitleAttribute)(ClientAssembly)
         If att IsNot Nothing Then
            Return att.Title
         End If
         Return ""
      End Get
   End Property

   Public ReadOnly Property LegalCopyright() As String
      Get
         Dim att As System.Reflection.AssemblyCopyrightAttribute = GetCustomAttribute(Of System.Reflection.AssemblyCopyrightAttribute)(ClientAssembly)
         If att IsNot Nothing Then
            Return att.Copyright
         End If
         Return ""
      End Get
   End Property

   Public ReadOnly Property LegalTrademarks() As String
      Get
         Dim att As System.Reflection.AssemblyTrademarkAttribute = GetCustomAttribute(Of System.Reflection.AssemblyTrademarkAttribute)(ClientAssembly)
         If att IsNot Nothing Then
            Return att.Trademark
         End If
         Return ""
      End Get
   End Property

   Public ReadOnly Property Major() As Short
      Get
         ' Reads the assembly version, not the file version, and narrows the Integer component to
         ' Short.
         Return CType(ClientAssembly.GetName.Version.Major, Short)
      End Get
   End Property

   Public ReadOnly Property Minor() As Short
      Get
         Return CType(ClientAssembly.GetName.Version.Minor, Short)
      End Get
   End Property

   Public ReadOnly Property Revision() As Short
      Get
         Return CType(ClientAssembly.GetName.Version.Build, Short)
      End Get
   End Property

   Public ReadOnly Property ProductName() As String
      Get
         Dim att As System.Reflection.AssemblyProductAttribute = GetCustomAttribute(Of System.Reflection.AssemblyProductAttribute)(ClientAssembly)
         If att IsNot Nothing Then
            Return att.Product
         End If
         Return ""
      End Get
   End Property

   <Obsolete("The Title property isn't fully supported. Reading this property returns the value of My.Application.Info.Title property. Assignments throws an exception. You can change the text displayed in Windows Task Manager by assigning a new value to the main form's Text property."),
    VB6Annotation(WarningID:=VB6WarningID.App_Title)>
   Public Property Title() As String
      Get
         Dim att As System.Reflection.AssemblyTitleAttribute = GetCustomAttribute(Of System.Reflection.AssemblyTitleAttribute)(ClientAssembly)
         If att IsNot Nothing Then
            Return att.Title
         End If
         Return ""
      End Get
      Set(ByVal Value As String)
         ' Reading works, but every assignment, whatever its value, is passed to
         ' VB6Errors.UnsupportedMember.
         VB6Errors.UnsupportedMember(Me, "The Title property isn't fully supported. Reading this property returns the value of My.Application.Info.Title property. Assignments throws an exception. You can change the text displayed in Windows Task Manager by assigning a new value to the main form's Text property.")
      End Set
   End Property

   <VB6Annotation(WarningID:=VB6WarningID.App_NonModalAllowed), Obsolete("The NonModalAllowed property isn't supported and always returns True.")>
   Public ReadOnly Property NonModalAllowed() As Boolean
      Get
         Return True
      End Get
   End Property

   <Obsolete("The TaskVisible property isn't supported. This replacement property always returns True. Assigning False to it throws an exception."),
    VB6Annotation(WarningID:=VB6WarningID.App_TaskVisible)>
   Public Property TaskVisible() As Boolean
      Get
         Return True
      End Get
      Set(ByVal Value As Boolean)
         ' Assigning True matches the fixed value and is accepted silently; only False is passed
         ' on.
         If Not Value Then VB6Errors.UnsupportedMember(Me, "The TaskVisible property isn't supported. This replacement property always returns True. Assigning False to it throws an exception.")
      End Set
   End Property

   <Obsolete("The RetainedProject property isn't supported and always returns False."),
    VB6Annotation(WarningID:=VB6WarningID.App_RetainedProject)>
   Public ReadOnly Property RetainedProject() As Boolean
      Get
         Return False
      End Get
   End Property

   <Obsolete("The OleRequestPendingMsgText property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception."),
    VB6Annotation(WarningID:=VB6WarningID.App_OleRequestPendingMsgText)>
   Public Property OleRequestPendingMsgText() As String
      Get
         Return ""
      End Get
      Set(ByVal Value As String)
         ' Null or empty text matches the fixed getter value and is ignored; any other text is
         ' passed on. The setters below follow the same rule, each with its own default.
         If Not String.IsNullOrEmpty(Value) Then VB6Errors.UnsupportedMember(Me, "The OleRequestPendingMsgText property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception.")
      End Set
   End Property

   <Obsolete("The OleRequestPendingMsgTitle property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception."),
    VB6Annotation(WarningID:=VB6WarningID.App_OleRequestPendingMsgTitle)>
   Public Property OleRequestPendingMsgTitle() As String
      Get
         Return ""
      End Get
      Set(ByVal Value As String)
         If Not String.IsNullOrEmpty(Value) Then VB6Errors.UnsupportedMember(Me, "The OleRequestPendingMsgTitle property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception.")
      End Set
   End Property

   <Obsolete("The OleRequestPendingTimeout property isn't supported. It always returns zero. Assigning a non-zero value throws an exception."),
    VB6Annotation(WarningID:=VB6WarningID.App_OleRequestPendingTimeout)>
   Public Property OleRequestPendingTimeout() As Integer
      Get
         Return 0
      End Get
      Set(ByVal Value As Integer)
         If Value <> 0 Then VB6Errors.UnsupportedMember(Me, "The OleRequestPendingTimeout property isn't supported. It always returns zero. Assigning a non-zero value throws an exception.")
      End Set
   End Property

   <Obsolete("The OleServerBusyMsgText property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception."),
    VB6Annotation(WarningID:=VB6WarningID.App_OleServerBusyMsgText)>
   Public Property OleServerBusyMsgText() As String
      Get
         Return ""
      End Get
      Set(ByVal Value As String)
         If Not String.IsNullOrEmpty(Value) Then VB6Errors.UnsupportedMember(Me, "The OleServerBusyMsgText property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception.")
      End Set
   End Property

   <Obsolete("The OleServerBusyMsgTitle property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception."),
    VB6Annotation(WarningID:=VB6WarningID.App_OleServerBusyMsgTitle)>
   Public Property OleServerBusyMsgTitle() As String
      Get
         Return ""
      End Get
      Set(ByVal Value As String)
         If Not String.IsNullOrEmpty(Value) Then VB6Errors.UnsupportedMember(Me, "The OleServerBusyMsgTitle property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception.")
      End Set
   End Property

   <Obsolete("The OleServerBusyRaiseError property isn't supported. It always returns False. Assigning a True value throws an exception."),
    VB6Annotation(WarningID:=VB6WarningID.App_OleServerBusyRaiseError)>
   Public Property OleServerBusyRaiseError() As Boolean
      Get
         Return False
      End Get
      Set(ByVal Value As Boolean)
         If Value Then VB6Errors.UnsupportedMember(Me, "The OleServerBusyRaiseError property isn't supported. It always returns False. Assigning a True value throws an exception.")
      End Set
   End Property

   <Obsolete("The OleServerBusyTimeout property isn't supported. It always returns zero. Assigning a non-zero value throws an exception."),
    VB6Annotation(WarningID:=VB6WarningID.App_OleServerBusyTimeout)>
   Public Property OleServerBusyTimeout() As Integer
      Get
         Return 0
      End Get
      Set(ByVal Value As Integer)
         If Value <> 0 Then VB6Errors.UnsupportedMember(Me, "The OleServerBusyTimeout property isn't supported. It always returns zero. Assigning a non-zero value throws an exception.")
      End Set
   End Property

#End Region

   ' Private variables
   Private Const MAXCOUNT As Integer = 10000
   ''' <summary>
   ''' Set only on the instance that created the named semaphore in the constructor; Finalize
   ''' releases that instance's slot.
   ''' </summary>
   Private mySemaphore As Semaphore
End Class
