' Records, on a property, which VB6BinaryFormat its value uses in a binary resource, along with
' two optional offsets. All three are fixed by the constructor and exposed read-only.
Option Strict On

'*****************************************************************
' VB6BinaryPropertyAttribute
'
' This class defines an attribute to assign to properties loaded from a binary
' resource.
<AttributeUsage(AttributeTargets.Property)> _
Public Class VB6BinaryPropertyAttribute
   Inherits Attribute

   Private m_BinaryFormat As VB6BinaryFormat = VB6BinaryFormat.None
   Private m_DataOffset As Integer = -1
   Private m_LengthOffset As Integer = -1


   ''' <summary>
   ''' An omitted offset keeps -1, the same value the field initializers set, so it reads back as
   ''' -1. Note that the length offset comes before the data offset in the argument list.
   ''' </summary>
   Public Sub New(ByVal binaryFormat As VB6BinaryFormat, _
          Optional ByVal lengthOffset As Integer = -1, Optional ByVal dataOffset As Integer = -1)
      m_BinaryFormat = binaryFormat
      m_LengthOffset = lengthOffset
      m_DataOffset = dataOffset
   End Sub
   Public ReadOnly Property BinaryFormat As VB6BinaryFormat
      Get
         Return m_BinaryFormat
      End Get
   End Property
   Public ReadOnly Property DataOffset As Integer
      Get
         Return m_DataOffset
      End Get
   End Property
   Public ReadOnly Property LengthOffset As Integer
      Get
         Return m_LengthOffset
      End Get
   End Property
End Class
