' Holds the data for migrated VB properties and for binary resources bound for a ResX file.
' VBPropertyData gathers the Get, Let and Set accessors of one property and derives its modifier.
' VBResource fills in the ResX type and MIME type when none is given, and ResourceDictionary keys
' resources by name.
Imports System.Collections.Generic
Imports System.Drawing

Public Class VBPropertyData
    Public Symbol As VBSymbol
    Public GetSymbol As VBSymbol
    Public LetSymbol As VBSymbol
    Public SetSymbol As VBSymbol
    Public GetCode As String = ""
    Public LetCode As String = ""
    Public SetCode As String = ""
    Public RequiresGetSetMethods As Boolean

    Public Sub New(ByVal symbol As VBSymbol)
        Me.Symbol = symbol
    End Sub

    ''' <summary>
    ''' With considerPublicProcsOnly True, non-public accessors are ignored, so a public Get plus a
    ''' private Let gives "ReadOnly ". With no accessors counted, the result is "". The trailing
    ''' space lets callers prefix the result directly.
    ''' </summary>
    Public Function GetModifiersText(considerPublicProcsOnly As Boolean) As String
        Dim hasGet As Boolean = GetSymbol IsNot Nothing AndAlso (GetSymbol.IsPublic OrElse Not considerPublicProcsOnly)
        Dim hasLet As Boolean = LetSymbol IsNot Nothing AndAlso (LetSymbol.IsPublic OrElse Not considerPublicProcsOnly)
        Dim hasSet As Boolean = SetSymbol IsNot Nothing AndAlso (SetSymbol.IsPublic OrElse Not considerPublicProcsOnly)
        If hasGet AndAlso Not hasLet AndAlso Not hasSet Then Return "ReadOnly "
        If Not hasGet AndAlso (hasLet OrElse hasSet) Then Return "WriteOnly "
        Return ""
    End Function

End Class

Public Class VBResource

    Public ReadOnly Name As String
    Public Value As Byte()
    Public Type As System.Type
    ''' <summary>
    ''' Note: Required to be "System.Drawing.Bitmap, System.Drawing" for VS tooling to properly parse resource
    ''' </summary>
    Public ResXType As String
    Public MimeType As String

    ''' <param name="mimeType">Must be one of 
    ''' - application/x-microsoft.net.object.binary.base64
    ''' - application/x-microsoft.net.object.soap.base64
    ''' - application/x-microsoft.net.object.bytearray.base64</param>
    Public Sub New(name As String, value As Byte(), type As System.Type, Optional resXtype As String = Nothing, Optional mimeType As String = Nothing)
        If resXtype Is Nothing Then
            ' Any Image subclass, such as Bitmap, maps to the Bitmap ResX type, while Icon must
            ' match exactly. Other types leave ResXType Nothing.
            If GetType(Image).IsAssignableFrom(type) Then
                resXtype = "System.Drawing.Bitmap, System.Drawing"
            ElseIf type Is GetType(Icon) Then
                resXtype = "System.Drawing.Icon, System.Drawing"
            End If
        End If
        ' An omitted MIME type defaults to the byte-array encoding.
        If mimeType Is Nothing Then
            mimeType = "application/x-microsoft.net.object.bytearray.base64"
        End If
        Me.Name = name
        Me.Value = value
        Me.Type = type
        Me.ResXType = resXtype
        Me.MimeType = mimeType
    End Sub

End Class

'''<summary>
''' Key is the resource name without path (samething as resource name)
'''</summary>
Public Class ResourceDictionary
    Inherits Dictionary(Of String, VBResource)
End Class
