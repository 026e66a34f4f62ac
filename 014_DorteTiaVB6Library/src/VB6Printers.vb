Option Explicit On
Option Strict On

Imports System.Drawing.Printing
Imports Microsoft.Win32

''' <summary>
''' Provides collection of printers in the system and context information on the default printer and on available printers.
''' </summary>
<VB6Object("VB.Printers", DefaultMember:="Item")> _
Public Class VB6Printers
    Inherits VB6ReadOnlyCollection(Of VB6Printer)

    Private m_Default As New VB6Printer

    Public Sub New()
        Refresh()
    End Sub

    ''' <summary>
    ''' Gets a Printer object that represents the default printer in the system.
    ''' </summary>
    ''' <returns>Returns a Printer object that represents the default printer in the system.</returns>
    Public ReadOnly Property [Default]() As VB6Printer
        Get
            Return m_Default
        End Get
    End Property

    ''' <summary>
    ''' Checks and refreshes the list of active printers in the system.
    ''' </summary>
    Public Sub Refresh()
        Clear()

        Dim P As VB6Printer
        For Each S As String In PrinterSettings.InstalledPrinters
            P = New VB6Printer(S)
            Add(S, P)
        Next

        VB6Methods.m_Printers6 = Nothing
    End Sub

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Printers
        Return VB6Variant.ConvertToType(Of VB6Printers)(var)
    End Operator
    Public Shared Widening Operator CType(ByVal obj As VB6Printers) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Printers)(obj)
    End Operator

End Class
