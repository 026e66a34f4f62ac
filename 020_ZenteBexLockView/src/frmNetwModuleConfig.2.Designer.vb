Partial Class frmNetwModuleConfig
    Inherits DorteTia.VB6Library.VB6Form

    Public WithEvents Label6_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents chkSubnet As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkGateway As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents fraGateway As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents txtGIP_001 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtGIP_002 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtGIP_003 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtGIP_004 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label6_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents LabelPeriod_008 As DorteTia.VB6Library.VB6Label
    Public WithEvents LabelPeriod_007 As DorteTia.VB6Library.VB6Label
    Public WithEvents LabelPeriod_006 As DorteTia.VB6Library.VB6Label
    Public WithEvents txtPort As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtSIP_004 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtSIP_003 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtSIP_002 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtSIP_001 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label4 As DorteTia.VB6Library.VB6Label
    Public WithEvents LabelPeriod_005 As DorteTia.VB6Library.VB6Label
    Public WithEvents LabelPeriod_004 As DorteTia.VB6Library.VB6Label
    Public WithEvents LabelPeriod_003 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label3 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraLockParams As DorteTia.VB6Library.VB6Frame
    Public WithEvents fraLockIP As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtIP_001 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtIP_002 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtIP_003 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtIP_004 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents LabelPeriod_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents LabelPeriod_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents LabelPeriod_002 As DorteTia.VB6Library.VB6Label
    Public WithEvents optLockIP_001 As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optLockIP_000 As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents lblDisplayInfo As DorteTia.VB6Library.VB6Label
    Public WithEvents lblStatus As DorteTia.VB6Library.VB6Label
End Class
