' Declares entity classes that data annotations map to database tables: Lock, lsFirmware and
' lsLock. Lock is keyed by its serial number and holds its related groups, drug logs, inventories
' and latches as navigation collections. lsFirmware and lsLock each use a two-column composite key
' whose column order is fixed by Column(Order). The string constants pair each two-letter lock
' type code with a reader name. Each reader name matches the name of one of Lock's Boolean Reader_
' properties.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Public Class Lock
	Public Const TYPE_AC As String = "AC"
	Public Const TYPE_FC As String = "FC"
	Public Const TYPE_AB As String = "AB"
	Public Const TYPE_EB As String = "EB"
	Public Const TYPE_BA As String = "BA"
	Public Const TYPE_EA As String = "EA"

	Public Const READER_TYPE_PRX As String = "Reader_PRX"
	Public Const READER_TYPE_MAG As String = "Reader_MAG"
	Public Const READER_TYPE_BAR As String = "Reader_BAR"
	Public Const READER_TYPE_XBA As String = "Reader_XBA"
	Public Const READER_TYPE_KBD As String = "Reader_KBD"

	''' <summary>
	''' Maps each type code to the reader it implies. AC and FC both map to Reader_PRX, so the map
	''' has six keys but only five distinct values. Keys must stay unique, or the collection
	''' initializer throws when the instance is created.
	''' </summary>
	Private TYPES_MAP As New Dictionary(Of String, String) From {
		{TYPE_AC, READER_TYPE_PRX},
		{TYPE_FC, READER_TYPE_PRX},
		{TYPE_AB, READER_TYPE_MAG},
		{TYPE_EB, READER_TYPE_BAR},
		{TYPE_BA, READER_TYPE_XBA},
		{TYPE_EA, READER_TYPE_KBD}
	}

	''' <summary>
	''' Starts every navigation collection as an empty HashSet, so code can add related rows to a
	''' new Lock without a null check.
	''' </summary>
	Public Sub New()
		Me.AccessRightsGroups = New HashSet(Of AccessRightsGroup)()
		Me.DrugLogs = New HashSet(Of DrugLog)()
		Me.Inventories = New HashSet(Of Inventory)()
		Me.Latches = New HashSet(Of Latch)()
	End Sub

	''' <summary>
	''' MinLength and MaxLength together require a serial of exactly 16 characters. A 15-character
	''' serial fails validation.
	''' </summary>
	<Key, MinLength(16), MaxLength(16)>
	Public Property LockSN() As String
	<StringLength(50)>
	Public Property SV07_State() As String
	Public Property DrawerAlarm() As Boolean
	<Required>
	Public Property JCObject() As String
	<Required, StringLength(50)>
	Public Property LockName() As String
	<StringLength(50)>
	Public Property LockLocation() As String
	<StringLength(1)>
	Public Property LockType() As String
	Public Property LatchConfig() As Integer?
	<StringLength(50)>
	Public Property AudioVolume() As String
	<StringLength(50)>
	Public Property TiltSensitivity() As String
	<StringLength(2)>
	Public Property Voltage() As String
	Public Property Reader_KBD() As Boolean
	Public Property Reader_PRX() As Boolean
	Public Property Reader_MAG() As Boolean
	Public Property Reader_BAR() As Boolean
	Public Property Reader_XBA() As Boolean
	''' <summary>
	''' The collections are Overridable so an Entity Framework-style context can override them, for
	''' example to load related rows lazily.
	''' </summary>
	Public Overridable Property AccessRightsGroups() As ICollection(Of AccessRightsGroup)
	Public Overridable Property DrugLogs() As ICollection(Of DrugLog)
	Public Overridable Property Inventories() As ICollection(Of Inventory)
	Public Overridable Property Latches() As ICollection(Of Latch)
End Class

<Table("lsFirmware")>
Public Class lsFirmware
	''' <summary>
	''' codeID and Hardware together form the key. The same codeID may appear once per hardware
	''' value.
	''' </summary>
	<Key, Column(Order:=0), StringLength(36)>
	Public Property codeID() As String
	<Key, Column(Order:=1), StringLength(15)>
	Public Property Hardware() As String
	<Required, StringLength(63)>
	Public Property RevString() As String
	Public Property RevDate() As Date
	Public Property OK() As Boolean
	<Required>
	Public Property Code() As String
	<Required, StringLength(16)>
	Public Property ApplyTo() As String
End Class

Public Class lsLock
	''' <summary>
	''' RecordType and LockSN form the key. DatabaseGeneratedOption.None means callers must supply
	''' RecordType rather than the database generating it.
	''' </summary>
	<Key, Column(Order:=0), DatabaseGenerated(DatabaseGeneratedOption.None)>
	Public Property RecordType() As Int16

	<Key, Column(Order:=1), StringLength(50)>
	Public Property LockSN() As String
	''' <summary>
	''' PollTime and IsTime are nullable and may be empty. WasTime and UpdateTime always hold a
	''' date.
	''' </summary>
	Public Property PollTime() As Date?
	Public Property LockIs() As String
	Public Property IsTime() As Date?
	<Required>
	Public Property LockWas() As String
	Public Property WasTime() As Date
	Public Property UpdateTime() As Date
End Class
