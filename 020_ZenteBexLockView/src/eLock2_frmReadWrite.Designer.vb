Partial Class eLock2_frmReadWrite
    Inherits DorteTia.VB6Library.VB6Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.
        'Do not modify it using the code editor.
        Call InitializeComponent()
        Me.lblGp = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblGp_000})
        Me.lblRSuper = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblRSuper_000})
        Me.lblSuper = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblSuper_000})
        Me.lblRU = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblRU_000})
        Me.lblDBslot = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblDBslot_000})
        Me.lblLockSlot = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblLockSlot_000})
        Me.lblU = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblU_000})
        Me.lblRAT = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblRAT_000})
        Me.lblAT = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblAT_000})
        Me.ObjectIsInitializing = False
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Public WithEvents imgSmall As DorteTia.VB6Library.VB6ImageList
    Public WithEvents tmrDelayRebuildSlots As DorteTia.VB6Library.VB6Timer
    Public WithEvents cmdUpdateNow As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdPrint As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents SSTab1 As DorteTia.VB6Library.VB6SSTab
    Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Label27 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label19 As DorteTia.VB6Library.VB6Label
    Public WithEvents lvLocks As DorteTia.VB6Library.VB6ListView
    Public WithEvents lvLocks_Control As System.Windows.Forms.ListView
    Public WithEvents SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents fraSlots As DorteTia.VB6Library.VB6Frame
    Public WithEvents lblGp_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblSlotGroupHdr As DorteTia.VB6Library.VB6Label
    Public WithEvents lblRSuper_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblSuper_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblRU_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblDBslot_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLockSlot_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label6 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label18 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblU_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label3 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblRAT_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblAT_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraHeader As DorteTia.VB6Library.VB6Frame
    Public WithEvents lblTotalUsers As DorteTia.VB6Library.VB6Label
    Public WithEvents lblTotalUsersDB As DorteTia.VB6Library.VB6Label
    Public WithEvents SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents fraAutoArchive As DorteTia.VB6Library.VB6Frame
    Public WithEvents cmdArchiveNow As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtAutoArchive As DorteTia.VB6Library.VB6TextBox
    Public WithEvents chkAutoArchive As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents lblLastArchive As DorteTia.VB6Library.VB6Label
    Public WithEvents Label14 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label9 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraATType As DorteTia.VB6Library.VB6Frame
    Public WithEvents optLock As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optUser As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents cmdEReport As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdViewTempLogs As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraLogList As DorteTia.VB6Library.VB6Frame
    Public WithEvents cmdViewArchive As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lstEntryLog As DorteTia.VB6Library.VB6ListBox
    Public WithEvents cmdViewAuditTrail As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdDeleteLockLog As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents Label8 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblListHeader As DorteTia.VB6Library.VB6Label
    Public WithEvents SSTab1_TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents imgSmall_Control As System.Windows.Forms.ImageList
#End Region
End Class
