''' <summary>
''' Snapshot list of a user control's Controls6, copied once at construction and never updated.
''' </summary>
<VB6Object("VBRUN.ContainedControls", DefaultMember:="Item")>
Public Class VB6ContainedControls
    Inherits List(Of Object)

    Private UserControl As VB6UserControl

    Friend Sub New(ByVal userControl As VB6UserControl)
        Me.UserControl = userControl
        Me.AddRange(userControl.Controls6)
    End Sub

End Class
