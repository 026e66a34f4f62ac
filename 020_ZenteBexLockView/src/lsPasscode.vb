' Entity pairing a lock serial with a passcode of up to 64 characters; both columns form the key,
' so one lock may hold several passcodes.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema


Public Class lsPasscode
    Public Sub New()

    End Sub

    <Key()>
    <Column(Order:=0)>
    <StringLength(50)>
    Public Property LockSN As String
    <Key()>
    <Column(Order:=1)>
    <StringLength(64)>
    Public Property Passcode As String
End Class
