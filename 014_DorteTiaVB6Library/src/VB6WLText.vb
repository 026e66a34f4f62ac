Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Drawing
Imports DorteTia.VB6Library.Events

'PROGID:="MSWLess.WLText"

''' <summary>
''' Text box control. This is a partial implementation that simulates VB6's MSWLess text box.
''' </summary>
<VB6Object("MSWLess.WLText", DefaultMember:="Text", IgnoreMembers:="", TranslateProperties:="Locked=ReadOnly,PasswordChar=PasswordChar_,MultiLine=Multiline")>
<ToolboxItem(False)>
<DefaultEvent("Change")>
Public Class VB6WLText
    Inherits Windows.Forms.TextBox
    Implements IVB6Control, IVB6BoundControl, IVB6DragDropSource, IClassicDragDrop

#Region "Common control properties"
    ''' <summary>
    ''' Gets or sets the name of the object.
    ''' </summary>
    Public Shadows Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property
    ''' <summary>
    ''' Gets a value indicating whether the control is part of a control array.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            ' The index is looked up on every read rather than stored on the control.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets the parent container of the object.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Container As Object Implements IVB6Control.Container
        Get
            ' The container is resolved on every read; assigning a new one moves the control
            ' through ChangeContainer.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property
    ''' <summary>
    ''' Gets a reference to the control's parent form or container.
    ''' </summary>
    ''' <returns>A reference to the control's parent form or container.</returns>
    ''' <remarks>
    ''' This property is read-only at design time and run time.
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property
    ''' <summary>
    ''' Gets a reference to the underlying .Net control.
    ''' </summary>
    ''' <remarks>
    ''' Returns a reference to the underlying .Net TextBox object.
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject() As System.Windows.Forms.TextBox
        Get
            ' This returns the control itself, since it is the TextBox.
            Return Me
        End Get
    End Property
#End Region

#Region "Common properties"
    ''' <summary>
    ''' Gets or sets the alignment of the text in the control.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Alignment As MSWLess.AlignmentTextConstants
        Get
            Select Case TextAlign
                Case HorizontalAlignment.Left
                    Return MSWLess.AlignmentTextConstants.wlLeftJustify
                Case HorizontalAlignment.Right
                    Return MSWLess.AlignmentTextConstants.wlRightJustify
                Case HorizontalAlignment.Center
                    Return MSWLess.AlignmentTextConstants.wlCenter
            End Select
            Return MSWLess.AlignmentTextConstants.wlLeftJustify
        End Get
        Set(value As MSWLess.AlignmentTextConstants)
            ' The comparison uses the getter, which reports any unrecognized TextAlign as left
            ' justify.
            If value <> Me.Alignment Then
                Select Case value
                    Case MSWLess.AlignmentTextConstants.wlLeftJustify
                        TextAlign = HorizontalAlignment.Left
                    Case MSWLess.AlignmentTextConstants.wlRightJustify
                        TextAlign = HorizontalAlignment.Right
                    Case MSWLess.AlignmentTextConstants.wlCenter
                        TextAlign = HorizontalAlignment.Center
                    Case Else
                        VB6Errors.InvalidPropertyValue(Nothing)
                End Select
                ' Change is raised here even though the text did not change. It is raised only
                ' when the alignment differs from the current one.
                VB6EventDispatcher.Raise(Me, NameOf(Change))
            End If
        End Set
    End Property

    Private m_Appearance As MSWLess.AppearanceConstants = MSWLess.AppearanceConstants.wl3D

    ''' <summary>
    ''' Gets or sets a value that determines whether a control is painted at run time with 3D effects.
    ''' </summary>
    <Localizable(True), DefaultValue(GetType(MSWLess.AppearanceConstants), "1"), Category("Appearance")>
    Public Property Appearance() As MSWLess.AppearanceConstants
        Get
            Return m_Appearance
        End Get
        Set(value As MSWLess.AppearanceConstants)
            ' Only wl3D and wlFlat are accepted. A changed value re-derives the base border.
            If (value <> MSWLess.AppearanceConstants.wl3D AndAlso value <> MSWLess.AppearanceConstants.wlFlat) Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If (Me.m_Appearance <> value) Then
                Me.m_Appearance = value
                SetBorderStyle()
            End If
        End Set
    End Property

    Private m_BorderStyle As MSWLess.BorderStyleConstants = MSWLess.BorderStyleConstants.wlFixedSingle

    ''' <summary>
    ''' Gets or sets a value that indicates whether or not an object has a border.
    ''' </summary>
    <DefaultValue(GetType(MSWLess.BorderStyleConstants), "1"), Localizable(True), Category("Appearance")>
    Public Shadows Property BorderStyle() As MSWLess.BorderStyleConstants
        Get
            Return Me.m_BorderStyle
        End Get
        Set(ByVal value As MSWLess.BorderStyleConstants)
            ' Only wlFixedSingle and wlNone are accepted. A changed value re-derives the base
            ' border.
            If ((Not value = MSWLess.BorderStyleConstants.wlFixedSingle) AndAlso (Not value = MSWLess.BorderStyleConstants.wlNone)) Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If (Me.m_BorderStyle <> value) Then
                Me.m_BorderStyle = value
                SetBorderStyle()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The base border depends on both BorderStyle and Appearance, so each of their setters re-runs
    ''' this after storing its own field.
    ''' </summary>
    Private Sub SetBorderStyle()
        If (Me.BorderStyle = MSWLess.BorderStyleConstants.wlNone) Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
        ElseIf (Me.Appearance = MSWLess.AppearanceConstants.wlFlat) Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Else
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        End If
    End Sub

    Private m_MousePointer As MSWLess.MousePointerConstants = MSWLess.MousePointerConstants.wlDefault

    ''' <summary>
    ''' Gets or sets a value indicating the type of mouse pointer displayed when over part of an object.
    ''' </summary>
    <System.ComponentModel.Browsable(False), DefaultValue(GetType(MSWLess.MousePointerConstants), "0")>
    Public Shadows Property MousePointer() As MSWLess.MousePointerConstants
        Get
            Return Me.m_MousePointer
        End Get
        Set(ByVal value As MSWLess.MousePointerConstants)
            ' The new pointer is combined with the icon already stored, because the cursor depends
            ' on both. The field is updated after the cursor is applied.
            VB6Utils.SetMouseCursor(value, Me.m_MouseIcon, MyBase.Cursor)
            Me.m_MousePointer = value
        End Set
    End Property

    Private m_MouseIcon As Icon = Nothing

    ''' <summary>
    ''' Gets or sets a custom mouse icon.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1), Browsable(False)>
    Public Shadows Property MouseIcon() As Icon
        Get
            Return Me.m_MouseIcon
        End Get
        Set(ByVal value As Icon)
            ' Mirrors MousePointer: the new icon is combined with the stored pointer before the
            ' field is updated.
            VB6Utils.SetMouseCursor(Me.m_MousePointer, value, MyBase.Cursor)
            Me.m_MouseIcon = value
        End Set
    End Property

    ''' <summary>
    ''' Indicates whether a multiline TextBox control automatically provides a scrollbar when the text grows larger than the control itself.
    ''' </summary>
    ''' <remarks>
    ''' Word wrap is set to True only if this property is set to VERTICAL.
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ScrollBars() As MSWLess.ScrollBarsConstants
        Get
            Select Case MyBase.ScrollBars
                Case System.Windows.Forms.ScrollBars.None
                    Return MSWLess.ScrollBarsConstants.wlNoScrollBars
                Case System.Windows.Forms.ScrollBars.Both
                    Return MSWLess.ScrollBarsConstants.wlBoth
                Case System.Windows.Forms.ScrollBars.Horizontal
                    Return MSWLess.ScrollBarsConstants.wlHorizontal
                Case System.Windows.Forms.ScrollBars.Vertical
                    Return MSWLess.ScrollBarsConstants.wlVertical
            End Select
            ' Nothing for an enum yields its zero value; this is reached only for a base value
            ' outside the four cases.
            Return Nothing
        End Get
        Set(value As MSWLess.ScrollBarsConstants)
            Select Case value
                Case MSWLess.ScrollBarsConstants.wlBoth
                    MyBase.ScrollBars = System.Windows.Forms.ScrollBars.Both
                Case MSWLess.ScrollBarsConstants.wlHorizontal
                    MyBase.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
                Case MSWLess.ScrollBarsConstants.wlNoScrollBars
                    MyBase.ScrollBars = System.Windows.Forms.ScrollBars.None
                Case MSWLess.ScrollBarsConstants.wlVertical
                    MyBase.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            ' WordWrap is derived from the scroll bar value actually applied. It is True only for
            ' vertical bars, which leaves horizontal scrolling possible for the other settings. If
            ' the value is rejected, the previous scroll bars stay and WordWrap is recomputed from
            ' them.
            WordWrap = (MyBase.ScrollBars = System.Windows.Forms.ScrollBars.Vertical)
        End Set
    End Property

    ''' <summary>
    ''' Not supported in .Net.
    ''' </summary>
    ''' <returns>Returns a reference to the control itself.</returns>
    <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself."), VB6Annotation(WarningID:=VB6WarningID.Object), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property [Object] As Object
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Not supported; always returns Nothing.
    ''' </summary>
    <Obsolete("The DataBindings property isn't supported and always returns Nothing."), VB6Annotation(WarningID:=VB6WarningID.DataBindings), Browsable(False)>
    Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property
#End Region

#Region "Data binding properties"
    ''' <summary>
    ''' Gets or sets a value indicating whether the bound data was changed.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataChanged As Boolean Implements IVB6BoundControl.DataChanged

    ''' <summary>
    ''' Sets the name of the record field assigned to the control.
    ''' Always nullable and fully compatible with Visual Basic 6.0
    ''' </summary>
    <Category("Data"), DefaultValue("")>
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(ByVal Value As String)
            ' The field is normalized first, then the binding is re-applied using the stored name.
            m_DataField = VB6Support.FixNullString0(Value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property
    Private m_DataField As String = ""


    Private m_DataFormat As VB6StdDataFormat = Nothing

    ''' <summary>
    ''' Gets a reference to an object's StdDataFormat object.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataFormat As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' An instance is created on first read, so this getter never returns Nothing, even
            ' after Nothing was assigned.
            If m_DataFormat Is Nothing Then
                m_DataFormat = New VB6StdDataFormat()
            End If
            Return m_DataFormat
        End Get
        Set(Value As VB6StdDataFormat)
            m_DataFormat = Value
        End Set
    End Property

    Private m_DataMember As String = ""

    ''' <summary>
    ''' Sets the name of the member of the data source specified in the DataSource property to display in the control.
    ''' Always nullable and fully compatible with Visual Basic 6.0
    ''' </summary>
    <Category("Data"), DefaultValue("")>
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(ByVal Value As String)
            m_DataMember = VB6Support.FixNullString0(Value)
            ' The resolved source depends on both DataSource and DataMember, so a change to either
            ' one re-resolves it. The field is stored first so the call sees the new value.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property

    Private m_DataSource As Object = Nothing

    ''' <summary>
    ''' Gets or sets the data source the control is bound to.
    ''' Can be set dynamically through code.
    ''' </summary>
    <TypeConverter(GetType(DataSourceConverter)), Category("Data")>
    <DefaultValue(GetType(Object), Nothing)>
    <Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property DataSource() As [Object] Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(ByVal Value As [Object])
            m_DataSource = Value
            ' Same re-resolution as DataMember. It runs on every assignment, even when the same
            ' source is assigned again.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets a string that represents an extra layer of formatting for the control.
    ''' </summary>
    <Browsable(False), DefaultValue("")>
    Public Property [DataFormatValues]() As String
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal Value As String)
            ' The stored value is whatever SetDataFormatValues returns, which need not equal the
            ' value passed in.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, Value)
        End Set
    End Property
    Private m_DataFormatValues As String = ""


    Private m_RealDataSource As IVB6DataSource = Nothing

    Private Property IVB6BoundControl_RealDataSource As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(Value As IVB6DataSource)
            m_RealDataSource = Value
        End Set
    End Property

    Private Property IVB6BoundControl_BoundValue As Object Implements IVB6BoundControl.BoundValue
        Get
            Return Me.Text
        End Get
        Set(Value As Object)
            ' Assigning Text goes through the MaxLength cut and OnTextChanged. Loading a bound
            ' value therefore sets DataChanged and raises Change.
            Me.Text = VB6Utils.ValueToBoundProperty(Of String)(Value)
        End Set
    End Property

    ''' <summary>
    ''' The current text is written back whenever focus leaves, whether or not DataChanged is set.
    ''' Without a resolved data source, nothing is written.
    ''' </summary>
    Private Sub BoundPropertyChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave
        If m_RealDataSource IsNot Nothing Then
            m_RealDataSource.UpdateDataSource(Me)
        End If
    End Sub
#End Region

#Region "Public properties"
    ''' <summary>
    ''' Indicates whether the contents of the control can be changed.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Locked As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(value As Boolean)
            MyBase.ReadOnly = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property SelLength As Integer
        Get
            Return MyBase.SelectionLength
        End Get
        Set(value As Integer)
            ' This passes straight to SelectionLength. Set it after SelStart, because setting
            ' SelStart collapses the selection.
            MyBase.SelectionLength = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property SelStart As Integer
        Get
            Return MyBase.SelectionStart
        End Get
        Set(value As Integer)
            MyBase.SelectionStart = value
            ' The caret is scrolled into view and the selection is then collapsed. Setting
            ' SelStart therefore always clears SelLength, so SelLength must be set after SelStart,
            ' not before.
            MyBase.ScrollToCaret()
            MyBase.SelectionLength = 0
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property SelText As String
        Get
            Return MyBase.SelectedText
        End Get
        Set(value As String)
            ' The selected text is replaced, or text is inserted at the caret when nothing is
            ' selected. Nothing is normalized first.
            MyBase.SelectedText = Functions.FixNullString(value)
        End Set
    End Property

    Public Shadows Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            ' The Length check below runs on the normalized value, so a Nothing passed in must not
            ' reach it unnormalized.
            value = VB6Support.FixNullString0(value)
            ' TextBox.MaxLength limits only typed input, not assignments from code, so the limit
            ' is applied here. For example, with MaxLength 5, "abcdefg" is stored as "abcde". A
            ' MaxLength of zero or less skips the cut.
            If Me.MaxLength > 0 AndAlso value.Length > Me.MaxLength Then
                value = value.Remove(Me.MaxLength)
            End If
            MyBase.Text = value
        End Set
    End Property
#End Region

#Region "Public events"
    ''' <summary>
    ''' Occurs when the contents of a control have changed
    ''' </summary>
    Public Shadows Event Change As VB6EventHandler

    ''' <summary>
    ''' DataChanged is set before Change is raised, so Change handlers already see it as True. Every
    ''' text change counts, including values pushed in through BoundValue, programmatic assignments
    ''' and drops.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        MyBase.OnTextChanged(e)
        DataChanged = True
        VB6EventDispatcher.Raise(Me, NameOf(Change))
    End Sub
#End Region

#Region "Documented runtime-only properties"
    ''' <summary>
    ''' Indicates whether the characters typed into a textbox are echoed to the screen or replaced in the text with the character specified by this property.
    ''' </summary>
    <Browsable(False)>
    Public Shadows Property PasswordChar As String
        Get
            ' WinForms uses the NUL character to mean "no masking"; it is reported as an empty
            ' string.
            If (Asc(MyBase.PasswordChar) = 0) Then
                Return ""
            End If
            Return MyBase.PasswordChar
        End Get
        Set(value As String)
            value = Functions.FixNullString(value)
            If value.Length > 0 Then
                ' Only the first character is used. For example, "*abc" masks with "*". An empty
                ' or Nothing value turns masking off.
                MyBase.PasswordChar = value.Chars(0)
            Else
                MyBase.PasswordChar = ControlChars.NullChar
            End If
        End Set
    End Property

    ''' <summary>
    ''' .Net PasswordChar property is not suitable as is for designer, make one for the designer and hide the runtime property.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <DefaultValue(ControlChars.NullChar)>
    <Category("Behavior")>
    Public Property PasswordChar_ As Char
        Get
            ' This reads and writes the same base value as PasswordChar, but as a Char the
            ' designer can serialize. The TranslateProperties entry on the class maps PasswordChar
            ' to this member.
            Return MyBase.PasswordChar
        End Get
        Set(value As Char)
            MyBase.PasswordChar = value
        End Set
    End Property
#End Region

#Region "Undocumented events"
    ''' <summary>
    ''' Occurs before the focus shifts away from the control, so that its contents can be validated.
    ''' </summary>
    Public Event Validate As VB6CancelEventHandler

    ''' <summary>
    ''' The base Validating handlers run first. Validate handlers then receive the same arguments,
    ''' so either side can cancel the focus change.
    ''' </summary>
    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub
#End Region

#Region "Undocumented runtime-only properties - Common control properties"
    ''' <summary>
    ''' Gets or sets the X coordinate of the object’s upper left corner, relative to its container.
    ''' </summary>
    ''' <remarks>
    ''' Units: Specified in terms of the container's scale units such as twips or pixels.
    ''' </remarks>
    <Browsable(False),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single
        Get
            ' The position is converted from pixels into the container's scale units on every
            ' read.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Y coordinate of the object’s upper left corner, relative to its container.
    ''' </summary>
    ''' <remarks>
    ''' Units: Specified in terms of the container's scale units such as twips or pixels.
    ''' </remarks>
    <Browsable(False),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the width of an object.
    ''' </summary>
    ''' <remarks>
    ''' The width of the object is specified in the container’s scale units.
    ''' </remarks>
    <Browsable(False),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width As Single
        Get
            ' A size uses True for the third argument, where a position uses False. Width and
            ' Height must keep that flag.
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the height of an object in the appropriate units for its container.
    ''' </summary>
    <Browsable(False),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property
#End Region

#Region "Undocumented runtime-only methods - Common control methods"
    ''' <summary>
    ''' Moves the object to a specified location.
    ''' </summary>
    ''' <param name="left">Required. Single. Sets the X coordinate of the object’s upper left corner, in the container's scale units.</param>
    ''' <param name="top">Optional. Single. Sets the Y coordinate of the object’s upper left corner, in the container's scale units.</param>
    ''' <param name="width">Optional. Single. Sets the new width of the object.</param>
    ''' <param name="height">Optional. Single. Sets the new height of the object.</param>
    ''' <remarks>
    ''' The only required value is the Left property. If you leave out the trailing values, the existing values for those properties remain unchanged. Therefore, if you omit Width and Height, the object isn’t resized.
    ''' </remarks>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an omitted argument, so passing it explicitly also keeps the
        ' current value. Current values are read in container units and converted back with the
        ' same flags the Left, Top, Width and Height properties use.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' All four bounds are applied in one call rather than through four separate property sets.
        MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False),
                         VB6Utils.ToPixelY(Me, top, False, False),
                         VB6Utils.ToPixelX(Me, width, True),
                         VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' Moves an object to the front or back of the z-order within its graphical level.
    ''' </summary>
    ''' <param name="position">0 (Default). Places the specified object at the front of the z-order.1. Places the specified object at the back of the z-order.</param>
    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

#End Region

#Region "Documented runtime-only events - Common events"
    ''' <summary>
    ''' Occurs when the user presses and then releases a mouse button over an object. 
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler

    ''' <summary>
    ''' Click follows MouseClick only, after the base handlers; keyboard activation does not raise
    ''' it.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        VB6EventDispatcher.Raise(Me, NameOf(Click))
    End Sub

    ''' <summary>
    ''' Occurs when the user presses and releases a mouse button and then presses and releases it again over an object.
    ''' </summary>
    Public Shadows Event DblClick As VB6EventHandler

    ''' <summary>
    ''' DblClick is raised after the base MouseDoubleClick handlers have run.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, NameOf(DblClick))
    End Sub

    ''' <summary>
    ''' Occurs when the user presses a mouse button.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The base MouseDown handlers run before the VB6 event is dispatched, and the same order
        ' applies to MouseUp and MouseMove.
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseDown))
    End Sub

    ''' <summary>
    ''' Occurs when the user releases a mouse button.
    ''' </summary>
    Public Shadows Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseUp))
    End Sub

    ''' <summary>
    ''' Occurs when the user moves the mouse
    ''' </summary>
    Public Shadows Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseMove))
    End Sub
#End Region

#Region "Undocumented runtime-only properties - Common control properties"
    ''' <summary>
    ''' Gets or sets the name of the font.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontName As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(value As String)
            If value <> Me.FontName Then
                ' Font objects cannot be changed in place, so a new one is built that keeps the
                ' current size and style. The equality check avoids replacing the font when the
                ' name is unchanged.
                MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the size of the font.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontSize As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(value As Single)
            If value <> Me.FontSize Then
                ' A new font is built with the current name and style. It is skipped when the size
                ' is unchanged.
                MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether the font is bold.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontBold As Boolean
        Get
            Return Me.Font.Bold
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether the font is italic.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontItalic As Boolean
        Get
            Return Me.Font.Italic
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether the font is struck through.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontStrikethru As Boolean
        Get
            Return Me.Font.Strikeout
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether the font is underlined.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontUnderline As Boolean
        Get
            Return Me.Font.Underline
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the custom tooltip for an object.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property
#End Region

#Region "Undocumented runtime-only events - Common events"
    ''' <summary>
    ''' Occurs when the user presses a key while an object has the focus.
    ''' </summary>
    Public Shadows Event KeyDown As VB6KeyEventHandler

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' The base handlers run first, so a handler on the .NET event sees the key before the VB6
        ' KeyDown handlers.
        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyDown), e)
    End Sub

    ''' <summary>
    ''' Occurs when the user releases a key while an object has the focus.
    ''' </summary>
    Public Shadows Event KeyUp As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyUp), e)
    End Sub

    ''' <summary>
    ''' Occurs when the user presses and releases an ANSI key.
    ''' </summary>
    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        ' The base KeyPress handlers run before the VB6 handlers, which receive the same
        ' arguments.
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub
#End Region

#Region "Undocumented runtime-only methods - Common control methods"
    ''' <summary>
    ''' Moves the focus to an object.
    ''' </summary>
    Public Shadows Sub SetFocus()
        ' Focusing also selects all the text, so typing afterwards replaces the whole contents.
        MyBase.Focus()
        MyBase.SelectAll()
    End Sub
#End Region

#Region "Undocumented runtime-only events - Common events"
    ''' <summary>
    ''' Control got focus.
    ''' </summary>
    Public Shadows Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        ' GotFocus is raised after the base focus handling.
        VB6EventDispatcher.Raise(Me, NameOf(GotFocus))
    End Sub

    ''' <summary>
    ''' Control lost focus.
    ''' </summary>
    Public Shadows Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        ' LostFocus is raised after the base handling. The data write-back runs on Leave, not on
        ' this event.
        VB6EventDispatcher.Raise(Me, NameOf(LostFocus))
    End Sub
#End Region

#Region "Undocumented properties"
    ''' <summary>
    ''' Gets or sets whether text is displayed from right to left, for languages such as Hebrew and Arabic.
    ''' </summary>
    <Browsable(True), Category("Appearance")>
    <System.ComponentModel.DefaultValue(False)>
    <Localizable(True)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Shadows Property RightToLeft() As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Sets or returns the context number of the help topic associated with the object.
    ''' </summary>
    <Localizable(True)>
    <System.ComponentModel.DefaultValue(0)>
    <Category("Help")>
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Private m_HelpContextID As Integer

    ''' <summary>
    ''' Sets or returns a number that associates a "What's This?" help topic with an object at run time.
    ''' </summary>
    <Localizable(True)>
    <System.ComponentModel.DefaultValue(0)>
    <Category("Help")>
    Public Property WhatsThisHelpID() As Integer
        Get
            Return Me.m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            Me.m_WhatsThisHelpID = value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer
#End Region

#Region "Undocumented methods"
    ''' <summary>
    ''' Displays the "What's This?" help topic associated with the object.
    ''' </summary>
    ''' <remarks>
    ''' Runtime Only.
    ''' </remarks>
    Public Sub ShowWhatsThis()
        ' Both the context ID and the What's This ID are passed, together with the application's
        ' help file.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' Handles whenever the user presses the F1 key.
    ''' </summary>
    ''' <remarks>
    ''' If the help topic can't be shown, the request is passed to the base control.
    ''' </remarks>
    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' The base control's help handling runs only when the VB6-style help could not be shown.
        ' Otherwise the request stops here.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub
#End Region

#Region "OLE Drag and Drop"
    ''' <summary>
    ''' Specifies whether the drag operation is to be handled automatically by Visual Basic (vbOLEDragAutomatic) or manually through coding with the OLE object and drag events (vbOLEDragManual).
    ''' </summary>
    <DefaultValue(GetType(VBRUN.OLEDragConstants), "0"), Category("Behavior"), Localizable(True)>
    Public Property OLEDragMode() As VBRUN.OLEDragConstants
        Get
            Return m_OLEDragMode
        End Get
        Set(value As VBRUN.OLEDragConstants)
            ' The mouse-move hook is handed over so that automatic mode can start a drag from
            ' mouse movement. The stored mode is passed in for the change to be applied.
            VB6Utils.SetOLEDragMode(Me, value, m_OLEDragMode, AddressOf Control_MouseMove)
        End Set
    End Property
    Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual

    ''' <summary>
    ''' Occurs when a manual OLE drag operation is initiated (see the source object’s OLEDragMode property).
    ''' </summary>
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    ''' <summary>
    ''' Occurs when a manual OLE drag/drop operation is completed (see the source object’s OLEDragMode property).
    ''' </summary>
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    ''' <summary>
    ''' Occurs when the mouse pointer is moved over a control during an OLE drag/drop operation.
    ''' </summary>
    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    ''' <summary>
    ''' Provides visual feedback on a Visual Basic OLE drag/drop operation and allows Visual Basic to display the correct mouse pointer.
    ''' </summary>
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    ''' <summary>
    ''' Occurs when a source object is dropped onto a target control in an OLE drag/drop operation.
    ''' </summary>
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    ''' <summary>
    ''' Provides data in the specified format to a target during OLE drag/drop.
    ''' </summary>
    Public Event OLESetData As VB6OLESetDataEventHandler

    ''' <summary>
    ''' Starts a manual OLE drag/drop operation.
    ''' </summary>
    Public Sub OLEDrag()
        ' No extra data is passed here, so the drag payload comes from OLEStart, which means the
        ' current selection.
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Returns or sets whether this control can act as an OLE drop target and, if so, how the target will respond. 
    ''' </summary>
    ''' <remarks>
    ''' If the OLEDropMode property is set to Automatic (vbOLEDropAutomatic), dropped text is inserted automatically. If the property is set to None (vbOLEDropNone), this control isn’t an OLE drop target. If the property is set to Manual (vbOLEDropManual), the control becomes a drop target and raises the OLE drop events.
    ''' </remarks>
    <Localizable(True)>
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
    <Category("Behavior")>
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' AllowDrop is True for both manual and automatic, and False only for vbOLEDropNone.
            ' It must stay in step with the mode, or drops never arrive.
            AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone
        End Set
    End Property
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no DragEventArgs, so a placeholder with no data and zero coordinates
        ' is built. This lets leave go through the same path as enter and over.
        Dim eda = New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(eda, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    ''' <summary>
    ''' Process a OLE dragOver operation based on the OLEDropMode settings.
    ''' </summary>
    Private Sub ProcessDragOver(EDA As DragEventArgs, state As VBRUN.DragOverConstants)
        ' Text is the only format passed as acceptable for this control.
        VB6Utils.ProcessOLEDragOver(Me, OLEDropMode, DataFormats.Text, EDA, state)
    End Sub

    ''' <summary>
    ''' Process a OLE dragdrop operation based on the OLEDropMode settings.
    ''' </summary>
    Private Sub ProcessDragDrop(EDA As DragEventArgs)
        ' At design time a drop is ignored entirely, in both automatic and manual mode.
        If (VB6Utils.IsDesignMode) Then Exit Sub
        If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            ' In automatic mode only text, including formats convertible to text, is accepted. It
            ' replaces the current selection, or is inserted at the caret. Other data is dropped
            ' silently, and no OLEDragDrop event is raised.
            If EDA.Data.GetDataPresent(DataFormats.Text, True) Then
                Me.SelectedText = CStr(EDA.Data.GetData(DataFormats.Text, True))
            End If
        Else
            ' Every mode other than automatic reaches the event here. With vbOLEDropNone,
            ' AllowDrop is False, so the control does not receive drops.
            VB6Utils.DispatchOLEDragDropEvent(Me, EDA)
        End If
    End Sub

    ''' <summary>
    ''' Checks for automatic initiation of an OLE drag operation when the mouse moves.
    ''' </summary>
    Private Sub Control_MouseMove(sender As Object, e As MouseEventArgs)
        ' The check uses the current OLEDragMode on every move, so changing the mode takes effect
        ' on the next mouse move.
        VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub

    ''' <summary>
    ''' Only the current selection is offered, as plain text, with both copy and move allowed so the
    ''' target picks the effect. With an empty selection, neither data nor effects are touched,
    ''' which leaves nothing to drag.
    ''' </summary>
    Private Sub OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
        If Me.SelectedText.Length > 0 Then
            data.SetData(Me.SelectedText, VBRUN.ClipBoardConstants.vbCFText)
            effects = VBRUN.OLEDropEffectConstants.vbDropEffectCopy Or VBRUN.OLEDropEffectConstants.vbDropEffectMove
        Else
            ' Cancel the dragdrop by not populating data
        End If
    End Sub

    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
        VB6Utils.ProcessOLEGiveFeedback(effects, defaultCursors)
    End Sub

    ''' <summary>
    ''' The selection is removed only when the reported effect equals move alone. Copy or any other
    ''' value leaves the source text as it is. The text removed is whatever is selected when the
    ''' drag completes.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
        ' Need to remove the data from the control in MOVE operation
        If effects = VBRUN.OLEDropEffectConstants.vbDropEffectMove Then Me.SelectedText = ""
    End Sub
#End Region

#Region "Automatic Drag Drop"
    ''' <summary>
    ''' Gets or sets the image displayed as the pointer in a drag operation.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), Category("DragDrop")>
    Public Property DragIcon As Drawing.Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(value As Drawing.Bitmap)
            m_DragIcon = value
        End Set
    End Property

    Private m_DragIcon As Bitmap = Nothing

    ''' <summary>
    ''' Gets or sets a value that determines whether a manual or automatic drag operation is used with a particular control.
    ''' </summary>
    <DefaultValue(GetType(VBRUN.DragModeConstants), "0"), Category("DragDrop")>
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(value As VBRUN.DragModeConstants)
            ' This works like OLEDragMode, but hooks the classic drag check instead of the OLE
            ' one.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

    ''' <summary>
    ''' Begins, ends, or cancels a manual drag operation.
    ''' </summary>
    ''' <param name="action">An intrinsic constant or a value, indicating the type of drag operation</param>
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Occurs when a drag-and-drop operation is completed by dropping an object onto the control.
    ''' </summary>
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    ''' <summary>
    ''' Occurs when an object is being dragged over a control during a manual drag operation.
    ''' </summary>
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    ''' <summary>
    ''' Checks for automatic initiation of a drag operation when the mouse moves.
    ''' </summary>
    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        ' The classic drag check runs on every mouse move while automatic drag mode is hooked.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

#End Region

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6WLText
        ' This converts a VB6Variant back into the control, so migrated code can assign variants
        ' to control variables.
        Return VB6Variant.ConvertToType(Of VB6WLText)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6WLText) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6WLText)(obj)
    End Operator

End Class
