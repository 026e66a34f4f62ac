Option Strict On
Option Explicit On 

Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Text
Imports Microsoft.VisualBasic.Compatibility
Imports System.Reflection

''
' This module contains methods and constants that are not specific to a single object type:
' VB6Variant helpers (Null, Empty and Missing values, CVar6, CVarArray6) and string manipulation like Left6 and Mid6.
'
' @remark Null-propagation is built into many of these methods. Therefore, most of the string
' functions return Null when called with one or more Null parameters, just like VB6.
' @see VB6VariantMethods
''
Public Module VB6VariantMethods

#Region "API-declarations"

#End Region

#Region "Definitions"

    ''' <summary>
    ''' These strings are only markers. They are the default values of the
    ''' SetNullEmptyMissingValues parameters, and FixOptionalParameter6 replaces them when it
    ''' finds them. The trailing vertical tab and form feed keep them unequal to the plain text
    ''' "(Missing Value)", so ordinary data is not taken for a marker. Every comparison uses
    ''' String.Equals, so case and every character count.
    ''' </summary>
    Public Const MissingValue6 As String = "(Missing Value)" & vbVerticalTab & vbFormFeed
    ''' <summary>
    ''' Same role for Empty. IsEmpty6 treats this exact string as Empty even after Empty6 has
    ''' been changed.
    ''' </summary>
    Public Const MissingEmpty6 As String = "(Empty Value)" & vbVerticalTab & vbFormFeed
    ''' <summary>
    ''' Same role for Null. IsNull6 and IsObject6 treat this exact string as Null whatever Null6
    ''' holds.
    ''' </summary>
    Public Const MissingNull6 As String = "(Null Value)" & vbVerticalTab & vbFormFeed

    ' the date that VB6 uses for an Empty date
    Friend Const EMPTYDATE As Date = #12/30/1899#

#End Region

#Region "Variables, methods, constructors, properties, enums"

    ''
    ' The value of a Null Value. The value is <c>System.DBNull.Value</c> by default.
    '
    ' @remarks Can be customized with <a>VB6VariantMethods.SetNullEmptyMissingValues</a>.
    ''
    Public Null6 As Object = System.DBNull.Value

    ''
    ' The value of an Empty Value. The value is <c>Nothing</c> by default.
    '
    ' @remarks Can be customized with <a>VB6VariantMethods.SetNullEmptyMissingValues</a>.
    ''
    Public Empty6 As Object = Nothing

    ''
    ' The value of a Missing Value. The value is <c>Missing.Value</c> by default.
    '
    ' When a parameter declared as <c>Optional</c> does not supply a value, VB6 substitute it with a
    ' Missing Value and it is generally handled as an Empty Value, except in other cases.
    ' In .NET optional parameters are supported in the same way and this is consitent, except that
    ' when a parameter is declared optional, you gest the .NET default value instead. The default value
    ' of an object parameter is Nothing, which corresponds to VB6 Empty Value (BUT required some care in code
    ' because unlike VB6 Empty it throws an exception when a method is called on Nothing; there is not a
    ' a concept of default property in .NET).
    '
    ' When you convert optional parameters that are assigned to certain other functions
    ' like IsMissing6, it is generally better to support the assignment of a Missing.Value instead of mapping
    ' it to .NET Nothing.
    '
    ' @remarks Can be customized with <a>VB6VariantMethods.SetNullEmptyMissingValues</a>.
    ''
    Public Missing6 As Object = Missing.Value

    ''
    ' Set a different representation for Null Value, Empty Value and Missing Value for VB6-conversion purposes.
    '
    ' @param nullValue A value that denotes a Null Value
    ' @param emptyValue A value that denotes an Empty Value
    ' @param missingValue A value that denotes a Missing Value
    '
    ' @remark Changing the default assignments may be useful if during the conversion
    ' you want to modify the behavior of Null, Empty or Nothing items. See comments in
    ' mVB6VariantMethods module, Variables, methods, constructors and properties section.
    ' Some of the API have an optional parameter rather than functions with more and other functions with less
    ' parameters; if one of this API is executed with less arguments, the optional parameter is set to the
    ' missing value value
    ' In VB6 IsMissing returns True also when passing Nothing (Empty) to an object parameter so we have
    ' a chance to slip Nothing, Null as missing value, however the conversion is not a direct map, because
    ' Nothing is not an object but is an Empty value. If instead you want do that IsMissing returns false with
    ' an object parameter (which is like VB.NET works always) in this scenario you should also map Nothing as the
    ' real nothing and missing value as Missing.Value
    '
    ''
    Public Sub SetNullEmptyMissingValues(Optional ByVal nullValue As Object = MissingNull6, _
                                         Optional ByVal emptyValue As Object = MissingEmpty6, _
                                         Optional ByVal missingValue As Object = MissingValue6)
        ' Note nullValue, emptyValue e missingvalue cannot be null because defaults are not null (eg nullValue=nothing)
        If Not MissingNull6.Equals(nullValue) Then Null6 = nullValue
        ' As with nullValue above, an argument left at its default keeps the current setting.
        ' Any other argument replaces it, including Nothing, because the marker never equals
        ' Nothing. For example, passing Nothing as nullValue makes Null6 Nothing.
        If Not MissingEmpty6.Equals(emptyValue) Then Empty6 = emptyValue
        ' Missing6 is also what FixOptionalParameter6 substitutes for the MissingValue6
        ' marker. A change here therefore changes what converted optional parameters receive
        ' from then on. All three settings are module-level fields shared by every caller in
        ' the process.
        If Not MissingValue6.Equals(missingValue) Then Missing6 = missingValue
    End Sub

#End Region

#Region "Public Methods"

#Region "FixOptionalParameter6"

    ''' <summary>
    ''' Replaces a marker string left in an optional parameter with the currently configured
    ''' Null6, Empty6 or Missing6. Markers are needed because an Optional default must be a
    ''' constant, and DBNull.Value and Missing.Value are not constants. Any other value,
    ''' including Nothing, is left as it is.
    ''' </summary>
    Public Sub FixOptionalParameter6(ByRef value As Object)
        ' A VB6Variant that holds a marker is handled separately so that the parameter stays a
        ' VB6Variant. It receives a wrapper around the configured value rather than the raw
        ' value.
        If TypeOf value Is VB6Variant Then
            Dim var As VB6Variant = CType(value, VB6Variant)
            With var
                If MissingEmpty6.Equals(.Value) Then
                    ' The wrapper passed in is not modified; the parameter is reassigned.
                    ' CVar6 builds a new wrapper, unless Empty6 is itself a VB6Variant, in
                    ' which case that same instance is assigned.
                    value = CVar6(Empty6)
                ElseIf MissingNull6.Equals(.Value) Then
                    value = CVar6(Null6)
                ElseIf MissingValue6.Equals(.Value) Then
                    value = CVar6(Missing6)
                Else ' keep unchanged
                End If
            End With
        Else
            ' Plain objects receive the configured value directly. The three markers are
            ' different strings, so the order of these tests does not change the outcome.
            If MissingEmpty6.Equals(value) Then
                value = Empty6
            ElseIf MissingNull6.Equals(value) Then
                value = Null6
            ElseIf MissingValue6.Equals(value) Then
                value = Missing6
            Else ' keep unchanged
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each value is passed ByRef so that the caller's own variables receive the substitution.
    ''' Arguments are processed left to right and independently of each other.
    ''' </summary>
    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
    End Sub

    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
    End Sub

    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
        FixOptionalParameter6(value4)
    End Sub

    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
        FixOptionalParameter6(value4)
        FixOptionalParameter6(value5)
    End Sub

    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object, ByRef value6 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
        FixOptionalParameter6(value4)
        FixOptionalParameter6(value5)
        FixOptionalParameter6(value6)
    End Sub

    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object, ByRef value6 As Object, ByRef value7 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
        FixOptionalParameter6(value4)
        FixOptionalParameter6(value5)
        FixOptionalParameter6(value6)
        FixOptionalParameter6(value7)
    End Sub

    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object, ByRef value6 As Object, ByRef value7 As Object, ByRef value8 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
        FixOptionalParameter6(value4)
        FixOptionalParameter6(value5)
        FixOptionalParameter6(value6)
        FixOptionalParameter6(value7)
        FixOptionalParameter6(value8)
    End Sub

    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object, ByRef value6 As Object, ByRef value7 As Object, ByRef value8 As Object, ByRef value9 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
        FixOptionalParameter6(value4)
        FixOptionalParameter6(value5)
        FixOptionalParameter6(value6)
        FixOptionalParameter6(value7)
        FixOptionalParameter6(value8)
        FixOptionalParameter6(value9)
    End Sub

    ''' <summary>
    ''' This overload is chosen from ten arguments on. The unused optional parameters default to
    ''' Nothing, which is not a marker and passes through unchanged. So passing 10 to 50 values
    ''' is the same as fixing each one separately. Fewer than ten values bind to the fixed-size
    ''' overloads above.
    ''' </summary>
    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object, ByRef value6 As Object, ByRef value7 As Object, ByRef value8 As Object, ByRef value9 As Object, ByRef value10 As Object, Optional ByRef value11 As Object = Nothing, Optional ByRef value12 As Object = Nothing, Optional ByRef value13 As Object = Nothing, Optional ByRef value14 As Object = Nothing, Optional ByRef value15 As Object = Nothing, Optional ByRef value16 As Object = Nothing, Optional ByRef value17 As Object = Nothing, Optional ByRef value18 As Object = Nothing, Optional ByRef value19 As Object = Nothing, Optional ByRef value20 As Object = Nothing, Optional ByRef value21 As Object = Nothing, Optional ByRef value22 As Object = Nothing, Optional ByRef value23 As Object = Nothing, Optional ByRef value24 As Object = Nothing, Optional ByRef value25 As Object = Nothing, Optional ByRef value26 As Object = Nothing, Optional ByRef value27 As Object = Nothing, Optional ByRef value28 As Object = Nothing, Optional ByRef value29 As Object = Nothing, Optional ByRef value30 As Object = Nothing, Optional ByRef value31 As Object = Nothing, Optional ByRef value32 As Object = Nothing, Optional ByRef value33 As Object = Nothing, Optional ByRef value34 As Object = Nothing, Optional ByRef value35 As Object = Nothing, Optional ByRef value36 As Object = Nothing, Optional ByRef value37 As Object = Nothing, Optional ByRef value38 As Object = Nothing, Optional ByRef value39 As Object = Nothing, Optional ByRef value40 As Object = Nothing, Optional ByRef value41 As Object = Nothing, Optional ByRef value42 As Object = Nothing, Optional ByRef value43 As Object = Nothing, Optional ByRef value44 As Object = Nothing, Optional ByRef value45 As Object = Nothing, Optional ByRef value46 As Object = Nothing, Optional ByRef value47 As Object = Nothing, Optional ByRef value48 As Object = Nothing, Optional ByRef value49 As Object = Nothing, Optional ByRef value50 As Object = Nothing)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
        FixOptionalParameter6(value4)
        FixOptionalParameter6(value5)
        FixOptionalParameter6(value6)
        FixOptionalParameter6(value7)
        FixOptionalParameter6(value8)
        FixOptionalParameter6(value9)
        FixOptionalParameter6(value10)
        FixOptionalParameter6(value11)
        FixOptionalParameter6(value12)
        FixOptionalParameter6(value13)
        FixOptionalParameter6(value14)
        FixOptionalParameter6(value15)
        FixOptionalParameter6(value16)
        FixOptionalParameter6(value17)
        FixOptionalParameter6(value18)
        FixOptionalParameter6(value19)
        FixOptionalParameter6(value20)
        FixOptionalParameter6(value21)
        FixOptionalParameter6(value22)
        FixOptionalParameter6(value23)
        FixOptionalParameter6(value24)
        FixOptionalParameter6(value25)
        FixOptionalParameter6(value26)
        FixOptionalParameter6(value27)
        FixOptionalParameter6(value28)
        FixOptionalParameter6(value29)
        FixOptionalParameter6(value30)
        FixOptionalParameter6(value31)
        FixOptionalParameter6(value32)
        FixOptionalParameter6(value33)
        FixOptionalParameter6(value34)
        FixOptionalParameter6(value35)
        FixOptionalParameter6(value36)
        FixOptionalParameter6(value37)
        FixOptionalParameter6(value38)
        FixOptionalParameter6(value39)
        FixOptionalParameter6(value40)
        FixOptionalParameter6(value41)
        FixOptionalParameter6(value42)
        FixOptionalParameter6(value43)
        FixOptionalParameter6(value44)
        FixOptionalParameter6(value45)
        FixOptionalParameter6(value46)
        FixOptionalParameter6(value47)
        FixOptionalParameter6(value48)
        FixOptionalParameter6(value49)
        FixOptionalParameter6(value50)
    End Sub

#End Region

#Region "AssignVariantParameters6"

    ''
    ' Assign a VB6Variant to a variable passed as a parameter.
    '
    ' Allows to convert methods rapresent in VB6 with the Variant type, which support
    ' passing by reference even with number and also take take advantage of their values.
    '
    ' @param par1 The parameter that needs to be assigned
    ' @param var1 A VB6Variant value
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant)

        ' Copies a VB6Variant result back into a ByRef argument. Whether the argument gets the
        ' raw value or the wrapper depends on what the argument holds right now. When the
        ' argument and the wrapper both hold arrays, the argument gets the unwrapped array.
        ' When the argument and the wrapped value are both Nothing, the argument is left
        ' untouched. var1 must not be Nothing, because its Value is read whenever the array
        ' test fails.
        If IsArray(par1) AndAlso var1.IsArray Then
            ' if the parameter is an array keeps is an array
            par1 = var1.Value
        ElseIf Not (par1 Is Nothing AndAlso var1.Value Is Nothing) Then
            ' If the parameter is just an assignable value then does not need to be boxed again in VB6Variant
            If IsReference(par1) Then
                ' An argument that currently holds a reference-type value, such as a string,
                ' an object or an array, receives the VB6Variant itself.
                par1 = var1
            Else
                ' An argument that currently holds a boxed value type, such as a number, a
                ' date or a Boolean, receives the unwrapped Value.
                par1 = var1.Value
            End If
        End If
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant)
        ' Pairs are assigned left to right. If the same variable is passed in two positions,
        ' the later pair's assignment is the one that remains.
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant, _
                                        ByRef par6 As Object, _
                                        ByVal var6 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant, _
                                        ByRef par6 As Object, _
                                        ByVal var6 As VB6Variant, _
                                        ByRef par7 As Object, _
                                        ByVal var7 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant, _
                                        ByRef par6 As Object, _
                                        ByVal var6 As VB6Variant, _
                                        ByRef par7 As Object, _
                                        ByVal var7 As VB6Variant, _
                                        ByRef par8 As Object, _
                                        ByVal var8 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant, _
                                        ByRef par6 As Object, _
                                        ByVal var6 As VB6Variant, _
                                        ByRef par7 As Object, _
                                        ByVal var7 As VB6Variant, _
                                        ByRef par8 As Object, _
                                        ByVal var8 As VB6Variant, _
                                        ByRef par9 As Object, _
                                        ByVal var9 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant, _
                                        ByRef par6 As Object, _
                                        ByVal var6 As VB6Variant, _
                                        ByRef par7 As Object, _
                                        ByVal var7 As VB6Variant, _
                                        ByRef par8 As Object, _
                                        ByVal var8 As VB6Variant, _
                                        ByRef par9 As Object, _
                                        ByVal var9 As VB6Variant, _
                                        ByRef par10 As Object, _
                                        ByVal var10 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant, _
                                        ByRef par6 As Object, _
                                        ByVal var6 As VB6Variant, _
                                        ByRef par7 As Object, _
                                        ByVal var7 As VB6Variant, _
                                        ByRef par8 As Object, _
                                        ByVal var8 As VB6Variant, _
                                        ByRef par9 As Object, _
                                        ByVal var9 As VB6Variant, _
                                        ByRef par10 As Object, _
                                        ByVal var10 As VB6Variant, _
                                        ByRef par11 As Object, _
                                        ByVal var11 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant, _
                                        ByRef par6 As Object, _
                                        ByVal var6 As VB6Variant, _
                                        ByRef par7 As Object, _
                                        ByVal var7 As VB6Variant, _
                                        ByRef par8 As Object, _
                                        ByVal var8 As VB6Variant, _
                                        ByRef par9 As Object, _
                                        ByVal var9 As VB6Variant, _
                                        ByRef par10 As Object, _
                                        ByVal var10 As VB6Variant, _
                                        ByRef par11 As Object, _
                                        ByVal var11 As VB6Variant, _
                                        ByRef par12 As Object, _
                                        ByVal var12 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant, _
                                        ByRef par6 As Object, _
                                        ByVal var6 As VB6Variant, _
                                        ByRef par7 As Object, _
                                        ByVal var7 As VB6Variant, _
                                        ByRef par8 As Object, _
                                        ByVal var8 As VB6Variant, _
                                        ByRef par9 As Object, _
                                        ByVal var9 As VB6Variant, _
                                        ByRef par10 As Object, _
                                        ByVal var10 As VB6Variant, _
                                        ByRef par11 As Object, _
                                        ByVal var11 As VB6Variant, _
                                        ByRef par12 As Object, _
                                        ByVal var12 As VB6Variant, _
                                        ByRef par13 As Object, _
                                        ByVal var13 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant, _
                                        ByRef par6 As Object, _
                                        ByVal var6 As VB6Variant, _
                                        ByRef par7 As Object, _
                                        ByVal var7 As VB6Variant, _
                                        ByRef par8 As Object, _
                                        ByVal var8 As VB6Variant, _
                                        ByRef par9 As Object, _
                                        ByVal var9 As VB6Variant, _
                                        ByRef par10 As Object, _
                                        ByVal var10 As VB6Variant, _
                                        ByRef par11 As Object, _
                                        ByVal var11 As VB6Variant, _
                                        ByRef par12 As Object, _
                                        ByVal var12 As VB6Variant, _
                                        ByRef par13 As Object, _
                                        ByVal var13 As VB6Variant, _
                                        ByRef par14 As Object, _
                                        ByVal var14 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
        AssignVariantParameters6(par14, var14)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant, _
                                        ByRef par6 As Object, _
                                        ByVal var6 As VB6Variant, _
                                        ByRef par7 As Object, _
                                        ByVal var7 As VB6Variant, _
                                        ByRef par8 As Object, _
                                        ByVal var8 As VB6Variant, _
                                        ByRef par9 As Object, _
                                        ByVal var9 As VB6Variant, _
                                        ByRef par10 As Object, _
                                        ByVal var10 As VB6Variant, _
                                        ByRef par11 As Object, _
                                        ByVal var11 As VB6Variant, _
                                        ByRef par12 As Object, _
                                        ByVal var12 As VB6Variant, _
                                        ByRef par13 As Object, _
                                        ByVal var13 As VB6Variant, _
                                        ByRef par14 As Object, _
                                        ByVal var14 As VB6Variant, _
                                        ByRef par15 As Object, _
                                        ByVal var15 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
        AssignVariantParameters6(par14, var14)
        AssignVariantParameters6(par15, var15)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant, _
                                        ByRef par6 As Object, _
                                        ByVal var6 As VB6Variant, _
                                        ByRef par7 As Object, _
                                        ByVal var7 As VB6Variant, _
                                        ByRef par8 As Object, _
                                        ByVal var8 As VB6Variant, _
                                        ByRef par9 As Object, _
                                        ByVal var9 As VB6Variant, _
                                        ByRef par10 As Object, _
                                        ByVal var10 As VB6Variant, _
                                        ByRef par11 As Object, _
                                        ByVal var11 As VB6Variant, _
                                        ByRef par12 As Object, _
                                        ByVal var12 As VB6Variant, _
                                        ByRef par13 As Object, _
                                        ByVal var13 As VB6Variant, _
                                        ByRef par14 As Object, _
                                        ByVal var14 As VB6Variant, _
                                        ByRef par15 As Object, _
                                        ByVal var15 As VB6Variant, _
                                        ByRef par16 As Object, _
                                        ByVal var16 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
        AssignVariantParameters6(par14, var14)
        AssignVariantParameters6(par15, var15)
        AssignVariantParameters6(par16, var16)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant, _
                                        ByRef par6 As Object, _
                                        ByVal var6 As VB6Variant, _
                                        ByRef par7 As Object, _
                                        ByVal var7 As VB6Variant, _
                                        ByRef par8 As Object, _
                                        ByVal var8 As VB6Variant, _
                                        ByRef par9 As Object, _
                                        ByVal var9 As VB6Variant, _
                                        ByRef par10 As Object, _
                                        ByVal var10 As VB6Variant, _
                                        ByRef par11 As Object, _
                                        ByVal var11 As VB6Variant, _
                                        ByRef par12 As Object, _
                                        ByVal var12 As VB6Variant, _
                                        ByRef par13 As Object, _
                                        ByVal var13 As VB6Variant, _
                                        ByRef par14 As Object, _
                                        ByVal var14 As VB6Variant, _
                                        ByRef par15 As Object, _
                                        ByVal var15 As VB6Variant, _
                                        ByRef par16 As Object, _
                                        ByVal var16 As VB6Variant, _
                                        ByRef par17 As Object, _
                                        ByVal var17 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
        AssignVariantParameters6(par14, var14)
        AssignVariantParameters6(par15, var15)
        AssignVariantParameters6(par16, var16)
        AssignVariantParameters6(par17, var17)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant, _
                                        ByRef par6 As Object, _
                                        ByVal var6 As VB6Variant, _
                                        ByRef par7 As Object, _
                                        ByVal var7 As VB6Variant, _
                                        ByRef par8 As Object, _
                                        ByVal var8 As VB6Variant, _
                                        ByRef par9 As Object, _
                                        ByVal var9 As VB6Variant, _
                                        ByRef par10 As Object, _
                                        ByVal var10 As VB6Variant, _
                                        ByRef par11 As Object, _
                                        ByVal var11 As VB6Variant, _
                                        ByRef par12 As Object, _
                                        ByVal var12 As VB6Variant, _
                                        ByRef par13 As Object, _
                                        ByVal var13 As VB6Variant, _
                                        ByRef par14 As Object, _
                                        ByVal var14 As VB6Variant, _
                                        ByRef par15 As Object, _
                                        ByVal var15 As VB6Variant, _
                                        ByRef par16 As Object, _
                                        ByVal var16 As VB6Variant, _
                                        ByRef par17 As Object, _
                                        ByVal var17 As VB6Variant, _
                                        ByRef par18 As Object, _
                                        ByVal var18 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
        AssignVariantParameters6(par14, var14)
        AssignVariantParameters6(par15, var15)
        AssignVariantParameters6(par16, var16)
        AssignVariantParameters6(par17, var17)
        AssignVariantParameters6(par18, var18)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant, _
                                        ByRef par6 As Object, _
                                        ByVal var6 As VB6Variant, _
                                        ByRef par7 As Object, _
                                        ByVal var7 As VB6Variant, _
                                        ByRef par8 As Object, _
                                        ByVal var8 As VB6Variant, _
                                        ByRef par9 As Object, _
                                        ByVal var9 As VB6Variant, _
                                        ByRef par10 As Object, _
                                        ByVal var10 As VB6Variant, _
                                        ByRef par11 As Object, _
                                        ByVal var11 As VB6Variant, _
                                        ByRef par12 As Object, _
                                        ByVal var12 As VB6Variant, _
                                        ByRef par13 As Object, _
                                        ByVal var13 As VB6Variant, _
                                        ByRef par14 As Object, _
                                        ByVal var14 As VB6Variant, _
                                        ByRef par15 As Object, _
                                        ByVal var15 As VB6Variant, _
                                        ByRef par16 As Object, _
                                        ByVal var16 As VB6Variant, _
                                        ByRef par17 As Object, _
                                        ByVal var17 As VB6Variant, _
                                        ByRef par18 As Object, _
                                        ByVal var18 As VB6Variant, _
                                        ByRef par19 As Object, _
                                        ByVal var19 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
        AssignVariantParameters6(par14, var14)
        AssignVariantParameters6(par15, var15)
        AssignVariantParameters6(par16, var16)
        AssignVariantParameters6(par17, var17)
        AssignVariantParameters6(par18, var18)
        AssignVariantParameters6(par19, var19)
    End Sub

    ''
    ' @see Overloads Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
    ''
    Public Sub AssignVariantParameters6(ByRef par1 As Object, _
                                        ByVal var1 As VB6Variant, _
                                        ByRef par2 As Object, _
                                        ByVal var2 As VB6Variant, _
                                        ByRef par3 As Object, _
                                        ByVal var3 As VB6Variant, _
                                        ByRef par4 As Object, _
                                        ByVal var4 As VB6Variant, _
                                        ByRef par5 As Object, _
                                        ByVal var5 As VB6Variant, _
                                        ByRef par6 As Object, _
                                        ByVal var6 As VB6Variant, _
                                        ByRef par7 As Object, _
                                        ByVal var7 As VB6Variant, _
                                        ByRef par8 As Object, _
                                        ByVal var8 As VB6Variant, _
                                        ByRef par9 As Object, _
                                        ByVal var9 As VB6Variant, _
                                        ByRef par10 As Object, _
                                        ByVal var10 As VB6Variant, _
                                        ByRef par11 As Object, _
                                        ByVal var11 As VB6Variant, _
                                        ByRef par12 As Object, _
                                        ByVal var12 As VB6Variant, _
                                        ByRef par13 As Object, _
                                        ByVal var13 As VB6Variant, _
                                        ByRef par14 As Object, _
                                        ByVal var14 As VB6Variant, _
                                        ByRef par15 As Object, _
                                        ByVal var15 As VB6Variant, _
                                        ByRef par16 As Object, _
                                        ByVal var16 As VB6Variant, _
                                        ByRef par17 As Object, _
                                        ByVal var17 As VB6Variant, _
                                        ByRef par18 As Object, _
                                        ByVal var18 As VB6Variant, _
                                        ByRef par19 As Object, _
                                        ByVal var19 As VB6Variant, _
                                        ByRef par20 As Object, _
                                        ByVal var20 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
        AssignVariantParameters6(par14, var14)
        AssignVariantParameters6(par15, var15)
        AssignVariantParameters6(par16, var16)
        AssignVariantParameters6(par17, var17)
        AssignVariantParameters6(par18, var18)
        AssignVariantParameters6(par19, var19)
        AssignVariantParameters6(par20, var20)
    End Sub

#End Region

#Region "IsMissing6, IsNull6 and IsEmpty6 overloaded methods"

#Region "IsMissing6 method"

    ''
    ' Returns True if the value of a VB6Variant is Missing.
    '
    ' @param value A VB6Variant value
    ' @return True if the VB6Variant value is Missing, otherwise returns False.
    '
    ' Raise Type Mismatch when trying to compare a Missing value
    '  assigned to a Variant/VB6Variant with the Nothing value or with other data types.
    ' @remark Declaring a Variant as an Optional parameter has a different meaning than
    ' to declare it as a Variant with the default value of Nothing. A Variant of Nothing
    ' is an Empty Variant, while an Optional Parameter that is not assigned any value corresponds
    ' to a Missing Value. It is possible to assign a Missing Value to an Optional Variant Parameter
    ' in VB6 both explitly or implicitly. Arrays in VB6 can only be assigned a Missing Value implicitly
    ' or when set to an empty array.
    ''
    Public Function IsMissing6(ByVal value As Object) As Boolean
        ' A VB6Variant answers for itself. The zero-length-array and marker rules below are
        ' not applied to its content.
        If TypeOf value Is VB6Variant Then
            Dim var As VB6Variant = CType(value, VB6Variant)
            Return var.IsMissing
        End If
        Dim arr As Array = TryCast(value, Array)
        ' Any zero-length array counts as Missing, whatever its element type or rank. A 0-by-3
        ' two-dimensional array has Length 0, so it is Missing too.
        If arr IsNot Nothing AndAlso arr.Length = 0 Then
            Return True
        End If
        ' Both the MissingValue6 marker and the configured Missing6 count. This means a marker
        ' that has not yet gone through FixOptionalParameter6 is still recognised. With the
        ' defaults, Nothing and DBNull are not Missing.
        Return MissingValue6.Equals(value) OrElse Object.Equals(Missing6, value)
    End Function

#End Region

#Region "IsNull6 overloaded method"

    ''
    ' Returns True is the value of a VB6Variant is Null. 
    '
    ' @param obj A VB6Variant or any other value
    ' @return True if the value is Null, otherwise returns False.
    ' @see IsNull6(VB6Variant)
    ' @see IsMissing6
    ' Raise Type Mismatch when trying to compare a Missing value
    '  assigned to a Variant/VB6Variant with the Nothing value or with other data types.
    ' @remark the VB6 implementation of compare throws a Type Mismatch error in this case;
    ' this method returns always False instead
    ''
    Public Function IsNull6(ByVal obj As Object) As Boolean
        ' A VB6Variant answers through its own IsNull, and the default-member lookup below is
        ' not applied to it.
        If TypeOf obj Is VB6Variant Then
            Dim var As VB6Variant = CType(obj, VB6Variant)
            Return var.IsNull
        End If
        ' The shared Object.Equals accepts Nothing on either side. So if Null6 has been set to
        ' Nothing, Nothing counts as Null here. The MissingNull6 marker is Null whatever Null6
        ' holds.
        If Object.Equals(Null6, obj) OrElse MissingNull6.Equals(obj) Then
            Return True
        End If
        ' When Null6 is not Nothing, Nothing is not Null. The checks below also need a value
        ' that is not Nothing.
        If obj Is Nothing Then
            Return False
        End If
        ' DBNull counts as Null even after Null6 has been set to something else, so both
        ' values are Null at the same time.
        If TypeOf obj Is System.DBNull Then
            Return True
        End If
        ' an object is Null when its default member is Null
        If IsObject6(obj) Then
            ' An object whose default member returns Null is itself Null. The identity test
            ' stops the recursion when the default member returns the object itself. Otherwise
            ' the returned value is checked with these same rules.
            Dim val As Object = VB6SpecialMethods.GetDefaultMember6(obj)
            If val IsNot obj Then
                Return IsNull6(val)
            End If
        End If
        ' A value of any other kind is simply not Null, and no Type Mismatch is raised.
        Return False ' don't throw error
    End Function

    ''' <summary>
    ''' This overload is chosen for arguments typed VB6Variant. The argument must not be
    ''' Nothing, because its IsNull is read directly.
    ''' </summary>
    Public Function IsNull6(ByVal var As VB6Variant) As Boolean
        Return var.IsNull
    End Function

    ''' <summary>VB6's IsNull under its own name, as the forms call it.</summary>
    Public Function IsNull(ByVal obj As Object) As Boolean
        Return IsNull6(obj)
    End Function

#End Region

#Region "IsEmpty6 overloaded method"

    ''
    ' Returns True is the value of a VB6Variant is Empty. 
    '
    ' @param obj A VB6Variant value (but also obtained converting object or other property value)
    ' @return True if the VB6Variant value is Empty, otherwise returns False.
    ' @see IsEmpty6(VB6Variant)
    ' @see IsMissing6
    ' Raise Type Mismatch when trying to compare a Missing value
    '  assigned to a Variant/VB6Variant with the Nothing value or with other data types.
    ' @remark the VB6 implementation of compare throws a Type Mismatch error in this case;
    ' this method returns always False instead
    ''
    Public Function IsEmpty6(ByVal obj As Object) As Boolean
        If TypeOf obj Is VB6Variant Then
            Dim var As VB6Variant = CType(obj, VB6Variant)
            Return var.IsEmpty
        End If
        ' With the default Empty6 of Nothing, an Object variable that was never set is Empty.
        ' The MissingEmpty6 marker is Empty whatever Empty6 holds.
        If Object.Equals(Empty6, obj) OrElse MissingEmpty6.Equals(obj) Then
            Return True
        End If
        ' Nothing was considered Empty so following code
        ' needs to be adjusted if MissingValue6 is transformed to Nothing
        If obj Is Nothing Then Return False
        ' Unlike IsNull6, default members are not consulted. DBNull, zero, an empty string and
        ' an empty array are not Empty.
        Return False ' don't throw error
    End Function

    ''' <summary>
    ''' The argument must not be Nothing, because its IsEmpty is read directly.
    ''' </summary>
    Public Function IsEmpty6(ByVal var As VB6Variant) As Boolean
        Return var.IsEmpty
    End Function


#End Region


#End Region

#Region "CVar6 and CVarArray6 functions"
    ''
    ' Returns a VB6Variant value containing the input value.
    '
    ' @param value The original value to pass in.
    ' @return The value itself if it already is a VB6Variant, otherwise a new VB6Variant that wraps it.
    '
    ' @remark In VB6 a variant can contain any value, included Null value.
    ''
    Public Function CVar6(ByVal value As Object) As VB6Variant
        ' no need to make copy, just return it
        If TypeOf value Is VB6Variant Then
        ' The same instance is returned, not a copy. A change made through the result is
        ' therefore visible through the argument.
            Return CType(value, VB6Variant)
        End If
        ' essentially VB6Variant assignment
        ' Every other value, including Nothing, DBNull and arrays, gets a new wrapper.
        Return New VB6Variant(value)
    End Function

    ''
    ' Converts value to VB6Variant returning an array.
    '
    ' @param value The value to convert.
    ' @return A new array of VB6Variant whose values are assigned from value. The function
    ' returns Nothing if the value is Nothing or contains Nothing; a value that is not an array
    ' of one, two or three dimensions raises a Type Mismatch error.
    '
    ' @remark If value is a VB6Variant that contains an array, the contained array is converted.
    ' If value already is an array of VB6Variant, it is returned as it is.
    ''
    Public Function CVarArray6(ByVal value As Object) As Object

        ' A VB6Variant, fixed string or StringBuilder6 whose content is Nothing also yields
        ' Nothing, not an error. DBNull is not Nothing, so it ends in Type Mismatch.
        If value Is Nothing OrElse GetVB6VariantValue(value) Is Nothing Then Return Nothing
        Dim var As VB6Variant = If(TypeOf value Is VB6Variant, CType(value, VB6Variant), Nothing)
        If TypeOf value Is VB6Variant AndAlso var.IsArray Then
            ' The contained array is always copied into a new VB6Variant array, even when it
            ' already is one. Only a bare VB6Variant array skips the copy.
            value = var.Value
            ' this check is to cast it only if it actually is a variant array otherwise we break compatibility because we
            ' allow to return a typed array to VB6 variant array and we don't want to break this behaviour
        ElseIf TypeOf value Is VB6Variant() OrElse TypeOf value Is VB6Variant(,) OrElse TypeOf value Is VB6Variant(,,) Then
            ' The array is returned without copying, so the caller and the result share the
            ' same array.
            Return value
        End If

        ' Any other value that is not an array, such as a number or a string, reaches the Type
        ' Mismatch at the end.
        Dim arr As Array = TryCast(value, Array)
        If arr IsNot Nothing Then
            If arr.Rank = 1 Then
                ' ** One-dimensional array.
                Dim vars(arr.GetUpperBound(0)) As VB6Variant
                ' The result is zero-based with the same upper bound, and the source is read
                ' from index 0. For a source with upper bound 4 the result holds five
                ' elements, 0 to 4. An empty source has upper bound -1, so the loop does not
                ' run and an empty VB6Variant array is returned.
                For i As Integer = 0 To vars.GetUpperBound(0)
                    ' Each element goes through CVar6. Elements that already are VB6Variant
                    ' are shared with the source, and all others are wrapped.
                    vars(i) = CVar6(arr.GetValue(i))
                Next i
                Return vars
            ElseIf arr.Rank = 2 Then
                ' ** Two-dimensional array.
                Dim vars(arr.GetUpperBound(0), arr.GetUpperBound(1)) As VB6Variant
                ' The same rule applies per dimension. Upper bounds 2 and 1 give 3 × 2 = 6
                ' elements.
                For i As Integer = 0 To vars.GetUpperBound(0)
                    For j As Integer = 0 To vars.GetUpperBound(1)
                        vars(i, j) = CVar6(arr.GetValue(i, j))
                    Next j
                Next i
                Return vars
            ElseIf arr.Rank = 3 Then
                ' ** Three-dimensional array.
                Dim vars(arr.GetUpperBound(0), arr.GetUpperBound(1), arr.GetUpperBound(2)) As VB6Variant
                ' Arrays of rank four or more skip all three branches and end in Type
                ' Mismatch.
                For i As Integer = 0 To vars.GetUpperBound(0)
                    For j As Integer = 0 To vars.GetUpperBound(1)
                        For k As Integer = 0 To vars.GetUpperBound(2)
                            vars(i, j, k) = CVar6(arr.GetValue(i, j, k))
                        Next k
                    Next j
                Next i
                Return vars
            End If
        Else
            ' Containers that implement IVB6Array but are not System.Array are converted the
            ' same way. The result is sized from the UBound values the container reports for
            ' dimensions 0, 1 and 2, and filled with GetValue using index arrays that start at
            ' 0.
            Dim varr As IVB6Array = TryCast(value, IVB6Array)
            If varr IsNot Nothing Then
                If varr.Rank = 1 Then
                    ' ** One-dimensional array.
                    Dim vars(varr.UBound(0)) As VB6Variant
                    For i As Integer = 0 To vars.GetUpperBound(0)
                        vars(i) = CVar6(varr.GetValue(New Integer() {i}))
                    Next i
                    Return vars
                ElseIf varr.Rank = 2 Then
                    ' ** Two-dimensional array.
                    Dim vars(varr.UBound(0), varr.UBound(1)) As VB6Variant
                    For i As Integer = 0 To vars.GetUpperBound(0)
                        For j As Integer = 0 To vars.GetUpperBound(1)
                            vars(i, j) = CVar6(varr.GetValue(New Integer() {i, j}))
                        Next j
                    Next i
                    Return vars
                ElseIf varr.Rank = 3 Then
                    ' ** Three-dimensional array.
                    Dim vars(varr.UBound(0), varr.UBound(1), varr.UBound(2)) As VB6Variant
                    For i As Integer = 0 To vars.GetUpperBound(0)
                        For j As Integer = 0 To vars.GetUpperBound(1)
                            For k As Integer = 0 To vars.GetUpperBound(2)
                                vars(i, j, k) = CVar6(varr.GetValue(New Integer() {i, j, k}))
                            Next k
                        Next j
                    Next i
                    Return vars
                End If
            End If
        End If
        ' Reached for any value that is not an array of rank 1 to 3: a scalar, a string,
        ' DBNull, or an array of rank four or more. The Return below runs only if the error
        ' call returns instead of raising.
        VB6Errors.TypeMismatch(Nothing)
        Return Nothing

    End Function


#End Region

    ''
    ' Returns a Boolean value indicating whether an expression references an object.
    ' @remark
    ' <c>IsObject6</c> returns <c>True</c> if value is Nothing, a <c>VB6Variant</c> of <c>vbObject</c>
    ' or <c>vbDataObject</c> subtype, or any other reference that is not a string or an array.
    ' <c>IsObject6</c> returns <c>False</c> if value is Null, Empty, a string, an array, a value type
    ' or a <c>VB6Variant</c> of any other subtype.
    '
    ' @context All
    ' @param value The variable to be evaluated.
    ' @return <c>Boolean</c> value indicating whether <c>value</c> represents an object.
    ''
    Public Function IsObject6(ByVal value As Object) As Boolean
        ' Nothing is an object reference. With the default Empty6, IsEmpty6(Nothing) is also
        ' True, so this test must come before the Empty test below.
        If value Is Nothing Then
            Return True
        End If
        If TypeOf value Is VB6Variant Then
            Dim var As VB6Variant = CType(value, VB6Variant)
            ' Only the Object and DataObject subtypes count. A VB6Variant wrapping a number, a
            ' string, Null or Empty does not.
            If Not (var.VarType = vbObject OrElse var.VarType = VariantType.DataObject) Then
                Return False ' All VB6variants other than Object and DataObject return false in this function
            End If
            Return True
        End If
        ' Null and Empty in any of their forms are not objects. This matters when Null6 or
        ' Empty6 has been set to a reference value. With the defaults, Missing.Value is an
        ' instance of a class and so counts as an object, while the MissingValue6 marker is a
        ' string and does not.
        If Not (Object.Equals(Null6, value) OrElse MissingNull6.Equals(value) OrElse TypeOf value Is System.DBNull OrElse IsEmpty6(value)) Then
            Dim tp As Type = value.GetType
            ' Value types include Date, Decimal, enums and structures. Everything that reaches
            ' the next line is a class instance other than String.
            If tp Is GetType(String) OrElse tp.IsValueType OrElse tp.IsArray Then
                Return False ' strings, value types and arrays are not objects
            End If
            Return True
        End If
        Return False
    End Function

#Region "IsObject6 string overload"
    ''
    ' A string is never an object.
    ''
    Public Function IsObject6(ByVal value As String) As Boolean
        ' Overloads bind by compile-time type. A String variable holding Nothing gives False
        ' here, while the same Nothing typed as Object gives True above.
        Return False
    End Function
#End Region

#Region "Pass-through functions"
    ''
    ' Returns a String containing the character associated with the specified character code.
    '
    ' @param obj Number that identifies a character.
    ' @remark Return Null if obj is Null. Otherwise, numbers from 0 to 31 are the same as non-printing ASCII codes.
    ''
    Public Function Chr6(ByVal obj As Object) As Object
        ' Null in gives VB6Config.ReturnedNullValue out. A VB6Variant is unwrapped before the
        ' conversion below.
        If CheckIsNull(obj) Then
            Return obj
        End If
        ' CType rounds half to even before Chr, so 65.5 becomes 66 and gives "B", while 64.5
        ' becomes 64. The Char from Chr is returned as a one-character String.
        Return Strings.Chr(CType(obj, Integer)).ToString
    End Function

    ''
    ' Returns a String representing the current path.
    '
    ' @param obj Optional.(Any) Any String expression that specifies a drive. If no drive is specified, Curdir returns the path for the current drive.
    ''
    Public Function CurDir6(Optional ByVal obj As Object = "") As Object
        If CheckIsNull(obj) Then
            Return obj
        End If
        ' Nothing or "" means no drive was given.
        If obj Is Nothing OrElse obj.ToString.Length = 0 Then
            Return CurDir()
        End If
        ' Only the first character is used as the drive letter, so "D:\Data" asks for drive D.
        Return CurDir(CStr(obj).Chars(0))
    End Function

    ''
    ' Returns a String associated with an environment string.
    '
    ' @param obj String containing the name of an environment variable.
    ''
    Public Function Environ6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then
            Return obj
        End If
        ' A String is looked up by name even when it looks numeric. "1" is looked up as a
        ' variable named 1, not as position 1.
        If TypeOf obj Is String Then
            Return Environ(obj.ToString)
        End If
        ' Any other value is converted with CInt and used as a 1-based position, and the
        ' result is a NAME=value entry. CInt rounds half to even, so 2.5 selects entry 2.
        Return Environ(CInt(obj))
    End Function

    ''
    ' Returns a String representing the hexadecimal value of a number.
    '
    ' @param obj Any valid numeric expression or string expression.
    ''
    Public Function Hex6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then
            Return obj
        End If
        ' Hex6(255) gives "FF". Negative integers come out in two's complement, so Hex6(-1)
        ' gives "FFFFFFFF".
        Return Conversion.Hex(obj)
    End Function

    ''
    ' Returns a String that has been converted to lowercase.
    '
    ' @param obj Any valid String expression. If str contains Nothing, Nothing is returned.
    ''
    Public Function LCase6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then
            Return obj
        End If
        Return Strings.LCase(CStr(obj))
    End Function

    ''
    ' Returns a String containing a specified number of characters from the left side of a string.
    '
    ' @param obj Required. String expression from which the leftmost characters are returned. If str contains Nothing, a zero-length string ("") is returned.
    ' @param length Required. Numeric expression indicating how many characters to return. If 0, a zero-length string ("") is returned. If greater than or equal to the number of characters in str, the entire string is returned.
    ''
    Public Function Left6(ByVal obj As Object, ByVal length As Object) As Object
        If CheckIsNull(obj) Then
            Return obj
        End If
        ' obj is tested first, so a Null string returns Null without looking at length.
        If CheckIsNull(length) Then
            Return length
        End If
        ' Left6("Hello", 2) is "He", and a length of 10 returns all of "Hello". A negative
        ' length raises an ArgumentException from Strings.Left.
        Return Strings.Left(CStr(obj), CInt(length))
    End Function

    ''
    ' Returns a String containing a copy of a specified String with no leading spaces.
    '
    ' @param obj Required. Any valid String expression. If string contains Nothing, Nothing is returned.
    ''
    Public Function LTrim6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then
            Return obj
        End If
        Return Strings.LTrim(CStr(obj))
    End Function

    ''
    ' Returns a String containing a specified number of characters from a string.
    '
    ' @param obj Required. String expression from which characters are returned. If there are fewer than length characters in the text (including the character at start), the entire string, starting at start, is returned. If start is greater than the number of characters in string, Mid returns a zero-length string ("").
    ' @param start Required. Long. Character position in string at which the part to be taken begins. If start is greater than the number of characters in string, Mid returns a zero-length string ("").
    ''
    Public Function Mid6(ByVal obj As Object, ByVal start As Object) As Object
        If CheckIsNull(obj) Then
            Return obj
        End If
        If CheckIsNull(start) Then
            Return start
        End If
        ' start is 1-based. Mid6("Hello", 2) is "ello" and Mid6("Hello", 9) is "". A start of
        ' 0 or less raises an ArgumentException.
        Return Strings.Mid(CStr(obj), CInt(start))
    End Function

    ''
    ' Returns a String containing a specified number of characters from a string.
    '
    ' @param obj Required. String expression from which characters are returned. If there are fewer than length characters in the text (including the character at start), the entire string, starting at start, is returned. If start is greater than the number of characters in string, Mid returns a zero-length string ("").
    ' @param start Required. Long. Character position in string at which the part to be taken begins. If start is greater than the number of characters in string, Mid returns a zero-length string ("").
    ' @param length Required. Long. Number of characters to return. If there are fewer than length characters in the text (including the character at start), all characters from the start position to the end of the string are returned.
    ''
    Public Function Mid6(ByVal obj As Object, ByVal start As Object, ByVal length As Object) As Object
        ' The arguments are checked in order, and the first Null found ends the call. A Null
        ' string returns Null even when start or length could not be converted.
        If CheckIsNull(obj) Then
            Return obj
        End If
        If CheckIsNull(start) Then
            Return start
        End If
        If CheckIsNull(length) Then
            Return length
        End If
        ' Mid6("Hello", 2, 3) is "ell". A length that runs past the end stops at the last
        ' character.
        Return Strings.Mid(CStr(obj), CInt(start), CInt(length))
    End Function

    ''
    ' Returns a String representing the octal value for a number.
    '
    ' @param obj Required. Any valid numeric expression or string expression.
    ''
    Public Function Oct6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then
            Return obj
        End If
        ' Oct6(8) gives "10"; negative integers come out in two's complement as with Hex6.
        Return Conversion.Oct(obj)
    End Function

    ''
    ' Returns a String containing a specified number of characters from the right side of a string.
    '
    ' @param obj Required. String expression from which the rightmost characters are returned. If str contains Nothing, a zero-length string ("") is returned.
    ' @param length Required. Numeric expression indicating how many characters to return. If 0, a zero-length string ("") is returned. If greater than or equal to the number of characters in str, the entire string is returned.
    ''
    Public Function Right6(ByVal obj As Object, ByVal length As Object) As Object
        If CheckIsNull(obj) Then
            Return obj
        End If
        If CheckIsNull(length) Then
            Return length
        End If
        ' Right6("Hello", 3) is "llo". A negative length raises an ArgumentException.
        Return Strings.Right(CStr(obj), CInt(length))
    End Function

    ''
    ' Returns a String containing a copy of a specified string with no trailing spaces.
    '
    ' @param obj Required. Any valid String expression. If string contains Nothing, Nothing is returned.
    ''
    Public Function RTrim6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then
            Return obj
        End If
        Return Strings.RTrim(CStr(obj))
    End Function

    ''
    ' Returns a String consisting of the specified number of spaces.
    '
    ' @param obj Required. The number of spaces you want to appear in the string.
    ''
    Public Function Space6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then
            Return obj
        End If
        ' Space6(3) is three blanks. A negative count raises an ArgumentException, and a
        ' fractional count is rounded half to even by CInt.
        Return Strings.Space(CInt(obj))
    End Function

    ''
    ' Returns a String containing a copy of a specified string with no leading or trailing spaces.
    '
    ' @param obj Required. Any valid String expression. If string contains Nothing, Nothing is returned.
    ''
    Public Function Trim6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then
            Return obj
        End If
        Return Strings.Trim(CStr(obj))
    End Function

    ''
    ' Returns a String that has been converted to uppercase.
    '
    ' @param obj Required. Any valid String expression. If string contains Nothing, Nothing is returned.
    ''
    Public Function UCase6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then
            Return obj
        End If
        Return Strings.UCase(CStr(obj))
    End Function

    ''
    ' Returns the integer portion of a number.
    '
    ' @param obj Required. An "Invalid use of Null" error is raised if obj is Null.
    ''
    Public Function Int6(ByVal obj As Object) As Object
        ' Unlike the string functions, a Null here raises Invalid use of Null instead of being
        ' passed through.
        If CheckIsNull(obj) Then
            VB6Errors.InvalidUseOfNull(Nothing)
        End If
        ' Int rounds toward negative infinity: Int6(-2.5) is -3 and Int6(2.7) is 2.
        Return Conversion.Int(obj)
    End Function

    ''
    ' Returns the integer portion of a number.
    '
    ' @param obj Required. An "Invalid use of Null" error is raised if obj is Null.
    ''
    Public Function Fix6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then
            VB6Errors.InvalidUseOfNull(Nothing)
        End If
        ' Fix truncates toward zero: Fix6(-2.5) is -2. Int6 and Fix6 give different results
        ' only for negative values that are not whole numbers.
        Return Conversion.Fix(obj)
    End Function

    ''
    ' Returns the numbers contained in a string as a numeric value of type Double.
    '
    ' @param obj Required. String expression that contains numbers. An "Invalid use of Null" error is raised if obj is Null.
    ''
    Public Function Val6(ByVal obj As Object) As Double
        If CheckIsNull(obj) Then
            VB6Errors.InvalidUseOfNull(Nothing)
        End If
        ' Val reads up to the first character that cannot belong to a number and ignores
        ' blanks. "12abc" gives 12, " 1 2 " gives 12, "&HFF" gives 255 and "abc" gives 0.
        Return Conversion.Val(obj)
    End Function

    ''
    ' Executes a method of an object, or sets or returns a property of an object.
    '
    ' @param obj Required. Object. The object on which to execute the method or from which to get or set the property specified by ProcName.
    ' @param procName Required. String. String expression containing the name of a property or method of object.
    ' @param callType Required. CallType. Constant of type CallType representing the type of procedure being called.
    ' @param args Required. One or more Object(comma-delimited) arguments to be passed to the procedure being called.
    ''
    Public Function CallByName6(ByVal obj As Object, ByVal ProcName As String, ByVal CallType As CallType, _
                                ByVal Args() As Object) As Object
        ' A Null target raises. The values in Args are passed on as given, without Null checks
        ' or unwrapping.
        If CheckIsNull(obj) Then
            VB6Errors.InvalidUseOfNull(Nothing)
        End If
        Return Microsoft.VisualBasic.CallByName(obj, ProcName, CallType, Args)
    End Function

    ''
    ' <c>FormatCurrency</c> returns an expression formatted as a currency value using the currency
    ' symbol defined in the system control panel.
    '
    ' @param expression Required. Expression to be formatted.
    ' @param numDigitsAfterDecimal Optional. Numeric value indicating how many places to the right of the
    ' decimal are displayed. Default value is –1, which indicates that the computer’s regional settings are
    ' used.
    ' @param includeLeadingDigit Optional. TristateTrue includes the leading digit; TristateFalse doesn't
    ' include the leading digit if the absolute value is less than 1; TristateUseDefault uses the computer’s
    ' regional settings.
    ' @param useParensForNegativeNumbers Optional. TristateTrue places negative values within parentheses;
    ' TristateFalse doesn't; TristateUseDefault uses the computer’s regional settings.
    ' @param groupDigits Optional. TristateTrue uses the group delimiter specified in the computer’s
    ' regional settings; TristateFalse doesn't; TristateUseDefault uses the group settings of the 
    ' computer's regional settings.
    ''
    Public Function FormatCurrency6(ByVal Expression As Object, _
                                    Optional ByVal NumDigitsAfterDecimal As Integer = -1, _
                                    Optional ByVal IncludeLeadingDigit As TriState = TriState.UseDefault, _
                                    Optional ByVal UseParensForNegativeNumbers As TriState = TriState.UseDefault, _
                                    Optional ByVal GroupDigits As TriState = TriState.UseDefault) As String
        ' The result type is String, so Null cannot pass through and raises instead.
        If CheckIsNull(Expression) Then
            VB6Errors.InvalidUseOfNull(Nothing)
        End If
        Return Strings.FormatCurrency(Expression, NumDigitsAfterDecimal, IncludeLeadingDigit, UseParensForNegativeNumbers, GroupDigits)
    End Function

    ''
    ' <c>FormatNumber</c> returns an expression formatted as a number.
    '
    ' @param expression Required. Expression to be formatted.
    ' @param numDigitsAfterDecimal Optional. Numeric value indicating how many places to the right of the
    ' decimal are displayed. Default value is –1, which indicates that the computer’s regional settings are
    ' used.
    ' @param includeLeadingDigit Optional. TristateTrue includes the leading digit; TristateFalse doesn't
    ' include the leading digit if the absolute value is less than 1; TristateUseDefault uses the computer’s
    ' regional settings.
    ' @param useParensForNegativeNumbers Optional. TristateTrue places negative values within parentheses;
    ' TristateFalse doesn't; TristateUseDefault uses the computer’s regional settings.
    ' @param groupDigits Optional. TristateTrue uses the group delimiter specified in the computer’s
    ' regional settings; TristateFalse doesn't; TristateUseDefault uses the group settings of the 
    ' computer's regional settings.
    ''
    Public Function FormatNumber6(ByVal Expression As Object, _
                                  Optional ByVal NumDigitsAfterDecimal As Integer = -1, _
                                  Optional ByVal IncludeLeadingDigit As TriState = TriState.UseDefault, _
                                  Optional ByVal UseParensForNegativeNumbers As TriState = TriState.UseDefault, _
                                  Optional ByVal groupDigits As TriState = TriState.UseDefault) As String
        If CheckIsNull(Expression) Then
            VB6Errors.InvalidUseOfNull(Nothing)
        End If
        Return Strings.FormatNumber(Expression, NumDigitsAfterDecimal, IncludeLeadingDigit, UseParensForNegativeNumbers, groupDigits)
    End Function

    ''
    ' <c>FormatPercent</c> returns an expression formatted as a percentage (multiplied by 100) with a
    ' trailing % character.
    '
    ' @param expression Required. Expression to be formatted.
    ' @param numDigitsAfterDecimal Optional. Numeric value indicating how many places to the right of the
    ' decimal are displayed. Default value is –1, which indicates that the computer’s regional settings are
    ' used.
    ' @param includeLeadingDigit Optional. TristateTrue includes the leading digit; TristateFalse doesn't
    ' include the leading digit if the absolute value is less than 1; TristateUseDefault uses the computer’s
    ' regional settings.
    ' @param useParensForNegativeNumbers Optional. TristateTrue places negative values within parentheses;
    ' TristateFalse doesn't; TristateUseDefault uses the computer’s regional settings.
    ' @param groupDigits Optional. TristateTrue uses the group delimiter specified in the computer’s
    ' regional settings; TristateFalse doesn't; TristateUseDefault uses the group settings of the 
    ' computer's regional settings.
    ''
    Public Function FormatPercent6(ByVal Expression As Object, _
                                    Optional ByVal NumDigitsAfterDecimal As Integer = -1, _
                                    Optional ByVal IncludeLeadingDigit As TriState = TriState.UseDefault, _
                                    Optional ByVal UseParensForNegativeNumbers As TriState = TriState.UseDefault, _
                                    Optional ByVal GroupDigits As TriState = TriState.UseDefault) As String
        If CheckIsNull(Expression) Then
            VB6Errors.InvalidUseOfNull(Nothing)
        End If
        ' The value is multiplied by 100, so 0.256 with one decimal digit gives "25.6%".
        Return Strings.FormatPercent(Expression, NumDigitsAfterDecimal, IncludeLeadingDigit, UseParensForNegativeNumbers, GroupDigits)
    End Function

    ''
    ' Returns a date to which a specified time interval has been added
    '
    ' @param interval The interval you want to add.
    ' @param number The number of intervals you want to add.
    ' @param DateValue Required. Variant or literal representing the date to which interval is added.
    '
    ''
    Public Function DateAdd6(ByVal Interval As DateInterval, ByVal Number As Double, ByVal DateValue As Date) As Date
        ' No Null check is made, because a Date cannot hold Null.
        Return DateAndTime.DateAdd(Interval, Number, DateValue)
    End Function

    ''
    ' Returns a date to which a specified time interval has been added
    '
    ' @param interval Required. String expression that is the interval you want to add. See Settings for the interval.
    ' @param number Required. Double, expression that is the number of intervals you want to add. It can either be positive, for dates in the future, or negative, for dates in the past.
    ' @param dateValue Required. Variant or literal representing the date to which interval is added.
    ' @remark Always returns date type.
    ''
    Public Function DateAdd6(ByVal Interval As String, _
                             ByVal Number As Double, _
                             ByVal DateValue As Object) As Date
        ' A Null date raises instead of passing through, because the result type is Date.
        If CheckIsNull(DateValue) Then
            VB6Errors.InvalidUseOfNull(Nothing)
        End If
        ' CObj selects the Object overload, which also converts a date given as text. Adding
        ' one month to January 31 of a leap year gives February 29, because the day is clamped
        ' to the month's end.
        Return DateAndTime.DateAdd(Interval, Number, CObj(DateValue))
    End Function

    ''
    ' Returns a Long value specifying the number of time intervals between two Dates.
    '
    ' @param Interval Required. The interval you want to use as the unit of time.
    ' @param Date1 Required. Date. First date to use in the calculation.
    ' @param Date2 Required. Date. Second date to use in the calculation.
    ' @param DayOfWeek Optional. A constant that specifies the first day of the week. FirstDayOfWeek.Sunday
    ' @param WeekOfYear Optional. A constant that specifies the first week of the year. FirstWeekOfYear.Jan1
    ''
    Public Function DateDiff6(ByVal Interval As DateInterval, _
                              ByVal Date1 As Date, ByVal Date2 As Date, _
                              Optional ByVal DayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, _
                              Optional ByVal WeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As Long
        ' The result is Date2 minus Date1, so it is negative when Date2 is earlier. Boundaries
        ' are counted: "yyyy" from December 31 to the next January 1 is 1.
        Return DateAndTime.DateDiff(Interval, Date1, Date2, DayOfWeek, WeekOfYear)
    End Function

    ''
    ' Returns a Long value specifying the number of time intervals between two Dates.
    '
    ' @param Interval Required. The interval you want to use as the unit of time.
    ' @param Date1 Required. Date. First date to use in the calculation.
    ' @param Date2 Required. Date. Second date to use in the calculation.
    ' @param DayOfWeek Optional. A constant that specifies the first day of the week. FirstDayOfWeek.Sunday
    ' @param WeekOfYear Optional. A constant that specifies the first week of the year. FirstWeekOfYear.Jan1
    ''
    Public Function DateDiff6(ByVal Interval As String, _
                              ByVal Date1 As Object, ByVal Date2 As Object, _
                              Optional ByVal DayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, _
                              Optional ByVal WeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As Long
        ' Either date being Null raises, because the result type is Long.
        If CheckIsNull(Date1) OrElse CheckIsNull(Date2) Then
            VB6Errors.InvalidUseOfNull(Nothing)
        End If
        Return DateAndTime.DateDiff(Interval, Date1, Date2, DayOfWeek, WeekOfYear)
    End Function

    ''
    ' Returns a specified DateValue component indicated by the Interval argument.
    '
    ' @param Interval Required. The interval you want to use as the unit of time.
    ' @param DateValue Required. Date from we want to extract the time component.
    ' @param FirstDayOfWeekValue Optional. A constant that specifies the first day of the week. FirstDayOfWeek.Sunday
    ' @param FirstWeekOfYearValue Optional. A constant that specifies the first week of the year. FirstWeekOfYear.Jan1
    ''
    Public Function DatePart6(ByVal Interval As DateInterval, ByVal DateValue As Date, _
                              Optional ByVal FirstDayOfWeekValue As FirstDayOfWeek = FirstDayOfWeek.Sunday, _
                              Optional ByVal FirstWeekOfYearValue As FirstWeekOfYear = FirstWeekOfYear.Jan1) As Integer
        ' With the default Sunday as first day, the weekday part of a Sunday is 1.
        Return DateAndTime.DatePart(Interval, DateValue, FirstDayOfWeekValue, FirstWeekOfYearValue)
    End Function

    ''
    ' Returns a specified DateValue component indicated by the Interval argument.
    '
    ' @param Interval Required. The interval you want to use as the unit of time.
    ' @param DateValue Required. Variant. Date from we want to extract the time component.
    ' @param DayOfWeek Optional. A constant that specifies the first day of the week. FirstDayOfWeek.Sunday
    ' @param WeekOfYear Optional. A constant that specifies the first week of the year. FirstWeekOfYear.Jan1
    ''
    Public Function DatePart6(ByVal Interval As String, ByVal DateValue As Object, _
                              Optional ByVal DayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, _
                              Optional ByVal WeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As Integer
        ' A Null date raises, because the result type is Integer.
        If CheckIsNull(DateValue) Then
            VB6Errors.InvalidUseOfNull(Nothing)
        End If
        Return DateAndTime.DatePart(Interval, DateValue, DayOfWeek, WeekOfYear)
    End Function

#End Region

    ''
    ' Checks whether a value is Null in the VB6 sense.
    ' 
    ' @param obj The value to check, taken by reference. If it is Null, it is replaced by
    ' VB6Config.ReturnedNullValue; otherwise a VB6Variant is replaced by its unboxed .Value
    ' @return True if obj was Null, otherwise False
    ''
    Private Function CheckIsNull(ByRef obj As Object) As Boolean
        ' Replacing obj with ReturnedNullValue is how the pass-through functions make Null
        ' their return value, because they return obj right after this call. Those callers
        ' take their own argument ByVal, so only their local copy is replaced.
        If IsNull6(obj) Then
            obj = VB6Config.ReturnedNullValue
            Return True
        End If
        If obj IsNot Nothing AndAlso TypeOf obj Is VB6Variant Then
            ' Only one wrapper level is removed, and only after the Null test, so a VB6Variant
            ' holding Null has already been caught above. The library functions below then
            ' receive the plain value.
            obj = CType(obj, VB6Variant).Value
        End If
        Return False
    End Function

    ''
    ' This function returns the value of a VB6Variant containing a value or an object
    ' that represents a VB6Variant.
    '
    ' @param value The value or object to unwrap.
    '
    ' @return The value contained by a VB6Variant or an IVB6FixedString, the text of a
    ' StringBuilder6, or the value itself for any other object.
    ''
    Public Function GetVB6VariantValue(ByVal value As Object) As Object
        ' Nothing in gives Nothing out, which CVarArray6 relies on.
        If value Is Nothing Then
            Return Nothing
        ElseIf TypeOf value Is VB6Variant Then
            ' Only one level is unwrapped, so a VB6Variant wrapping another VB6Variant returns
            ' the inner wrapper.
            Return CType(value, VB6Variant).Value
        ElseIf TypeOf value Is IVB6FixedString Then
            Return CType(value, IVB6FixedString).Value
        ElseIf TypeOf value Is StringBuilder6 Then
            Return CType(value, StringBuilder6).ToString
        Else
            ' Every other value, including DBNull and arrays, comes back unchanged.
            Return value
        End If
    End Function

#End Region

End Module
