Option Explicit On
Option Strict On

Imports DorteTia.VB6Library.VB6Errors
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO

''' <summary>
''' Provides permanent storage for control properties. You can use the PropertyBag6 object to store a control's property settings.
''' </summary>
''' <remarks>
''' This class is provided for informative purposes only.
''' </remarks>
<VB6Object("VBRUN.PropertyBag")> _
Public Class VB6PropertyBag

    Public Properties As New StringDictionary(Of Object)

    ''' <summary>
    ''' Reads a value from the property bag.
    ''' </summary>
    ''' <param name="name">Name of the property to read within property bag.</param>
    ''' <param name="defaultValue">The value to be read from the property bag if the property is not yet set.</param>
    ''' <returns>Returns a Variant with the value of the specified property.</returns>
    Public Function ReadProperty(ByVal name As String, Optional ByVal defaultValue As Object = Nothing) As Object
        Dim val As Object = Nothing
        If Properties.TryGetValue(name, val) Then
            Return val
        Else
            Return defaultValue
        End If
    End Function

    ''' <summary>
    ''' Writes a new entry into the property bag.
    ''' </summary>
    ''' <param name="name">Name of the property to write within property bag. Setting can not be larger than 65535 characters.</param>
    ''' <param name="value">Value of the property.</param>
    ''' <param name="defaultValue">The value to be written into the property bag if the property is not yet set.</param>
    Public Sub WriteProperty(ByVal name As String, ByVal value As Object, Optional ByVal defaultValue As Object = Nothing)
        If Not (value Is Nothing AndAlso defaultValue Is Nothing) AndAlso (value Is Nothing OrElse Not value.Equals(defaultValue)) Then
            Properties(name) = value
        ElseIf Properties.ContainsKey(name) Then
            Properties.Remove(name)
        End If
    End Sub

    ''' <summary>
    ''' Gets or sets the contents of the property bag used to store and retrieve the persistent properties of a control.
    ''' Alterations to this property do not invoke the OnWriteProperties or OnReadProperties events.
    ''' </summary>
    ''' <value>The property must be initialized as a Variant. The property bag cannot store more than 65,535 characters.</value>
    Public Property Contents() As Object
        Get
            Dim mem As New MemoryStream
            Dim fmt As New BinaryFormatter
            fmt.Serialize(mem, Properties)
            Return mem.ToArray
        End Get
        Set(ByVal value As Object)
            Dim buf As Byte() = TryCast(value, Byte())
            If buf Is Nothing Then VB6Errors.TypeMismatch(Nothing)
            Dim mem As New MemoryStream(buf)
            ' Only the types that Contents writes are read back (see ContentsBinder).
            Dim fmt As New BinaryFormatter With {.Binder = New ContentsBinder()}
            Properties = DirectCast(fmt.Deserialize(mem), StringDictionary(Of Object))
        End Set
    End Property

    ''' <summary>
    ''' Binds the types that Contents writes: the dictionary, its comparer and entries, and the
    ''' property values that reach a binder (enums, colors, fonts). Numbers, strings, dates and
    ''' arrays of them are read without one. Any other type raises a SerializationException.
    ''' </summary>
    Private Class ContentsBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        Private Shared ReadOnly BagTypes As Type() = {GetType(StringDictionary(Of Object)), New StringDictionary(Of Object)().Comparer.GetType(), GetType(KeyValuePair(Of String, Object)), GetType(Color), GetType(Font)}

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim t As Type = Type.GetType(typeName & ", " & assemblyName, False)
            If t Is Nothing OrElse Not (t.IsEnum OrElse Array.IndexOf(BagTypes, t) >= 0) Then
                Throw New System.Runtime.Serialization.SerializationException("A property bag holds no " & typeName)
            End If
            Return t
        End Function
    End Class

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6PropertyBag
        Return VB6Variant.ConvertToType(Of VB6PropertyBag)(var)
    End Operator
    Public Shared Widening Operator CType(ByVal obj As VB6PropertyBag) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6PropertyBag)(obj)
    End Operator

End Class
