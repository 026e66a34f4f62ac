' Holds a fixed set of equal-sized byte blocks in memory, copies whole blocks to and from caller
' buffers at an offset, and raises blockChanged with the block index after each write.
Imports System.IO.Ports

Public Class jDataDevice
    Private datablocks As Byte()()
    Private ReadOnly blockSize As Integer
    Private ReadOnly blockCount As Integer
    Public Event blockChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Copies exactly blockSize bytes, so the buffer must hold at least offset plus blockSize bytes
    ''' or Array.Copy throws.
    ''' </summary>
    Public Sub readBlock(ByVal block As Integer, ByVal dat() As Byte, ByVal offset As Integer)
        Array.Copy(datablocks(block), 0, dat, offset, blockSize)
    End Sub
    Public Sub writeBlock(ByVal block As Integer, ByVal dat() As Byte, ByVal offset As Integer)
        Dim jevt As New jdEventArgs
        Array.Copy(dat, offset, datablocks(block), 0, blockSize)
        jevt.block = block
        ' Raised after the copy, so handlers that read this block see the new data.
        RaiseEvent blockChanged(Me, jevt)
    End Sub

    Sub New(ByVal numBlocks As Integer, ByVal blockSize As Integer)
        ReDim datablocks(numBlocks - 1)
        Me.blockSize = blockSize
        Me.blockCount = numBlocks
        For i As Integer = 0 To numBlocks - 1
            ' Each block is its own array, so New(4, 512) gives four blocks of 512 bytes.
            ReDim datablocks(i)(blockSize - 1)
        Next
    End Sub

    Public ReadOnly Property numBlocks As Integer
        Get
            Return blockCount
        End Get
    End Property

    Public ReadOnly Property blockLength As Integer
        Get
            Return blockSize
        End Get
    End Property

    Class jdEventArgs
        Inherits EventArgs

        Public block As Integer
    End Class
End Class
