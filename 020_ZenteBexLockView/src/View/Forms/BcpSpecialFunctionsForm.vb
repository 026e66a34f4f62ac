' Builds a dialog with three groups: links that open other tools, label-printer settings, and a
' serial-number lookup against the database. The constructor fills the group dictionaries, and
' SetupLayout passes them to Init, wires the link and text-box handlers and loads the stored
' printer and DPI values. Load creates the ORMBcp context that the lookup queries, and FormClosed
' disposes it. Every edit to the serial box is checked for length, and the lookup runs only on
' Enter once that check passes. Printer settings are written back on closing unless the dialog was
' cancelled.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports ZenteBex.lvSysParamUtil
Imports ZenteBex.LockView.Helpers.FormHelper
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Layouts.TopDownFillGroupLayout

Namespace View.Forms
<DesignerCategory("")>
Public Class BcpSpecialFunctionsForm : Inherits BaseFormTemplate
#Region " Layout Controls "
  ReadOnly _link1          As _
    HyperLinkEdit = PriralixLinkControl("Show", "")
  ReadOnly _link2          As _
    HyperLinkEdit = PriralixLinkControl("Show", "")
  ReadOnly _link3          As _
    HyperLinkEdit = PriralixLinkControl("Show", "")

  ReadOnly _ctrlPrinter As _
    ComboBoxEdit = PriralixComboControl(New List(Of String))

  ReadOnly _ctrlHdpi As SpinEdit = PriralixNumberEdit()
  ReadOnly _ctrlVdpi As SpinEdit = PriralixNumberEdit()

  ReadOnly _ctrlTxSn    As TextEdit = PriralixTextControl("", False)
  ReadOnly _ctrlTxSnRes As TextEdit = PriralixTextControl("", True)

#End Region

  Private _db As ORMBcp

#Region " Layout Groups "
  ''' <summary>
  ''' Keys are the captions shown beside each control, so a repeated caption would make Add throw in
  ''' the constructor.
  ''' </summary>
  ReadOnly _group1 As _
    New Dictionary(Of String, Control)
  ReadOnly _group2 As _
    New Dictionary(Of String, Control)
  ReadOnly _group3 As _
    New Dictionary(Of String, Control)
  ReadOnly _groups As _
    New Dictionary(Of String, Dictionary(Of String, Control))

#End Region

#Region " Construction "

  Sub New()
    MyBase.New()
    _group1.Add("LockServ", _link1)
    _group1.Add("Operator Editor", _link2)
    _group1.Add("Firmware Manager", _link3)

    _group2.Add("Default Printer:", _ctrlPrinter)
    _group2.Add("Horizontal DPI:", _ctrlHdpi)
    _group2.Add("Vertical DPI", _ctrlVdpi)

    _group3.Add("Serial Number:", _ctrlTxSn)
    _group3.Add("Is in DB?", _ctrlTxSnRes)

    _groups.Add("Links", _group1)
    _groups.Add("Label Printer Settings", _group2)
    _groups.Add("Database", _group3)
  End Sub

#End Region

#Region " Overrides "

  Public Overrides ReadOnly Property Title As String
    Get
      Return "Special Functions"
    End Get
  End Property

  Public Overrides ReadOnly Property InitSize As Size
    Get
      Return New Size(400, 600)
    End Get
  End Property

  Public Overrides Sub SetupLayout()
    Init(Lc, _groups, Nothing, True)
    AssignButtons(Lc, {DialogResult.Cancel, DialogResult.OK})

    Controls.Add(Lc)

    AddHandler _link1.Click, Sub()
                               ModTCP.SendTCPmsg("#SHOW", "", Nothing, 15)
                             End Sub
    AddHandler _link2.Click, Sub() frmInterfaceUser.ShowDialog()
    AddHandler _link3.Click, Sub() FirmwareManagerForm.ShowDialog()

    ' The stored printer name is set as the value on its own, and the list beside it is then
    ' filled with the printers installed on this machine.
    _ctrlPrinter.EditValue = clsSysParamUtil.GetRegistry("BCPPrinter", "3742")
    _ctrlPrinter.Properties.Items.AddRange(Drawing.Printing.PrinterSettings.InstalledPrinters) ' add all to the CB

    _ctrlHdpi.EditValue = clsSysParamUtil.GetIni("PRINTERDPI_X", "300")
    _ctrlVdpi.EditValue = clsSysParamUtil.GetIni("PRINTERDPI_Y", "300")

    AddHandler _ctrlTxSn.KeyUp, AddressOf OnSnKeyUp
    AddHandler _ctrlTxSn.EditValueChanged, AddressOf OnSnValueChanged
  End Sub


#End Region

#Region " Control Events "

  Private Sub MeLoad(sender As Object, e As EventArgs) Handles MyBase.Load
    ' If creating the context fails, the message is shown and _db stays Nothing, and both the
    ' Enter handler and the close handler check for that.
    Try
      _db = New ORMBcp()
    Catch ex As Exception
      ModalMsgError(ex.Message)
    End Try
  End Sub

  Private Sub MeShown(sender As Object, e As EventArgs) Handles MyBase.Shown
  End Sub

  Private Sub MeUnload(sender As Object, e As FormClosedEventArgs) _
    Handles Me.FormClosed
    If _db IsNot Nothing Then _db.Dispose()
  End Sub

  Private Sub MeClosing(sender As Object, e As FormClosingEventArgs) _
    Handles Me.FormClosing
    ' Only a dialog that is not cancelled saves its settings; the DPI spin values are written to
    ' the INI as strings through CStr.
    If DialogResult <> DialogResult.Cancel Then
      clsSysParamUtil.SetRegistry("BCPPrinter", CStr(_ctrlPrinter.EditValue))
      clsSysParamUtil.SetIni("PRINTERDPI_X", CStr(_ctrlHdpi.EditValue))
      clsSysParamUtil.SetIni("PRINTERDPI_Y", CStr(_ctrlVdpi.EditValue))
    End If
  End Sub

  Private Sub OnSnKeyUp(sender As Object, e As KeyEventArgs)
    ' The lookup runs only on Enter, when a context exists, and when OnSnValueChanged has not put
    ' a critical length error on the box; for example, a 5-character entry is ignored.
    If e.KeyCode <> Keys.Enter OrElse _db Is Nothing OrElse
       Ex.GetControlsWithError(DXErrorProvider.ErrorType.Critical).Contains(_ctrlTxSn) Then
      Exit Sub
    End If
    ' The text is passed through PadString with width 16 and fill "0" before the query, and the
    ' padded text stays in the box.
    _ctrlTxSn.Text = PadString(_ctrlTxSn.Text, 16, "0", 0)
    Dim n = (From f In _db.Locks
             Where f.SerialNumber = _ctrlTxSn.Text).Count
    _ctrlTxSnRes.Text = If(n > 0, "YES", "NO")
    ' Selecting all the text lets the next serial number typed replace the current one.
    _ctrlTxSn.SelectAll()
  End Sub

  Private Sub OnSnValueChanged(sender As Object, e As EventArgs)
    ' Each change clears the earlier errors and the old YES/NO answer, so any answer shown comes
    ' from an Enter on the current text.
    Ex.ClearErrors()
    _ctrlTxSnRes.Text = ""
    ' Only lengths 8 and 16 pass, so for example "12345678" is accepted and "1234" gets the error.
    If _ctrlTxSn.Text.Length <> 8 AndAlso _ctrlTxSn.Text.Length <> 16 Then
      Ex.SetError(_ctrlTxSn, "Serial number must be 8 or 16 digits in length.", DXErrorProvider.ErrorType.Critical)
      Ex.SetIconAlignment(_ctrlTxSn, ErrorIconAlignment.MiddleRight)
    End If
  End Sub


#End Region

End Class
End Namespace
