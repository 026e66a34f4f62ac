' Maps one service provider: its name, type, login, URL and a required MiscObj string.
Imports System.ComponentModel.DataAnnotations

Public Class ServiceProvider

    <Key>
    Public Property ProviderID As Integer
    <Required>
    <StringLength(50)>
    Public Property ProviderName As String
    <Required>
    <StringLength(20)>
    Public Property ProviderType As String
    <Required>
    <StringLength(30)>
    Public Property LoginName As String
    <Required>
    <StringLength(50)>
    Public Property LoginPW As String
    ''' <summary>
    ''' MiscObj is required but has no StringLength, so no length limit is declared.
    ''' </summary>
    <Required>
    Public Property MiscObj As String
    <Required>
    <StringLength(150)>
    Public Property URL As String

End Class
