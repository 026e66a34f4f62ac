Imports DorteTia.VB6Library

''' <summary>
''' Collection of installed printers
''' </summary>
<VB6ObjectAttribute("VB.Printers", DefaultMember:="Item",
 DependsOnAssemblies:="Microsoft.VisualBasic.PowerPacks.Vs.dll",
 Priority:=10)> _
Public Class VB6PrintersPP
    Inherits VB6ReadOnlyCollection(Of VB6PrinterPP)

    Public Sub New()
        Refresh()
    End Sub

    ''' <summary>
    ''' Created before the constructor calls Refresh and bound at once to the system default.
    ''' Refresh never replaces it, so it keeps that printer unless its TrackDefault is set.
    ''' </summary>
    Dim m_Default As New VB6PrinterPP()

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    ReadOnly Property [Default]() As VB6PrinterPP
        Get
            Return m_Default
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the collection from the printers installed on the system
    ''' </summary>
    Shadows Sub Refresh()
        ' Cleared first so repeated calls rebuild the list instead of appending duplicates.
        MyBase.Clear()
        Dim printerName As String
        Dim printer As VB6PrinterPP
        For Each printerName In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            ' Each entry holds only the name and is keyed by it. No printer object is created
            ' until the entry is used.
            printer = New VB6PrinterPP(printerName)
            MyBase.Add(printerName, printer)
        Next
    End Sub

    ''' <summary>
    ''' Future support for type safety
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6PrintersPP
        Return VB6Variant.ConvertToType(Of VB6PrintersPP)(var)
    End Operator

    ''' <summary>
    ''' Future support for type safety
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6PrintersPP) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6PrintersPP)(obj)
    End Operator
End Class
