' Prompts for the SmartSN delay in seconds and stores it in the registry as SSNDELAY through
' clsSysParamUtil, which is used here under the alias objSysParamUtil. Non-numeric or empty input
' stores nothing.
Imports ZenteBex.LockView.Helpers
Imports objSysParamUtil = ZenteBex.lvSysParamUtil.clsSysParamUtil

Namespace Codez
    Public Class SmartSnConfrimDelayCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "SETSSNDELAY"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return "SmartSN Delay"
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return "METRO and e150 locks don't report new SN immediately after ZPREP Complete, so to prevent problems we introduce a short pause."
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            Dim s As String

            s = FormHelper.ModalInput("Enter the delay, in seconds (4-30):", "")
            If IsNumeric(s) Then
                ' Out-of-range values are replaced by 6, not clamped: "2" and "45" both store "6",
                ' while "10" is stored as typed.
                If Val(s) < 4 Or Val(s) > 30 Then s = "6"
                ' This writes to the registry, unlike the INI or database settings that the
                ' NorviRel and More Windows codes use.
                objSysParamUtil.SetRegistry("SSNDELAY", s)
            End If

            Return True
        End Function
        Public Function Trigger() As Boolean Implements ICode.Trigger
            Return (Cmd = Code)
        End Function
        Public Function IsExportable() As Boolean Implements ICode.IsExportable
            ' Unlike every other code here, this one returns False.
            Return False
        End Function
        Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
            Return False
        End Function
    End Class
End Namespace
