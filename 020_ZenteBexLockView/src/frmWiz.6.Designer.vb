Imports DorteTia.VB6Library
Partial Class frmWiz
        Inherits DorteTia.VB6Library.VB6Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWiz))
        Me.jpImgList = New DorteTia.VB6Library.VB6ImageList()
        Me.jpImgList_Control = New System.Windows.Forms.ImageList(Me.components)
        Me.fraAccess = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmdRemoveAll = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdRemove = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdAddAll = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdAdd = New DorteTia.VB6Library.VB6CommandButton()
        Me.tvNoAccess = New DorteTia.VB6Library.VB6TreeView()
        Me.tvAccess = New DorteTia.VB6Library.VB6TreeView()
        Me.tvLeft = New DorteTia.VB6Library.VB6TreeView()
        Me.Label34_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblGroup1 = New DorteTia.VB6Library.VB6Label()
        Me.lblHasAccess = New DorteTia.VB6Library.VB6Label()
        Me.lblNoAccess = New DorteTia.VB6Library.VB6Label()
        Me.fraAccess_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Shape1 = New DorteTia.VBPowerPack.VB6ShapePP()
        Me.Shape2 = New DorteTia.VBPowerPack.VB6ShapePP()
        Me.fraTempConfig = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.FraLoggingFrequency = New DorteTia.VB6Library.VB6Frame()
        Me.txtLogfOutHH = New DorteTia.VB6Library.VB6TextBox()
        Me.txtLogfInHH = New DorteTia.VB6Library.VB6TextBox()
        Me.txtLogfInMM = New DorteTia.VB6Library.VB6TextBox()
        Me.txtLogfOutMM = New DorteTia.VB6Library.VB6TextBox()
        Me.lblWhenOut = New DorteTia.VB6Library.VB6Label()
        Me.lblWhenIn = New DorteTia.VB6Library.VB6Label()
        Me.Label10_000 = New DorteTia.VB6Library.VB6Label()
        Me.Label10_001 = New DorteTia.VB6Library.VB6Label()
        Me.Label11 = New DorteTia.VB6Library.VB6Label()
        Me.fraPermission = New DorteTia.VB6Library.VB6Frame()
        Me.txtSL_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSL_001 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSL_002 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSL_003 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSL_004 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSL_005 = New DorteTia.VB6Library.VB6TextBox()
        Me.chkSU_000 = New DorteTia.VB6Library.VB6CheckBox()
        Me.txtSL_006 = New DorteTia.VB6Library.VB6TextBox()
        Me.lblPermType_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblPermType_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblPermType_002 = New DorteTia.VB6Library.VB6Label()
        Me.lblPermType_003 = New DorteTia.VB6Library.VB6Label()
        Me.lblPermType_004 = New DorteTia.VB6Library.VB6Label()
        Me.lblPermType_005 = New DorteTia.VB6Library.VB6Label()
        Me.Label8 = New DorteTia.VB6Library.VB6Label()
        Me.lblPermType_006 = New DorteTia.VB6Library.VB6Label()
        Me.Label5_001 = New DorteTia.VB6Library.VB6Label()
        Me.chkAlarm = New DorteTia.VB6Library.VB6CheckBox()
        Me.fraUnits = New DorteTia.VB6Library.VB6Frame()
        Me.optF = New DorteTia.VB6Library.VB6OptionButton()
        Me.optC = New DorteTia.VB6Library.VB6OptionButton()
        Me.fraMinMax = New DorteTia.VB6Library.VB6Frame()
        Me.cmbAlVolume = New DorteTia.VB6Library.VB6ComboBox()
        Me.txtAlTime = New DorteTia.VB6Library.VB6TextBox()
        Me.txtAlDelay = New DorteTia.VB6Library.VB6TextBox()
        Me.txtMax = New DorteTia.VB6Library.VB6TextBox()
        Me.txtMin = New DorteTia.VB6Library.VB6TextBox()
        Me.Label4 = New DorteTia.VB6Library.VB6Label()
        Me.Label3 = New DorteTia.VB6Library.VB6Label()
        Me.Label6_000 = New DorteTia.VB6Library.VB6Label()
        Me.Label2 = New DorteTia.VB6Library.VB6Label()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.Label9_002 = New DorteTia.VB6Library.VB6Label()
        Me.Label9_001 = New DorteTia.VB6Library.VB6Label()
        Me.Label9_000 = New DorteTia.VB6Library.VB6Label()
        Me.fraFoot = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.rtbFoot = New DorteTia.VB6Library.VB6RichTextBox()
        Me.fraHead = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.rtbHead = New DorteTia.VB6Library.VB6RichTextBox()
        Me.fraOpt = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.opt_004 = New DorteTia.VB6Library.VB6OptionButton()
        Me.opt_003 = New DorteTia.VB6Library.VB6OptionButton()
        Me.opt_002 = New DorteTia.VB6Library.VB6OptionButton()
        Me.opt_001 = New DorteTia.VB6Library.VB6OptionButton()
        Me.opt_000 = New DorteTia.VB6Library.VB6OptionButton()
        Me.fraSummary = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.rtbSumHead = New DorteTia.VB6Library.VB6RichTextBox()
        Me.cmdSumEdit_000 = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblSumRt = New DorteTia.VB6Library.VB6Label()
        Me.lblSumDescr_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblSumVal_000 = New DorteTia.VB6Library.VB6Label()
        Me.fraGalletecTimes = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.fraTimeSpecific = New DorteTia.VB6Library.VB6Frame()
        Me.cmbAMPM = New DorteTia.VB6Library.VB6ComboBox()
        Me.txtTSALmins = New DorteTia.VB6Library.VB6TextBox()
        Me.txtTSALhrs = New DorteTia.VB6Library.VB6TextBox()
        Me.txtRelockWarn = New DorteTia.VB6Library.VB6TextBox()
        Me.Label29 = New DorteTia.VB6Library.VB6Label()
        Me.lbl10_000 = New DorteTia.VB6Library.VB6Label()
        Me.lbl10_001 = New DorteTia.VB6Library.VB6Label()
        Me.lbl10_002 = New DorteTia.VB6Library.VB6Label()
        Me.fraLst = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmdFraLst_002 = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdFraLst_001 = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdFraLst_000 = New DorteTia.VB6Library.VB6CommandButton()
        Me.lst = New DorteTia.VB6Library.VB6ListBox()
        Me.lblLstFoot = New DorteTia.VB6Library.VB6Label()
        Me.lblLstLt = New DorteTia.VB6Library.VB6Label()
        Me.lblLstHead = New DorteTia.VB6Library.VB6Label()
        Me.fraDoorAlarm = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.fraAlarm = New DorteTia.VB6Library.VB6Frame()
        Me.chkBreakin = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkAjar = New DorteTia.VB6Library.VB6CheckBox()
        Me.txtAjar = New DorteTia.VB6Library.VB6TextBox()
        Me.cmbDoorVolume = New DorteTia.VB6Library.VB6ComboBox()
        Me.lbl8_000 = New DorteTia.VB6Library.VB6Label()
        Me.lbl8_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblDVol = New DorteTia.VB6Library.VB6Label()
        Me.fraLanTimes = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.fraLAN = New DorteTia.VB6Library.VB6Frame()
        Me.txtLanTimeMM_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtLanTimeHH_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.lblLanTimes_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblLanMins_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblC_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblLanHead = New DorteTia.VB6Library.VB6Label()
        Me.lblLanFoot = New DorteTia.VB6Library.VB6Label()
        Me.fraPRIRALIX = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.optGroup = New DorteTia.VB6Library.VB6OptionButton()
        Me.rtbTBRhead = New DorteTia.VB6Library.VB6RichTextBox()
        Me.optRes = New DorteTia.VB6Library.VB6OptionButton()
        Me.fraAvail = New DorteTia.VB6Library.VB6Frame()
        Me.txtFromTime_002 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.cmdChkAllTimes = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdChkAllDay = New DorteTia.VB6Library.VB6CommandButton()
        Me.chkAllDay_006 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkAllDay_005 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkAllDay_004 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkAllDay_003 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkAllDay_002 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkAllDay_001 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkAllDay_000 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkSetTime_000 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkSetTime_001 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkSetTime_002 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkSetTime_003 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkSetTime_004 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkSetTime_005 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkSetTime_006 = New DorteTia.VB6Library.VB6CheckBox()
        Me.txtToTime_004 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtToTime_006 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtFromTime_006 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtToTime_005 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtFromTime_005 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtFromTime_004 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtToTime_003 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtFromTime_003 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtToTime_002 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtToTime_001 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtFromTime_001 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtToTime_000 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtFromTime_000 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.cmbToTime_000 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbFromTime_000 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbToTime_006 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbFromTime_006 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbToTime_005 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbFromTime_005 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbFromTime_004 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbToTime_003 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbFromTime_003 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbToTime_002 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbFromTime_002 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbToTime_001 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbFromTime_001 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbToTime_004 = New DorteTia.VB6Library.VB6ComboBox()
        Me.lblNoRest = New DorteTia.VB6Library.VB6Label()
        Me.lbl15 = New DorteTia.VB6Library.VB6Label()
        Me.lblDayAfter_006 = New DorteTia.VB6Library.VB6Label()
        Me.lblDayAfter_005 = New DorteTia.VB6Library.VB6Label()
        Me.lblDayAfter_004 = New DorteTia.VB6Library.VB6Label()
        Me.lblDayAfter_003 = New DorteTia.VB6Library.VB6Label()
        Me.lblDayAfter_002 = New DorteTia.VB6Library.VB6Label()
        Me.lblDayAfter_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblDayAfter_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblNotAvail_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblNotAvail_005 = New DorteTia.VB6Library.VB6Label()
        Me.lblNotAvail_004 = New DorteTia.VB6Library.VB6Label()
        Me.lblNotAvail_003 = New DorteTia.VB6Library.VB6Label()
        Me.lblNotAvail_002 = New DorteTia.VB6Library.VB6Label()
        Me.lblNotAvail_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblNotAvail_006 = New DorteTia.VB6Library.VB6Label()
        Me.lbl17 = New DorteTia.VB6Library.VB6Label()
        Me.lbl16 = New DorteTia.VB6Library.VB6Label()
        Me.fraAvail_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line12 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line11 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line10 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line9 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line8 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line5 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.optNoRes = New DorteTia.VB6Library.VB6OptionButton()
        Me.fraGroup = New DorteTia.VB6Library.VB6Frame()
        Me.lstGroups = New DorteTia.VB6Library.VB6TreeView()
        Me.lblGroup = New DorteTia.VB6Library.VB6Label()
        Me.fraTxt = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmdFraTxt = New DorteTia.VB6Library.VB6CommandButton()
        Me.txt_003 = New DorteTia.VB6Library.VB6TextBox()
        Me.txt_002 = New DorteTia.VB6Library.VB6TextBox()
        Me.txt_001 = New DorteTia.VB6Library.VB6TextBox()
        Me.txt_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.lblRt_003 = New DorteTia.VB6Library.VB6Label()
        Me.lblLt_003 = New DorteTia.VB6Library.VB6Label()
        Me.lblRt_002 = New DorteTia.VB6Library.VB6Label()
        Me.lblLt_002 = New DorteTia.VB6Library.VB6Label()
        Me.lblRt_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblLt_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblRt_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblLt_000 = New DorteTia.VB6Library.VB6Label()
        Me.fraRB = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.txtCredType = New DorteTia.VB6Library.VB6TextBox()
        Me.txtCompanyRB = New DorteTia.VB6Library.VB6TextBox()
        Me.txtFullNameRB = New DorteTia.VB6Library.VB6TextBox()
        Me.txtUserNameRB = New DorteTia.VB6Library.VB6TextBox()
        Me.lstUserEditRB = New DorteTia.VB6Library.VB6ListBox()
        Me.cmdDeleteRB = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdEmptyRB = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdRestoreRB = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblNoRbUsers = New DorteTia.VB6Library.VB6Label()
        Me.Label7_001 = New DorteTia.VB6Library.VB6Label()
        Me.Label7_000 = New DorteTia.VB6Library.VB6Label()
        Me.Label6_001 = New DorteTia.VB6Library.VB6Label()
        Me.Label5_000 = New DorteTia.VB6Library.VB6Label()
        Me.fraCmb = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.chkDualLatch = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmb_002 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmb_001 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmb_000 = New DorteTia.VB6Library.VB6ComboBox()
        Me.lblCmb_002 = New DorteTia.VB6Library.VB6Label()
        Me.lblCmb_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblCmb_000 = New DorteTia.VB6Library.VB6Label()
        Me.tmrGetExclusive = New DorteTia.VB6Library.VB6Timer(Me.components)
        Me.fraCmd = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.rtbCmdFoot = New DorteTia.VB6Library.VB6RichTextBox()
        Me.cmd_003 = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmd_000 = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmd_001 = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmd_002 = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblCmd_003 = New DorteTia.VB6Library.VB6Label()
        Me.lblCmd_002 = New DorteTia.VB6Library.VB6Label()
        Me.lblCmd_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblCmd_000 = New DorteTia.VB6Library.VB6Label()
        Me.cmdEvent_003 = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdEvent_002 = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdEvent_001 = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdEvent_000 = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraYN = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmdYN_001 = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdYN_000 = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblFrmCaption = New DorteTia.VB6Library.VB6Label()
        CType(Me.jpImgList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraAccess.SuspendLayout()
        Me.fraTempConfig.SuspendLayout()
        Me.FraLoggingFrequency.SuspendLayout()
        Me.fraPermission.SuspendLayout()
        Me.fraUnits.SuspendLayout()
        Me.fraMinMax.SuspendLayout()
        Me.fraFoot.SuspendLayout()
        CType(Me.rtbFoot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraHead.SuspendLayout()
        CType(Me.rtbHead, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraOpt.SuspendLayout()
        Me.fraSummary.SuspendLayout()
        CType(Me.rtbSumHead, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraGalletecTimes.SuspendLayout()
        Me.fraTimeSpecific.SuspendLayout()
        Me.fraLst.SuspendLayout()
        Me.fraDoorAlarm.SuspendLayout()
        Me.fraAlarm.SuspendLayout()
        Me.fraLanTimes.SuspendLayout()
        Me.fraLAN.SuspendLayout()
        Me.fraPRIRALIX.SuspendLayout()
        CType(Me.rtbTBRhead, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraAvail.SuspendLayout()
        Me.fraGroup.SuspendLayout()
        Me.fraTxt.SuspendLayout()
        Me.fraRB.SuspendLayout()
        Me.fraCmb.SuspendLayout()
        Me.fraCmd.SuspendLayout()
        CType(Me.rtbCmdFoot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraYN.SuspendLayout()
        Me.SuspendLayout()
        '
        'jpImgList
        '
        Me.jpImgList.ImageList = Me.jpImgList_Control
        Me.jpImgList.MaskColor = System.Drawing.Color.Silver
        Me.jpImgList.Name = "jpImgList"
        Me.jpImgList.Name6 = "jpImgList"
        Me.jpImgList.ParentForm = Me
        '
        'jpImgList_Control
        '
        Me.jpImgList_Control.ImageStream = CType(resources.GetObject("jpImgList_Control.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.jpImgList_Control.Tag = "Key1" & Global.Microsoft.VisualBasic.ChrW(13) & "check" & Global.Microsoft.VisualBasic.ChrW(10) & "Key2" & Global.Microsoft.VisualBasic.ChrW(13) & "nocheck" & Global.Microsoft.VisualBasic.ChrW(10) & "Key3" & Global.Microsoft.VisualBasic.ChrW(13) & "graychec" & _
    "k" & Global.Microsoft.VisualBasic.ChrW(10) & ""
        Me.jpImgList_Control.TransparentColor = System.Drawing.Color.Transparent
        Me.jpImgList_Control.Images.SetKeyName(0, "check")
        Me.jpImgList_Control.Images.SetKeyName(1, "nocheck")
        Me.jpImgList_Control.Images.SetKeyName(2, "graycheck")
        '
        'fraAccess
        '
        Me.fraAccess.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.ThreeD
        Me.fraAccess.BackColor = System.Drawing.SystemColors.Control
        Me.fraAccess.Controls.Add(Me.cmdRemoveAll)
        Me.fraAccess.Controls.Add(Me.cmdRemove)
        Me.fraAccess.Controls.Add(Me.cmdAddAll)
        Me.fraAccess.Controls.Add(Me.cmdAdd)
        Me.fraAccess.Controls.Add(Me.tvNoAccess)
        Me.fraAccess.Controls.Add(Me.tvAccess)
        Me.fraAccess.Controls.Add(Me.tvLeft)
        Me.fraAccess.Controls.Add(Me.Label34_000)
        Me.fraAccess.Controls.Add(Me.lblGroup1)
        Me.fraAccess.Controls.Add(Me.lblHasAccess)
        Me.fraAccess.Controls.Add(Me.lblNoAccess)
        Me.fraAccess.Controls.Add(Me.fraAccess_ShapeContainer)
        Me.fraAccess.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAccess.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAccess.Location = New System.Drawing.Point(4, 32)
        Me.fraAccess.Name = "fraAccess"
        Me.fraAccess.Size = New System.Drawing.Size(613, 361)
        Me.fraAccess.TabIndex = 38
        '
        'cmdRemoveAll
        '
        Me.cmdRemoveAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRemoveAll.CausesValidation = False
        Me.cmdRemoveAll.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemoveAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemoveAll.Location = New System.Drawing.Point(370, 172)
        Me.cmdRemoveAll.Name = "cmdRemoveAll"
        Me.cmdRemoveAll.Size = New System.Drawing.Size(41, 25)
        Me.cmdRemoveAll.TabIndex = 161
        Me.cmdRemoveAll.Text = "< <"
        Me.ToolTip1.SetToolTip(Me.cmdRemoveAll, "Remove All")
        Me.cmdRemoveAll.UseVisualStyleBackColor = False
        '
        'cmdRemove
        '
        Me.cmdRemove.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRemove.CausesValidation = False
        Me.cmdRemove.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemove.Location = New System.Drawing.Point(370, 132)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(41, 25)
        Me.cmdRemove.TabIndex = 160
        Me.cmdRemove.Text = "<"
        Me.ToolTip1.SetToolTip(Me.cmdRemove, "Remove Selected")
        Me.cmdRemove.UseVisualStyleBackColor = False
        '
        'cmdAddAll
        '
        Me.cmdAddAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddAll.CausesValidation = False
        Me.cmdAddAll.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddAll.Location = New System.Drawing.Point(370, 92)
        Me.cmdAddAll.Name = "cmdAddAll"
        Me.cmdAddAll.Size = New System.Drawing.Size(41, 25)
        Me.cmdAddAll.TabIndex = 159
        Me.cmdAddAll.Text = "> >"
        Me.ToolTip1.SetToolTip(Me.cmdAddAll, "Add All")
        Me.cmdAddAll.UseVisualStyleBackColor = False
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.CausesValidation = False
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(370, 52)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(41, 25)
        Me.cmdAdd.TabIndex = 158
        Me.cmdAdd.Text = ">"
        Me.ToolTip1.SetToolTip(Me.cmdAdd, "Add Selected")
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'tvNoAccess
        '
        Me.tvNoAccess.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvNoAccess.HideSelection = False
        Me.tvNoAccess.Indent = 20
        Me.tvNoAccess.LabelEdit = DorteTia.VB6Library.MSComctlLib.LabelEditConstants.tvwManual
        Me.tvNoAccess.Location = New System.Drawing.Point(184, 42)
        Me.tvNoAccess.Name = "tvNoAccess"
        Me.tvNoAccess.Size = New System.Drawing.Size(169, 259)
        Me.tvNoAccess.TabIndex = 233
        '
        'tvAccess
        '
        Me.tvAccess.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvAccess.HideSelection = False
        Me.tvAccess.Indent = 20
        Me.tvAccess.LabelEdit = DorteTia.VB6Library.MSComctlLib.LabelEditConstants.tvwManual
        Me.tvAccess.Location = New System.Drawing.Point(422, 42)
        Me.tvAccess.Name = "tvAccess"
        Me.tvAccess.Size = New System.Drawing.Size(169, 259)
        Me.tvAccess.TabIndex = 234
        '
        'tvLeft
        '
        Me.tvLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvLeft.HideSelection = False
        Me.tvLeft.Indent = 20
        Me.tvLeft.LabelEdit = DorteTia.VB6Library.MSComctlLib.LabelEditConstants.tvwManual
        Me.tvLeft.Location = New System.Drawing.Point(6, 42)
        Me.tvLeft.Name = "tvLeft"
        Me.tvLeft.Size = New System.Drawing.Size(168, 28)
        Me.tvLeft.TabIndex = 235
        Me.tvLeft.Visible = False
        '
        'Label34_000
        '
        Me.Label34_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label34_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label34_000.Location = New System.Drawing.Point(208, 312)
        Me.Label34_000.Name = "Label34_000"
        Me.Label34_000.Size = New System.Drawing.Size(361, 15)
        Me.Label34_000.TabIndex = 165
        Me.Label34_000.Text = "(Completed modifications will have a check in the box next to the item)"
        '
        'lblGroup1
        '
        Me.lblGroup1.BackColor = System.Drawing.SystemColors.Control
        Me.lblGroup1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGroup1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGroup1.Location = New System.Drawing.Point(208, 328)
        Me.lblGroup1.Name = "lblGroup1"
        Me.lblGroup1.Size = New System.Drawing.Size(361, 15)
        Me.lblGroup1.TabIndex = 164
        Me.lblGroup1.Text = "* Indicates Group name"
        '
        'lblHasAccess
        '
        Me.lblHasAccess.BackColor = System.Drawing.SystemColors.Control
        Me.lblHasAccess.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
        Me.lblHasAccess.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHasAccess.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHasAccess.Location = New System.Drawing.Point(422, 10)
        Me.lblHasAccess.Name = "lblHasAccess"
        Me.lblHasAccess.Size = New System.Drawing.Size(169, 30)
        Me.lblHasAccess.TabIndex = 163
        Me.lblHasAccess.Text = "Locks Selected User has Access to:"
        Me.lblHasAccess.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblNoAccess
        '
        Me.lblNoAccess.BackColor = System.Drawing.SystemColors.Control
        Me.lblNoAccess.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
        Me.lblNoAccess.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoAccess.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNoAccess.Location = New System.Drawing.Point(186, 10)
        Me.lblNoAccess.Name = "lblNoAccess"
        Me.lblNoAccess.Size = New System.Drawing.Size(169, 30)
        Me.lblNoAccess.TabIndex = 162
        Me.lblNoAccess.Text = "Locks Selected User DOES NOT have access to:"
        Me.lblNoAccess.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fraAccess_ShapeContainer
        '
        Me.fraAccess_ShapeContainer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAccess_ShapeContainer.Location = New System.Drawing.Point(0, 0)
        Me.fraAccess_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.fraAccess_ShapeContainer.Name = "fraAccess_ShapeContainer"
        Me.fraAccess_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape1, Me.Shape2})
        Me.fraAccess_ShapeContainer.Size = New System.Drawing.Size(613, 361)
        Me.fraAccess_ShapeContainer.TabIndex = 236
        Me.fraAccess_ShapeContainer.TabStop = False
        '
        'Shape1
        '
        Me.Shape1.BackColor = System.Drawing.SystemColors.Window
        Me.Shape1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Shape1.BorderWidth = 4
        Me.Shape1.Location = New System.Drawing.Point(184, 42)
        Me.Shape1.Name = "Shape1"
        Me.Shape1.Size = New System.Drawing.Size(171, 260)
        '
        'Shape2
        '
        Me.Shape2.BackColor = System.Drawing.SystemColors.Window
        Me.Shape2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Shape2.BorderWidth = 4
        Me.Shape2.Location = New System.Drawing.Point(422, 42)
        Me.Shape2.Name = "Shape2"
        Me.Shape2.Size = New System.Drawing.Size(171, 260)
        '
        'fraTempConfig
        '
        Me.fraTempConfig.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.ThreeD
        Me.fraTempConfig.BackColor = System.Drawing.SystemColors.Control
        Me.fraTempConfig.Controls.Add(Me.FraLoggingFrequency)
        Me.fraTempConfig.Controls.Add(Me.fraPermission)
        Me.fraTempConfig.Controls.Add(Me.chkAlarm)
        Me.fraTempConfig.Controls.Add(Me.fraUnits)
        Me.fraTempConfig.Controls.Add(Me.fraMinMax)
        Me.fraTempConfig.Controls.Add(Me.Label9_002)
        Me.fraTempConfig.Controls.Add(Me.Label9_001)
        Me.fraTempConfig.Controls.Add(Me.Label9_000)
        Me.fraTempConfig.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTempConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraTempConfig.Location = New System.Drawing.Point(4, 34)
        Me.fraTempConfig.Name = "fraTempConfig"
        Me.fraTempConfig.Size = New System.Drawing.Size(613, 361)
        Me.fraTempConfig.TabIndex = 69
        '
        'FraLoggingFrequency
        '
        Me.FraLoggingFrequency.BackColor = System.Drawing.SystemColors.Control
        Me.FraLoggingFrequency.Controls.Add(Me.txtLogfOutHH)
        Me.FraLoggingFrequency.Controls.Add(Me.txtLogfInHH)
        Me.FraLoggingFrequency.Controls.Add(Me.txtLogfInMM)
        Me.FraLoggingFrequency.Controls.Add(Me.txtLogfOutMM)
        Me.FraLoggingFrequency.Controls.Add(Me.lblWhenOut)
        Me.FraLoggingFrequency.Controls.Add(Me.lblWhenIn)
        Me.FraLoggingFrequency.Controls.Add(Me.Label10_000)
        Me.FraLoggingFrequency.Controls.Add(Me.Label10_001)
        Me.FraLoggingFrequency.Controls.Add(Me.Label11)
        Me.FraLoggingFrequency.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraLoggingFrequency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraLoggingFrequency.Location = New System.Drawing.Point(58, 40)
        Me.FraLoggingFrequency.Name = "FraLoggingFrequency"
        Me.FraLoggingFrequency.Size = New System.Drawing.Size(189, 85)
        Me.FraLoggingFrequency.TabIndex = 213
        Me.FraLoggingFrequency.TabStop = False
        Me.FraLoggingFrequency.Text = "Logging Frequency"
        '
        'txtLogfOutHH
        '
        Me.txtLogfOutHH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLogfOutHH.Location = New System.Drawing.Point(104, 56)
        Me.txtLogfOutHH.MaxLength = 2
        Me.txtLogfOutHH.Name = "txtLogfOutHH"
        Me.txtLogfOutHH.Size = New System.Drawing.Size(24, 20)
        Me.txtLogfOutHH.TabIndex = 217
        Me.txtLogfOutHH.Text = "1"
        Me.txtLogfOutHH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLogfInHH
        '
        Me.txtLogfInHH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLogfInHH.Location = New System.Drawing.Point(104, 30)
        Me.txtLogfInHH.MaxLength = 2
        Me.txtLogfInHH.Name = "txtLogfInHH"
        Me.txtLogfInHH.Size = New System.Drawing.Size(24, 20)
        Me.txtLogfInHH.TabIndex = 216
        Me.txtLogfInHH.Text = "2"
        Me.txtLogfInHH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLogfInMM
        '
        Me.txtLogfInMM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLogfInMM.Location = New System.Drawing.Point(134, 30)
        Me.txtLogfInMM.MaxLength = 2
        Me.txtLogfInMM.Name = "txtLogfInMM"
        Me.txtLogfInMM.Size = New System.Drawing.Size(24, 20)
        Me.txtLogfInMM.TabIndex = 215
        Me.txtLogfInMM.Text = "2"
        Me.txtLogfInMM.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLogfOutMM
        '
        Me.txtLogfOutMM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLogfOutMM.Location = New System.Drawing.Point(134, 56)
        Me.txtLogfOutMM.MaxLength = 2
        Me.txtLogfOutMM.Name = "txtLogfOutMM"
        Me.txtLogfOutMM.Size = New System.Drawing.Size(24, 20)
        Me.txtLogfOutMM.TabIndex = 214
        Me.txtLogfOutMM.Text = "1"
        Me.txtLogfOutMM.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblWhenOut
        '
        Me.lblWhenOut.BackColor = System.Drawing.SystemColors.Control
        Me.lblWhenOut.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblWhenOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWhenOut.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWhenOut.Location = New System.Drawing.Point(8, 58)
        Me.lblWhenOut.Name = "lblWhenOut"
        Me.lblWhenOut.Size = New System.Drawing.Size(89, 17)
        Me.lblWhenOut.TabIndex = 222
        Me.lblWhenOut.Text = "When out of range"
        '
        'lblWhenIn
        '
        Me.lblWhenIn.BackColor = System.Drawing.SystemColors.Control
        Me.lblWhenIn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblWhenIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWhenIn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWhenIn.Location = New System.Drawing.Point(8, 32)
        Me.lblWhenIn.Name = "lblWhenIn"
        Me.lblWhenIn.Size = New System.Drawing.Size(81, 17)
        Me.lblWhenIn.TabIndex = 221
        Me.lblWhenIn.Text = "When in range"
        '
        'Label10_000
        '
        Me.Label10_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label10_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10_000.Location = New System.Drawing.Point(130, 32)
        Me.Label10_000.Name = "Label10_000"
        Me.Label10_000.Size = New System.Drawing.Size(2, 19)
        Me.Label10_000.TabIndex = 220
        Me.Label10_000.Text = ":"
        '
        'Label10_001
        '
        Me.Label10_001.BackColor = System.Drawing.SystemColors.Control
        Me.Label10_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10_001.Location = New System.Drawing.Point(130, 58)
        Me.Label10_001.Name = "Label10_001"
        Me.Label10_001.Size = New System.Drawing.Size(2, 19)
        Me.Label10_001.TabIndex = 219
        Me.Label10_001.Text = ":"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(115, 12)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(39, 17)
        Me.Label11.TabIndex = 218
        Me.Label11.Text = "hh : mm"
        '
        'fraPermission
        '
        Me.fraPermission.BackColor = System.Drawing.SystemColors.Control
        Me.fraPermission.Controls.Add(Me.txtSL_000)
        Me.fraPermission.Controls.Add(Me.txtSL_001)
        Me.fraPermission.Controls.Add(Me.txtSL_002)
        Me.fraPermission.Controls.Add(Me.txtSL_003)
        Me.fraPermission.Controls.Add(Me.txtSL_004)
        Me.fraPermission.Controls.Add(Me.txtSL_005)
        Me.fraPermission.Controls.Add(Me.chkSU_000)
        Me.fraPermission.Controls.Add(Me.txtSL_006)
        Me.fraPermission.Controls.Add(Me.lblPermType_000)
        Me.fraPermission.Controls.Add(Me.lblPermType_001)
        Me.fraPermission.Controls.Add(Me.lblPermType_002)
        Me.fraPermission.Controls.Add(Me.lblPermType_003)
        Me.fraPermission.Controls.Add(Me.lblPermType_004)
        Me.fraPermission.Controls.Add(Me.lblPermType_005)
        Me.fraPermission.Controls.Add(Me.Label8)
        Me.fraPermission.Controls.Add(Me.lblPermType_006)
        Me.fraPermission.Controls.Add(Me.Label5_001)
        Me.fraPermission.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPermission.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPermission.Location = New System.Drawing.Point(318, 40)
        Me.fraPermission.Name = "fraPermission"
        Me.fraPermission.Size = New System.Drawing.Size(257, 213)
        Me.fraPermission.TabIndex = 186
        Me.fraPermission.TabStop = False
        Me.fraPermission.Text = "Permission Levels"
        '
        'txtSL_000
        '
        Me.txtSL_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSL_000.Location = New System.Drawing.Point(48, 40)
        Me.txtSL_000.Name = "txtSL_000"
        Me.txtSL_000.Size = New System.Drawing.Size(15, 20)
        Me.txtSL_000.TabIndex = 194
        Me.txtSL_000.Text = "9"
        Me.txtSL_000.Visible = False
        '
        'txtSL_001
        '
        Me.txtSL_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSL_001.Location = New System.Drawing.Point(48, 64)
        Me.txtSL_001.Name = "txtSL_001"
        Me.txtSL_001.Size = New System.Drawing.Size(15, 20)
        Me.txtSL_001.TabIndex = 193
        Me.txtSL_001.Text = "9"
        Me.txtSL_001.Visible = False
        '
        'txtSL_002
        '
        Me.txtSL_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSL_002.Location = New System.Drawing.Point(48, 88)
        Me.txtSL_002.Name = "txtSL_002"
        Me.txtSL_002.Size = New System.Drawing.Size(15, 20)
        Me.txtSL_002.TabIndex = 192
        Me.txtSL_002.Text = "9"
        Me.txtSL_002.Visible = False
        '
        'txtSL_003
        '
        Me.txtSL_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSL_003.Location = New System.Drawing.Point(48, 112)
        Me.txtSL_003.Name = "txtSL_003"
        Me.txtSL_003.Size = New System.Drawing.Size(15, 20)
        Me.txtSL_003.TabIndex = 191
        Me.txtSL_003.Text = "9"
        Me.txtSL_003.Visible = False
        '
        'txtSL_004
        '
        Me.txtSL_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSL_004.Location = New System.Drawing.Point(48, 137)
        Me.txtSL_004.Name = "txtSL_004"
        Me.txtSL_004.Size = New System.Drawing.Size(15, 20)
        Me.txtSL_004.TabIndex = 190
        Me.txtSL_004.Text = "9"
        Me.txtSL_004.Visible = False
        '
        'txtSL_005
        '
        Me.txtSL_005.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSL_005.Location = New System.Drawing.Point(48, 161)
        Me.txtSL_005.Name = "txtSL_005"
        Me.txtSL_005.Size = New System.Drawing.Size(15, 20)
        Me.txtSL_005.TabIndex = 189
        Me.txtSL_005.Text = "9"
        Me.txtSL_005.Visible = False
        '
        'chkSU_000
        '
        Me.chkSU_000.BackColor = System.Drawing.SystemColors.Control
        Me.chkSU_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSU_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSU_000.Location = New System.Drawing.Point(16, 42)
        Me.chkSU_000.Name = "chkSU_000"
        Me.chkSU_000.Size = New System.Drawing.Size(11, 13)
        Me.chkSU_000.TabIndex = 188
        Me.chkSU_000.UseVisualStyleBackColor = False
        '
        'txtSL_006
        '
        Me.txtSL_006.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSL_006.Location = New System.Drawing.Point(48, 185)
        Me.txtSL_006.Name = "txtSL_006"
        Me.txtSL_006.Size = New System.Drawing.Size(15, 20)
        Me.txtSL_006.TabIndex = 187
        Me.txtSL_006.Text = "9"
        Me.txtSL_006.Visible = False
        '
        'lblPermType_000
        '
        Me.lblPermType_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermType_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermType_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPermType_000.Location = New System.Drawing.Point(80, 42)
        Me.lblPermType_000.Name = "lblPermType_000"
        Me.lblPermType_000.Size = New System.Drawing.Size(147, 13)
        Me.lblPermType_000.TabIndex = 203
        Me.lblPermType_000.Text = "Reset Min/Max observations"
        '
        'lblPermType_001
        '
        Me.lblPermType_001.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermType_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermType_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPermType_001.Location = New System.Drawing.Point(80, 66)
        Me.lblPermType_001.Name = "lblPermType_001"
        Me.lblPermType_001.Size = New System.Drawing.Size(147, 13)
        Me.lblPermType_001.TabIndex = 202
        Me.lblPermType_001.Text = "Set upper/lower alarm limits"
        '
        'lblPermType_002
        '
        Me.lblPermType_002.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermType_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermType_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPermType_002.Location = New System.Drawing.Point(80, 90)
        Me.lblPermType_002.Name = "lblPermType_002"
        Me.lblPermType_002.Size = New System.Drawing.Size(147, 13)
        Me.lblPermType_002.TabIndex = 201
        Me.lblPermType_002.Text = "Mute the alarm"
        '
        'lblPermType_003
        '
        Me.lblPermType_003.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermType_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermType_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPermType_003.Location = New System.Drawing.Point(80, 114)
        Me.lblPermType_003.Name = "lblPermType_003"
        Me.lblPermType_003.Size = New System.Drawing.Size(147, 13)
        Me.lblPermType_003.TabIndex = 200
        Me.lblPermType_003.Text = "Set alarm volume"
        '
        'lblPermType_004
        '
        Me.lblPermType_004.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermType_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermType_004.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPermType_004.Location = New System.Drawing.Point(80, 139)
        Me.lblPermType_004.Name = "lblPermType_004"
        Me.lblPermType_004.Size = New System.Drawing.Size(147, 13)
        Me.lblPermType_004.TabIndex = 199
        Me.lblPermType_004.Text = "Enable/disable the alarm"
        '
        'lblPermType_005
        '
        Me.lblPermType_005.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermType_005.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermType_005.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPermType_005.Location = New System.Drawing.Point(80, 163)
        Me.lblPermType_005.Name = "lblPermType_005"
        Me.lblPermType_005.Size = New System.Drawing.Size(147, 13)
        Me.lblPermType_005.TabIndex = 198
        Me.lblPermType_005.Text = "Select Fahrenheit/Celcius"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(8, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(167, 15)
        Me.Label8.TabIndex = 196
        Me.Label8.Text = "User / Supervisor may:"
        '
        'lblPermType_006
        '
        Me.lblPermType_006.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermType_006.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermType_006.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPermType_006.Location = New System.Drawing.Point(80, 187)
        Me.lblPermType_006.Name = "lblPermType_006"
        Me.lblPermType_006.Size = New System.Drawing.Size(147, 13)
        Me.lblPermType_006.TabIndex = 195
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
        Me.InitializeComponentPart5()
    End Sub
End Class
