' When Trigger finds Cmd equal to Code "SHOWLVSERV", Action sends the "#SHOW" message through
' SendTCPmsg and returns True, while the other members return fixed text or flags.
Imports ZenteBex.LockView.Codez
Imports ZenteBex.VB6Winsock

Namespace Codez
    ''' <summary>
    ''' Asks LockServ to show its monitor, over TCP.
    ''' </summary>
    Public Class LockservMonitorCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "SHOWLVSERV"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return "LockServ Monitor"
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return "Opens LS monitor."
            End Get
        End Property
        ''' <summary>
        ''' Cmd is set from outside before Trigger is checked; a Cmd left as Nothing compares as
        ''' empty text, so Trigger gives False.
        ''' </summary>
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            ' The result of SendTCPmsg is not checked, so Action returns True even if the send
            ' fails.
            SendTCPmsg("#SHOW", "", Nothing, 15)
            Return True
        End Function
        Public Function Trigger() As Boolean Implements ICode.Trigger
            Return (Cmd = Code)
        End Function
        ''' <summary>
        ''' Returns a fixed True for export and for the More Windows list, unlike SmartSnPrefixCode,
        ''' which opts out of both.
        ''' </summary>
        Public Function IsExportable() As Boolean Implements ICode.IsExportable
            Return True
        End Function
        Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
            Return True
        End Function
    End Class
End Namespace
