' Holds the fields, fixed codes and control arrays behind the module settings form, and checks the
' subnet mask typed into the four txtSubIP boxes. ValidateSubnet reads those boxes in order from 1
' to 4 and stops at the first rule that is broken. A broken rule raises an exception carrying the
' message for the user, which is caught, shown and turned into a False result. The last byte found
' between 1 and 254 is then passed to ValidMidVal, which has the final say.
Imports DorteTia.VB6Library
Imports DorteTia.VBPowerPack
Imports EvveRex
Imports ZenteBex.LockView.Helpers


<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmNetwModuleConfig : Inherits VB6Form
    Public EapText As String
    Private _abort As Boolean
    Private _clientCa2 As String
    Private _frmNetwBusy As Boolean
    Private _rp As NorviRel
    Public Const CertCca As String = "CCA"
    Public Const CertCpk As String = "CPK"
    Public Const CertPac As String = "PAC"
    Public Const CertRca As String = "RCA"
    Private Const CaptionAbort As String = "ABORT FW UPGRADE"
    Private Const CaptionDefault As String = "Show Module Firmware"
    Private Const DisplayingEditedSettings As String = "Displaying: Edited Settings"
    Private Const RpError As String = "I/ERROR"
    Private Const RpNone As String = "None"
    Private Const SaveFailed As String = "ERROR- Save Failed"
    Private Const CoPsk As String = "WLPP"
    Private Const CoWepKey As String = "WLK1"
    Private Const CoWepType As String = "WLWM"
    Private Const CoWpaType As String = "WSEC"
    Public txtWEPKey As VB6ControlArray(Of VB6TextBox)
    Public optSecuritytype As VB6ControlArray(Of VB6OptionButton)
    Public txtSubIP As VB6ControlArray(Of VB6TextBox)
    Public LabelPeriod As VB6ControlArray(Of VB6Label)
    Public Label6 As VB6ControlArray(Of VB6Label)
    Public txtGIP As VB6ControlArray(Of VB6TextBox)
    Public txtSIP As VB6ControlArray(Of VB6TextBox)
    Public txtIP As VB6ControlArray(Of VB6TextBox)
    Public optLockIP As VB6ControlArray(Of VB6OptionButton)
    Private components As System.ComponentModel.IContainer
    Friend WithEvents chkAllinOne As CheckBox
    Friend WithEvents fraEAPType As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents optBand_01 As RadioButton
    Friend WithEvents optBand_00 As RadioButton
    Friend WithEvents optEAPType_03 As RadioButton
    Friend WithEvents optEAPType_02 As RadioButton
    Friend WithEvents optEAPType_01 As RadioButton
    Friend WithEvents optEAPType_00 As RadioButton
    Friend WithEvents chkSkipRootCA As CheckBox
    Friend WithEvents pnlShowLastCerts As System.Windows.Forms.Panel
    Friend WithEvents optBand_02 As RadioButton

    ''' <summary>
    ''' Returns True only when every byte rule passes and ValidMidVal accepts the recorded byte
    ''' index; any failure yields False rather than propagating.
    ''' </summary>
    Private Function ValidateSubnet() As Boolean
        Dim midByte As Short = 0
        Try
            ' The txtSubIP control array is read with indices 1 to 4, the first to last octet.
            For i As Short = 1 To 4
                If i = 1 Then
                    If Val(txtSubIP(i).Text) = 0 Then
                        Throw New Exception("The first byte of the subnet mask cannot be zero.")
                    End If
                ElseIf i = 4 Then
                    ' 254 and 255 are both rejected for the last octet.
                    If Val(txtSubIP(i).Text) > 253 Then
                        Throw New Exception("The last byte of the Subnet Mask cannot be greater than 253.")
                    End If
                    If Val(txtSubIP(i - 1).Text) < Val(txtSubIP(i).Text) Then
                        Throw New Exception("A lesser byte cannot precede a larger byte in the Subnet Mask.")
                    End If
                ElseIf i > 1 AndAlso Val(txtSubIP(i - 1).Text) < Val(txtSubIP(i).Text) Then
                    Throw New Exception("A lesser byte cannot precede a larger byte in the Subnet Mask.")
                End If
                If Val(txtSubIP(i).Text) > 0 And Val(txtSubIP(i).Text) < 255 Then
                    midByte = i
                End If
            Next
            If Not ValidMidVal(midByte) Then
                Return False
            End If
        Catch ex As Exception
            ' Every thrown rule message reaches the user here as a modal error before False is
            ' returned.
            FormHelper.ModalMsgError(ex)
            Return False
        End Try
        Return True
    End Function
End Class
