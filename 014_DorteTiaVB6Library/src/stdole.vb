Imports System.Runtime.InteropServices
Imports System

Public Class stdole

    ''' <summary>
    ''' Each option is its own bit above a zero default.
    ''' </summary>
    <VB6Object("stdole.LoadPictureConstants")> _
    Public Enum LoadPictureConstants
        [Default] = &H0     ' Default action
        Monochrome = &H1    ' Load image in monochrome
        VgaColor = &H2      ' Load in 16 or 256 colors
        Color = &H4         ' Load in 24-bit color
    End Enum

    ''' <summary>
    ''' Gray is 2 here, whereas Scripting.Tristate uses negative numbers.
    ''' </summary>
    <VB6Object("stdole.OLE_TRISTATE")> _
    Public Enum OLE_TRISTATE
        [Unchecked] = 0     ' Condition is false.
        [Checked] = 1       ' Condition is true.
        [Gray] = 2          ' Condition is unknown.
    End Enum
End Class
