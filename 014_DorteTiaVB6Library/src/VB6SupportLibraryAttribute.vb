Option Strict On
'*****************************************************************
' This attribute is used to identify a compatibility library. 
' The VB6Upgrade tool uses this information to figure out which 
' assemblies to consider when upgrading a project to VB.NET.
'
<AttributeUsage(AttributeTargets.Assembly)> _
Public Class VB6SupportLibraryAttribute
   Inherits Attribute

   ''' <summary>
   ''' This is only assigned by the string constructor. An attribute built with the Boolean
   ''' constructor keeps "" here.
   ''' </summary>
   Private ReadOnly m_RootNamespace As String = ""
   Private m_DesignTimeOnly As Boolean
   Private m_Description As String = ""

   Public Sub New(ByVal designTimeOnly As Boolean)
      m_DesignTimeOnly = designTimeOnly
   End Sub
   Public Sub New(ByVal rootNamespace As String)
      ' A Nothing argument is stored as "", so RootNamespace is never Nothing. The string
      ' constructor leaves DesignTimeOnly False.
      m_RootNamespace = If(Not rootNamespace Is Nothing, rootNamespace, "")
   End Sub
   Public ReadOnly Property RootNamespace As String
      Get
         Return m_RootNamespace
      End Get
   End Property
   Public ReadOnly Property DesignTimeOnly As Boolean
      Get
         Return m_DesignTimeOnly
      End Get
   End Property
   Public Property Description As String
      Get
         Return m_Description
      End Get
      Set(ByVal value As String)
         ' Description is normalised through FixNullString on every write, whichever constructor
         ' was used.
         m_Description = FixNullString(value)
      End Set
   End Property
End Class
