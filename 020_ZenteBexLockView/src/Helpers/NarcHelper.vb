' Holds a fixed color palette keyed by drug type ID from 1 to 9, with NarcColor pairing each ID
' with its display color.
Namespace Helpers
Public Module NarcHelper

    ''' <summary>
    ''' IDs outside 1 to 9 have no entry in this list, and ID 9 maps to pure white.
    ''' </summary>
    Public ReadOnly NarcColors As New List(Of NarcColor) From {
        New NarcColor() With {.DrugTypeID = 1, .Color = Color.FromArgb(29, 193, 221)},
        New NarcColor() With {.DrugTypeID = 2, .Color = Color.FromArgb(237, 116, 34)},
        New NarcColor() With {.DrugTypeID = 3, .Color = Color.FromArgb(133, 50, 154)},
        New NarcColor() With {.DrugTypeID = 4, .Color = Color.FromArgb(58, 174, 42)},
        New NarcColor() With {.DrugTypeID = 5, .Color = Color.FromArgb(252, 220, 0)},
        New NarcColor() With {.DrugTypeID = 6, .Color = Color.FromArgb(197, 182, 131)},
        New NarcColor() With {.DrugTypeID = 7, .Color = Color.FromArgb(135, 139, 140)},
        New NarcColor() With {.DrugTypeID = 8, .Color = Color.FromArgb(238, 178, 202)},
        New NarcColor() With {.DrugTypeID = 9, .Color = Color.FromArgb(255, 255, 255)}
    }

End Module

Public Class NarcColor
    Public Property Color As Color
    Public Property DrugTypeID As Integer
End Class
End Namespace
