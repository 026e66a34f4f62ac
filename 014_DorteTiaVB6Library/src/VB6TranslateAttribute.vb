' Describes how a member maps onto a compatibility-library member: a MemberName, a derived
' MemberNameCS, a warning ID fixed at construction, and several named settings. The one-argument
' constructor builds MemberNameCS from the VB6Helpers type name. The two-argument constructor
' calls it first, then overrides the result through the MemberNameCS setter, which expands
' placeholder tokens.
Option Strict On

'*****************************************************************
' VB6TranslateAttribute
'
' This class is used to annotate properties and methods of compatibility classes
' that translate between VB6 and VB.NET semantics. These annotations are used
' by the VB6Upgrade tool that processes VB.NET code and makes adjustments so
' that the code can be compiled in a VB6-compatibility library.
'
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Struct Or _
      AttributeTargets.Method Or AttributeTargets.Property Or AttributeTargets.Field)> _
Public Class VB6TranslateAttribute
   Inherits Attribute

   Public ConstantValue As Object = Nothing
   Private m_MemberName As String
   Private m_MemberNameCS As String
   Private m_ArgumentOrder As String = ""
   Private m_WarningID As VB6WarningID = VB6WarningID.None
   Private m_SupportsNull As Boolean = False
   Private m_SuppressDefaultMemberConversion As String = ""
   Private m_SuppressTypeConversion As String = ""
   Private m_EnumMappingType As Type = Nothing

   Public Sub New(ByVal memberName As String, Optional ByVal warningID As VB6WarningID = VB6WarningID.None)
      m_MemberName = memberName
      m_WarningID = warningID
      ' For memberName "Mid" this yields "VB6Helpers.Mid", while a result ending in "6", such as
      ' from "Mid6", is passed to DeleteFromEnd with a count of 1. The field is written directly
      ' here, so placeholder tokens are not expanded on this path.
      m_MemberNameCS = GetType(VB6Helpers).Name & "." & memberName
      If m_MemberNameCS.EndsWith("6") Then m_MemberNameCS = DeleteFromEnd(m_MemberNameCS, 1)
   End Sub

   Public Sub New(ByVal memberName As String, ByVal memberNameCS As String, _
         Optional ByVal warningID As VB6WarningID = VB6WarningID.None)
      ' Me.New first builds the default MemberNameCS. The check below treats Nothing like "" under
      ' VB string equality, so both fall back to memberName, and the result goes through the
      ' setter, replacing that default.
      Me.New(memberName, warningID)
      ' empty string ""
      If memberNameCS = "" Then
         memberNameCS = memberName
      End If
      Me.MemberNameCS = memberNameCS
   End Sub

   Public ReadOnly Property MemberName As String
      Get
         Return m_MemberName
      End Get
   End Property
   Public Property MemberNameCS As String
      Get
         Return m_MemberNameCS
      End Get
      Set(ByVal value As String)
         ' Tokens are expanded in the order §h, §s, §p; for example "§h.Left" becomes
         ' "VB6Helpers.Left" and "§p.Main" becomes "VB6Project.Main". A Nothing value makes the
         ' first Replace call throw.
         value = value.Replace("§h", GetType(VB6Helpers).Name)
         value = value.Replace("§s", GetType(VB6Support).Name)
         value = value.Replace("§p", "VB6Project")
         m_MemberNameCS = value
      End Set
   End Property

   Public Property ArgumentOrder As String
      Get
         Return m_ArgumentOrder
      End Get
      Set(ByVal value As String)
         m_ArgumentOrder = value
      End Set
   End Property
   ''' <summary>
   ''' Read-only, so the warning can only be supplied as a constructor argument.
   ''' </summary>
   Public ReadOnly Property WarningID As VB6WarningID
      Get
         Return m_WarningID
      End Get
   End Property
   Public Property SupportsNull As Boolean
      Get
         Return m_SupportsNull
      End Get
      Set(ByVal value As Boolean)
         m_SupportsNull = value
      End Set
   End Property
   Public Property SuppressDefaultMemberConversion As String
      Get
         Return m_SuppressDefaultMemberConversion
      End Get
      Set(ByVal value As String)
         m_SuppressDefaultMemberConversion = value
      End Set
   End Property
   Public Property SuppressTypeConversion As String
      Get
         Return m_SuppressTypeConversion
      End Get
      Set(ByVal value As String)
         m_SuppressTypeConversion = value
      End Set
   End Property
   Public Property EnumMappingType As Type
      Get
         Return m_EnumMappingType
      End Get
      Set(ByVal value As Type)
         m_EnumMappingType = value
      End Set
   End Property
End Class
