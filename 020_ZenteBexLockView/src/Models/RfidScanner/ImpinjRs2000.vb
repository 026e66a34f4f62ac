' Holds the reader settings of an Impinj RS2000 scanner, shown for editing in a property grid and
' carried to and from the device as a hex string. Each setting is a field behind a property, and
' the four option settings store an integer key with its option table in a DictionaryValue.
' ToHexString writes the header record and then one 8-character record per setting: a 4-character
' code followed by a 4-character hex value. FromHexString reads such records into a new instance.
' Validation starts off; once EnableValidation(True) is called, ScanTimeMin and
' ScanTimeAddeedAfterNewTag are checked against the ScanTimeMax already set, so ScanTimeMax has to
' be assigned first.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Text
Imports IxlaLix.Extension
Imports IxlaLix.PropertyGrid.Converter

Namespace Models.RfidScanner
Public Class ImpinjRs2000
    Implements IRfidScanner

    ''' <summary>
    ''' Written as the first 8-character record of ToHexString output; when read back, its code part
    ''' "FEED" matches no case and is skipped.
    ''' </summary>
    Private Const Header = "FEED0001"

    ''' <summary>
    ''' Keys are the values sent under code FF80 and read back from it.
    ''' </summary>
    Public Shared ReadOnly AntennaOptions As New Dictionary(Of Integer, String) From {
        {0, "Both"},
        {1, "Antenna 1 only"},
        {2, "Antenna 2 only"}
    }

    Public Shared ReadOnly RfModeOptions As New Dictionary(Of Integer, String) From {
        {0, "Auto (Defaults to mode 1)"},
        {1, "Dense Reader Mode profile for FCC operation"},
        {2, "Dense Reader Mode profile for ETSI operation"},
        {3, "Fast mode: reduced sensitivity and noise immunity"},
        {4, "Sensitive mode: reduced speed and reduced noise immunity"}
    }

    Public Shared ReadOnly SessionOptions As New Dictionary(Of Integer, String) From {
        {0, "0 - Flag Persist: Energized=Indef; Not energized=None"},
        {1, "1 - Flag Persist: 0.5 to 5 secs"},
        {2, "2 - Flag Persist: Energized, Indef; Not energized= 2 secs min"},
        {3, "3 - Flag Persist: Energized, Indef; Not energized= 2 secs min"}
    }

    ''' <summary>
    ''' Keys 0 to 3 go on the wire unchanged, while keys 4 to 19 are shifted by 236 in ToHexString
    ''' and FromHexString.
    ''' </summary>
    Public Shared ReadOnly SearchModeOptions As New Dictionary(Of Integer, String) From {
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
    ''' False after construction, including the instances made by Clone and FromHexString, so their
    ''' setters accept any value until EnableValidation(True) is called.
    ''' </summary>
    Private _validate As Boolean
    Private _ScanTimeMin As Integer
    Private _ScanTimeAddeedAfterNewTag As Integer
    Private _AntennaPower As Double
    Private _Antennas As DictionaryValue
    Private _TagPopulation As Integer
    Private _TagDataConfirmation As Integer
    Private _ScanTimeMax As Integer
    Private _RfMode As DictionaryValue
    Private _Session As DictionaryValue
    Private _SearchMode As DictionaryValue

    ''' <summary>
    ''' Option settings start at key 1 and numeric settings at 0; SetDefault replaces all of them
    ''' with its own values.
    ''' </summary>
    Sub New()
        Antennas = New DictionaryValue(1, AntennaOptions)
        RfMode = New DictionaryValue(1, RfModeOptions)
        Session = New DictionaryValue(1, SessionOptions)
        SearchMode = New DictionaryValue(1, SearchModeOptions)
    End Sub

    ''' <summary>
    ''' The setter stores any value, and the range is carried only by the converter attributes.
    ''' ToHexString sends the power in hundredths, so 23 becomes 2300.
    ''' </summary>
    <DisplayName("Antenna Power")>
    <Description("In dbm.")>
    <Category("Antenna")>
    <TypeConverter(GetType(DoubleRangeConverter))>
    <DoubleRangeConverter(0, 31.5, 0.5)>
    Public Property AntennaPower As Double
        Get
            Return _AntennaPower
        End Get
        Set(value As Double)
            _AntennaPower = value
        End Set
    End Property

    <DisplayName("Antennas")>
    <Category("Antenna")>
    <TypeConverter(GetType(DictionaryConverter))>
    Public Property Antennas As DictionaryValue
        Get
            Return _Antennas
        End Get
        Set(value As DictionaryValue)
            _Antennas = value
        End Set
    End Property

    <DisplayName("Tag Population")>
    <Category("Tags")>
    <TypeConverter(GetType(Int32RangeConverter))>
    <Int32RangeConverter(10, 999)>
    Public Property TagPopulation As Integer
        Get
            Return _TagPopulation
        End Get
        Set(value As Integer)
            _TagPopulation = value
        End Set
    End Property

    <DisplayName("Tag Data Confirmation")>
    <Description("Repeat reads.")>
    <Category("Tags")>
    <TypeConverter(GetType(Int32RangeConverter))>
    <Int32RangeConverter(0, 9)>
    Public Property TagDataConfirmation As Integer
        Get
            Return _TagDataConfirmation
        End Get
        Set(value As Integer)
            _TagDataConfirmation = value
        End Set
    End Property

    ''' <summary>
    ''' Changing this does not recheck ScanTimeMin or ScanTimeAddeedAfterNewTag, so lowering it can
    ''' leave them above it.
    ''' </summary>
    <DisplayName("Scan Time Max")>
    <Description("In seconds.")>
    <Category("Scan Times")>
    <TypeConverter(GetType(Int32RangeConverter))>
    <Int32RangeConverter(5, 255)>
    Public Property ScanTimeMax As Integer
        Get
            Return _ScanTimeMax
        End Get
        Set(value As Integer)
            _ScanTimeMax = value
        End Set
    End Property

    <DisplayName("Scan Time Min")>
    <Description("In seconds.")>
    <Category("Scan Times")>
    <TypeConverter(GetType(Int32RangeConverter))>
    <Int32RangeConverter(1, 255)>
    Public Property ScanTimeMin As Integer
        Get
            Return _ScanTimeMin
        End Get
        Set(value As Integer)
            ' Compares with the current ScanTimeMax. With validation on and ScanTimeMax still 0 on
            ' a fresh instance, setting 5 throws ValidationException and the old value stays.
            If _validate AndAlso value > ScanTimeMax Then
                Throw New ValidationException("Value can't exceed 'Scan Time Max'")
            End If
            _ScanTimeMin = value
        End Set
    End Property

    <DisplayName("Scan Time Added After New Tag")>
    <Description("In seconds.")>
    <Category("Scan Times")>
    <TypeConverter(GetType(Int32RangeConverter))>
    <Int32RangeConverter(1, 255)>
    Public Property ScanTimeAddeedAfterNewTag As Integer
        Get
            Return _ScanTimeAddeedAfterNewTag
        End Get
        Set(value As Integer)
            If _validate AndAlso value > ScanTimeMax Then
                Throw New ValidationException("Value can't exceed 'Scan Time Max'")
            End If
            _ScanTimeAddeedAfterNewTag = value
        End Set
    End Property

    <DisplayName("RF Mode")>
    <Category("Other")>
    <TypeConverter(GetType(DictionaryConverter))>
    Public Property RfMode As DictionaryValue
        Get
            Return _RfMode
        End Get
        Set(value As DictionaryValue)
            _RfMode = value
        End Set
    End Property

    <DisplayName("Session")>
    <Category("Other")>
    <TypeConverter(GetType(DictionaryConverter))>
    Public Property Session As DictionaryValue
        Get
            Return _Session
        End Get
        Set(value As DictionaryValue)
            _Session = value
        End Set
    End Property

    <DisplayName("Search Mode")>
    <Category("Other")>
    <TypeConverter(GetType(DictionaryConverter))>
    Public Property SearchMode As DictionaryValue
        Get
            Return _SearchMode
        End Get
        Set(value As DictionaryValue)
            _SearchMode = value
        End Set
    End Property


    Public Function GetHeader() As String Implements IRfidScanner.GetHeader
        Return ""
    End Function

    Public Overrides Function ToString() As String
        Return "Impinj RS 2000"
    End Function

    ''' <summary>
    ''' Only sets the flag, so values already stored are not rechecked. Returns Me so calls can be
    ''' chained, e.g. New ImpinjRs2000().EnableValidation(True).SetDefault().
    ''' </summary>
    Public Function EnableValidation(enable As Boolean) As IRfidScanner Implements IRfidScanner.EnableValidation
        _validate = enable
        Return Me
    End Function

    ''' <summary>
    ''' Sets ScanTimeMax (60) before ScanTimeMin (5) and ScanTimeAddeedAfterNewTag (2), so both pass
    ''' the check when validation is on.
    ''' </summary>
    Public Function SetDefault() As IRfidScanner Implements IRfidScanner.SetDefault
        AntennaPower = 23
        Antennas = New DictionaryValue(0, AntennaOptions)
        TagPopulation = 16
        TagDataConfirmation = 3
        ScanTimeMax = 60
        ScanTimeMin = 5
        ScanTimeAddeedAfterNewTag = 2
        RfMode = New DictionaryValue(0, RfModeOptions)
        Session = New DictionaryValue(2, SessionOptions)
        SearchMode = New DictionaryValue(1, SearchModeOptions)

        Return Me
    End Function


    ''' <summary>
    ''' Leaves Me unchanged. It builds and returns a new instance with validation off, starting from
    ''' constructor values with ScanTimeMax 255, and overwrites only the settings whose codes
    ''' appear. A Nothing string throws on str.Length, and a value that is not hex throws from
    ''' Convert.ToUInt16.
    ''' </summary>
    Public Function FromHexString(str As String) As IRfidScanner Implements IRfidScanner.FromHexString
        Dim ret As New ImpinjRs2000 With {.ScanTimeMax = 255}
        ' Walks 8-character records from the end back to index Length Mod 8, so leading characters
        ' short of a whole record are ignored. An 88-character string visits 80, 72, ..., 0, and a
        ' 90-character string stops at 2. A string shorter than 8 gives no pass. When a code
        ' repeats, the record nearer the start is applied last and wins.
        For index As Integer = str.Length - 8 To str.Length Mod 8 Step -8
            Dim code As String = str.Substring(index, 4)
            Dim value As String = str.Substring(index + 4, 4)

            Select Case code
                Case "0031" 'AntennaPower
                    ' Reverses the hundredths scaling of ToHexString, e.g. hex 08FC = 2300 gives
                    ' 23.
                    ret.AntennaPower = Convert.ToUInt16(value, 16) / 100
                Case "0040" 'TagPopulation
                    ret.TagPopulation = Convert.ToUInt16(value, 16)
                Case "FF03" 'TagDataConfirmation
                    ret.TagDataConfirmation = Convert.ToUInt16(value, 16)
                Case "FF01" 'ScanTimeMax
                    ' Seconds travel multiplied by 256, e.g. hex 3C00 = 15360 gives 60.
                    ret.ScanTimeMax = Convert.ToUInt16(value, 16) / 256
                Case "FF00" 'ScanTimeMin
                    ret.ScanTimeMin = Convert.ToUInt16(value, 16) / 256
                Case "FF02" 'ScanTimeAddeedAfterNewTag
                    ret.ScanTimeAddeedAfterNewTag = Convert.ToUInt16(value, 16) / 256
                Case "00D0" 'RfMode
                    ret.RfMode = New DictionaryValue(Convert.ToUInt16(value, 16), RfModeOptions)
                Case "0042" 'Session
                    ret.Session = New DictionaryValue(Convert.ToUInt16(value, 16), SessionOptions)
                Case "FF80" 'Antennas
                    ret.Antennas = New DictionaryValue(Convert.ToUInt16(value, 16), AntennaOptions)
                Case "0043" 'SearchMode
                    Dim v = Convert.ToUInt16(value, 16)
                    ' Undoes the +236 shift: 240 gives key 4 and 255 gives key 19, while 0 to 3
                    ' stay as they are.
                    Dim key = If(v < 4, v, v - 236)
                    ret.SearchMode = New DictionaryValue(key, SearchModeOptions)
                Case Else
                    Continue For
            End Select
        Next

        Return ret
    End Function

    Public Function ToHexString() As String Implements IRfidScanner.ToHexString
        Dim ret As New StringBuilder(Header)

        ' Values are scaled to match what FromHexString divides by: power times 100 and the three
        ' scan times times 256. For example, ScanTimeMax 255 gives 65280, which still fits in 16
        ' bits.
        Dim dic As New Dictionary(Of String, Integer) From {
            {"0031", CInt(AntennaPower * 100)}, 'AntennaPower
            {"0040", TagPopulation}, 'TagPopulation
            {"FF03", TagDataConfirmation}, 'TagDataConfirmation
            {"FF01", ScanTimeMax * 256}, 'ScanTimeMax
            {"FF00", ScanTimeMin * 256}, 'ScanTimeMin
            {"FF02", ScanTimeAddeedAfterNewTag * 256}, 'ScanTimeAddeedAfterNewTag
            {"00D0", RfMode.Value}, 'RfMode
            {"0042", Session.Value}, 'Session
            {"FF80", Antennas.Value}, 'Antennas
            {"0043", If(SearchMode.Value < 4, SearchMode.Value, SearchMode.Value + 236)} 'SearchMode
        }

        ' Each record carries its own code, so FromHexString does not depend on the order the
        ' dictionary yields them.
        For Each item In dic
            ret.Append(item.Key).Append(item.Value.ToHexString(Endianness.BigEndian, 2))
        Next

        Return ret.ToString()
    End Function

    Public Function ToDebugString() As String Implements IRfidScanner.ToDebugString
        Return ToHexString()
    End Function

    ''' <summary>
    ''' Copies each setting property but not the validation flag; the DictionaryValue settings are
    ''' assigned as they are, not rebuilt.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return New ImpinjRs2000 With {
            .AntennaPower = AntennaPower,
            .Antennas = Antennas,
            .TagPopulation = TagPopulation,
            .TagDataConfirmation = TagDataConfirmation,
            .ScanTimeMax = ScanTimeMax,
            .ScanTimeMin = ScanTimeMin,
            .ScanTimeAddeedAfterNewTag = ScanTimeAddeedAfterNewTag,
            .RfMode = RfMode,
            .Session = Session,
            .SearchMode = SearchMode
        }
    End Function
End Class
End Namespace
