' Holds the default values for the purchase and payment fields as one value type with sequential
' layout for marshaling. Its CustomInputs array marshals as a fixed block of 11 BSTRs. The
' New(True) constructor allocates that array, because a structure cannot have a parameterless
' constructor of its own. Clone gives the copy its own array instead of sharing the original's.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library

<StructLayout(LayoutKind.Sequential)> _
Friend Structure CasperFieldDefaults
    Implements ICloneable
    Public PaymentMethod As Integer
    Public EmailAddress As String
    Public CreditCardType As Integer
    Public CreditCardNumber As String
    Public CreditCardName As String
    Public CreditCardMonth As Integer
    Public CreditCardYear As Integer
    Public FirstName As String
    Public LastName As String
    Public Company As String
    Public Address1 As String
    Public Address2 As String
    Public City As String
    Public State As String
    Public PostalCode As String
    Public Country As String
    Public PhoneNumber As String
    Public FaxNumber As String
    Public SerialNumber As String
    Public SendMethod As Integer
    Public ProductIndex As Integer
    <MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.BStr, SizeConst:=11)> _
    Dim CustomInputs As String()
    Public CVN As String

    Public Sub New(dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        ' An upper bound of 10 gives indices 0 to 10, which is the 11 elements SizeConst declares.
        ReDim CustomInputs(10)
    End Sub

    Public Function Clone() As CasperFieldDefaults
        ' Assigning Me copies every field, but CustomInputs would still point at the same array,
        ' so the next line replaces it.
        Clone = Me
        Clone.CustomInputs = VB6Support.CloneArray6(CustomInputs, False)
    End Function

    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Me.Clone()
    End Function

End Structure
