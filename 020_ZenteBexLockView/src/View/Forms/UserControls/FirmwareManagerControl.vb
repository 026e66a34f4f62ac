' Edits one firmware row of a grid as a user-control form. The user picks a .cxf file, whose first
' line is parsed into hardware, type code and revision, and chooses whether the firmware applies
' to all locks, none or one serial number. The constructor lays out and binds the fields, and
' VisibleChanged resets them for the focused row. Validating checks the input and looks for an
' existing all/none row with the same type code, and Validated replaces the matching rows inside a
' transaction. The file text and its parsed header are kept in fields between the file dialog and
' the save.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.IO
Imports System.Text.RegularExpressions
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports DevExpress.XtraLayout.Utils
Imports DevExpress.XtraPrinting.Native
Imports System.Data.OleDb
Imports System.Threading
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Layouts
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.lvupdate.Models.ContextSQL

Namespace View.Forms.UserControls

    <DesignerCategory("")>
    Public Class FirmwareManagerControl : Inherits EditFormUserControl


        ''' <summary>
        ''' ApplyTo value stored for firmware that every lock gets. Together with OpNone it marks
        ''' the shared rows per hardware, while a single-lock row stores the serial number itself
        ''' rather than OpOne.
        ''' </summary>
        Private Const OpAll As String = ""
        Private Const OpNone As String = "Halted"
        Private Const OpOne As String = "SN"

        ''' <summary>
        ''' The all/none markers, used by the SQL Server duplicate check to match ApplyTo against
        ''' either one.
        ''' </summary>
        Private ReadOnly _wh1 As New List(Of String) From {OpAll, OpNone}

        Private ReadOnly _ctrlFile As ButtonEdit = FormHelper.PriralixButtonEditWithClearControl(True)
        Private ReadOnly _ctrlInfo As TextEdit = FormHelper.PriralixTextControl(OpAll, False)
        Private ReadOnly _ctrlSn As TextEdit = FormHelper.PriralixTextControl(OpAll, False)
        Private ReadOnly _ctrlType As TextEdit = FormHelper.PriralixTextControl(OpAll, False)
        Private ReadOnly _ctrlApplyTo As RadioGroup = FormHelper.PriralixRadioGroupControl(
        {New RadioGroupItem(OpAll, "All"), New RadioGroupItem(OpNone, "None"), New RadioGroupItem(OpOne, "One")})

        Private ReadOnly _itemSn As LayoutControlItem
        Private ReadOnly _itemFile As LayoutControlItem

        ''' <summary>
        ''' Full text of the chosen file, saved unchanged into the Code column.
        ''' </summary>
        Private _fwCt As String
        ''' <summary>
        ''' Header details parsed from the file's first line; read by both validation and save.
        ''' </summary>
        Private _fwInfo As New Helpers.FwHelper.FwLine
        Private ReadOnly _view As GridView
        Private ReadOnly _ex As New DXErrorProvider.DXErrorProvider

        ''' <summary>
        ''' The grid view is kept so the handlers can tell whether the focused row is the new-item
        ''' row and can write parsed values straight into it.
        ''' </summary>
        Sub New(view As GridView)
            _view = view
            Dim layout As New LayoutControl
            TopDownFillGroupLayout.Init(layout, New Dictionary(Of String, Dictionary(Of String, Control)) _
            From {{"Firmware Details", New Dictionary(Of String, Control) From {
            {"File:", _ctrlFile}, {"Type:", _ctrlType}, {"Info:", _ctrlInfo},
            {"Apply To:", _ctrlApplyTo},
            {"Lock Serial Number:", _ctrlSn}}}}, Nothing, True)
            Controls.Add(layout)

            Dock = DockStyle.Fill
            _itemSn = layout.GetItemByControl(_ctrlSn)
            _itemFile = layout.GetItemByControl(_ctrlFile)

            ' Type, Info and Apply To are bound to row columns through the base class; the file
            ' path and serial number are not bound and are only read during the save.
            SetBoundFieldName(_ctrlType, "Hardware")
            SetBoundPropertyName(_ctrlType, "EditValue")
            SetBoundFieldName(_ctrlInfo, "RevString")
            SetBoundPropertyName(_ctrlInfo, "EditValue")
            SetBoundFieldName(_ctrlApplyTo, "ApplyTo")
            SetBoundPropertyName(_ctrlApplyTo, "EditValue")

            AddHandler _ctrlFile.ButtonPressed, AddressOf ctrlFile_ButtonPressed
            AddHandler _ctrlApplyTo.EditValueChanged, AddressOf ctrlApplyTo_EditValueChanged
        End Sub

        Private Sub MeVisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
            _ex.ClearErrors()
            ' Only a new row shows the file item, and for a new row the previous path is cleared
            ' so each new row starts without a file.
            Dim newitem = _view.IsNewItemRow(_view.FocusedRowHandle)
            _itemFile.Visibility = If(newitem, LayoutVisibility.Always, LayoutVisibility.Never)
            If newitem Then _ctrlFile.EditValue = ""
        End Sub

        Private Sub MeValidating(form As FirmwareManagerControl, e As System.ComponentModel.CancelEventArgs) _
        Handles Me.Validating
            Dim newitem = _view.IsNewItemRow(_view.FocusedRowHandle)
            _ex.ClearErrors()
            ' Serial-number visibility is recomputed here because the 16-digit check below depends
            ' on it; a DBNull apply-to counts as not One.
            _itemSn.Visibility = If(Not IsDBNull(_ctrlApplyTo.EditValue) AndAlso CStr(_ctrlApplyTo.EditValue) = OpOne,
                                    LayoutVisibility.Always, LayoutVisibility.Never)
            If _itemSn.Visibility = LayoutVisibility.Always Then StrHelper.IsNothingOrEmpty(_ctrlSn.Text)
            If newitem Then
                If StrHelper.IsNothingOrEmpty(_ctrlFile.Text) Then
                    _ex.SetError(_ctrlFile, "Please select new FW.", DXErrorProvider.ErrorType.Critical)
                    e.Cancel = True
                End If
            End If

            ' True when any all/none row already uses this type code; the row's hardware and
            ' serial number play no part in the count.
            Dim newver = True
            If IsAccessDb Then
                Using conn As New OleDbConnection(OleDbConnString)
                    conn.Open()
                    ' Counted as in the SQL Server branch below: the same codeID in an all/none row.
                    Dim sql = "SELECT count(*) FROM lsFirmware WHERE [codeID] = @codeID AND ([ApplyTo] = @OpAll OR [ApplyTo] = @OpNone)"
                    ' OleDb binds parameters by position, not by name, so the AddRange order has
                    ' to match the placeholder order in the SQL.
                    Using cmd As OleDbCommand = New OleDbCommand(sql, conn)
                        cmd.Parameters.AddRange({
                            New OleDbParameter("@codeID", _fwInfo.FwType),
                            New OleDbParameter("@OpAll", OpAll),
                            New OleDbParameter("@OpNone", OpNone)
                        })
                        newver = CLng(cmd.ExecuteScalar) > 0
                    End Using
                End Using
            Else
                Using db = New ContextSql
                    newver = db.lsFirmwares.Where(Function(f) f.codeID = _fwInfo.FwType AndAlso
                                                               _wh1.Any(Function(g) g = f.ApplyTo)).Count > 0
                End Using
            End If

            ' A duplicate only blocks the save when _fwInfo holds valid header details, which
            ' FwDialogEdit assigns after a file is chosen.
            If _fwInfo.IsValid Then
                If newver Then
                    _ex.SetError(_ctrlFile, "This firmware already exists.", DXErrorProvider.ErrorType.Critical)
                    e.Cancel = True
                End If
            End If

            If _itemSn.Visibility = LayoutVisibility.Always Then
                ' Example: 0123456789012345 passes; fifteen digits, spaces or letters fail.
                If Not Regex.Match(_ctrlSn.Text(), "^\d{16}$").Success Then
                    _ex.SetError(_ctrlSn, "Lock serial number must 16 digits long.", DXErrorProvider.ErrorType.Critical)
                    e.Cancel = True
                End If
            End If
        End Sub

        Private Sub MeValided(sender As FirmwareManagerControl, e As EventArgs) Handles Me.Validated
            ' Saving needs a chosen file; with an empty path the handler stores nothing.
            If StrHelper.IsNothingOrEmpty(_ctrlFile.Text) Then Exit Sub
            Using db = New ContextSql()
                Dim dbt = db.Database.BeginTransaction()
                Try
                    ' Looks at the all-locks row for this hardware; if its revision date is later
                    ' than the file's, the user must confirm a downgrade. Answering No leaves the
                    ' Try before SaveChanges and Commit, so nothing is written. Answering Yes
                    ' gives the new row the current time as its revision date.
                    Dim maxFw = db.lsFirmwares.FirstOrDefault(Function(f) f.Hardware = _fwInfo.Hardware AndAlso f.ApplyTo = OpAll)
                    If TypeOf maxFw Is lsFirmware AndAlso maxFw.RevDate > _fwInfo.FwDate Then
                        Dim r = FormHelper.ModalYesNo("Newer version of this firmware type is already installed. Downgrade?")
                        If r = DialogResult.No Then Exit Try
                        _fwInfo.FwDate = Now
                    End If

                    Dim cmdParSn = ""

                    ' For All or None, the marker itself becomes ApplyTo and every row of this
                    ' hardware is removed, single-lock rows included. For One, the serial number
                    ' becomes ApplyTo and only that lock's row for this hardware is removed.
                    ' Example: hardware with rows '', 'Halted' and '1234567890123456', after
                    ' choosing All, keeps only the new '' row.
                    Select Case CStr(_ctrlApplyTo.EditValue)
                        Case OpAll, OpNone
                            cmdParSn = _ctrlApplyTo.EditValue
                            db.lsFirmwares.RemoveRange(db.lsFirmwares.Where(Function(f) f.Hardware = _fwInfo.Hardware))
                        Case OpOne
                            cmdParSn = _ctrlSn.Text
                            db.lsFirmwares.RemoveRange(
                                db.lsFirmwares.Where(Function(f) f.ApplyTo = cmdParSn AndAlso f.Hardware = _fwInfo.Hardware))
                    End Select
                    Dim isctb = _fwInfo.Hardware = "CAB1x"
                    Dim fw As New lsFirmware With {
                            .ApplyTo = cmdParSn,
                            .Code = _fwCt,
                            .OK = True,
                            .RevDate = _fwInfo.FwDate, .RevString = _fwInfo.FwDateString,
                            .Hardware = _fwInfo.Hardware, .codeID = _fwInfo.FwType}
                    ' The new row is added after the removals in the same context, so SaveChanges
                    ' applies both together.
                    db.lsFirmwares.Add(fw)

                    Dim r1 As New List(Of String) From {"Firmware has been uploaded."}
                    Select Case CStr(_ctrlApplyTo.EditValue)
                        Case OpAll
                            ' In batch-coder mode the user may store this revision string under
                            ' the setting key BCPFW- followed by the hardware name.
                            If Constant.BcpOnly Then
                                Dim r = FormHelper.ModalYesNo("Do you want to define this FW as the FW to be uploaded by the Batch Coder?")
                                If r = DialogResult.Yes Then _
                                    SettingsHelper.DbSet("BCPFW-" & _fwInfo.Hardware, _fwInfo.FwDateString)
                            Else
                                r1.Add("Locks will be upgraded as they check in.")
                            End If
                        Case OpNone
                        Case OpOne
                            ' For one lock the update is pushed right away. A False result throws,
                            ' and the catch rolls back, so neither the removals nor the new row
                            ' are saved, because SaveChanges has not run yet.
                            Thread.Sleep(200)
                            If UpdateLockSn(cmdParSn, 120, False) Then _
                            r1.Add(String.Format("Firmware '{0}' has been placed into lock SN {1}.", _fwInfo.FwDateString, cmdParSn)) _
                            Else Throw New Exception(String.Format("{0} did not update.", cmdParSn))
                    End Select

                    ' Changes are written only here, after every prompt and the lock update, and
                    ' the transaction is then committed.
                    db.SaveChanges()

                    dbt.Commit()

                    FormHelper.ModalMsgInfo(String.Join(" ", r1))
                    ParentForm.Close()
                Catch ex As Exception
                    dbt.Rollback()
                    FormHelper.ModalMsgError(ex.Message)
                End Try
            End Using
        End Sub

#Region "CONTROLS"

        Private Sub ctrlFile_ButtonPressed(sender As Object, e As ButtonPressedEventArgs)
            Select Case e.Button.Kind
                Case ButtonPredefines.Ellipsis
                    FwDialogEdit()
                Case ButtonPredefines.Close
                    FwDialogClear()
            End Select
        End Sub

        Private Sub ctrlApplyTo_EditValueChanged(sender As Object, e As EventArgs)
            ' Compares by reference with the OpOne constant, while Validating compares the text
            ' after CStr; both hide the serial row for DBNull.
            Dim na = Not IsDBNull(_ctrlApplyTo.EditValue) AndAlso _ctrlApplyTo.EditValue Is OpOne
            _itemSn.Visibility = If(na, LayoutVisibility.Always, LayoutVisibility.Never)
        End Sub

        ''' <summary>
        ''' Clears only the displayed path, info and type.
        ''' </summary>
        Private Sub FwDialogClear()
            _ctrlFile.Text = ""
            _ctrlInfo.Text = ""
            _ctrlType.Text = ""
        End Sub

        Private Sub FwDialogEdit()
            Dim r = FileHelper.PromptForRead("Firmware Files (*.cxf)|*.cxf", Nothing)
            If r Is Nothing Then Exit Sub
            Try
                _fwCt = FileHelper.Read(r.FileName)
                ' The first line of the file is the header, and it must pass IsValidHead before
                ' its details replace _fwInfo.
                Dim head = New StringReader(_fwCt).ReadLine(), nu = Helpers.FwHelper.IsValidHead(head)
                If Not nu Then Throw New Exception("Invalid firmware.")
                _fwInfo = Helpers.FwHelper.GetDetailsFromLine(head)
                _ctrlFile.EditValue = r.FileName
                ' Parsed values go into the focused grid row as well as into the editors, so the
                ' row holds them too.
                With _view
                    .SetRowCellValue(.FocusedRowHandle, .Columns("RevString"), _fwInfo.FwDateString)
                    .SetRowCellValue(.FocusedRowHandle, .Columns("Hardware"), _fwInfo.Hardware)
                End With
                _ctrlInfo.EditValue = _fwInfo.FwDateString
                _ctrlType.EditValue = _fwInfo.Hardware
            Catch ex As Exception
                FormHelper.ModalMsgError(ex.Message)
            End Try
        End Sub

#End Region

    End Class
End Namespace
