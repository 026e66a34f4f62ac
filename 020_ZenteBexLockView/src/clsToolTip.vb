''' <summary>
''' Owner-drawn tooltip that paints every tip in 8.25-point Lucida Console on a white background,
''' using the tooltip's ForeColor. The constructor turns on owner drawing, hooks the Draw event and
''' can register an optional control with empty text.
''' </summary>
Friend Class clsToolTip
    Inherits ToolTip

    Public Sub New(Optional ByVal ctrl As Control = Nothing)
        MyBase.New()
        MyBase.OwnerDraw = True
        If Not ctrl Is Nothing Then MyBase.SetToolTip(ctrl, "")
        AddHandler Draw, AddressOf OnDraw ' Handle the Draw event
    End Sub

    Private Sub OnDraw(ByVal sender As Object, ByVal e As DrawToolTipEventArgs)

        Dim TTFont As New Font("Lucida Console", 8.25, FontStyle.Regular)
        Dim myTT As New DrawToolTipEventArgs(e.Graphics, e.AssociatedWindow, e.AssociatedControl, e.Bounds, e.ToolTipText, Color.White, Me.ForeColor, TTFont)

        myTT.DrawBackground()
        myTT.DrawBorder()
        myTT.DrawText(TextFormatFlags.Default)
        TTFont.Dispose()

    End Sub

End Class
