' Declares an empty mirror of the IMTxAS interface whose members do nothing at run time: both
' functions return Nothing and RecycleSurrogate has an empty body. The useful content is the
' VB6Translate metadata that each member carries.
Imports DorteTia.VB6Library

'
' Out of COMSVCSLib we only map the MTS interface IMTxAS.
'
Friend Class Mirror_COMSVCSLib

    <VB6Object("COMSVCSLib.IMTxAS")> Public Class IMTxAS
        <VB6Translate("VB6MtsMethods.GetObjectContext", "", VB6WarningID.None)> Public Function [GetObjectContext]( _
        Optional ByVal name As String = "") As Object
            Return Nothing
        End Function

        ''' <summary>
        ''' Obsolete without an error flag makes each call site compile with a warning showing this
        ''' message, on top of the translation metadata.
        ''' </summary>
        <VB6Translate("VB6MtsMethods.RecycleSurrogate", "", VB6WarningID.None), _
        Obsolete("The RecycleSurrogate method isn't supported")> Public Sub RecycleSurrogate(ByVal lReasonCode As Integer)

        End Sub

        <VB6Translate("VB6MtsMethods.SafeRef", "", VB6WarningID.None), _
        Obsolete("The SafeRef method isn't supported. This replacement method simply returns its argument.")> Public Function [SafeRef]( _
        ByVal vRefIn As Object) As Object
            Return Nothing
        End Function
    End Class


End Class
