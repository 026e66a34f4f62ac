' Builds text commands for a module from one settings object per command and packs a whole connect
' sequence into a hex string of character codes. NorviRel creates and holds those objects, each of
' which renders its own line through GetRpCmd. GetRPcmd picks one line by CmdType, and
' GetPicJoinString joins lines in a fixed order with backslash markers before passing the result
' to PicConverter. PicConverter turns the markers into control sequences and then hex-encodes
' every character. RpCmdParser also pulls the comma-separated values out of response text of the
' form name=a,b.
Imports System.Text
Imports ZenteBex.lvSysParamUtil

Namespace EvveRex
''' <summary>
''' Each value names one command for GetRPcmd; Band and Init are also passed to RpSimple to fix
''' which line it renders.
''' </summary>
Public Enum CmdType
  OperMode
  Band
  Init
  Antenna
  Scan
  Psk
  WepKey
  Join
  IpConf
  TransModeParams
  Eap
  Cert1
  Cert2
  Cert3
  Cert4
  Cert5
  Cert6
  Cert7
  Tcp
  MacQ
  NewParamsQ
End Enum

''' <summary>
''' Constructor complete commands and sequences
''' </summary>
Public Class NorviRel

  ''' <summary>
  ''' The constructor fills every one of these properties, so GetRPcmd only meets Nothing if a
  ''' caller assigns it.
  ''' </summary>
  Public Property Join As RpJoin
  Public Property IPConf As RpIpConf
  Public Property OperMode As RpOperMode
  Public Property Antenna As RpAntenna
  Public Property Scan As RpScan
  Public Property Band As RpSimple
  Public Property Init As RpSimple
  Public Property TransModeParams As RpTransModeParams
  Public Property Psk As RpPsk
  Public Property WepKey As RpWepKey
  Public Property Eap As RpEap
  Public Property Tcp As RpTcp

  ' user can only specify certificate number 1 - 7
  Private _cert(7) As RpCert
  ''' <summary>
  ''' Valid indexes are 0 to 7, and any other index throws IndexOutOfRangeException; the constructor
  ''' and GetRPcmd use only slots 1 to 7.
  ''' </summary>
  Default Public Property Cert(ByVal idx As Integer) As RpCert
    Get
      Return _cert(idx)
    End Get
    Set(ByVal value As RpCert)
      _cert(idx) = value
    End Set
  End Property


  ''' <summary>
  ''' Get PIC code of entire connect sequence
  ''' Set establishSocket to false if you only want to get ssid/pwd set to server
  ''' </summary>
  Public Function GetPicJoinString(Optional ByVal establishSocket As Boolean = True) As String
    ' Reads RPJOINWAITSECS through clsSysParamUtil.GetIni, passing "0" as the fallback;
    ' Short.Parse throws if the text is not a whole number in Short range.
    Dim nCountDownSecs As Short = Short.Parse(clsSysParamUtil.GetIni("RPJOINWAITSECS", "0"))

    ' max 20 secs
    If nCountDownSecs > 20 Then
      nCountDownSecs = 20
    End If

    ' create countdown zeros
    Dim sCountDownZeros As String = StrDup(nCountDownSecs, "X").Replace("X", "\Z\Z")

    Dim sbPicCodeString As New StringBuilder

    '
    ' prepare special pic characters
    '
    sbPicCodeString.AppendFormat("\C\B\Z\x1C\D\x1C\D\x1C\D\x1C\uU\M\Z\Z1\Z\Z")

    '
    ' send compiled ram-based command sequence to RP
    '
    sbPicCodeString.AppendFormat("{0}{1}{2}", "\C", GetRPcmd(CmdType.OperMode), "\r\n\o")
    ' Band, Init and Antenna carry no "\C" of their own, so they follow OperMode inside the same
    ' "\C" block.
    sbPicCodeString.AppendFormat("{0}{1}", GetRPcmd(CmdType.Band), "\r\n\o")
    sbPicCodeString.AppendFormat("{0}{1}", GetRPcmd(CmdType.Init), "\r\n\o")
    sbPicCodeString.AppendFormat("{0}{1}", GetRPcmd(CmdType.Antenna), "\r\n\o")
    ' SecurityMode 4 or 5 adds the Eap line before the scan, 1 or 2 adds Psk after it, 3 adds
    ' WepKey, and any other value adds neither key line.
    If Join.SecurityMode = 4 Or Join.SecurityMode = 5 Then
      sbPicCodeString.AppendFormat("{0}{1}", GetRPcmd(CmdType.Eap), "\r\n\o")
    End If

    ' Lines ending in "\O" and lines ending in "\o" are turned into different sequences by
    ' PicConverter, so the choice of suffix controls how each command is followed.
    sbPicCodeString.AppendFormat("{0}{1}{2}", "\C", GetRPcmd(CmdType.Scan), "\r\n\O")
    If Join.SecurityMode = 1 Or Join.SecurityMode = 2 Then
      sbPicCodeString.AppendFormat("{0}{1}", GetRPcmd(CmdType.Psk), "\r\n\O")
    ElseIf Join.SecurityMode = 3 Then
      sbPicCodeString.AppendFormat("{0}{1}", GetRPcmd(CmdType.WepKey), "\r\n\o")
    End If

    ' wait for countdown and prompt
    sbPicCodeString.AppendFormat("{0}{1}{2}{3}", "\C", GetRPcmd(CmdType.Join), "\r\n\O", sCountDownZeros)

    ' Both branches send IpConf; only the socket branch adds the trans-mode line, and it ends the
    ' sequence with "\T\C" rather than "\K\k".
    If establishSocket Then
      sbPicCodeString.AppendFormat("{0}{1}{2}", "\C", GetRPcmd(CmdType.IpConf), "\r\n\O")

      ' Called directly with True so a fixed placeholder stands where the local port goes;
      ' GetRPcmd(CmdType.TransModeParams) would write a random port instead.
      sbPicCodeString.AppendFormat("{0}{1}{2}", "\C", TransModeParams.GetRpCmd(True), "\r\n\T\C")
    Else
      ' setup for ssid to be configured, no need to start the socket
      sbPicCodeString.AppendFormat("{0}{1}{2}", "\C", GetRPcmd(CmdType.IpConf), "\r\n\K\k")
    End If

    ' run special pic characters through parser
    Return RpCmdParser.PicConverter(sbPicCodeString.ToString)
  End Function

  ''' <summary>
  ''' get any atcmd
  ''' </summary>
  Public Function GetRPcmd(ByVal cmd As CmdType) As String
    ' Cert1 to Cert7 map to _cert(1) to _cert(7), MacQ and NewParamsQ return fixed query strings,
    ' and any other value throws.
    Select Case cmd
      Case CmdType.TransModeParams
        Return Me.TransModeParams.GetRpCmd(False)   ' autogen port
      Case CmdType.OperMode
        Return Me.OperMode.GetRpCmd
      Case CmdType.Band
        Return Me.Band.GetRpCmd
      Case CmdType.Init
        Return Me.Init.GetRpCmd
      Case CmdType.Antenna
        Return Me.Antenna.GetRpCmd
      Case CmdType.Scan
        Return Me.Scan.GetRpCmd
      Case CmdType.Psk
        Return Me.Psk.GetRpCmd
      Case CmdType.WepKey
        Return Me.WepKey.GetRpCmd
      Case CmdType.Join
        Return Me.Join.GetRpCmd
      Case CmdType.IpConf
        Return Me.IPConf.GetRpCmd
      Case CmdType.Eap
        Return Me.Eap.GetRpCmd
      Case CmdType.Cert1
        Return Me._cert(1).GetRpCmd
      Case CmdType.Cert2
        Return Me._cert(2).GetRpCmd
      Case CmdType.Cert3
        Return Me._cert(3).GetRpCmd
      Case CmdType.Cert4
        Return Me._cert(4).GetRpCmd
      Case CmdType.Cert5
        Return Me._cert(5).GetRpCmd
      Case CmdType.Cert6
        Return Me._cert(6).GetRpCmd
      Case CmdType.Cert7
        Return Me._cert(7).GetRpCmd
      Case CmdType.Tcp
        Return Me.Tcp.GetRpCmd
      Case CmdType.MacQ
        Return "at+rsi_mac?"
      Case CmdType.NewParamsQ
        Return "at+rsi_nwparams?"
      Case Else
        Throw New Exception(String.Format("Unrecognized cmd: {0}", cmd.ToString))
    End Select
  End Function

  ''' <summary>
  ''' Every command object is created here so GetPicJoinString and GetRPcmd can call GetRpCmd on
  ''' each without a Nothing check.
  ''' </summary>
  Public Sub New()
    Me.TransModeParams = New RpTransModeParams
    Me.OperMode = New RpOperMode
    Me.Band = New RpSimple(CmdType.Band)
    Me.Init = New RpSimple(CmdType.Init)
    Me.Antenna = New RpAntenna
    Me.Scan = New RpScan
    Me.Psk = New RpPsk
    Me.WepKey = New RpWepKey
    Me.Join = New RpJoin
    Me.IPConf = New RpIpConf
    Me.Eap = New RpEap
    For i As Integer = 1 To 7
      Me._cert(i) = New RpCert()
    Next
    Me.Tcp = New RpTcp()
  End Sub


End Class

''' <summary>
''' Classes each represent of a simple at commands 
''' </summary>
Public Interface IRpCmd
  ''' <summary>
  ''' Returns one complete command line with no CR or LF; callers add line endings.
  ''' </summary>
  Function GetRpCmd() As String
End Interface

Public Class RpScan
  Implements IRpCmd

  ''' <summary>
  ''' Return at+rsi_scan=6,ssid
  ''' </summary>
  Public Function GetRpCmd() As String Implements IRpCmd.GetRpCmd
    ' Channel 6 with Ssid "office" gives "at+rsi_scan=6,office"; the defaults give
    ' "at+rsi_scan=0,".
    Dim value As New System.Text.StringBuilder("at+rsi_scan=")
    value.Append(Me.Channel).Append(",")
    value.Append(Me.Ssid)
    Return value.ToString
  End Function

  Public Sub New()
    Me.Ssid = ""
    Me.Channel = 0
  End Sub

  Public Property Ssid As String
  Public Property Channel As Integer
End Class

''' <summary>
''' 1 var commands
''' </summary>
Public Class RpSimple
  Implements IRpCmd

  ''' <summary>
  ''' Fixed at construction; an unsupported type only throws later, when GetRpCmd is called.
  ''' </summary>
  Private ReadOnly _type As CmdType

  ''' <summary>
  ''' init value for the command
  ''' ie: at+rsi_band=(x)
  ''' </summary>
  Public Property MyVal As Integer

  ''' <summary>
  ''' Return at+rsi_command
  ''' </summary>
  Public Function GetRpCmd() As String Implements IRpCmd.GetRpCmd
    Select Case _type
      Case CmdType.Band
        ' MyVal 2 gives "at+rsi_band=2"; the Init line ignores MyVal.
        Return String.Format("at+rsi_band={0}", Me.MyVal)
      Case CmdType.Init
        Return "at+rsi_init"
      Case Else
        Throw New Exception("Undefined Simple RP Command Type")
    End Select
  End Function

  Sub New(ByVal type As CmdType)
    Me.MyVal = 0
    Me._type = type
  End Sub
End Class

Public Class RpTcp
  Implements IRpCmd

  Public Sub New()
    Me.SslCipher = 0
    Me.SslWsEnable = 0
    Me.Tos = 0
    Me.ModuleSocket = ""
    Me.DestSocket = ""
    Me.DestIpAddr = "0.0.0.0"
  End Sub

  ''' <summary>
  ''' These two are not set by the constructor, so they stay Nothing and Append writes nothing for
  ''' them.
  ''' </summary>
  Public Property WebsockHostName As String
  Public Property WebsockResourceName As String
  Public Property SslCipher As Integer
  Public Property SslWsEnable As Integer
  Public Property Tos As Integer
  Public Property ModuleSocket As String
  Public Property DestSocket As String
  Public Property DestIpAddr As String

  Public Function GetRpCmd() As String Implements IRpCmd.GetRpCmd
    Dim x As New System.Text.StringBuilder("at+rsi_tcp=")
    x.Append(Me.DestIpAddr).Append(",")
    x.Append(Me.DestSocket).Append(",")
    x.Append(Me.ModuleSocket).Append(",")
    x.Append(Me.Tos).Append(",")
    x.Append(Me.SslWsEnable).Append(",")
    x.Append(Me.SslCipher).Append(",")
    x.Append(Me.WebsockResourceName).Append(",")
    x.Append(Me.WebsockHostName)

    Return x.ToString
  End Function
End Class

Public Class RpTransModeParams
  Implements IRpCmd

  Public Sub New()
    Me.EscapeChar = "!"c
    Me.EscapeTime = 40
    Me.FrameTime = 20
    Me.GapTime = 10
    Me.IpVersion = 4
    Me.LocalPort = 4307
    Me.MaxCnt = 1
    Me.Pktlen = 1024
    Me.ServerIpv4_0 = 0
    Me.ServerIpv4_1 = 0
    Me.ServerIpv4_2 = 0
    Me.ServerIpv4_3 = 0
    Me.ServerPort = 4308
    Me.SockType = 0
    Me.SslCiphers = 0
    Me.SslParameters = 0
    Me.Tos = 0
  End Sub

  Public Property EscapeChar As Char
  Public Property EscapeTime As Integer
  Public Property FrameTime As Integer
  Public Property GapTime As Integer
  Public Property IpVersion As Integer
  Public Property LocalPort As Integer
  Public Property MaxCnt As Integer
  Public Property Pktlen As Integer
  Public Property ServerIpv4_0 As Integer
  Public Property ServerIpv4_1 As Integer
  Public Property ServerIpv4_2 As Integer
  Public Property ServerIpv4_3 As Integer
  Public Property ServerPort As Integer
  Public Property SockType As Integer
  Public Property SslCiphers As Integer
  Public Property SslParameters As Integer
  Public Property Tos As Integer

  ''' <summary>
  ''' put port placeholder when portPlaceholder is set
  ''' </summary>
  Public Function GetRpCmd(ByVal portPlaceholder As Boolean) As String
    ' Field order is fixed: packet length, escape character, the three times, IP version, socket
    ' type, local port, server port, server address, then MaxCnt, Tos and the two SSL values.
    Dim x As New System.Text.StringBuilder("at+rsi_trans_mode_params=")
    x.Append(Pktlen).Append(",")
    x.Append(EscapeChar).Append(",")
    x.Append(GapTime).Append(",")
    x.Append(FrameTime).Append(",")
    x.Append(EscapeTime).Append(",")
    x.Append(IpVersion).Append(",")
    x.Append(SockType).Append(",")

    ' True writes a fixed placeholder in the local port field; False writes a fresh GetRandomPort
    ' value on each call, so two calls can differ.
    If portPlaceholder Then
      x.Append("ÿý").Append(",")
    Else
      'if autogen port, then generate a random local port
      x.Append(RpCmdParser.GetRandomPort).Append(",")
    End If

    x.Append(ServerPort).Append(",")

    x.Append(ServerIpv4_3).Append(".")
    x.Append(ServerIpv4_2).Append(".")
    x.Append(ServerIpv4_1).Append(".")
    x.Append(ServerIpv4_0).Append(",")
    x.Append(MaxCnt).Append(",")
    x.Append(Tos).Append(",")
    x.Append(SslParameters).Append(",")
    x.Append(SslCiphers)
    Return x.ToString
  End Function

  ''' <summary>
  ''' returns value with port placeholder
  ''' </summary>
  Public Function GetRpCmd() As String Implements IRpCmd.GetRpCmd
    ' The parameterless interface form always takes the placeholder path.
    Return GetRpCmd(True)
  End Function
End Class

Public Class RpWepKey
  Implements IRpCmd

  Public Sub New()
    Me.Key4 = "0"
    Me.Key3 = "0"
    Me.Key2 = "0"
    Me.Key1 = "0"
    Me.KeyIdx = 0
  End Sub

  Public Property Key4 As String
  Public Property Key3 As String
  Public Property Key2 As String
  Public Property Key1 As String
  Public Property KeyIdx As Integer

  Public Function GetRpCmd() As String Implements IRpCmd.GetRpCmd
    ' The defaults give "at+rsi_wepkey=0,0,0,0,0"; KeyIdx goes first, then the keys from Key1 to
    ' Key4.
    Dim sBuf As New System.Text.StringBuilder("at+rsi_wepkey=")
    sBuf.Append(Me.KeyIdx).Append(",")
    sBuf.Append(Me.Key1).Append(",")
    sBuf.Append(Me.Key2).Append(",")
    sBuf.Append(Me.Key3).Append(",")
    sBuf.Append(Me.Key4)
    Return sBuf.ToString
  End Function
End Class

''' <summary>
''' Utility for parsing at command responses
''' </summary>
Module RpCmdParser
  
  ''' <summary>
  ''' Utility function for converting from escape strings to PIC 24HJ character codes
  ''' </summary>
  Public Function PicConverter(ByVal str As String) As String
    Dim i As Integer
    Dim sbPicCodeString As New System.Text.StringBuilder

    ' Hex escapes are replaced before every other marker and match only the uppercase form, so
    ' "\x1C" becomes character 28 while "\x1c" stays as text.
    For i = 0 To 255 '&HFF
      str = str.Replace(String.Format("\x{0:X2}", i), ChrW(i))
    Next i

    i = 0
    ' Each "\C" is replaced in turn, with a counter character appended, so the first marker gets
    ' 0, the next 1, and so on; adding or moving a "\C" shifts every later number.
    Do While InStr(str, "\C") > 0
      str = Replace(str, "\C", "ÿû" & ChrW(i), 1, 1)
      i += 1
    Loop

    str = str.Replace("\K", "ÿóO" & ChrW(160))
    str = str.Replace("\k", "ÿóK" & ChrW(8))	' clearln
    str = str.Replace("\r", vbCr)
    str = str.Replace("\n", vbLf)
    str = str.Replace("\Z", "ÿð" & ChrW(8))		' clear screen
    str = str.Replace("\B", "ÿü")
    str = str.Replace("\D", "ÿú")
    str = str.Replace("\u", "ÿòU" & ChrW(8))
    str = str.Replace("\M", "ÿò1" & ChrW(8))	' return memory
    str = str.Replace("\o", "ÿñO" & ChrW(8))	' observe no ack
    str = str.Replace("\O", "ÿñO" & ChrW(160))	' observe ack response 
    str = str.Replace("\T", "ÿòEþÿñ" & ChrW(0) & ChrW(15))

    ' Each character becomes its code in uppercase hex, at least two digits, so "A" becomes "41"
    ' and the result holds no readable text.
    For i = 0 To str.Length - 1
      sbPicCodeString.AppendFormat("{0:X2}", AscW(str.Chars(i)))
    Next

    Return sbPicCodeString.ToString

  End Function

  ''' <summary>
  ''' Returns parameter substring
  ''' you must pass the cmd param name:
  ''' at+rss_cmd=param1,param2%xx
  ''' </summary>
  Public Function GetParams(ByVal cmd As String, ByVal name As String) As String
    Dim stIx As Integer = cmd.IndexOf(name)
    If stIx >= 0 Then
      ' If no "=" follows the name, IndexOf returns -1 and stIx becomes 0, so the value is read
      ' from the start of cmd.
      stIx = cmd.IndexOf("=", stIx) + 1
      ' The value ends at the first CR or LF, or at the end of cmd. Example: "at+rsi_x=1,2\r\n" with
      ' name "at+rsi_x" gives "1,2".
      Dim endIx As Integer = cmd.IndexOfAny({CChar(vbCr), CChar(vbLf)}, stIx)
      If endIx < 0 Then endIx = cmd.Length
      If endIx > stIx Then
        Return cmd.Substring(stIx, endIx - stIx)
      End If
    End If
    ' Returned when the name is missing or the value is empty.
    Return ""
  End Function

  ''' <summary>
  ''' Split comma separated parameters of form:
  ''' at+rss_cmd=param1,param2%xx
  ''' as a String array
  ''' </summary>
  Public Function SplitParams(ByVal cmd As String, ByVal name As String, ByRef params() As String) As Integer
    ' "at+rsi_x=1,,3" gives params {"1", "", "3"} and a return of 3, with empty fields kept.
    Dim np As Integer = 0
    Try
      Dim s As String = GetParams(cmd, name)
      If s <> "" Then
        params = s.Split(","c)
        np = params.GetUpperBound(0) + 1
      End If
    Finally
      ' Runs even if GetParams throws, so on no values or an error params ends as a one-element
      ' array holding Nothing; any exception still propagates.
      If np = 0 Then
        ReDim params(0)
      End If
    End Try
    Return np
  End Function

  Public Function GetRandomPort() As String
    Dim r As New Random
    ' Random.Next excludes its upper bound, so the port is 49152 to 65534; the Integer is
    ' converted to String on return.
    Return r.Next(49152, 65535) ' ( \xc000 - \xFFFF)
  End Function

End Module
End Namespace
