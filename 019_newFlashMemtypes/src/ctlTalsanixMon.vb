' Gives StatInfo value equality based on its status string. StatReporter stores a StatInfo and
' raises changed with the old and new values only when the assigned value is not equal to the
' current one.
Partial Public Class ctlTalsanixMon

    Public NotInheritable Class StatInfo
        Implements IEquatable(Of StatInfo)
        Private status As String

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other As StatInfo = TryCast(obj, StatInfo)
            If other Is Nothing Then
                Return False
            Else
                Return other.status = status
            End If
        End Function

        Public Function Equals1(other As StatInfo) As Boolean Implements IEquatable(Of StatInfo).Equals
            Return Me.status = other.status
        End Function
        Public Shared Operator =(one As StatInfo, other As StatInfo) As Boolean
            ' Object.Equals handles Nothing before calling the override, so Nothing = Nothing is
            ' True and Nothing = x is False.
            Return Object.Equals(one, other)
        End Operator
        Public Shared Operator <>(one As StatInfo, other As StatInfo) As Boolean
            Return Not (one = other)
        End Operator
    End Class
    Public Class statEventArgs
        Public oldStat As StatInfo
        Public newStat As StatInfo
    End Class
    Public Class StatReporter
        Public Event changed(ByVal sender As Object, ByVal e As statEventArgs)

        Private _stat As StatInfo
        Public Property stat As StatInfo
            Get
                Return _stat
            End Get
            Set(value As StatInfo)
                ' Setting the same status twice raises nothing. The first non-Nothing assignment
                ' raises with oldStat Nothing.
                If Not Object.Equals(_stat, value) Then
                    Dim e As New statEventArgs()
                    e.oldStat = _stat
                    e.newStat = value
                    ' The field is updated before raising, so handlers that read stat see the new
                    ' value.
                    _stat = value
                    RaiseEvent changed(Me, e)
                End If
            End Set
        End Property

    End Class

End Class
