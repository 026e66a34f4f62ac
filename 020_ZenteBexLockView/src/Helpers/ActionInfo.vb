' Pairs a DevExpress button with a caption and the delegate to run for it; the constructor only
' stores the three values.
Imports System.Windows.Forms
Imports DevExpress.XtraEditors

Namespace Helpers
    Public Class ActionInfo
        Property Button As BaseButton
        Property LabelText As String
        Property [Action] As Action

        Public Sub New(button As BaseButton, labelText As String, action As Action)
            Me.Button = button
            Me.LabelText = labelText
            Me.Action = action
        End Sub
    End Class
End Namespace
