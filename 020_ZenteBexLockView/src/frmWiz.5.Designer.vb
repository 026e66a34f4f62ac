Partial Class frmWiz
    Inherits DorteTia.VB6Library.VB6Form

    Public WithEvents tmrGetExclusive As DorteTia.VB6Library.VB6Timer
    Public WithEvents fraCmd As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents rtbCmdFoot As DorteTia.VB6Library.VB6RichTextBox
    Public WithEvents cmd_003 As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmd_000 As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmd_001 As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmd_002 As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lblCmd_003 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblCmd_002 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblCmd_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblCmd_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents cmdEvent_003 As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdEvent_002 As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdEvent_001 As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdEvent_000 As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraYN As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents cmdYN_001 As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdYN_000 As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lblFrmCaption As DorteTia.VB6Library.VB6Label
    Public WithEvents jpImgList_Control As ImageList
End Class
