Imports System.Text
Imports DorteTia.CALight
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary.FileSystem
Imports System.Threading
Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports IxlaLix.Helper
Imports IxlaLix.Extension
Imports ZenteBex.lvupdate
Imports ZenteBex.LockView.Helpers

Module modNorviRel

#Region "Norvirel Constants"

    ''' <summary>
    ''' Commas in a PSK are refused unless the module's firmware version compares at or above this
    ''' value; see MeetsMinimumFw.
    ''' </summary>
    Private Const PskCommaMinFw As String = "1.6.1"
    Private Const Obscured As String = "<OBSCURED>"
    Public Const HKLM As Integer = &H80000002
    Public Const ErrMoreData As Short = 234
    ''' <summary>
    ''' Equals ReadControl Or KeyQueryValue Or KeyEnumerateSubKeys Or KeyNotify: &amp;H20000 +
    ''' &amp;H1 + &amp;H8 + &amp;H10 = &amp;H20019.
    ''' </summary>
    Public Const KeyRead As Integer = &H20019
    Public Const ReadControl As Integer = &H20000
    Public Const KeyQueryValue As Short = &H1
    Public Const KeyEnumerateSubKeys As Short = &H8
    Public Const KeyNotify As Short = &H10
    Public Const Synchronize As Integer = &H100000

    'there are others...
    Public Const CmdStop As String = "0D0A" 'text CRLF, lol
    Public Const CmdError As String = "ERROR"
    Public Const CmdLsDelay As String = "Z:037E00080A000000" 'works in locking mode also
#End Region

#Region "Norvirel Enums"

    ''' <summary>
    ''' Each value is a block number on the lock. It is written in hex into the ZPR (read) and ZPW
    ''' (write) commands, so changing a value addresses a different block.
    ''' </summary>
    Public Enum FwBlock As Integer 'what I call the RP command blocks
        ImpinjScanParams = 30
        PicJoin = 1
        RssiJoin = 2
        Rssi = 3
        FwUpOk = 4
        AllInOne = 11
        FastPac = 12
        PublicKey = 13
        PrivateKey = 14
        RootCa = 15

        OperMode = 63
        Band = 62
        Init = 61
        Antenna = 60
        Scan = 59
        Psk = 58
        WepKey = 57
        Join = 56
        IpConf = 55
        TransModeParams = 54
        Eap = 53
        Tcp = 52
        Mac = 51
        FwVersion = 50
        LanIsProgrammed = 49
    End Enum

    ''' <summary>
    ''' Chooses which decoder ParseVal applies to a slice of the reply.
    ''' </summary>
    Public Enum ValType
        Ascii
        Lng
        Ip
        HexRaw
    End Enum

#End Region

#Region "Norvirel Module Variables"

    Public FeatureByte As Byte
    Public LongResponseMode As Boolean
    Public RpBaud As String
    Public RpLargeResponseAvgPkt As Long       'average size of large response data-grams
    Public RpRebootSeconds As Integer
    Public OneLineLengths As String

#End Region

#Region "Norvirel Security Certificate, Enterprise Certificate"

    Public Const CertNa As String = "NA"
    Public Const CertPresent As String = "Present"
    Public Const CertAllinone As String = "AllinOne"
    Public Const CertFast As String = "FAST"

#End Region

    ''' <summary>
    ''' Counted in bytes. SetBlock receives hex text, so its limit is 1024 hex characters.
    ''' </summary>
    Private Const MaxZblockSize As Short = 512

#Region "Utilities"

    ''' <summary>
    ''' Type 1 holds the key as a plain comma field. Any other type gives the key's length first, so
    ''' the key may contain commas.
    ''' </summary>
    Public Function GetPskFromCmd(cmd As String) As String
        'at+rsi_psk=2,0,<key>,MyAP
        'at+rsi_psk=1,Piano

        Try
            ' Anything malformed, such as a non-numeric length or a string that is too short,
            ' falls to the Catch and returns "".
            If GetCmdBlockParam(cmd, 1) = "1" Then
                GetPskFromCmd = GetCmdBlockParam(cmd, 2)
            Else
                Dim pskLen As Integer = CInt(GetCmdBlockParam(cmd, 2))
                ' The split is capped at three parts so the commas inside the key survive. For
                ' example, "at+rsi_psk=2,5,a,b,c,MyAP" gives the tail "a,b,c,MyAP", and its first
                ' 5 characters, "a,b,c", are the key.
                GetPskFromCmd = cmd.Split({","c}, 3)(2).Substring(0, pskLen)
            End If
        Catch ex As Exception
            GoTo SendEmpty
        End Try

        Exit Function
SendEmpty:
        GetPskFromCmd = ""
    End Function

    ''' <summary>
    ''' Returns the idx-th comma field after the first "=", stopping at the first CR or LF. An idx
    ''' below 1 returns the whole field list. A missing "=", an empty value or an index past the
    ''' last field returns "".
    ''' </summary>
    Public Function GetCmdBlockParam(cmd As String, Optional idx As Integer = 1) As String
        'at+rsi_eap=10,1,<key>,PIC,<user>,12345,
        'where cmd = at+rsi_eap= idx =1 *to get 10
        'where cmd = at+rsi_eap= idx =2 *to get 1
        'where cmd = at+rsi_eap= idx =3 *to get <key>
        'where cmd = at+rsi_eap= idx =4 *to get PIC
        GetCmdBlockParam = ""
        Try

            Dim sVal As String
            Dim idxStart As Long = InStr(1, cmd, "=")

            If idxStart > 0 Then

                Dim idxEnd As Long = idxStart + 1
                Dim fOK As Boolean = False

                'find the end of the line
                While idxEnd <= Len(cmd) And Not fOK
                    Select Case Mid(cmd, idxEnd, 1)
                        Case vbCr, vbLf
                            fOK = True
                        Case Else
                            idxEnd += 1
                    End Select
                End While

                If idxEnd > idxStart + 1 Then

                    'the value(s) of the param
                    sVal = Mid(cmd, idxStart + 1, idxEnd - (idxStart + 1))

                    If Len(sVal) > 0 Then

                        ' Fields are split on every comma, so a value that contains a comma spans
                        ' several indexes.
                        If idx < 1 Then
                            'return all the values comma-delimited
                            GetCmdBlockParam = sVal
                        Else

                            ' pick the value instance off the array
                            Dim ary() As String = Split(sVal, ",")

                            If idx - 1 <= UBound(ary) Then
                                GetCmdBlockParam = ary(idx - 1)
                            End If

                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            'do nothing - return the default
        End Try
    End Function

    ''' <summary>
    ''' Checked in order eap, wepkey, psk. A string with none of these maps to the PicJoin block.
    ''' </summary>
    Public Function GetSecurityBlock(pjs As String) As FwBlock
        If InStr(1, pjs, "rsi_eap") Then
            GetSecurityBlock = FwBlock.Eap
        Else
            If InStr(1, pjs, "rsi_wepkey") Then
                GetSecurityBlock = FwBlock.WepKey
            Else
                If InStr(1, pjs, "rsi_psk") Then
                    GetSecurityBlock = FwBlock.Psk
                Else
                    'default to picjoin block
                    GetSecurityBlock = FwBlock.PicJoin
                End If
            End If
        End If
    End Function

#Region " XP Browser Path Functions "

    ' Desc: Browser Functions 

    'RegEnumKeyEx Windows API function Declares

    Public Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubkey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
    Public Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As IntPtr) As Integer
    Public Declare Function RegEnumKeyEx Lib "advapi32.dll" Alias "RegEnumKeyExA" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByVal lpName As String, ByRef lpcbName As Integer, ByVal lpReserved As Integer, ByVal lpClass As String, ByRef lpcbClass As Integer, ByRef lpftLastWriteTime As FILETIME) As Integer

    ''' <summary>
    ''' Fills names with the subkeys of StartMenuInternet and sets idxLast to the last filled index,
    ''' or -1 when there are none. The array is sized one slot beyond idxLast. If the key cannot be
    ''' opened, idxLast keeps the caller's value.
    ''' </summary>
    Public Sub FillAryBrowserNames(ByRef names As String(), ByRef idxLast As Integer)

        'Informational Desc:  Fills array with browser names
        'LEGEND: 
        '    idxLast             Last filled Index of array
        '    KeyRead             For reading of Registry for a key
        '   HKLM                Hey at machine level
        '    names               Array with the names

        Dim lpreturnedstring As VB6FixedString = New VB6FixedString(256)
        Dim regkeyhandle As Long
        Dim retval As Integer
        Dim sav_files As String
        Dim sai_size As Long
        Dim ft_pfiletime As FILETIME
        Dim retval2 As Long
        Dim name_sub As Integer
        Dim name_val As String
        Dim id_val As Long

        sav_files = "SOFTWARE\Clients\StartMenuInternet"     'HKLM - modify the registry path to find the Browsers path
        ' Opening the key is the only failure shown to the user. Enumeration errors simply end the
        ' list.
        retval = RegOpenKeyEx(HKLM, sav_files, 0, KeyRead, regkeyhandle)
        If retval <> 0 Then
            FormHelper.ModalMsgError("Unable to open a Registry Key")
            Exit Sub
        End If

        name_sub = 0
        idxLast = -1
        While True
            ' id_val is both an input and an output of RegEnumKeyEx, so the 256-character buffer
            ' and its length are reset on every pass.
            lpreturnedstring.Value = "" : sai_size = 0 : id_val = 256
            name_val = Space(id_val)
            retval = RegEnumKeyEx(regkeyhandle, name_sub, name_val, id_val, 0, lpreturnedstring, sai_size, ft_pfiletime)
            retval2 = retval
            ' include extra muybe for extracting the Browsers path from the general path ignore those verions number or exe
            If retval2 = 234 Or retval2 = 0 Then       ' check for specified system errors
            Else
                Exit While
            End If
            ' The API fills a fixed-length buffer. Only the text before the first Chr(0) is the
            ' key name.
            name_val = Left(name_val, InStr(name_val, Chr(0)) - 1) ' Get the data; remove the extra chr(0) at end
            idxLast = idxLast + 1    ' increment the index value
            ' Preserve keeps the names already collected. The array always stays one element
            ' longer than idxLast.
            ReDim Preserve names(idxLast + 1)      ' redimension to array to add one for given path
            names(idxLast) = name_val    ' save the given data to be returned.
            name_sub = name_sub + 1
        End While
        RegCloseKey(regkeyhandle)
    End Sub

    ''' <summary>
    ''' Returns the registry path of the first name containing seek (case-insensitive) that has a
    ''' non-empty path. Names that match but have no path are skipped, and "" is returned if none
    ''' qualify.
    ''' </summary>
    Private Function GetPathFileOfName(seek As String, ByRef browsers As String()) As String

        'Informational Desc:  Get the Name to get the right path and name 
        'LEGEND: 
        '    seek             For name to find
        '   browsers          Array with all the names

        Dim i As Integer
        Dim idxMax As Integer
        Dim fFound As Boolean
        Dim browser_path As String = ""

        idxMax = UBound(browsers)
        While i <= idxMax And Not fFound
            If InStr(1, (UCase(browsers(i))), UCase(seek)) > 0 Then
                browser_path = lvSysParamUtil.clsSysParamUtil.GetBrowserPathFromRegistry(browsers(i))
                If browser_path <> "" Then
                    fFound = True
                Else
                    i += 1
                End If
            Else
                i += 1
            End If
        End While

        Return browser_path

    End Function


#End Region

    ''' <summary>
    ''' Returns "" when no browser is found, or when both are found and the user cancels the choice.
    ''' Names are matched by substring, so "FIRE" covers any Firefox key name.
    ''' </summary>
    Public Function GetBrowserPathFile() As String
        Dim browser_names() As String = {}
        Dim idxBrowsers As Integer

        Call FillAryBrowserNames(browser_names, idxBrowsers)

        If idxBrowsers >= 0 Then
            Dim chromePath = GetPathFileOfName("CHROME", browser_names)
            Dim firefoxPath = GetPathFileOfName("FIRE", browser_names)

            If firefoxPath <> "" AndAlso chromePath <> "" Then
                Select Case FormHelper.ModalYesNoCancel("Choose yes to use Google Chrome" + vbCrLf + "Choose no to use Mozilla Firefox")
                    Case DialogResult.Yes
                        Return chromePath
                    Case DialogResult.No
                        Return firefoxPath
                    Case Else
                        'cancelled, do nothing
                End Select
            ElseIf firefoxPath <> "" Then
                Return firefoxPath
            ElseIf chromePath <> String.Empty Then
                Return chromePath
            End If
        End If

        Return ""
    End Function

    <Obsolete("Use TrimEnd()")>
    Private Function NullTrim(str As String) As String
        'strip out any VB strings added as str = "abcd" + Chr(0) + Chr(0) + Chr(0)

        Dim i As Integer = 1
        Dim fDone As Boolean
        Dim s As String

        s = str
        While i <= Len(str) And Not fDone
            If Asc(Mid(str, i, 1)) = 0 Then
                fDone = True
            Else
                i += 1
            End If
        End While

        If fDone Then s = Left(str, i - 1)

        Return s
    End Function

    Private Function HexToLong(hex As String) As Long
        Return Val("&H" & hex)
    End Function

    ''' <summary>
    ''' A len of 0 means "to the end of str". For example, a 10-character str with start 3 reads 8
    ''' characters. On an exception the result stays "-1".
    ''' </summary>
    Public Function ParseVal(str As String, type As ValType, _
                                    Optional start As Long = 1, Optional len As Long = 0) As String
        'type Strings are derived from enumerated FwInfoType

        Dim s As String = "-1"
        Try
            If len = 0 Then len = Strings.Len(str) - (start - 1)

            Select Case type
                Case ValType.Ip
                    s = ParseIp(str, start, len)
                Case ValType.Ascii
                    s = ParseAscii(str, start, len)
                Case ValType.Lng
                    s = ParseLong(str, start, len)
                Case ValType.HexRaw
                    s = ParseRawHex(str, start, len)
            End Select

        Catch ex As Exception
            LogThisIDE(ex)
        End Try

        Return s

    End Function

    ''' <summary>
    ''' Emits the hex of each character in the order received, with no byte reversal.
    ''' </summary>
    Private Function ParseRawHex(str As String, start As Long, length As Long) As String

        'breaks up ONE LS-Byte format for processing
        Dim s As String = ""
        Dim i As Long
        Dim sOneByte As String

        sOneByte = Mid(str, start, length)

        For i = 1 To length
            s &= Hex2(Asc(Mid(sOneByte, i, 1)))
        Next

        Return s
    End Function

    ''' <summary>
    ''' Prepends each byte, so the last character's hex comes first. This reads little-endian data
    ''' as a big-endian hex number.
    ''' </summary>
    Private Function LsBtoHex(lsb As String) As String
        Dim s As String = ""
        Dim i As Long

        For i = 1 To Len(lsb)
            s = Hex2(Asc(Mid(lsb, i, 1))) & s
        Next

        Return s
    End Function

    Private Function ParseHex(str As String, start As Long, len As Long) As String
        'gives Hex value that preserves Intel format (LS byte first)
        Return LsBtoHex(Mid(str, start, len))
    End Function

    Private Function ParseIp(str As String, start As Long, len As Long) As String
        Dim s As String = ""
        Dim ip As Integer

        Dim OneByte As String = Mid(str, start, len)
        If len = 4 Then
            'decode 4 bytes of Intel(LsByte 1st) format
            For ip = 1 To 4
                s &= ParseLong(Mid(OneByte, ip, 1), 1, 1)
                If ip < 4 Then s &= "."
            Next
        Else
            'odd error
            FormHelper.ModalMsgError(String.Format("Not parsing {0} byte-length IPs yet!", len))
        End If

        Return s
    End Function

    Private Function ParseAscii(str As String, start As Long, len As Long) As String
        Return NullTrim(Mid(str, start, len))
    End Function

    ''' <summary>
    ''' Bytes are reversed first, so a multi-byte field reads as little-endian.
    ''' </summary>
    Private Function ParseLong(str As String, start As Long, len As Long) As Long
        'important to call LsBtoHex in case bytes are longer than 1 byte size
        ParseLong = HexToLong(LsBtoHex(Mid(str, start, len)))
    End Function

    ''' <summary>
    ''' Returns 0 unless str starts with "ERROR" (case-insensitive). Callers treat 0 as success.
    ''' </summary>
    Public Function RpResponseErrorNum(ByVal str As String) As Long
        If str.StartsWith(CmdError, StringComparison.OrdinalIgnoreCase) Then
            LogThisIDE(String.Format("RP Error: {0}", str), , , CmdError)
            ' Position 6 is the first character after the five letters of "ERROR". The bytes from
            ' there on are read as a little-endian number.
            ' A reply with no nonzero code after the text still counts as an error, as -1.
            Dim errNum As Long = CLng(ParseVal(str, ValType.Lng, 6))
            Return If(errNum = 0, -1, errNum)
        End If
    End Function

    ''' <summary>
    ''' Falls back to 3 when the lookup throws or the stored value is &amp;HFF.
    ''' </summary>
    Public Function GetFeatureByte(lsn As String) As Byte

        Dim jcol As New JColDLL.jCollection
        Dim bP5 As Long = &H3        'CA Norvirel Wifi

        Try

            ' DortaTro products are looked up through GetLockObjectIs. All others go through
            ' GetLockObject.
            If TypeOf ProductHelper.GetByLsn(lsn) Is IxlaLix.Product.DortaTro Then
                jcol = GetLockObjectIs(lsn)
            Else
                jcol = GetLockObject(lsn, "WAS")
            End If

            GetFeatureByte = CByte(jcol.qi("FeatureByte").ii(bP5))

            If GetFeatureByte = &HFF Then GetFeatureByte = bP5   'in case it's not populated in DB

        Catch ex As Exception
            LogThisIDE(ex)
            GetFeatureByte = bP5

        End Try

    End Function

#End Region

#Region "Block Build-Out routines"

    ''' <summary>
    ''' Stores each connection command as text converted to hex, with CmdStop appended so the block
    ''' ends in CR LF, which GoodBlock checks for. getExclusive is False because the caller already
    ''' holds exclusive mode. A False from SetBlock does not stop the sequence; only an exception
    ''' makes this return False.
    ''' </summary>
    Private Function StoreRawCmds(ByRef rp As EvveRex.NorviRel) As Boolean

        Try

            SendStatus("Storing Connection Commands...")

            SetBlock(FwBlock.OperMode, strtohex(rp.OperMode.GetRpCmd) & CmdStop, False)
            SetPBar(-91)
            SetBlock(FwBlock.Antenna, strtohex(rp.Antenna.GetRpCmd) & CmdStop, False)
            SetPBar(-91)
            SetBlock(FwBlock.Band, strtohex(rp.Band.GetRpCmd) & CmdStop, False) '<--- this is frequency specs 
            SetPBar(-91)
            SetBlock(FwBlock.Eap, strtohex(rp.Eap.GetRpCmd) & CmdStop, False)
            SetPBar(-91)
            SetBlock(FwBlock.Init, strtohex(rp.Init.GetRpCmd) & CmdStop, False)
            SetPBar(-91)
            SetBlock(FwBlock.IpConf, strtohex(rp.IPConf.GetRpCmd) & CmdStop, False)
            SetPBar(-91)
            SetBlock(FwBlock.Join, strtohex(rp.Join.GetRpCmd) & CmdStop, False)
            SetPBar(-91)
            SetBlock(FwBlock.Psk, strtohex(rp.Psk.GetRpCmd) & CmdStop, False)
            SetPBar(-91)
            SetBlock(FwBlock.Scan, strtohex(rp.Scan.GetRpCmd) & CmdStop, False)
            SetPBar(-91)
            SetBlock(FwBlock.Tcp, strtohex(rp.Tcp.GetRpCmd) & CmdStop, False)
            SetPBar(-91)
            SetBlock(FwBlock.TransModeParams, strtohex(rp.TransModeParams.GetRpCmd(False)) & CmdStop, False)
            SetPBar(-91)
            SetBlock(FwBlock.WepKey, strtohex(rp.WepKey.GetRpCmd) & CmdStop, False)
            SetPBar(-91)
            Return True

        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The PicJoin string is logged only as obscured because it carries security data. Only a
    ''' PicJoin write failure returns False. Failures on RssiJoin and Rssi are logged as warnings.
    ''' </summary>
    Private Function StorePicJoinCmd(rp As EvveRex.NorviRel) As Boolean

        'must be done AFTER the security cmd block operations

        Dim s As String

        SendStatus("Store Association Commands...")

        'First, insure that we add CRLF to the div-char separated lists of params on PicJoin
        s = rp.GetPicJoinString(True)
        XLog("PicJoin: [Security Block Data OBSCURED]", , LogLevels.Debug)

        If SetBlock(FwBlock.PicJoin, s, False) Then

            s = rp.GetPicJoinString(False)
            XLog("RssiJoin: " & s, , LogLevels.Debug)
            If Not SetBlock(FwBlock.RssiJoin, s, False) Then LogThisIDE("Failed to set network test block",, , "WARNING")

            s = "FFF00861742B7273695F727373693F0D0AFFF34F08FFF34B08"
            XLog("Rssi: " & s, , LogLevels.Debug)
            If Not SetBlock(FwBlock.Rssi, s, False) Then LogThisIDE("Failed to set RSSI query block",, , "WARNING")

            Return True

        Else
            Return False
        End If

    End Function

#End Region

#Region "Send + Receive data-Blocks"

    ''' <summary>
    ''' Reads block blk from the lock and sends its text to the radio. If the stored block already
    ''' reads as ERROR, that text is returned without sending anything.
    ''' </summary>
    Public Function SendBlock(ByRef frm As VB6Form, blk As FwBlock, Optional wait As Boolean = True) As String

        Try

            Application.UseWaitCursor = True

            'clear buffer, get whole block from LS, parse out the data from the ZPR## string
            Dim s As String = GetBlock(frm, blk)

            If RpResponseErrorNum(s) Then
                LogThisIDE(String.Format("SendBlock Failed: {0}, Hex: {1}", CInt(blk), frm.Tag.ToString), , , CmdError)
                Return s
            End If

            If SendCmdNorviRelRadio(frm, s, wait, "OK") Then
                ' Drops the first 19 characters of the hex reply and decodes the rest to text.
                SendBlock = HexToString(Mid(frm.Tag, 20)) 'strip out the ZPR##: header
            Else
                LogThisIDE(String.Format("SendBlock Problem: {0}, Hex: {1}", CInt(blk), frm.Tag.ToString), , , CmdError)
                SendBlock = HexToString(Mid(frm.Tag, 20)) 'strip out the ZPR##: header
                ' A failed send always returns text starting with "ERROR": either the radio's own
                ' error reply or CmdError.
                If Left(SendBlock, 5) <> CmdError Then
                    SendBlock = CmdError
                End If
            End If

        Catch ex As Exception
            LogThisIDE(ex)
            SendBlock = CmdError
        Finally
            Application.UseWaitCursor = False
        End Try

    End Function

    ''' <summary>
    ''' The scan reply can exceed a normal reply, so it goes through the large-response path. That
    ''' path expects up to MaxZblockSize + 8 = 520 bytes and requires a CRLF to be seen.
    ''' </summary>
    Public Function SendScanBlock(ByRef frm As VB6Form) As String

        Try

            Application.UseWaitCursor = True

            'clear buffer, get whole block from LS, parse out the data from the ZPR## string
            Dim s As String = GetBlock(frm, FwBlock.Scan)

            If RpResponseErrorNum(s) = 0 Then
                ClearArrays()
                FillArray(s, "")
                If TransmitZCmdLargeResponse(frm, AssembleWirelessCommand(0, False), MaxZblockSize + 8, vbCrLf, True) Then
                    SendScanBlock = HexToString(Mid(frm.Tag, 20)) 'strip out the ZPR##: header
                Else
                    LogThisIDE(String.Format("SendScanBlock: {0}, raw: {1}", CInt(FwBlock.Scan), frm.Tag.ToString), , , CmdError)
                    SendScanBlock = HexToString(Mid(frm.Tag, 20)) 'strip out the ZPR##: header
                    If Left(SendScanBlock, 5) <> CmdError Then SendScanBlock = CmdError
                End If
            Else
                LogThisIDE(String.Format("SendScanBlock: {0}, raw: {1}", CInt(FwBlock.Scan), frm.Tag.ToString), , , CmdError)
                Return s 'error
            End If

        Catch ex As Exception
            LogThisIDE(ex)
            SendScanBlock = CmdError
        Finally
            Application.UseWaitCursor = False
        End Try

    End Function

    ''' <summary>
    ''' These query commands are stored as blocks like any other. They run only when sent with
    ''' SendBlock.
    ''' </summary>
    Private Sub StoreQueryCmds()

        SendStatus("Storing Query Commands...")
        SetBlock(FwBlock.Mac, strtohex("at+rsi_mac?") & CmdStop, False)   'do own parse
        SetPBar(-91) ' Mac address delay
        SetBlock(FwBlock.FwUpOk, strtohex("at+rsi_FWUPOK") & CmdStop, False)   'Search FWUPOK block instead reading with GetBlock
        SetPBar(-91)
        SetBlock(FwBlock.FwVersion, strtohex("at+rsi_fwversion?") & CmdStop, False)
        SetPBar(-91) ' FW Version delay
    End Sub

#End Region

    ''' <summary>
    ''' Order matters. LanIsProgrammed is written False before any settings and True only after all
    ''' of them succeed, so an interrupted save leaves it False. Any Throw inside lands in the
    ''' Catch, which reports the error and returns False.
    ''' </summary>
    Public Function SaveSettingsToNorviRel(ByRef frm As frmNetwModuleConfig, ByRef rp As EvveRex.NorviRel) As Boolean

        Try

            If GetExclusiveMode("", 9, True) Then

                InitPBar(24, "Saving WLAN Settings...")

                StoreQueryCmds()    'commands that are just pre-processed, setting MACADDR, FEATUREBYTE, no storage in FLSH2

                ' Key type 4, which is set by SetPsk for a comma, needs firmware at or above
                ' PskCommaMinFw. The check initializes the radio and reads its version before
                ' anything is stored.
                If frm.txtPSK.Text.Contains(",") Then
                    SendStatus("Evaluating FW compatibility...")
                    LogThisIDE("PSK contains comma.", , True)
                    If Not MeetsMinimumFw(frm, PskCommaMinFw) Then
                        Throw New Exception("WLAN module's FW does not support commas in the PSK. WLAN module requires FW v1.6.1 or greater to support commas in the PSK.")
                    End If
                End If

                If SetBlock(FwBlock.LanIsProgrammed, strtohex("False"), False) Then

                    SendStatus("Initialize configuration values...")
                    If SetRpObjects(frm, rp) Then

                        SetPBar(-91)    'pending first input

                        If StoreRawCmds(rp) Then

                            ' Certificates must be stored after the PSK or WEP key block.
                            If StorePicJoinCmd(rp) Then
                                'cert setup must be AFTER the Psk or WepKey command
                                If Not frm.fraEnterprise.Visible Then
                                    frm.ClearRadiusControls()
                                End If
                                If Not frm.SaveCertsToRpModule() Then
                                    Throw New Exception("SaveCertsToRPModule = False")
                                End If
                            Else
                                Throw New Exception("StorePicJoinCmd = False")
                            End If

                        Else
                            Throw New Exception("StoreRawCmds = False")
                        End If

                    Else
                        Throw New Exception("SetCmdObjects = False")
                    End If

                    SetPBar(28) 'pending final set

                    If Not SetBlock(FwBlock.LanIsProgrammed, strtohex("True"), False) Then
                        LogThisIDE("Failed to record success of SaveSettingsToNorviRel...",, , CmdError)
                    Else
                        SendStatus("Programming Successful")
                    End If

                Else
                    Throw New Exception("SetBlock LanIsProgrammed = False")
                End If

            Else
                Throw New Exception("Failed to place lock in Exclusive Mode")
            End If

            Return True

        Catch ex As Exception
            SendStatus("Programming Failure!")
            FormHelper.ModalMsgError(ex)
            Return False

        End Try

    End Function

#Region "CmdObjects - Set, read, convert"

    ''' <summary>
    ''' The comparison uses Version, not strings, so "1.10.0" is at or above "1.6.1" and "1.6.0" is
    ''' not. A reply that Version cannot parse throws, and Catch rethrows it to the caller.
    ''' </summary>
    Private Function MeetsMinimumFw(ByRef form As frmNetwModuleConfig, str As String) As Boolean
        Try
            Dim minVersion As New Version(str)
            If InitNorviRel(form, False, True) Then
                Dim rtnstr As String = SendBlock(form, FwBlock.FwVersion)

                ' Wait for response from module before closing action form
                If RpResponseErrorNum(rtnstr) = 0 Then
                    ' Skips the first two characters of the reply before the version text.
                    rtnstr = ParseVal(rtnstr, ValType.Ascii, 3, 0)
                    Dim version As New Version(rtnstr)

                    If version.CompareTo(minVersion) >= 0 Then
                        Return True
                    End If
                End If
            End If
        Catch
            Throw
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Builds a fresh NorviRel from the form fields and assigns it to rp only when every field
    ''' converts. On any exception rp is left as it was and False is returned.
    ''' </summary>
    Private Function SetRpObjects(ByRef form As frmNetwModuleConfig, ByRef rp As EvveRex.NorviRel) As Boolean

        Try

            Dim sec As Integer
            Dim frmCmd As New EvveRex.NorviRel

            frmCmd.Band.MyVal = form.GetBandIdx()    'by Region, such as Europe, Asia, Middle East, etc

            frmCmd.Join.Ssid = form.txtSSID.Text
            frmCmd.Scan.Ssid = form.txtSSID.Text

            ' In DHCP mode the address, gateway and subnet are sent as "0".
            If form.optLockIP(0).Value Then
                frmCmd.IPConf.DhcpMode = 1  'DHCP mode, re-verified 1/3/13...
                frmCmd.IPConf.Gateway = "0"
                frmCmd.IPConf.Subnet = "0"
                frmCmd.IPConf.IP = "0"
            Else
                frmCmd.IPConf.DhcpMode = 0  'static IP mode
                frmCmd.IPConf.IP = form.txtIP(1).Text & "." & form.txtIP(2).Text & "." & form.txtIP(3).Text & "." & form.txtIP(4).Text
                frmCmd.IPConf.Gateway = form.txtGIP(1).Text & "." & form.txtGIP(2).Text & "." & form.txtGIP(3).Text & "." & form.txtGIP(4).Text
                frmCmd.IPConf.Subnet = form.txtSubIP(1).Text & "." & form.txtSubIP(2).Text & "." & form.txtSubIP(3).Text & "." & form.txtSubIP(4).Text
            End If

            sec = CInt(GetSelectedOptionIndex(form.optSecuritytype))

            SetCmdObjectsSecurity(frmCmd, form, sec)

            ' The first server octet goes into ServerIpv4_3 and the last into ServerIpv4_0. CInt
            ' throws on a blank or non-numeric box.
            frmCmd.TransModeParams.ServerIpv4_3 = CInt(form.txtSIP(1).Text)
            frmCmd.TransModeParams.ServerIpv4_2 = CInt(form.txtSIP(2).Text)
            frmCmd.TransModeParams.ServerIpv4_1 = CInt(form.txtSIP(3).Text)
            frmCmd.TransModeParams.ServerIpv4_0 = CInt(form.txtSIP(4).Text)
            frmCmd.TransModeParams.ServerPort = CInt(CLng(form.txtPort.Text))

            frmCmd.Tcp.DestIpAddr = String.Format("{0}.{1}.{2}.{3}", form.txtSIP(1).Text, form.txtSIP(2).Text, form.txtSIP(3).Text, form.txtSIP(4).Text)
            frmCmd.Tcp.DestSocket = form.txtPort.Text
            ' Rnd() is below 1, so the local port falls between 49152 and 65152, inside the
            ' dynamic port range that ends at 65535.
            frmCmd.Tcp.ModuleSocket = CLng(Rnd() * 16000 + 49152)

            rp = frmCmd 'copy to parent object

            Return True

        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Types above 4 select operating mode 2 and fill the EAP credentials. Types 0 to 4 use mode 0.
    ''' FeatureBitMap starts from the object's current value: it gains 1 for no security and 2 for
    ''' WPA or WPA2. Types 7 and 8 match no Case and leave SecurityMode as it was.
    ''' </summary>
    Private Sub SetCmdObjectsSecurity(ByRef rp As EvveRex.NorviRel, ByRef form As frmNetwModuleConfig, type As Integer)
        Dim wep As String
        Dim feat As Long = rp.OperMode.FeatureBitMap

        'determine LWMáhigh value first...
        If type > 4 Then
            rp.OperMode.OperMode = 2    'enterprise type
        Else
            rp.OperMode.OperMode = 0    'type 0-4 is how we call WiFi Direct...
        End If

        Select Case type
            Case 0     'none
                feat += 1
                rp.Join.SecurityMode = 0
            Case 1, 2    'WEP
                rp.Join.SecurityMode = 3
                wep = MakeWepKey(form)
                If wep <> "" Then rp.WepKey.Key1 = wep
            Case 3     'WPA
                SetPsk(form, rp)
                feat += 2
                'security modes obscuring the cipher
                rp.Join.SecurityMode = 1
            Case 4     'WPA2
                SetPsk(form, rp)
                'security* modes obscuring the cipher**
                feat += 2
                rp.Join.SecurityMode = 2
            Case 5, 9     'WPA / WPA2 enterprise
                rp.Join.SecurityMode = 4
            Case 6, 10    'custom
                rp.Join.SecurityMode = 5
        End Select

        If type > 4 Then
            rp.Eap.UserId = form.txtRadiusUname.Text
            rp.Eap.UserPw = form.txtRadiusUPW.Text
            rp.Eap.EapMethod = form.EapText
        End If

        rp.OperMode.FeatureBitMap = feat

    End Sub

    ''' <summary>
    ''' Key type 4 is chosen only when the PSK contains a comma. SaveSettingsToNorviRel refuses that
    ''' type on firmware below PskCommaMinFw.
    ''' </summary>
    Private Sub SetPsk(ByRef form As frmNetwModuleConfig, ByRef rp As EvveRex.NorviRel)
        If form.txtPSK.Text.Contains(",") Then          ' check for the use of the comma
            rp.Psk.KeyType = 4       ' ASCII with comma supported
        Else
            rp.Psk.KeyType = 1       ' ASCII only, normal process
        End If
        rp.Psk.TheKey = form.txtPSK.Text
    End Sub

    ''' <summary>
    ''' Returns "" when the first key box shows "*" characters, and the caller then keeps the
    ''' existing key. Otherwise boxes 0 to 12 are joined when box 5 is visible, or 0 to 4 when it is
    ''' not, for 13 or 5 boxes.
    ''' </summary>
    Private Function MakeWepKey(ByRef form As frmNetwModuleConfig) As String
        Dim i, intLast As Integer
        Dim s As String = ""

        'bypass the WEP code if text is censored
        If InStr(1, form.txtWEPKey(1).Text, "*") = 0 Then
            If form.txtWEPKey(5).Visible Then intLast = 12 Else intLast = 4
            For i = 0 To intLast
                s &= form.txtWEPKey(i).Text
            Next
        End If

        Return s    '"" means error
    End Function

    'Be very, very, very careful about the use of this method!
    Public Function InitNorviRel(ByRef form As Form, useBandFromForm As Boolean, Optional isGenericOK As Boolean = False) As Boolean

        ' Sends reset, then the opermode, band, init and antenna blocks in that order, stopping at
        ' the first error. Returns False on any exception because the Catch does not set the
        ' result.
        Try

            Application.UseWaitCursor = True
            ' The band is read from frmNetwModuleConfig itself, not from the form passed in.
            Dim band As Integer = CInt(frmNetwModuleConfig.GetBandIdx())


            If Not SendCmdNorviRelRadio(form, "_reset") Then XLog("Unsuccessful RESET in InitNorviRel", , LogLevels.Debug)

            'starting... 
            Dim response As String = SendBlock(form, FwBlock.OperMode)

            If RpResponseErrorNum(response) = 0 Then
                Dim getting_there As Boolean
                If useBandFromForm Then
                    getting_there = SendCmdNorviRelRadio(form, "_band=" & band)
                Else
                    response = SendBlock(form, FwBlock.Band)
                    getting_there = (RpResponseErrorNum(response) = 0)
                End If

                If getting_there Then

                    response = SendBlock(form, FwBlock.Init)
                    If RpResponseErrorNum(response) = 0 Then

                        ' The reply to init carries the MAC address: 6 bytes starting at offset 3
                        ' of the decoded reply, stored as raw hex.
                        SaveMacToJcObject(ParseVal(HexToString(Mid(form.Tag.ToString, 20)), ValType.HexRaw, 3, 6))

                        response = SendBlock(form, FwBlock.Antenna)
                        If RpResponseErrorNum(response) = 0 Then InitNorviRel = True

                    End If

                End If

            End If


            ' Used only when isGenericOK is set. It repeats the sequence with fixed command text
            ' instead of the stored blocks.
            If Not InitNorviRel And isGenericOK Then

                'This portion is purely for robustness...
                'Given current design, the above block *should* succeed

                LogThisIDE("Initializing RP radio with generic values",,, "INFO")

                SendCmdNorviRelRadio(form, "_reset")
                If SendCmdNorviRelRadio(form, "_opermode=0") Then
                    If SendCmdNorviRelRadio(form, "_band=" & band) Then
                        If SendCmdNorviRelRadio(form, "_init") Then
                            SaveMacToJcObject(ParseVal(HexToString(Mid(form.Tag.ToString, 20)), ValType.HexRaw, 3, 6))
                            If SendCmdNorviRelRadio(form, "_antenna=0,3,3") Then
                                InitNorviRel = True
                            End If
                        End If
                    End If
                End If

            End If

            'If got this far without success, FAIL...

            If Not InitNorviRel Then FormHelper.ModalMsgError("Unable to initialize RP radio.")

        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            Application.UseWaitCursor = False
        End Try

    End Function

#End Region

#Region "Detect Radio type + Response Logic"

    ''' <summary>
    ''' Bit &amp;H10 of FeatureByte marks a Norvirel radio. Every other value is treated as
    ''' ConnectOne.
    ''' </summary>
    Public Function IsNorviRelRadio() As Boolean
        Return (FeatureByte And &H10) <> 0
    End Function

    Public Function IsConnOneRadio() As Boolean
        Return Not IsNorviRelRadio()             'case where ConnectOne is installed in Norvirel LS
    End Function

    ''' <summary>
    ''' The wait is in tenths of a second: the default of 15 gives 1.5 s. Tag is polled as hex.
    ''' Success is the hex of seeking, or seeking in the decoded text after the last ":". The
    ''' radio's error text ends the wait early as a failure.
    ''' </summary>
    Public Function GoodResponse(form As VB6Form, Optional seeking As String = "", Optional wait As Short = 15) As Boolean
        'a series of string comparisons have to be made while the buffer Tag fills...

        Dim lastTag As String = ""
        Dim errTextHex As String
        Dim errText As String = ""
        Dim seekHex As String
        Dim fGood As Boolean
        Dim fQuit As Boolean
        Dim timer As New Stopwatch

        ' The empty-seek terminator is compared as it stands, not converted to hex.
        If seeking = "" Then
            seekHex = "%Z:" 'expecting reply terminator
        Else
            seekHex = strtohex(seeking)
        End If

        If IsNorviRelRadio() Then
            errTextHex = strtohex(CmdError)
        ElseIf IsConnOneRadio() Then
            errTextHex = strtohex("I/ERR")
        Else
            errTextHex = strtohex("NoErr?")
        End If

        timer.Start()

        While Not fQuit AndAlso timer.ElapsedMilliseconds < (wait * 100)

            If form.Tag.ToString <> "" AndAlso lastTag <> form.Tag.ToString Then
                lastTag = form.Tag

                XLog(String.Format("GoodResponse: {0}", lastTag), , LogLevels.Debug)
                If InStr(1, lastTag, seekHex) > 0 Then
                    fGood = True
                    fQuit = True
                ElseIf InStr(1, lastTag, errTextHex) > 0 Then
                    ' failure message detected
                    fQuit = True
                ElseIf lastTag.Contains(":") Then
                    If lastTag.Substring(lastTag.LastIndexOf(":") + 1).HexToPrintableAscii().Contains(seeking) Then
                        fGood = True
                        fQuit = True
                    End If
                End If
            End If

            DoEvents6()

        End While

        timer.Stop()

        ' A missed FWUPREQ is logged in the short form.
        If Not fGood And seeking <> "FWUPREQ" Then
            errText = String.Format("RESP: {0}, raw: {1}, sought: {2}, time: {3}ms", HexToString(Mid(lastTag, 20)), lastTag, seeking, timer.ElapsedMilliseconds)
        Else
            errText = String.Format("RESP: {0}", HexToString(Mid(lastTag, 20)))
        End If
        LogThisIDE(errText,, True)

        Return fGood

    End Function

    ''' <summary>
    ''' A block reply is good when it contains "%ZRP", the block number in hex and ":", and ends in
    ''' CR LF hex in either byte order. "NONE" marks an empty block. "Data Error" marks a block that
    ''' was never written.
    ''' </summary>
    Private Function GoodBlock(ByRef form As Form, cmd As FwBlock) As Boolean

        Dim isGood As Boolean = False
        Dim goodBlockHeader As String = "%ZRP" & Hex2(CShort(cmd)) & ":"
        Dim Response As String = form.Tag
        Dim errText As String = ""

        If Response <> "" Then

            If InStr(1, Response, goodBlockHeader) > 0 Then
                'predicts good string return from LS when asking for a specific CMD block
                If Right(Response, 4) = CmdStop OrElse Right(Response, 4) = "0A0D" Then 'for now, no y/n differentiator...
                    'at least one '\r' to terminate...
                    isGood = True
                ElseIf InStr(1, Response, "NONE") > 0 Then
                    'special case where nothing has been configured in the CMD
                    XLog("BLOCK EMPTY: " & CInt(cmd), , LogLevels.Info)
                End If
            ElseIf InStr(1, Response, "Data Error") > 0 Then
                'block being sought was never written to (ergo no interrogation string)
                XLog("BLOCK UNINITIALIZED: " & CInt(cmd), , CmdError)
            End If

        End If

        If Not isGood Then

            errText = "BAD BLOCK in GetBlock * Rcvd: "

            If IsSecurityBlock(cmd) Then
                errText &= "[Security Block Data OBSCURED]"
            Else
                errText &= vbCrLf & "  RAW: " & Response & vbCrLf & " CONV: " & HexToString(Mid(Response, 8))
            End If

            LogThisIDE(errText,, True, CmdError)

        Else

            errText = "GOOD BLOCK in GetBlock * Rcvd: "

            If IsSecurityBlock(cmd) Then
                errText &= "[Security Block Data OBSCURED]"
            Else
                errText &= "Rcvd: " & vbCrLf & HexToString(Mid(Response, 8))
            End If

            XLog(errText, , LogLevels.Debug)

        End If

        Return isGood

    End Function

    ''' <summary>
    ''' The contents of these blocks are never logged. Add any new block that carries keys or
    ''' credentials here.
    ''' </summary>
    Private Function IsSecurityBlock(blockType As FwBlock) As Boolean
        Select Case blockType
            Case FwBlock.PicJoin, FwBlock.AllInOne, FwBlock.FastPac, FwBlock.PublicKey, FwBlock.PrivateKey, FwBlock.RootCa, FwBlock.Eap, FwBlock.WepKey, FwBlock.Psk
                Return True
            Case Else
                Return False
        End Select
    End Function

#End Region

#Region "LS Security Block Get / Set"

    ''' <summary>
    ''' Returns the stored block decoded to text with the first 7 characters removed, or CmdError
    ''' when the lock does not answer.
    ''' </summary>
    Public Function GetBlock(form As System.Windows.Forms.Form, block As FwBlock) As String
        'clears TCP buffer before pinging the lock...
        'then parses the response to return just the Hexadecimal digits which equals the response from the lock w/o the ZPR## header

        Dim cmd As String = "ZPR" & IxlaLix.Extension.MyExtensions.ToHexString(block)
        Dim match As String = "%ZR"

        If SendTCPmsg(cmd, match, Nothing, 50) Then
            GetBlock = HexToString(Mid(form.Tag, 8)) 'strip out the ZPR##: header
        Else
            'think gracefully...
            GetBlock = CmdError
        End If

    End Function

    ''' <summary>
    ''' Unlike GetBlock, this returns the raw hex and returns "" on failure.
    ''' </summary>
    Public Function GetIpjBlock(form As Form) As String

        Dim cmd As String = "ZPR" & Hex2(FwBlock.ImpinjScanParams) 'impinj block to be checked for existence
        Dim match As String = "%ZR"

        If SendTCPmsg(cmd, match) Then
            GetIpjBlock = Mid(form.Tag, 8) 'strip out the ZPR##: header
        Else
            'think gracefully...
            GetIpjBlock = ""
        End If

    End Function

    ''' <summary>
    ''' str must already be hex text, so it holds Len(str) \ 2 bytes. For example, 1100 hex
    ''' characters is 550 bytes, which exceeds the limit; the method then shows an error and returns
    ''' False.
    ''' </summary>
    Public Function SetBlock(blk As Integer, str As String, _
                                    Optional getExclusive As Boolean = True) As Boolean
        'handles up to 520 byte blocks, which is all up to and including CUSTOM AP device BLOB, 
        'but not including the reset required of that operation...

        Dim fGood As Boolean = True
        Dim ok As Boolean = False
        Dim cmd As String = String.Format("ZPW{0}:{1}", Hex2(blk), str)
        Dim match As String = String.Format("%ZRP")

        Try

            Dim blocklen As Integer = Len(str) \ 2
            If blocklen > MaxZblockSize Then
                Throw New Exception(String.Format("ZPW over limit: {0} exceeds max block size {1}.", blocklen, MaxZblockSize))
            End If

            ' Exclusive mode is taken and released here only when getExclusive is True. Callers
            ' that pass False must already hold it.
            If getExclusive Then fGood = GetExclusiveMode("", 9, True)

            If fGood Then

                If SendTCPmsg(cmd, match) Then ok = True

            End If

            'leave_either_way...

            If getExclusive Then SendModeRequest("M0", ExclusiveLsn)

            If fGood AndAlso Not ok Then Throw New Exception(cmd)

            Return ok

        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Waits are stored in tenths of a second. Commands containing ipconf, scan, join or tcp read
    ''' RPRESPONSEWAITSECS (default 15) clamped to 10–30 s, so an ini value of 45 gives "300". All
    ''' others get 1 s, stored as "10". A non-numeric ini value makes Short.Parse throw.
    ''' </summary>
    Public Sub FillRpArray(param As String)
        aryParam(SelectedIdx) = param
        aryValue(SelectedIdx) = ""
        ' Expects at least 10 characters more than the command itself.
        aryMinChars(SelectedIdx) = CStr(10 + Len(param))

        Dim respWait As Short
        'account for addl params not listed here, or about trimming need for RP that requires fewer params in a query
        If InStr(1, param, "_ipconf") > 0 OrElse InStr(1, param, "_scan") > 0 OrElse InStr(1, param, "_join") > 0 OrElse InStr(1, param, "_tcp") > 0 Then
            respWait = Short.Parse(lvSysParamUtil.clsSysParamUtil.GetIni("RPRESPONSEWAITSECS", "15"))
            If respWait > 30 Then
                respWait = 30
            ElseIf respWait < 10 Then
                respWait = 10
            End If

            XLog("Response wait " & respWait & " seconds for NorviRel Command : " + param, , LogLevels.Debug)
        Else
            respWait = 1 '10 seconds...this could be an issue if the lock is forced to clear...
        End If

        aryWaitFor(SelectedIdx) = CStr(respWait * 10)    'adding value sent by server to ini file.
        aryWaitAfter(SelectedIdx) = "30"            'ditto, for 2 sec...
    End Sub

    ''' <summary>
    ''' Returns False on any send failure, bad response or exception, with the message shown as
    ''' status. With wait False, it only pauses 500 ms and does not check the reply.
    ''' </summary>
    Public Function SendCmdNorviRelRadio(ByRef form As Form, cmd As String, _
                            Optional wait As Boolean = True, Optional waitFor As String = "OK") As Boolean
        Try
            Dim printableCmd As String = ObscureCmd(cmd).Trim
            ' The arrays are cleared first, so the command just filled is the one
            ' AssembleWirelessCommand(0, …) sends.
            ClearArrays()
            FillRpArray(cmd)

            LogThisIDE("RP CMD: " & printableCmd, , True)
            'wire up display tag here, so that the response of "OK" displays the cmd...

            If SendTCPmsg(AssembleWirelessCommand(0, False), "%Z") Then

                If wait Then
                    ' Adds half a second to the stored wait. For example, 15 s becomes 150 + 5 =
                    ' 155 tenths.
                    If Not GoodResponse(form, waitFor, CShort(CShort(aryWaitFor(0)) + 5)) Then
                        Throw New Exception(String.Format("Bad response to cmd: {0}, expected: {1}", printableCmd, waitFor))
                    End If
                Else
                    'test mode, just wait for 'OK' to show in the display tag before sending the next test command...
                    Thread.Sleep(500)
                End If

            Else
                Throw New Exception("Failed to send cmd: " & printableCmd)
            End If

            'if got this far, success
            Return True

        Catch ex As Exception
            SendStatus(ex.Message)
            LogThisIDE(ex)
        End Try

    End Function

    ''' <summary>
    ''' Produces the logged form of a command, with keys, certificate fields and EAP credentials
    ''' replaced by &lt;OBSCURED&gt;. The "at+rsi" prefix is added first so short forms like
    ''' "_psk=…" still match.
    ''' </summary>
    Private Function ObscureCmd(cmd As String) As String
        Dim obscuredCmd As String = cmd
        If Not obscuredCmd.StartsWith("at+rsi", StringComparison.OrdinalIgnoreCase) Then
            obscuredCmd = "at+rsi" + obscuredCmd
        End If
        If obscuredCmd.Contains("at+rsi_psk") Then
            obscuredCmd = obscuredCmd.Replace(GetPskFromCmd(obscuredCmd), Obscured)
        ElseIf obscuredCmd.Contains("at+rsi_cert") Then
            obscuredCmd = StrHelper.Replace(obscuredCmd, GetCmdBlockParam(obscuredCmd, 3), Obscured)
            obscuredCmd = StrHelper.Replace(obscuredCmd, GetCmdBlockParam(obscuredCmd, 4), Obscured)
        ElseIf obscuredCmd.Contains("at+rsi_eap") Then 'both prepare_eap and store_eap commands
            obscuredCmd = StrHelper.Replace(obscuredCmd, GetCmdBlockParam(obscuredCmd, 4), Obscured)
            obscuredCmd = StrHelper.Replace(obscuredCmd, GetCmdBlockParam(obscuredCmd, 3), Obscured)
        ElseIf obscuredCmd.Contains("at+rsi_wepkey") Then 'both prepare_wepkey and store_wepkey commands
            ' WEP commands are replaced whole rather than field by field.
            obscuredCmd = String.Format("at+rsi_wepkey={0}", Obscured)
        End If
        Return obscuredCmd
    End Function

    ''' <summary>
    ''' Sends cmd, then pads with CmdLsDelay commands so the lock keeps returning data until the
    ''' whole reply is buffered. Returns False on any exception, including a division by zero when
    ''' RpLargeResponseAvgPkt is 0.
    ''' </summary>
    Public Function TransmitZCmdLargeResponse(form As Form, cmd As String, bytesExpect As Integer, _
                                            Optional seek As String = vbCrLf, Optional isSeekDetect As Boolean = False) As Boolean
        'LockServer keeps track a of time between enabling buffer and processing command,
        'so, the numCmds + the TransmitZCmdLargeResponse() 20mS delay is the effective time between enabling and 1st cmd.
        'feed it PLC notes directly from Word document for this routine to work =<:) (copy-paste)

        Try

            ' For example, 520 expected bytes with an average packet of 64 gives 520 \ 64 + 4 = 12
            ' padding commands and a 600 ms sleep.
            Dim numCmds As Integer = CInt(bytesExpect \ RpLargeResponseAvgPkt + 4)  'number of reserve cmds to send, add 3 to round up + 1
            LongResponseMode = True
            ' Tag is cleared before sending so an earlier reply cannot satisfy the search.
            form.Tag = ""
            OneLineLengths = ""

            XLog("TransmitZCmdLargeResponse 0A cmd requests: " & numCmds, , LogLevels.Debug)

            If SendTCPmsg(cmd) Then

                For i As Integer = 0 To numCmds - 1
                    SendTCPmsg(CmdLsDelay) 'reserve cmds pad the receipt of the output response from the desired command...
                Next

                'wait for all cmds to complete and data to build up in buffer before processing...
                Thread.Sleep(50 * numCmds) 'wait for reserve cmds to complete, so to capture the large response

                If Not ProcessLongResponse(form, seek, isSeekDetect, numCmds) Then
                    Throw New Exception(String.Format("Failed to find: {0}.", seek))
                Else
                    XLog("ProcessLongResponse sOneLineLengths: " & OneLineLengths, , LogLevels.Debug)
                End If

            Else
                Throw New Exception("Failed to send this: " & cmd)
            End If

            Return True

        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            LongResponseMode = False
        End Try

    End Function

    ''' <summary>
    ''' Polls Tag every 100 ms. The counter restarts whenever the buffer grows. When required is
    ''' True, only a match on seek returns True. Otherwise, going silent also returns True, but a
    ''' buffer that stays empty until time-out returns False.
    ''' </summary>
    Private Function ProcessLongResponse(ByRef form As Form, seek As String, required As Boolean, interval As Integer) As Boolean

        'This reads the larger SCAN result from the LS module, which needs to be processed in a different way.

        'distinguishing between a LONG response (one that requires repetitive commands after the original reques
        'and one that contains a known string detect(requires multiple 0A commands send and waiting for seek detections


        Try

            Dim buf As String = ""
            Dim limit As Integer = 0
            Dim t As String = ""
            Dim share As Boolean
            Dim halt As Boolean
            Dim detect As String = ""
            Dim l As Long
            ' In 100 ms ticks. For example, with 12 padding commands, 30 + 36 = 66 ticks, about
            ' 6.6 s of empty buffer.
            Dim timeOut As Integer = 30 + (3 * interval)   'after 3 seconds, the longest command sent, out of the last command
            ' 50 ticks of 100 ms, about 5 s with no new data.
            Dim SILENCE = 50 '5 * 10 seconds = 50

            If seek <> "" Then
                detect = strtohex(seek)
                XLog("ProcessLongResponse is seeking: " & seek & " : " & detect, , LogLevels.Debug)
            Else
                ' With nothing to look for, a match cannot be required.
                required = False
            End If

            share = Not required

            While Not halt
                DoEvents6()
                buf = form.Tag
                If buf = "" Then
                    If limit > timeOut Then
                        'this condition can happen, e.g. as just one case, if the LS is out of wireless range...
                        halt = True
                        XLog("ProcessLongResponse ended because nothing was received.", , LogLevels.Debug)
                        share = False
                    End If
                ElseIf Len(buf) <> l Then
                    l = Len(buf)
                    limit = 0
                    If detect <> "" Then
                        'looking for a pattern to return...

                        If InStr(1, buf, detect) > 0 Then

                            share = True
                            halt = True
                            XLog("ProcessLongResponse ended due to detection of seek string.", , LogLevels.Debug)

                        Else

                            XLog("Intermediate Response " & "RAW: " & buf & " CONV: " & HexToString(Mid(buf, 20)), , LogLevels.Debug)
                        End If
                    End If
                ElseIf limit > SILENCE Then
                    XLog("ProcessLongResponse ended due to LS going silent.", , LogLevels.Debug)
                    halt = True
                End If

                limit += 1
                Thread.Sleep(100)
            End While

            If Not share Then
                t = String.Format("LongResponse: FAIL, Form: {0}, Seek: {1}, Took: {2} 1/100s, Raw: {3}, Str: {4}", _
                                  form.Name, seek, limit, buf, HexToString(Mid(buf, 20)))
            Else
                t = String.Format("LongResponse: Ok, Form: {0},  Took: {1} 1/100s, Str: {2}", _
                                  form.Name, limit, HexToString(Mid(buf, 20)))
            End If
            XLog(t, , LogLevels.Debug)

            Return share

        Catch ex As Exception
            LogThisIDE(ex)
        End Try

    End Function

#End Region

#Region "RP Reboot"

    ''' <summary>
    ''' Returns True only after RpRebootSeconds have passed without DoAbort being set. It returns
    ''' False if the radio cannot be turned on or an exception occurs.
    ''' </summary>
    Public Function RpReboot(form As Form) As Boolean
        RpReboot = False
        Try
            ' Cleared first so an abort from an earlier run does not end this countdown at once.
            DoAbort = False ' used here in this manner because it is a MODAL form launched from ANOTHER TIMER form... 
            If TurnOnWireless(form, True) Then
                Dim halt As Boolean
                Application.UseWaitCursor = True
                Dim dt0 As Date = Now
                Dim interval As Integer

                SendStatus("Completion countdown: " & RpRebootSeconds)
                While Not halt

                    'Description: To permit the Delay for LS calculation done in the TCPLibrary Sendmsg()
                    '   to allow waiting for a complete response to a "Z" command being after a "_reset" command
                    '   is executed. Otherwise there is a desynchronization. 
                    SendTCPmsg(CmdLsDelay, "%Z")

                    Thread.Sleep(1000)
                    ' Measured from the start in whole seconds. The loop ends on the first pass
                    ' past RpRebootSeconds, so 20 ends at about 21 s.
                    interval = CInt(DateDiff("s", dt0, Now))
                    If interval > RpRebootSeconds Then
                        halt = True
                    Else
                        SendStatus("Reboot countdown: " & CStr(RpRebootSeconds - interval))
                    End If
                    If DoAbort Then halt = True
                End While
                If Not DoAbort Then RpReboot = True
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            Application.UseWaitCursor = False
        End Try
    End Function

#End Region

End Module
