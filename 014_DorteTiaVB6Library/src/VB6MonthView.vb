''' <summary>
''' The VB6 MonthView (MSComCtl2.MonthView) over the .NET MonthCalendar: Value is the selected
''' date, StartOfWeek the VB6 day numbering (Sunday = 1), and clicking a date raises DateClick,
''' a double click DateDblClick.
''' </summary>
<ToolboxItem(True), DefaultEvent("DateClick")>
<VB6Object("MSComCtl2.MonthView", DefaultMember:="Value")>
Public Class VB6MonthView
    Inherits MonthCalendar
    Implements IVB6Control, ISupportInitialize

    Public Event DateClick As DorteTia.VB6Library.Events.VB6DateClickEventHandler
    Public Event DateDblClick As DorteTia.VB6Library.Events.VB6DateClickEventHandler

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub

    Public Overloads Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>The selected date.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Value As Date
        Get
            Return SelectionStart.Date
        End Get
        Set(value As Date)
            SetDate(value.Date)
        End Set
    End Property

    ''' <summary>First day of the week shown, numbered as in VB6 (mvwSunday = 1 ... mvwSaturday = 7).</summary>
    <DefaultValue(GetType(MSComCtl2.DayConstants), "1")>
    Public Property StartOfWeek As MSComCtl2.DayConstants
        Get
            If FirstDayOfWeek = Day.Default Then Return MSComCtl2.DayConstants.mvwSunday
            ' .NET counts Monday = 0 ... Sunday = 6
            Return CType((CInt(FirstDayOfWeek) + 1) Mod 7 + 1, MSComCtl2.DayConstants)
        End Get
        Set(value As MSComCtl2.DayConstants)
            FirstDayOfWeek = CType((CInt(value) + 5) Mod 7, Day)
        End Set
    End Property

    Protected Overrides Sub OnDateSelected(e As DateRangeEventArgs)
        MyBase.OnDateSelected(e)
        DorteTia.VB6Library.Events.VB6DateClickEventDispatcher.Raise(Me, "DateClick", e.Start.Date)
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Clicks < 2 Then Return
        Dim hit = HitTest(e.Location)
        If hit.HitArea = HitArea.Date Then DorteTia.VB6Library.Events.VB6DateClickEventDispatcher.Raise(Me, "DateDblClick", hit.Time.Date)
    End Sub

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MonthView
        Return VB6Variant.ConvertToType(Of VB6MonthView)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6MonthView) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6MonthView)(obj)
    End Operator
End Class
