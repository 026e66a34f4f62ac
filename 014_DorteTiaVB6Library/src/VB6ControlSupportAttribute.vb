' Defines two attributes that carry metadata and no behaviour. VB6AnnotationAttribute is a bag of
' named properties: flags, a warning ID, parameter information and resource format and offsets. It
' can be placed once on any target, as in VB6Component's
' VB6Annotation(WarningID:=VB6WarningID.Object). VB6ControlSupportAttribute may be applied to a
' class several times, each instance naming one supported System.Type. Values here are only stored
' and returned; none are checked or combined.
Option Strict On

Imports System

   ''' <summary>
   ''' This class is used to annotate custom properties, methods and constructors with their VB6 counterpart.
   ''' </summary>
<AttributeUsage(AttributeTargets.All)> _
Public Class VB6AnnotationAttribute
   Inherits Attribute
   
   Private m_UseClassSuffix As Boolean
   Private m_GlobalClass As Boolean
   Private m_GraphicMethod As Boolean
   Private m_ControlRef As Boolean
   ''' <summary>
   ''' With no named argument, WarningID reports VB6WarningID.None and ScalarParams reports an empty
   ''' string rather than Nothing.
   ''' </summary>
   Private m_WarningID As VB6WarningID = VB6WarningID.None
   Private m_ScalarParams As String = ""
   Private m_GeneratedOverload As Boolean = False
   ''' <summary>
   ''' Stays Nothing unless set, so readers of ParamDefaultValues must allow for a missing array.
   ''' The setter keeps the given array reference itself, not a copy.
   ''' </summary>
   Private m_ParamDefaultValues As Object()
   ''' <summary>
   ''' Parallel to VB6BinaryPropertyAttribute, the resource format defaults to VB6ResFormat.Custom
   ''' and both offsets to -1 until named arguments set them.
   ''' </summary>
   Private m_ResFormat As VB6ResFormat = VB6ResFormat.Custom
   Private m_ResLengthOffset As Integer = -1
   Private m_ResDataOffset As Integer = -1
   
   Public Property UseClassSuffix As Boolean
      Get
         Return m_UseClassSuffix
      End Get
      Set(ByVal value As Boolean)
         m_UseClassSuffix = value
      End Set
   End Property
   Public Property GlobalClass As Boolean
      Get
         Return m_GlobalClass
      End Get
      Set(ByVal value As Boolean)
         m_GlobalClass = value
      End Set
   End Property
   Public Property GraphicMethod As Boolean
      Get
         Return m_GraphicMethod
      End Get
      Set(ByVal value As Boolean)
         m_GraphicMethod = value
      End Set
   End Property
   Public Property ControlRef As Boolean
      Get
         Return m_ControlRef
      End Get
      Set(ByVal value As Boolean)
         m_ControlRef = value
      End Set
   End Property
   Public Property WarningID As VB6WarningID
      Get
         Return m_WarningID
      End Get
      Set(ByVal value As VB6WarningID)
         m_WarningID = value
      End Set
   End Property
   Public Property ScalarParams As String
      Get
         Return m_ScalarParams
      End Get
      Set(ByVal value As String)
         m_ScalarParams = value
      End Set
   End Property
   Public Property GeneratedOverload As Boolean
      Get
         Return m_GeneratedOverload
      End Get
      Set(ByVal value As Boolean)
         m_GeneratedOverload = value
      End Set
   End Property
   Public Property ParamDefaultValues As Object()
      Get
         Return m_ParamDefaultValues
      End Get
      Set(ByVal value As Object())
         m_ParamDefaultValues = value
      End Set
   End Property
   Public Property ResFormat As VB6ResFormat
      Get
         Return m_ResFormat
      End Get
      Set(ByVal value As VB6ResFormat)
         m_ResFormat = value
      End Set
   End Property
   Public Property ResLengthOffset As Integer
      Get
         Return m_ResLengthOffset
      End Get
      Set(ByVal value As Integer)
         m_ResLengthOffset = value
      End Set
   End Property
   Public Property ResDataOffset As Integer
      Get
         Return m_ResDataOffset
      End Get
      Set(ByVal value As Integer)
         m_ResDataOffset = value
      End Set
   End Property
End Class

'*****************************************************************
' VB6ControlSupportAttribute
'
' This class is used to annotate a class with the type of a control it supports.
'
<AttributeUsage(AttributeTargets.Class, AllowMultiple:=True)> _
Public Class VB6ControlSupportAttribute
   Inherits Attribute

   Private ReadOnly m_Type As System.Type

   ''' <summary>
   ''' The type is stored unchecked, so Nothing is accepted. Because AllowMultiple is True, listing
   ''' several types means applying the attribute once per type.
   ''' </summary>
   Public Sub New(ByVal type As System.Type)
      m_Type = type
   End Sub
   Public ReadOnly Property Type As System.Type
      Get
         Return m_Type
      End Get
   End Property
End Class
