' Exposes application settings as objects a property grid can show and edit, with the Browsable,
' Category, DisplayName and Description attributes controlling which rows appear and how they are
' grouped and labelled. Two stores sit behind the properties: EFI and incident keys go through
' SettingsHelper.DbGet/DbSet as strings, while the experimental form toggles go through
' My.Settings. No value is cached here, so each getter reads its store again and each setter
' writes straight through. Booleans in the string store are written as "True" or "False" and read
' back by exact comparison with "True".
Imports System.ComponentModel
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvupdate.Helpers

Public Class AppSettings

#Region "Settings"

    Const IsDev = False

    <Browsable(True)> _
    <Category("EFI")> _
    <DisplayName("Enabled")> _
    <Description("")> _
    Public ReadOnly Property IsEfiEnabled As Boolean
        Get
            ' Any stored value other than exactly "True" reads as disabled. Only InitEfi writes
            ' this key.
            Return SettingsHelper.DbGet("EFI_Init", "False") = "True"
        End Get
    End Property

    ''' <summary>
    ''' The getter returns an empty string when the key is absent, so callers must treat "" as "no
    ''' folder set". The setter stores whatever string it is given, with no path checking in this
    ''' class.
    ''' </summary>
    <Browsable(True)> _
    <Category("EFI")> _
    <DisplayName("Import Path")> _
    <Description("")> _
    Public Property EfiImportPath As String
        Get
            ' The "" default means a fresh store reads as an unset import path rather than
            ' failing.
            Return SettingsHelper.DbGet("EFI_ImportFolder", "")
        End Get
        Set(value As String)
            SettingsHelper.DbSet("EFI_ImportFolder", value)
        End Set
    End Property

    <Browsable(True)> _
    <Category("EFI")> _
    <DisplayName("Log Path")> _
    <Description("")> _
    Public Property EfiLogPath As String
        Get
            Return SettingsHelper.DbGet("EFI_LogFolder", "")
        End Get
        Set(value As String)
            SettingsHelper.DbSet("EFI_LogFolder", value)
        End Set
    End Property

    ''' <summary>
    ''' These toggles live in My.Settings, not the string store, so they are stored separately from
    ''' the EFI and incident keys and hold real Booleans with no string conversion.
    ''' </summary>
    <Browsable(True)> _
    <Category("Experimental")> _
    <DisplayName("Proxilator Form")> _
    <Description("Enable/disable proxilator form.")> _
    Public Property EnableProxilatorForm As Boolean
        Get
            Return My.Settings.aProxilatorForm
        End Get
        Set(value As Boolean)
            My.Settings.aProxilatorForm = value
        End Set
    End Property

    <Browsable(True)> _
    <Category("Experimental")> _
    <DisplayName("Operator Editor Form")> _
    <Description("Enable/disable operator editor form.")> _
    Public Property EnableOperatorEditorForm As Boolean
        Get
            Return My.Settings.aOperatorEditorForm
        End Get
        Set(value As Boolean)
            My.Settings.aOperatorEditorForm = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid but still settable from code.
    ''' </summary>
    <Browsable(False)> _
    <Category("Experimental")> _
    <DisplayName("BCP Form")> _
    <Description("Enable/disable BCP form.")> _
    Public Property EnableBcpForm As Boolean
        Get
            Return My.Settings.aBcpForm
        End Get
        Set(value As Boolean)
            My.Settings.aBcpForm = value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as the other experimental toggles: the property is a thin pass-through to one
    ''' My.Settings member, here aScanParamsForm.
    ''' </summary>
    <Browsable(True)> _
    <Category("Experimental")> _
    <DisplayName("Scan Params")> _
    <Description("Enable/disable scan params form.")> _
    Public Property EnableScanParamsForm As Boolean
        Get
            Return My.Settings.aScanParamsForm
        End Get
        Set(value As Boolean)
            My.Settings.aScanParamsForm = value
        End Set
    End Property

    <Browsable(True)> _
    <Category("Experimental")> _
    <DisplayName("Firmware Manager")> _
    <Description("Enable/disable firmware manager form.")> _
    Public Property EnableFirmwareManagerForm As Boolean
        Get
            Return My.Settings.aFirmwareManager
        End Get
        Set(value As Boolean)
            My.Settings.aFirmwareManager = value
        End Set
    End Property

    <Browsable(True)> _
    <Category("Experimental")> _
    <DisplayName("Lock Audit Trail Form")> _
    <Description("Enable/disable lock audit trail form.")> _
    Public Property EnableLockAuditTrailForm As Boolean
        Get
            Return My.Settings.aLockAuditTrailForm
        End Get
        Set(value As Boolean)
            My.Settings.aLockAuditTrailForm = value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' The three nested objects are not created here, so they stay Nothing until assigned.
''' </summary>
Public Class NarcIdSettings
#Region "Data"

    ''' <summary>
    ''' These backing fields hold the nested objects as assigned. While a field is Nothing, its
    ''' property returns Nothing and the grid has nothing to expand for that row.
    ''' </summary>
    Private _IncidentSystemFwIndicators As NarcIdSettingsFwIndicators
    Private _IncidentSystemFwReasons As NarcIdSettingsFwReasons
    Private _Containers As NarcIdSettingsContainers

    ''' <summary>
    ''' Unlike the nested objects, this flag is not kept in a field and is read from the string
    ''' store on every access.
    ''' </summary>
    <Browsable(True)>
    <Category("Incident System")>
    <DisplayName("Enabled")>
    <Description("")>
    Public Property IsIncidentSystem As Boolean
        Get
            ' A missing key reads as disabled because the default is "False".
            Return SettingsHelper.DbGet("IncidentOn", "False") = "True"
        End Get
        Set(value As Boolean)
            ' Writing exactly "True" or "False" keeps the stored text in step with the getter's
            ' comparison, so a value set here reads back unchanged.
            SettingsHelper.DbSet("IncidentOn", If(value, "True", "False"))
        End Set
    End Property

    ''' <summary>
    ''' The nested object's Beep and Flash properties write to the store themselves, so editing them
    ''' in the grid takes effect without this setter being called.
    ''' </summary>
    <Browsable(True)>
    <Category("Incident System")>
    <DisplayName("At Lock Indicators")>
    <Description("If narc is missing, how should lock react?")>
    Public Property IncidentSystemFwIndicators As NarcIdSettingsFwIndicators
        Get
            Return _IncidentSystemFwIndicators
        End Get
        Set(value As NarcIdSettingsFwIndicators)
            _IncidentSystemFwIndicators = value
        End Set
    End Property

    <Browsable(True)>
    <Category("Incident System")>
    <DisplayName("At Lock Reasons")>
    Public Property IncidentSystemFwReasons As NarcIdSettingsFwReasons
        Get
            Return _IncidentSystemFwReasons
        End Get
        Set(value As NarcIdSettingsFwReasons)
            _IncidentSystemFwReasons = value
        End Set
    End Property

    <Browsable(True)>
    <Category("Containers")>
    <DisplayName("Containers")>
    Public Property Containers As NarcIdSettingsContainers
        Get
            Return _Containers
        End Get
        Set(value As NarcIdSettingsContainers)
            _Containers = value
        End Set
    End Property

#End Region
End Class

''' <summary>
''' Lets the grid expand this object into its Beep and Flash rows.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))>
Public Class NarcIdSettingsFwIndicators

    <Browsable(True)>
    <DisplayName("Beep")>
    Public Property Beep As Boolean
        Get
            ' The default is "True", so a missing key means enabled, unlike IncidentOn.
            Return SettingsHelper.DbGet("ALI-Beep", "True") = "True"
        End Get
        Set(value As Boolean)
            ' Writes the same two literals the getter compares against, so toggling Beep off
            ' stores "False" and the "True" default no longer applies.
            SettingsHelper.DbSet("ALI-Beep", If(value, "True", "False"))
        End Set
    End Property

    <Browsable(True)>
    <DisplayName("Flash")>
    Public Property Flash As Boolean
        Get
            ' Also defaults to enabled when the key is missing.
            Return SettingsHelper.DbGet("ALI-Flash", "True") = "True"
        End Get
        Set(value As Boolean)
            SettingsHelper.DbSet("ALI-Flash", If(value, "True", "False"))
        End Set
    End Property

    ''' <summary>
    ''' Text shown on the collapsed grid row. It is empty when both indicators are off.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Each call reads both keys from the store again, so the summary reflects the current
        ' stored values. Example: Beep True and Flash False give "Beep". Both True give "Beep,
        ' Screen Flash". Both False give an empty list, which joins to "".
        Dim indicators As New List(Of String)
        If Beep Then indicators.Add("Beep")
        ' The label differs from the property's display name "Flash", so the collapsed row reads
        ' "Screen Flash".
        If Flash Then indicators.Add("Screen Flash")
        Return String.Join(", ", indicators)
    End Function

End Class
