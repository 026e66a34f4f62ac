''' <summary>
''' Contains information about an event.
''' </summary>
<VB6Object("VBRUN.EventInfo", DefaultMember:="Name")>
Public Class VB6EventInfo

    ''' <summary>
    ''' The name is fixed by the constructor. The parameter collection exists from creation and is
    ''' filled before ObjectEvent is raised.
    ''' </summary>
    Private m_Name As String, m_EventParameters As New VB6EventParameters

    Friend Sub New(name As String)
        Me.m_Name = name
    End Sub

    ''' <summary>
    ''' Returns the name of the event.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    ''' <summary>
    ''' Returns the collection of the event parameters.
    ''' </summary>
    Public ReadOnly Property EventParameters() As VB6EventParameters
        Get
            Return m_EventParameters
        End Get
    End Property

End Class
