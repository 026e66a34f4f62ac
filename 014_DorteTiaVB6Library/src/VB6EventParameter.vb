''' <summary>
''' Represents an event parameter.
''' </summary>
<VB6Object("VBRUN.EventParameter", DefaultMember:="Value")>
Public Class VB6EventParameter

    Private m_Name As String, m_Value As Object

    Friend Sub New(name As String, value As Object)
        m_Name = name : m_Value = value
    End Sub

    ''' <summary>
    ''' Returns the name of the parameter.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    ''' <summary>
    ''' Returns/sets the value of the parameter.
    ''' For a ByRef parameter the changes are
    ''' reflected.
    ''' </summary>
    Property Value() As Object
        Get
            Return m_Value
        End Get
        Set(value As Object)
            ' A new value reaches the event source only because RaiseTheEvent copies every Value
            ' back after all ObjectEvent handlers have run.
            m_Value = value
        End Set
    End Property

End Class
