' Holds upgrade metadata for one class, struct, enum or interface: a required TypeName given to
' the constructor plus optional named settings, mostly strings that default to empty. Only the
' constructor validates input. AlternateName is the one getter that computes anything, falling
' back to TypeName. The attribute can appear at most once per type, since AllowMultiple is left at
' its default.
Option Strict On

Imports System.Reflection

'*****************************************************************
' VB6ObjectAttribute
'
' This class is used to annotate types with meta information. The VB6Upgrade
' Tool uses types annotated in this manner to find out things about classes
' including default member behavior, inheritance and how to map object types
' that are not present in VB.NET to types that are present in VB6.NET.
'
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Struct Or _
                AttributeTargets.Enum Or AttributeTargets.Interface)> _
Public Class VB6ObjectAttribute
   Inherits Attribute

   ''' <summary>
   ''' Empty-string defaults let readers compare or measure these settings without first guarding
   ''' against Nothing, as long as no setter has stored Nothing.
   ''' </summary>
   Private m_TypeName As String = ""
   Private m_InheritedMembers As String = ""
   Private m_IgnoreMembers As String = ""
   Private m_TranslateProperties As String = ""
   Private m_TranslateMembers As String = ""
   Private m_TranslateEvents As String = ""
   ''' <summary>
   ''' These two start as Nothing rather than empty. For AlternateName, Nothing means "fall back to
   ''' TypeName"; DefaultMember stays Nothing when no default member is given.
   ''' </summary>
   Private m_AlternateName As String = Nothing
   Private m_DefaultMember As String = Nothing
   Private m_MappingType As Type = Nothing
   Private m_DependsOnAssemblies As String = ""
   Private m_DependsOnComClasses As String = ""
   Private m_TreatAsEnum As Boolean = False
   Private m_DefaultPropertyValues As String = ""
   Private m_TypeLibraryNamespace As String = ""
   Private m_TypeLibrary As String = ""
   ''' <summary>
   ''' Priority defaults to 0 when not given as a named argument; nothing in this class compares or
   ''' bounds it.
   ''' </summary>
   Private m_Priority As Integer = 0

   '*****************************************************************
   ' Constructor

   Public Sub New(ByVal typeName As String)
      ' Both Nothing and "" are rejected with ArgumentException, so TypeName is never empty and
      ' AlternateName's fallback never yields an empty name.
      If String.IsNullOrEmpty(typeName) Then _
            Throw New ArgumentException("TypeName can't be empty or null")
      m_TypeName = typeName
   End Sub

   '*****************************************************************
   ' Properties

   Public ReadOnly Property TypeName As String
      Get
         Return m_TypeName
      End Get
   End Property
   Public Property InheritedMembers As String
      Get
         Return m_InheritedMembers
      End Get
      Set(ByVal value As String)
         m_InheritedMembers = value
      End Set
   End Property
   Public Property IgnoreMembers As String
      Get
         Return m_IgnoreMembers
      End Get
      Set(ByVal value As String)
         ' Unlike the other string setters, this one passes the value through FixNullString before
         ' storing it.
         m_IgnoreMembers = FixNullString(value)
      End Set
   End Property
   Public Property TranslateProperties As String
      Get
         Return m_TranslateProperties
      End Get
      Set(ByVal value As String)
         m_TranslateProperties = value
      End Set
   End Property
   Public Property TranslateMembers As String
      Get
         Return m_TranslateMembers
      End Get
      Set(ByVal value As String)
         m_TranslateMembers = value
      End Set
   End Property
   Public Property TranslateEvents As String
      Get
         Return m_TranslateEvents
      End Get
      Set(ByVal value As String)
         m_TranslateEvents = value
      End Set
   End Property
   Public Property AlternateName As String
      Get
         ' Only Nothing triggers the fallback, so an AlternateName of "" is kept as empty, and
         ' assigning Nothing restores the fallback. Example: with TypeName "Foo" and no
         ' AlternateName given, the first read stores and returns "Foo".
         If m_AlternateName Is Nothing Then
            m_AlternateName = TypeName
         End If
         Return m_AlternateName
      End Get
      Set(ByVal value As String)
         m_AlternateName = value
      End Set
   End Property
   Public Property DefaultMember As String
      Get
         Return m_DefaultMember
      End Get
      Set(ByVal value As String)
         m_DefaultMember = value
      End Set
   End Property
   Public Property MappingType As Type
      Get
         Return m_MappingType
      End Get
      Set(ByVal value As Type)
         m_MappingType = value
      End Set
   End Property
   Public Property DependsOnAssemblies As String
      Get
         Return m_DependsOnAssemblies
      End Get
      Set(ByVal value As String)
         m_DependsOnAssemblies = value
      End Set
   End Property
   Public Property DependsOnComClasses As String
      Get
         Return m_DependsOnComClasses
      End Get
      Set(ByVal value As String)
         m_DependsOnComClasses = value
      End Set
   End Property
   Public Property TreatAsEnum As Boolean
      Get
         Return m_TreatAsEnum
      End Get
      Set(ByVal value As Boolean)
         m_TreatAsEnum = value
      End Set
   End Property
   Public Property DefaultPropertyValues As String
      Get
         Return m_DefaultPropertyValues
      End Get
      Set(ByVal value As String)
         m_DefaultPropertyValues = value
      End Set
   End Property
   Public Property TypeLibraryNamespace As String
      Get
         Return m_TypeLibraryNamespace
      End Get
      Set(ByVal value As String)
         m_TypeLibraryNamespace = value
      End Set
   End Property
   Public Property TypeLibrary As String
      Get
         Return m_TypeLibrary
      End Get
      Set(ByVal value As String)
         m_TypeLibrary = value
      End Set
   End Property
   Public Property Priority As Integer
      Get
         Return m_Priority
      End Get
      Set(ByVal value As Integer)
         m_Priority = value
      End Set
   End Property
End Class
