' Wraps the Windows Forms DateTimePicker so that migrated VB6 code can drive it through the
' property names, value rules, units and events of the classic DTPicker control. Date parts,
' Format and Value are translated into and out of the base Value and Format, with Null mapped onto
' the check box. Mouse, key, focus, drag and help notifications are first passed to the base class
' and then re-raised as VB6 events through the shared dispatch helpers. The IgnoreChangeEvent,
' IsDoubleClick and m_DisableMouseDown flags carry state between overrides, so the order in which
' the base control calls them matters. Changes to the value set DataChanged, and leaving the
' control pushes the value to the bound data source.
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library.VBRUN
Imports DorteTia.VB6Library.Events


''' <summary>
''' The mapping declares a default Format of 1, which matches DefaultValue(1) on Format. The VB6
''' Format event is renamed to FormatEvent6 because a VB property and an event cannot share the name
''' Format.
''' </summary>
<VB6Object("MSComCtl2.DTPicker", DefaultMember:="Value", TranslateEvents:="Format=FormatEvent6", DefaultPropertyValues:="Format=1", IgnoreMembers:="Appearance|BorderStyle|CurrentDate|Negotiate"), _
 DefaultEvent("CallbackKeyDown")> _
Public Class VB6DTPicker
    Inherits DateTimePicker
    Implements IVB6Control, IVB6BoundControl, IClassicDragDrop

    ' Constructor
    Public Sub New()
        MyBase.New()
    End Sub

#Region "Internal control"
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property NetObject() As DateTimePicker
        Get
            ' Returns the control itself, because the wrapper inherits from DateTimePicker and has
            ' no separate inner control.
            Return Me
        End Get
    End Property
#End Region


#Region "Properties not present in VB6 that must be renamed"
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CalendarBackColor() As Color
        Get
            ' CalendarBackColor, CheckBox and UpDown are pure aliases, so any state they expose
            ' lives only in the base properties they forward to.
            Return Me.CalendarMonthBackground
        End Get
        Set(ByVal Value As Color)
            Me.CalendarMonthBackground = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CheckBox() As Boolean
        Get
            Return Me.ShowCheckBox
        End Get
        Set(ByVal Value As Boolean)
            Me.ShowCheckBox = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property UpDown() As Boolean
        Get
            Return Me.ShowUpDown
        End Get
        Set(ByVal Value As Boolean)
            Me.ShowUpDown = Value
        End Set
    End Property

#End Region

#Region "Public properties exposed by the DTPicker control"
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Day() As Short
        Get
            ' Date-part getters read the base Value directly, so they still report the held date
            ' when the check box is cleared and the public Value returns Nothing.
            Return CType(MyBase.Value.Day, Short)
        End Get
        Set(ByVal Value As Short)
            ' Month and year are captured first so the day can be checked against that month's
            ' length. For example, in February 2024 the limit is 29, so 30 fails the check.
            Dim iMonth As Integer = MyBase.Value.Month
            Dim iYear As Integer = MyBase.Value.Year

            ' Check value against the number of days in this month
            If Value <= 0 OrElse Value > Date.DaysInMonth(iYear, iMonth) Then
                ' The rebuilt date keeps hour, minute and second but drops any fractional second.
                ' Writing MyBase.Value here raises Change and leaves Checked as it was.
                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            ' Change the value
            MyBase.Value = New Date(iYear, iMonth, Value, MyBase.Value.Hour, MyBase.Value.Minute, MyBase.Value.Second)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Month() As Short
        Get
            Return CType(MyBase.Value.Month, Short)
        End Get
        Set(ByVal Value As Short)
            ' Only the month is replaced, so a day that does not exist in the new month makes the
            ' Date constructor throw. For example, setting Month to 2 while the date is January 31
            ' fails.
            MyBase.Value = New Date(MyBase.Value.Year, Value, MyBase.Value.Day, _
                MyBase.Value.Hour, MyBase.Value.Minute, MyBase.Value.Second)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Year() As Short
        Get
            Return CType(MyBase.Value.Year, Short)
        End Get
        Set(ByVal Value As Short)
            ' Changing only the year can also fail on the day. February 29, 2024 cannot become
            ' 2023, because the constructor rejects February 29 in a non-leap year.
            MyBase.Value = New Date(Value, MyBase.Value.Month, MyBase.Value.Day, _
                MyBase.Value.Hour, MyBase.Value.Minute, MyBase.Value.Second)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DayOfWeek() As Short
        Get
            ' .NET numbers weekdays from 0 for Sunday, and adding 1 gives VB6's 1-to-7 range. A
            ' Sunday therefore reads as 1 and a Saturday as 7.
            Return CType(MyBase.Value.DayOfWeek + 1, Short)
        End Get
        Set(ByVal Value As Short)
            ' The new weekday is reached by moving within the current week. If today reads 4
            ' (Wednesday) and 6 is assigned, AddDays(2) lands on Friday. The move goes through the
            ' shadowed Value, so the range checks apply and no Change event is raised.
            If Value < 1 OrElse Value > 7 Then VB6Errors.InvalidPropertyValue(Nothing)
            ' Make sure we don't set a value for a non-checked picker
            If Not Me.CheckBox OrElse Me.Checked Then
                ' Change the value
                Me.Value = MyBase.Value.AddDays(Value - Me.DayOfWeek)
            End If
        End Set
    End Property

    <VB6BinaryProperty(VB6BinaryFormat.RequiresDump, -1, -1), Category("Behavior"), DefaultValue(1)> _
    Public Shadows Property Format() As MSComCtl2.FormatConstant
        Get
            ' Any base format not listed is reported as dtpCustom.
            Select Case MyBase.Format
                Case DateTimePickerFormat.Custom
                    Return MSComCtl2.FormatConstant.dtpCustom
                Case DateTimePickerFormat.Long
                    Return MSComCtl2.FormatConstant.dtpLongDate
                Case DateTimePickerFormat.Short
                    Return MSComCtl2.FormatConstant.dtpShortDate
                Case DateTimePickerFormat.Time
                    Return MSComCtl2.FormatConstant.dtpTime
                Case Else
                    Return MSComCtl2.FormatConstant.dtpCustom
            End Select
        End Get
        Set(ByVal Value As MSComCtl2.FormatConstant)
            ' A value outside the four listed constants matches no case and leaves the base Format
            ' unchanged, with no error.
            Select Case (Value)
                Case MSComCtl2.FormatConstant.dtpCustom
                    MyBase.Format = DateTimePickerFormat.Custom
                Case MSComCtl2.FormatConstant.dtpLongDate
                    MyBase.Format = DateTimePickerFormat.Long
                Case MSComCtl2.FormatConstant.dtpShortDate
                    MyBase.Format = DateTimePickerFormat.Short
                Case MSComCtl2.FormatConstant.dtpTime
                    MyBase.Format = DateTimePickerFormat.Time
            End Select
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Hour() As Short
        Get
            Return CType(MyBase.Value.Hour, Short)
        End Get
        Set(ByVal Value As Short)
            ' Hour, Minute and Second rebuild the whole date with one field replaced. An
            ' out-of-range part, such as Hour = 24, makes the Date constructor throw, and
            ' fractional seconds are lost.
            MyBase.Value = New Date(MyBase.Value.Year, MyBase.Value.Month, MyBase.Value.Day, _
                Value, MyBase.Value.Minute, MyBase.Value.Second)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Minute() As Short
        Get
            Return CType(MyBase.Value.Minute, Short)
        End Get
        Set(ByVal Value As Short)
            MyBase.Value = New Date(MyBase.Value.Year, MyBase.Value.Month, MyBase.Value.Day, _
                MyBase.Value.Hour, Value, MyBase.Value.Second)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Second() As Short
        Get
            Return CType(MyBase.Value.Second, Short)
        End Get
        Set(ByVal Value As Short)
            MyBase.Value = New Date(MyBase.Value.Year, MyBase.Value.Month, MyBase.Value.Day, _
                MyBase.Value.Hour, MyBase.Value.Minute, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Value() As Object
        Get
            ' Nothing, which VB6 code treats as Null, is returned only when the check box is shown
            ' and cleared. Otherwise the boxed base date is returned.
            If Me.CheckBox AndAlso Not Checked Then Return Nothing Else Return MyBase.Value
        End Get
        Set(ByVal Value As Object)
            ' Null is accepted only as a way to clear the check box. Clearing it marks the data as
            ' changed, because no ValueChanged override runs to do that.
            If VB6VariantMethods.IsNull6(Value) Then
                If Not Me.CheckBox Then
                    ' Can't set a Null value if the CheckBox property is set to False
                    Err.Raise(35787, Description:="Can't set Value to NULL when CheckBox property = FALSE. ")
                Else
                    ' If the box is already cleared, nothing changes and DataChanged is left
                    ' alone.
                    If Me.Checked Then
                        Me.Checked = False
                        Me.DataChanged = True
                    End If
                End If
            Else
                ' CDate6 converts whatever VB6-style value arrives (string, number or date) before
                ' it is compared with MinDate and MaxDate.
                Dim d As Date = VB6Methods.CDate6(Value)
                If d < Me.MinDate OrElse d > Me.MaxDate Then
                    ' Can't set a value outside of the min & max date range
                    Err.Raise(35773, _
                        Description:="A date was specified that was doesn't fall within the MinDate and MaxDate properties.")
                ElseIf d <> MyBase.Value OrElse Not Me.Checked Then
                    ' Change the value preventing the generation of the Change event
                    Try
                        ' The assignment is skipped when the date is equal and the box is already
                        ' checked, so repeated sets are cheap. When it runs, IgnoreChangeEvent
                        ' stops OnValueChanged from raising the VB6 Change event, while
                        ' DataChanged is still set there. The Finally block resets the flag even
                        ' if the base assignment throws, so later user edits still raise Change.
                        IgnoreChangeEvent = True
                        MyBase.Value = d
                        Me.Checked = True
                    Finally
                        IgnoreChangeEvent = False
                    End Try
                End If
            End If
        End Set
    End Property

#End Region

#Region "Event DropDown"
    ''' <summary>
    ''' DropDown is raised by name through VB6EventDispatcher, so the declared event and the string
    ''' must keep the same spelling.
    ''' </summary>
    Public Event DropDown As VB6EventHandler
    Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
        ' First, invoke the base class event
        MyBase.OnDropDown(e)
        ' fix VB6 bug: fix the lack of MouseDown event when clicking on the dropdown button
        If InvertMouseEventOrder AndAlso (Control.MouseButtons <> MouseButtons.None) Then
            ' When the inverted order is on and a button is still down as the calendar opens, a
            ' single-click MouseDown is synthesized from the current button state and
            ' Control.MousePosition. This is dispatched before DropDown.
            Dim ev As New MouseEventArgs(Control.MouseButtons, 1, Control.MousePosition.X, Control.MousePosition.Y, 0)
            VB6Utils.DispatchMouseEvent(Me, ev, "MouseDown")
        End If
        ' Then, raise the VB6 event 
        VB6EventDispatcher.Raise(Me, "DropDown")
    End Sub
#End Region

#Region "Public properties exposed by all controls"
    <Browsable(False), DefaultValue(GetType(MSComCtl2.MousePointerConstants), "0")> _
    Public Shadows Property MousePointer() As MSComCtl2.MousePointerConstants
        Get
            ' Stored separately because the base Cursor cannot record a VB6 pointer constant.
            Return m_MousePointer
        End Get
        Set(ByVal Value As MSComCtl2.MousePointerConstants)
            ' The cursor is recomputed from the new pointer together with the current icon, and
            ' MouseIcon does the same from the other side. The order of assignment between the two
            ' therefore does not matter.
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = Value
        End Set
    End Property

    <Browsable(False), DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
        Public Shadows Property MouseIcon() As Icon
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal Value As Icon)
            VB6Utils.SetMouseCursor(m_MousePointer, Value, MyBase.Cursor)
            m_MouseIcon = Value
        End Set
    End Property

    Public Shadows Event Click As VB6EventHandler
    Public Shadows Event DblClick As VB6EventHandler
    ' The VB6 control simulates its own double click action
    Private LastClickTime As Date, IsDoubleClick As Boolean
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' First, invoke the base class event (since DTPicker control sets the checked state there)
        MyBase.OnMouseDown(e)
        ' Handle fix VB6 bug: fix the MouseDown that's invoked after the CloseUp event
        If m_DisableMouseDown AndAlso InvertMouseEventOrder Then
            ' This flag is set from the OnCloseUp event handler
            m_DisableMouseDown = False
            ' This is a one-shot suppression. OnCloseUp arms it, and it swallows only the next
            ' MouseDown. While InvertMouseEventOrder is False the flag stays armed but is never
            ' consulted.
            Exit Sub
        End If
        ' Then, raise the VB6 event 
        IsDoubleClick = VB6Utils.CheckDoubleClick(LastClickTime)
        ' A press recognized as the second click of a double-click raises no MouseDown. The
        ' matching OnMouseUp then raises DblClick instead of MouseUp and Click.
        If Not IsDoubleClick Then VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Shadows Event MouseUp As VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' Handle the simulated VB6 double click action
        If IsDoubleClick = False Then
            ' Click is raised from MouseUp rather than from the base Click, so it always follows
            ' the VB6 MouseUp.
            VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
            ' Raise also the Click event
            VB6Utils.DispatchEvent(Me, "Click")
        Else
            VB6Utils.DispatchEvent(Me, "DblClick")
            ' The flag is cleared here, so only the one MouseUp that follows a double-click press
            ' is converted into DblClick.
            IsDoubleClick = False
        End If
    End Sub

    Public Shadows Event MouseMove As VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        ' MouseMove is passed through with no filtering, which includes moves during a drag.
        MyBase.OnMouseMove(e)
        ' Then, raise the VB6 event 
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    ' Event CallbackKeyDown
    <Obsolete("The CallbackKeyDown event isn't supported."), VB6Annotation(WarningID:=VB6WarningID.DTPicker_CallbackKeyDown)> _
    Public Event CallbackKeyDown As VB6CallbackKeyDownEventHandler

    ' Event Format
    <Obsolete("The Format event isn't supported."), VB6Annotation(WarningID:=VB6WarningID.DTPicker_Format)> _
    Public Event FormatEvent6 As VB6DTPickerFormatEventHandler

    ' Event FormatSize
    <Obsolete("The FormatSize event isn't supported."), VB6Annotation(WarningID:=VB6WarningID.DTPicker_FormatSize)> _
    Public Event FormatSize As VB6FormatSizeEventHandler


    ' Avoid generating Changed event while loading property
    Private IgnoreChangeEvent As Boolean
    ''' <summary>
    ''' Shadows the base event so VB6 handlers use the VB6 signature. It is raised by name from
    ''' OnValueChanged.
    ''' </summary>
    Public Shadows Event Change As VB6EventHandler
    Protected Overrides Sub OnValueChanged(ByVal e As EventArgs)
        ' Change is skipped while IgnoreChangeEvent is set, but DataChanged is set on every value
        ' change, user or code. This lets bound data detect edits made from code.
        MyBase.OnValueChanged(e)
        If Not IgnoreChangeEvent Then
            VB6EventDispatcher.Raise(Me, "Change")
        End If
        Me.DataChanged = True
    End Sub


    Public Event CloseUp As VB6EventHandler
    Private m_DisableMouseDown As Boolean = False
    Protected Overrides Sub OnCloseUp(ByVal e As EventArgs)
        ' The Finally block arms m_DisableMouseDown even when a CloseUp handler throws, so the
        ' stray MouseDown that follows is still suppressed.
        MyBase.OnCloseUp(e)
        ' Then, raise the VB6 event 
        Try
            VB6EventDispatcher.Raise(Me, "CloseUp")
        Finally
            m_DisableMouseDown = True
        End Try
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ToolTipText() As String
        Get
            ' Tooltip text is held by VB6Utils for this control, not in a field of the class.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            ' Re-declared only so the base Name can satisfy IVB6Control.Name.
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            ' The control-array index is computed by VB6Utils each time it is read, not stored.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            ' Reads and writes of Container are delegated, so re-parenting follows VB6Utils' rules
            ' rather than setting Parent directly.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            ' Returns the object VB6Utils treats as the parent, which need not be the immediate
            ' WinForms container.
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

#End Region

#Region "Public properties available to all controls that support data binding"
    <Obsolete("The DataBindings property isn't supported and always returns Nothing."), _
       VB6Annotation(WarningID:=VB6WarningID.DataBindings), Browsable(False)> _
    Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
        Get
            ' Shadows the WinForms DataBindings, so code reaching it through this type gets
            ' Nothing rather than the base binding collection.
            Return Nothing
        End Get
    End Property

    ' Decide whether DTPicker.Value has been changed by user (if CheckBox/MouseDown)
    ' This is a public property so that it can be customized
    ' before the DataSource.Save() method is invoked
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            ' It is set by OnValueChanged and by clearing Value to Null. It is never reset inside
            ' this class, so clearing it after a save is left to callers.
            Return m_DataChanged
        End Get
        Set(ByVal Value As Boolean)
            m_DataChanged = Value
        End Set
    End Property
    Private m_DataChanged As Boolean = False

    <Category("Data"), DefaultValue("")> _
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(ByVal Value As String)
            ' FixNullString0 normalizes the incoming string before VB6Utils applies the field to
            ' the binding.
            m_DataField = VB6Support.FixNullString0(Value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property
    Private m_DataField As String = ""

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created lazily, so the getter never returns Nothing, even after Nothing has been
            ' assigned.
            If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat
            Return m_DataFormat
        End Get
        Set(ByVal Value As VB6StdDataFormat)
            m_DataFormat = Value
        End Set
    End Property
    Private m_DataFormat As VB6StdDataFormat

    <Category("Data"), DefaultValue("")> _
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(ByVal Value As String)
            m_DataMember = VB6Support.FixNullString0(Value)
            ' DataMember and DataSource both recompute the binding from the current pair, so
            ' either may be set first.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property
    Private m_DataMember As String = ""

    <Category("Data"), TypeConverter(GetType(DataSourceConverter)), DefaultValue(GetType(Object), Nothing), _
       Editor(GetType(DataSourceEditor), GetType(UITypeEditor))> _
    Public Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(ByVal Value As Object)
            m_DataSource = Value
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property
    Private m_DataSource As Object = Nothing

    <Browsable(False), DefaultValue("")> _
    Public Property DataFormatValues() As String
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal Value As String)
            ' Stores whatever VB6Utils.SetDataFormatValues returns, not necessarily the string
            ' passed in.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, Value)
        End Set
    End Property
    Private m_DataFormatValues As String = ""

    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(ByVal value As IVB6DataSource)
            m_RealDataSource = value
        End Set
    End Property
    Private m_RealDataSource As IVB6DataSource = Nothing

    Private Property IVB6BoundControl_BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            ' Reports Nothing whenever the box is cleared, even when no check box is shown.
            Return If(Checked, Value, Nothing)
        End Get
        Set(ByVal value As Object)
            ' Null from the data source clears the check box. Any other value checks it and is
            ' assigned through Text, so the date passes through its string form.
            If VB6VariantMethods.IsNull6(value) Then
                Checked = False
            Else
                Checked = True
                Text = (VB6Utils.ValueToBoundProperty(Of Date)(value)).ToString
            End If
        End Set
    End Property

    ' This procedure is a callback used when the Leave event is raised. It updates the data source binding
    Private Sub BoundPropertyChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave
        ' Values are written back to the source only when focus leaves and a source is resolved,
        ' not on each change.
        If RealDataSource IsNot Nothing Then RealDataSource.UpdateDataSource(Me)
    End Sub

#End Region

#Region "Native methods and properties redefined"
    ' Left property is redefined (in Twips)
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single
        Get
            ' VB6 positions are in twips, and the final Boolean in the X calls separates a size
            ' (True) from a position (False).
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property

    ' Top property is redefined (in Twips)
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single
        Get
            ' The Y conversions take an extra flag, which is False in every call here.
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property

    ' Width property is redefined (in Twips)
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal Value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
        End Set
    End Property

    ' Height property is redefined (in Twips)
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single
        Get
            ' Height uses the same twips conversion as Top, with the size flag set to True.
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
        End Set
    End Property

    ' Move method is redefined (in Twips)
    Public Shadows Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, _
        Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' Retrieve current values for optional parameters
        If top = Single.MinValue Then top = Me.Top
        ' Single.MinValue marks an omitted argument, so an explicit Single.MinValue is also
        ' treated as omitted. Omitted values are read back in twips and converted again, so all
        ' four edges are applied in one SetBounds call.
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
            VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ' ZOrder method is redefined
    Public Shadows Sub ZOrder(Optional ByVal position As Integer = 0)
        ' The default position 0 is passed on as-is, and VB6Utils decides the stacking order.
        VB6Utils.ZOrder(Me, position)
    End Sub

    ' Event KeyDown
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Key events reach base handlers first and VB6 handlers second, and each dispatch receives
        ' the same KeyEventArgs.
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    ' Event KeyUp
    Public Shadows Event KeyUp As VB6KeyEventHandler
    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    ' Event KeyPress
    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        ' The same KeyPressEventArgs instance is passed to VB6Utils, so any change made to it
        ' there is visible on that instance.
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    ' SetFocus method is redefined
    Public Shadows Sub SetFocus()
        ' Focus is called and its Boolean result is discarded, because VB6 SetFocus returns
        ' nothing.
        MyBase.Focus()
    End Sub

    ' Event GotFocus
    Public Shadows Event GotFocus As VB6EventHandler
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        ' GotFocus and LostFocus are raised by name after the base notifications have run.
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    ' Event LostFocus
    Public Shadows Event LostFocus As VB6EventHandler
    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub
#End Region

#Region "Classic VB properties and methods implemented by .NET"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer
        Get
            ' The handle comes from VB6Utils as an Integer, the VB6 hWnd type.
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
       Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself."), _
       Browsable(False), VB6Annotation(WarningID:=VB6WarningID.Object)> _
    Public Shadows ReadOnly Property [Object]() As Object
        Get
            ' Returns the control itself, because this wrapper has no separate underlying object.
            Return Me
        End Get
    End Property

#End Region


#Region "Implementation of IVB6Control interface"
    ''' <summary>
    ''' Defaults to cc2Default, which matches the DefaultValue of 0 on MousePointer.
    ''' </summary>
    Private m_MousePointer As MSComCtl2.MousePointerConstants = MSComCtl2.MousePointerConstants.cc2Default
    Private m_MouseIcon As Icon

#Region "Support for Validate event (INotSupported)"
    Public Shadows Event Validate As VB6CancelEventHandler
    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        ' The same CancelEventArgs is handed to DispatchValidate after the base runs, so a VB6
        ' Validate handler can still cancel focus leaving.
        MyBase.OnValidating(e)
        ' Fire the Validate event if specified
        VB6Utils.DispatchValidate(Me, e)
    End Sub
#End Region

#Region "Support for help"
    <Localizable(True), DefaultValue(0), Category("Help")> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal Value As Integer)
            ' HelpContextID and WhatsThisHelpID are only stored here. They are read when help is
            ' requested.
            m_HelpContextID = Value
        End Set
    End Property
    Private m_HelpContextID As Integer

    <Localizable(True), DefaultValue(0), Category("Help")> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            m_WhatsThisHelpID = Value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer

    Public Sub ShowWhatsThis()
        ' Uses the application-wide help file, the window handle and both help IDs held by this
        ' control.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' Show the help topic, or let the base class handle the request
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub
#End Region

#End Region

#Region "Implementation of IVB6Control"
    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Shadows Event OLESetData As VB6OLESetDataEventHandler

#Region "Implementation of IVB6DragDropSource"
    Public Shadows Sub OLEDrag()
        ' Starts an OLE drag with no data object passed in.
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub
    Private m_OLEDropMode As OLEDropConstants = OLEDropConstants.vbOLEDropNone
#End Region

#Region "Support for OLEDragOver/OLEDragDrop events"
    <Category("Behavior"), Localizable(True), DefaultValue(GetType(VBRUN.OLEDropConstants), "0")> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal Value As VBRUN.OLEDropConstants)
            m_OLEDropMode = Value
            ' Any mode other than vbOLEDropNone turns on AllowDrop, and vbOLEDropNone turns it
            ' off.
            AllowDrop = (Value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ' Enter and Over go through the same routine, which differs only in the VB6 state
        ' constant.
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub
    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub
    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave has no drag data, so an empty DragEventArgs with zero coordinates and all
        ' effects is built to reuse the same VB6 dispatch path.
        Dim evd As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(evd, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ' The VB6 OLEDragDrop event is raised after the base has handled the drop.
        ProcessDragDrop(e)
    End Sub

    Private Sub ProcessDragDrop(ByVal e As DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub


    ''' <summary>
    ''' Holds the icon shown during a classic drag. It is only stored and returned by the DragIcon
    ''' property.
    ''' </summary>
    Private m_DragIcon As Bitmap = Nothing
#End Region
#End Region

#Region "Implementation of IClassicDragDrop"
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), DefaultValue(GetType(Icon), Nothing)> _
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(ByVal Value As Bitmap)
            m_DragIcon = Value
        End Set
    End Property

    ' Implementation of DragMode property and Drag method
    <DefaultValue(GetType(DragModeConstants), "0")> _
    Public Property DragMode() As DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal value As DragModeConstants)
            ' VB6Utils receives the current mode and Control_MouseMoveDD, which it uses to start
            ' automatic dragging on mouse movement.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property
    Private m_DragMode As DragModeConstants = DragModeConstants.vbManual

    Public Sub Drag(Optional ByVal action As DragConstants = DragConstants.vbBeginDrag)
        ' With no argument, this begins a manual drag.
        VB6Utils.StartDragDrop(Me, action)
    End Sub
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Called only when automatic drag mode has hooked it up. It starts a drag when VB6Utils
        ' judges that the mouse movement qualifies.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub
#End Region

#Region "Support for CTypes to/from VB6Variant"
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DTPicker
        ' These conversions let a VB6Variant holding this control be used directly as the typed
        ' control, and the reverse.
        Return VB6Variant.ConvertToType(Of VB6DTPicker)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6DTPicker) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DTPicker)(obj)
    End Operator

#End Region

#Region "Static members used by all instances of this control"

    ' When this property is True the MouseDown event is raised AFTER the CloseUp event
    ' (all the other events are raised later). This is the way VB6 and .NET work.
    ' When this propert is False the DTPicker exhibits the VB6 bug by which the MOuseDown 
    ' event is raised BEFORE the CloseUp event. 
    Public Shared Property InvertMouseEventOrder() As Boolean
        Get
            ' Shared by every instance, so changing it affects all DTPicker controls at once. It
            ' defaults to False.
            Return m_InvertMouseEventOrder
        End Get
        Set(ByVal Value As Boolean)
            m_InvertMouseEventOrder = Value
        End Set
    End Property
    Private Shared m_InvertMouseEventOrder As Boolean = False
#End Region

End Class
