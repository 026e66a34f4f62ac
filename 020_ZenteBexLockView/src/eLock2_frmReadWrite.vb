' Holds the fields of a designer-generated form: fixed display strings, lock settings, an array of
' slots, label control arrays and a vertical scroll bar.
Imports DorteTia.VB6Library
Imports ZenteBex.VB6Winsock

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class eLock2_frmReadWrite
    Inherits VB6Form

    ''' <summary>
    ''' These display strings are compile-time constants, so their literal values are placed
    ''' directly wherever they are used.
    ''' </summary>
    Private Const Blank As String = "-BLANK-"
    Private Const Disabled As String = "Disabled"
    Private Const Na As String = "NA"
    Private Const Never As String = "Never"
    Private Const No As String = "NO"
    Private Const Qq As String = "??"
    Private Const Yes As String = "YES"
    Private Const NumOfBoxes As Short = 24
    Private _lockType As Byte
    Private _lockUserLimit As Integer
    Private _maxRowsDisplayable As Short
    Private _product As IxlaLix.Product.ILock
    Private _slotNumDigits As Integer
    ''' <summary>
    ''' Declared without bounds, so the array stays Nothing until it is given a size; reading it
    ''' before then fails.
    ''' </summary>
    Private _slots() As Slot
    Public lblGp As VB6ControlArray(Of VB6Label)
    Public lblRSuper As VB6ControlArray(Of VB6Label)
    Public lblSuper As VB6ControlArray(Of VB6Label)
    Public lblRU As VB6ControlArray(Of VB6Label)
    Public lblDBslot As VB6ControlArray(Of VB6Label)
    Public lblLockSlot As VB6ControlArray(Of VB6Label)
    Public lblU As VB6ControlArray(Of VB6Label)
    Public lblRAT As VB6ControlArray(Of VB6Label)
    Public lblAT As VB6ControlArray(Of VB6Label)

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets methods with a Handles clause receive this scroll bar's events.
    ''' </summary>
    Friend WithEvents vsbSlots As DevExpress.XtraEditors.VScrollBar
End Class
