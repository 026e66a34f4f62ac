' Splits a packet string by fixed character positions into a local ID, a report byte and the
' trailing drug-state text. The whole input stays in Original. Each part is set only when the
' string is long enough, and any other part stays Nothing.
Namespace Models.NarcId
Public Class DrugStatePacket
    Public Const KeyByte As String = "02"
    Public Const BitPresent As Byte = 1
    Public Const BitTamper As Byte = 2

    Private _Original As String
    Private _LocalId As String
    Private _ReportByte As String
    Private _DrugStates As String

    Public ReadOnly Property Original As String
        Get
            Return _Original
        End Get
    End Property

    Public ReadOnly Property LocalId As String
        Get
            Return _LocalId
        End Get
    End Property
    Public ReadOnly Property ReportByte As String
        Get
            Return _ReportByte
        End Get
    End Property

    Public ReadOnly Property DrugStates As String
        Get
            Return _DrugStates
        End Get
    End Property

    ''' <summary>
    ''' For "AAAABBBBCCDD", LocalId is "BBBB", ReportByte is "CC" and DrugStates is "DD". A
    ''' 9-character string sets only LocalId. A null argument throws when its Length is read.
    ''' </summary>
    Public Sub New(str As String)
        _Original = str
        If str.Length >= 8 Then _LocalId = str.Substring(4, 4)
        If str.Length >= 10 Then _ReportByte = str.Substring(8, 2)
        If str.Length > 10 Then _DrugStates = str.Substring(10)
    End Sub
End Class
End Namespace
