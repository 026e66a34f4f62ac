Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.Models
Imports ZenteBex.LockView.View.Layouts
Imports ZenteBex.lvupdate.Models
Imports System.Collections.Generic


Namespace View.Dialogs

''' <summary>
''' Property editor control for an RFID scanner
''' </summary>
<System.ComponentModel.DesignerCategory("")>
Public Class RfidPropertyEditorDialog
   Inherits XtraUserControl

   Public ReadOnly PropertyGrid As New PropertyGrid
   Private ReadOnly _controls As New List(Of Control) From {PropertyGrid}

   ''' <summary>
   ''' Get Dialog Control for the scanner's settings
   ''' </summary>
   Public Sub New(obj As Models.RfidScanner.IRfidScanner)
      ' The grid edits the scanner instance directly, so changes apply to obj as they are made.
      PropertyGrid.SelectedObject = obj

      Controls.Add(New TopDownFillLayout().Init(_controls))

      Dock = DockStyle.Top
      Height = 600
   End Sub

   ''' <summary>
   ''' Open form
   ''' </summary>
   ''' <param name="sender"></param>
   ''' <param name="e"></param>
   Sub Showing(sender As Object, e As XtraMessageShowingArgs)
      e.Form.Width = 800
   End Sub

End Class

''' <summary>
''' Control for just displaying text in a dialog
''' </summary>
<System.ComponentModel.DesignerCategory("")>
Public Class InfoDialog
   Inherits XtraUserControl

   ''' <summary>
   ''' Get Dialog Control For Display Only Info
   ''' </summary>
   Private ReadOnly _lbl1 As New TextEdit With {
      .ReadOnly = True
   }
   Private ReadOnly _controls As New List(Of Control) From {_lbl1}

   Public Sub New(str As String)

      ' Without AutoHeight the editor takes its height from the layout, so wrapped text can span
      ' several lines.
      Me._lbl1.Properties.AutoHeight = False
      Me._lbl1.Properties.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
      Me._lbl1.Properties.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
      Me._lbl1.Text = str
      Controls.Add(New TopDownFillLayout().Init(_controls))
      Me.Dock = DockStyle.Top
      Me.Height = 200
   End Sub

   ''' <summary>
   ''' Open form
   ''' </summary>
   ''' <param name="sender"></param>
   ''' <param name="e"></param>
   Sub Showing(sender As Object, e As XtraMessageShowingArgs)
      e.Form.Width = 500
   End Sub
End Class

''' <summary>
''' Dialog for assigning card
''' </summary>
<System.ComponentModel.DesignerCategory("")>
Public Class CsnReaderDialog
   Inherits XtraUserControl

   Public Sub New()
      Dim lbl1 = FormHelper.PriralixLabelAboutControl("Please scan your proximity card now. " &
                                          "Your 'Card Serial Number' will appear in the box below.", DevExpress.Utils.HorzAlignment.Center)
      Dim lbl2 = FormHelper.PriralixLabelControl("Card Serial Number:")

      ''Add To Control
      Dim controls As New List(Of Control) From {lbl1, lbl2, SerialNumber}

      Me.Controls.Add(New TopDownFillLayout().Init(controls))
      Me.Dock = DockStyle.Fill

   End Sub

   ''' <summary>
   ''' Field initializers run before the constructor body, so SerialNumber already exists when it is
   ''' added to the layout list.
   ''' </summary>
   Public ReadOnly SerialNumber As TextEdit = FormHelper.PriralixTextControl(Nothing, True)

   ''' <summary>
   ''' Decode on scan. Sets SerialNumber.Text to csn
   ''' </summary>
   ''' <param name="zCred">Encrypted Card String</param>
   Public Sub ProxScanned(zCred As String)
      ' The credential is decrypted first, then decoded into the card number shown.
      Dim crypt As New lvCred.clsCrypt()
      Dim cred = crypt.DecryptCred(zCred)
      Dim decoder As New IxlaLix.Prox.Formats.Mifare32Prox
      SerialNumber.Text = decoder.DecodeCardNumber(cred)
   End Sub

   ''' <summary>
   ''' Subscribes on HandleCreated and unsubscribes on HandleDestroyed. This way the shared ModTCP
   ''' event does not keep a closed dialog attached.
   ''' </summary>
   Private Sub MeCreated() Handles Me.HandleCreated
      AddHandler ModTCP.ProxScanned, AddressOf ProxScanned
   End Sub
   ''' <summary>
   ''' Destroy Event
   ''' </summary>
   Private Sub MeDestroyed() Handles Me.HandleDestroyed
      RemoveHandler ModTCP.ProxScanned, AddressOf ProxScanned
   End Sub

   ''' <summary>
   ''' Open form
   ''' </summary>
   ''' <param name="sender"></param>
   ''' <param name="e"></param>
   Sub Showing(sender As Object, e As XtraMessageShowingArgs)
      ' Fixes the message form height when the dialog is shown.
      e.Form.Height = 150
   End Sub
End Class


End Namespace
