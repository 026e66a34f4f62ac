'--- classe contenitore di un estensore del motore di migrazione
Public Class ExtenderData
    Implements IComparable(Of ExtenderData)

    Private m_Extender As IVBMigrationExtender
    Private m_Name, m_Description As String
    Private m_Priority As Integer
    Private m_Enabled As Boolean

    ''' <summary>
    ''' Values are stored exactly as passed, with no null or range checks, so a null extender or
    ''' name is kept as is.
    ''' </summary>
    Public Sub New(ByVal extender As IVBMigrationExtender, ByVal name As String, ByVal description As String, ByVal priority As Integer, ByVal enabled As Boolean)
        m_Extender = extender
        m_Name = name
        m_Description = description
        m_Priority = priority
        m_Enabled = enabled
    End Sub

    ''' <summary>
    ''' Friend, so code outside this assembly sees only the descriptive values, not the extender
    ''' instance itself.
    ''' </summary>
    Friend ReadOnly Property Extender() As IVBMigrationExtender
        Get
            Return m_Extender
        End Get
    End Property

    ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    ReadOnly Property Description() As String
        Get
            Return m_Description
        End Get
    End Property

    ReadOnly Property Priority() As Integer
        Get
            Return m_Priority
        End Get
    End Property

    ''' <summary>
    ''' Enabled is the only setter, so it is the one value that can change after construction; the
    ''' other four fields are fixed by the constructor.
    ''' </summary>
    Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            m_Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Negating the ascending result puts higher values first: with priorities 10 and 5,
    ''' 10.CompareTo(5) is 1 and becomes -1, so the priority-10 entry sorts ahead.
    ''' </summary>
    Function CompareTo(ByVal other As ExtenderData) As Integer Implements System.IComparable(Of ExtenderData).CompareTo
        'NOTA: gli ExtenderData vengono ordinati in senso decrescente di priorità
        Return -Priority.CompareTo(other.Priority)
    End Function
End Class
