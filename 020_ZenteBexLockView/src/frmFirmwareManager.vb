' A form for managing lock firmware kept in the lsFirmware table: the user picks a .cxf file, its
' first line is parsed for code ID, hardware and revision, and Commit either halts upgrades,
' stores the file as the firmware for a whole hardware type, or stores it for one connected lock
' and pushes it. RefreshForm lists hardware types that have active (blank ApplyTo) or halted rows,
' and ShowCurrentFwType fills the current-revision and status labels that Commit later reads.
' Header values pass from file selection to Commit through private fields, so a file must be read
' before a normal commit. bUncommittedFW marks pending work, and LoseFwOk asks before it is
' discarded on a type change or a close.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library.VB6FileMethods
Imports DorteTia.VB6Library.VB6Methods
Imports System.Data.Entity
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvSysParamUtil
Imports ZenteBex.lvupdate.Helpers

Partial Friend Class frmFirmwareManager
    ''' <summary>
    ''' Header values from the last file whose first line parsed as valid; SetFWHeaderGlobals writes
    ''' them and cmdCommit_Click reads them.
    ''' </summary>
    Private sCodeID As String = ""
    Private sHardware As String = ""
    Private sRevString As String = ""
    ''' <summary>
    ''' Set when a file header is read successfully or an option button is pressed; cleared by
    ''' Commit's Finally or when the user agrees to discard.
    ''' </summary>
    Private bUncommittedFW As Boolean
    Private datRevDate As Date
    ''' <summary>
    ''' Control arrays wrap the designer controls in index order; Option1(0) is the halt option, 1
    ''' the manufacturer-wide upgrade and 2 the per-lock upgrade.
    ''' </summary>
    Public Option1 As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6OptionButton)
    Public Line1 As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VBPowerPack.VB6LinePP)
    Public lblOpt As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public Label6 As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
#Region "Form functions"
    ''' <summary>
    ''' Turns a Hardware code into the name shown in the combo; unknown codes are added unchanged.
    ''' Any new pair must also be added to GetHwFromCmbLockType, or the selection will not map back
    ''' to its code.
    ''' </summary>
    Private Sub AddToCmbLockType(ByVal str As String)
        If str = "AMEF" Then
            cmbLocktype.AddItem("Galletec")
        ElseIf str = "AMEFm" Then
            cmbLocktype.AddItem("Galletec Hub32")
        ElseIf str = "UEL3" Then
            cmbLocktype.AddItem("eLock4")
        ElseIf str = "SNX5" Then
            cmbLocktype.AddItem("DortaTro")
        ElseIf str = "OEM1" Then
            cmbLocktype.AddItem("OEM")
        ElseIf str = "CAB1" Then
            cmbLocktype.AddItem("Cabinet")
        ElseIf str = "CAB1x" Then
            cmbLocktype.AddItem("Cab15K")
        ElseIf str = "E150" Then
            cmbLocktype.AddItem("e150")
        ElseIf str = "O150" Then
            cmbLocktype.AddItem("o150")
        ElseIf str = "CAB1m" Then
            cmbLocktype.AddItem("Cabinet Hub32")
        Else
            cmbLocktype.AddItem(str)
        End If

    End Sub

    ''' <summary>
    ''' Reverse of AddToCmbLockType, e.g. "Cab15K" gives "CAB1x" and "Galletec Hub32" gives "AMEFm";
    ''' text with no match is returned as is, so codes that were shown unchanged still round-trip.
    ''' </summary>
    Private Function GetHwFromCmbLockType() As String
        If cmbLocktype.Text = "Galletec" Then
            GetHwFromCmbLockType = "AMEF"
        ElseIf cmbLocktype.Text = "Galletec Hub32" Then
            GetHwFromCmbLockType = "AMEFm"
        ElseIf cmbLocktype.Text = ("eLock4") Then
            GetHwFromCmbLockType = "UEL3"
        ElseIf cmbLocktype.Text = "DortaTro" Then
            GetHwFromCmbLockType = "SNX5"
        ElseIf cmbLocktype.Text = "OEM" Then
            GetHwFromCmbLockType = "OEM1"
        ElseIf cmbLocktype.Text = "e150" Then
            GetHwFromCmbLockType = "E150"
        ElseIf cmbLocktype.Text = "o150" Then
            GetHwFromCmbLockType = "O150"
        ElseIf cmbLocktype.Text = "Cabinet" Then
            GetHwFromCmbLockType = "CAB1"
        ElseIf cmbLocktype.Text = "Cab15K" Then
            GetHwFromCmbLockType = "CAB1x"
        ElseIf cmbLocktype.Text = "Cabinet Hub32" Then
            GetHwFromCmbLockType = "CAB1m"
        Else
            GetHwFromCmbLockType = cmbLocktype.Text
        End If
    End Function

    ''' <summary>
    ''' Setting cmbLocktype.Text back to the old value can raise Click again, so bLockTypeChanging
    ''' makes the nested call return at once. sLockTypeSave holds the last accepted selection;
    ''' before the first accepted click it is empty and nothing is restored.
    ''' </summary>
    Private Sub cmbLockType_Click() Handles cmbLocktype.Click
        Static sLockTypeSave As String
        Static bLockTypeChanging As Boolean
        Dim hw As String = ""
        If bLockTypeChanging Then Return
        bLockTypeChanging = True

        ' The user chose to keep uncommitted changes, so the combo goes back to the type those
        ' changes belong to.
        If LoseFwOk() = False Then
            If sLockTypeSave <> "" Then
                cmbLocktype.Text = sLockTypeSave
            End If
        Else
            hw = GetHwFromCmbLockType()
            ShowCurrentFwType(hw)
            sLockTypeSave = cmbLocktype.Text
        End If

        bLockTypeChanging = False
    End Sub

    Private Sub cmdExit_Click() Handles cmdExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True when nothing is pending or the user answers Yes; a Yes also clears the flag so
    ''' later prompts are not repeated for the same changes.
    ''' </summary>
    Private Function LoseFwOk() As Boolean
        If bUncommittedFW Then
            If FormHelper.ModalYesNo(
                    "You have not committed your firmware changes." & vbNewLine &
                    "If you continue your changes will not be applied." & vbNewLine & vbNewLine &
                    "Do you want to continue?") <> System.Windows.Forms.DialogResult.Yes Then
                Return False
            End If
            bUncommittedFW = False
        End If
        Return True
    End Function

    Private Sub cmdFileSelect_Click() Handles cmdFileSelect.Click
        cdlgFile.DialogTitle = "Select Firmware File..."
        cdlgFile.Filter = "Firmware Files (*.cxf)|*.cxf"
        cdlgFile.FileName = txtFileName.Text
        cdlgFile.Flags = &H1004
        cdlgFile.ShowOpen()
        txtFileName.Text = cdlgFile.FileName
        ' Reads the chosen file's header and fills the date and type boxes.
        ShowSelectedFirmwareDate(txtFileName.Text)
    End Sub
    ''' <summary>
    ''' The fields are overwritten only when the parsed line is valid; a parse exception is shown in
    ''' a message box.
    ''' </summary>
    Private Function SetFWHeaderGlobals(ByVal line As String) As Boolean
        Try

            Dim fwl As FwHelper.FwLine = FwHelper.GetDetailsFromLine(line)
            If Not fwl.IsValid Then Return False

            sCodeID = fwl.FwType
            sHardware = fwl.Hardware
            sRevString = fwl.FwDateString
            datRevDate = fwl.FwDateRaw

        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Opens file handle 1, reads only the first line and closes the handle in Finally. A hardware
    ''' code ending in "m" or "b" gets a suffix for display, e.g. "AMEFm" shows as "AMEFm Hub32". An
    ''' unrecognised header clears all three boxes so no stale file stays selected.
    ''' </summary>
    Private Sub ShowSelectedFirmwareDate(ByVal str As String)
        txtFirmwareDate.Text = ""

        If Not str = "" Then
            Dim strLine As String = ""
            Dim sHWdispName As String = ""
            Dim bFh1Open As Boolean = False
            Try
                Try
                    FileOpen6(1, str, OpenMode.Input)
                    bFh1Open = True
                Catch ex As Exception
                    Throw
                End Try
                strLine = FileLineInput6(1)
                If SetFWHeaderGlobals(strLine) Then
                    If Microsoft.VisualBasic.Right(sHardware, 1) = "m" Then
                        sHWdispName = sHardware & " Hub32"
                    ElseIf Microsoft.VisualBasic.Right(sHardware, 1) = "b" Then
                        sHWdispName = sHardware & " Bootloader"
                    Else
                        sHWdispName = sHardware
                    End If

                    txtFirmwareDate.Text = sRevString
                    txtFirmwareType.Text = sHWdispName
                    bUncommittedFW = True
                Else
                    FormHelper.ModalMsgError("Did not recognize the header in file " & vbNewLine & "'" & txtFileName.Text & "'.")
                    txtFileName.Text = ""
                    txtFirmwareDate.Text = ""
                    txtFirmwareType.Text = ""
                End If
            Catch ex As Exception
                FormHelper.ModalMsgError(ex)
            Finally
                If bFh1Open Then FileClose6(1)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Both buttons are disabled while the commit runs. Every Return inside the Try still passes
    ''' through Finally, which either closes the form or refreshes it and re-enables the buttons.
    ''' </summary>
    Private Sub cmdCommit_Click() Handles cmdCommit.Click
        Dim str As String = ""
        Dim strSql As String = ""
        Dim sLockSn As String = "", sLockName As String = ""
        Dim sExistingFW As String = ""
        Dim datExistingFrmDate As Date, datSelectedFrmDate As Date
        Dim bFH1Open As Boolean, bFromBCP As Boolean
        Try
            cmdFileSelect.Enabled = False
            cmdCommit.Enabled = False


            ' With the combo visible, only the selected hardware type is halted; with it hidden,
            ' every row in lsFirmware is marked Halted.
            If Option1(0).Value Then  'Halt option
                If cmbLocktype.Visible <> False Then

                    strSql = "UPDATE lsFirmware SET ApplyTo='Halted' WHERE Hardware='" & Replace(GetHwFromCmbLockType(), "'", "''") & "'"
                    ADOExtension.ExecuteSqlNonQuery(db, strSql)
                    str = "Firmware upgrades for " & GetHwFromCmbLockType() & " have been halted."
                Else
                    strSql = "UPDATE lsFirmware SET ApplyTo='Halted'"
                    ADOExtension.ExecuteSqlNonQuery(db, strSql)
                    str = "Firmware upgrades have been halted."
                End If

                FormHelper.ModalMsgInfo(str)
                Return

            End If

            ' The whole file is read in binary mode into a string of LOF length; that text becomes
            ' the Code column of the inserted row.
            If txtFileName.Text <> "" Then
                Try
                    FileOpen6(1, txtFileName.Text, OpenMode.Binary)
                    bFH1Open = True
                Catch ex As Exception
                    Throw
                End Try
                sExistingFW = Space(CInt(LOF6(1)))
                FileGet6(1, sExistingFW)
            Else
                ' With no file chosen, Commit can only lift a halt: rows with the shown revision
                ' get ApplyTo cleared and the form closes afterwards.
                If lblCurrStat.Caption = "Halted" Then
                    strSql = "UPDATE lsFirmware SET ApplyTo='' WHERE RevString='" & Replace(lblCurrFD.Caption, "'", "''") & "'"
                    ADOExtension.ExecuteSqlNonQuery(db, strSql)
                    FormHelper.ModalMsgInfo("The halt on FW " & lblCurrFD.Caption & " has been canceled.")
                    bFromBCP = True
                Else
                    FormHelper.ModalMsgInfo("You must select a firmware file.")
                    Return
                End If
            End If

            ' Kept before the Mfr branch, which may overwrite datRevDate.
            datSelectedFrmDate = datRevDate

            ' Compares against the newest active row for this hardware, using the date inside the
            ' parentheses of its RevString.
            If Option1(1).Value Then   'Mfr FW Upgrade option
                strSql = "SELECT TOP 1 RevString from lsFirmware WHERE ApplyTo='' AND Hardware='" & Replace(sHardware, "'", "''") & "' ORDER BY RevDate DESC"
                Using rs As ADORecordset = ADOExtension.ExecuteQuery(db, strSql)
                    If Not rs.EOF Then
                        datExistingFrmDate = StrHelper.ExtractDateInParentheses(rs.Fields("RevString").Value)
                        If datSelectedFrmDate < datExistingFrmDate Then
                            str = String.Format("The Revision Date of the firmware file you have selected is older than the one that is currently in use.{0}{0}Selected: {1}   Current: {2}{0}{0}Are you sure you wish to commit the selected firmware file?", vbNewLine, sRevString, rs.Fields("RevString").Value)

                            If FormHelper.ModalYesNo(str) = System.Windows.Forms.DialogResult.No Then
                                Return
                            End If
                            ' When an older file is accepted, its stored RevDate becomes the
                            ' current time, so it sorts as the newest row for queries ordered by
                            ' RevDate.
                            datRevDate = Now()
                        End If
                    End If
                End Using
                ' Removes every row for this hardware, whatever its ApplyTo, before the new one is
                ' inserted; an empty sLockName makes the new row apply to all locks.
                strSql = "DELETE FROM lsFirmware WHERE Hardware='" & Replace(sHardware, "'", "''") & "'"
                ADOExtension.ExecuteSqlNonQuery(db, strSql)
                sLockName = ""
            ElseIf Option1(2).Value Then  'Customer FW upgrade option
                ' txtNameSN holds "name : Serial " followed by the 16-character serial from
                ' DisplayConnectedLock, so the last 16 characters are the serial. Only that lock's
                ' earlier row for this hardware is deleted.
                sLockSn = Microsoft.VisualBasic.Right(txtNameSN.Text, 16)
                If Not sLockSn = "" Then
                    strSql = "DELETE FROM lsFirmware WHERE ApplyTo='" & Replace(sLockSn, "'", "''") & "' AND Hardware='" & Replace(sHardware, "'", "''") & "'"
                    ADOExtension.ExecuteSqlNonQuery(db, strSql)
                    sLockName = sLockSn
                Else
                    FormHelper.ModalMsgError("A Lock must be connected to commit this option")
                    Return
                End If
            End If

            ' The insert needs non-blank file content and is not made for CAB1x; every text value
            ' has single quotes doubled for the SQL literal.
            If Not String.IsNullOrWhiteSpace(sExistingFW) Then
                If Not (sHardware = "CAB1x") Then
                    strSql = String.Format("INSERT INTO lsFirmware (codeID, Hardware, RevString, RevDate, OK, Code, ApplyTo) VALUES ('{0}','{1}','{2}','{3}',1,'{4}','{5}')",
                                            Replace(sCodeID, "'", "''"), Replace(sHardware, "'", "''"), Replace(sRevString, "'", "''"), SqlDb.DateToStringForDb(datRevDate), Replace(sExistingFW, "'", "''"), Replace(sLockName, "'", "''"))
                    ADOExtension.ExecuteSqlNonQuery(db, strSql)
                End If

            End If

            If Option1(1).Value Then
                FormHelper.ModalMsgInfo("Firmware has been uploaded; locks will be upgraded as they check in.")

                ' Applies when the BCP ini setting is "True" or the Batch Coder is open; the
                ' choice is stored under the key "BCPFW-" plus the hardware code.
                If clsSysParamUtil.GetIni("BCP", "False") = "True" Or modGlobal.IsBcpOpen Then
                    If FormHelper.ModalYesNo("Do you want to define this FW as the FW to be uploaded by the Batch Coder?") = System.Windows.Forms.DialogResult.Yes Then
                        SettingsHelper.DbSet("BCPFW-" & sHardware, sRevString)
                    End If
                End If
                ' Makes Finally close the form after a manufacturer-wide upload.
                bFromBCP = True

            Else
                ' Per-lock path: after a 200 ms pause the connected lock is updated, and success
                ' is reported with the serial in LocksSn(0).
                System.Threading.Thread.Sleep(200)
                If UpdateLockSn(sLockSn, 120, False) Then
                    FormHelper.ModalMsgInfo("Firmware " & sRevString & " has been placed into lock SN " & LocksSn(0))
                Else
                    FormHelper.ModalMsgError(sLockSn & " did not update.")
                End If

            End If

        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            ' Runs on success, error and every early Return, so the pending flag is always cleared
            ' and file handle 1 is released.
            bUncommittedFW = False
            If bFH1Open Then FileClose6(1)
            If bFromBCP Then
                Me.Close()
            Else
                RefreshForm()
                cmdFileSelect.Enabled = True
                cmdCommit.Enabled = True
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Does nothing in customer mode. Only a 16-character serial is looked up in Locks; errors are
    ''' swallowed, and Finally enables the per-lock option only when txtNameSN has text.
    ''' </summary>
    Public Sub DisplayConnectedLock()
        If Me.Tag = "CUST" Then Return

        Dim rst As ADORecordset = New ADORecordset()
        Try

            Dim SerNum As String = ModTCP.GetConnectedLsn("Multiple locks are connected.", True)
            If Len6(SerNum) = 16 Then
                rst.Open("SELECT LockName FROM Locks WHERE LockSN='" & Replace(SerNum, "'", "''") & "'", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
                If Not rst.EOF Then
                    txtNameSN.Text = rst.Fields(0).Value & " : Serial " & SerNum
                End If
                rst.Close()
            End If
        Catch ex As Exception
        Finally
            If txtNameSN.Text <> "" Then
                Me.Option1(2).Enabled = True
                Me.lblOpt(2).Enabled = True
            Else
                Me.Option1(2).Enabled = False
                Me.lblOpt(2).Enabled = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Resets the form to the manufacturer option with no file, then shows the first active or
    ''' halted row for the hardware. lblCurrStat and lblCurrFD are what Commit uses to decide
    ''' whether a halt can be lifted.
    ''' </summary>
    Private Sub ShowCurrentFwType(ByVal hardware As String)
        Dim rst As New ADORecordset
        Dim str As String = "SELECT RevString, ApplyTo FROM lsFirmware WHERE (ApplyTo='' OR ApplyTo='Halted') AND Hardware='" & Replace(hardware, "'", "''") & "'"

        Option1(1).Value = True
        txtFileName.Text = ""
        txtFirmwareDate.Text = ""
        lblCurrFD.Caption = "None"
        lblCurrStat.Caption = ""

        rst.Open(str, db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
        If Not rst.EOF Then
            lblCurrFD.Caption = rst.Fields("RevString").Value
            If rst.Fields("ApplyTo").Value = "Halted" Then
                lblCurrStat.Caption = "Halted"
            Else
                lblCurrStat.Caption = "Activated"
            End If
        End If
        rst.Close()
        rst = Nothing
    End Sub

    ''' <summary>
    ''' Hides the combo and resets the labels, then rebuilds them from active and halted rows
    ''' ordered by hardware.
    ''' </summary>
    Private Sub RefreshForm()


        cmbLocktype.Visible = False
        cmbLocktype.Clear()
        lblLockType.Visible = False
        lblCurrStat.Caption = ""
        lblCurrFD.Caption = "None"


        Using rs As ADORecordset = ADOExtension.ExecuteQuery(db, "SELECT Hardware FROM lsFirmware WHERE ApplyTo = '' OR ApplyTo = 'Halted' ORDER BY Hardware")
            If Not rs.EOF Then

                ' With exactly one row there is nothing to choose, so its hardware is shown
                ' directly and the combo stays hidden.
                If rs.RecordCount = 1 Then 'Only one hardware type in the table... DON'T show ComboBox
                    ShowCurrentFwType(rs.Fields("Hardware").Value)
                    Return
                End If

                While Not rs.EOF  'More than one 'currently installed' FW - MUST show cmbLocktype
                    AddToCmbLockType(rs.Fields("Hardware").Value)

                    rs.MoveNext()
                End While
                cmbLocktype.Visible = True
                lblLockType.Visible = True
                ' Selects the first listed type so a type is current when the form opens.
                cmbLocktype.ListIndex = 0
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Any Tag other than "MANUF" switches the form to customer mode, hiding the per-lock option
    ''' and its lock name box.
    ''' </summary>
    Private Sub Form_Activate() Handles MyBase.Activate
        On Error Resume Next
        If Me.Tag = "MANUF" Then
            DisplayConnectedLock()
        Else
            Me.Tag = "CUST"
            Option1(2).Visible = False
            lblOpt(2).Visible = False
            txtNameSN.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' FwMgrOpen and the USB-update prohibit count are set here and undone in Form_Unload, so each
    ''' load must be paired with an unload.
    ''' </summary>
    Private Sub Form_Load() Handles MyBase.Load
        On Error Resume Next

        FwMgrOpen = True
        IncrProhibitUsbUpdate()
        RefreshForm()

    End Sub

    ''' <summary>
    ''' Cancels the close when the user chooses to keep uncommitted changes.
    ''' </summary>
    Private Sub Form_QueryUnload(ByRef Cancel As Short, ByRef UnloadMode As Short) Handles MyBase.QueryUnload
        If LoseFwOk() = False Then
            Cancel = 1
        End If
    End Sub
    ''' <summary>
    ''' Reverses Form_Load's flag and counter; unless the Batch Coder is open, the connected lock is
    ''' then updated.
    ''' </summary>
    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        On Error Resume Next

        FwMgrOpen = False
        DecrProhibitUsbUpdate()

        If Not IsBcpOpen Then
            UpdateConnectedLock(True, 120)
        End If
    End Sub
#End Region

#Region "Control functions"

    ''' <summary>
    ''' Runs the VB6-style unload handling when the form closes.
    ''' </summary>
    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Unload6(Me)
    End Sub

    ''' <summary>
    ''' Pressing any option button counts as a pending change, so a type change or a close will ask
    ''' first.
    ''' </summary>
    Private Sub Option1_MouseDown(ByRef Index As Short, ByRef Button As Short, ByRef Shift As Short, ByRef x As Single, ByRef Y As Single)
        bUncommittedFW = True
    End Sub
#End Region

    ''' <summary>
    ''' Runs the library initialisation once, before any instance of the form is built.
    ''' </summary>
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    ''' <summary>
    ''' Builds the designer controls, then groups them into the indexed control arrays while
    ''' ObjectIsInitializing is set.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Option1 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6OptionButton)(New DorteTia.VB6Library.VB6OptionButton() {Option1_000, Option1_001, Option1_002})
        Line1 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VBPowerPack.VB6LinePP)(New DorteTia.VBPowerPack.VB6LinePP() {Line1_000, Line1_001})
        lblOpt = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblOpt_000, lblOpt_001, lblOpt_002})
        Label6 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Label6_000})
        Me.ObjectIsInitializing = False
    End Sub

End Class
