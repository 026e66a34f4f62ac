Option Strict On
Option Explicit On
Imports System.IO.Path
Imports System.Reflection
Imports Functions = DorteTia.VB6Library.Functions

Public Class AssemblyLoader

  Public Shared NoLocks As Boolean = DebugHelpers.AssemblyNoLock    ' true: load dll's into memory
  ''' <summary>
  ''' One map is shared by all threads; access to it is synchronized on the map itself.
  ''' </summary>
  Private Shared m_AssemblyInfos As New Dictionary(Of Assembly, String)

  Public Shared Function LoadFile(fileName As String, Optional throwIfError As Boolean = False, Optional useLoadFrom As Boolean = False) As Assembly

    Dim asm As Assembly = Nothing
    Try
      If NoLocks Then
        ' required for develop scenario
        asm = LoadAssemblyFile(fileName)
      ElseIf useLoadFrom AndAlso DebugHelpers.UseLoadFrom() Then
        ' unfortunately loading from different locations does not work correctly so developers
        ' should only temporarily enable this.
        asm = Assembly.LoadFrom(fileName)
      Else
        asm = Assembly.LoadFile(fileName)
      End If
      ' Skipped when loading throws; without throwIfError the caller then gets Nothing.
      SetLocation(asm, fileName)
    Catch ex As Exception
      If throwIfError Then Throw
    End Try
    Return asm

  End Function
  Public Shared Function LoadFrom(fileName As String, Optional throwIfError As Boolean = False) As Assembly

    ' does the job of loading the library with dependencies 
    ' pre-loading the dependencies does not help
    Dim asm As Assembly = Nothing
    Try
      If NoLocks Then
        ' required for develop scenario
        asm = LoadAssemblyFile(fileName)
      Else
        asm = Assembly.LoadFrom(fileName)
      End If
      SetLocation(asm, fileName)
    Catch ex As Exception
      DebugHelpers.Trace(2, "Exception while loading assembly '{0}': {1}", fileName, ex.Message)
      If throwIfError Then Throw
    End Try
    Return asm

  End Function
  Public Shared Function Load(asmName As AssemblyName, Optional throwIfError As Boolean = False) As Assembly

    Dim asm As Assembly
    Try
      asm = Assembly.Load(asmName)
    Catch ex As Exception
      ' result is nothing!
      If throwIfError Then Throw
      asm = Nothing
    End Try
    Return asm

  End Function
  Public Shared Function Load(fullName As String, Optional throwIfError As Boolean = False) As Assembly

    Dim asm As Assembly
    Try
      asm = Assembly.Load(fullName)
    Catch ex As Exception
      ' result is nothing!
      If throwIfError Then Throw
      asm = Nothing
    End Try
    Return asm

  End Function
  Public Shared Function Load(bytes() As Byte, Optional throwIfError As Boolean = False) As Assembly

    Dim asm As Assembly
    Try
      asm = Assembly.Load(bytes)
    Catch ex As Exception
      ' result is nothing!
      If throwIfError Then Throw
      asm = Nothing
    End Try
    Return asm

  End Function
  ''' <summary>
  ''' loda the assemble into memory (bytes) to avoid file locks
  ''' </summary>
  ''' <returns>the loaded assembly</returns>
  Public Shared Function LoadAsBytes(fileName As String) As Assembly

    Dim asm As Assembly
    Try
      If Not IO.File.Exists(fileName) Then
        Return Nothing
      Else
        ' does the job of loading the library with dependencies (faster)
        ' pre-loading the dependencies does not help
        Dim bytes() As Byte = IO.File.ReadAllBytes(fileName)
        asm = Assembly.Load(bytes)
        SetLocation(asm, fileName)
        Return asm
      End If
    Catch
      Return Nothing
    End Try

  End Function
  Public Shared Function LoadFromManifestResources(resAsm As Assembly, resName As String) As Assembly

    Using stream = New IO.BinaryReader(resAsm.GetManifestResourceStream(resName))
      ' CInt overflows for resources over Int32.MaxValue bytes.
      Dim bytes(CInt(stream.BaseStream.Length) - 1) As Byte
      stream.Read(bytes, 0, bytes.Length)
      Return Assembly.Load(bytes)
    End Using

  End Function
  Public Shared Function IsValidAssembly(fileName As String) As Boolean

    ' The check really loads the assembly into the domain and records its path; it stays loaded.
    Return Not (LoadAsBytes(fileName) Is Nothing)

  End Function
  Private Shared ReadOnly Property AssemblyInfos As Dictionary(Of Assembly, String)
    Get
      Return m_AssemblyInfos
    End Get
  End Property
  Private Shared Function LoadAssemblyFile(fileName As String) As Assembly

    ' load the assembly file as array of bytes, so it can be unlocked
    Dim asm As Assembly
    ' Loading the same bytes twice yields two distinct assemblies, so a path already recorded
    ' returns its earlier assembly instead.
    SyncLock AssemblyInfos
      For Each kv In AssemblyInfos
        If Functions.EqualStrings(kv.Value, fileName) Then Return kv.Key
      Next
    End SyncLock
    Dim bytes() As Byte
    bytes = IO.File.ReadAllBytes(fileName)
    ' A byte-loaded assembly leaves the file unlocked but has an empty Location, so callers must
    ' record the path with SetLocation.
    asm = Assembly.Load(bytes)
    Return asm

  End Function
  Public Shared Sub SetLocation(asm As Assembly, fileName As String)

    SyncLock AssemblyInfos
      If Not AssemblyInfos.ContainsKey(asm) Then
        AssemblyInfos.Add(asm, fileName)
      ElseIf Not Functions.EqualStrings(AssemblyInfos(asm), fileName) Then
        ' The first recorded path is kept; a different path for the same assembly only triggers a
        ' conditional debug stop.
        If VB6SpecialMethods.ConditionalBreak(1) Then Stop
      End If
    End SyncLock

  End Sub
  Public Shared Function GetLocation(asm As Assembly) As String

    Dim fileName As String = Nothing
    SyncLock AssemblyInfos
      If AssemblyInfos.TryGetValue(asm, fileName) Then Return fileName
    End SyncLock
    ' Fallback for assemblies never recorded, such as those from Load or
    ' LoadFromManifestResources.
    Return asm.Location

  End Function

End Class
