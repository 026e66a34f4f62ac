' not yet implemented
'

Public Class VB6DataMember

    ''' <summary>
    ''' Stored and returned unchanged; no other member of this class reads it.
    ''' </summary>
    Private m_Name As String

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    ''' <summary>
    ''' Both conversions hand the work to VB6Variant's generic helpers, which keeps this type usable
    ''' where VB6 code passes Variants.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DataMember
        Return VB6Variant.ConvertToType(Of VB6DataMember)(var)
    End Operator

    Public Overloads Shared Widening Operator CType(ByVal obj As VB6DataMember) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DataMember)(obj)
    End Operator

End Class
