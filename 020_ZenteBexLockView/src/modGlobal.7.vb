' Helper routines for a lock-management client. Keystroke filters take a character code and report
' whether it belongs to an allowed set. String helpers convert to and from hex, pad, checksum and
' strip text. Window capture produces an image that is scaled onto a printed page. Other routines
' read the shared db connection or Utility.GetSqlString, fill combo and list boxes with ODBC data
' source names, and carry a user's permission changes into access-right rows.
' HandleUserPermissionChange depends on a fixed order: it stamps the affected locks, removes
' rights on incompatible locks, then flags the remaining user and group rights as changed.
Option Strict Off
Option Explicit On

Imports DorteTia.VB6Library
Imports DorteTia.VBPowerPack
Imports DorteTia.LightODBC
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports IxlaLix
Imports ZenteBex.ExList
Imports ZenteBex.lvupdate
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.Extensions

Partial Public Module modGlobal
#Region "All modules"

    ''' <summary>
    ''' Takes ascii ByRef: a lower-case code from 97 to 122 is shifted down by 32, and the caller's
    ''' variable changes too, so a key handler passes on the upper-case character. For example, 97
    ''' ('a') becomes 65 ('A'), which is in the set, so the result is True.
    ''' </summary>
    Public Function AscIsBarCode(ByRef ascii As Short) As Boolean
        If ascii > 96 And ascii < 123 Then ascii = ascii - 32 'convert to upper case char
        ' The set holds every digit and upper-case letter plus '-', '.', '/', '%', '+', '$' and
        ' space. Backspace (8) is also accepted so that editing keys get through the filter.
        Return InStr(1, "0123456789JABCDEFGHITKLMNOPQRS-UVWXYZ./%+$ ", Chr(ascii)) > 0 Or AscIsBackSpace(ascii)
    End Function

    <Obsolete()>
    Public Function AscIsAlpha(ByVal ascii As Short) As Boolean
        ' Like with [A-Za-z] matches only ASCII letters; backspace is let through as in the other
        ' filters.
        Return Chr(ascii) Like "[A-Za-z]" Or AscIsBackSpace(ascii)
    End Function

    <Obsolete()>
    Public Function AscIsHex(ByVal ascii As Short) As Boolean
        Return Chr(ascii) Like "[0-9A-Fa-f]" Or AscIsBackSpace(ascii)
    End Function

    <Obsolete()>
    Public Function AscIsDecimal(ByVal ascii As Short, Optional ByVal str As String = "") As Boolean
        ' Allows at most one decimal point. When the existing text str already holds a '.',
        ' another '.' is rejected; for example, str "1.5" with ascii 46 gives False. Otherwise
        ' digits, backspace and '.' pass.
        If InStr(1, str, ".") > 0 And Chr(ascii) = "." Then
            AscIsDecimal = False
        Else
            Return Chr(ascii) Like "#" Or AscIsBackSpace(ascii) Or Chr(ascii) = "."
        End If
    End Function

    Public Function AscIsNumeric(ByVal ascii As Short) As Boolean
        ' The Like pattern "#" matches a single digit character.
        Return Chr(ascii) Like "#" Or AscIsBackSpace(ascii)
    End Function

    <Obsolete()>
    Public Function AscIsSQLsafe(ByVal ascii As Short) As Boolean
        ' Returns True unless the code is 34, 38 or 39 (double quote, ampersand, single quote);
        ' for those, the function falls through and returns the default False.
        If Not (ascii = 34 Or ascii = 38 Or ascii = 39) Then Return True
    End Function

    <Obsolete()>
    Public Function AscIsSpace(ByVal ascii As Short) As Boolean
        Return ascii = 32
    End Function

    Public Function AscIsBackSpace(ByVal ascii As Short) As Boolean
        Return ascii = 8
    End Function

    ''' <summary>
    ''' Each character becomes two hex digits from its Asc code, so "AB" gives "4142".
    ''' </summary>
    Public Function strtohex(ByVal str As String) As String
        If String.IsNullOrEmpty(str) Then
            Return ""
        End If

        Dim leStr As New Text.StringBuilder("", str.Length)
        For i As Short = 1 To str.Length
            leStr.Append(Hex2(Asc(Mid(str, i, 1))))
        Next

        Return leStr.ToString
    End Function

    Public Function Hex2(ByVal n As Short) As String
        ' Adding 256 forces at least three hex digits, so taking the right two keeps the low byte
        ' with a leading zero: 10 gives Hex(266) = "10A", which becomes "0A".
        Return Right(Hex(n + 256), 2)
    End Function

    Public Function StripCrLf(ByVal str As String) As String
        If str Is Nothing Then
            Return ""
        End If

        Dim leStr As New Text.StringBuilder("", str.Length)
        Dim one As String = ""

        For i As Short = 1 To str.Length
            one = Mid(str, i, 1)
            ' Drops every CR (13) and LF (10) anywhere in the string, not only at the ends.
            If Not Asc(one) = 13 And Not Asc(one) = 10 Then
                leStr.Append(one)
            End If
        Next

        Return leStr.ToString
    End Function

    Public Sub SelectText(ByVal ctrl As VB6TextBox)
        ' Any exception, such as a control that cannot take focus, is swallowed, so callers get no
        ' sign of failure.
        Try
            Dim one As Short = ctrl.Text.Length

            If one > 0 Then
                ctrl.SelStart = 0
                ctrl.SelLength = one
            End If

            ctrl.SetFocus()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A dir of 0 pads on the left, 1 on the right, and any other value centres the text. Input
    ''' already num long or longer is cut to its first num characters. CChar uses only the first
    ''' character of [char].
    ''' </summary>
    Public Function PadString(ByVal str As String, ByVal num As Short, ByVal [char] As String, ByVal dir As Short) As String
        Dim length As Integer
        Dim One As String = If(str Is Nothing, "", str)

        If One.Length >= num Then
            Return Left(One, num)
        End If

        Select Case dir
            Case 0 ' left
                Return One.PadLeft(num, CChar([char]))

            Case 1 ' right
                Return One.PadRight(num, CChar([char]))

            Case Else 'center
                ' The Double result is converted to Integer with banker's rounding. For "ab" with
                ' num 7: (7-2)/2+2 = 4.5, which rounds to 4. PadLeft then gives "  ab" and
                ' PadRight gives "  ab   ".
                length = (num - One.Length) / 2 + One.Length

                Return One.PadLeft(length, CChar([char])).PadRight(num, CChar([char]))
        End Select
    End Function

    ''' <summary>
    ''' Keeps the low 16 bits, zero-pads them to four hex digits, then swaps the two bytes: 10
    ''' becomes "000A" and then "0A00", and &amp;H1234 becomes "3412".
    ''' </summary>
    Public Function IntegerToLittleEndianHex(n As Integer) As String
        Dim str As String = Right("000" & Hex(n And &HFFFF), 4)
        Return Right(str, 2) & Left(str, 2)
    End Function

    ''' <summary>
    ''' Reads two-character pairs from the end toward the start. For "3412", one starts at 3 and
    ''' takes "12", then 1 and takes "34", giving "&amp;H1234&amp;" = 4660. The trailing '&amp;'
    ''' makes Val read a Long, so values above &amp;H7FFF stay positive. A Nothing input is logged
    ''' and yields 0.
    ''' </summary>
    Public Function GetRevHexVal(ByVal str As String) As Integer
        Try
            Dim one As Short = str.Length - 1
            Dim temp As String = ""

            Do While one > 0
                temp = temp & Mid$(str, one, 2)
                one = one - 2
            Loop

            Return Val("&H" & temp & "&")
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Adds the hex-digit value of each character, then returns the last two decimal digits of the
    ''' sum. For "1F3", 1+15+3 = 19 gives "19"; a sum of 123 gives "23".
    ''' </summary>
    Public Function DoChecksum(ByVal str As String) As String
        Dim sum As Integer

        Try
            For j As Integer = 1 To Len6(str)
                sum = sum + Val("&h" & Mid(str, j, 1))
            Next j
        Catch ex As Exception
            LogThisIDE(ex)
        End Try

        Return Right(sum, 2)

    End Function

    ''' <summary>
    ''' Returns the leading run of characters that IsNumeric6 accepts, stopping at the first one it
    ''' rejects, so "123AB" gives "123".
    ''' </summary>
    Public Function StripRearAlphas(ByVal str As String) As String
        Dim temp As String = str
        Dim counter As Short

        Do While IsNumeric6(Mid(temp, counter + 1, 1))
            counter = counter + 1
        Loop

        Return Left(str, counter)
    End Function

    Public Function GetPassword() As String
        Return "PASSWORD_PLACEHOLDER"
    End Function
#End Region

#Region "D-Programming"
    Public Function GetCompatCredTypes(lsn As String) As String
        Return modUpdate.GetCredTypesByLsn(lsn)
    End Function 'GetCompatCredTypes

    ''' <summary>
    ''' Prints only when SetPrinter("") reports success. EndDoc sends the page once the captured
    ''' client area has been scaled onto it.
    ''' </summary>
    Public Sub PrintClient(ByVal form As VB6Form)
        Try
            If SetPrinter("") Then
                PrintPictureToFitPage(Printer6, CaptureClient(form))
                Printer6.EndDoc()
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try

    End Sub

    Public Function CaptureClient(ByVal frm As VB6Form) As Image
        Return CaptureWindow(frm, True)
    End Function

    ''' <summary>
    ''' Copies the form's pixels from its screen device context into a new bitmap with BitBlt.
    ''' isClient chooses between the client-area size and the full form size.
    ''' </summary>
    Public Function CaptureWindow(ByVal form As VB6Form, ByVal isClient As Boolean) As Image
        Dim g1 As Graphics
        Dim bmp As Bitmap
        Dim g2 As Graphics

        g1 = form.CreateGraphics
        If isClient Then
            bmp = New Bitmap(form.ClientSize.Width, form.ClientSize.Height, g1)
        Else
            bmp = New Bitmap(form.Width, form.Height, g1)
        End If

        g2 = Graphics.FromImage(bmp)

        Dim dc1 As IntPtr = g2.GetHdc
        Dim dc2 As IntPtr = g1.GetHdc

        If isClient Then
            BitBlt(dc1, 0, 0, form.ClientSize.Width, form.ClientSize.Height, dc2, 0, 0, SrcCopy)
        Else
            BitBlt(dc1, 0, 0, form.Width, form.Height, dc2, 0, 0, SrcCopy)
        End If

        ' Both device contexts are released before the bitmap is returned; while an HDC is held,
        ' GDI+ refuses other calls on that Graphics.
        g1.ReleaseHdc(dc2)
        g2.ReleaseHdc(dc1)

        Return bmp
    End Function

    Public Sub PrintPictureToFitPage(ByVal printer As VB6PrinterPP, ByVal img As Image)
        Dim PrintWidth As Double
        Dim PrintHeight As Double
        Dim ScaleWidth As Double
        Dim ScaleHeight As Double

        ' Orientation is set before the printer's scale width and height are read, so the page
        ' size used below is taken after the change.
        If img.Height >= img.Width Then
            printer.Orientation = PrinterObjectConstants.vbPRORPortrait
        Else
            printer.Orientation = PrinterObjectConstants.vbPRORLandscape
        End If

        Dim picture_aspect As Double = img.Width / img.Height
        Dim printer_width As Double = printer.ScaleX(printer.ScaleWidth, printer.ScaleMode, ScaleModeConstants.vbHimetric)
        Dim printer_height As Double = printer.ScaleY(printer.ScaleHeight, printer.ScaleMode, ScaleModeConstants.vbHimetric)
        Dim printer_aspect As Double = printer_width / printer_height

        ' Worked example: an 800x600 picture has aspect 1.333. Against a page of 27000x20000
        ' HIMETRIC (aspect 1.35), the taller branch runs, giving a height of 20000 and a width of
        ' 26667. Both sizes are converted back to the printer's own scale mode for PaintPicture.
        If picture_aspect >= printer_aspect Then
            ' The picture is proportionately wider than the printer.
            ' Make the picture as wide as possible.
            ScaleWidth = printer.ScaleX(CSng(printer_width), ScaleModeConstants.vbHimetric, printer.ScaleMode)
            ScaleHeight = printer.ScaleY(CSng(printer_width / picture_aspect), ScaleModeConstants.vbHimetric, printer.ScaleMode)
        Else
            ' The picture is proportionately taller than the printer.
            ' Make the picture as tall as possible.
            ScaleHeight = printer.ScaleY(CSng(printer_height), ScaleModeConstants.vbHimetric, printer.ScaleMode)
            ScaleWidth = printer.ScaleX(CSng(printer_height * picture_aspect), ScaleModeConstants.vbHimetric, printer.ScaleMode)
        End If

        PrintWidth = ScaleWidth
        PrintHeight = ScaleHeight
        printer.PaintPicture(img, 0, 0, CSng(PrintWidth), CSng(PrintHeight), 0, 0, Single.NaN, Single.NaN, SrcCopy)
    End Sub

    ''' <summary>
    ''' When no name is stored, defaultOk is set and the serial is longer than 8 characters, a name
    ''' is built from the last 8 characters. For example, "0012AB34CD56EF78" gives "SN-CD56EF78".
    ''' </summary>
    Public Function GetLockName(lsn As String, Optional defaultOk As Boolean = True) As String

        Dim trylock As String = modUpdate.GetLockNameByLsn(lsn)

        If trylock = "" AndAlso defaultOk AndAlso lsn.Length > 8 Then
            Return "SN-" & Right(lsn, 8)
        End If

        Return trylock

    End Function

    Public Sub LoadCmbLatch2Mode(ByRef ctrl As VB6ComboBox, ByVal [byte] As Byte)
        ctrl.Clear()

        ctrl.AddItem("Open with Latch 1")
        ctrl.AddItem("Open with Dual Credential")

        ' The first two entries are always present; "Independent Control" is added only when bit
        ' &H2 of [byte] is clear. So &H03 leaves indices 0 to 1, while &H01 gives 0 to 2.
        If ([byte] And &H2) = 0 Then ctrl.AddItem("Independent Control")

    End Sub

    ''' <summary>
    ''' Gets the locksn associated with the givenn lock name
    ''' in the Locks table.
    ''' </summary>
    ''' <param name="name">String to search for</param>
    ''' <returns>Associated lsn, or "" if nothing.</returns>
    Public Function GetLsnFromName(name As String) As String

        Try
            ' A Nothing name is treated as empty, and single quotes are doubled so the name stays
            ' inside the SQL literal. Any exception is logged as a warning and "" is returned.
            Return Utility.GetSqlString(String.Format("SELECT LockSN from Locks WHERE LockName='{0}'", If(name, "").Replace("'", "''")))
        Catch ex As Exception
            LogThisIDE("Failed to find lsn for Lockname '" & name & "'", "", True, "WARNING")
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Enumerates ODBC data sources: the first call starts with system DSNs, then fetch-next (1)
    ''' repeats until rc is no longer 0. Names containing "LockView5-", compared case-insensitively,
    ''' are collected, each followed by CrLf. If the environment cannot be allocated (rc -1), "" is
    ''' returned.
    ''' </summary>
    Public Function GetDsns() As String
        Dim rc As Short
        Dim cbDsn As Short
        Dim cbDescription As Short
        Dim Env As IntPtr
        Dim Ret As String = ""
        Dim DsnText As New VB6FixedString(1024)
        Dim DSN_Description As New VB6FixedString(1024)
        Dim DsnList As String = ""

        rc = SQLAllocEnv(Env)
        If rc = -1 Then
            GetDsns = ""
            Exit Function
        End If

        DsnText.Value = Space(1024)
        DSN_Description.Value = Space(1024)
        rc = SQLDataSources(Env, SqlFetchFirstSystem, DsnText.Value, 1024, cbDsn, DSN_Description.Value, 1024, cbDescription)
        Ret = Left(DsnText.Value, cbDsn)
        ' A returned name made only of spaces is skipped.
        If Ret <> Space(cbDsn) Then
            If InStr(1, UCase$(Ret), UCase$("LockView5-")) > 0 Then
                DsnList = DsnList + Ret + vbCrLf
            End If

        End If

        Do While (rc = 0)
            DsnText.Value = Space(1024)
            DSN_Description.Value = Space(1024)
            rc = SQLDataSources(Env, 1, DsnText.Value, 1024, cbDsn, DSN_Description.Value, 1024, cbDescription)
            Ret = Left(DsnText.Value, cbDsn)
            If Ret <> Space(cbDsn) Then
                If InStr(1, UCase$(Ret), UCase$("LockView5-")) > 0 Then
                    DsnList = DsnList + Ret + vbCrLf
                End If
            End If
        Loop

        Return DsnList
    End Function

    ''' <summary>
    ''' When str is empty, the global Dsn is used. Its first ten characters are dropped before
    ''' comparing, so "LockView5-Main" matches the list item "Main". The loop does not exit early,
    ''' so the last match wins; with no match, ListIndex is left as the refill left it.
    ''' </summary>
    Public Sub RefreshCmbDSN(ByRef ctrl As VB6ComboBox, Optional ByVal str As String = "")
        Try
            Dim dsnselect As String = ""
            Dim count As Short

            If str = "" Then
                dsnselect = Dsn
            Else
                dsnselect = str
            End If

            GetDsnsIntoBox(ctrl)
            If ctrl.ListCount > 0 Then
                For count = 0 To ctrl.ListCount - 1
                    If ctrl.Items(count).ToString = Mid$(dsnselect, 11) Then ctrl.ListIndex = count
                Next
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Public Function GetOdbcDsnNames() As List(Of String)
        Dim lst As New List(Of String)
        Dim regkey As RegistryKey
        Dim regsubkey As RegistryKey

        regkey = Registry.LocalMachine.OpenSubKey("Software")
        ' Each OpenSubKey returns Nothing for a missing key, and each level is checked before the
        ' next one is opened.
        If Not regkey Is Nothing Then

            regsubkey = regkey.OpenSubKey("ODBC")
            If Not regsubkey Is Nothing Then

                regsubkey = regsubkey.OpenSubKey("ODBC.INI")
                If Not regsubkey Is Nothing Then

                    ' Lists only the subkey names. The result is empty if any key level is
                    ' missing. A 32-bit process on 64-bit Windows is redirected to the WOW6432Node
                    ' view.
                    ' Mono's registry gives key names in lower case; each is listed as its ODBC Data
                    ' Sources entry spells it, as Windows gives it.
                    ' The key is closed once read: while a key stays open Mono keeps its values as
                    ' first read, and Privilege.exe adds and removes data sources in another process.
                    Using sources = regsubkey.OpenSubKey("ODBC Data Sources")
                        Dim listed = sources?.GetValueNames()
                        ' If the "ODBC Data Sources" key is missing, listed is Nothing and the
                        ' subkey names are kept as read. Otherwise a subkey "lockview5-main" with
                        ' a value named "LockView5-Main" is listed as "LockView5-Main".
                        lst.AddRange(regsubkey.GetSubKeyNames().Select(Function(k) If(listed?.FirstOrDefault(Function(v) String.Equals(v, k, StringComparison.OrdinalIgnoreCase)), k)))
                    End Using
                End If
            End If
        End If

        Return lst
    End Function

    Public Sub GetDsnsIntoBox(ByRef ctrl As VB6ComboBox)
        Try
            ' The box is cleared first, so repeated refreshes do not duplicate entries.
            ctrl.Clear()

            For Each disp As DisplayVal In EnvHelper.GetDsns
                ctrl.Items.Add(disp.Display)
            Next

        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Public Function LoseChangesOk(ByRef didChange As Boolean) As Integer
        ' Returns Yes without asking when nothing changed. A Yes answer clears the caller's
        ' didChange flag through ByRef, so a later call does not ask again.
        If didChange Then
            LoseChangesOk = FormHelper.ModalYesNo("If you continue you will lose changes you have made." & vbCrLf & "Are you sure you want to lose your changes?")
            If LoseChangesOk = Windows.Forms.DialogResult.Yes Then
                didChange = False
            End If
        Else
            LoseChangesOk = Windows.Forms.DialogResult.Yes
        End If

    End Function

    Public Sub SelectNameInListbox(ByVal ctrl As VB6ListBox, ByVal str As String)
        Dim count As Integer
        Dim founditem As Boolean

        ' Returning early on an empty list means index 0 exists when the fallback selection below
        ' runs.
        If ctrl.ListCount = 0 Then Exit Sub
        For count = 0 To ctrl.ListCount - 1
            ' Only the first exact, case-sensitive match is selected. If none is found, item 0 is
            ' selected instead.
            If ctrl.List(CShort(count)) = str Then
                ctrl.Selected(count) = True
                founditem = True
                Exit For
            End If
        Next
        If Not founditem Then
            ctrl.Selected(0) = True
        End If
    End Sub

    ''' <summary>
    ''' Reads the user's day-time restriction row and walks Sunday to Saturday using fields named
    ''' from GetDOW, such as "SunF" and "SunT". Each day adds "RR" for no restrictions, "AA" for no
    ''' access, or else its F value followed by its T value. With no matching row, the result is "".
    ''' </summary>
    Public Function MakeDayTimeString(ByVal str As String) As String
        Dim adoRS As New ADORecordset
        Dim ret As New Text.StringBuilder("", 120)
        Dim count As Short
        Dim dow As String = ""

        adoRS.Open(String.Format("SELECT * from DayTimeRestrictions AS DTR, UserDef AS U WHERE U.DTRID = DTR.DTRID AND UserName = '{0}'", If(str, "").Replace("'", "''")), db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
        With adoRS
            If Not .EOF Then
                count = 0
                Do
                    dow = GetDOW(count)

                    If .Fields(dow & "F").Value = "No Restrictions" Then
                        ret.Append("RR")
                    ElseIf .Fields(dow & "F").Value = "No Access" Then
                        ret.Append("AA")
                    Else
                        ret.Append(.Fields(dow & "F").Value & .Fields(dow & "T").Value)
                    End If

                    count = count + 1
                Loop Until count > 6
            End If
            .Close()
        End With 'adoRS

        Return ret.ToString

    End Function

    ''' <summary>
    ''' Returns False if the "L" command gets no "L:" reply. Otherwise it reads the shared
    ''' byteUSBstatus, so the result depends on what that exchange left in it.
    ''' </summary>
    Public Function IsUsbAttached() As Boolean
        Dim cmdToSend As String = "L"
        Dim getString As String = "L:"
        Dim Winsock As ZenteBex.VB6Winsock.Winsock = Nothing

        If Not SendTCPmsg(cmdToSend, getString, Winsock, 15) Then Return False

        Return byteUSBstatus <> UsbType.NoUsb

    End Function

    Public Sub SetUpdateTimeOfAffectedLockSNs(str As String)

        ' str is placed inside IN(...) as given, so it may be a comma list or a subquery;
        ' HandleUserPermissionChange passes a SELECT. Only lsLocks rows with RecordType = 1 are
        ' stamped.
        db.ExecuteSqlNonQuery(String.Format("UPDATE lsLocks SET UpdateTime = {0} WHERE LockSN IN({1}) AND RecordType = 1", SqlDb.TIMEFUNCTION, str))

    End Sub

    ''' <summary>
    ''' An "EA" credential keeps all rights. For "FC", the chosen locks are those with no proximity
    ''' reader or whose LockSN characters 5 to 6 are missing from MakeMetroSsnIdCsv. Other types map
    ''' to a Locks column through AccessTypeToCol, and locks where that column is 0 are chosen.
    ''' </summary>
    Private Sub RemoveUserFromIncompatLocks(ByVal uid As Integer)

        Try
            Dim str As String = String.Format("SELECT PinType FROM UserDef WHERE UserID = {0}", uid)
            Dim cre As String = Utility.GetSqlString(str)

            If cre = "EA" Then
                Exit Sub
            End If

            Dim csv As String = ""
            Dim col As String = ""

            If cre = "FC" Then
                csv = String.Format("SELECT DISTINCT AR.LockSN FROM AccessRights AS AR, Locks AS L WHERE AR.UserID = {0} AND (L.Reader_PRX = 0 OR SUBSTRING(L.LockSN, 5, 2) NOT IN({1})) AND L.LockSN = AR.LockSN", uid, MakeMetroSsnIdCsv())

            Else
                Helper.ProductHelper.AccessTypeToCol.TryGetValue(cre, col)
                If Not String.IsNullOrEmpty(col) Then
                    ' This query only gets the AR recs on defined locks that are in
                    ' versions where the cred this user has is not compatible 
                    csv = String.Format("SELECT DISTINCT AR.LockSN FROM AccessRights as AR, Locks as L WHERE UserID = {0} And {1} = 0 AND L.LockSN = AR.LockSN", uid, col)

                End If
            End If

            ' A type with no mapped column leaves csv empty, so the user's rights on every lock
            ' are removed rather than on a subset.
            If String.IsNullOrEmpty(csv) Then
                ' Invalid cre type
                Dim msg As String = "All AR recs removed in RemoveUserFromIncompatLocks; UserID: " & uid & " has bogus CredType: " & cre
                LogThisIDE(msg, "", True, "ERROR")

                ' Removal runs in two steps: rows not yet completed are deleted outright, then the
                ' rows that remain are marked Deleted = 1 instead of being deleted.
                str = String.Format("DELETE FROM AccessRights WHERE Completed = 0 AND UserID = {0}", uid)
                db.ExecuteSqlNonQuery(str)
                str = String.Format("UPDATE AccessRights SET Deleted = 1 WHERE UserID = {0}", uid)
                db.ExecuteSqlNonQuery(str)
            Else
                str = String.Format("DELETE FROM AccessRights WHERE Completed = 0 AND UserID = {0} AND LockSN IN({1})", uid, csv)
                db.ExecuteSqlNonQuery(str)
                str = String.Format("UPDATE AccessRights SET Deleted = 1 WHERE UserID = {0} AND LockSN IN({1})", uid, csv)
                db.ExecuteSqlNonQuery(str)
            End If

        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' If the user's AR record changed, then we have
    ''' to set_UpdateTime
    ''' </summary>
    ''' <param name="uid">userID</param>
    Public Sub HandleUserPermissionChange(ByVal uid As Integer)

        Try
            Dim str As String

            ' Locks are stamped first, while the subquery still sees rows that
            ' RemoveUserFromIncompatLocks is about to delete or mark, so the locks the user loses
            ' are stamped as well.
            SetUpdateTimeOfAffectedLockSNs(String.Format("SELECT DISTINCT LockSN from AccessRights WHERE UserID = {0} AND Deleted = 0", uid))

            RemoveUserFromIncompatLocks(uid)

            ' Only rights still undeleted after the removal step are flagged as changed.
            str = String.Format("UPDATE AccessRights SET Changed=1 WHERE UserID = {0} AND DELETED = 0", uid)
            db.ExecuteSqlNonQuery(str)

            Dim csv As String = String.Format("SELECT GroupID from UserGroup WHERE UserID = {0} AND GroupID > 0", uid)
            ' Group rights are flagged for every group the user belongs to with GroupID above 0.
            str = String.Format("UPDATE AccessRightsGroup SET Changed=1 WHERE GroupID IN({0}) AND Deleted = 0", csv)
            db.ExecuteSqlNonQuery(str)
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Public Function GetDOW(ByVal i As Short) As String
        ' Each day takes three characters starting at i*3+1, so 0 gives "Sun" and 6 gives "Sat".
        Return Mid$("SunMonTueWedThuFriSat", i * 3 + 1, 3)
    End Function

#End Region
End Module
