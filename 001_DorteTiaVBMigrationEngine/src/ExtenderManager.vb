Imports DorteTia.VB6Library
Imports System.IO
Imports DorteTia.VB6Library.Collections
Imports System.Windows.Forms
Imports System.Reflection

''' <summary>
''' Keeps a process-wide list of extenders, sorted by descending priority, together with
''' accumulated load errors.
''' </summary>
Public Class ExtenderManager

    ' Member Variables 
    Private Shared m_InstalledExtenders As List(Of ExtenderData)
    Private Shared m_ErrorMessages As String

    Shared ReadOnly Property InstalledExtenders() As List(Of ExtenderData)
        Get
            If m_InstalledExtenders Is Nothing Then Initialize()
            Return m_InstalledExtenders
        End Get
    End Property

    '--- initialization
    Shared Sub Initialize()
        If m_InstalledExtenders IsNot Nothing Then Exit Sub

        ' Only DLLs directly in the executable's folder are scanned.
        Dim dirname As String = Path.GetDirectoryName(Application.ExecutablePath)

        ' The list is assigned before the loop so that the InstalledExtenders calls inside
        ' ParseType see a non-empty reference and do not re-enter Initialize.
        m_InstalledExtenders = New List(Of ExtenderData)
        For Each filename As String In GetDllList(dirname, SearchOption.TopDirectoryOnly)
            'get the assembly corresponding to the extender filename.
            Dim asm As [Assembly] = AssemblyLoader.LoadFile(filename, False, False)
            If asm Is Nothing Then Continue For

            'skip assemblies without the 'VB6SupportLibrary' attribute.
            Dim ssa As VB6SupportLibraryAttribute = Functions.GetCustomAttribute(Of VB6SupportLibraryAttribute)(asm)
            If ssa Is Nothing Then Continue For

            'consider only assemblies whose attribute specifies 'DesignTimeOnly=True'.
            If Not ssa.DesignTimeOnly Then Continue For

            'parse the public types of the assembly and register the extenders they define.
            For Each type As Type In Functions.GetAssemblyTypes(asm)
                ParseType(type)
            Next
        Next filename

        'sort list by priority
        InstalledExtenders.Sort()
    End Sub

    ''' <summary>
    ''' Types without VBMigrationExtenderAttribute are ignored silently. Interface or
    ''' constructor problems are recorded in ErrorMessages and the type is skipped.
    ''' </summary>
    Friend Shared Sub ParseType(ByVal type As Type)
        Dim ename As String
        Dim eattr As VBMigrationExtenderAttribute = Functions.GetCustomAttribute(Of VBMigrationExtenderAttribute)(type)
        If eattr Is Nothing Then Exit Sub

        Dim edata As ExtenderData
        With eattr
            ename = .Name
        End With

        'make sure this type implements the proper interface.
        If Not GetType(IVBMigrationExtender).IsAssignableFrom(type) Then
            AddMessage("Unable to load the §0 extender: type §1 doesn't implement interface §2.", ename, type.FullName, GetType(IVBMigrationExtender).Name)
            Exit Sub
        End If

        'build extender data for the given descriptor.
        Dim extender As IVBMigrationExtender = Nothing
        'try getting an instance of the extender type and append it to the collection.
        Try
            extender = DirectCast(Activator.CreateInstance(type, New Object() {}), IVBMigrationExtender)
        Catch ex As Exception
            AddMessage("Unable to create an instance of the §0 extender: constructor of type §1 threw a §2.", ename, type.FullName, ex.GetType.Name)
            Exit Sub
        End Try

        'append to list of installed extenders
        With eattr
            edata = New ExtenderData(extender, .Name, .Description, .Priority, .Enabled)
            InstalledExtenders.Add(edata)
        End With
        ' Sorting after each addition keeps the list ordered even when ParseType is called
        ' outside Initialize.
        InstalledExtenders.Sort()

        'attempt initializing the extender.
        Try
            ' Connect runs after the extender has been added, so an extender whose Connect
            ' fails stays in the list and is still notified.
            extender.Connect(edata)
        Catch ex As Exception
            AddMessage("Error while initializing extender §0.", ename)
        End Try
    End Sub

    Shared ReadOnly Property ErrorMessages() As String
        Get
            Return m_ErrorMessages
        End Get
    End Property

    Private Shared Sub AddMessage(ByVal format As String, ByVal ParamArray args() As Object)
        ' ErrorMessages stays Nothing until the first message. Each message ends with CRLF.
        m_ErrorMessages &= OutputCode.FormatString(format, args) & vbCrLf
    End Sub

    '--- notifies the occurrence of an event to all available extenders.
    Friend Shared Function Notify(ByVal type As OperationType, _
                            Optional ByVal solution As VBSolution = Nothing, Optional ByVal project As VBProject = Nothing, _
                            Optional ByVal projectItem As VBProjectItem = Nothing, Optional ByVal symbol As VBSymbol = Nothing, _
                            Optional ByVal statement As VBStatement = Nothing, Optional ByVal code As String = Nothing) As Boolean

        Dim info As New OperationInfo(type, solution, project, projectItem, symbol, statement, code)
        Return Notify(info)
    End Function

    '--- notifies the occurrence of an event to all available extenders.
    Friend Shared Function Notify(ByVal info As OperationInfo) As Boolean
        ' Enabled extenders are called in priority order and all share one OperationInfo.
        ' Cancel does not stop the loop, so later extenders are still notified. An exception
        ' thrown by an extender is not caught here.
        For Each dat As ExtenderData In InstalledExtenders
            If dat.Enabled Then dat.Extender.Notify(dat, info)
        Next

        'return status to the caller.
        Return Not info.Cancel
    End Function

End Class
