''' <summary>
''' Packs a page class and a type index into one Integer: the bits under &amp;HFF0000 give the class
''' and all other bits the index, so &amp;H020003 is class &amp;H020000 with index 3. If those bits
''' are zero, the whole value is the class and the index is 0. The two-part constructor just adds
''' its arguments, and widening conversions swap freely with Integer.
''' </summary>
Structure pageType
    Public val As Integer
    Public ReadOnly Property pageClass As pageTypes
        Get
            If (val And &HFF0000) = 0 Then
                Return CType(val, pageTypes)
            Else
                Return CType(val And &HFF0000, pageTypes)
            End If
        End Get
    End Property


    Public ReadOnly Property typeIndex As Integer
        Get
            If (val And &HFF0000) = 0 Then
                Return 0
            Else
                Return val And Not &HFF0000
            End If
        End Get
    End Property

    Public Sub New(ByVal pageClass As Integer, ByVal typeIndex As Integer)
        Me.val = pageClass + typeIndex
    End Sub

    Public Sub New(ByVal value As Integer)
        Me.val = value
    End Sub
    Public Shared Widening Operator CType(ByVal value As Integer) As pageType
        Return New pageType(value)
    End Operator

    Public Shared Widening Operator CType(ByVal value As pageType) As Integer
        Return value.val
    End Operator
End Structure
