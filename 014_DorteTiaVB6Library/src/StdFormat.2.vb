' Wraps a data-format object for bound values. The format kind, a custom format string,
' true/false/null replacement values and week settings decide how FormatValue turns a stored value
' into a displayed one and how UnformatValue turns it back. Each of these calls then raises an
' event whose handler may replace the result. Settings live in private fields until InnerComObject
' is first read; that read loads an external formatting object by reflection and copies the fields
' into it, and after that every property getter and setter goes through it instead.
' VB6StdDataValue carries the value and target to event handlers, VB6StdDataFormats is a 1-based
' list of formats, and the three empty subclasses expose the same behaviour under other names.
Imports System.Reflection

''' <summary>
''' In local mode Changed is raised on each effective property change; once an inner object exists,
''' setters forward to it and Changed is not raised here.
''' </summary>
<VB6Object("StdFormat.StdDataFormat", TranslateEvents:="Format=FormatEvent6", IgnoreMembers:="SubFormatType,LCID,HaveTrueFalseNull")> Public Class VB6StdDataFormat

    Public Event Changed As Events.VB6EventHandler

    '-> Code added for new event instead of Format event.
    Public Event FormatEvent6 As VB6StdDataFormatEventHandler
    Public Event UnFormat As VB6StdDataFormatEventHandler

    '-> Properties
    Private m_Format As String
    Private m_FalseValue As Object
    Private m_TrueValue As Object
    Private m_NullValue As Object
    Private m_FirstDayOfWeek As StdFormat.FirstDayOfWeek
    Private m_FirstWeekOfYear As StdFormat.FirstWeekOfYear
    Private m_Type As StdFormat.FormatType

    '-> Add default values for the ActiveX control properties.
    Public Sub New()
        ' m_Type is not set here, so it keeps the enum's default value until the Type setter runs.
        m_Format = ""
        m_FalseValue = "False"
        m_TrueValue = "True"
        m_NullValue = ""
        m_FirstDayOfWeek = StdFormat.FirstDayOfWeek.fmtDayUseSystem
        m_FirstWeekOfYear = StdFormat.FirstWeekOfYear.fmtWeekUseSystem
    End Sub

    Public Property [Format]() As String
        Get
            ' Reading refreshes the cache from the inner object, so the field mirrors what the
            ' inner object last reported.
            If innerObject IsNot Nothing Then
                m_Format = Functions.GetProperty(innerObject, "Format", Nothing)
            End If
            Return m_Format
        End Get
        Set(ByVal value As String)
            Dim val As String = Functions.FixNullString(value)
            If innerObject IsNot Nothing Then
                Functions.SetProperty(innerObject, "Format", val)
            Else
                ' Changed fires only on an actual change, so setting the same string again raises
                ' nothing.
                If m_Format <> val Then
                    m_Format = val
                    RaiseEvent Changed()
                End If
            End If
        End Set
    End Property

    Public Property FalseValue() As Object
        Get
            If innerObject IsNot Nothing Then
                m_FalseValue = Functions.GetProperty(innerObject, "FalseValue", Nothing)
            End If
            Return m_FalseValue
        End Get
        Set(ByVal value As Object)
            If innerObject IsNot Nothing Then
                Functions.SetProperty(innerObject, "FalseValue", value)
            Else
                ' Object.Equals treats two Nothing values as equal and copes with Nothing on
                ' either side, so any Object value can be compared here without throwing.
                If Not Object.Equals(m_FalseValue, value) Then
                    m_FalseValue = value
                    RaiseEvent Changed()
                End If
            End If
        End Set
    End Property

    Public Property TrueValue() As Object
        Get
            If innerObject IsNot Nothing Then
                m_TrueValue = Functions.GetProperty(innerObject, "TrueValue", Nothing)
            End If
            Return m_TrueValue
        End Get
        Set(ByVal value As Object)
            If innerObject IsNot Nothing Then
                Functions.SetProperty(innerObject, "TrueValue", value)
            Else
                If Not Object.Equals(m_TrueValue, value) Then
                    m_TrueValue = value
                    RaiseEvent Changed()
                End If
            End If
        End Set
    End Property

    Public Property NullValue() As Object
        Get
            If InnerObject IsNot Nothing Then
                m_NullValue = Functions.GetProperty(innerObject, "NullValue", Nothing)
            End If
            Return m_NullValue
        End Get
        Set(ByVal value As Object)
            If innerObject IsNot Nothing Then
                Functions.SetProperty(innerObject, "NullValue", value)
            Else
                If Not Object.Equals(m_NullValue, value) Then
                    m_NullValue = value
                    RaiseEvent Changed()
                End If
            End If
        End Set
    End Property

    Public Property FirstDayOfWeek() As StdFormat.FirstDayOfWeek
        Get
            If innerObject IsNot Nothing Then
                m_FirstDayOfWeek = Functions.GetProperty(innerObject, "FirstDayOfWeek", Nothing)
            End If
            Return m_FirstDayOfWeek
        End Get
        Set(ByVal value As StdFormat.FirstDayOfWeek)
            If innerObject IsNot Nothing Then
                Functions.SetProperty(innerObject, "FirstDayOfWeek", value)
            Else
                If m_FirstDayOfWeek <> value Then
                    m_FirstDayOfWeek = value
                    RaiseEvent Changed()
                End If
            End If
        End Set
    End Property

    Public Property FirstWeekOfYear() As StdFormat.FirstWeekOfYear
        Get
            If innerObject IsNot Nothing Then
                m_FirstWeekOfYear = Functions.GetProperty(innerObject, "FirstWeekOfYear", Nothing)
            End If
            Return m_FirstWeekOfYear
        End Get
        Set(ByVal value As StdFormat.FirstWeekOfYear)
            If innerObject IsNot Nothing Then
                Functions.SetProperty(innerObject, "FirstWeekOfYear", value)
            Else
                If m_FirstWeekOfYear <> value Then
                    m_FirstWeekOfYear = value
                    RaiseEvent Changed()
                End If
            End If
        End Set
    End Property

    Public Property Type() As StdFormat.FormatType
        Get
            If innerObject IsNot Nothing Then
                m_Type = Functions.GetProperty(innerObject, "Type", Nothing)
            End If
            Return m_Type
        End Get
        Set(ByVal value As StdFormat.FormatType)
            If innerObject IsNot Nothing Then
                Functions.SetProperty(innerObject, "Type", value)
            Else
                If m_Type <> value Then
                    ' Values outside these four throw before m_Type changes or Changed is raised;
                    ' the inner-object path above passes any value through unchecked.
                    Select Case value
                        Case StdFormat.FormatType.fmtGeneral, StdFormat.FormatType.fmtCustom, StdFormat.FormatType.fmtCheckbox, StdFormat.FormatType.fmtBoolean
                            '-> Only a few types supported.
                            m_Type = value
                            RaiseEvent Changed()
                        Case Else
                            Throw New Exception("Unsupported value for the Type property")
                    End Select
                End If
            End If
        End Set
    End Property

    Public Function FormatValue(ByVal targetObject As Object, ByVal value As Object) As Object

        ' A value counts as null when it is Nothing, DBNull or equals VB6Variant.Null; only the
        ' Checkbox and Boolean branches use this.
        Dim bNull As Boolean = (value Is Nothing OrElse value.Equals(System.DBNull.Value) OrElse value.Equals(VB6Variant.Null))

        Select Case Me.Type
            Case StdFormat.FormatType.fmtGeneral
                '-> No change.
            Case StdFormat.FormatType.fmtCustom
                ' The format string and week settings are read through the properties, so an inner
                ' object's values are used when one exists.
                value = VB6Methods.Format6(value, Me.Format, Me.FirstDayOfWeek, Me.FirstWeekOfYear)
            ' Null maps to vbGrayed. Equals checks type as well as value, so only a Boolean False
            ' or an Integer 0 gives vbUnchecked, while a Long 0 or the string "0" falls through to
            ' vbChecked.
            Case StdFormat.FormatType.fmtCheckbox
                If bNull Then
                    value = VBRUN.CheckBoxConstants.vbGrayed
                ElseIf value.Equals(False) OrElse value.Equals(0) Then
                    value = VBRUN.CheckBoxConstants.vbUnchecked
                Else
                    value = VBRUN.CheckBoxConstants.vbChecked
                End If
            ' With the default settings, Nothing becomes "", False or 0 becomes "False", and 5
            ' becomes "True"; a replacement set to Nothing leaves the incoming value unchanged.
            Case StdFormat.FormatType.fmtBoolean
                If bNull Then
                    If Me.NullValue IsNot Nothing Then value = Me.NullValue
                ElseIf value.Equals(False) OrElse value.Equals(0) Then
                    If Me.FalseValue IsNot Nothing Then value = Me.FalseValue
                Else 'Actually using "True" or "If LCase$(Value) = "true" Or (Val(Value) <> 0) Then" gives better results when VB6 is running in French.
                    If Me.TrueValue IsNot Nothing Then value = Me.TrueValue
                End If
        End Select

        ' FormatEvent6 handlers receive the already converted value and may replace it through
        ' Value. Whatever is left there is returned, so with no handler the converted value comes
        ' back unchanged.
        Dim eventArgument As New VB6StdDataValue(targetObject, value)
        RaiseEvent FormatEvent6(eventArgument)
        Return eventArgument.Value

    End Function

    Public Function UnformatValue(ByVal targetObject As Object, ByVal value As Object) As Object

        Dim bNull As Boolean = (value Is Nothing OrElse value.ToString = "")

        Select Case Me.Type
            Case StdFormat.FormatType.fmtGeneral
                '-> No change.
            Case StdFormat.FormatType.fmtCustom
                '-> No change.
            Case StdFormat.FormatType.fmtCheckbox
                If value.Equals(VBRUN.CheckBoxConstants.vbGrayed) Then
                    value = System.DBNull.Value
                ElseIf value.Equals(VBRUN.CheckBoxConstants.vbUnchecked) Then
                    value = False
                Else
                    value = True
                End If
            Case StdFormat.FormatType.fmtBoolean
                ' NullValue is checked before FalseValue, so if both hold the same value the
                ' result is DBNull; TrueValue is not consulted, and any unmatched value becomes
                ' True. With the defaults, "" gives DBNull, "False" gives False, and "false" gives
                ' True because string Equals is case-sensitive.
                If Me.NullValue IsNot Nothing AndAlso Me.NullValue.Equals(value) Then
                    value = System.DBNull.Value
                ElseIf Me.FalseValue IsNot Nothing AndAlso Me.FalseValue.Equals(value) Then
                    value = False
                Else
                    value = True
                End If
        End Select

        ' UnFormat handlers see the parsed value and may replace it before it is returned.
        Dim eventArgument As New VB6StdDataValue(targetObject, value)
        RaiseEvent UnFormat(eventArgument)
        Return eventArgument.Value

    End Function

#Region "InnerObject"

    ''' <summary>
    ''' Stays Nothing until InnerComObject loads an object or one is assigned; every property checks
    ''' it to choose between delegating and using the local fields.
    ''' </summary>
    Private InnerObject As Object

    Public Property InnerComObject() As Object
        Get
            ' Loads lazily: the first read tries to create the inner object. Any failure returns
            ' Nothing and leaves the field Nothing, so the class stays in local mode and a later
            ' read tries again.
            If InnerObject Is Nothing Then
                Try
                    Dim asm As Reflection.Assembly = Reflection.Assembly.Load("Microsoft.StdFormat, Version=7.0.3300.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")
                    InnerObject = asm.CreateInstance("StdFormat.StdDataFormatClass")
                    If InnerObject Is Nothing Then Return Nothing
                Catch ex As Exception
                    Return Nothing
                End Try
                ' Copies the locally held settings so the new inner object starts with whatever
                ' was set before it existed; from now on, getters overwrite the fields from it.
                Functions.SetProperty(InnerObject, "Format", m_Format)
                Functions.SetProperty(InnerObject, "FalseValue", m_FalseValue)
                Functions.SetProperty(InnerObject, "TrueValue", m_TrueValue)
                Functions.SetProperty(InnerObject, "NullValue", m_NullValue)
                Functions.SetProperty(InnerObject, "Type", m_Type)
                Functions.SetProperty(InnerObject, "FirstDayOfWeek", m_FirstDayOfWeek)
                Functions.SetProperty(InnerObject, "FirstWeekOfYear", m_FirstWeekOfYear)
            End If
            Return InnerObject
        End Get
        Set(ByVal Value As Object)
            ' An assigned object is used as given, without the local settings copied into it;
            ' assigning Nothing returns the class to local mode with the fields as last cached.
            InnerObject = Value
        End Set
    End Property

#End Region

    '-> Functions to convert corresponding value types into native .NET types
    Shared Function ConvertToFieldType(ByVal value As Object, ByVal fldType As Integer) As Object
        Return value
    End Function

#Region "Boxing"

    ''' <summary>
    ''' Boxing to and from VB6Variant goes through its generic ConvertToType and ConvertFromType
    ''' helpers.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6StdDataFormat
        Return VB6Variant.ConvertToType(Of VB6StdDataFormat)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6StdDataFormat) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6StdDataFormat)(obj)
    End Operator

#End Region

End Class

''' <summary>
''' Passed to FormatEvent6 and UnFormat handlers; the formatter reads Value back after the event, so
''' a handler changes the result by assigning it.
''' </summary>
<VB6Object("StdFormat.StdDataValue", DefaultMember:="Value")> Public Class VB6StdDataValue

    Private m_Value, m_TargetObject As Object

    ''' <summary>
    ''' Friend, so only code in this assembly creates it, as the formatter does on each call.
    ''' </summary>
    Friend Sub New(ByVal targetObject As Object, ByVal value As Object)
        Me.TargetObject = targetObject
        Me.Value = value
    End Sub

    Public Property Value() As Object
        Get
            Return m_Value
        End Get
        Set(ByVal Value As Object)
            m_Value = Value
        End Set
    End Property

    Public Property TargetObject() As Object
        Get
            Return m_TargetObject
        End Get
        Set(ByVal Value As Object)
            m_TargetObject = Value
        End Set
    End Property

#Region "Boxing"

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6StdDataValue
        Return VB6Variant.ConvertToType(Of VB6StdDataValue)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6StdDataValue) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6StdDataValue)(obj)
    End Operator

#End Region

End Class

''' <summary>
''' Positions are 1-based in both Item and Add's index argument, while the backing list is 0-based.
''' </summary>
<VB6Object("StdFormat.StdDataFormats", DefaultMember:="Item")> Public Class VB6StdDataFormats
    Implements IEnumerable

    Private formats As New Generic.List(Of VB6StdDataFormat)

    ''' <summary>
    ''' An index of -1 appends; any other index is 1-based, so Add(f, 1) puts f first. An index of 0
    ''' gives Insert a position of -1, which the list rejects with ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub Add(ByVal dataFormat As VB6StdDataFormat, Optional ByVal index As Integer = -1)
        If index.Equals(-1) Then
            formats.Add(dataFormat)
        Else
            formats.Insert(index - 1, dataFormat)
        End If
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return formats.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As VB6StdDataFormat
        Get
            ' Item(1) returns the first format; 0 or an index above Count throws from the list.
            Return formats(index - 1)
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Enumerates in list order, the same order Item exposes.
        Return formats.GetEnumerator()
    End Function

#Region "Boxing"

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6StdDataFormats
        Return VB6Variant.ConvertToType(Of VB6StdDataFormats)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6StdDataFormats) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6StdDataFormats)(obj)
    End Operator

#End Region

End Class

'-> Other merged classes.
<VB6Object("StdFormat.DataFormat"), VB6Translate("VB6StdDataFormat")> Public Class VB6DataFormat : Inherits VB6StdDataFormat
End Class

''' <summary>
''' These subclasses add no members; their attributes register further names that behave exactly
''' like the base classes.
''' </summary>
<VB6Object("StdFormat.DataFormats"), VB6Translate("VB6StdDataFormats")> Public Class VB6DataFormats : Inherits VB6StdDataFormats
End Class

<VB6Object("StdFormat.IDataFormatDisp"), VB6Translate("VB6StdDataFormat")> Public Class VB6IDataFormatDisp : Inherits VB6StdDataFormat
End Class
