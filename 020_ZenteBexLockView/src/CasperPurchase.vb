' Carries purchase settings, with SiteKey and ErrorMessage kept as fixed-width buffers of 32 and
' 1000 characters. Currency, Url, Email and Subject are ordinary strings. Access to the fixed
' fields goes through properties that fit values to the declared width, so New(True) must allocate
' both buffers first.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library

<StructLayout(LayoutKind.Sequential)> _
Friend Structure CasperPurchase
    Dim Currency As String
    Dim Url As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Private m_SiteKey As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1000)> Private m_ErrorMessage As String
    Dim Email As String
    Dim Subject As String

    Public Sub New(dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        m_SiteKey = VB6FixedString.GetEmptyBuffer(32)
        ' The 1000 here, in the property, and in SizeConst must stay equal for the layout to hold.
        m_ErrorMessage = VB6FixedString.GetEmptyBuffer(1000)
    End Sub


    Public Property SiteKey() As String
        Get
            Return VB6FixedString.Truncate(m_SiteKey, 32, ControlChars.NullChar)
        End Get
        Set(value As String)
            m_SiteKey = VB6FixedString.Truncate(value, 32, " "c)
        End Set
    End Property


    Public Property ErrorMessage() As String
        Get
            Return VB6FixedString.Truncate(m_ErrorMessage, 1000, ControlChars.NullChar)
        End Get
        Set(value As String)
            ' Truncate receives the width of 1000 and a space fill character on write.
            m_ErrorMessage = VB6FixedString.Truncate(value, 1000, " "c)
        End Set
    End Property

End Structure
