' Sets the NorviRel 2.4GHz antenna gain from a command of the form 2GG=value. The value is stored
' through clsSysParamUtil.SetIni under the key 2GG.
namespace Codez
Public Class Norvirel2GGCode
    Implements ICode

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "2GG="
        End Get
    End Property
    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return "NorviRel 2.4GHz antenna gain."
        End Get
    End Property
    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "Ex. 2GG=5, sets NorviRel antenna gain for 2.4GHz. Valid values between 0-10"
        End Get
    End Property
    Public Property Cmd As String Implements ICode.Cmd
    Public Function Action() As Boolean Implements ICode.Action
        ' For "2GG=5" the split gives "2GG" and "5", so SetIni("2GG", "5") runs. A second "="
        ' yields three parts, and then nothing is stored.
        Dim s() As String = Cmd.Split("=")
        If s.Count = 2 Then
            lvSysParamUtil.clsSysParamUtil.SetIni(s(0), s(1))
        End If
        Return True
    End Function
    Public Function Trigger() As Boolean Implements ICode.Trigger
        ' Only the first four characters are compared, and at least one more must follow them. So
        ' "2GG=" alone does not trigger, but "2GG=5" does.
        Return (Cmd.Length > 4 AndAlso Cmd.Substring(0, 4) = Code)
    End Function
    Public Function IsExportable() As Boolean Implements ICode.IsExportable
        Return True
    End Function
    Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
        Return False
    End Function
End Class
End Namespace
