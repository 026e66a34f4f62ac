' Shared helpers for the main window and its editors: validating time fields, user names, lock
' names and credentials; enabling controls by name prefix; selecting and formatting rich text;
' driving the main form's progress bar; and generating unique numeric PINs. The validators show a
' modal error and return False instead of throwing, so callers only branch on the Boolean. The
' progress bar is used in order: InitPBar, then SetPBar as often as needed, then ClosePBar. All
' three do nothing while IsUnloading is True. Uniqueness checks query UserDef or Locks through
' Utility.GetSqlScalar or an ADORecordset on db, doubling single quotes in embedded values.
Imports System.Text
Imports System.Security.Cryptography
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.VB6Methods
Imports System.Linq
Imports IxlaLix
Imports IxlaLix.Extensions
Imports IxlaLix.Helper
Imports IxlaLix.Objects
Imports IxlaLix.Properties
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.ModelStateExtensions
Imports ZenteBex.lvCred
Imports System.Reflection
Imports System.Data.Common
Imports System.Runtime.CompilerServices

Partial Public Module modGlobal

    ''' <summary>
    ''' Checks four hour/minute text box pairs, indexes 0 to 3. A pair counts as zero when both
    ''' fields give 0 from Val, so blank or non-numeric text is also zero. Pair 2 is never rejected
    ''' itself, because its minutes field is read as the retry count for pair 1. The throws only
    ''' jump to the Catch, which reports the first failure and stops.
    ''' </summary>
    Public Function ValidateLanTimes(ByVal frm As Object) As Boolean
        Dim i As Integer
        For i = 0 To 3
            Try
                If Val(frm.txtLanTimeHH(i).Text) = 0 And Val(frm.txtLanTimeMM(i).Text) = 0 Then
                    Select Case i
                        Case 0
                            Throw New Exception("Update Interval cannot be 00:00.")
                        Case 1
                            ' For example, a retry interval of 00:00 with txtLanTimeMM(2) = "3"
                            ' fails, while with "0" it passes.
                            If Val(frm.txtLanTimeMM(2).Text) > 0 Then Throw New Exception("Retry Interval cannot be 00:00 if the Retry Count is NOT zero.")
                        Case 3
                            Throw New Exception("Failure Interval cannot be 00:00.")
                    End Select
                End If
            Catch ex As Exception
                FormHelper.ModalMsgError(ex.Message)
                ' Focus goes to the hour box of the failing row i.
                SelectText(frm.txtLanTimeHH(i))
                Return False
            End Try
        Next
        Return True
    End Function

    ''' <summary>
    ''' Sets the frame itself, then scans every control on the form. Controls whose Container name
    ''' equals the frame's name and whose name starts with a listed prefix get the same Enabled
    ''' value. Errors are swallowed per control, so a control without Name or Enabled is skipped and
    ''' the loop goes on.
    ''' </summary>
    Public Sub EnableMyFrame(ByVal form As VB6Form, ByVal fraIn As Object, Optional ByVal enable As Boolean = True, Optional ByVal recursive As Boolean = False)
        Dim c As Object = Nothing
        Dim q As String = ""

        fraIn.Enabled = enable
        For Each c In form.Controls6
            Try
                If c.GetType().GetProperty("Container", GetType(Object)) IsNot Nothing Then q = c.Container.Name
                If q = fraIn.Name Then
                    Select Case Left(c.name, 3)
                        Case "lbl", "cmb", "chk", "opt", "txt", "cmd"
                            c.Enabled = enable
                        Case "fra"
                            ' Nested frames are reached only when recursive is True. The recursive
                            ' call also sets the child frame's own Enabled at its first step.
                            If recursive Then EnableMyFrame(form, c, enable, recursive)
                    End Select
                End If
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' disable = True turns every "cmd"-named control off, and False turns them on. An exception
    ''' ends the whole loop, so later buttons keep their state, and the error is shown.
    ''' </summary>
    Public Sub DisableAllButtons(ByVal form As VB6Form, Optional ByVal disable As Boolean = True)
        Dim c As Object = Nothing
        Try
            For Each c In form.Controls6
                If Left(c.name, 3) = "cmd" Then c.Enabled = Not disable
            Next
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the text before the first "*". "Ops*2" gives "Ops", "*x" gives "", and text with no
    ''' star comes back unchanged.
    ''' </summary>
    Public Function FixIfGroupName(ByVal str As String) As String
        Dim i As Short = InStr(1, str, "*")
        If i > 0 Then
            Return Left(str, (i - 1))
        Else
            Return str
        End If
    End Function

    ''' <summary>
    ''' An empty str selects all the text. Otherwise str is searched from the 1-based position begin
    ''' and the first match is selected. If there is no match, the sub exits and leaves the current
    ''' selection as it was. For example, searching "def" in "abc def" gives iBeg 5, so SelStart is
    ''' 4 and SelLength is 3.
    ''' </summary>
    Public Sub RtbSelectText(ByVal ctrl As VB6RichTextBox, Optional ByVal str As String = "", Optional ByVal begin As Short = 1)
        Dim iBeg As Short
        Dim iLen As Short
        If str = "" Then
            iBeg = 1
            iLen = Len6(ctrl.Text)
        Else
            iBeg = InStr(CInt(begin), ctrl.Text, str)
            If iBeg < 1 Then Exit Sub
            iLen = Len6(str)
        End If

        ' InStr is 1-based but SelStart is 0-based, hence iBeg - 1. Invoke runs the assignment on
        ' the control's UI thread, so worker threads can call this.
        ctrl.Invoke(New System.Windows.Forms.MethodInvoker(Sub()
            ctrl.SelStart = (iBeg - 1)
            ctrl.SelLength = iLen
        End Sub))

    End Sub

    ''' <summary>
    ''' Acts on the current selection only, so call RtbSelectText first to choose the text that is
    ''' made bold.
    ''' </summary>
    Public Sub RtbBoldSelected(ByVal ctrl As VB6RichTextBox, Optional ByVal bold As Boolean = True)

        ctrl.Invoke(New System.Windows.Forms.MethodInvoker(Sub()
            ctrl.SelBold = bold
        End Sub))

    End Sub

    ''' <summary>
    ''' Colours the current selection with an Integer colour value. The default 0 is used when no
    ''' colour is given.
    ''' </summary>
    Public Sub RtbColorSelected(ByVal ctrl As VB6RichTextBox, Optional ByVal color As Integer = 0)

        ctrl.Invoke(New System.Windows.Forms.MethodInvoker(Sub()
            ctrl.SelColor = color
        End Sub))

    End Sub


    'PROGRESS BAR----------------------------------------------------
    Public Sub InitPBar(ByVal max As Integer, Optional ByVal txt As String = "")
        ' The status text changes only when txt is non-empty. Errors are swallowed, so a missing
        ' main form never stops the caller.
        Try
            If IsUnloading = True Then
                Exit Sub
            Else
                If txt <> "" Then
                    frmMain.StatusBar.Panels(2).Text = txt
                    frmMain.StatusBar.Refresh()
                End If
                ' Max is clamped into 2..32000. A request of 50000 becomes 32000, and 1 becomes 2.
                If max < 2 Then max = 2
                If max > 32000 Then max = 32000
                Application.UseWaitCursor = True
                With frmMain.ProgressBar1
                    .Min = 0
                    .Max = max
                    .Value = 0
                    .Visible = True
                    .Refresh()
                    ' The refresh timer runs while the bar is shown. ClosePBar sets this interval
                    ' back to 0.
                    frmMain.tmrPbarRefresh.Interval = 499
                End With
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The default -91 means "advance by one". Nothing happens while the bar is hidden, that is
    ''' before InitPBar or after ClosePBar.
    ''' </summary>
    Public Sub SetPBar(Optional ByVal val As Integer = -91)
        Try
            If IsUnloading = True Then
                Exit Sub
            Else
                If frmMain.ProgressBar1.Visible = False Then Exit Sub
                If val = -91 Then
                    val = (frmMain.ProgressBar1.Value + 1)
                End If
                Dim iVal As Long = 0
                ' Values above Max are divided by 10 until they fit. With Max 2000, a value of
                ' 45000 becomes 4500, then 450.
                Do While val > frmMain.ProgressBar1.Max
                    iVal = iVal + 1
                    val = val \ 10
                Loop
                frmMain.ProgressBar1.Value = val
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Undoes everything InitPBar set. Unlike InitPBar and SetPBar it has no Try, so errors reach
    ''' the caller.
    ''' </summary>
    Public Sub ClosePBar()
        If IsUnloading = True Then
            Exit Sub
        Else
            frmMain.ProgressBar1.Visible = False
            frmMain.ProgressBar1.Value = 0
            frmMain.StatusBar.Panels(2).Text = ""
            frmMain.StatusBar.Refresh()
            Application.UseWaitCursor = False
            frmMain.tmrPbarRefresh.Interval = 0
        End If
    End Sub
    ''------------------------------------------------------------

    Public Function ValidateUserName(ByVal name As String, Optional ByVal denyDuplicate As Boolean = True, Optional ByVal isEmptyOk As Boolean = False) As Boolean
        ' A Nothing name equals "" in VB comparisons, so it passes when isEmptyOk is set.
        ' Otherwise name.Length throws, and the error is logged through LogThisIDE rather than
        ' shown. Database errors also return False without a message.
        Try
            If isEmptyOk And name = "" Then Return True
            If name.Length < 1 Then
                FormHelper.ModalMsgError("The user name cannot be left blank.")
                Return False
            End If
            If denyDuplicate Then
                ' Single quotes are doubled, so O'Neil is sent as O''Neil.
                If Utility.GetSqlScalar("SELECT COUNT(Username) FROM UserDef WHERE UserName='" & Replace(name, "'", "''") & "'") > 0 Then
                    FormHelper.ModalMsgError("A User with the name " & name & " already exists. Please enter a different name.")
                    Return False
                End If
            End If
        Catch ex As Exception
            LogThisIDE(ex)
            Return False
        End Try
        Return True
    End Function

    Public Function ValidateLockName(ByVal name As String, Optional ByVal denyDuplicate As Boolean = True, Optional ByVal isEmptyOk As Boolean = False) As Boolean
        ' A lock name needs at least 4 characters. Unlike ValidateUserName, exceptions here are
        ' shown to the user.
        Try
            If name = "" And isEmptyOk = True Then Return True
            'Validate LockName
            If name.Length < 4 Then
                FormHelper.ModalMsgError("A lock name must be a minimum of 4 characters in length.")
                Return False
            End If
            'DB Validate
            If denyDuplicate Then
                'Does this name already exist?
                If Utility.GetSqlScalar("SELECT COUNT(Lockname) FROM Locks WHERE LockName='" & Replace(name, "'", "''") & "'") > 0 Then
                    FormHelper.ModalMsgError("A Lock with the name " & name & " already exists. Please enter a different name.")
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
            Return False
        End Try
        Return True
    End Function

    Public Function ValidCred(ByVal cred As String, ByVal type As String, Optional ByVal suppressErr As Boolean = False) As Boolean
        Dim sType As String = ""
        Try
            ' Any credential is accepted for types FC and FD. An empty cred is accepted only when
            ' type is also empty.
            If type = "FC" OrElse type = "FD" OrElse (cred = "" AndAlso type = "") Then Return True 'no error checking if duress flag or erase flag
            sType = modLockServ.GetCredDescrFromCredType(type, False)
            ' The type must resolve to a description; that text is then used in every later length
            ' or numeric message.
            If sType = "" Then
                Throw New Exception("Invalid credential type: " & type)
            ElseIf type = "EB" Then 'barcode
                ValidateCredBarcode(cred)
            ElseIf type = "BA" Then 'CAC
                ValidateCredCac(cred)
            Else
                ' For example, EA "123" fails on length, and EA "12a4" has a valid length but
                ' fails the numeric test unless IsPriralix is set.
                Dim min As Int16 = 2
                Dim max As Int16 = 16
                If type = "EA" Then
                    min = 4
                    max = 14
                End If
                ' Codes default to 2 to 16 characters, and EA codes to 4 to 14. Under IsPriralix
                ' the minimum and numeric checks are skipped, but the maximum still applies.
                If cred.Length > max Or (cred.Length < min AndAlso Not EnvHelper.IsPriralix) Then Throw New Exception("A " & sType & " code must be from " & min & " to " & max & " characters in length.")
                Dim l As Long
                ' Long.TryParse also accepts a leading sign and surrounding spaces, so those pass
                ' as numeric.
                If Not Long.TryParse(cred, l) AndAlso Not EnvHelper.IsPriralix Then Throw New Exception("A " & sType & " code must be numeric.")
            End If
            Return True
        Catch ex As Exception
            If Not suppressErr Then FormHelper.ModalMsgError(ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The round trip through encode_barcode and decode_barcode must give back the upper-cased
    ''' input, which rejects characters the encoding cannot carry. The encoded form is capped at 16
    ''' characters and the raw input must have at least 2.
    ''' </summary>
    Private Sub ValidateCredBarcode(ByVal cred As String)
        Dim barcode_enc As String = _lvc.encode_barcode(cred)
        If _lvc.decode_barcode(barcode_enc) <> UCase(cred) Then Throw New ArgumentException("Invalid characters in barcode.")
        If barcode_enc.Length > 16 Then Throw New ArgumentException("The barcode is too long.")
        If cred.Length < 2 Then Throw New ArgumentException("The barcode must be at least two characters long.")
    End Sub

    Private Sub ValidateCredCac(ByVal cred As String)
        ' A CAC credential is checked only for an exact length of 14 characters; its content is
        ' not checked.
        If cred.Length <> 14 Then Throw New ArgumentException("Invalid CAC Supplied.")
    End Sub

    ''' <summary>
    ''' Builds len decimal digits from a cryptographic generator. Bytes 250 to 255 are discarded, so
    ''' the bytes 0 to 249 give each digit exactly 25 values and digits 0 to 5 are not favoured. A
    ''' len of 0 returns "".
    ''' </summary>
    Public Function GetRandom(ByVal len As Short) As String
        Dim sb As New StringBuilder("", len)
        Using rng As RandomNumberGenerator = RandomNumberGenerator.Create()
            Dim b(0) As Byte
            While sb.Length < len
                rng.GetBytes(b)
                If b(0) < 250 Then sb.Append(b(0) Mod 10)
            End While
        End Using
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Keeps generating until the PIN has len digits and no UserDef PIN equals its EA-encrypted
    ''' form, so the check matches the form the PIN is stored in.
    ''' </summary>
    Public Function CreatePin(ByVal len As Short) As String
        Dim pin As String = ""
        Do
            pin = GetRandom(len)
        Loop While Len6(pin) <> len OrElse Utility.GetSqlScalar("SELECT COUNT(PIN) FROM UserDef WHERE PIN = '" & EncryptCredType(pin, "EA") & "'") > 0
        Return pin
    End Function

    ''' <summary>
    ''' Any row with the same DualPIN owned by another user makes the PIN non-unique, deleted or
    ''' not. Only the first row's Deleted flag picks the message, and confirm = False suppresses the
    ''' message.
    ''' </summary>
    Public Function DualIsUnique(ByVal cred As String, ByVal name As String, Optional ByVal confirm As Boolean = True) As Boolean
        Dim rs As New ADORecordset
        rs.Open("SELECT Deleted FROM UserDef WHERE DualPIN = '" & Replace(cred, "'", "''") & "' AND UserName<>'" & Replace(name, "'", "''") & "'", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
        If Not rs.EOF Then
            If confirm Then
                If CBool(rs.Fields("Deleted").Value) = False Then
                    FormHelper.ModalMsgError("That is an invalid dual pin. Please enter a different one.")
                Else
                    FormHelper.ModalMsgError("You must empty the recycle bin to use this dual pin.")
                End If
            End If
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' The value is compared as passed, with no encryption here, unlike CreatePin. For EA PINs the
    ''' owner is never named, while other credential types name the conflicting user. A message is
    ''' always shown on a conflict.
    ''' </summary>
    Public Function CredIsUnique(ByVal cred As String, ByVal name As String) As Boolean
        Dim rs As New ADORecordset
        Dim sMessage As String = ""
        rs.Open("SELECT PinType, UserName, Deleted FROM UserDef WHERE PIN = '" & Replace(cred, "'", "''") & "' AND UserName<>'" & Replace(name, "'", "''") & "'", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
        If Not rs.EOF Then
            If CBool(rs.Fields("Deleted").Value) = False Then
                If rs.Fields("PINType").Value = "EA" Then
                    sMessage = "Please choose another PIN."
                Else
                    sMessage = "The supplied credential is currently assigned to: " & rs.Fields("UserName").Value & "."
                End If
            Else
                If rs.Fields("PINType").Value = "EA" Then
                    sMessage = "You must empty the recycle bin to use this PIN."
                Else
                    sMessage = "The supplied credential is currently assigned to: " & rs.Fields("UserName").Value & "." & vbCrLf & "You must empty the recycle bin to use it."
                End If
            End If
            FormHelper.ModalMsgError(sMessage & vbCrLf & "This user has not been saved.")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Looks for frmMain among the open forms. If it is open, it marks the options form as
    ''' unchanged, sets bForceExit and unloads frmMain. Otherwise it exits the application directly.
    ''' </summary>
    Public Sub TerminateLockView()
        Dim IsFrmLoaded As Boolean
        For Each form As VB6Form In Forms6
            If form.Name = "frmMain" Then
                IsFrmLoaded = True
            End If
        Next
        If IsFrmLoaded Then
            If OptionsOpen Then frmOptions.HasChanges = False
            bForceExit = True
            Unload6(frmMain)
        Else
            ApplicationExit6()
        End If

    End Sub

    ''' <summary>
    ''' Toggles the nine image buttons and the four top-level menus of frmMain together.
    ''' </summary>
    Public Sub EnableFrmMain(Optional ByVal enable As Boolean = True)
        With frmMain
            .ImgUserEditor.Enabled = enable
            .ImgLockUser.Enabled = enable
            .imgUSBng.Enabled = enable
            .imgUSBok.Enabled = enable
            .ImgTemp.Enabled = enable
            .ImgLogTrail.Enabled = enable
            .ImgWizard.Enabled = enable
            .ImgAlert.Enabled = enable
            .ImgNarcId.Enabled = enable
            .mnuFile.Enabled = enable
            .mnuView.Enabled = enable
            .mnuWindow.Enabled = enable
            .mnuHelp.Enabled = enable

        End With
    End Sub
    ''' <summary>
    ''' The match is exact and case-sensitive against each item's text, and the first match wins.
    ''' When nothing matches, ListIndex is left unchanged and False is returned.
    ''' </summary>
    Public Function SetComboIndexFromStringMatch(ByRef ctrl As VB6ComboBox, ByVal match As String) As Boolean
        Dim i As Short
        For i = 0 To ctrl.ListCount - 1
            If ctrl.Items(i).ToString = match Then
                ctrl.ListIndex = i 'sets the index of the combo box
                Return True
            End If
        Next
        Return False
    End Function

    Public Function GetLatchDescr(ByVal idx As Short) As String 'Dependent on order in combobox
        ' Index 0 means no connector. Any other index is looked up by Id in
        ' ProductHelper.LatchConnectors, and an unknown Id gives "".
        If idx = 0 Then
            Return "None"
        Else
            Dim l = IxlaLix.Helper.ProductHelper.LatchConnectors.FirstOrDefault(Function(p) p.Id = idx)
            If l IsNot Nothing Then
                Return l.Name
            Else
                Return ""
            End If
        End If
    End Function

    Public Function GetLatchAbbrev(ByVal idx As Short) As String 'Dependent on order in combobox
        ' Same lookup as GetLatchDescr, but returns the short name, with "--" for index 0.
        If idx = 0 Then
            Return "--"
        Else
            Dim l = IxlaLix.Helper.ProductHelper.LatchConnectors.FirstOrDefault(Function(p) p.Id = idx)
            If l IsNot Nothing Then
                Return l.ShortName
            Else
                Return ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Maps mode indexes 0 to 3 to fixed abbreviations. Any other value gives "".
    ''' </summary>
    Public Function GetLmodeAbbrev(ByVal idx As Short) As String
        Select Case idx
            Case 0
                Return "--"
            Case 1
                Return "L1"
            Case 2
                Return "2d"
            Case 3
                Return "2i"
            Case Else
                Return ""
        End Select
    End Function

    Public Sub IncrKillUSBTimer()
        iKillUSBTimer = iKillUSBTimer + 1
    End Sub
    ''' <summary>
    ''' The counter never goes below zero. 5 becomes 4, while 1, 0 or any negative value becomes 0.
    ''' </summary>
    Public Sub DecrKillUSBTimer()
        If iKillUSBTimer < 2 Then
            iKillUSBTimer = 0
        Else
            iKillUSBTimer = iKillUSBTimer - 1
        End If

    End Sub
    ''' <summary>
    ''' Returns the key unchanged for letters, digits, spaces and - . + _ and returns 0 otherwise. 0
    ''' is the value a VB6-style KeyPress handler uses to drop the key.
    ''' </summary>
    Public Function FilterKeyPressForName(ByVal ascii As Short) As Short
        If AscIsNumeric(ascii) Or AscIsAlpha(ascii) Or AscIsSpace(ascii) Then Return ascii
        If InStr(1, "-.+_", Chr(ascii)) > 0 Then Return ascii
        Return 0
    End Function


End Module
