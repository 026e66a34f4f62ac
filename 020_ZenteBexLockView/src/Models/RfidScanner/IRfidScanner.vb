Namespace Models.RfidScanner

''' <summary>
''' Represents a generic RFID radio scanner
''' </summary>
Public Interface IRfidScanner
    Inherits ICloneable

    ''' <summary>
    ''' Gets the RM header
    ''' </summary>
    ''' <returns></returns>
    Function GetHeader() As String

    ''' <summary>
    ''' Sets all options to their default values.
    ''' </summary>
    ''' <returns></returns>
    Function SetDefault() As IRfidScanner

    ''' <summary>
    ''' Enable/disable validation of entered options
    ''' </summary>
    ''' <returns></returns>
    Function EnableValidation(enable As Boolean) As IRfidScanner

    ''' <summary>
    ''' Decodes configuration value from a hexadecimal string.
    ''' </summary>
    ''' <param name="str">Hexadecimal string.</param>
    ''' <returns></returns>
    Function FromHexString(str As String) As IRfidScanner

    ''' <summary>
    ''' Encodes configuration value into hexadecimal string.
    ''' </summary>
    ''' <returns>Hexadecimal string.</returns>
    Function ToHexString() As String

    Function ToDebugString() As String

End Interface

''' <summary>
''' Antennas combine with Or. For example, Antenna1 Or Antenna3 = 5, and all four together = 15.
''' </summary>
<Flags>
Public Enum ImpinjR700AntennaFlag
    ''' <summary>
    ''' Antenna N is bit N-1, so each doubles the previous value.
    ''' </summary>
    Antenna1 = 1
    Antenna2 = 2
    Antenna3 = 4
    Antenna4 = 8
End Enum

End Namespace
