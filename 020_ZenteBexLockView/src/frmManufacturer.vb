' Declares the fields and constants of a manufacturer form's partial class: two ADO connections,
' the SQL text that reads the Locks and Presets tables, the lock list and its default indexes, and
' the form's control references. Three serial-number fields keep the value read from the database
' apart from values taken through Smart Paste and mouse-over. Option Strict Off allows late
' binding and implicit narrowing conversions across the class.
Option Strict Off
Option Explicit On

Imports DorteTia.VBLibrary
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraRichEdit
Imports lvSysParamUtil
Imports ZenteBex.LockView.Helpers
Imports JHDll


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmManufacturer
	Inherits DorteTia.VB6Library.VB6Form
#Region " Private Declarations "
    Private _snOriginal As String   'original serial number read from database before edit (X-Reference)
    Private _snSmart As String      'serial number based on Smart Paste
    Private _snTransient As String  'serial number based on transient mouse over of textbox
	
	Private Const BarcodeSeed As String = "FFFFFFFFFFFFFFFF"
	Private Const ModeAdministrate As String = "Administrate Mode"
	Private Const ModeProduction As String = "Production Mode"
	Private Const Na As String = "NA"
	Private Const NoneSelected As String = "None Selected"
	Private Const PatternTestLabel As String = "Aa a+ a_c a_c+ d be G a_m f F n1 n2 n3"
	Private Const SetupDatabase As String = "PLEASE SETUP DATABASE"
	Private Const Unknown As String = "Unknown"
    ''' <summary>
    ''' Index in locks (and in cmbLocks) of the lock chosen by default; DortatroDefaultArylockIndex
    ''' below is the one used when IsDortaTroSystem is set (see SelectDefaultLock).
    ''' </summary>
    Private Const ElockDefaultArylockIndex As Integer = 13
    Private Const MaxCharsLandscape As Short = 140
    Private Const MaxRowsLandscape As Short = 60
    Private Const DortatroDefaultArylockIndex As Integer = 16
	
	''' <summary>
	''' The AS aliases rename raw columns for the result set, e.g. REG_Reset comes back as [MAC
	''' Addr] and ALL_Reset as [Setup Code]. CDATE turns each of the three date columns into a date
	''' value. The text ends with a space after FROM Locks, so any clause appended to it stays a
	''' separate token.
	''' </summary>
	Private Const SelectFromLocks As String = "SELECT " & _
        "SerialNumber, " & _
        "PassCode, " & _
        "REG_Reset as [MAC Addr]," & _
        "ALL_Reset as [Setup Code], " & _
        "MasterKey, " & _
        "MasterKey_Supervisor as [MK Super], " & _
        "Company," & _
        "CDATE(CompanyShipDate) as [Ship Date], " & _
        "CDATE(ManufactureDate) as [Manuf Date], " & _
        "CDATE(FirmwareDate) as [FW Date]," & _
        "PresetID as [Config ID], " & _
        "PresetDbPath as [Config DB], " & _
        "FirmwareState as [FW Version] " & _
        "FROM Locks "
	''' <summary>
	''' Each preset row carries five user slots, User0 to User4, and each slot has a PIN, a type and
	''' a super flag. These columns are aliased in the same way as SelectFromLocks, while ID,
	''' PresetName and the other plain columns keep their own names.
	''' </summary>
	Private Const SelectFromPresets As String = "SELECT ID, PresetName, Description, " & _
        "DateModified, Archived, " & _
        "FRC AS [Setup Code], " & _
        "cmbFRC AS [SetupType]," & _
        "MK AS [MasterKey], " & _
        "cmbMK AS [Misc Vals], " & _
        "Random AS [Random MK], " & _
        "MKS AS [MK Super]," & _
        "carddevicesnap AS [Device DortaTro], " & _
        "Volume, Tilt, " & _
        "chklockout AS [Drawer Alarm], " & _
        "carddeviceel2 AS [Device eLock2], " & _
        "Locktype,poundnewuser AS [#NewUser], " & _
        "LockOut, Volts, sd AS [ShipDate], " & _
        "Customer, ReprintLabel, Labels AS [LabelType], " & _
        "AddUsers, " & _
        "User0 AS [User0 PIN], " & _
        "cmbuser0 AS [User0 Type], " & _
        "chkuser0 AS [User0 Super]," & _
        "User1 AS [User1 PIN], " & _
        "cmbuser1 AS [User1 Type], " & _
        "chkuser1 AS [User1 Super], " & _
        "User2 AS [User2 PIN], " & _
        "cmbuser2 AS [User2 Type], " & _
        "chkuser2 AS [User2 Super]," & _
        "User3 AS [User3 PIN], " & _
        "cmbuser3 AS [User3 Type], " & _
        "chkuser3 AS [User3 Super], " & _
        "User4 AS [User4 PIN], " & _
        "cmbuser4 AS [User4 Type], " & _
        "chkuser4 AS [User4 Super]," & _
        "AdjustTime, timeindex AS [Time Offset], " & _
        "PrintMode, PrintWhat, " & _
        "LockFamily, el2Family " & _
        "FROM Presets "

    ''' <summary>
    ''' This connection is held apart from _dbPresets, and each Locks row names its preset database
    ''' in PresetDbPath.
    ''' </summary>
    Private _dbManuf As DorteTia.LightODBC.ADOConnection
	Private _dbPresets As DorteTia.LightODBC.ADOConnection
	Private _isBadDb As Boolean
	Private _presetKey As Short
	Private _printMode As Short

    Public AbortFetch As Boolean
    Public NetTwice As Boolean
    Dim pr As DorteTia.VBPowerPack.VB6PrinterPP
    ''' <summary>
    ''' The order of this array must stay aligned with cmbLocks, because the default-lock index
    ''' constants above point into both.
    ''' </summary>
    Public locks() As LockInfo
    ''' <summary>
    ''' The Obsolete attribute flags every reference to this field with a warning that points to the
    ''' product concept, and Product below holds the lock as an ILock.
    ''' </summary>
    <Obsolete("Use product concept")>
    Public LockToBeProgrammed As LockInfo
    Public Product As IxlaLix.Product.ILock
    Public RfidScanner As Models.RfidScanner.IRfidScanner
    ''' <summary>
    ''' {0} is a composite-format slot, so formatting this pattern with UsbHidBcp gives
    ''' "#USBHIDLSMON UsbHidLsMonBcp".
    ''' </summary>
    Public Const UsbHidPattern As String = "#USBHIDLSMON {0}"
    Public Const UsbHidBcp As String = "UsbHidLsMonBcp"
    Public Const UsbHidStandard As String = "UsbHidLsMon"

    'Timers

    'Error Provider

    'Print dictionary

    'Firmware line

#End Region

    ''' <summary>
    ''' These VB6-style control arrays group labels under one name and address each label by its
    ''' index.
    ''' </summary>
    Public Label102 As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public lblTimeS As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public Label12 As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these WithEvents lets Handles clauses bind event handlers to the grid view and to
    ''' the two editors.
    ''' </summary>
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cmbLocks As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents chkAllowDowngrade As DevExpress.XtraEditors.CheckEdit
	
End Class
