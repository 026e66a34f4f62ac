<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmMsgRecipConfig
    Inherits DorteTia.VB6Library.VB6Form

    Private Const IconGlobe As String = "Globe"
    Private Const IconBlank As String = "Blank"
    Private Const NotAvailable As String = "Not Available"
    Private Tt As cTooltip
    Private txtToTimeSelectedDone As Boolean
    Private txtFromTimeSelectedDone As Boolean

    Public optLockRecip As DorteTia.VB6Library.VB6ControlArray(Of Global.DorteTia.VB6Library.VB6OptionButton)
    Public Label1 As DorteTia.VB6Library.VB6ControlArray(Of Global.DorteTia.VB6Library.VB6Label)
    Public optLevel As DorteTia.VB6Library.VB6ControlArray(Of Global.DorteTia.VB6Library.VB6OptionButton)
    Public chkSetTime As DorteTia.VB6Library.VB6ControlArray(Of Global.DorteTia.VB6Library.VB6CheckBox)
    Public chkAllDay As DorteTia.VB6Library.VB6ControlArray(Of Global.DorteTia.VB6Library.VB6CheckBox)
    Public txtToTime As DorteTia.VB6Library.VB6ControlArray(Of Global.DorteTia.VB6Library.VB6MaskEdBox)
    Public txtFromTime As DorteTia.VB6Library.VB6ControlArray(Of Global.DorteTia.VB6Library.VB6MaskEdBox)
    Public cmbFromTime As DorteTia.VB6Library.VB6ControlArray(Of Global.DorteTia.VB6Library.VB6ComboBox)
    Public cmbToTime As DorteTia.VB6Library.VB6ControlArray(Of Global.DorteTia.VB6Library.VB6ComboBox)
    Public lblNotAvail As DorteTia.VB6Library.VB6ControlArray(Of Global.DorteTia.VB6Library.VB6Label)
    Public lblDayAfter As DorteTia.VB6Library.VB6ControlArray(Of Global.DorteTia.VB6Library.VB6Label)
    Public Label2 As DorteTia.VB6Library.VB6ControlArray(Of Global.DorteTia.VB6Library.VB6Label)
    Public Label3 As DorteTia.VB6Library.VB6ControlArray(Of Global.DorteTia.VB6Library.VB6Label)

    'WARNING: The following declaration is needed by the Upgrade Assistant
    'Do not move it to another location and do not change the Name or As clause.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblDaysNotice As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spinDaysNotice As DevExpress.XtraEditors.SpinEdit
End Class
