' Reads and archives the security certificates and LAN settings of a wireless network module.
' ShowModuleCerts and ShowRpModuleCerts fill the certificate text boxes with a placeholder, an
' error text or "PRESENT". LoadCertFile asks the user for a file, has FormatFileToString turn it
' into PEM text, and keeps that text in the form's _radiusCa, _clientCa, _clientCa2 or
' _clientPrivKey fields. FillTableLANMRU first makes sure a LANMRU row exists for _mruRecType,
' because the later saves run UPDATE statements against that row. It then calls SaveCertsToLANMRU
' and either SaveRPLANMRU or SaveConnOneLANMRU.
Imports System.IO
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.Scripting
Imports ZenteBex.JColDLL
Imports ZenteBex.JColDLL.ModJCol
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvupdate
Imports ZenteBex.NorviRelLib
Imports ZenteBex.TagID
Imports ZenteBex.VB6WinsockLib
Imports SettingsHelper = ZenteBex.lvupdate.Helpers.SettingsHelper

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
Partial Friend Class frmNetwModuleConfig
    Inherits DorteTia.VB6Library.VB6Form
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

#Region "   Controls"

    ''' <summary>
    ''' SaveCertsToLANMRU writes the Text of the four certificate boxes into the LANMRU filename
    ''' columns, so whatever they display is what gets archived.
    ''' </summary>
    Public WithEvents txtClientCA2 As VB6TextBox
    Public WithEvents txtRadiusCA As VB6TextBox
    Public WithEvents txtClientPrivKey As VB6TextBox
    Public WithEvents txtClientCA As VB6TextBox
    ''' <summary>
    ''' SaveRPLANMRU passes the password through encodeString before storing it in RadiusUPW, while
    ''' the user name in the next box is stored as typed.
    ''' </summary>
    Public WithEvents txtRadiusUPW As VB6TextBox
    Public WithEvents txtRadiusUname As VB6TextBox

#End Region

#Region "   Form Events"

    ' --------------------------------------------------------------------------------
    ' Shows the certs currently loaded on module, if any
    ' --------------------------------------------------------------------------------
    Private Sub ShowRpModuleCerts()

        ' All three block lookups write to txtClientCA. In this method txtClientCA2 is filled only
        ' by the RpNone default below.
        ShowRPCertPerBlockVal(txtClientCA, GetBlock(Me, FwBlock.AllInOne), False)
        ShowRPCertPerBlockVal(txtClientCA, GetBlock(Me, FwBlock.FastPac), False)
        ShowRPCertPerBlockVal(txtClientCA, GetBlock(Me, FwBlock.PrivateKey), False)
        ' An empty box gets RpNone, so the user sees a placeholder instead of a blank field.
        If txtClientCA.Text = "" Then txtClientCA.Text = RpNone
        If txtClientCA2.Text = "" Then txtClientCA2.Text = RpNone
        ShowRPCertPerBlockVal(txtClientPrivKey, GetBlock(Me, FwBlock.PublicKey), True)
        ShowRPCertPerBlockVal(txtRadiusCA, GetBlock(Me, FwBlock.RootCa), True)
        Return

    End Sub
    ''' <summary>
    ''' Queries the module three times, in the order CA, PKEY, CERT, and applies the same rules to
    ''' each reply. An empty reply shows RpNone. A reply containing RpError is shown as it is and
    ''' logged as ERROR. Any other reply shows only "PRESENT", never the certificate itself. A
    ''' failed send shows "Query Error".
    ''' </summary>
    Private Sub ShowModuleCerts()
        Dim valstr As String = ""

        If SendWirelessCommand(Me, "CA", "", True, True, "") Then
            ' After a successful send, the reply is taken from the form's Tag and passed through
            ' FormatTag before it is tested.
            valstr = FormatTag(CStr(Tag))
            If Len6(valstr) = 0 Then
                txtRadiusCA.Text = RpNone

            ElseIf InStr(1, valstr, RpError) > 0 Then
                txtRadiusCA.Text = valstr
                LogThisIDE("RadiusCA " & valstr, "", True, "ERROR")
            Else
                txtRadiusCA.Text = "PRESENT"
            End If    'zero length
        Else    'SendWirelessCommand failure
            txtRadiusCA.Text = "Query Error"
        End If    'SendWirelessCommand

        If SendWirelessCommand(Me, "PKEY", "", True, True, "") Then
            valstr = FormatTag(CStr(Tag))
            If Len6(valstr) = 0 Then
                txtClientPrivKey.Text = RpNone

            ElseIf InStr(1, valstr, RpError) > 0 Then
                txtClientPrivKey.Text = valstr
                LogThisIDE("ClientPrivKey " & valstr, "", True, "ERROR")
            Else
                txtClientPrivKey.Text = "PRESENT"
            End If    'zero length
        Else    'SendWirelessCommand failure
            txtClientPrivKey.Text = "Query Error"
        End If    'SendWirelessCommand


        If SendWirelessCommand(Me, "CERT", "", True, True, "") Then
            valstr = FormatTag(CStr(Tag))
            If Len6(valstr) = 0 Then
                txtClientCA.Text = RpNone
            ElseIf InStr(1, valstr, RpError) > 0 Then
                txtClientCA.Text = valstr
                LogThisIDE("ClientCA " & valstr, "", True, "ERROR")
            Else
                txtClientCA.Text = "PRESENT"
            End If    'zero length
        Else    'SendWirelessCommand failure
            txtClientCA.Text = "Query Error"
        End If    'SendWirelessCommand

    End Sub

    ''' <summary>
    ''' Trims the line; for lines that are not BEGIN/END markers, turns every space into vbCr and
    ''' collapses runs of vbCr into one. For example, "AB  CD" becomes "AB" &amp; vbCr &amp; vbCr
    ''' &amp; "CD" and then "AB" &amp; vbCr &amp; "CD".
    ''' </summary>
    Private Function CleanLineORIG(ByVal line As String) As String

        CleanLineORIG = Trim$(line)
        If InStr(1, CleanLineORIG, "-----BEGIN") = 0 And InStr(1, CleanLineORIG, "-----END") = 0 Then
            CleanLineORIG = StrHelper.Replace(CleanLineORIG, " ", vbCr)
            Do While InStr(1, CleanLineORIG, vbCr & vbCr) > 0
                CleanLineORIG = StrHelper.Replace(CleanLineORIG, vbCr & vbCr, vbCr)

            Loop
        End If   'BEGIN END

    End Function
    ''' <summary>
    ''' Turns CR and LF into spaces and trims, so CRLF and LF line endings are both stripped. Each
    ''' returned line ends with exactly one vbLf.
    ''' </summary>
    Private Function CleanLine(ByVal line As String) As String

        CleanLine = StrHelper.Replace(line, vbCr, " ")
        CleanLine = StrHelper.Replace(CleanLine, vbLf, " ")
        CleanLine = Trim$(CleanLine)
        ' BEGIN/END marker lines such as "-----BEGIN CERTIFICATE-----" are allowed to contain
        ' spaces, so only body lines are checked. A body line with an interior space is logged but
        ' still kept.
        If InStr(1, CleanLine, "-----BEGIN") = 0 And InStr(1, CleanLine, "-----END") = 0 Then
            If InStr(1, CleanLine, " ") > 0 Then
                LogThisIDE("CleanLine detected interior space in cert line: " & CleanLine, "", True, "ERROR")

            End If '" "> 0 
        End If   'BEGIN END
        CleanLine = CleanLine & vbLf

    End Function
    ''' <summary>
    ''' Works as a small state machine. Lines before a BEGIN marker and lines between blocks are
    ''' dropped. Each line from a BEGIN marker to its END marker is cleaned, appended to tmp and
    ''' written to a CLN_ copy under the data path. The function succeeds once enough END markers
    ''' have been seen: four for ALLINONE, one for any other type.
    ''' </summary>
    Private Function FormatFileToString(ByVal stream As VB6TextStream, ByRef tmp As String, ByVal type As String, ByVal path As String) As Boolean
        ' ----------------------------------------------------------------------------------
        'Returns true if PEM complete file is in tmp
        '           false if not a PEM complete file
        '
        '   stream,     input stream
        '    tmp,       output of PEM Format
        '   type,       type of cert to be processed
        '   path,       file path, used in ALLINONE to create file to go to io module
        '
        'Takes binary text from any cert file (CA, CPK, PAC, or ALLINONE) and 
        'removes any optional text in the cert file, such as certain key types.
        'If a PEM compliant single key, it is appended to tmp, and returns true.
        'If ALLINONE is selected, the all certs are concatanated to tmp, including
        'those that do not have the BEGIN and END lines.
        'TmpFile is created for use in BUILD ALLINONE CERTS


        ' ----------------------------------------------------------------------------------
        Dim done As Boolean
        ' True while the reader is inside a block, that is, after a BEGIN marker and before its
        ' END marker.
        Dim wasPrevEnd As Boolean
        Dim file2str As String
        Dim cleanUnfLine As String
        ' Counts the END markers seen so far and is compared with lastPartAllInOneCert.
        Dim numCerts As Integer
        Dim fs As New VB6FileSystemObject
        Dim tmpstr As VB6TextStream
        Dim tmpFN As String
        Dim slashPos As Short
        ' The number of complete blocks that ends reading: 4 for ALLINONE, 1 otherwise.
        Dim lastPartAllInOneCert As Integer
        Dim addPrivCert As Boolean   'add private cert to allinone certs
        Dim badKey As Boolean        'private key is not RSA encrypted

        Try
            FormatFileToString = False
            cleanUnfLine = ""
            file2str = ""
            tmpFN = ""
            ' InStrRev returns 0 when there is no backslash, and then the whole path is used as
            ' the name. For "C:\certs\a.pem", slashPos is 9 and Right takes 14-9=5 characters,
            ' giving "a.pem", so the copy goes to "CLN_a.pem".
            slashPos = InStrRev(path, "\")
            tmpFN = Strings.Right(path, Len6(path) - slashPos)
            XLog("OpenTextFile: " & GetDataPath() & "CLN_" & tmpFN, "", "DEBUG")
            ' The copy is created or overwritten on each call. The Finally block closes it on
            ' every path.
            tmpstr = fs.OpenTextFile(GetDataPath() & "CLN_" & tmpFN, IOMode.ForWriting, True, Tristate.TristateFalse)
            tmp = ""
            If UCase$(type) = "ALLINONE" Then
                lastPartAllInOneCert = 4
            Else 'UCase$ 
                lastPartAllInOneCert = 1
            End If   'UCase$

            numCerts = 0
            done = False
            badKey = False
            wasPrevEnd = False
            ' Reading stops at the end of the stream, after the last required END marker, or when
            ' a private key is rejected.
            Do While Not (stream.AtEndOfStream) And Not done And Not badKey
                file2str = stream.ReadLine
                cleanUnfLine = ""
                ' Inside a block, every line is kept, including the END marker itself.
                If wasPrevEnd Then 'END prev loop 
                    cleanUnfLine = CleanLine(file2str)
                    tmp = tmp & cleanUnfLine
                    tmpstr.WriteLine(cleanUnfLine)
                    If InStr(1, file2str, "-----END") > 0 Then
                        numCerts = numCerts + 1
                        ' For ALLINONE, reaching the first, second or third END marker resets
                        ' wasPrevEnd, so any text before the next BEGIN marker is skipped.
                        If numCerts >= lastPartAllInOneCert Then
                            done = True
                        Else
                            wasPrevEnd = False
                        End If   'numCerts
                    End If   'END
                    ' vbCr is appended after every kept line except the final END marker. With
                    ' CleanLine's vbLf, each line therefore ends in vbLf & vbCr, and the last line
                    ' ends in vbLf alone.
                    If Not done Then
                        ' -------------------------------------[add newline]
                        tmp = tmp & vbCr
                    End If   'done

                ElseIf InStr(1, file2str, "-----BEGIN") > 0 Then   'BEGIN CERT
                    ' -----------------------------------[filter keys]
                    If type = CertCpk Or (UCase$(type) = "ALLINONE" And numCerts = 0) Then
                        ' A private key check applies to the BEGIN markers of a CPK file and to
                        ' the first block of an ALLINONE file.
                        addPrivCert = True
                    Else   'cca prk
                        addPrivCert = False
                    End If   'addPrivCer

                    ' If such a marker lacks "-----BEGIN RSA", for example "-----BEGIN PRIVATE
                    ' KEY-----", badKey is set and the loop ends without keeping the line.
                    If addPrivCert And InStr(1, file2str, "-----BEGIN RSA") = 0 Then
                        badKey = True
                    Else    'addPrivCert
                        ' --------------------------------------[skip invalid BEGIN certs]
                        cleanUnfLine = CleanLine(file2str)
                        tmp = tmp & cleanUnfLine & vbCr
                        tmpstr.WriteLine(cleanUnfLine)
                        wasPrevEnd = True
                    End If   'addPrivCert and 
                End If   'wasPrevEnd
            Loop    'Not (stream.AtEndOfStream) And Not done And Not badKey

            ' The message is chosen from the final state. A rejected key comes first. Ending
            ' inside a block means its END marker was never found. Anything else means the file
            ' did not contain enough BEGIN blocks; for example, an ALLINONE file with three
            ' complete certificates gets the BEGIN message.
            If Not done Then
                If badKey Then
                    ModalMsgError("Invalid key format; the Private Key must be RSA encrypted.")
                ElseIf wasPrevEnd Then
                    ModalMsgError("Missing or invalid END statement; the cert is not in standard PEM format.")
                Else
                    ModalMsgError("Missing or invalid BEGIN statement; the cert is not in standard PEM format.")
                End If   'badKey
            End If   'done
            ' When the result is False, tmp may still hold the partial text collected so far.
            FormatFileToString = done

        Catch ex As Exception
            ' The return value was set to False at the start of the Try, so an exception also
            ' yields False.
            ModalMsgError(ex)
        Finally
            If tmpstr IsNot Nothing Then tmpstr.Close()
        End Try

    End Function
    ''' <summary>
    ''' The title variable is reused three times: first as the dialog title, then as the ByRef PEM
    ''' buffer for FormatFileToString, and last as the chosen path. The dialog opens again after
    ''' each rejected file until a file is accepted or the dialog returns an empty FileName.
    ''' </summary>
    Private Function LoadCertFile(ByVal type As String) As String
        ' ----------------------------------------------------------------------------------
        'returns only file name for display
        ' ----------------------------------------------------------------------------------
        Dim fn As VB6FileSystemObject
        Dim stream As VB6TextStream
        Dim title As String

        On Error GoTo EH

        fn = New VB6FileSystemObject
        title = ""
        LoadCertFile = ""
        ' For any type not listed here, title stays empty.
        Select Case UCase$(type)
            Case CertRca
                title = "Select RADIUS Server CA File:"
            Case CertCca
                title = "Select Client Cert File:"
            Case "CCA2"
                title = "Select Client Cert 2 File:"
            Case CertCpk
                title = "Select Client Private Key File:"
            Case CertPac
                title = "Select EAP-FAST PAC File:"
            Case "ALLINONE"
                title = "Select Consolidated 4-Cert File:"
        End Select   'UCase$

        cdlg1.DialogTitle = title
        If UCase$(type) = CertPac Then
            cdlg1.Filter = "EAP-FAST PAC Files (*.pac)|*.pac|All Files (*.*)|*.*"
        Else
            cdlg1.Filter = "PEM Cert/Key Files (*.pem;*.crt;*.cer;*.key)|*.pem;*.crt;*.cer;*.key|All Files (*.*)|*.*"
        End If   'UCase$ pac


        Do
            cdlg1.ShowOpen()
            ' An empty FileName ends the loop, and the function returns "".
            If cdlg1.FileName <> "" Then
                If fn.FileExists(cdlg1.FileName) Then
                    stream = fn.OpenTextFile(cdlg1.FileName, IOMode.ForReading, False, Tristate.TristateFalse)
                    If Not stream.AtEndOfStream Then
                        ' ---------------------------------------------------------------------[only PEM goes to cert string]
                        If FormatFileToString(stream, title, type, cdlg1.FileName) Then
                            stream.Close()
                            stream = Nothing
                            Select Case UCase$(type)
                                Case CertRca
                                    _radiusCa = title
                                Case "CCA2"
                                    _clientCa2 = title
                                Case CertCpk
                                    'private key is the only cert passed as BASE64 binary
                                    _clientPrivKey = title
                                ' Every other type, including CertCca, CertPac and ALLINONE,
                                ' stores its text in _clientCa.
                                Case Else
                                    _clientCa = title
                            End Select   'UCase$
                            ' ------------------------------------[title now holds the file name]
                            title = cdlg1.FileName
                            ' Keeps only what follows the last backslash; "C:\certs\a.pem" becomes
                            ' "a.pem".
                            LoadCertFile = Mid$(title, InStrRev(title, "\") + 1)
                            Exit Do
                        Else    'FormatFileToString
                            ' -----------------------------------------[invalid format]
                            stream.Close()
                            stream = Nothing
                            ' The stream is closed and FileName is cleared before the loop shows
                            ' the dialog again.
                            cdlg1.FileName = ""
                        End If   'FormatFileToString
                    Else   'AtEndOfStream
                        stream.Close()
                        stream = Nothing
                        MsgBox6("The file you selected is empty! Please select a PEM formatted file.", MsgBoxStyle.Exclamation, "EMPTY File")
                        cdlg1.FileName = ""
                    End If   'AtEndOfStream
                Else    'FileExists
                    MsgBox6("File does not exist; please select a different filename.", MsgBoxStyle.Exclamation)
                    cdlg1.FileName = ""
                End If   'FileExists
            Else
                Exit Do
            End If   'FileName
        Loop  'True

        Exit Function

EH:
        If stream IsNot Nothing Then stream.Close()
        ' Any other error is shown with its number and description. The function then returns "".
        If Err.Number <> 32755 Then   'cancel button pushed
            MsgBox6(Err.Number & " " & Err.Description, MsgBoxStyle.Exclamation, "In LoadCertFile")
        End If   'Err.Number
        LoadCertFile = ""

    End Function
    Private Sub cmdCancel_Click() Handles cmdCancel.Click

        ' The busy flag is cleared before the form unloads.
        EnableForm(False)
        _frmNetwBusy = False
        Unload6(Me)

    End Sub
    Private Sub cmdCertHelp_Click() Handles cmdCertHelp.Click

        ' Passing 1 shows the help form modally.
        frmCertHelp.Show(1)

    End Sub

#End Region

#Region "   Private Methods"

    ''' <summary>
    ''' Makes one pass per certificate, with idx 1 to 4 mapping to CERT, CERT2, CA and PKEY, and
    ''' advances the progress bar on each pass. GetCertAction decides each item: save writes the box
    ''' text to the filename column and the certificate text to the content column, clear blanks
    ''' both columns, and anything else leaves the row untouched. Only the private key goes through
    ''' encodeString, into ClientPrivKeyENC. The statements are UPDATEs, so the row must already
    ''' exist.
    ''' </summary>
    Private Sub SaveCertsToLANMRU()
        ' --------------------------------------------------------------------------------
        ' Save the Wireless cert data to the LAN MRU table
        ' --------------------------------------------------------------------------------
        Dim certstr As String = ""
        Dim tmpdata As String = ""
        Dim certitem As String = ""
        Dim tmpFext As String = ""
        Dim tmpCext As String = ""
        Dim SQLstr As String = ""
        Dim idx As Short

        Try
            InitPBar(4, "Archive certificate data...")
            For idx = 1 To 4
                SetPBar(idx)

                If idx = 1 Then
                    certstr = _clientCa
                    certitem = "CERT"
                    tmpdata = txtClientCA.Text
                    tmpFext = "CCAfilename"
                    tmpCext = "ClientCA"
                ElseIf idx = 2 Then
                    certstr = _clientCa2
                    certitem = "CERT2"
                    tmpdata = txtClientCA2.Text
                    tmpFext = "CCA2filename"
                    tmpCext = "ClientCA2"
                ElseIf idx = 3 Then
                    certstr = _radiusCa
                    certitem = "CA"
                    tmpdata = txtRadiusCA.Text
                    tmpFext = "RCAfilename"
                    tmpCext = "RadiusCA"
                Else
                    certstr = encodeString(_clientPrivKey)
                    certitem = "PKEY"
                    tmpdata = txtClientPrivKey.Text
                    tmpFext = "CPKfilename"
                    tmpCext = "ClientPrivKeyENC"
                End If   'idx
                ' -----------------------------------------------------[cert upload]

                If GetCertAction(certitem) = CertActionType.catSaveCert Then
                    ' If(x, "") turns Nothing into an empty string before Replace. Single quotes
                    ' are doubled for the SQL literal, so "a'b" is stored from "a''b".
                    SQLstr = String.Format("UPDATE LANMRU SET {0} = '{1}', {2} = '{3}'  WHERE RecordType = '{4}'", tmpFext, If(tmpdata, "").Replace("'", "''"), tmpCext, If(certstr, "").Replace("'", "''"), _mruRecType)

                ElseIf GetCertAction(certitem) = CertActionType.catClearCert Then
                    SQLstr = String.Format("UPDATE LANMRU SET {0} = '', {1} = ''  WHERE RecordType = '{2}'", tmpFext, tmpCext, _mruRecType)
                Else
                    SQLstr = ""
                End If   'GetCertAction
                If SQLstr <> "" Then db.ExecuteSqlNonQuery(SQLstr)
            Next idx   'num certs

        Catch ex As Exception
            ModalMsgError(ex)
        Finally
            ' The progress bar is closed whether the loop finishes or throws.
            ClosePBar()
        End Try

    End Sub
    ''' <summary>
    ''' The row is inserted first so that the UPDATEs in SaveCertsToLANMRU have a row to match.
    ''' Exceptions are only logged, so a failed save shows no message.
    ''' </summary>
    Private Sub FillTableLANMRU()
        Dim selstr As String

        Try
            selstr = "SELECT Count(*) FROM LANMRU WHERE RecordType='" & _mruRecType & "'"
            If GetSqlScalar(selstr) = 0 Then
                db.ExecuteSqlNonQuery("INSERT INTO LANMRU (RecordType) VALUES('" & _mruRecType & "')")

            End If   'GetSqlScalar

            If IsWirelessModule Then
                SaveCertsToLANMRU()
            End If   'IsWirelessModule

            If IsNorviRelRadio() Then
                SaveRPLANMRU()
            Else
                SaveConnOneLANMRU()
            End If

            ' -------------------------------------------------------------------------------------[save mruipport]
            SettingsHelper.DbSet("MRUIpPort", String.Format("{0}.{1}.{2}.{3}:{4}", txtSIP(1).Text, txtSIP(2).Text, txtSIP(3).Text, txtSIP(4).Text, txtPort.Text))

        Catch ex As Exception
            LogThisIDE(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Returns 1 or 2 for the two band options and 0 when neither is checked.
    ''' </summary>
    Public Function GetBandIdx() As Long

        If optBand_01.Checked Then
            GetBandIdx = 1
        ElseIf optBand_02.Checked Then
            GetBandIdx = 2
        Else
            GetBandIdx = 0
        End If   'optBand_01.Checked

    End Function
    ''' <summary>
    ''' Returns the index 0–3 of the checked EAP option. When none is checked, it returns 0, the
    ''' same as the first option.
    ''' </summary>
    Private Function GetEapTypeIdx() As Long

        If optEAPType_00.Checked Then
            GetEapTypeIdx = 0
        ElseIf optEAPType_01.Checked Then
            GetEapTypeIdx = 1
        ElseIf optEAPType_02.Checked Then
            GetEapTypeIdx = 2
        ElseIf optEAPType_03.Checked Then
            GetEapTypeIdx = 3
        Else
            GetEapTypeIdx = 0
        End If

    End Function
    ''' <summary>
    ''' Collects column/value pairs through AddColValForInsertUpdate and then runs one INSERT or
    ''' UPDATE, depending on whether a row for _mruRecType already exists. The SharedSecretENC
    ''' column holds a serialized jCollection with band, eapType and AllInOne. It is loaded first,
    ''' so keys this method does not set are kept. WEPtype is always "9" and RadiusDomain is always
    ''' blank.
    ''' </summary>
    Private Sub SaveRPLANMRU()
        ' ----------------------------------------------------------------------------------
        'The cert files are saved directly to the LANMRU, not stored in the Scrape FW FILE DIR 
        'TABLE
        ' ----------------------------------------------------------------------------------

        Dim colstr As String = ""
        Dim valstr As String = ""
        Dim idx As Integer
        Dim jdx As Integer
        Dim tmpkey As String
        Dim SQLstr As String = ""
        Dim isInsert As Boolean = False
        Dim wepNbr As Long
        Dim shareSecDict As New jCollection

        Try
            SQLstr = String.Format("SELECT COUNT(*) FROM LANMRU WHERE RecordType='{0}'", _mruRecType)
            If GetSqlScalar(SQLstr) = 0 Then
                isInsert = True
            End If   'GetSqlScalar
            ' --------------------------------------------------------------------- 
            ' LANMRU TABLE
            ' --------------------------------------------------------------------- 
            AddColValForInsertUpdate("WEPtype", "9", isInsert, colstr, valstr)
            AddColValForInsertUpdate("RadiusDomain", "", isInsert, colstr, valstr)
            SQLstr = String.Format("SELECT SharedSecretENC FROM LANMRU WHERE RecordType = '{0}'", _mruRecType)
            Try
                ' If the stored value cannot be read or imported, the collection starts empty
                ' instead of aborting the save.
                shareSecDict.importString(GetSqlString(SQLstr))
            Catch ex As Exception
                shareSecDict.importString("")

            End Try   'GetSqlString
            ' Band and EAP type are written on every save, whatever the security type.
            shareSecDict.qi("band").i = CInt(GetBandIdx())
            shareSecDict.qi("eapType").i = CInt(GetEapTypeIdx())
            ' ------------------------------------------------------------------------- SSID
            AddColValForInsertUpdate("SSID", txtSSID.Text, isInsert, colstr, valstr)
            ' ------------------------------------------------------------------------- SERVERIP and LOCKIP
            AddColValForInsertUpdate("ServerIP", String.Format("{0}.{1}.{2}.{3}:{4}", txtSIP(1).Text, txtSIP(2).Text, txtSIP(3).Text, txtSIP(4).Text, txtPort.Text), isInsert, colstr, valstr)
            If optLockIP(0).Checked Then
                AddColValForInsertUpdate("LockIP", "0.0.0.0", isInsert, colstr, valstr)
            Else    'optLockIP
                AddColValForInsertUpdate("LockIP", String.Format("{0}.{1}.{2}.{3}", txtIP(1).Text, txtIP(2).Text, txtIP(3).Text, txtIP(4).Text), isInsert, colstr, valstr)
            End If   'optLockIP
            ' ------------------------------------------------------------------------- GATEWAYIP
            If Not chkGateway.Checked Then
                AddColValForInsertUpdate("GatewayIP", "0.0.0.0", isInsert, colstr, valstr)
            Else    'chkGateway.Checked 
                AddColValForInsertUpdate("GatewayIP", String.Format("{0}.{1}.{2}.{3}", txtGIP(1).Text, txtGIP(2).Text, txtGIP(3).Text, txtGIP(4).Text), isInsert, colstr, valstr)
            End If   'chkGateway.Checked 
            ' ------------------------------------------------------------------------- SUBNETMASK
            If Not chkSubnet.Checked Then
                AddColValForInsertUpdate("SubnetMask", "0.0.0.0", isInsert, colstr, valstr)
            Else    'chkSubnet.Checked
                AddColValForInsertUpdate("SubnetMask", String.Format("{0}.{1}.{2}.{3}", txtSubIP(1).Text, txtSubIP(2).Text, txtSubIP(3).Text, txtSubIP(4).Text), isInsert, colstr, valstr)
            End If   'chkSubnet.Checked 
            ' ----------------------------------------------------------------------- SECURITY TYPES
            'Get the selected WEP Option
            wepNbr = GetSelectedOptionIndex(optSecuritytype)
            AddColValForInsertUpdate("WPAType", CStr(GetWSTValFromSelected()), isInsert, colstr, valstr)
            ' 1–2 save a WEP key, 3–4 a PSK, and 5, 6, 9 and 10 the RADIUS credentials. Any other
            ' index adds no key column.
            Select Case wepNbr
                Case 1, 2
                    ' ------------------------------------------------------------------------- WEPKEY
                    If InStr(1, txtWEPKey(1).Text, "*") Then
                        Exit Select
                    ElseIf txtWEPKey(12).Visible Then
                        ' When box 12 is visible, boxes 0–12 (13 parts) are joined; otherwise
                        ' boxes 0–4 (5 parts).
                        jdx = 12
                    Else    'txtWEPKey(12).Visible
                        jdx = 4
                    End If   'txtWEPKey(12).Visible
                    'Get all characters in WEP
                    tmpkey = ""
                    For idx = 0 To jdx
                        tmpkey = tmpkey & txtWEPKey(idx).Text
                    Next idx   'jdx
                    AddColValForInsertUpdate("WEPKey", encodeString(tmpkey), isInsert, colstr, valstr)
                Case 3, 4
                    ' ------------------------------------------------------------------------- PSK
                    AddColValForInsertUpdate("PSK", encodeString(txtPSK.Text), isInsert, colstr, valstr)
                Case 5, 6, 9, 10
                    ' ----------------------------------------------------------------------------------- RADIUS UPW
                    AddColValForInsertUpdate("RadiusUPW", encodeString(txtRadiusUPW.Text), isInsert, colstr, valstr)
                    ' ----------------------------------------------------------------------------------- RADIUS UNAME
                    AddColValForInsertUpdate("RadiusUname", txtRadiusUname.Text, isInsert, colstr, valstr)
                    ' The AllInOne flag changes only for the RADIUS types; in the other cases the
                    ' value loaded from the database is written back unchanged.
                    If chkAllinOne.Checked Then
                        shareSecDict.qi("AllInOne").i = 1
                    Else
                        shareSecDict.qi("AllInOne").i = 0
                    End If
            End Select
            ' The collection is serialized back into its column, carrying the band, eapType and
            ' any AllInOne change.
            AddColValForInsertUpdate("SharedSecretENC", shareSecDict.dumpString(), isInsert, colstr, valstr)
            ' -------------------------------------------------------------------------[ultimate insert/update]
            If isInsert Then
                SQLstr = String.Format("INSERT INTO LANMRU ({0}) VALUES({1})", colstr, valstr)
            Else
                SQLstr = String.Format("UPDATE LANMRU SET {0} WHERE RecordType = '{1}'", colstr, _mruRecType)
            End If   'isInsert
            db.ExecuteSqlNonQuery(SQLstr)

        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            ' ZAP sits in the Finally block, so it runs after a successful save and after a logged
            ' exception.
            shareSecDict.ZAP()
        End Try

    End Sub

#End Region


End Class
