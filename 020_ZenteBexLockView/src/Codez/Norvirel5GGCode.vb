' Sets the NorviRel 5GHz antenna gain from a command of the form 5GG=value, written with
' clsSysParamUtil.SetIni under the key 5GG. It mirrors Norvirel2GGCode apart from the prefix.
namespace Codez
Public Class Norvirel5GGCode
    Implements ICode

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "5GG="
        End Get
    End Property
    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return "NorviRel 5GHz antenna gain."
        End Get
    End Property
    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "Ex. 5GG=2, sets NorviRel antenna gain for 5GHz. Valid values between 0-10"
        End Get
    End Property
    Public Property Cmd As String Implements ICode.Cmd
    Public Function Action() As Boolean Implements ICode.Action
        ' Exactly two parts are required: "5GG=2" stores "2", while "5GG=2=3" splits into three
        ' parts and is ignored.
        Dim s() As String = Cmd.Split("=")
        If s.Count = 2 Then
            lvSysParamUtil.clsSysParamUtil.SetIni(s(0), s(1))
        End If
        Return True
    End Function
    Public Function Trigger() As Boolean Implements ICode.Trigger
        ' Only the four-character prefix is compared, and the command must be longer than it, so
        ' "5GG=2" triggers while "5GG=" does not.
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
