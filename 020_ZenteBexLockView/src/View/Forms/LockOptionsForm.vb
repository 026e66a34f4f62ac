' Shows a one-checkbox dialog that edits the SelectFC value in the TempList of a lock's settings
' collection, and sends the serialized collection for the given serial number when the value
' changed. SetupLayout builds the layout and reads the current value. Unless
' modGlobal.bfrmLUAddEdit is set, it also disables every control except the layout and the
' buttons. The FormClosing handler writes back only when the form closes with OK.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.Utils
Imports ZenteBex.LockView.View.Layouts
Imports ZenteBex.lvupdate

Namespace View.Forms
<DesignerCategory("")>
Public Class LockOptionsForm
    Inherits BaseFormTemplate

    Private ReadOnly _product As IxlaLix.Product.ILock
    Private ReadOnly _jcol As JColDLL.jCollection
    Private ReadOnly _sn As String
    ''' <summary>
    ''' Declared before _group1 because instance field initializers run in declaration order; placed
    ''' below it, _group1 would hold Nothing for this checkbox.
    ''' </summary>
    Private _hasMenuScreen As CheckEdit = FormHelper.PriralixCheckboxControl(
        $"Show 'Menu Screen' to all users.{Environment.NewLine}When not selected only supervisors can see that screen.", False)

    Public Sub New(ByRef product As IxlaLix.Product.ILock,
                   ByRef jCol As JColDLL.jCollection, ByRef sn As String)
        _product = product
        _jcol = jCol
        _sn = sn
    End Sub

    Public Overrides ReadOnly Property Title As String
        Get
            Return "Lock Options"
        End Get
    End Property

    Public Overrides ReadOnly Property InitSize As Size
        Get
            Return New Size(500, 500)
        End Get
    End Property

    Private ReadOnly _group1 As Dictionary(Of String, Control) = New Dictionary(Of String, Control) From {
        {"",
         _hasMenuScreen}
    }

    Private ReadOnly _groups As Dictionary(Of String, Dictionary(Of String, Control)) =
        New Dictionary(Of String, Dictionary(Of String, Control)) From {
            {"Advanced", _group1}
        }

    Public Overrides Sub SetupLayout()
        TopDownFillGroupLayout.Init(Lc, _groups, Nothing, True)
        TopDownFillGroupLayout.AssignButtons(Lc, New DialogResult() {DialogResult.Cancel, DialogResult.OK})
        MyBase.Controls.Add(Lc)
        ' The option is usable only when the product is an ILock with a display; a Nothing product
        ' fails the TypeOf test, so the item stays disabled.
        Lc.GetItemByControl(_hasMenuScreen).Enabled = TypeOf _product Is IxlaLix.Product.ILock AndAlso _product.HasDisplay
        ' Only a stored 1 shows as checked; any other value, such as the 9 written when the box is
        ' cleared, reads as unchecked.
        _hasMenuScreen.Checked = _jcol.FindFirst(Of Integer)("TempList.SelectFC") = 1
        If modGlobal.bfrmLUAddEdit Then Exit Sub
        For Each c In Me.AllControlsByType(Of Control)()
            If TypeOf c Is LayoutControl Then Continue For
            If TypeOf c Is BaseButton Then Continue For
            c.Enabled = False
        Next
    End Sub

    Private Sub MeFormClosing() Handles Me.FormClosing
        If DialogResult <> DialogResult.OK Then Exit Sub
        Try
            ' A serialized snapshot taken before editing lets the handler tell a real change from
            ' a no-op, since _jcol itself is edited in place below.
            Dim oldJcol = _jcol.clone().dumpString
            If _jcol.Find("TempList") Is Nothing Then _jcol.AddList("TempList",
                                                                    New JColDLL.jCollection)
            _jcol.qi("TempList").qi("SelectFC").i = If(_hasMenuScreen.Checked, 1, 9)
            Dim newJcol = _jcol.clone.dumpString
            If oldJcol <> newJcol Then
                Controllers.LocksController.UpdateJcObjectNow(_jcol.dumpString, _sn)
            Else
                ' Reporting Cancel when nothing changed means callers see OK only after an update
                ' was actually sent.
                DialogResult = DialogResult.Cancel
            End If
        Catch ex As Exception
            DialogResult = DialogResult.Cancel
            XtraMessageBox.Show(ex.Message, Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
End Namespace
