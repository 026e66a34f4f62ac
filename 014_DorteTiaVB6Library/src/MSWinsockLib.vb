Imports Microsoft.VisualBasic

Public Class MSWinsockLib

    ' MSWinsockLib enumerators

    <VB6Object("MSWinsockLib.ErrorConstants")>
    Public Enum ErrorConstants

        ' Trappable Visual Basic errors:
        sckInvalidPropertyValue = &H17C       ' 380
        sckGetNotSupported = &H18A            ' 394
        sckSetNotSupported = &H17F            ' 383
        sckOutOfMemory = 7

        ' Additional Winsock Control errors:
        sckBadState = 40006
        ''' <summary>
        ''' Codes in the 40000 range are not consecutive; for example, 40007 to 40013 have no name.
        ''' </summary>
        sckInvalidArg = 40014
        sckSuccess = 40017
        sckUnsupported = 40018
        sckInvalidOp = 40020
        sckOutOfRange = 40021
        sckWrongProtocol = 40026

        ' winsock errors, you may find these from other
        ' winsock applications described in MSDN and elsewhere:
        sckOpCanceled = 10004
        ''' <summary>
        ''' These equal the Windows Sockets error numbers. 10059 and 10062 to 10092 are absent, so
        ''' those integers convert to unnamed values.
        ''' </summary>
        sckInvalidArgument = 10014
        sckWouldBlock = 10035
        sckInProgress = 10036
        sckAlreadyComplete = 10037
        sckNotSocket = 10038
        sckMsgTooBig = 10040
        sckPortNotSupported = 10043
        sckAddressInUse = 10048
        sckAddressNotAvailable = 10049
        sckNetworkSubsystemFailed = 10050
        sckNetworkUnreachable = 10051
        sckNetReset = 10052
        sckConnectAborted = 10053
        sckConnectionReset = 10054
        sckNoBufferSpace = 10055
        sckAlreadyConnected = 10056
        sckNotConnected = 10057
        sckSocketShutdown = 10058
        sckTimedout = 10060
        sckConnectionRefused = 10061
        sckNotInitialized = 10093

        ' GetHostByName(...) errors:
        sckHostNotFound = 11001
        ''' <summary>
        ''' 11001 to 11004 are consecutive and form the Windows Sockets host-lookup errors.
        ''' </summary>
        sckHostNotFoundTryAgain = 11002
        sckNonRecoverableError = 11003
        sckNoData = 11004

    End Enum

    <VB6Object("MSWinsockLib.ProtocolConstants")>
    Public Enum ProtocolConstants
        ''' <summary>
        ''' TCP is 0, so it is the value of a ProtocolConstants variable that has not been assigned.
        ''' </summary>
        sckTCPProtocol = 0
        sckUDPProtocol = 1
    End Enum

    <VB6Object("MSWinsockLib.StateConstants")>
    Public Enum StateConstants
        sckClosed = 0               'Default.  Closed
        sckOpen = 1                 'Open
        sckListening = 2            'Listening
        sckConnectionPending = 3    'Connection pending
        sckResolvingHost = 4        'Resolving host
        sckHostResolved = 5         'Host resolved
        sckConnecting = 6           'Connecting
        sckConnected = 7            'Connected
        sckClosing = 8              'Peer is closing the connection
        ''' <summary>
        ''' The states run 0 to 9 without gaps, and sckError is the highest.
        ''' </summary>
        sckError = 9
    End Enum

End Class
