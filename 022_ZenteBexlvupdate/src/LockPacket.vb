''' <summary>
''' Holds four two-character string codes, "01" through "04", as shared constants.
''' </summary>
Public Class LockPacket
    Public Const DrugDetail As String = "01"
    Public Const DrugState As String = "02"
    Public Const ShiftChange As String = "03"
    Public Const Fate As String = "04"
End Class
