' Holds one RFID scanner's settings for a property grid and converts them to and from the firmware
' hex string. Attributes on each property choose the grid's editors and converters. FromHexString
' reads alternating 4-character key and value fields into a new instance. ToHexString writes the
' fixed keys, then antenna/power pairs from key 10 upward, then Extra unchanged. Unmapped fields
' travel through Extra so they survive a round trip. The scan time limits check each other only
' after EnableValidation(True).
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Drawing.Design
Imports System.Text
Imports ZenteBex.LockView.View.PropertyGridEditor
Imports IxlaLix.Extension
Imports IxlaLix.PropertyGrid.Converter

Namespace Models.RfidScanner
Public Class ImpinjFsGs704
    Implements IRfidScanner

    Private Const Header = "TODO"
    ''' <summary>
    ''' Keys 10 to 25 hold antenna/power pairs at two keys per pair, which gives room for the eight
    ''' pairs the Pairs description allows.
    ''' </summary>
    Private Const ScanPairsFwIndexMin = 10, ScanPairsFwIndexMax = 25
    ''' <summary>
    ''' False by default, and then ScanTimeMin and ScanTimeMax accept any value. This lets
    ''' FromHexString and Clone, which fill fresh instances, assign them in either order.
    ''' </summary>
    Private _validate As Boolean

    ''' <summary>
    ''' Appended unchanged at the end of ToHexString. FromHexString fills it with every key/value
    ''' field it neither maps to a property nor reads as a pair.
    ''' </summary>
    <DisplayName("Extra")>
    <Category("General")>
    <Description("Multiple of eight hex digits long, and contain key-value pairs for any parameters other than those listed.")>
    Public Property Extra As String

    Public Shared ReadOnly RfModeOptions As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String) From {
        {103, "ULTRA FAST MODE - DSB-ASK FM0 1000 + -68 dBm"},
        {302, "FAST MODE - PR-ASK FM0 800 + -68 dBm"},
        {120, "FAST MODE - DSB-ASK Miller 2 700 + -71 dBm"},
        {323, "FAST MODE - PR-ASK Miller 2 550 + -71 dBm"},
        {345, "NORMAL MODE - PR-ASK Miller 4 400 + -74 dBm"},
        {223, "NORMAL MODE - PR-ASK Miller 2 300 + -74 dBm"},
        {222, "NORMAL MODE - PR-ASK Miller 2 250 + -74 dBm"},
        {241, "DRM MODE - PR-ASK Miller 4 200 + -77 dBm"},
        {244, "DRM MODE - PR-ASK Miller 4 150 + -78 dBm"},
        {285, "ULTRA SENSITIVITY MODE - PR-ASK Miller 8 50 + -83 dBm"}
    }

    Public Shared ReadOnly TagSelectionModeOptions As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String) From {
        {0, "Dual Session Mode"},
        {1, "Select 'A' tags only, on session 0. Tags continuously switch back to 'A' quickly."},
        {2, "Select 'A' tags only, on session 1. Tags continuously switch back to 'A', less quickly."},
        {3, "Start by forcing all tags to 'A' on sessions 2/3, then use session 2 'A' only while setting session 3 to 'A', then session 3 'A' only while setting session 2 to 'A'."},
        {4, "Future-use. Possible deep-scanning version."}
    }

    <DisplayName("RF Mode")>
    <Description("")>
    <TypeConverter(GetType(DictionaryConverter))>
    <Category("General")>
    Public Property RfMode As New DictionaryValue(285, RfModeOptions)

    <DisplayName("Number of Runs per Scan")>
    <Description("Firmware will perform an operation, with the scan count specified here, on each Antenna-Number/Power-Level Pairs combination before advancing to the next.")>
    <TypeConverter(GetType(Int32RangeConverter))>
    <Int32RangeConverter(1, 50)>
    <Category("Scan Algorithm1")>
    Public Property NumberOfRunsPerScan As Integer

    ''' <summary>
    ''' Written under firmware key 2. Assigning ScanPairs sets it to the list count, but adding to
    ''' the list in place does not. FromHexString takes it from key 2 rather than counting the
    ''' parsed pairs.
    ''' </summary>
    <DisplayName("Pairs Length")>
    <TypeConverter(GetType(DummyConverter))>
    <Category("Antenna-Number/Power-Level")>
    Public Property ScanPairsLength As Integer

    <DisplayName("Pairs")>
    <Description("Enter up to 8 pairs of Antenna-Number and Power-Level on each line. The Antenna Number must be a valid number between 1 and 4, and the Power Level must be a valid number between 900 and 3300. Each Antenna-Number/Power-Level pair should be separated by a comma, like this: 2,2700.")>
    <Editor(GetType(AntennaKeyPairEditor), GetType(UITypeEditor))>
    <TypeConverter(GetType(FwKeyPairConverter))>
    <Category("Antenna-Number/Power-Level")>
    Public Property ScanPairs As List(Of String)
        Set(ByVal value As List(Of String))
            ' Assigning Nothing throws when Count is read on the next line.
            _scanPairs = value
            ScanPairsLength = _scanPairs.Count
        End Set
        Get
            Return _scanPairs
        End Get
    End Property
    Private _scanPairs As New List(Of String)

    <DisplayName("Tag Selection Mode")>
    <Description("")>
    <TypeConverter(GetType(DictionaryConverter))>
    <Category("General")>
    Public Property TagSelectionMode As New DictionaryValue(0, TagSelectionModeOptions)

    <DisplayName("New Tag Timeout")>
    <Description("In seconds. For modes that use session 2 and 3, this will control the time without tags before which the system switches sessions, so scanning would always take at least twice this long unless the 'Scan Time Maximum' is reached.")>
    <Category("Scan Algorithm1")>
    <Editor(GetType(SpinEditEditor), GetType(UITypeEditor))>
    <Int32RangeConverter(0, 30)>
    <TypeConverter(GetType(DummyConverter))>
    Public Property NewTagTimeout As Integer

    <DisplayName("Scan Time Minimum")>
    <Description("In seconds.")>
    <Category("Scan Algorithm1")>
    <Editor(GetType(SpinEditEditor), GetType(UITypeEditor))>
    <Int32RangeConverter(0, 300)>
    <TypeConverter(GetType(DummyConverter))>
    Public Property ScanTimeMin As Integer
        Set(ByVal timeMinMs As Integer)
            ' With validation on, the two limits must be changed in an order that never crosses.
            ' To move from 10–120 to 150–200, set ScanTimeMax to 200 first; setting ScanTimeMin to
            ' 150 first would exceed the old maximum of 120 and throw.
            If _validate AndAlso timeMinMs > _scanTimeMaxMs Then
                Throw New ValidationException("Value can't exceed 'Scan Time Maximum'")
            Else
                _scanTimeMinMs = timeMinMs
            End If
        End Set
        Get
            Return _scanTimeMinMs
        End Get
    End Property
    Private _scanTimeMinMs As Integer

    <DisplayName("Scan Time Maximum")>
    <Description("In seconds.")>
    <Category("Scan Algorithm1")>
    <Editor(GetType(SpinEditEditor), GetType(UITypeEditor))>
    <Int32RangeConverter(0, 300)>
    <TypeConverter(GetType(DummyConverter))>
    Public Property ScanTimeMax As Integer
        Set(ByVal timeMaxMs As Integer)
            ' An equal value passes this check, so the minimum and maximum may be the same.
            If _validate AndAlso timeMaxMs < _scanTimeMinMs Then
                Throw New ValidationException("Value can't be below 'Scan Time Minimum'")
            Else
                _scanTimeMaxMs = timeMaxMs
            End If
        End Set
        Get
            Return _scanTimeMaxMs
        End Get
    End Property
    Private _scanTimeMaxMs As Integer

    Public Function GetHeader() As String Implements IRfidScanner.GetHeader
        Return Header
    End Function

    Public Overrides Function ToString() As String
        Return "Impinj FS-GM 704"
    End Function

    ''' <summary>
    ''' Resets every setting and returns the same instance. ScanTimeMax is assigned before
    ''' ScanTimeMin, so with validation on the new minimum is compared against the new maximum
    ''' rather than the old one.
    ''' </summary>
    Public Function SetDefault() As IRfidScanner Implements IRfidScanner.SetDefault
        Extra = ""
        NewTagTimeout = 3
        NumberOfRunsPerScan = 4
        RfMode = New DictionaryValue(285, ImpinjFsGs704.RfModeOptions)
        ' The setter also sets ScanPairsLength to 3.
        ScanPairs = New List(Of String) From {"1,2200", "2,2200", "1,2700"}
        ScanTimeMax = 120
        ScanTimeMin = ScanPairsFwIndexMin
        TagSelectionMode = New DictionaryValue(0, ImpinjFsGs704.TagSelectionModeOptions)
        Return Me
    End Function

    Public Function EnableValidation(enable As Boolean) As IRfidScanner Implements IRfidScanner.EnableValidation
        _validate = enable
        Return Me
    End Function

    ''' <summary>
    ''' Parse hex strings as defined in FW spec.
    ''' </summary>
    Public Function FromHexString(str As String) As IRfidScanner Implements IRfidScanner.FromHexString
        ' Keys and values are 4 characters each. A string with an odd number of fields passes this
        ' check, and its last key is then dropped because no value follows it.
        If str.Length Mod 4 <> 0 Then Throw New ArgumentException("Input length must be a multiple of 4.")

        ' Fills a new instance rather than Me. It starts with validation off, and assigning the
        ' empty list sets ScanPairsLength to 0 until key 2 is read.
        Dim result As New ImpinjFsGs704 With {.ScanPairs = New List(Of String)}
        ' Holds the antenna half of a pair until the next in-range value completes it; -1 means
        ' nothing is pending. Pairing follows arrival order, not whether the key is even or odd.
        Dim pendingPairsKey As Integer = -1
        Dim key, value As Integer
        Dim keyRaw As String = ""
        Dim valueRaw As String = ""
        Dim keyNext As Boolean = True

        While Not String.IsNullOrEmpty(str)
            If keyNext Then
                keyRaw = str.Substring(0, 4)
                key = keyRaw.FromHexString()
            Else
                valueRaw = str.Substring(0, 4)
                value = valueRaw.FromHexString()

                ' For keys 10 to 25, the first key of each pair carries the antenna and the next
                ' carries the power. For example, keys 10 and 11 carrying 1 and 2200 give
                ' "1,2200".
                Dim isInScanPairsRange = key >= ScanPairsFwIndexMin AndAlso key <= ScanPairsFwIndexMax
                ' Key 4 is not recognized, so it is kept in Extra.
                Dim isRecognized = key >= 0 AndAlso key <= 7 AndAlso key <> 4

                Select Case key
                    Case 0
                        result.RfMode = New DictionaryValue(value, ImpinjFsGs704.RfModeOptions)
                    Case 1
                        result.NumberOfRunsPerScan = value
                    Case 2
                        result.ScanPairsLength = value
                    Case 3
                        result.TagSelectionMode = New DictionaryValue(value, ImpinjFsGs704.TagSelectionModeOptions)
                    Case 5
                        result.ScanTimeMin = value
                    Case 6
                        result.ScanTimeMax = value
                    Case 7
                        result.NewTagTimeout = value
                End Select
                If isInScanPairsRange AndAlso pendingPairsKey > -1 Then
                    result.ScanPairs.Add($"{pendingPairsKey},{value}")
                    pendingPairsKey = -1
                ElseIf isInScanPairsRange Then
                    pendingPairsKey = value
                End If
                ' An unmapped key such as 8, and key 4, keep their raw key and value characters,
                ' which are appended to Extra in reading order.
                If Not isRecognized AndAlso Not isInScanPairsRange Then
                    result.Extra &= $"{keyRaw}{valueRaw}"
                End If
            End If
            str = str.Substring(4)
            keyNext = Not keyNext
        End While
        Return result
    End Function

    Public Function ToHexString() As String Implements IRfidScanner.ToHexString
        Dim str As New StringBuilder
        ' Only keys 0–3 and 5–7 are written here. Key 4 and any other unmapped fields exist only
        ' inside Extra.
        Dim commands = New Dictionary(Of Integer, Integer) From
                {
                    {0, RfMode.Value},
                    {1, NumberOfRunsPerScan},
                    {2, ScanPairsLength},
                    {3, TagSelectionMode.Value},
                    {5, ScanTimeMin},
                    {6, ScanTimeMax},
                    {7, NewTagTimeout}
                }
        For Each kvp In commands
            str.Append(kvp.Key.ToHexString())
            str.Append(kvp.Value.ToHexString())
        Next

        ' Each pair takes two consecutive keys, antenna first and power second. The three default
        ' pairs become keys 10–11, 12–13 and 14–15.
        Dim key = ScanPairsFwIndexMin
        For Each pair As String In ScanPairs
            ' Each entry must be "antenna,power" with two integer parts. A missing comma makes
            ' ElementAt(1) throw, and a non-numeric part makes CInt throw.
            Dim values As List(Of String) = pair.Split(","c).ToList()
            str.Append(key.ToHexString()).Append(CInt(values.ElementAt(0)).ToHexString())
            key += 1
            str.Append(key.ToHexString()).Append(CInt(values.ElementAt(1)).ToHexString())
            key += 1
        Next
        ' Appended without checks, so Extra's length decides whether the whole string stays a
        ' multiple of 4 for FromHexString.
        str.Append(Extra)
        Return str.ToString()
    End Function

    Public Function ToDebugString() As String Implements IRfidScanner.ToDebugString
        Return ToHexString()
    End Function

    ''' <summary>
    ''' Builds a new instance with validation off. ScanPairs is the same List object, so editing the
    ''' clone's pairs in place also changes the original's. The later ScanPairsLength assignment
    ''' replaces the count set by the ScanPairs setter.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return New ImpinjFsGs704 With
            {
                .Extra = Extra,
                .NewTagTimeout = NewTagTimeout,
                .NumberOfRunsPerScan = NumberOfRunsPerScan,
                .RfMode = RfMode,
                .ScanPairs = ScanPairs,
                .ScanPairsLength = ScanPairsLength,
                .ScanTimeMax = ScanTimeMax,
                .ScanTimeMin = ScanTimeMin,
                .TagSelectionMode = TagSelectionMode
            }
    End Function

End Class
End Namespace
