' Declares the shared state of a designer-generated partial form class that inherits VB6Form:
' event-bound frame and text box controls, string constants, public and private state fields, and
' indexed groups of VB6-style controls. Its fields start at their language defaults until other
' code assigns them.
Imports DorteTia.VB6Library
Imports DorteTia.VBPowerPack
Imports DevExpress.XtraEditors
Imports IxlaLix.Product
Imports ZenteBex.JColDLL
Imports ZenteBex.lvupdate

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class eLock2_frmLockUser
    Inherits VB6Form

#Region "Declarations"

    ''' <summary>
    ''' WithEvents lets methods of this class handle these controls' events through Handles clauses.
    ''' </summary>
    Friend WithEvents fraNugentOrSRVSpecific As VB6Frame
    Friend WithEvents txtNugentOrSRVRelockWarning As VB6TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region

#Region "Global-form declarations"

    ''' <summary>
    ''' As Const members these are shared, so code can read them through the class name without an
    ''' instance.
    ''' </summary>
    Public Const NoAccess = "No Access"
    Public Const NodeLatch = "latch"
    Public Const NodeSlave = "slave"
    Public Const NoRestrictions = "No Restrictions"
    Public Const SortLock = "lock"
    Public Const SortUser = "user"
    ''' <summary>
    ''' Integer and Byte fields start at zero, and Boolean flags start at False.
    ''' </summary>
    Public PendingDTRID As Integer
    Public PendingGroupID As Integer
    Public CurrentDTRID As Integer
    Public CurrentGroupID As Integer
    Public LockType As Byte
    Public UsersNeedRefresh As Boolean
    Private _codeClicked As Boolean
    Private _codedSwitchBack As Boolean
    Private _currentUserId As Long
    Private _highlightIdx As Integer
    Private _inInLstLocks As Boolean
    Private _isAddingLock As Boolean
    Private _isEditingGroup As Boolean
    Private _isToolTip As Boolean
    Private _subFormOpen As Boolean
    ''' <summary>
    ''' These two cTvMultiSel fields, and _product, stay Nothing until assigned.
    ''' </summary>
    Private _selAccess As cTvMultiSel
    Private _selNoAccess As cTvMultiSel
    Private _product As ILock

    ''' <summary>
    ''' Each VB6ControlArray groups controls of one type, which are reached by index.
    ''' </summary>
    Public lblSlaveRow As VB6ControlArray(Of VB6Label)
    Public lbl10 As VB6ControlArray(Of VB6Label)
    Public txtToTime As VB6ControlArray(Of VB6MaskEdBox)
    Public txtFromTime As VB6ControlArray(Of VB6MaskEdBox)
    Public cmbFromTime As VB6ControlArray(Of VB6ComboBox)
    Public chkSetTime As VB6ControlArray(Of VB6CheckBox)
    Public cmbToTime As VB6ControlArray(Of VB6ComboBox)
    Public chkAllDay As VB6ControlArray(Of VB6CheckBox)
    Public lblDayAfter As VB6ControlArray(Of VB6Label)
    Public LinePRIRALIX As VB6ControlArray(Of VB6LinePP)
    Public lblNotAvail As VB6ControlArray(Of VB6Label)

#End Region

End Class
