Imports System.ComponentModel
Imports System.Text
Imports IxlaLix.Extension
Imports IxlaLix.PropertyGrid.Converter
Imports ZenteBex.LockView.View.PropertyGridEditor


Namespace Models.RfidScanner
Public Class ImpinjR700
    Implements IRfidScanner

    Private Const Header As String = "CAFEBABE"
    Private Const MarkerAntennas As String = "a"
    Private Const MarkerGen2Session As String = "n"
    Private Const MarkerImpinjAlgorithm As String = "i"
    Private Const MarkerAntennaPower As String = "p"
    Private Const MarkerReaderMode As String = "r"
    Private Const MarkerSearchMode As String = "h"
    Private Const MarkerPopulationSize As String = "z"
    Private Const MarkerTamperBitConfirmation As String = "u"
    Private Const MarkerNumberOfPasses As String = "k"

    Dim _validate As Boolean

    Private _Antennas As ImpinjR700AntennaFlag
    ''' <summary>
    ''' The Impinj scanner has 4 external antennas. These can be switched on and off individually so that two or three
    ''' antennas of the four can be used.
    ''' </summary>
    ''' <value>Bitwise flag indicating which antennas to use</value>
    ''' <returns>Bitwise flag indicating which antennas are in use</returns>
    <DisplayName("Antenna")>
    <Category("Antenna")>
    <Description()>
    <Editor(GetType(FlagsEnumEditor), GetType(Drawing.Design.UITypeEditor))>
    Public Property Antennas As ImpinjR700AntennaFlag
        Get
            Return _Antennas
        End Get
        Set(value As ImpinjR700AntennaFlag)
            _Antennas = value
        End Set
    End Property

    ''' <summary>
    ''' The keys are the single-bit values 1, 2, 4 and 8, one per antenna, matching the bits of the
    ''' Antennas flag.
    ''' </summary>
    Public Shared ReadOnly AntennaOptions As New Dictionary(Of Integer, String) From {
            {1, "Antenna 1"},
            {2, "Antenna 2"},
            {4, "Antenna 3"},
            {8, "Antenna 4"}
        }

    ''' <summary>
    ''' The converter range 0 to 65535 matches the 16-bit field used in the hex string. Zero turns
    ''' the check off.
    ''' </summary>
    Private _TamperBitConfirmations As Integer
    ''' <summary>
    ''' A tamper resistant tag is implemented that would respond to a special EPC Select command by setting a trigger
    ''' bit in the tags memory that will then cause all following responses from that tag to have the trigger bit
    ''' activated. If tamper bit confirmations is enabled, the reader shall verify the trigger bit to be set before
    ''' reporting the tamper status. The parameter TamperBitConfirmations decides,  the number of times the tag must
    ''' report its tamper status. 0 will disable the functionality.
    ''' </summary>
    <DisplayName("Tamper Bit Confirmations")>
    <Category("General")>
    <Description("Number of times the tag must report its tamper status. 0 will disable tamper bit functionality.")>
    <Editor(GetType(SpinEditEditor), GetType(Drawing.Design.UITypeEditor))>
    <Int32RangeConverter(0, UInt16.MaxValue)>
    <TypeConverter(GetType(DummyConverter))>
    Public Property TamperBitConfirmations As Integer
        Get
            Return _TamperBitConfirmations
        End Get
        Set(value As Integer)
            _TamperBitConfirmations = value
        End Set
    End Property

    Private _Gen2Session As DictionaryValue
    ''' <summary>
    ''' As Impinj tag chips have a very high dynamic range, it is possible for nearby tags to obscure tags further away.
    ''' This is the “near – far” effect, also known as mutual interference. In high tag density environments such as a
    ''' dock door scenario, the near-far effect may cause a performance problem. Through proprietary sessions, the
    ''' 4-session tag can be programmed so that tags that have read the nearest tags are no longer responsive so the
    ''' reader has a better chance to read a “far” tag.
    ''' </summary>
    ''' <value>Dictionary index</value>
    ''' <returns>Dictionary index</returns>
    <DisplayName("Gen2 Session")>
    <Category("General")>
    <Description("Adjusted dynamically by FW.")>
    <Browsable(False)>
    <TypeConverter(GetType(DictionaryConverter))>
    Public Property Gen2Session As DictionaryValue
        Get
            Return _Gen2Session
        End Get
        Set(value As DictionaryValue)
            _Gen2Session = value
        End Set
    End Property

    Public Shared ReadOnly Gen2SessionOptions As New Dictionary(Of Integer, String) From {
            {0, "0"},
            {1, "1"},
            {2, "2"},
            {3, "3"}
        }

    Private _ImpinjTagEstimationAlgorithm As Boolean
    ''' <summary>
    ''' The Impinj proprietary tag estimation algorithm (FastID) provides for significant performance benefits in
    ''' faster read rate. The algorithm effectively predicts the permitted slot combinations allowing for better
    ''' customization. FastID uses the information already inside the RSSI without having to decode the incoming tag
    ''' EPC (based on the preamble structure), thus making the algorithm a very light process for the FastID.
    ''' </summary>
    <DisplayName("Impinj Tag Estimation Algorithm")>
    <Category("General")>
    <Description("Use Impinj proprietary tag estimation algorithm.")>
    <Browsable(False)>
    Public Property ImpinjTagEstimationAlgorithm As Boolean
        Get
            Return _ImpinjTagEstimationAlgorithm
        End Get
        Set(value As Boolean)
            _ImpinjTagEstimationAlgorithm = value
        End Set
    End Property

    Private _AntennaPower As Double
    ''' <summary>
    ''' The Impinj® Speedway® Revolution™ can support power up to 1W.
    ''' </summary>
    <DisplayName("Power")>
    <Category("Antenna")>
    <Description("Power is expressed in centi-dB, with ¼ dBm steps. Range of R700™ is 10.00 dBm - 33.00 dBm.")>
    <TypeConverter(GetType(DoubleRangeConverter))>
    <DoubleRangeConverter(10.0, 33.0, 0.25)>
    Public Property AntennaPower As Double
        Get
            Return _AntennaPower
        End Get
        Set(value As Double)
            _AntennaPower = value
        End Set
    End Property

    ''' <summary>
    ''' The lower limit is 1, unlike TamperBitConfirmations, because zero has no meaning as an
    ''' expected population.
    ''' </summary>
    Private _PopulationSize As Integer
    ''' <summary>
    ''' Reader hint of what the population is expected to be – typically set to maximum number of tags which can be
    ''' read:
    ''' Min - 1
    ''' Max - 0xffff (65535)
    ''' Default - 256
    ''' </summary>
    <DisplayName("Population Size")>
    <Category("General")>
    <Description()>
    <Editor(GetType(SpinEditEditor), GetType(Drawing.Design.UITypeEditor))>
    <Int32RangeConverter(1, UInt16.MaxValue)>
    <TypeConverter(GetType(DummyConverter))>
    Public Property PopulationSize As Integer
        Get
            Return _PopulationSize
        End Get
        Set(value As Integer)
            _PopulationSize = value
        End Set
    End Property

    ''' <summary>
    ''' The grid allows no fewer than 2 passes. A hex string with a smaller value is still accepted
    ''' by FromHexString, because it does not check ranges.
    ''' </summary>
    Private _NumberOfPasses As Integer
    ''' <summary>
    ''' There is direct proportionality between Number of passes passed and the scan time the reader would take to
    ''' complete. As a result, doubling the number of loops, the algorithm will roughly double the scan time;
    ''' increasing the time out period and generally increase the tag read rate.
    ''' </summary>
    <DisplayName("Number of Passes")>
    <Category("General")>
    <Description("The number of passes is directly proportional to the scan time. For example, doubling the number of " &
                 "loops will roughly double the scan time.")>
    <Editor(GetType(SpinEditEditor), GetType(Drawing.Design.UITypeEditor))>
    <Int32RangeConverter(2, UInt16.MaxValue)>
    <TypeConverter(GetType(DummyConverter))>
    Public Property NumberOfPasses As Integer
        Get
            Return _NumberOfPasses
        End Get
        Set(value As Integer)
            _NumberOfPasses = value
        End Set
    End Property

    Private _ReaderMode As DictionaryValue
    ''' <summary>
    ''' See: https://support.impinj.com/hc/en-us/articles/1500003045181-Impinj-R700-Reader-Modes-RF-Modes
    ''' </summary>
    <DisplayName("Reader Mode")>
    <Category("General")>
    <Description("See: https://support.impinj.com/hc/en-us/articles/1500003045181-Impinj-R700-Reader-Modes-RF-Modes")>
    <TypeConverter(GetType(DictionaryConverter))>
    Public Property ReaderMode As DictionaryValue
        Get
            Return _ReaderMode
        End Get
        Set(value As DictionaryValue)
            _ReaderMode = value
        End Set
    End Property

    ''' <summary>
    ''' The keys are the mode numbers written to the hex string, so they must not be renumbered. The
    ''' gap between 1000 and 1002 is part of the numbering as it stands.
    ''' </summary>
    Public Shared ReadOnly ReaderModesOptions As New Dictionary(Of Integer, String) From {
            {0, "High Throughput"},
            {1, "Hybrid"},
            {2, "Dense Reader M4"},
            {3, "Dense Reader M8"},
            {4, "Max Miller"},
            {5, "Max Miller ETSI"},
            {1000, "Autoset"},
            {1002, "Autoset Dense Reader Deep Scan"},
            {1003, "Autoset Static Fast"},
            {1004, "Autoset Static Dense Reader"}
        }

    Private _SearchMode As DictionaryValue
    ''' <summary>
    ''' An auto-conversion of the data Rates to Tari values helps in optimizing the tag to reader rate, based on the amount of
    ''' multipath (reader to tag) distortion which a reader can tolerate.
    ''' Tari is X values based on the Reader Operating condition and can range from 6.25uS to 25uS. The 6.25uS Tari value is
    ''' the default.
    ''' Search modes allows for selection of tags to be read based on the session selection which is based on session flags
    ''' The impinj R420 can support intelligent tag scan validation (Search mode) such as Single Target and Dual Target.
    ''' Single Target
    ''' This option is used when only tag is to be singulated. In a Single Target mode, the tag enters the arbitrate state
    ''' after singulation, and will not respond to any further commands. It would respond to the session select command to
    ''' move the tag to the A/B state. Single-Target is designed for static tag populations because it will ensure a high
    ''' read rate.
    ''' Dual Target
    ''' The tags toggle between A/B states. A tag arbitrates on the A state and once singulated is moved to B state.
    ''' Similarly, a tag will arbitrate in the B state and once singulated is switched to A state.  The dual toggle allows
    ''' the tags to be moved in and out of reading plane. In other words, one tag is out of range once the other is in range.
    '''
    ''' The Dual-Target works well to singulate tags as they arrive in the read zone.
    ''' </summary>
    <DisplayName("Search Mode")>
    <Category("General")>
    <Description("Adjusted dynamically by FW.")>
    <Browsable(False)>
    <TypeConverter(GetType(DictionaryConverter))>
    Public Property SearchMode As DictionaryValue
        Get
            Return _SearchMode
        End Get
        Set(value As DictionaryValue)
            _SearchMode = value
        End Set
    End Property

    ''' <summary>
    ''' There is no key 0, so the constructor and SetDefault both start at 1.
    ''' </summary>
    Public Shared ReadOnly SearchModeOptions As New Dictionary(Of Integer, String) From {
            {1,"Single Target"},
            {2, "Dual Target"},
            {3, "Single Target Reset"},
            {4, "Tag Focus (SES=1 must be set)"},
            {5, "Dual Target B->A"}
        }

    ''' <summary>
    ''' Sets the three dictionary-backed properties so that ToHexString can read them on a fresh
    ''' instance. These defaults (reader mode 0, session 0) differ from SetDefault (reader mode 4,
    ''' session 1).
    ''' </summary>
    Public Sub New()
        Gen2Session = New DictionaryValue(0, Gen2SessionOptions)
        ReaderMode = New DictionaryValue(0, ReaderModesOptions)
        SearchMode = New DictionaryValue(1, SearchModeOptions)
    End Sub

    Public Function GetHeader() As String Implements IRfidScanner.GetHeader
        Return Header
    End Function

    Public Overrides Function ToString() As String
        Return "Impinj R700"
    End Function

    ''' <summary>
    ''' Returns Me so that it can be chained with SetDefault or FromHexString.
    ''' </summary>
    Public Function EnableValidation(ByVal enable As Boolean) As IRfidScanner Implements IRfidScanner.EnableValidation
        _validate = enable
        Return Me
    End Function

    ''' <summary>
    ''' Turns on all four antennas and sets the values used for a new configuration. Returns Me so
    ''' calls can be chained.
    ''' </summary>
    Public Function SetDefault() As IRfidScanner Implements IRfidScanner.SetDefault
        Antennas = ImpinjR700AntennaFlag.Antenna1 Or ImpinjR700AntennaFlag.Antenna2 Or ImpinjR700AntennaFlag.Antenna3 _
                   Or ImpinjR700AntennaFlag.Antenna4
        ReaderMode = New DictionaryValue(4, ReaderModesOptions)
        SearchMode = New DictionaryValue(1, SearchModeOptions)
        ' Gen2Session, SearchMode and ImpinjTagEstimationAlgorithm are hidden from the grid by
        ' Browsable(False), but they are still set here and written to the hex string.
        Gen2Session = New DictionaryValue(&H1, Gen2SessionOptions)
        AntennaPower = 30.0
        PopulationSize = 256
        ImpinjTagEstimationAlgorithm = False
        NumberOfPasses = 2
        TamperBitConfirmations = 2
        Return Me
    End Function

    ''' <summary>
    ''' Builds and returns a new instance and leaves this one untouched. Parameters missing from the
    ''' string keep the constructor defaults, not the SetDefault values. If a marker appears twice,
    ''' the earliest occurrence wins, because it is processed last. A Nothing input throws on the
    ''' Length check.
    ''' </summary>
    Public Function FromHexString(ByVal input As String) As IRfidScanner Implements IRfidScanner.FromHexString
        ' Only a length that is a multiple of 4 is accepted. With Length Mod 8 = 4, the first 4
        ' characters are never read as part of a record.
        If input.Length Mod 4 <> 0 Then
            Throw New ArgumentException("Input length must be a multiple of 4.")
        End If

        Dim retVal As New ImpinjR700()

        ' Records are 8 hex characters each: a 4-character marker and a 4-character value. The
        ' loop walks backwards from the last record and stops at index Length Mod 8, so an
        ' 80-character string (8-character header plus 9 records) visits i = 72, 64, ... 0. At 0
        ' the header itself is read as a record, and it falls through unless it matches a marker.
        ' Empty input skips the loop and returns the constructor defaults.
        For i = input.Length - 8 To input.Length Mod 8 Step -8
            Dim marker As String = input.Substring(i, 4)
            ' Values are 4 hex digits in little-endian order, so each parameter is limited to 16
            ' bits (0 to 65535). The range converters on the properties keep to this limit.
            Dim value As Integer = input.Substring(i + 4, 4).FromHexString(Endianness.Little)
            Select Case marker
                Case MarkerAntennas.ToHex(4)
                    retVal.Antennas = value
                Case MarkerReaderMode.ToHex(4)
                    retVal.ReaderMode = New DictionaryValue(value, ReaderModesOptions)
                Case MarkerSearchMode.ToHex(4)
                    retVal.SearchMode = New DictionaryValue(value, SearchModeOptions)
                Case MarkerGen2Session.ToHex(4)
                    retVal.Gen2Session = New DictionaryValue(value, Gen2SessionOptions)
                Case MarkerAntennaPower.ToHex(4)
                    ' Power is stored in hundredths of a dBm. For example, 3025 reads back as
                    ' 30.25 and 3300 as the upper limit of 33.00.
                    retVal.AntennaPower = value / 100.0
                Case MarkerPopulationSize.ToHex(4)
                    retVal.PopulationSize = value
                Case MarkerNumberOfPasses.ToHex(4)
                    retVal.NumberOfPasses = value
                Case MarkerImpinjAlgorithm.ToHex(4)
                    ' Only the value exactly 1 turns the algorithm on. Any other value, including
                    ' other non-zero values, reads as False.
                    retVal.ImpinjTagEstimationAlgorithm = value = 1
                Case MarkerTamperBitConfirmation.ToHex(4)
                    ' Unknown markers are skipped without error, so a string can carry parameters
                    ' this class does not know.
                    retVal.TamperBitConfirmations = value
            End Select
        Next
        Return retVal
    End Function

    ''' <summary>
    ''' The output is the header followed by 9 records, 80 characters in all. FromHexString finds
    ''' records by marker, so their order does not matter to it.
    ''' </summary>
    Public Function ToHexString() As String Implements IRfidScanner.ToHexString
        Dim retVal As New StringBuilder(Header)
        Dim params As New Dictionary(Of String, Integer) From {
                {MarkerAntennas, Antennas},
                {MarkerReaderMode, ReaderMode.Value},
                {MarkerSearchMode, SearchMode.Value},
                {MarkerGen2Session, Gen2Session.Value},
                {MarkerAntennaPower, CInt(AntennaPower * 100.0)},
                {MarkerPopulationSize, PopulationSize},
                {MarkerNumberOfPasses, NumberOfPasses},
                {MarkerImpinjAlgorithm, If(ImpinjTagEstimationAlgorithm, 1, 0)},
                {MarkerTamperBitConfirmation, TamperBitConfirmations}
            }
        For Each kvPair As KeyValuePair(Of String, Integer) In params
            retVal.Append(kvPair.Key.ToHex(4)).
                Append(kvPair.Value.ToHexString(Endianness.Little, 2))
        Next
        Return retVal.ToString()
    End Function

    ''' <summary>
    ''' Currently the same text as ToHexString.
    ''' </summary>
    Public Function ToDebugString() As String Implements IRfidScanner.ToDebugString
        Return String.Format("{0}", ToHexString)
    End Function

    ''' <summary>
    ''' Copies every property but not the validation flag, so the clone starts with validation off.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return New ImpinjR700() With {.AntennaPower = Me.AntennaPower,
                                      .Antennas = Me.Antennas,
                                      .Gen2Session = Me.Gen2Session,
                                      .ImpinjTagEstimationAlgorithm = Me.ImpinjTagEstimationAlgorithm,
                                      .NumberOfPasses = Me.NumberOfPasses,
                                      .PopulationSize = Me.PopulationSize,
                                      .ReaderMode = Me.ReaderMode,
                                      .SearchMode = Me.SearchMode,
                                      .TamperBitConfirmations = Me.TamperBitConfirmations
        }
    End Function

End Class
End Namespace
