' Shows the scan settings held in an ImpinjScanParams object in a PropertyGrid on a form with
' Cancel and OK buttons. The settings start from built-in defaults, from an object the caller
' passes in, or from values parsed out of a hex string of 8-character command/data records.
' SetupLayout binds the grid to _obj, so whichever constructor ran decides what is shown, and
' every edit goes through the object's property setters. Attributes on ImpinjScanParams give each
' property its grid label and category, and name a converter that limits its choices to a
' drop-down list. The text-list converters translate between stored integer codes and the shared
' SpAntenna and SpRfMode tables on the form.
Namespace View.Forms
<System.ComponentModel.DesignerCategory("")>
Public Class ScanParamsForm
    Inherits FormTemplates.BaseFormTemplate
    ''' <summary>
    ''' The property grid is the only control on the form; SetupLayout binds it to _obj.
    ''' </summary>
    Private ReadOnly _pg As New PropertyGrid
    ''' <summary>
    ''' The grid sits under the key "_" in the single group named "Settings", which SetupLayout
    ''' hands to the layout.
    ''' </summary>
    Private ReadOnly _group1 As Dictionary(Of String, Control) = New Dictionary(Of String, Control) From {
            {"_", _pg}
        }
    Private ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
        {"Settings", _group1}
    }
    ''' <summary>
    ''' ScanTimeMax is listed before ScanTimeMin and ScanTimeAddeedAfterNewTag because their setters
    ''' compare against it. If max were still 0, setting min to 5 would throw a ValidationException
    ''' while the field is being built.
    ''' </summary>
    Private ReadOnly _obj As New ImpinjScanParams() With {
        .AntennaPower = 3,
        .Antennas = 1,
        .TagPopulation = 16,
        .TagDataConfirmation = 3,
        .ScanTimeMax = 60,
        .ScanTimeMin = 5,
        .ScanTimeAddeedAfterNewTag = 2,
        .RfMode = 1,
        .Session = 1,
        .SearchMode = 1
    }

    ''' <summary>
    ''' These are shared code-to-text tables: each key is the integer stored on ImpinjScanParams,
    ''' and each value is the text the grid shows. The converters map both ways, and ConvertFrom
    ''' returns the key of the first matching text, so the texts must stay unique.
    ''' </summary>
    Public Shared ReadOnly SpAntenna As New Dictionary(Of Integer, String) From {
        {0, "Both"},
        {1, "Antenna 1 only"},
        {2, "Antenna 2 only"}
    }

    Public Shared ReadOnly SpRfMode As New Dictionary(Of Integer, String) From {
        {0, "Auto (Defaults to mode 1)"},
        {1, "Dense Reader Mode profile for FCC operation"},
        {2, "Dense Reader Mode profile for ETSI operation"},
        {3, "Fast mode: reduced sensitivity and noise immunity"},
        {4, "Sensitive mode: reduced speed and reduced noise immunity"}
    }

    Public Shared ReadOnly SpSession As New Dictionary(Of Integer, String) From {
        {0, "0 - Flag Persist: Energized=Indef; Not energized=None"},
        {1, "1 - Flag Persist: 0.5 to 5 secs"},
        {2, "2 - Flag Persist: Energized, Indef; Not energized= 2 secs min"},
        {3, "3 - Flag Persist: Energized, Indef; Not energized= 2 secs min"}
    }

    ''' <summary>
    ''' Keys 4 to 19 are what the string constructor produces from device codes 240 to 255, since it
    ''' subtracts 236 from them.
    ''' </summary>
    Public Shared ReadOnly SpSearchMode As New Dictionary(Of Integer, String) From {
        {0, "Auto"},
        {1, "Dual Target"},
        {2, "Single Target A -> B"},
        {3, "Single Target B -> A"},
        {4, "Enable 1 extra switch"},
        {5, "Enable 2 extra switches"},
        {6, "Enable 3 extra switches"},
        {7, "Enable 4 extra switches"},
        {8, "Enable 5 extra switches"},
        {9, "Enable 6 extra switches"},
        {10, "Enable 7 extra switches"},
        {11, "Enable 8 extra switches"},
        {12, "Enable 9 extra switches"},
        {13, "Enable 10 extra switches"},
        {14, "Enable 11 extra switches"},
        {15, "Enable 12 extra switches"},
        {16, "Enable 13 extra switches"},
        {17, "Enable 14 extra switches"},
        {18, "Enable 15 extra switches"},
        {19, "Enable 16 extra switches"}
    }

    ''' <summary>
    ''' Keeps the defaults set by the _obj field initializer.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The field initializer runs first and is then replaced. The grid edits this same instance, so
    ''' changes made in the grid land on the caller's object.
    ''' </summary>
    Public Sub New(obj As ImpinjScanParams)
        _obj = obj
    End Sub

    ''' <summary>
    ''' Builds the settings from a hex string made of 8-character records: 4 hex digits of command
    ''' followed by 4 hex digits of data.
    ''' </summary>
    Public Sub New(str As String)
        ' Max starts at 255 so that min and added-time records, which may be parsed before the max
        ' record, pass their setter checks. Properties with no record keep 0, and max stays 255 if
        ' the string has no FF01 record.
        Dim obj As New ImpinjScanParams() With {.ScanTimeMax = 255}
        For I = str.Length - 8 To str.Length Mod 8 Step -8
            'group to bytes
            Dim C = str.Substring(I, 4) 'command
            Dim D = str.Substring(I + 4, 4) 'data
            'parse the parameters
            Select Case C
                Case "0031" 'Antenna Power
                    ' The data holds hundredths, so a data word of 3000 becomes an antenna power
                    ' of 30.
                    obj.AntennaPower = Convert.ToUInt16(D, 16) / 100
                Case "0040" 'Tag Population
                    obj.TagPopulation = Convert.ToUInt16(D, 16)
                Case "FF03" 'Tag Data Confirmation
                    obj.TagDataConfirmation = Convert.ToUInt16(D, 16)
                Case "FF01" 'ScanTimeMax
                    ' The seconds sit in the high byte: data 0x3C00 (15360) / 256 = 60. The Double
                    ' result is rounded when it is stored into the Integer property.
                    obj.ScanTimeMax = Convert.ToUInt16(D, 16) / 256
                Case "FF00" 'ScanTimeMin
                    ' This goes through the setter, so the value must not exceed the max known at
                    ' this point in the loop.
                    obj.ScanTimeMin = Convert.ToUInt16(D, 16) / 256
                Case "FF02" 'ScanTimeAfterNewTag
                    obj.ScanTimeAddeedAfterNewTag = Convert.ToUInt16(D, 16) / 256
                Case "00D0" 'RfMode
                    obj.RfMode = Convert.ToUInt16(D, 16)
                Case "0042" 'Session
                    obj.Session = Convert.ToUInt16(D, 16)
                Case "FF80" 'Antennas
                    obj.Antennas = Convert.ToUInt16(D, 16)
                Case "0043" 'SearchMode
                    Dim sm = Convert.ToUInt16(D, 16)
                    ' Codes 0 to 3 are kept as they are; higher codes are shifted down by 236, so
                    ' 240 becomes 4 and 255 becomes 19, matching the SpSearchMode keys.
                    obj.SearchMode = If(sm < 4, sm, sm - 236)
            End Select
        Next
        ' The finished object replaces the one from the field initializer, so none of those
        ' defaults survive.
        _obj = obj
    End Sub

    Public Overrides ReadOnly Property Title As String
        Get
            Return "Impinj Scan Params"
        End Get
    End Property

    Public Overrides ReadOnly Property InitSize As Size
        Get
            Return New Size(600, 600)
        End Get
    End Property

    Public Overrides Sub SetupLayout()
        ' Places the single "Settings" group and the Cancel and OK buttons before the grid is
        ' bound to the settings object.
        View.Layouts.TopDownFillGroupLayout.Init(Lc, _groups, Nothing, False)
        View.Layouts.TopDownFillGroupLayout.AssignButtons(Lc, {Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.OK})
        Controls.Add(Lc)
        _pg.CommandsVisibleIfAvailable = True
        _pg.Text = "Impinj"
        ' From here on, the grid reads and writes _obj's properties in place, showing them through
        ' the converters named by the attributes.
        _pg.SelectedObject = _obj
    End Sub

    Private Sub MeLoad(sender As Object, e As EventArgs) Handles Me.Load
    End Sub

    Private Sub MeShown(sender As Object, e As EventArgs) Handles Me.Shown
    End Sub

    Private Sub MeUnload(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    Private Sub MeClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub
End Class

''' <summary>
''' Holds one set of scan settings. The attributes tell the PropertyGrid how to label, group and
''' convert each property.
''' </summary>
Public Class ImpinjScanParams
    ''' <summary>
    ''' Setters only store their value, except the two that check against the current _ScanTimeMax.
    ''' </summary>
    Private _AntennaPower As Double
    Private _Antennas As Integer
    Private _TagPopulation As Integer
    Private _TagDataConfirmation As Integer
    Private _ScanTimeMax As Integer
    Private _ScanTimeMin As Integer
    Private _ScanTimeAddeedAfterNewTag As Integer
    Private _RfMode As Integer
    Private _Session As Integer
    Private _SearchMode As Integer
    Private _Extras As String

    ''' <summary>
    ''' The grid offers only AntennaConverter's half-step list from 0 to 31.5. The Range attribute
    ''' is metadata that the setter does not check.
    ''' </summary>
    <System.ComponentModel.DataAnnotations.Range(0, 31, ErrorMessage:="Value is too long")>
    <System.ComponentModel.DisplayName("Antenna Power")>
    <System.ComponentModel.Description("In dbm")>
    <System.ComponentModel.Category("Antenna")>
    <System.ComponentModel.TypeConverter(GetType(AntennaConverter))>
    Public Property AntennaPower As Double
        Get
            Return _AntennaPower
        End Get
        Set(value As Double)
            _AntennaPower = value
        End Set
    End Property

    ''' <summary>
    ''' Stores a SpAntenna key; the grid shows its text, so the default of 1 appears as "Antenna 1
    ''' only".
    ''' </summary>
    <System.ComponentModel.Description("Antennas")>
    <System.ComponentModel.Category("Antenna")>
    <System.ComponentModel.TypeConverter(GetType(AntennaModeConverter))>
    Public Property Antennas As Integer
        Get
            Return _Antennas
        End Get
        Set(value As Integer)
            _Antennas = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Tag Population")>
    <System.ComponentModel.Description("Tags")>
    <System.ComponentModel.Category("Tags")>
    <System.ComponentModel.TypeConverter(GetType(TagsConverter))>
    Public Property TagPopulation As Integer
        Get
            Return _TagPopulation
        End Get
        Set(value As Integer)
            _TagPopulation = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Tag Data Confirmation")>
    <System.ComponentModel.Description("Repeat reads")>
    <System.ComponentModel.Category("Tags")>
    <System.ComponentModel.TypeConverter(GetType(TagConfConverter))>
    Public Property TagDataConfirmation As Integer
        Get
            Return _TagDataConfirmation
        End Get
        Set(value As Integer)
            _TagDataConfirmation = value
        End Set
    End Property

    ''' <summary>
    ''' Lowering this value does not recheck ScanTimeMin or ScanTimeAddeedAfterNewTag against it.
    ''' </summary>
    <System.ComponentModel.DisplayName("Scan Time Max")>
    <System.ComponentModel.Description("In seconds")>
    <System.ComponentModel.Category("Scan Times")>
    <System.ComponentModel.TypeConverter(GetType(ScanMaxConverter))>
    Public Property ScanTimeMax As Integer
        Get
            Return _ScanTimeMax
        End Get
        Set(value As Integer)
            _ScanTimeMax = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Scan Time Min")>
    <System.ComponentModel.Description("In seconds")>
    <System.ComponentModel.Category("Scan Times")>
    <System.ComponentModel.TypeConverter(GetType(ScanMinConverter))>
    Public Property ScanTimeMin As Integer
        Get
            Return _ScanTimeMin
        End Get
        Set(value As Integer)
            ' The check uses the max at the moment of assignment, and equal is allowed: with max
            ' 60, a min of 60 is stored and 61 throws, leaving the old value.
            If value > _ScanTimeMax Then Throw New System.ComponentModel.DataAnnotations.ValidationException("Value can't exceed 'Scan Time Max'")
            _ScanTimeMin = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Scan Time Added After New Tag")>
    <System.ComponentModel.Description("In seconds")>
    <System.ComponentModel.Category("Scan Times")>
    <System.ComponentModel.TypeConverter(GetType(ScanMinConverter))>
    Public Property ScanTimeAddeedAfterNewTag As Integer
        Get
            Return _ScanTimeAddeedAfterNewTag
        End Get
        Set(value As Integer)
            ' This is the same rule as for ScanTimeMin: the value is compared with the current max
            ' only when it is set.
            If value > _ScanTimeMax Then Throw New System.ComponentModel.DataAnnotations.ValidationException("Value can't exceed 'Scan Time Max'")
            _ScanTimeAddeedAfterNewTag = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("RF Mode")>
    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("Other")>
    <System.ComponentModel.TypeConverter(GetType(RFConverter))>
    Public Property RfMode As Integer
        Get
            Return _RfMode
        End Get
        Set(value As Integer)
            _RfMode = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Session")>
    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("Other")>
    <System.ComponentModel.TypeConverter(GetType(SessionConverter))>
    Public Property Session As Integer
        Get
            Return _Session
        End Get
        Set(value As Integer)
            _Session = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Search Mode")>
    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("Other")>
    <System.ComponentModel.TypeConverter(GetType(SearchModeConverter))>
    Public Property SearchMode As Integer
        Get
            Return _SearchMode
        End Get
        Set(value As Integer)
            _SearchMode = value
        End Set
    End Property

    Public Sub New()
    End Sub
End Class

''' <summary>
''' Lets the grid show an integer antenna code as its SpAntenna text and turn a chosen text back
''' into the code. Exclusive standard values give a fixed drop-down list.
''' </summary>
Public Class AntennaModeConverter
    Inherits System.ComponentModel.StringConverter
    Public Sub New()
    End Sub
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Return New System.ComponentModel.TypeConverter.StandardValuesCollection(ScanParamsForm.SpAntenna.Select(Function(e) e.Value).ToArray)
    End Function
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function CanConvertFrom(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        Return (sourceType Is GetType(String))
    End Function
    Public Overrides Function ConvertFrom(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object) As Object
        Try
            ' FirstOrDefault with no match yields a default pair whose Key is 0, so unknown text
            ' becomes 0 ("Both"). The base converter is reached only if the comparison throws.
            Return ScanParamsForm.SpAntenna.FirstOrDefault(Function(e) e.Value = value).Key
        Catch ex As Exception
        End Try
        Return MyBase.ConvertFrom(context, culture, value)
    End Function
    Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
        Return destinationType Is GetType(String)
    End Function
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        Try
            ' A code missing from the table throws KeyNotFoundException, which is caught. The base
            ' converter then returns the value's ToString, so code 5 would show as "5".
            Return ScanParamsForm.SpAntenna(CInt(value))
        Catch ex As Exception
        End Try
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class

''' <summary>
''' Offers antenna power as a fixed list of doubles; parsing typed text is left to DoubleConverter.
''' </summary>
Public Class AntennaConverter
    Inherits System.ComponentModel.DoubleConverter
    Public Sub New()
    End Sub
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Dim lst As New List(Of Double)
        For I = 0 To 31.5 Step 0.5
            lst.Add(I)
        Next
        Return New System.ComponentModel.TypeConverter.StandardValuesCollection(lst.ToArray)
    End Function
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Offers a fixed list of 990 tag counts, from 10 to 999; the default of 16 falls inside it.
''' </summary>
Public Class TagsConverter
    Inherits System.ComponentModel.Int32Converter
    Public Sub New()
    End Sub
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Dim lst As New List(Of Integer)
        For I = 10 To 999
            lst.Add(I)
        Next
        Return New System.ComponentModel.TypeConverter.StandardValuesCollection(lst.ToArray)
    End Function
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Offers ten repeat-read counts, from 0 to 9.
''' </summary>
Public Class TagConfConverter
    Inherits System.ComponentModel.Int32Converter
    Public Sub New()
    End Sub
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Dim lst As New List(Of Integer)
        For I = 0 To 9
            lst.Add(I)
        Next
        Return New System.ComponentModel.TypeConverter.StandardValuesCollection(lst.ToArray)
    End Function
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Works the same way as AntennaModeConverter, but over SpRfMode. Unknown text maps to key 0 ("Auto
''' (Defaults to mode 1)"), and an unknown code shows as its digits.
''' </summary>
Public Class RFConverter
    Inherits System.ComponentModel.StringConverter
    Public Sub New()
    End Sub
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Return New System.ComponentModel.TypeConverter.StandardValuesCollection(ScanParamsForm.SpRfMode.Select(Function(e) e.Value).ToArray)
    End Function
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function CanConvertFrom(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        Return (sourceType Is GetType(String))
    End Function
    Public Overrides Function ConvertFrom(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object) As Object
        Try
            ' FirstOrDefault returns Key 0 when no text matches.
            Return ScanParamsForm.SpRfMode.FirstOrDefault(Function(e) e.Value = value).Key
        Catch ex As Exception
        End Try
        Return MyBase.ConvertFrom(context, culture, value)
    End Function
    Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
        Return destinationType Is GetType(String)
    End Function
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        Try
            Return ScanParamsForm.SpRfMode(CInt(value))
        Catch ex As Exception
        End Try
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class

''' <summary>
''' Offers 251 whole seconds, from 5 to 255; the top matches the max that the string constructor
''' starts from.
''' </summary>
Public Class ScanMaxConverter
    Inherits System.ComponentModel.Int32Converter
    Public Sub New()
    End Sub
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Dim lst As New List(Of Integer)
        For I = 5 To 255
            lst.Add(I)
        Next
        Return New System.ComponentModel.TypeConverter.StandardValuesCollection(lst.ToArray)
    End Function
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Offers 1 to 255 seconds for both ScanTimeMin and ScanTimeAddeedAfterNewTag. The list does not
''' follow the current max, so values above it are rejected by their setters instead.
''' </summary>
Public Class ScanMinConverter
    Inherits System.ComponentModel.Int32Converter
    Public Sub New()
    End Sub
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Dim lst As New List(Of Integer)
        For I = 1 To 255
            lst.Add(I)
        Next
        Return New System.ComponentModel.TypeConverter.StandardValuesCollection(lst.ToArray)
    End Function
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

End Namespace
