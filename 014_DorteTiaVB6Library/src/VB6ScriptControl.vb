' Wraps a single MSScriptControl.ScriptControl COM object, created in the constructor, so it can
' be used as a component of this library. Every property and method forwards straight to that
' object with no extra checks or state. The object's Error and Timeout events are passed on
' through VB6EventDispatcher under their original names. The class attribute pairs those names
' with ErrorEvent6 and TimeoutEvent6, and conversion operators move the component to and from
' VB6Variant.
Imports DorteTia.VB6Library.Events

''' <summary>
''' The TranslateEvents names must stay in step with the strings passed to VB6EventDispatcher.Raise
''' in the event handlers below; renaming one side alone breaks the pairing.
''' </summary>
<VB6Object("MSScriptControlCtl.ScriptControl", AlternateName:="MSScriptControl.ScriptControl.1", _
TranslateEvents:="Error=ErrorEvent6,Timeout=TimeoutEvent6", _
DefaultPropertyValues:="Language=VBScript", DependsOnAssemblies:="MSScriptControl.dll", _
TypeLibrary:="MSScriptControl", TypeLibraryNamespace:="MSScriptControl", _
IgnoreMembers:="Left|Top", DefaultMember:="_AboutBox")> _
<System.ComponentModel.DefaultEvent("ErrorEvent6")> _
<System.ComponentModel.ToolboxItem(True)> _
Public Class VB6ScriptControl
  Inherits VB6Component

#Region " Wrapped object "

  ''' <summary>
  ''' WithEvents is what lets the Handles clauses below bind to this object's events. Every member
  ''' dereferences this field, so it has to be assigned before any of them are used.
  ''' </summary>
  Private WithEvents Control As MSScriptControl.ScriptControl

#End Region

#Region " Public properties "

  Public Sub New()
    ' The base constructor runs first, and only then is the COM instance created, so nothing the
    ' base class does can reach Control.
    MyBase.New()
    ' add new object
    Control = New MSScriptControl.ScriptControlClass()
  End Sub

  <System.ComponentModel.DefaultValue(True)> _
  Public Property AllowUI() As Boolean
    Get
      Return Control.AllowUI
    End Get
    Set(ByVal value As Boolean)
      Control.AllowUI = value
    End Set
  End Property

  Public Property Language() As String
    Get
      Return Control.Language
    End Get
    Set(ByVal value As String)
      Control.Language = value
    End Set
  End Property

  ''' <summary>
  ''' The DefaultValue attributes only tell the designer when a value needs no serializing; the
  ''' value actually in effect is whatever the COM object holds.
  ''' </summary>
  <System.ComponentModel.DefaultValue(10000)> _
  Public Property Timeout() As Integer
    Get
      Return Control.Timeout
    End Get
    Set(ByVal value As Integer)
      Control.Timeout = value
    End Set
  End Property

  <System.ComponentModel.DefaultValue(False)> _
  Public Property UseSafeSubset() As Boolean
    Get
      Return Control.UseSafeSubset
    End Get
    Set(ByVal value As Boolean)
      Control.UseSafeSubset = value
    End Set
  End Property

  ''' <summary>
  ''' Runtime-only objects like this one are hidden from the property grid and are never written
  ''' into designer code.
  ''' </summary>
  <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden), _
  System.ComponentModel.Browsable(False)> Public ReadOnly Property CodeObject() As Object
    Get
      Return Control.CodeObject
    End Get
  End Property

  <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden), _
  System.ComponentModel.Browsable(False)> Public Property SitehWnd() As Integer
    Get
      Return Control.SitehWnd
    End Get
    Set(ByVal value As Integer)
      Control.SitehWnd = value
    End Set
  End Property

  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility( _
  System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property State() As MSScriptControl.ScriptControlStates
    Get
      Return Control.State
    End Get
    Set(ByVal value As MSScriptControl.ScriptControlStates)
      Control.State = value
    End Set
  End Property

  <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden), _
  System.ComponentModel.Browsable(False)> Public ReadOnly Property [Error]() As MSScriptControl.[Error]
    Get
      Return Control.Error
    End Get
  End Property

  <System.ComponentModel.Browsable(False)> _
<System.ComponentModel.DesignerSerializationVisibility( _
  System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public ReadOnly Property Modules() As MSScriptControl.Modules
    Get
      Return Control.Modules
    End Get
  End Property

  <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden), _
  System.ComponentModel.Browsable(False)> Public ReadOnly Property Procedures() As MSScriptControl.Procedures
    Get
      Return Control.Procedures
    End Get
  End Property

#End Region

#Region " Public methods "

  Public Sub _AboutBox()
    Control._AboutBox()
  End Sub

  Public Sub AddCode(ByVal code As String)
    Control.AddCode(code)
  End Sub

  Public Sub AddObject(ByVal name As String, ByVal obj As Object, Optional ByVal AddMembers As Boolean = False)
    Control.AddObject(name, obj, AddMembers)
  End Sub

  Public Function Eval(ByVal Expression As String) As Object
    Return Control.Eval(Expression)
  End Function

  Public Sub ExecuteStatement(ByVal Statement As String)
    Control.ExecuteStatement(Statement)
  End Sub

  Public Sub Reset()
    Control.Reset()
  End Sub

  Public Function Run(ByVal procedureName As String, ByVal ParamArray parameters() As Object) As Object
    ' The ParamArray reaches Control.Run as one array, so Run("Add", 1, 2) hands over {1, 2}, and
    ' a call with no extra arguments hands over an empty array.
    Return Control.Run(procedureName, parameters)
  End Function

#End Region

#Region " Events "

  ''' <summary>
  ''' Nothing in this class uses RaiseEvent; the Error handler below reaches subscribers through the
  ''' dispatcher under the name "Error".
  ''' </summary>
  Public Event ErrorEvent6 As VB6EventHandler

  Private Sub Control_Error() Handles Control.Error
    VB6EventDispatcher.Raise(Me, "Error")
  End Sub

  ''' <summary>
  ''' Reached the same way as ErrorEvent6, under the name "Timeout".
  ''' </summary>
  Public Event TimeoutEvent6 As VB6EventHandler

  Private Sub Control_Timeout() Handles Control.Timeout
    VB6EventDispatcher.Raise(Me, "Timeout")
  End Sub

#End Region

#Region " Conversion "

  Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ScriptControl
    ' Widening lets a VB6Variant be assigned to this type with no explicit cast; the generic
    ' helper does the actual conversion.
    Return VB6Variant.ConvertToType(Of VB6ScriptControl)(var)
  End Operator

  Public Shared Widening Operator CType(ByVal obj As VB6ScriptControl) As VB6Variant
    ' This is the reverse of the operator above, and it lets the component be stored wherever a
    ' VB6Variant is expected.
    Return VB6Variant.ConvertFromType(Of VB6ScriptControl)(obj)
  End Operator

#End Region

End Class
