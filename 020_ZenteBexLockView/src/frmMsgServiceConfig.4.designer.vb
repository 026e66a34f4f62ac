Imports DorteTia.VB6Library
Partial Class frmMsgServiceConfig
    Inherits VB6Form

    Public WithEvents lstDestinations As VB6ListBox
    Public WithEvents Label18 As VB6Label
    Public WithEvents Label17 As VB6Label
    Public WithEvents fraReportButtons As VB6Frame
    Public WithEvents cmdDeleteReport As VB6CommandButton
    Public WithEvents cmdEditReport As VB6CommandButton
    Public WithEvents cmdAddReport As VB6CommandButton
End Class
