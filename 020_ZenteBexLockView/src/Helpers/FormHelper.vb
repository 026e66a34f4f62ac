Imports System.Runtime.CompilerServices
Imports ZenteBex.LockView.View.Dialogs
Imports DevExpress.XtraCharts
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Popup
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraTreeList
Imports DevExpress.Utils

Namespace Helpers
Public Module FormHelper

#Region "Form IHelper"
    ''' <summary>
    ''' Gets the application's top-most form
    ''' </summary>
    ''' <returns>Form</returns>
    ''' <remarks></remarks>
    Function GetTopForm() As Form
        ' Application.OpenForms lists forms in the order they were opened, so this returns the
        ' most recently opened form that is still open, not the active or z-order top form. With
        ' no open forms, Last throws InvalidOperationException.
        Return Application.OpenForms.Cast(Of Form)().Last()
    End Function

    ''' <summary>
    ''' Tests InvokeRequired for a given control and if it does, invokes its calling thread to call the provided 
    ''' action.</summary>
    ''' <param name="form">The control to test and invoke if invoke is required.</param>
    ''' <param name="action">The action to execute against the control</param>
    ''' <remarks>This is perfect for any processes that have to update the UI (controls) but would only be called 
    ''' from background thread that always need a quick and dirty invoke without a callback function.</remarks>
    ''' <example>
    ''' <code>
    ''' ' Thread-safe update the main form title
    ''' frmMain.InvokeIfNeeded(sub() frmMain.Text = "NEW TITLE")
    ''' </code>
    ''' </example>
    <Extension()>
    Public Sub InvokeIfNeeded(form As Control, action As Action)
        ' A disposed control makes this a silent no-op. Control.Invoke is synchronous, so the
        ' calling thread blocks until the UI thread has run the action, and exceptions thrown by
        ' the action come back to the caller.
        If Not (form.IsDisposed) Then
            If form.InvokeRequired Then
                form.Invoke(action)
            Else
                action.Invoke()
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Finds all control child with given type
    ''' </summary>
    ''' <typeparam name="T">The generic control type</typeparam>
    ''' <param name="frm">The form object</param>
    ''' <returns>List(Of Control)</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function AllControlsByType(Of T)(ByRef frm As Form) As List(Of Control)

        Dim ctrls As New List(Of Control)
        ' Only the form's descendants are tested, not the form itself.
        For Each c As Control In frm.Controls
            FindControlRecursive(Of T)(ctrls, c)
        Next
        Return ctrls
    End Function

    ''' <summary>
    ''' Finds all control child with given type
    ''' </summary>
    ''' <typeparam name="T">The generic control type</typeparam>
    ''' <param name="ctrls">The ControlCollection object</param>
    ''' <returns>List(Of Control)</returns>
    ''' <remarks></remarks>
    Public Function AllControlsByType(Of T)(ByRef ctrls As ICollection) As List(Of Control)

        Dim c As New List(Of Control)
        ' Each element is cast to Control, so a collection holding anything else throws
        ' InvalidCastException.
        For Each ctrl As Control In ctrls
            FindControlRecursive(Of T)(c, ctrl)
        Next
        Return c
    End Function
    ''' <summary>
    ''' Inserts a FlowLayoutPanel with 2 columns containing the Buttons and Labels provided
    ''' </summary>
    ''' <param name="actions">List(Of ActionInfo)</param>
    ''' <returns>FlowLayoutPanel</returns>
    ''' <remarks></remarks>
    Public Function CreateActionButtonGroup(actions As List(Of ActionInfo)) As FlowLayoutPanel
        Dim flowPanel = New FlowLayoutPanel() With {
            .FlowDirection = FlowDirection.TopDown,
            .WrapContents = False,
            .AutoSize = False,
            .Dock = DockStyle.Top
        }
        For Each infoAction As ActionInfo In actions
            Dim tlayout As New TableLayoutPanel With {
                .ColumnCount = 2,
                .RowCount = 1,
                .AutoSize = True
            }

            ' ActionInfo.Button must be a Control, or this cast throws InvalidCastException.
            With CType(infoAction.Button, Control)
                .Margin = New Padding(0)
                ' The name is the button text without spaces, so "Open Lock" becomes "OpenLock".
                ' Two buttons with the same text get the same name.
                .Name = CType(infoAction.Button, Control).Text.Replace(" ", "")
                .Width = 100
            End With
            ' Each call adds another Click handler, so passing the same button again makes one
            ' click run its action twice.
            AddHandler CType(infoAction.Button, Control).Click, Sub(sender, e) infoAction.Action.Invoke()
            Dim lbl = PriralixLabelControl(infoAction.LabelText)
            ' The label grows sideways to fit its text so the button and label sit on one row.
            lbl.AutoSizeMode = LabelAutoSizeMode.Horizontal
            tlayout.Controls.Add(CType(infoAction.Button, Control), 0, 0)
            tlayout.Controls.Add(lbl, 1, 0)
            flowPanel.Controls.Add(tlayout)
        Next
        ' The panel does not auto-size, so its height is fixed to the sum of the rows. Example:
        ' three rows 29 high with margins 3 and 3 give 3 × 35 = 105. Width 0 in both sizes leaves
        ' the width unconstrained.
        Dim total = flowPanel.Controls.Cast(Of Control)().Sum(Function(c) c.Height + c.Margin.Top + c.Margin.Bottom)
        flowPanel.MinimumSize = New Size(0, total)
        flowPanel.MaximumSize = New Size(0, total)
        Return flowPanel
    End Function

    Public Sub DrawBorder(ctrl As Control, e As PaintEventArgs, Optional kc As KnownColor = KnownColor.Green, Optional w As Integer = 2, Optional s As ButtonBorderStyle = ButtonBorderStyle.Solid)
        Dim c = Color.FromKnownColor(kc)
        ' All four sides share one color, width and style. Call this from a Paint handler, since
        ' it draws on e.Graphics over the client area.
        ControlPaint.DrawBorder(e.Graphics, ctrl.ClientRectangle, c, w, s, c, w, s, c, w, s, c, w, s)
    End Sub

    ''' <summary>
    '''     Recursive method to find child with given type
    ''' </summary>
    ''' <typeparam name="T">The generic control type</typeparam>
    ''' <param name="list">List(Of Control)</param>
    ''' <param name="ctrl">The Control object</param>
    ''' <returns>List(Of Control)</returns>
    ''' <remarks></remarks>
    Public Function FindControlRecursive(Of T)(list As List(Of Control), ctrl As Control) As List(Of Control)
        ' A Nothing control leaves the list unchanged.
        If ctrl Is Nothing Then
            Return list
        End If
        ' The search is depth-first with a parent before its children. Children of a match are
        ' still searched, so nested matches are all returned. The list passed in is filled and
        ' returned.
        If TypeOf ctrl Is T Then
            list.Add(ctrl)
        End If
        For Each child As Control In ctrl.Controls
            FindControlRecursive(Of T)(list, child)
        Next
        Return list
    End Function

    ''' <summary>
    ''' Gets the index of the first ComboBox item whose FilterItem value is neither a FilterItem nor a ColumnFilterInfo
    ''' (the item count if there is none)
    ''' </summary>
    ''' <param name="e">FilterPopupListBoxEventArgs</param>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Function GetFirstIndexColumnFilterInfo(ByVal e As DevExpress.XtraGrid.Views.Grid.FilterPopupListBoxEventArgs) As Int32
        Dim x As Integer
        ' When no item matches, the loop ends with x equal to Items.Count, and an empty list gives
        ' 0. Items that are not FilterItem are passed over. Example: values [FilterItem,
        ' ColumnFilterInfo, "A"] return 2.
        For x = 0 To e.ComboBox.Items.Count - 1
            Dim a As Object = e.ComboBox.Items(x)
            If TypeOf (a) Is FilterItem Then
                Dim b As Object = CType(a, FilterItem).Value

                If Not (TypeOf (b) Is FilterItem OrElse TypeOf (b) Is ColumnFilterInfo) Then
                    Exit For
                End If
            End If
        Next
        Return x
    End Function

    ''' <summary>
    ''' XtraInputBox wrapper with title = EXE name + " - Input"
    ''' </summary>
    ''' <param name="question">String</param>
    ''' <param name="[default]">String</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function ModalInput(question As String, Optional [default] As String = "") As String
        ' The title is the name from EnvHelper.GetExecutingAssembly() followed by " - Input".
        Dim title = String.Format("{0} - Input", EnvHelper.GetExecutingAssembly().GetName().Name)
        Return XtraInputBox.Show(question, title, [default])
    End Function
    ''' <summary>
    ''' XtraMsgBox wrapper with the given title
    ''' </summary>
    ''' <param name="txt">String</param>
    ''' <param name="title">String</param>
    ''' <returns>DialogResult</returns>
    ''' <remarks></remarks>
    Public Function ModalMsg(txt As String, Optional title As String = Nothing) As DialogResult
        ' SmartTextWrap and AllowHtmlText are shared XtraMessageBox settings, so they stay in
        ' effect for every later message box in the application. With HTML allowed, tag-like text
        ' in txt is treated as markup.
        XtraMessageBox.SmartTextWrap = True
        XtraMessageBox.AllowHtmlText = True
        Return XtraMessageBox.Show(txt, title)
    End Function

    ''' <summary>
    ''' XtraMsgBox wrapper with title = EXE name + " - Error"
    ''' </summary>
    ''' <param name="txt">String</param>
    ''' <returns>DialogResult</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ModalMsgError(txt As String) As DialogResult
        XtraMessageBox.SmartTextWrap = True
        XtraMessageBox.AllowHtmlText = True
        Const icon As MessageBoxIcon = MessageBoxIcon.Error
        Dim title = String.Format("{0} - Error", EnvHelper.GetExecutingAssembly().GetName().Name)
        Return XtraMessageBox.Show(txt, title, MessageBoxButtons.OK, icon)
    End Function

    <Extension()>
    Public Function ModalMsgError(ex As Exception) As DialogResult
        ' The exception is logged first. The dialog shows only ex.Message.
        LogThisIDE(ex)
        Return ModalMsgError(ex.Message)
    End Function

    ''' <summary>
    ''' XtraMsgBox wrapper with title = EXE name + " - Info"
    ''' </summary>
    ''' <param name="txt">String</param>
    ''' <returns>DialogResult</returns>
    ''' <remarks></remarks>
    Public Function ModalMsgInfo(txt As String) As DialogResult
        XtraMessageBox.SmartTextWrap = True
        XtraMessageBox.AllowHtmlText = True
        Const icon As MessageBoxIcon = MessageBoxIcon.Information
        Dim title = String.Format("{0} - Info", EnvHelper.GetExecutingAssembly().GetName().Name)
        Return XtraMessageBox.Show(txt, title, MessageBoxButtons.OK, icon)
    End Function

    Public Function ModalMsgInfoWithCopy(txt As String) As DialogResult
        Dim control As New InfoDialog(txt)
        Dim args = New XtraDialogArgs With {
                .Buttons = New DialogResult() {DialogResult.OK},
                .Content = control,
                .Caption = String.Format("{0} - Info", EnvHelper.GetExecutingAssembly().GetName().Name)
            }
        ' InfoDialog's Showing method runs when the dialog is about to appear.
        AddHandler args.Showing, AddressOf control.Showing
        ' These are shared XtraDialog settings and stay in effect for later XtraDialog calls, not
        ' only this one.
        XtraDialog.AllowCustomLookAndFeel = False
        XtraDialog.AllowHtmlText = True
        Return XtraDialog.Show(args)
    End Function

    ''' <summary>
    ''' XtraMsgBox wrapper with title = EXE name + " - Question"
    ''' </summary>
    ''' <param name="txt">String</param>
    ''' <returns>DialogResult</returns>
    ''' <remarks></remarks>
    Public Function ModalYesNo(txt As String) As DialogResult
        XtraMessageBox.SmartTextWrap = True
        XtraMessageBox.AllowHtmlText = True
        Const icon As MessageBoxIcon = MessageBoxIcon.Question
        Dim title = String.Format("{0} - Question", EnvHelper.GetExecutingAssembly().GetName().Name)
        Return XtraMessageBox.Show(txt, title, MessageBoxButtons.YesNo, icon)
    End Function

    ''' <summary>
    ''' XtraMsgBox wrapper with title = EXE name + " - Question"
    ''' </summary>
    ''' <param name="txt">String</param>
    ''' <returns>DialogResult</returns>
    ''' <remarks></remarks>
    Public Function ModalYesNoCancel(txt As String) As DialogResult
        XtraMessageBox.SmartTextWrap = True
        XtraMessageBox.AllowHtmlText = True
        Const icon As MessageBoxIcon = MessageBoxIcon.Question
        Dim title = String.Format("{0} - Question", EnvHelper.GetExecutingAssembly().GetName().Name)
        Return XtraMessageBox.Show(txt, title, MessageBoxButtons.YesNoCancel, icon)
    End Function

    ''' <summary>
    ''' Registers a handler to a List(Of Control) CheckStateChange, SelectedIndexChanged or TextChanged events (depends on ctrl type).
    ''' Used to subscribe to the OnFormChange event
    ''' </summary>
    ''' <param name="controls">List(Of Control)</param>
    ''' <param name="handler">ByRef EventHandler</param>
    <Extension()>
    Public Sub OnChangeRegister(controls As List(Of Control), ByRef handler As EventHandler)
        For Each ctrl As Control In controls
            ' Select Case True takes the first matching case, so the order matters. ComboBoxEdit
            ' derives from TextEdit, so testing TextEdit first would wire TextChanged instead of
            ' SelectedIndexChanged. Editors not listed here (CheckEdit, RadioGroup) and
            ' non-editors are skipped silently. Every other TextEdit descendant, such as
            ' ButtonEdit, DateEdit, SpinEdit, MemoEdit or LookUpEdit, ends in the TextEdit case.
            Select Case True
                Case TypeOf ctrl Is CheckEdit
                    AddHandler TryCast(ctrl, CheckEdit).CheckStateChanged, handler
                Case TypeOf ctrl Is ComboBoxEdit
                    AddHandler TryCast(ctrl, ComboBoxEdit).SelectedIndexChanged, handler
                Case TypeOf ctrl Is RadioGroup
                    AddHandler TryCast(ctrl, RadioGroup).SelectedIndexChanged, handler
                Case TypeOf ctrl Is TextEdit
                    AddHandler TryCast(ctrl, TextEdit).TextChanged, handler
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Unregisters a handler to a List(Of Control) CheckStateChange, SelectedIndexChanged or TextChanged events (depends on ctrl type)
    ''' Can be used to unsubscribe any OnFormChange handlers
    ''' </summary>
    ''' <param name="controls">List(Of Control)</param>
    ''' <param name="handler">ByRef EventHandler</param>
    <Extension()>
    Public Sub OnChangeUnregister(controls As List(Of Control), ByRef handler As EventHandler)
        For Each ctrl As Control In controls
            ' Keep these cases in the same order as OnChangeRegister so each control drops the
            ' same event it was subscribed to. Each call removes one subscription, so a handler
            ' registered twice needs two calls.
            Select Case True
                Case TypeOf ctrl Is CheckEdit
                    RemoveHandler TryCast(ctrl, CheckEdit).CheckStateChanged, handler
                Case TypeOf ctrl Is ComboBoxEdit
                    RemoveHandler TryCast(ctrl, ComboBoxEdit).SelectedIndexChanged, handler
                Case TypeOf ctrl Is RadioGroup
                    RemoveHandler TryCast(ctrl, RadioGroup).SelectedIndexChanged, handler
                Case TypeOf ctrl Is TextEdit
                    RemoveHandler TryCast(ctrl, TextEdit).TextChanged, handler
            End Select
        Next
    End Sub

    ''' <summary>
    '''     Makes a Button control
    ''' </summary>
    ''' <returns>DevExpress.XtraEditors.BaseButton</returns>
    ''' <remarks></remarks>
    Public Function PriralixButton(label As String) As BaseButton
        ' DialogResult None keeps a click from closing a modal form that hosts the button.
        Return New BaseButton With {.DialogResult = DialogResult.None, .Text = label}
    End Function

    ''' <summary>
    '''     Makes a Button control
    ''' </summary>
    ''' <returns>DevExpress.XtraEditors.BaseButton</returns>
    ''' <remarks></remarks>
    Public Function PriralixButton(label As String, ByRef handler As EventHandler) As BaseButton
        Dim btn As BaseButton = PriralixButton(label)
        AddHandler btn.Click, handler
        Return btn
    End Function

    ''' <summary>
    '''     Makes a ButtonEdit
    ''' </summary>
    ''' <returns>ButtonEdit</returns>
    ''' <remarks></remarks>
    Public Function PriralixButtonEdit() As ButtonEdit
        Dim myButtonEdit As New ButtonEdit
        ' A new ButtonEdit carries one default button at index 0, which is turned into a Glyph
        ' button here.
        myButtonEdit.Properties.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph
        Return myButtonEdit
    End Function

    ''' <summary>
    '''     Makes a ButtonEdit
    ''' </summary>
    ''' <returns>ButtonEdit</returns>
    ''' <remarks></remarks>
    Public Function PriralixButtonEditControl(Optional ByVal [ReadOnly] As Boolean = False) As ButtonEdit
        Dim myButtonEdit As New ButtonEdit
        myButtonEdit.ReadOnly = [ReadOnly]
        Return myButtonEdit
    End Function

    ''' <summary>
    '''     Makes a ButtonEdit with a "clear button" in it, called an X
    ''' </summary>
    ''' <returns>ButtonEdit</returns>
    ''' <remarks></remarks>
    Public Function PriralixButtonEditWithClearControl(Optional ByVal [ReadOnly] As Boolean = False) As ButtonEdit
        Dim myButtonEdit = PriralixButtonEditControl([ReadOnly])
        ' The Delete button is added after the default button, at index 1. No click handler is
        ' attached here.
        myButtonEdit.Properties.Buttons.Add(New EditorButton(ButtonPredefines.Delete))
        Return myButtonEdit
    End Function

    ''' <summary>
    '''     Makes a Chart custom control
    ''' </summary>
    ''' <returns>ChartControl</returns>
    ''' <remarks></remarks>
    Public Function PriralixChartControl() As ChartControl
        Dim myChart As New ChartControl()
        Return myChart
    End Function

    ''' <summary>
    '''     Makes a CheckBox control
    ''' </summary>
    ''' <returns>CheckEdit</returns>
    ''' <remarks></remarks>
    Public Function PriralixCheckboxControl(label As String, Optional [default] As Boolean = False) As CheckEdit
        Dim myCheck = New CheckEdit With {
            .Checked = [default]
        }
        myCheck.Properties.Caption = label
        Return myCheck
    End Function

    ''' <summary>
    '''     Makes a CheckedListBoxControl
    ''' </summary>
    ''' <returns>Control</returns>
    ''' <remarks></remarks>
    Public Function PriralixCheckedListBoxControl(Optional ds As Object = Nothing) As CheckedListBoxControl
        Dim myCheckedListBoxControl As New CheckedListBoxControl
        ' DataSource is left untouched when no source is given.
        If ds IsNot Nothing Then
            myCheckedListBoxControl.DataSource = ds
        End If
        Return myCheckedListBoxControl
    End Function

    ''' <summary>
    '''     Makes a Combo control
    ''' </summary>
    ''' <returns>ComboBoxEdit</returns>
    ''' <remarks></remarks>
    Public Function PriralixComboControl(items As IList) As ComboBoxEdit
        Dim myCombo As New ComboBoxEdit
        myCombo.Properties.Items.AddRange(items)
        ' The first item is preselected when there is one, so a non-empty combo never starts
        ' blank. Nothing for items throws.
        If items.Count > 0 Then
            myCombo.SelectedItem = items(0)
        End If
        Return myCombo
    End Function

    ''' <summary>
    '''     Makes a Data control
    ''' </summary>
    ''' <returns>GridControl</returns>
    ''' <remarks></remarks>
    Public Function PriralixDataControl(ds As Object, Optional [ReadOnly] As Boolean = False) As GridControl
        Dim myData As New GridControl With {
            .Dock = DockStyle.Fill,
            .DataSource = ds
        }
        ' The grid gets its own new GridView as MainView before the cast below, which depends on
        ' it being a GridView.
        myData.MainView = New GridView(myData)
        Dim myView = DirectCast(myData.MainView, GridView)
        If [ReadOnly] Then
            PriralixDataMakeReadOnly(myView)
        End If
        Return myData
    End Function

    ''' <summary>
    '''     Makes a Data control for editing
    ''' </summary>
    ''' <returns>GridControl</returns>
    ''' <remarks></remarks>
    Public Function PriralixDataEditControl(ds As Object) As GridControl
        Dim myData As New GridControl With {
            .Dock = DockStyle.Fill,
            .DataSource = ds
        }
        myData.MainView = New GridView(myData)
        Dim myView = DirectCast(myData.MainView, GridView)
        myData.UseEmbeddedNavigator = True
        myView.OptionsBehavior.AllowAddRows = DefaultBoolean.True
        myView.OptionsBehavior.AllowDeleteRows = DefaultBoolean.True
        myView.OptionsBehavior.Editable = True
        ' In EditForm mode rows are edited in a separate form. The next setting saves pending
        ' changes, without asking, when the focused row moves.
        myView.OptionsBehavior.EditingMode = DevExpress.XtraGrid.Views.Grid.GridEditingMode.EditForm
        myView.OptionsEditForm.ActionOnModifiedRowChange = DevExpress.XtraGrid.Views.Grid.EditFormModifiedAction.Save
        myView.OptionsSelection.MultiSelect = True
        myView.OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.Top
        myView.OptionsView.ShowGroupPanel = False
        Return myData
    End Function

    ''' <summary>
    '''     Makes a Data control's view RO
    ''' </summary>
    ''' <param name="view">GridView</param>
    ''' <param name="showGroup">Boolean</param>
    ''' <remarks></remarks>
    Public Sub PriralixDataMakeReadOnly(view As GridView, Optional showGroup As Boolean = True)
        view.OptionsBehavior.Editable = False
        view.OptionsBehavior.AllowAddRows = DefaultBoolean.False
        view.OptionsBehavior.AllowDeleteRows = DefaultBoolean.False
        view.OptionsSelection.MultiSelect = False
        view.OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.None
        ' Group panel visibility follows showGroup, which defaults to True. PriralixDataEditControl
        ' always hides it.
        view.OptionsView.ShowGroupPanel = showGroup
    End Sub

    ''' <summary>
    '''     Makes a DateTime control
    ''' </summary>
    ''' <returns>DateEdit</returns>
    ''' <remarks></remarks>
    Public Function PriralixDateControl(Optional editMask As String = "d") As DateEdit
        ' EditValue starts at the current date and time. Mask "d" shows only the current culture's
        ' short date, but the time of day stays in the value until edited.
        Dim myTextDate = New DateEdit With {
            .EditValue = Now,
            .Text = Now
        }
        With myTextDate
            .Properties.Mask.MaskType = Mask.MaskType.DateTime
            ' With editMask Nothing, DateEdit keeps its own mask.
            If editMask IsNot Nothing Then
                .Properties.Mask.EditMask = editMask
            End If
            ' The unfocused text uses the same format as the edit mask.
            .Properties.Mask.UseMaskAsDisplayFormat = True
        End With
        Return myTextDate
    End Function

    ''' <summary>
    '''     MTSDialog wrapper for SaveFileDialog
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function PriralixDialogSave(fileName As String, Optional initDir As String = "C:\", Optional filter As String = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*", Optional defaultExt As String = "") As String
        Dim mySD = New SaveFileDialog With {
            .InitialDirectory = initDir,
            .FileName = fileName,
            .Filter = filter,
            .DefaultExt = defaultExt
        }
        ' Nothing means the user cancelled. An empty defaultExt adds no extension to typed names.
        If mySD.ShowDialog() = DialogResult.OK Then
            Return mySD.FileName
        End If
        Return Nothing
    End Function

    ''' <summary>
    '''     Makes a Label control
    ''' </summary>
    ''' <returns>LabelControl</returns>
    ''' <remarks></remarks>
    Public Function PriralixLabelAboutControl(text As String, Optional align As HorzAlignment = HorzAlignment.Center) As LabelControl
        Dim myLabel = New LabelControl With {
            .AllowHtmlString = True,
            .AutoSizeMode = LabelAutoSizeMode.Vertical,
            .AutoSizeInLayoutControl = True,
            .Text = text
        }
        myLabel.Appearance.TextOptions.HAlignment = align
        myLabel.Appearance.Options.UseTextOptions = True
        Return myLabel
    End Function

    ''' <summary>
    '''     Makes a Label control
    ''' </summary>
    ''' <returns>LabelControl</returns>
    ''' <remarks></remarks>
    Public Function PriralixLabelControl(text As String) As LabelControl
        Dim myLabel = New LabelControl With {
            .AllowHtmlString = True,
            .AutoSizeMode = LabelAutoSizeMode.Vertical,
            .Text = text
        }
        ' With vertical auto-size and NoWrap, the text stays on one line and the width does not
        ' grow to fit it.
        myLabel.Appearance.TextOptions.WordWrap = WordWrap.NoWrap
        myLabel.Appearance.Options.UseTextOptions = True
        Return myLabel
    End Function

    ''' <summary>
    '''     Makes a Link control
    ''' </summary>
    ''' <returns>HyperLinkEdit</returns>
    ''' <remarks></remarks>
    Public Function PriralixLinkControl(text As String, Optional tag As String = "") As HyperLinkEdit
        Dim myHyperLink = New HyperLinkEdit With {
            .Text = text,
            .Tag = tag
        }
        ' A transparent, borderless editor reads as a plain link. Tag holds an optional string for
        ' the caller.
        myHyperLink.Properties.Appearance.BackColor = Color.Transparent
        myHyperLink.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Return myHyperLink
    End Function

    ''' <summary>
    '''     Makes a ListBox control
    ''' </summary>
    ''' <returns>ListBoxControl</returns>
    ''' <remarks></remarks>
    Public Function PriralixListBoxControl(Optional ByRef collection() As ListBoxItem = Nothing) As ListBoxControl
        Dim myListBoxControl = New ListBoxControl With {
            .Dock = DockStyle.Fill
        }
        ' Nothing leaves the list empty.
        If collection IsNot Nothing Then
            myListBoxControl.Items.AddRange(collection)
        End If
        Return myListBoxControl
    End Function

    ''' <summary>
    '''     Makes a ComboBox control, the trick and easy select text property
    ''' </summary>
    ''' <returns>LookUpEdit</returns>
    ''' <remarks></remarks>
    Public Function PriralixLookUpControl(Optional ds As Object = Nothing, Optional allowNull As DefaultBoolean = DefaultBoolean.Default) As LookUpEdit
        Dim myCombo As New LookUpEdit
        myCombo.Properties.DataSource = ds
        ' This text shows while EditValue is null.
        myCombo.Properties.NullText = "Select one ..."
        myCombo.Properties.AllowNullInput = allowNull
        Return myCombo
    End Function

    ''' <summary>
    '''     Makes a Memo customs control
    ''' </summary>
    ''' <returns>MemoEdit</returns>
    ''' <remarks></remarks>
    Public Function PriralixMemoControl(Optional maxSize As Size? = Nothing, Optional [ReadOnly] As Boolean = False) As MemoEdit
        Dim myMemo As New MemoEdit() With {
            .ReadOnly = [ReadOnly]
        }
        ' MaximumSize is changed only when a size is given.
        If maxSize.HasValue Then
            myMemo.MaximumSize = maxSize.Value
        End If
        Return myMemo
    End Function

    ''' <summary>
    '''     Make a Number custom control
    ''' </summary>
    ''' <returns>SpinEdit</returns>
    ''' <remarks></remarks>
    Public Function PriralixNumberEdit() As SpinEdit
        Dim myNumberEdit As New SpinEdit
        ' Format "f0" shows and accepts whole numbers with no decimal places.
        myNumberEdit.Properties.Mask.EditMask = "f0"
        myNumberEdit.Properties.Appearance.TextOptions.HAlignment = HorzAlignment.Near
        myNumberEdit.CausesValidation = True
        Return myNumberEdit
    End Function

    ''' <summary>
    ''' ProgressBar
    ''' </summary>
    ''' <param name="pos"></param>
    ''' <param name="max"></param>
    ''' <param name="min"></param>
    ''' <returns>ProgressBar</returns>
    ''' <remarks></remarks>
    Public Function PriralixProgressBar(Optional pos As Integer = 0, Optional max As Integer = 100, Optional min As Integer = 0) As ProgressBarControl
        Dim myProgressBar As New ProgressBarControl With {
            .Position = pos,
            .ShowProgressInTaskBar = True
        }
        ' PercentView shows the position as a percentage of the Minimum to Maximum range.
        ' ShowProgressInTaskBar mirrors it on the taskbar button.
        myProgressBar.Properties.PercentView = True
        myProgressBar.Properties.Minimum = min
        myProgressBar.Properties.Maximum = max
        Return myProgressBar
    End Function

    ''' <summary>
    ''' ProgressBar
    ''' </summary>
    ''' <param name="max">Integer</param>
    ''' <param name="min">Integer</param>
    ''' <returns>ProgressBarControl</returns>
    ''' <remarks></remarks>
    Public Function PriralixProgressBar(Optional max As Integer = 100, Optional min As Integer = 0) As ProgressBarControl
        Dim myProgressBar As New ProgressBarControl With {
            .ShowProgressInTaskBar = True
        }
        myProgressBar.Properties.PercentView = True
        ' With Step 0, PerformStep does not move the bar, so progress must be set through
        ' Position.
        myProgressBar.Properties.Step = 0
        myProgressBar.Properties.Minimum = min
        myProgressBar.Properties.Maximum = max
        Return myProgressBar
    End Function

    ''' <summary>
    '''     Makes a RadioGroup control
    ''' </summary>
    ''' <returns>RadioGroup</returns>
    ''' <remarks></remarks>
    Public Function PriralixRadioGroupControl(items As RadioGroupItem()) As RadioGroup
        Dim myRadio As New RadioGroup With {
            .AutoSizeInLayoutControl = True,
            .BackColor = Color.Transparent,
            .BorderStyle = BorderStyles.NoBorder
        }
        ' Items are laid out in two columns.
        myRadio.Properties.Columns = 2
        myRadio.Properties.Items.AddRange(items)
        ' The first item's value is preselected when there is one. An empty array leaves EditValue
        ' unset, and Nothing throws.
        If items.Count > 0 Then
            myRadio.EditValue = items.First().Value
        End If
        Return myRadio
    End Function

    ''' <summary>
    ''' Makes an Rich Text Editor object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PriralixRichTextEditor() As RichEditControl
        Dim myRTE As New RichEditControl
        With myRTE
            ' This relies on the horizontal and vertical rulers being children 2 and 3 of a new
            ' RichEditControl. If that order differs, TryCast returns Nothing and setting Enabled
            ' throws NullReferenceException.
            TryCast(.Controls(2), Ruler.HorizontalRulerControl).Enabled = False
            TryCast(.Controls(3), Ruler.VerticalRulerControl).Enabled = False
        End With
        Return myRTE
    End Function

    ''' <summary>
    '''     Makes a Text custom control
    ''' </summary>
    ''' <returns>TextEdit</returns>
    ''' <remarks></remarks>
    Public Function PriralixTextControl(Optional [default] As String = "", Optional [ReadOnly] As Boolean = False) As TextEdit
        Dim myTextEdit As New TextEdit() With {
            .Text = [default],
            .ReadOnly = [ReadOnly]
        }
        Return myTextEdit
    End Function

    ''' <summary>
    ''' Make a Text customs control
    ''' </summary>
    ''' <param name="[default]">String</param>
    ''' <param name="[ReadOnly]">Boolean</param>
    ''' <returns>TextEdit</returns>
    ''' <remarks></remarks>
    Public Function PriralixTextControlPassword(Optional [default] As String = "", Optional [ReadOnly] As Boolean = False) As TextEdit
        Dim myTextEdit As New TextEdit() With {
            .Text = [default],
            .ReadOnly = [ReadOnly]
        }
        ' PasswordChar only masks what is displayed; Text still holds the typed characters.
        myTextEdit.Properties.PasswordChar = "*"c
        Return myTextEdit
    End Function

    ''' <summary>
    ''' Makes a SuperToolTip object
    ''' </summary>
    ''' <param name="txt">String ToolTip text</param>
    ''' <param name="[title]">String Boldface title</param>
    ''' <returns>SuperToolTip</returns>
    ''' <remarks></remarks>
    Public Function PriralixToolTip(txt As String, Optional title As String = "") As SuperToolTip
        Dim ttip As New SuperToolTip()
        Dim superTooltipSetupArgs = New SuperToolTipSetupArgs()
        ' The title is set only when IsNothingOrEmpty(title) is False; otherwise the tip shows its
        ' contents alone.
        If Not IsNothingOrEmpty(title) Then
            superTooltipSetupArgs.Title.Text = title
        End If
        superTooltipSetupArgs.Contents.Text = txt
        ttip.Setup(superTooltipSetupArgs)
        Return ttip
    End Function

    ''' <summary>
    ''' Makes a DevExpress TreeList object
    ''' </summary>
    ''' <returns>TreeList</returns>
    ''' <remarks></remarks>
    Public Function PriralixTreeListControl() As TreeList
        Dim myTreeList As New TreeList()
        Return myTreeList
    End Function
End Module
End Namespace
