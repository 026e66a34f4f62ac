''' <summary>
''' Stores the construct string given to the constructor and returns it read-only through
''' ConstructString, which is marked obsolete with a warning annotation.
''' </summary>
Public Class VB6ObjectConstruct

    Private m_ConstructString As String

    Public Sub New(ByVal constructString As String)
        Me.m_ConstructString = constructString
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.ObjectConstruct_ConstructString), Obsolete("You can access the COM+ construct string directly from the argument passed to the Construct method.")>
    Public ReadOnly Property ConstructString() As String
        Get
            Return Me.m_ConstructString
        End Get
    End Property

End Class
