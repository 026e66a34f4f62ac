Imports DorteTia.VB6Library.Events
Imports System.ComponentModel

''' <summary>
''' This class implements all members a VB6 programmer expects in a VB6 Control. Use this class as 
''' a parent class of your own Controls to get the standard behavior of VB6 Controls in your Controls.
''' </summary>
Public MustInherit Class VB6ControlWrapper
    Inherits Control
    Implements IVB6Control
    Implements ISupportInitialize
    Implements IClassicDragDrop

    ''' <summary>
    ''' Stores the reference to the .NET version of the control. Usually it's the <see cref="VB6ControlWrapper"/> itself. But for wrapper classes, I'm using the inner control.
    ''' </summary>
    Protected Friend WithEvents InnerControl As Control
    ''' <summary>
    ''' Starts True and only EndInit clears it, so every guarded setter stays deferred until
    ''' EndInit runs. A second BeginInit does not set it back to True.
    ''' </summary>
    Private m_ObjectIsInitializing As Boolean = True

    ''' <summary>
    ''' Nothing to do here because m_ObjectIsInitializing is already True from construction.
    ''' </summary>
    Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        ' Cleared before the re-assignments below so that those setters reach the inner
        ' control instead of only being stored again.
        m_ObjectIsInitializing = False

        ' MyBase is needed here because Visible is shadowed below and would hide the inner
        ' control instead of the wrapper.
        MyBase.Visible = False
        'we avoid that the control is able to get the focus
        Size = New Size(2, 2)
        ' Location is not shadowed here, so this moves the wrapper itself onto the inner
        ' control's position. InnerControl must already be assigned when EndInit runs, or this
        ' line throws.
        Location = InnerControl.Location

        ' Undocks the wrapper so it does not stretch over its container while the inner
        ' control carries the visible layout.
        MyBase.Dock = Windows.Forms.DockStyle.None
        'use the properties that update the wrapper control to actually set the values as well.
        MousePointer = MousePointer
        ' The getters return the stored fields, and with the flag now False the setters call
        ' SetMouseCursor with both pointer and icon set.
        MouseIcon = MouseIcon
        ToolTipText = m_ToolTipText
        ' Applies the DragMode chosen during initialization. It passes vbManual where the
        ' DragMode setter passes m_DragMode. m_DragMode is never assigned directly in this
        ' class, so any change to it comes through SetDragMode.
        VB6Utils.SetDragMode(Me, DragMode, VBRUN.DragModeConstants.vbManual, AddressOf Control_MouseMoveDD)
    End Sub

    ''' <summary>
    ''' During initialization all changes shouldn't update the underlying VB6 Control
    ''' </summary>
    ''' <returns>True if the object is still initializing, False if not.</returns>
    Protected Friend Function ObjectIsInitializing() As Boolean
        Return m_ObjectIsInitializing
    End Function

    ''' <summary>
    ''' Return the name of the Control
    ''' </summary>
    Public Overloads Property Name As String Implements IVB6Component.Name
        Get
            ' This is the wrapper's own name. The inner control's name is left unchanged.
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only. Returns the index of this Control. See <see cref="VB6Utils.GetControlIndex"/> for additional information about the rules.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' Read and write property defining the container. Is implemented to make sure, the container property don't throws an error.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            ' Both the wrapper and the inner control are moved, so they end up in the same
            ' container. Their positions are only synchronized once, in EndInit.
            VB6Utils.ChangeContainer(Me, value)
            VB6Utils.ChangeContainer(InnerControl, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns a reference to the container, designed to return a different, simulated parent to wrapper classes
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            ' Returns Nothing until an inner control exists. The lookup itself is made for the
            ' wrapper, not for the inner control.
            If InnerControl IsNot Nothing Then Return VB6Utils.GetControlParent(Me)
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The back color of the inner control.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Overloads Property BackColor As Color
        Get
            ' Unlike Enabled and Visible, this and the other forwarding properties have no
            ' Nothing check and throw if InnerControl is not assigned yet.
            Return InnerControl.BackColor
        End Get
        Set(value As Color)
            InnerControl.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' The fore color of the inner control.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Overloads Property ForeColor As Color
        Get
            Return InnerControl.ForeColor
        End Get
        Set(value As Color)
            InnerControl.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' The X-Position of the Control in Twips.
    ''' </summary>
    '''<exclude/>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Left As Single
        Get
            ' Converted relative to the wrapper (Me), while the pixel value read and written
            ' is the inner control's.
            Return VB6Utils.FromPixelX(Me, InnerControl.Left, False)
        End Get
        Set(value As Single)
            InnerControl.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    ''' <summary>
    ''' Y-Position of the Control in Twips. See <see cref="VB6Utils.FromPixelY"/> for additional information about conversion of the coordinates.
    ''' </summary>
    '''<exclude/>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Overloads Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, InnerControl.Top, False, False)
        End Get
        Set(value As Single)
            InnerControl.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    ''' <summary>
    ''' Width in Twips of the Control.
    ''' </summary>
    '''<exclude/>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Overloads Property Width As Single
        Get
            ' Same converter as Left, but with True in the third argument. Width and Left must
            ' keep these flags distinct.
            Return VB6Utils.FromPixelX(Me, InnerControl.Width, True)
        End Get
        Set(value As Single)
            InnerControl.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    ''' <summary>
    ''' Height in Twips of the Control.
    ''' </summary>
    '''<exclude/>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Overloads Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, InnerControl.Height, True, False)
        End Get
        Set(value As Single)
            InnerControl.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Changes the Position and the Size of the Control in one Call. Please refer to <see cref="VB6Utils.FromPixelX"/> and <see cref="VB6Utils.FromPixelY"/> 
    ''' for additional information about the conversion of the provided arguments.
    ''' </summary>
    ''' <param name="left">The new left or x position.</param>
    ''' <param name="top">The new top or y position or Single.MinValue to keep the y.</param>
    ''' <param name="width">The new width or Single.MinValue to keep the width.</param>
    ''' <param name="height">The new height or Single.MinValue to keep the height.</param>
    '''<exclude/>
    Public Sub Move(left As Single, Optional top As Single = System.Single.MinValue, Optional width As Single = System.Single.MinValue, Optional height As Single = System.Single.MinValue)
        ' Single.MinValue acts as the "keep current" marker, so that exact value can't be
        ' requested. A kept value is read back in twips and converted to pixels again below.
        If top = System.Single.MinValue Then top = Me.Top
        If width = System.Single.MinValue Then width = Me.Width
        If height = System.Single.MinValue Then height = Me.Height
        ' Left has no marker and is always applied. The third argument of ToPixelX/ToPixelY is
        ' False for positions and True for sizes, matching the Left/Top/Width/Height
        ' properties.
        InnerControl.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' Implements the ZOrder method in VB language.
    ''' </summary>
    ''' <param name="position">Optional parameter to sets the z-order position of the object; assign a value of 0 to indicate that the object occupies the first position in the z-order. This is the default if you omit this parameter.</param>
    Public Sub ZOrder(Optional position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    ''' <exclude/>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Overloads Property CausesValidation As Boolean
        Get
            Return InnerControl.CausesValidation
        End Get
        Set(value As Boolean)
            InnerControl.CausesValidation = value
        End Set
    End Property

    ''' <summary>
    ''' The Enabled Property is implemented to convert the enabled property of the VB6 Control to the standard of VB.NET.
    ''' </summary>
    '''<exclude/>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Overloads Property Enabled As Boolean
        Get
            ' Returns False instead of throwing when no inner control has been assigned yet.
            If InnerControl Is Nothing Then Return False
            Return InnerControl.Enabled
        End Get
        Set(value As Boolean)
            ' Values assigned before EndInit are discarded, not stored, and EndInit does not
            ' re-apply Enabled.
            If (ObjectIsInitializing) Then Return
            InnerControl.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' The Visible Property is implemented to convert the visible property of the VB6 Control to the standard of VB.NET.
    ''' </summary>
    '''<exclude/>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Visible As Boolean
        Get
            If InnerControl Is Nothing Then Return False
            Return InnerControl.Visible
        End Get
        Set(value As Boolean)
            ' Some classes heavily depends on an initialized Handle. If the visible property is set to True by W.Forms the control will get initialized
            ' before the underlying VB6 Component "feels" to create the control.Before I implement ISupportInitialize, the Visible property was
            ' initializing the control as well. This was a big problem because it was initializing the control before all properties on the Form were set.
            'With the implementation of ISupportInitialize I use the EndInit Event to set the visible property of an ActiveX control. 
            'This is always called before the form is shown to the user.
            If (ObjectIsInitializing) Then Return
            ' Like Enabled, a value set before EndInit is dropped rather than stored for
            ' later.
            InnerControl.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Specifies the Font to use at this Control.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Font As Font
        Get
            Return InnerControl.Font
        End Get
        Set(value As Font)
            InnerControl.Font = value
        End Set
    End Property

    ''' <exclude/>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Property TabIndex As Integer
        Get
            Return InnerControl.TabIndex
        End Get
        Set(value As Integer)
            InnerControl.TabIndex = value
        End Set
    End Property

    ''' <exclude/>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Overloads Property TabStop As Boolean
        Get
            Return InnerControl.TabStop
        End Get
        Set(value As Boolean)
            InnerControl.TabStop = value
        End Set
    End Property

    ''' <summary>
    ''' Read and Write property for the Tag used to store an additional information with a Control.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Overloads Property Tag As Object
        Get
            Return InnerControl.Tag
        End Get
        Set(value As Object)
            InnerControl.Tag = value
        End Set
    End Property

    ''' <summary>
    ''' Pointer and icon are kept in the wrapper so that values set during initialization
    ''' survive until EndInit, and so that each setter can pass both values to SetMouseCursor.
    ''' </summary>
    Private m_MousePointer As Integer
    Private m_MouseIcon As Icon

    ''' <summary>
    ''' The Mouse Pointer used while the mouse is over this control.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(False)>
    Public Property MousePointer As Integer
        Get
            Return m_MousePointer
        End Get
        Set(value As Integer)
            m_MousePointer = value
            If ObjectIsInitializing Then Return
            ' The stored value is updated even during initialization. Only applying the cursor
            ' is deferred.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, InnerControl.Cursor)
        End Set
    End Property

    ''' <summary>
    ''' The Mouse Icon used while the mouse is over this control.
    ''' </summary>
    <System.ComponentModel.Browsable(False), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1), System.ComponentModel.DefaultValue(GetType(Icon), Nothing)>
    Public Property MouseIcon As Icon
        Get
            Return m_MouseIcon
        End Get
        Set(value As Icon)
            m_MouseIcon = value
            If ObjectIsInitializing Then Return
            VB6Utils.SetMouseCursor(m_MousePointer, value, InnerControl.Cursor)
        End Set
    End Property

    ''' <summary>
    ''' The "Click" Event dispatched for the Control.
    ''' </summary>
    '''<exclude/>
    Public Event Click As VB6EventHandler
    Private Sub Object_Click(sender As Object, e As EventArgs) Handles InnerControl.Click
        ' The WithEvents handler stays attached to the inner control, so events can still
        ' arrive after the wrapper is disposed. The NameOf ties the dispatched name to the
        ' event declaration above, so renaming one renames both.
        If IsDisposed Then Return
        VB6EventDispatcher.Raise(Me, NameOf(Click))
    End Sub

    ''' <summary>
    ''' The "DblClick" Event dispatched for the Control.
    ''' </summary>
    '''<exclude/>
    Public Event DblClick As VB6EventHandler
    Private Sub Object_DoubleClick(sender As Object, e As EventArgs) Handles InnerControl.DoubleClick
        If IsDisposed Then Return
        VB6EventDispatcher.Raise(Me, NameOf(DblClick))
    End Sub

    ''' <summary>
    ''' The "MouseDown" Event dispatched for the Control.
    ''' </summary>
    '''<exclude/>
    Public Event MouseDown As VB6MouseEventHandler
    'This events are raised only by the inner control.
    Private Sub Object_MouseDown(sender As Object, e As MouseEventArgs) Handles InnerControl.MouseDown
        If IsDisposed Then Return
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseDown))
    End Sub

    ''' <summary>
    ''' The "MouseUp" Event dispatched for the Control.
    ''' </summary>
    '''<exclude/>
    Public Event MouseUp As VB6MouseEventHandler
    'This events are raised only by the inner control.
    Private Sub Object_MouseUp(sender As Object, e As MouseEventArgs) Handles InnerControl.MouseUp
        If IsDisposed Then Return
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseUp))
    End Sub

    ''' <summary>
    ''' The "MouseMove" Event dispatched for the Control.
    ''' </summary>
    '''<exclude/>
    Public Event MouseMove As VB6MouseEventHandler
    'This events are raised only by the inner control.
    Private Sub Object_MouseMove(sender As Object, e As MouseEventArgs) Handles InnerControl.MouseMove
        If IsDisposed Then Return
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseMove))
    End Sub

    ''' <summary>
    ''' Returns the window handle of the inner control.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer
        Get
            ' This is the inner control's window handle, which differs from the wrapper's
            ' Handle used by ShowWhatsThis.
            Return VB6Utils.GetControlHandle(InnerControl)
        End Get
    End Property

    ''' <summary>
    ''' Starts as an empty string, so during initialization the getter returns "" rather than
    ''' Nothing unless Nothing is assigned.
    ''' </summary>
    Dim m_ToolTipText As String = ""
    ''' <summary>
    ''' Read/Write Tooltip Text.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText As String
        Get
            ' During initialization the cached value is returned. Afterwards only the inner
            ' control's tooltip counts and m_ToolTipText is no longer read.
            If ObjectIsInitializing Then Return m_ToolTipText
            Return VB6Utils.GetTooltip(InnerControl)
        End Get
        Set(value As String)
            If ObjectIsInitializing Then
                m_ToolTipText = value
            Else
                VB6Utils.SetTooltip(InnerControl, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The "KeyDown" Event dispatched for the Control.
    ''' </summary>
    '''<exclude/>
    Public Event KeyDown As VB6KeyEventHandler
    Private Sub Object_KeyDown(sender As Object, e As KeyEventArgs) Handles InnerControl.KeyDown
        If IsDisposed Then Return
        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyDown), e)
    End Sub

    ''' <summary>
    ''' The "KeyUp" Event dispatched for the Control.
    ''' </summary>
    '''<exclude/>
    Public Event KeyUp As VB6KeyEventHandler
    Private Sub Object_KeyUp(sender As Object, e As KeyEventArgs) Handles InnerControl.KeyUp
        If IsDisposed Then Return
        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyUp), e)
    End Sub

    ''' <summary>
    ''' The "KeyPress" Event dispatched for the Control.
    ''' </summary>
    '''<exclude/>
    Public Event KeyPress As VB6KeyPressEventHandler
    Private Sub Object_KeyPress(sender As Object, e As KeyPressEventArgs) Handles InnerControl.KeyPress
        If IsDisposed Then Return
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub


    ''' <summary>
    ''' Sets the focus to this Control.
    ''' </summary>
    ''' <remarks>It will work only if any parent is shown in VB6.<br/>
    ''' On Focus Change Events are called in the same order do they appear in VB6. Only the LostFocusEvent in the previous Control will be called after the GotFocus Event in the new control.</remarks>
    Public Overloads Sub SetFocus()
        ' Focus goes to the inner control. The wrapper is hidden and sized 2x2 after EndInit
        ' so that it never takes focus itself.
        InnerControl.Focus()
    End Sub

    ''' <summary>
    ''' Event raised when the control receive the focus.
    ''' </summary>
    ''' <remarks>It will not be raised if any parent is not shown in VB6.<br/>
    ''' On Focus Change Events are called in the same order do they appear in VB6. Only the LostFocusEvent in the previous Control will be called after the GotFocus Event in the new control.</remarks>
    Public Event GotFocus As VB6EventHandler
    Private Sub Object_GotFocus(sender As Object, e As EventArgs) Handles InnerControl.GotFocus
        If IsDisposed Then Return
        VB6EventDispatcher.Raise(Me, NameOf(GotFocus))
    End Sub

    ''' <summary>
    ''' Event raised when the control loose the focus.
    ''' </summary>
    ''' <remarks>It will not be raised if any parent is not shown in VB6.<br/>
    ''' On Focus Change Events are called in the same order do they appear in VB6. Only the LostFocusEvent in the previous Control will be called after the GotFocus Event in the new control.</remarks>
    Public Event LostFocus As VB6EventHandler
    Private Sub Object_LostFocus(sender As Object, e As EventArgs) Handles InnerControl.LostFocus
        If IsDisposed Then Return
        VB6EventDispatcher.Raise(Me, NameOf(LostFocus))
    End Sub

    ''' <summary>
    ''' Occurs when focus leaves a control that has its CausesValidation property set to True (Focus changes).
    ''' </summary>
    Public Event Validate As VB6CancelEventHandler
    Private Sub Object_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles InnerControl.Validating
        If IsDisposed Then Return
        ' The same CancelEventArgs instance is handed on. WinForms checks its Cancel flag
        ' after Validating returns to decide whether focus may leave.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ''' <summary>
    ''' The Object Property is implemented as a legacy property to avoid build errors porting forms to .NET. But don't use it in your own code instead of using this
    ''' member, only use "Me"
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.Object)>
    <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public ReadOnly Property [Object] As Object
        Get
            ' Returns the wrapper, not InnerControl.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Contains the help file context ID for this Control. The default is zero.
    ''' </summary>
    <ComponentModel.Localizable(True), ComponentModel.Category("Help")>
    <DefaultValue(0)>
    Public Property HelpContextID As Integer
        Get
            ' Only stored here. ShowWhatsThis is the only place in this class that reads it.
            Return m_HelpContextID
        End Get
        Set(value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Private m_HelpContextID As Integer

    ''' <summary>
    ''' Contains the ID of the "What's This" Help topic for the Control. 
    ''' </summary>
    <DefaultValue(0)>
    <ComponentModel.Category("Help"), ComponentModel.Localizable(True)>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer

    ''' <summary>
    ''' Implements the ShowWhatsThis method of the Control.
    ''' </summary>
    Public Sub ShowWhatsThis()
        ' Passes the wrapper's own Handle, not the inner control's handle as hWnd does.
        ' Reading Handle creates the window handle if it does not exist yet.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' The image displayed as the pointer during a drag-and-drop operation.
    ''' </summary>
    <ComponentModel.Category("DragDrop"), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), DefaultValue(GetType(Icon), Nothing)>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(value As Bitmap)
            m_DragIcon = value
        End Set
    End Property
    Private m_DragIcon As Bitmap = Nothing

    ''' <summary>
    ''' Read and write property, which represents the "DragMode" of a Control 
    ''' </summary>
    <DefaultValue(GetType(VBRUN.DragModeConstants), "0"), ComponentModel.Category("DragDrop")>
    Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(value As VBRUN.DragModeConstants)
            ' The setter never writes m_DragMode itself. The value returned by the getter
            ' depends entirely on what SetDragMode does with the field passed in.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

    ''' <summary>
    ''' Implements the Drag Method in VB language.
    ''' </summary>
    ''' <param name="action">Specifies the action to take. If action is omitted, a drag operation is started.</param>
    Public Overloads Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        ' The enum is passed on as its integer value, and vbBeginDrag is used when action is
        ' omitted.
        VB6Utils.StartDragDrop(Me, CInt(action))
    End Sub

    ''' <summary>
    ''' Event DragDrop: Occurs when a drag-and-drop operation is completed.
    ''' </summary>
    Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    ''' <summary>
    ''' Event DragOver: Occurs when a drag-and-drop operation is in progress. 
    ''' </summary>
    Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    'Implement only the drag part if a control with MouseMove, do it here to avoid specific implementation per control
    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        ' Not wired with Handles. It runs only where SetDragMode attaches it, from EndInit or
        ' the DragMode setter.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

End Class
