' Converters that show integer codes as readable names in a fixed drop-down list. Each converter
' reads one shared code-to-name dictionary on ScanParamsForm (SpSession or SpSearchMode). The
' dictionary's values become the list, ConvertTo looks up a code to get its name, and ConvertFrom
' searches by name to get the code back. The two classes differ only in which dictionary they
' read.
Imports System.ComponentModel
Imports DorteTia.VBLibrary

Namespace View.Forms

Public Class SessionConverter
    Inherits StringConverter

    ''' <summary>
    ''' Builds the list from the dictionary values in enumeration order; the keys stay hidden until
    ''' ConvertFrom recovers them.
    ''' </summary>
    Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim d As Dictionary(Of Integer, String) = ScanParamsForm.SpSession
        Dim values = d.Select(Function(e) e.Value).ToArray()
        Return New TypeConverter.StandardValuesCollection(values)
    End Function

    Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' True limits the editor to the listed names and does not accept free text.
    ''' </summary>
    Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
        Return sourceType Is GetType(String)
    End Function

    Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object) As Object
        Try
            ' Reverse lookup by value. If no name matches, FirstOrDefault returns a default pair,
            ' so the result is key 0, not the base conversion. Only an exception, such as the
            ' dictionary being Nothing, reaches the base call. If names repeat, the first pair in
            ' enumeration order wins.
            Return ScanParamsForm.SpSession.FirstOrDefault(Function(e) e.Value = value).Key
        Catch ex As Exception
        End Try
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
        Return destinationType Is GetType(String)
    End Function

    Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object
        Try
            ' An unknown key throws KeyNotFoundException and a non-numeric value fails CInt; both
            ' fall through to the base StringConverter.
            Return ScanParamsForm.SpSession.Item(CInt(value))
        Catch ex As Exception
        End Try
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class

''' <summary>
''' Same scheme as SessionConverter but reads ScanParamsForm.SpSearchMode; an unmatched name
''' likewise converts to key 0.
''' </summary>
Public Class SearchModeConverter
    Inherits StringConverter

    Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim d As Dictionary(Of Integer, String) = ScanParamsForm.SpSearchMode
        Dim values = d.Select(Function(e) e.Value).ToArray()
        Return New TypeConverter.StandardValuesCollection(values)
    End Function

    Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
        Return sourceType Is GetType(String)
    End Function

    Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object) As Object
        Try
            Return ScanParamsForm.SpSearchMode.FirstOrDefault(Function(e) e.Value = value).Key
        Catch ex As Exception
        End Try
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
        Return destinationType Is GetType(String)
    End Function

    Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object
        Try
            Return ScanParamsForm.SpSearchMode.Item(CInt(value))
        Catch ex As Exception
        End Try
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class

End Namespace
