' Holds the form's state as fields: three Short constants, seven Boolean flags and Public control
' arrays that group option buttons, check boxes, text boxes and labels, none of them initialized
' here.
Option Strict Off
Option Explicit On

Imports LockView.Basic
Imports DorteTia
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary
Imports TableDef = DorteTia.VB6Library.TableDef
Imports RecordsetAbsolutePositionEnum = DorteTia.VB6Library.RecordsetAbsolutePositionEnum
Imports Constraint = DorteTia.VB6Library.Constraint
Imports DataReturnEnum = DorteTia.VB6Library.DataReturnEnum
Imports LockView.Support

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmMsgServiceConfig
	Inherits DorteTia.VB6Library.VB6Form

	''' <summary>
	''' Being Const, these values are fixed at compile time and can appear in constant expressions,
	''' so changing one changes every use of it.
	''' </summary>
	Const MaxRecipnameChars As Short = 38
	Const MaxDevicesChars As Short = 23
	Const ReciplstWidthPerChar As Short = 117

	''' <summary>
	''' Each flag starts as False, the Boolean default, until code of the class sets it.
	''' </summary>
	Dim _activated As Boolean
	Dim _addReport As Boolean
	Dim _changeGlobal As Boolean
	Dim _changeReport As Boolean
	Dim _changeTechnical As Boolean
	Dim _resetNextStartTime As Boolean
	Dim _techConfigured As Boolean

	''' <summary>
	''' With no initializer, these control array fields are Nothing until assigned, so reading one
	''' before that raises a null reference error.
	''' </summary>
	Public optEmailSvc As VB6ControlArray(Of VB6OptionButton)
	Public chktypeFormat As VB6ControlArray(Of VB6CheckBox)
	Public optFreq As VB6ControlArray(Of VB6OptionButton)
	Public txtAlertRepeatMins As VB6ControlArray(Of VB6TextBox)
	Public txtAlertRepeatTimes As VB6ControlArray(Of VB6TextBox)
	Public Label8 As VB6ControlArray(Of VB6Label)
	Public Label13 As VB6ControlArray(Of VB6Label)
	Public chkEscalate As VB6ControlArray(Of VB6CheckBox)
	Public Label14 As VB6ControlArray(Of VB6Label)
	Public Label12 As VB6ControlArray(Of VB6Label)
	Public Label7 As VB6ControlArray(Of VB6Label)
	Public Label5 As VB6ControlArray(Of VB6Label)
	Public Label1 As VB6ControlArray(Of VB6Label)
	Public Label2 As VB6ControlArray(Of VB6Label)
	Public Label3 As VB6ControlArray(Of VB6Label)
	Public Label16 As VB6ControlArray(Of VB6Label)

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

End Class
