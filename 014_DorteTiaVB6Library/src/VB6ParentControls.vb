''' <summary>
''' Enumerable, indexable snapshot of the controls under a user control's parent, plus the parent
''' itself, taken once at construction.
''' </summary>
<VB6Object("VBRUN.ParentControls", DefaultMember:="Item")>
Public Class VB6ParentControls
    Implements IEnumerable

    Private Controls As New List(Of Object)
    Private m_ParentControlsType As VBRUN.ParentControlsType = VBRUN.ParentControlsType.vbNoExtender

    Friend Sub New(ByVal userControl As VB6UserControl)
        Dim p As IVB6ComponentContainer = VB6Utils.GetControlParent(userControl)
        Controls.AddRange(p.Controls6)
        ' The parent goes last. A parent holding 3 controls gives a Count of 4, with Item(3) being
        ' the parent.
        Controls.Add(p)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return Controls.Count
        End Get
    End Property
    ''' <summary>
    ''' Zero-based. An index outside 0 to Count - 1 throws ArgumentOutOfRangeException from the
    ''' list.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Object
        Get
            Return Controls.Item(index)
        End Get
    End Property
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Controls.GetEnumerator
    End Function
    Public Property ParentControlsType() As VBRUN.ParentControlsType
        Get
            Return m_ParentControlsType
        End Get
        Set(ByVal value As VBRUN.ParentControlsType)
            m_ParentControlsType = value
        End Set
    End Property

End Class
