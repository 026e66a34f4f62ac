' Defines the context passed for a migration operation and the attribute that marks extender
' classes. OperationInfo bundles the operation type, the solution, an optional project, project
' item, symbol, statement and code text, plus a Cancel flag. Its context setters are Friend, so
' code outside this assembly can change only Code and Cancel. VBMigrationExtenderAttribute records
' a name, a description, an enabled flag and a priority for a class.
Imports DorteTia.VBLibrary

Public Structure OperationInfo
  Private m_Operation As OperationType
  Private m_Solution As VBSolution
  Private m_Project As VBProject
  Private m_ProjectItem As VBProjectItem
  Private m_Symbol As VBSymbol
  Private m_Statement As VBStatement
  Private m_Code As String
  Private m_Cancel As Boolean

  ''' <summary>
  ''' Only this assembly can build one; unspecified parts stay Nothing and Cancel starts False.
  ''' Because this is a structure, changing Code or Cancel on a copy does not reach the original.
  ''' </summary>
  Friend Sub New(ByVal operation As OperationType, ByVal solution As VBSolution, Optional ByVal project As VBProject = Nothing, _
          Optional ByVal projectItem As VBProjectItem = Nothing, Optional ByVal symbol As VBSymbol = Nothing, _
          Optional ByVal statement As VBStatement = Nothing, Optional ByVal code As String = Nothing)
    Me.Operation = operation
    Me.Solution = solution
    Me.Project = project
    Me.ProjectItem = projectItem
    Me.Symbol = symbol
    Me.Statement = statement
    Me.Code = code
  End Sub

  Public Property Operation() As OperationType
    Get
      Return m_Operation
    End Get
    Friend Set(ByVal value As OperationType)
      m_Operation = value
    End Set
  End Property

  Public Property Solution() As VBSolution
    Get
      Return m_Solution
    End Get
    Friend Set(ByVal value As VBSolution)
      m_Solution = value
    End Set
  End Property

  Public Property Project() As VBProject
    Get
      Return m_Project
    End Get
    Friend Set(ByVal value As VBProject)
      m_Project = value
    End Set
  End Property

  Public Property ProjectItem() As VBProjectItem
    Get
      Return m_ProjectItem
    End Get
    Friend Set(ByVal value As VBProjectItem)
      m_ProjectItem = value
    End Set
  End Property

  Public Property Symbol() As VBSymbol
    Get
      Return m_Symbol
    End Get
    Friend Set(ByVal value As VBSymbol)
      m_Symbol = value
    End Set
  End Property

  Public Property Statement() As VBStatement
    Get
      Return m_Statement
    End Get
    Friend Set(ByVal value As VBStatement)
      m_Statement = value
    End Set
  End Property

  ''' <summary>
  ''' Has a public setter, unlike the context properties, so a receiver can replace the code text.
  ''' </summary>
  Public Property Code() As String
    Get
      Return m_Code
    End Get
    Set(ByVal value As String)
      m_Code = value
    End Set
  End Property

  Public Property Cancel() As Boolean
    Get
      Return m_Cancel
    End Get
    Set(ByVal value As Boolean)
      m_Cancel = value
    End Set
  End Property
End Structure

''' <summary>
''' Applies to classes only, and at most once per class because AllowMultiple keeps its default.
''' </summary>
<AttributeUsage(AttributeTargets.Class)> _
Public Class VBMigrationExtenderAttribute
  Inherits Attribute

  ''' <summary>
  ''' The two-argument form marks the extender as enabled.
  ''' </summary>
  Sub New(ByVal name As String, ByVal description As String)
    Me.New(name, description, True)
  End Sub

  Sub New(ByVal name As String, ByVal description As String, ByVal enabled As Boolean)
    m_Name = name
    m_Description = description
    m_Enabled = enabled
  End Sub

  Private ReadOnly m_Name As String
  Public ReadOnly Property Name() As String
    Get
      Return m_Name
    End Get
  End Property

  Private ReadOnly m_Description As String
  Public ReadOnly Property Description() As String
    Get
      Return m_Description
    End Get
  End Property

  Private ReadOnly m_Enabled As Boolean
  Public ReadOnly Property Enabled() As Boolean
    Get
      Return m_Enabled
    End Get
  End Property

  ''' <summary>
  ''' Defaults to 5. No constructor takes it, so an attribute usage sets it as a named argument, for
  ''' example Priority:=3.
  ''' </summary>
  Private m_Priority As Integer = 5
  Public Property Priority() As Integer
    Get
      Return m_Priority
    End Get
    Set(ByVal value As Integer)
      m_Priority = value
    End Set
  End Property

End Class
