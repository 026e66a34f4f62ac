''' <summary>
''' Read-only holder for an async property's type, name and value. The Friend constructor fixes all
''' three, so only this assembly creates instances and no member changes them afterwards. Value is
''' marked as the default member.
''' </summary>
<VB6Object("VBRUN.AsyncProperty_VB5", DefaultMember:="Value")>
Public Class VB6AsyncProperty_VB5

    Private m_AsyncType As VBRUN.AsyncTypeConstants
    Private m_PropertyName As String
    Private m_Value As Object

    Friend Sub New(ByVal asyncType As VBRUN.AsyncTypeConstants, ByVal propertyName As String, ByVal value As Object)
        m_AsyncType = asyncType
        m_PropertyName = propertyName
        m_Value = value
    End Sub

    Public ReadOnly Property AsyncType() As VBRUN.AsyncTypeConstants
        Get
            Return m_AsyncType
        End Get
    End Property

    Public ReadOnly Property PropertyName() As String
        Get
            Return m_PropertyName
        End Get
    End Property
    Public ReadOnly Property Value() As Object
        Get
            Return m_Value
        End Get
    End Property

End Class
