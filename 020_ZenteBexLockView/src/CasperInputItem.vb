' Describes one input field, with a 128-character description and a 32-character mask kept as
' fixed-width buffers. Callers read and write them only through properties that pass each value
' through VB6FixedString.Truncate at the declared width.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library

<StructLayout(LayoutKind.Sequential)> _
Friend Structure CasperInputItem
    Public InputType As Integer
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> Private m_Description As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Private m_Mask As String
    Public BlankChar As Integer

    Public Sub New(dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        ' These widths must match SizeConst on the fields, or the marshaled layout no longer fits.
        m_Description = VB6FixedString.GetEmptyBuffer(128)
        m_Mask = VB6FixedString.GetEmptyBuffer(32)
    End Sub

    Public Property Description() As String
        Get
            ' Reads pass the null character to Truncate, while writes pass a space.
            Return VB6FixedString.Truncate(m_Description, 128, ControlChars.NullChar)
        End Get
        Set(value As String)
            m_Description = VB6FixedString.Truncate(value, 128, " "c)
        End Set
    End Property

    Public Property Mask() As String
        Get
            Return VB6FixedString.Truncate(m_Mask, 32, ControlChars.NullChar)
        End Get
        Set(value As String)
            m_Mask = VB6FixedString.Truncate(value, 32, " "c)
        End Set
    End Property

End Structure
