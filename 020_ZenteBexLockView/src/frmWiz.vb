' Declares the fields of a partial form class that inherits VB6Form. These fields are shared by
' every part of the partial class. Option Strict Off lets the class use late binding and implicit
' narrowing conversions.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports JCOLDLL = ZenteBex.JColDLL.jCollection
Imports DorteTia.VB6Library
Imports VB6 = DorteTia.VB6Library


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmWiz
    Inherits DorteTia.VB6Library.VB6Form

#Region "Global Variables"
    ''' <summary>
    ''' At class level, Dim declares Private fields. Both Booleans are False until assigned.
    ''' </summary>
    Dim bActive As Boolean
    Dim bAutoClicked As Boolean
    ''' <summary>
    ''' Unlike the fields around it, this is Public, so code outside the form can read or set it. It
    ''' defaults to False.
    ''' </summary>
    Public bNetOn As Boolean

    ''' <summary>
    ''' These are two separate instances of the same type. Both stay Nothing until assigned, so each
    ''' must be created before any member is called on it.
    ''' </summary>
    Dim cTVMSAccess As cTvMultiSel
    Dim cTVMSNoAccess As cTvMultiSel

#End Region

#Region "Designer"

    ''' <summary>
    ''' Each VB6ControlArray field groups controls of one type, reached by index. All are Public and
    ''' stay Nothing until assigned.
    ''' </summary>
    Public Label34 As VB6ControlArray(Of VB6Label)
    Public Label10 As VB6ControlArray(Of VB6Label)
    Public txtSL As VB6ControlArray(Of VB6TextBox)
    Public chkSU As VB6ControlArray(Of VB6CheckBox)
    Public lblPermType As VB6ControlArray(Of VB6Label)
    Public Label5 As VB6ControlArray(Of VB6Label)
    Public Label6 As VB6ControlArray(Of VB6Label)
    Public Label9 As VB6ControlArray(Of VB6Label)
    Public opt As VB6ControlArray(Of VB6OptionButton)
    Public cmdSumEdit As VB6ControlArray(Of VB6CommandButton)
    Public lblSumDescr As VB6ControlArray(Of VB6Label)
    Public lblSumVal As VB6ControlArray(Of VB6Label)
    Public lbl10 As VB6ControlArray(Of VB6Label)
    Public cmdFraLst As VB6ControlArray(Of VB6CommandButton)
    Public lbl8 As VB6ControlArray(Of VB6Label)
    Public txtLanTimeMM As VB6ControlArray(Of VB6TextBox)
    Public txtLanTimeHH As VB6ControlArray(Of VB6TextBox)
    Public lblLanTimes As VB6ControlArray(Of VB6Label)
    Public lblLanMins As VB6ControlArray(Of VB6Label)
    Public lblC As VB6ControlArray(Of VB6Label)
    Public chkAllDay As VB6ControlArray(Of VB6CheckBox)
    Public chkSetTime As VB6ControlArray(Of VB6CheckBox)
    Public txtToTime As VB6ControlArray(Of VB6MaskEdBox)
    Public txtFromTime As VB6ControlArray(Of VB6MaskEdBox)
    Public cmbToTime As VB6ControlArray(Of VB6ComboBox)
    Public cmbFromTime As VB6ControlArray(Of VB6ComboBox)
    Public lblDayAfter As VB6ControlArray(Of VB6Label)
    Public lblNotAvail As VB6ControlArray(Of VB6Label)
    Public txt As VB6ControlArray(Of VB6TextBox)
    Public lblRt As VB6ControlArray(Of VB6Label)
    Public lblLt As VB6ControlArray(Of VB6Label)
    Public Label7 As VB6ControlArray(Of VB6Label)
    Public cmb As VB6ControlArray(Of VB6ComboBox)
    Public lblCmb As VB6ControlArray(Of VB6Label)
    Public cmd As VB6ControlArray(Of VB6CommandButton)
    Public lblCmd As VB6ControlArray(Of VB6Label)
    Public cmdEvent As VB6ControlArray(Of VB6CommandButton)
    Public cmdYN As VB6ControlArray(Of VB6CommandButton)

    ''' <summary>
    ''' This Private container holds the form's components. It stays Nothing until assigned.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#End Region

End Class
