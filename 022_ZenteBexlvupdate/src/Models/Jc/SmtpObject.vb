' SMTP settings that round-trip through a jCollection. The constructor that takes an ADOField and
' JcFrom read the field's value as an imported string. JcTo builds a new collection under the same
' key names, so its output uses the keys that JcFrom expects.
Imports DorteTia.LightODBC
Imports ZenteBex.JColDLL

Namespace Models.Jc
Public Class SmtpObject
    Implements IJc

    Const ColAuthMethod As String = "AuthMethod"
    Const ColEncryptType As String = "EncryptType"
    Const ColFromAddress As String = "FromAddress"
    Const ColFromName As String = "FromName"
    Const ColSmtpHost As String = "SmtpHost"
    Const ColSmtpPort As String = "SmtpPort"
    Const ColTimeOut As String = "TimeOut"

    Public AuthMethod As String
    Public EncryptType As String
    Public FromAddress As String
    Public FromName As String
    Public SmtpHost As String
    Public SmtpPort As String
    Public TimeOut As Integer

    Public Sub New()

    End Sub


    ''' <summary>
    ''' Leaves the object filled in by JcFrom. The parameterless constructor leaves every field at
    ''' its default.
    ''' </summary>
    Public Sub New(from As ADOField)
        JcFrom(from)
    End Sub


    Public Sub JcFrom(from As ADOField) Implements IJc.JcFrom
        Dim jc As New jCollection
        ' The field value is converted with CStr and imported as text, so the column must hold a
        ' string form of a collection.
        jc.importString(CStr(from.Value))

        AuthMethod = jc.qi(ColAuthMethod).st
        EncryptType = jc.qi(ColEncryptType).st
        FromAddress = jc.qi(ColFromAddress).st
        FromName = jc.qi(ColFromName).st
        SmtpHost = jc.qi(ColSmtpHost).st
        SmtpPort = jc.qi(ColSmtpPort).st
        ' TimeOut is the only Integer setting. It is read through a different accessor than the
        ' string fields and written with AddInt, while SmtpPort stays a string both ways.
        TimeOut = jc.qi(ColTimeOut).i
    End Sub

    Public Function JcTo() As JColDLL.jCollection Implements IJc.JcTo
        Dim jc As New jCollection

        jc.AddString(ColAuthMethod, AuthMethod)
        jc.AddString(ColEncryptType, EncryptType)
        jc.AddString(ColFromAddress, FromAddress)
        jc.AddString(ColFromName, FromName)
        jc.AddString(ColSmtpHost, SmtpHost)
        jc.AddString(ColSmtpPort, SmtpPort)
        jc.AddInt(ColTimeOut, TimeOut)
        Return jc
    End Function

End Class
End Namespace
