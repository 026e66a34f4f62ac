' Provides the edit form a drug grid uses to add or change a drug record, laid out as a two-column
' table of editors bound to the grid row's fields. Each time the control's visibility changes, it
' checks whether the focused row is new and opens one database context on first use, kept until
' disposal. It then fills the container, drug type and incident lookups from that context and
' enables the editors for the current step. A new row goes through two steps: only the tag number
' can be edited until it passes validation through the editor button or Enter, and then the other
' editable fields open. Validation takes the drug type from the tag's prefix, and after validation
' an unknown incident number opens a dialog that creates and saves that incident.
Imports System.ComponentModel
Imports System.Data.Entity
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Mask
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Dialogs
Imports ZenteBex.lvupdate.Models.ContextSQL

Namespace View.Forms.UserControls

    ''' <summary>
    ''' An empty designer category keeps Visual Studio from opening this class in the form designer,
    ''' so the layout lives only in code.
    ''' </summary>
    <System.ComponentModel.DesignerCategory("")> _
    Public Class DrugEditorControl
        Inherits EditFormUserControl

        ''' <summary>
        ''' Every editor is bound through its EditValue property, so this one name is passed to each
        ''' SetBoundPropertyName call.
        ''' </summary>
        Public Const EditValue As String = "EditValue"
        Private ReadOnly _view As GridView
        Private _dbContext As ContextSql

        Public Sub New(view As GridView)
            _view = view
            Height = 170

            ' The tag editor's first button and the Enter key both run the same check that moves a
            ' new row from step 1 to step 2.
            AddHandler _editTagNumber.Properties.Buttons.First().Click, AddressOf ApplyTagName
            AddHandler _editTagNumber.KeyUp,
                Sub(sender As Object, e As KeyEventArgs)
                    If e.KeyCode = Keys.Enter Then
                        ApplyTagName()
                    End If
                End Sub
            ' Only text of the form word, hyphen, digits, hyphen, digits fits, such as ABC-12-3.
            ' SaveLiteral keeps the hyphens in the saved value, which MeValidate needs when it
            ' splits on them.
            _editTagNumber.Properties.Mask.EditMask = "\w+-\d+-\d+"
            _editTagNumber.Properties.Mask.MaskType = MaskType.RegEx
            _editTagNumber.Properties.Mask.SaveLiteral = True
            _editContainer.Properties.Columns.AddRange(New LookUpColumnInfo() {New LookUpColumnInfo() With {.Caption = "Container Name", .FieldName = "ContainerName", .Visible = True}})
            ' Typed text is accepted as the value even when it matches no lookup row. For
            ' incidents, this is what lets a new number reach MeValidated and the create-incident
            ' dialog.
            _editContainer.Properties.AcceptEditorTextAsNewValue = DefaultBoolean.True
            _editContainer.Properties.DisplayMember = "ContainerName"
            _editContainer.Properties.KeyMember = "ContainerID"
            _editContainer.Properties.ValueMember = "ID"
            _editDrugType.Properties.Columns.AddRange(New LookUpColumnInfo() {New LookUpColumnInfo() With {.Caption = "Narc Name", .FieldName = "NarcName", .Visible = True}})
            _editDrugType.Properties.AcceptEditorTextAsNewValue = DefaultBoolean.True
            _editDrugType.Properties.DisplayMember = "NarcName"
            _editDrugType.Properties.KeyMember = "DrugTypeID"
            ' The drug type is filled in by MeValidate from the tag prefix, and Tick never enables
            ' this editor, so the null text tells the user it is chosen automatically.
            _editDrugType.Properties.NullText = "Autoselect"
            _editDrugType.Properties.TextEditStyle = TextEditStyles.Standard
            _editDrugType.Properties.ValueMember = "ID"
            _editIncidentNumber.Properties.Columns.AddRange(New LookUpColumnInfo() {New LookUpColumnInfo() With {.Caption = "Incident Number", .FieldName = "IncidentNumber", .Visible = True}})
            _editIncidentNumber.Properties.AcceptEditorTextAsNewValue = DefaultBoolean.True
            _editIncidentNumber.Properties.DisplayMember = "IncidentNumber"
            _editIncidentNumber.Properties.KeyMember = "IncidentNumber"
            _editIncidentNumber.Properties.NullText = "Select one or enter new ..."
            _editIncidentNumber.Properties.TextEditStyle = TextEditStyles.Standard
            ' The incident's value is its number string, not an ID, so MeValidated can pass
            ' EditValue straight to Incidents.Find and reuse it as the new incident's number.
            _editIncidentNumber.Properties.ValueMember = "IncidentNumber"

            _lc = New LayoutControl() With {.AllowCustomization = False, .Dock = DockStyle.Fill}
            _lc.Root.LayoutMode = DevExpress.XtraLayout.Utils.LayoutMode.Table
            _lc.Root.OptionsTableLayoutGroup.ColumnDefinitions.Clear()
            ' Two 50% columns and six rows give twelve cells, one for each editor placed below.
            _lc.Root.OptionsTableLayoutGroup.ColumnDefinitions.AddRange(New ColumnDefinition() {New ColumnDefinition(_lc.Root, 50.0, SizeType.Percent), New ColumnDefinition(_lc.Root, 50.0, SizeType.Percent)})
            _lc.Root.OptionsTableLayoutGroup.RowDefinitions.Clear()
            _lc.Root.OptionsTableLayoutGroup.RowDefinitions.AddRange(New RowDefinition() {New RowDefinition(_lc.Root), New RowDefinition(_lc.Root), New RowDefinition(_lc.Root), New RowDefinition(_lc.Root), New RowDefinition(_lc.Root), New RowDefinition(_lc.Root)})
            Dim layoutControlItem = _lc.Root.AddItem("Tag Number:", _editTagNumber)
            Dim layoutControlItem2 = _lc.Root.AddItem("Incident Number:", _editIncidentNumber)
            Dim layoutControlItem3 = _lc.Root.AddItem("Narc Name:", _editDrugType)
            Dim layoutControlItem4 = _lc.Root.AddItem("Container:", _editContainer)
            Dim layoutControlItem5 = _lc.Root.AddItem("Manufacturer:", _editManuf)
            Dim layoutControlItem6 = _lc.Root.AddItem("Lot:", _editLot)
            Dim layoutControlItem7 = _lc.Root.AddItem("Expiration Date:", _editExp)
            Dim layoutControlItem8 = _lc.Root.AddItem("Added By:", _editAddBy)
            Dim layoutControlItem9 = _lc.Root.AddItem("Date Added:", _editAddDate)
            Dim layoutControlItem10 = _lc.Root.AddItem("Modified By:", _editModifyBy)
            Dim layoutControlItem11 = _lc.Root.AddItem("Date Modified:", _editModifyDate)
            Dim layoutControlItem12 = _lc.Root.AddItem("Waste:", _editWaste)
            layoutControlItem.OptionsTableLayoutItem.RowIndex = 0
            layoutControlItem.OptionsTableLayoutItem.ColumnIndex = 0
            layoutControlItem2.OptionsTableLayoutItem.RowIndex = 0
            layoutControlItem2.OptionsTableLayoutItem.ColumnIndex = 1
            layoutControlItem3.OptionsTableLayoutItem.RowIndex = 1
            layoutControlItem3.OptionsTableLayoutItem.ColumnIndex = 0
            layoutControlItem4.OptionsTableLayoutItem.RowIndex = 1
            layoutControlItem4.OptionsTableLayoutItem.ColumnIndex = 1
            layoutControlItem5.OptionsTableLayoutItem.RowIndex = 2
            layoutControlItem5.OptionsTableLayoutItem.ColumnIndex = 0
            layoutControlItem6.OptionsTableLayoutItem.RowIndex = 2
            layoutControlItem6.OptionsTableLayoutItem.ColumnIndex = 1
            layoutControlItem7.OptionsTableLayoutItem.RowIndex = 3
            layoutControlItem7.OptionsTableLayoutItem.ColumnIndex = 0
            ' Waste goes beside Expiration Date in row 3, so the audit fields can fill rows 4 and
            ' 5.
            layoutControlItem12.OptionsTableLayoutItem.RowIndex = 3
            layoutControlItem12.OptionsTableLayoutItem.ColumnIndex = 1
            layoutControlItem8.OptionsTableLayoutItem.RowIndex = 4
            layoutControlItem8.OptionsTableLayoutItem.ColumnIndex = 0
            layoutControlItem9.OptionsTableLayoutItem.RowIndex = 4
            layoutControlItem9.OptionsTableLayoutItem.ColumnIndex = 1
            layoutControlItem10.OptionsTableLayoutItem.RowIndex = 5
            layoutControlItem10.OptionsTableLayoutItem.ColumnIndex = 0
            layoutControlItem11.OptionsTableLayoutItem.RowIndex = 5
            layoutControlItem11.OptionsTableLayoutItem.ColumnIndex = 1
            Controls.Add(_lc)
            ' The field names must match the grid row's properties, because the edit form moves
            ' values between the row and each editor by these names.
            SetBoundFieldName(_editTagNumber, "TagNumber")
            SetBoundPropertyName(_editTagNumber, EditValue)
            SetBoundFieldName(_editDrugType, "DrugTypeID")
            SetBoundPropertyName(_editDrugType, EditValue)
            SetBoundFieldName(_editIncidentNumber, "IncidentNumber")
            SetBoundPropertyName(_editIncidentNumber, EditValue)
            SetBoundFieldName(_editContainer, "ContainerID")
            SetBoundPropertyName(_editContainer, EditValue)
            SetBoundFieldName(_editManuf, "Manufacturer")
            SetBoundPropertyName(_editManuf, EditValue)
            SetBoundFieldName(_editLot, "Lot")
            SetBoundPropertyName(_editLot, EditValue)
            SetBoundFieldName(_editExp, "ExpirationDate")
            SetBoundPropertyName(_editExp, EditValue)
            SetBoundFieldName(_editAddBy, "AddBy")
            SetBoundPropertyName(_editAddBy, EditValue)
            SetBoundFieldName(_editAddDate, "AddDate")
            SetBoundPropertyName(_editAddDate, EditValue)
            SetBoundFieldName(_editModifyBy, "ModifyBy")
            SetBoundPropertyName(_editModifyBy, EditValue)
            SetBoundFieldName(_editModifyDate, "ModifyDate")
            SetBoundPropertyName(_editModifyDate, EditValue)
        End Sub

        ''' <summary>
        ''' This handles VisibleChanged, so it runs on both show and hide. Existing rows start
        ''' directly in step 2, since their tag number is already set.
        ''' </summary>
        Private Sub MeLoad(sender As Object, e As EventArgs) Handles Me.VisibleChanged
            _isNew = _view.IsNewItemRow(_view.FocusedRowHandle)
            _isStep2 =(Not _isNew)
            _ex.ClearErrors()

            ' One context is created on first use and reused on every later showing, until the
            ' Disposed handler releases it.
            If _dbContext Is Nothing Then
                _dbContext = New ContextSql()
            End If

            LoadData()
            Tick()
        End Sub

        Private Sub MeDisposed(sender As Object, e As EventArgs) Handles Me.Disposed
            _dbContext?.Dispose()
        End Sub

        Private ReadOnly _editAddBy As TextEdit = FormHelper.PriralixTextControl(True)
        Private ReadOnly _editAddDate As DateEdit = FormHelper.PriralixDateControl()
        Private ReadOnly _editContainer As LookUpEdit = FormHelper.PriralixLookUpControl()
        Private ReadOnly _editDrugType As LookUpEdit = FormHelper.PriralixLookUpControl()
        Private ReadOnly _editExp As DateEdit = FormHelper.PriralixDateControl()
        Private ReadOnly _editIncidentNumber As LookUpEdit = FormHelper.PriralixLookUpControl()
        Private ReadOnly _editLot As TextEdit = FormHelper.PriralixTextControl()
        Private ReadOnly _editManuf As TextEdit = FormHelper.PriralixTextControl()
        Private ReadOnly _editModifyBy As TextEdit = FormHelper.PriralixTextControl(True)
        Private ReadOnly _editModifyDate As DateEdit = FormHelper.PriralixDateControl()
        Private ReadOnly _editTagNumber As ButtonEdit = FormHelper.PriralixButtonEdit()
        Private ReadOnly _editWaste As TextEdit = FormHelper.PriralixTextControl()

        ''' <summary>
        ''' Runs when the tag button is clicked or Enter is pressed in the tag field. Only a tag
        ''' with no errors moves to step 2, and Tick then unlocks the other fields.
        ''' </summary>
        Private Sub ApplyTagName()
            MeValidate()

            If Not _ex.HasErrors Then
                _isStep2 = True
                Tick()
            End If
        End Sub

        Private Sub MeValidating(sender As Object, e As CancelEventArgs) Handles Me.Validating
            MeValidate()

            ' Cancelling keeps focus in the control while errors remain, or while a new row has
            ' not yet confirmed its tag.
            If _ex.HasErrors OrElse Not _isStep2 Then
                e.Cancel = True
            End If
        End Sub

        Private Sub MeValidated(sender As Object, e As EventArgs) Handles Me.Validated
            Dim incidentNumber = TryCast(_editIncidentNumber.EditValue, String)

            ' When the helper reports the incident editor empty, the value is set to Nothing and
            ' no incident is looked up or created.
            If StrHelper.IsNothingOrEmpty(_editIncidentNumber.EditValue) Then
                _editIncidentNumber.EditValue = Nothing
                Return
            End If

            Dim incident = _dbContext.Incidents.Find(_editIncidentNumber.EditValue)

            If incident Is Nothing Then
                Dim dialog = New IncidentDetailDialog()
                Dim args = New XtraDialogArgs(Nothing, Nothing, Nothing, Nothing, Nothing, 0, DefaultBoolean.Default, Nothing) With {.Buttons = {DialogResult.OK, DialogResult.Cancel}, .Content = dialog, .Caption = "New Incident"}
                Dim result = XtraDialog.Show(args)

                ' Only Cancel stops here; any other result goes on to create the incident.
                If result = DialogResult.Cancel Then
                    Return
                End If

                Dim newIncident = New Incident() With
                {
                    .IncidentNumber = incidentNumber,
                    .IncidentDate = CDate($"{dialog.Date.Text} {Now.ToString("HH:mm:ss tt")}"),
                    .Details = dialog.Details.Text,
                    .AddBy = modGlobal.OperatorName,
                    .AddDate = Now,
                    .ModifyBy = modGlobal.OperatorName,
                    .ModifyDate = Now
                }

                ' The add also puts the incident into Incidents.Local, which backs the incident
                ' lookup's binding list, so the new number appears there without reloading.
                _dbContext.Incidents.Add(newIncident)

                _dbContext.SaveChanges()
            End If
        End Sub

        Private Sub MeValidate()
            ' Layout updates are held back while error icons are cleared and set, then applied at
            ' once by EndUpdate.
            _lc.BeginUpdate()
            _ex.ClearErrors()
            ' The prefix before the first hyphen names the drug: ABC-12-3 gives ABC, which is
            ' compared with each drug type's NarcName ignoring case.
            Dim st = Split(_editTagNumber.Text, "-", Compare:=CompareMethod.Binary)
            Dim nm = st(0)
            Dim query As IQueryable(Of DrugType) = NarcIdController.GetDrugTypes(_dbContext)
            Dim result As DrugType = query.FirstOrDefault(Function(f) f.NarcName.ToUpper().Equals(nm.ToUpper()))

            If String.IsNullOrWhiteSpace(_editTagNumber.Text) Then
                _ex.SetError(_editTagNumber, "Tag number is required")
            ElseIf result Is Nothing Then
                _ex.SetError(_editTagNumber, "Tag number must contain drug name")
            End If

            ' The duplicate check covers new rows only; an existing row would always match its own
            ' tag number.
            If _isNew Then

                If NarcIdController.GetDrugs(_dbContext).Count(Function(f) f.TagNumber.ToUpper().Equals(Me._editTagNumber.Text.ToUpper)) > 0 Then
                    _ex.SetError(_editTagNumber, "Tag number already exists")
                End If
            End If

            ' A failed match sets the drug type to 0 instead of Nothing, so the editor's value is
            ' always set after each check.
            _editDrugType.EditValue = If(result Is Nothing, 0, result.ID)
            _lc.EndUpdate()
        End Sub

        Private Function GetContainers() As BindingList(Of ZenteBex.lvupdate.Models.ContextSQL.Container)
            ' Load fills the context's local cache from the query. The returned binding list
            ' tracks Local, which holds every tracked container, not only the ones from this
            ' query.
            NarcIdController.GetContainers(_dbContext).Load()

            Return _dbContext.Containers.Local.ToBindingList()
        End Function

        Private Function GetDrugTypes() As BindingList(Of DrugType)
            NarcIdController.GetDrugTypes(_dbContext).Load()

            Return _dbContext.DrugTypes.Local.ToBindingList()
        End Function

        Private Function GetIncidents() As BindingList(Of Incident)
            NarcIdController.GetIncidents(_dbContext).Load()

            Return _dbContext.Incidents.Local.ToBindingList()
        End Function

        ''' <summary>
        ''' All layout controls are disabled first, then only one group is enabled: the tag number
        ''' in step 1 of a new row, otherwise the _edit2 fields. The audit fields and the drug type
        ''' stay disabled in both cases.
        ''' </summary>
        Private Sub Tick()
            _lc.BeginUpdate()

            For Each ctl As Control In _lc.Controls
                ctl.Enabled = false
            Next

            If _isNew AndAlso Not _isStep2 Then
                For Each ctl As Control In _edit1
                    ctl.Enabled = True
                Next
            Else
                For Each ctl As Control In _edit2
                    ctl.Enabled = True
                Next
            End If

            _lc.EndUpdate()
        End Sub

        ''' <summary>
        ''' The three loads run one after another on the calling thread, all using the one context.
        ''' Each DataSource is assigned as soon as its load returns.
        ''' </summary>
        Public Sub LoadData()
            ' Each call loads into the same long-lived context, and entities it already tracks
            ' keep their in-memory values rather than being replaced from the database.
            _editContainer.Properties.DataSource = GetContainers()
            _editDrugType.Properties.DataSource = GetDrugTypes()
            _editIncidentNumber.Properties.DataSource = GetIncidents()
        End Sub

        Private ReadOnly _lc As LayoutControl
        Private _isNew As Boolean = False
        Private _isStep2 As Boolean = False
        Private ReadOnly _ex As DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider = New DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider()
        ''' <summary>
        ''' Field initializers run in declaration order, so these lists must stay declared after the
        ''' editor fields, or they would capture Nothing.
        ''' </summary>
        Private ReadOnly _edit1 As List(Of Control) = New List(Of Control)() From {_editTagNumber}
        Private ReadOnly _edit2 As List(Of Control) = New List(Of Control)() From {_editIncidentNumber, _editContainer, _editManuf, _editLot, _editExp, _editWaste}
    End Class

End Namespace
