Partial Class frmNetwModuleConfig
  Inherits DorteTia.VB6Library.VB6Form

  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub InitializeComponents()
    MyBase.ObjectIsInitializing = True
    InitializeComponent()
    txtWEPKey = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtWEPKey_000, txtWEPKey_012, txtWEPKey_011, txtWEPKey_010, txtWEPKey_009, txtWEPKey_008, txtWEPKey_007, txtWEPKey_006, txtWEPKey_005, txtWEPKey_004, txtWEPKey_003, txtWEPKey_002, txtWEPKey_001})
    optSecuritytype = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6OptionButton)(New DorteTia.VB6Library.VB6OptionButton() {optSecuritytype_010, optSecurityType_009, optSecurityType_006, optSecurityType_005, optSecurityType_004, optSecurityType_003, optSecurityType_002, optSecurityType_001, optSecurityType_000})
    txtSubIP = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtSubIP_004, txtSubIP_003, txtSubIP_002, txtSubIP_001})
    LabelPeriod = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {LabelPeriod_011, LabelPeriod_010, LabelPeriod_009, LabelPeriod_008, LabelPeriod_007, LabelPeriod_006, LabelPeriod_005, LabelPeriod_004, LabelPeriod_003, LabelPeriod_000, LabelPeriod_001, LabelPeriod_002})
    Label6 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Label6_001, Label6_000})
    txtGIP = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtGIP_001, txtGIP_002, txtGIP_003, txtGIP_004})
    txtSIP = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtSIP_004, txtSIP_003, txtSIP_002, txtSIP_001})
    txtIP = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtIP_001, txtIP_002, txtIP_003, txtIP_004})
    optLockIP = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6OptionButton)(New DorteTia.VB6Library.VB6OptionButton() {optLockIP_001, optLockIP_000})
    MyBase.ObjectIsInitializing = False
  End Sub

  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  Public WithEvents cmdCertHelp As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents cmdFW As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents cdlg1 As DorteTia.VBPowerPack.VB6CommonDialogPP
  Public WithEvents cmdTest As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents cmdGetRecent As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents cmdGetModule As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents cmdSave As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents fraSecurity As DorteTia.VB6Library.VB6Frame
  Public WithEvents fraWEP As DorteTia.VB6Library.VB6Frame
  Public WithEvents txtWEPKey_000 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtWEPKey_012 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtWEPKey_011 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtWEPKey_010 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtWEPKey_009 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtWEPKey_008 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtWEPKey_007 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtWEPKey_006 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtWEPKey_005 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtWEPKey_004 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtWEPKey_003 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtWEPKey_002 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtWEPKey_001 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents lblWarnKeys As DorteTia.VB6Library.VB6Label
  Public WithEvents fraWPA As DorteTia.VB6Library.VB6Frame
  Public WithEvents txtPSK As DorteTia.VB6Library.VB6TextBox
  Public WithEvents lblWarnKey As DorteTia.VB6Library.VB6Label
  Public WithEvents Label1 As DorteTia.VB6Library.VB6Label
  Public WithEvents optSecuritytype_010 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents optSecurityType_009 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents optSecurityType_006 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents optSecurityType_005 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents txtSSID As DorteTia.VB6Library.VB6TextBox
  Public WithEvents cmdSSID As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents optSecurityType_004 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents optSecurityType_003 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents optSecurityType_002 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents optSecurityType_001 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents optSecurityType_000 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents fraEnterprise As DorteTia.VB6Library.VB6Frame
  Public WithEvents lblSSID As DorteTia.VB6Library.VB6Label
  Public WithEvents lblSSID2 As DorteTia.VB6Library.VB6Label
  Public WithEvents Label2 As DorteTia.VB6Library.VB6Label
  Public WithEvents fraConnectParams As DorteTia.VB6Library.VB6Frame
  Public WithEvents fraServerParams As DorteTia.VB6Library.VB6Frame
  Public WithEvents fraSubnet As DorteTia.VB6Library.VB6FrameNoBorder
  Public WithEvents txtSubIP_004 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtSubIP_003 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtSubIP_002 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtSubIP_001 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents LabelPeriod_011 As DorteTia.VB6Library.VB6Label
  Public WithEvents LabelPeriod_010 As DorteTia.VB6Library.VB6Label
  Public WithEvents LabelPeriod_009 As DorteTia.VB6Library.VB6Label
End Class
