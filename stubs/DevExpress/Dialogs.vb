' Stand-in for the DevExpress.XtraEditors message boxes, dialogs, error provider and tile items
' (DevExpress is not to be had). Boxes and dialogs show real Windows Forms windows.
Namespace DevExpress.XtraEditors
    Public Class XtraMessageShowingArgs
        Inherits EventArgs
        Public Sub New(form As Form)
            Me.Form = form
        End Sub
        Public ReadOnly Property Form As Form
        Public ReadOnly Property Buttons As New List(Of SimpleButton)
    End Class
    Public Delegate Sub XtraMessageShowingEventHandler(sender As Object, e As XtraMessageShowingArgs)

    Public Class XtraMessageBox
        Public Shared Property SmartTextWrap As Boolean
        Public Shared Property AllowHtmlText As Boolean
        Public Shared Property AllowCustomLookAndFeel As Boolean

        Private Shared Function Plain(text As String) As String
            If Not AllowHtmlText OrElse text Is Nothing Then Return text
            Return Regex.Replace(text.Replace("<br>", vbCrLf), "</?[a-zA-Z][^>]*>", "")
        End Function
        Public Shared Function Show(text As String) As DialogResult
            Return MessageBox.Show(Plain(text))
        End Function
        Public Shared Function Show(text As String, caption As String) As DialogResult
            Return MessageBox.Show(Plain(text), caption)
        End Function
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons) As DialogResult
            Return MessageBox.Show(Plain(text), caption, buttons)
        End Function
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(Plain(text), caption, buttons, icon)
        End Function
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton) As DialogResult
            Return MessageBox.Show(Plain(text), caption, buttons, icon, defaultButton)
        End Function
        Public Shared Function Show(owner As IWin32Window, text As String) As DialogResult
            Return MessageBox.Show(owner, Plain(text))
        End Function
        Public Shared Function Show(owner As IWin32Window, text As String, caption As String) As DialogResult
            Return MessageBox.Show(owner, Plain(text), caption)
        End Function
        Public Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons) As DialogResult
            Return MessageBox.Show(owner, Plain(text), caption, buttons)
        End Function
        Public Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(owner, Plain(text), caption, buttons, icon)
        End Function
    End Class

    Public Class XtraDialogArgs
        Public Sub New()
        End Sub
        Public Sub New(owner As IWin32Window, content As Control, caption As String, buttons As DialogResult(), icon As Icon, defaultButtonIndex As Integer,
                       Optional allowHtmlText As DefaultBoolean = DefaultBoolean.Default, Optional beep As Object = Nothing)
            Me.Owner = owner : Me.Content = content : Me.Caption = caption : Me.Buttons = buttons : Me.DefaultButtonIndex = defaultButtonIndex
        End Sub
        Public Property Owner As IWin32Window
        Public Property Content As Control
        Public Property Caption As String
        Public Property Buttons As DialogResult() = {DialogResult.OK, DialogResult.Cancel}
        Public Property DefaultButtonIndex As Integer
        Public Property Tag As Object
        Public Event Showing As XtraMessageShowingEventHandler
        Friend Sub RaiseShowing(e As XtraMessageShowingArgs)
            RaiseEvent Showing(Me, e)
        End Sub
    End Class

    ''' <summary>A window holding Content above one button for each of Buttons (named after its result).</summary>
    Public Class XtraDialog
        Public Shared Property AllowCustomLookAndFeel As Boolean
        Public Shared Property AllowHtmlText As Boolean

        Public Shared Function Show(args As XtraDialogArgs) As DialogResult
            Using f As New XtraForm With {.Text = If(args.Caption, ""), .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
                Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
                Dim e As New XtraMessageShowingArgs(f)
                Dim results = If(args.Buttons, New DialogResult() {DialogResult.OK})
                For i = results.Length - 1 To 0 Step -1
                    Dim b As New SimpleButton With {.Text = results(i).ToString(), .Name = results(i).ToString(), .DialogResult = results(i)}
                    bar.Controls.Add(b)
                    e.Buttons.Insert(0, b)
                    If i = args.DefaultButtonIndex Then f.AcceptButton = b
                    If results(i) = DialogResult.Cancel Then f.CancelButton = b
                Next
                If args.Content IsNot Nothing Then
                    f.ClientSize = New Size(Math.Max(args.Content.Width, 250), args.Content.Height + 40)
                    args.Content.Dock = DockStyle.Fill
                    f.Controls.Add(args.Content)
                End If
                f.Controls.Add(bar)
                args.RaiseShowing(e)
                Dim r = f.ShowDialog(args.Owner)
                f.Controls.Remove(args.Content)
                Return r
            End Using
        End Function
        Public Shared Function Show(content As Control, caption As String) As DialogResult
            Return Show(New XtraDialogArgs With {.Content = content, .Caption = caption})
        End Function
        Public Shared Function Show(content As Control, caption As String, buttons As MessageBoxButtons) As DialogResult
            Dim r = {DialogResult.OK}
            Select Case buttons
                Case MessageBoxButtons.OKCancel : r = {DialogResult.OK, DialogResult.Cancel}
                Case MessageBoxButtons.YesNo : r = {DialogResult.Yes, DialogResult.No}
                Case MessageBoxButtons.YesNoCancel : r = {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
            End Select
            Return Show(New XtraDialogArgs With {.Content = content, .Caption = caption, .Buttons = r})
        End Function
        Public Shared Function Show(owner As IWin32Window, content As Control, caption As String) As DialogResult
            Return Show(New XtraDialogArgs With {.Owner = owner, .Content = content, .Caption = caption})
        End Function
    End Class

    Public Class XtraInputBoxArgs
        Public Property Prompt As String = ""
        Public Property Caption As String = ""
        Public Property DefaultResponse As Object
        Public Property Editor As BaseEdit
        Public Property Owner As IWin32Window
    End Class

    ''' <summary>A prompt with one editor (a TextEdit unless one is given).</summary>
    Public Class XtraInputBox
        ''' <summary>What was typed, or "" on Cancel.</summary>
        Public Shared Function Show(prompt As String, Optional title As String = "", Optional defaultResponse As String = "") As String
            Return CStr(If(Show(New XtraInputBoxArgs With {.Prompt = prompt, .Caption = title, .DefaultResponse = defaultResponse}), ""))
        End Function
        ''' <summary>The editor's value, or Nothing on Cancel.</summary>
        Public Shared Function Show(args As XtraInputBoxArgs) As Object
            Dim panel As New Panel With {.Size = New Size(320, 60)}
            Dim lbl As New Label With {.Text = args.Prompt, .Dock = DockStyle.Top, .AutoSize = False, .Height = 30}
            Dim ed = If(args.Editor, New TextEdit())
            ed.Dock = DockStyle.Bottom
            ed.EditValue = args.DefaultResponse
            panel.Controls.Add(ed)
            panel.Controls.Add(lbl)
            Dim r = XtraDialog.Show(New XtraDialogArgs With {.Owner = args.Owner, .Content = panel, .Caption = args.Caption, .Buttons = {DialogResult.OK, DialogResult.Cancel}})
            panel.Controls.Remove(ed)
            Return If(r = DialogResult.OK, ed.EditValue, Nothing)
        End Function
    End Class

    Public Enum TileItemContentAlignment
        [Default]
        TopLeft
        TopCenter
        TopRight
        MiddleLeft
        MiddleCenter
        MiddleRight
        BottomLeft
        BottomCenter
        BottomRight
        Manual
    End Enum
    Public Enum TileItemBorderVisibility
        Auto
        Always
        Never
    End Enum
    Public Enum TileControlScrollMode
        [Default]
        None
        ScrollBar
    End Enum

    Public Class TileItemAppearances
        Public ReadOnly Property Normal As New AppearanceObject
        Public ReadOnly Property Hovered As New AppearanceObject
        Public ReadOnly Property Selected As New AppearanceObject
        Public ReadOnly Property Pressed As New AppearanceObject
    End Class

    Public Class TileItemElementImageOptions
        Public Property Image As Image
        Public Property ImageAlignment As TileItemContentAlignment
    End Class

    Public Class TileItemElement
        Public Property Text As String = ""
        Public Property TextAlignment As TileItemContentAlignment
        Public ReadOnly Property Appearance As New TileItemAppearances
        Public ReadOnly Property ImageOptions As New TileItemElementImageOptions
        Public Property Image As Image
            Get
                Return ImageOptions.Image
            End Get
            Set(value As Image)
                ImageOptions.Image = value
            End Set
        End Property
    End Class

    Public Class TileItemElementCollection
        Inherits NotifyingCollection(Of TileItemElement)
    End Class

    Public Class TileItemEventArgs
        Inherits EventArgs
        Public Sub New(item As Object)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As Object
    End Class
    Public Delegate Sub TileItemClickEventHandler(sender As Object, e As TileItemEventArgs)
End Namespace

Namespace DevExpress.XtraEditors.TileItemViewInfos
End Namespace

Namespace DevExpress.XtraEditors.Popup
End Namespace

Namespace DevExpress.XtraEditors.Container
End Namespace

Namespace DevExpress.XtraEditors.DXErrorProvider
    Public Enum ErrorType
        None
        [Default]
        Information
        Warning
        Critical
        User1
        User2
        User3
        User4
    End Enum

    Public Enum ConditionOperator
        None
        Equals
        NotEquals
        Between
        NotBetween
        Less
        Greater
        GreaterOrEqual
        LessOrEqual
        EndsWith
        Contains
        [Like]
        IsBlank
        IsNotBlank
        AnyOf
    End Enum
    Public Enum ValidationMode
        [Default]
        Manual
        Auto
    End Enum

    Public MustInherit Class ValidationRule
        Public Property ErrorText As String = ""
        Public Property ErrorType As ErrorType = ErrorType.Default
        Public MustOverride Function Validate(control As Control, value As Object) As Boolean
    End Class

    Public Class ConditionValidationRule
        Inherits ValidationRule
        Public Property ConditionOperator As ConditionOperator
        Public Property Value1 As Object
        Public Property Value2 As Object
        Public Property CaseSensitive As Boolean
        Public Overrides Function Validate(control As Control, value As Object) As Boolean
            Dim blank = value Is Nothing OrElse TypeOf value Is DBNull OrElse value.ToString() = ""
            Select Case ConditionOperator
                Case ConditionOperator.IsBlank : Return blank
                Case ConditionOperator.IsNotBlank : Return Not blank
                Case ConditionOperator.Equals : Return CriteriaOperator.Compare(value, Value1) = 0
                Case ConditionOperator.NotEquals : Return CriteriaOperator.Compare(value, Value1) <> 0
                Case ConditionOperator.Between : Return CriteriaOperator.Compare(value, Value1) >= 0 AndAlso CriteriaOperator.Compare(value, Value2) <= 0
                Case ConditionOperator.Greater : Return CriteriaOperator.Compare(value, Value1) > 0
                Case ConditionOperator.Less : Return CriteriaOperator.Compare(value, Value1) < 0
                Case Else : Return True
            End Select
        End Function
    End Class

    ''' <summary>Checks the editors' values against their rules (on leaving them when Auto).</summary>
    Public Class DXValidationProvider
        Inherits Component
        Private ReadOnly rules As New Dictionary(Of Control, ValidationRule)
        Private ReadOnly errors As New DXErrorProvider()
        Public Property ValidationMode As ValidationMode
        Public Sub SetValidationRule(control As Control, rule As ValidationRule)
            rules(control) = rule
            If rule IsNot Nothing Then AddHandler control.Validating, Sub(s, e) If ValidationMode = ValidationMode.Auto AndAlso Not Validate(control) Then e.Cancel = True
        End Sub
        Public Function Validate(control As Control) As Boolean
            Dim rule As ValidationRule = Nothing
            If Not rules.TryGetValue(control, rule) OrElse rule Is Nothing Then Return True
            Dim value = If(TypeOf control Is BaseEdit, DirectCast(control, BaseEdit).EditValue, CObj(control.Text))
            Dim ok = rule.Validate(control, value)
            errors.SetError(control, If(ok, "", rule.ErrorText), rule.ErrorType)
            Return ok
        End Function
        Public Function Validate() As Boolean
            Return rules.Keys.ToList().All(Function(c) Validate(c))
        End Function
    End Class

    ''' <summary>A Windows Forms ErrorProvider that also remembers each error's type.</summary>
    Public Class DXErrorProvider
        Inherits Component
        Private ReadOnly provider As New ErrorProvider()
        Private ReadOnly errors As New Dictionary(Of Control, ErrorType)
        Public Sub New()
        End Sub
        Public Sub New(container As ContainerControl)
            provider.ContainerControl = container
        End Sub
        Public Property ContainerControl As ContainerControl
            Get
                Return provider.ContainerControl
            End Get
            Set(value As ContainerControl)
                provider.ContainerControl = value
            End Set
        End Property
        Public Sub SetError(control As Control, text As String)
            SetError(control, text, ErrorType.Default)
        End Sub
        Public Sub SetError(control As Control, text As String, type As ErrorType)
            provider.SetError(control, text)
            If String.IsNullOrEmpty(text) OrElse type = ErrorType.None Then errors.Remove(control) Else errors(control) = type
        End Sub
        Public Sub SetIconAlignment(control As Control, alignment As ErrorIconAlignment)
            provider.SetIconAlignment(control, alignment)
        End Sub
        Public ReadOnly Property HasErrors As Boolean
            Get
                Return errors.Count > 0
            End Get
        End Property
        Public Function HasErrorsOfType(type As ErrorType) As Boolean
            Return errors.Values.Contains(type)
        End Function
        Public Function GetControlsWithError() As IList(Of Control)
            Return errors.Keys.ToList()
        End Function
        Public Function GetControlsWithError(type As ErrorType) As IList(Of Control)
            Return errors.Where(Function(kv) kv.Value = type).Select(Function(kv) kv.Key).ToList()
        End Function
        Public Sub ClearErrors()
            For Each c In errors.Keys.ToList()
                provider.SetError(c, "")
            Next
            errors.Clear()
        End Sub
    End Class
End Namespace
