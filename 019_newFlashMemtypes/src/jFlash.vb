''' <summary>
''' Emulates flash memory in RAM as numBlocks byte arrays of blockSize bytes each, every one
''' starting at 255 and flagged blank. writeBlock can only clear bits by ANDing, eraseBlock sets a
''' block back to 255, and the magic methods overwrite or fill bytes directly. eraseBlock,
''' writeBlock and magicWriteBlock raise blockChanged with the block number, the byte range and the
''' block's array; Dispose raises Disposing. The blank flags follow the calls made, not the byte
''' contents.
''' </summary>
Public Class jFlash
    Implements ijFlash

    Public Event blockChanged As ijFlash.blockChangedEventHandler Implements ijFlash.blockChanged
    Public Event Disposing As ijFlash.DisposingEventHandler Implements ijFlash.Disposing

    Private datablocks As Byte()()
    Private _isblank As Boolean()
    Private ReadOnly _blockSize As Integer
    Private ReadOnly _numBlocks As Integer
    Private blankBlock As Byte()
    Private disposedValue As Boolean = False

    Public ReadOnly Property blockSize As Integer Implements ijFlash.blockSize
        Get
            Return _blockSize
        End Get
    End Property

    Public ReadOnly Property numBlocks As Integer Implements ijFlash.numBlocks
        Get
            Return _numBlocks
        End Get
    End Property

    Public Sub readBlock(ByVal block As Integer, ByVal blockOfs As Integer, ByVal numBytes As Integer, ByVal dat As Byte(), ByVal datOfs As Integer) Implements ijFlash.readBlock
        Array.Copy(datablocks(block), blockOfs, dat, datOfs, numBytes)
    End Sub

    ''' <summary>
    ''' Restores every byte to 255 and sets the blank flag, then raises blockChanged with kind 1
    ''' covering the whole block.
    ''' </summary>
    Public Sub eraseBlock(ByVal block As Integer) Implements ijFlash.eraseBlock
        Array.Copy(blankBlock, datablocks(block), _blockSize)
        _isblank(block) = True
        Dim args As New ijFlash.blockChangedArgs(1, block, 0, _blockSize, datablocks(block))
        RaiseEvent blockChanged(Me, args)
    End Sub

    ''' <summary>
    ''' Each byte is combined with AND, so bits can only go from 1 to 0 until the block is erased:
    ''' an existing &amp;HF0 written with &amp;H3C becomes &amp;H30. The blank flag is cleared even
    ''' for a zero length.
    ''' </summary>
    Public Sub writeBlock(ByVal block As Integer, ByVal startOfs As Integer, ByVal length As Integer, ByVal dat As Byte(), ByVal datOfs As Integer) Implements ijFlash.writeBlock
        _isblank(block) = False
        Dim args As ijFlash.blockChangedArgs
        Dim i As Integer
        For i = 0 To length - 1
            datablocks(block)(startOfs + i) = datablocks(block)(startOfs + i) And dat(datOfs + i)
        Next
        args = New ijFlash.blockChangedArgs(0, block, startOfs, length, datablocks(block))
        RaiseEvent blockChanged(Me, args)
    End Sub

    ''' <summary>
    ''' Bytes are overwritten directly, so bits can also go from 0 to 1. The event uses kind 0, as
    ''' in writeBlock.
    ''' </summary>
    Public Sub magicWriteBlock(ByVal block As Integer, ByVal startOfs As Integer, ByVal length As Integer, ByVal dat As Byte(), ByVal datOfs As Integer) Implements ijFlash.magicWriteBlock
        _isblank(block) = False
        Dim args As ijFlash.blockChangedArgs
        Dim i As Integer
        For i = 0 To length - 1
            datablocks(block)(startOfs + i) = dat(datOfs + i)
        Next
        args = New ijFlash.blockChangedArgs(0, block, startOfs, length, datablocks(block))
        RaiseEvent blockChanged(Me, args)
    End Sub

    Public Sub magicFillBlock(ByVal block As Integer, ByVal startOfs As Integer, ByVal length As Integer, ByVal val As Integer) Implements ijFlash.magicFillBlock
        ' CByte throws OverflowException for val outside 0 to 255. A fill with 255 leaves the
        ' blank flag as it was, and no blockChanged event is raised.
        Dim fillByte As Byte = CByte(val)
        If val <> 255 Then
            _isblank(block) = False
        End If
        For i As Integer = 0 To length - 1
            datablocks(block)(startOfs + i) = fillByte
        Next
    End Sub

    Public Function isBlank(ByVal block As Integer) As Boolean Implements ijFlash.isBlank
        Return _isblank(block)
    End Function

    Public Function readByte(ByVal block As Integer, ByVal blockoffset As Integer) As Integer Implements ijFlash.readByte
        Return datablocks(block)(blockoffset)
    End Function

    Public Function readWord(ByVal block As Integer, ByVal blockoffset As Integer) As Integer Implements ijFlash.readWord
        ' Little-endian: bytes &H34 then &H12 give &H1234.
        Return datablocks(block)(blockoffset) + (CInt(datablocks(block)(blockoffset + 1)) << 8)
    End Function

    Public Sub New(ByVal numBlocks As Integer, ByVal blockSize As Integer)
        ' Every block starts as a copy of blankBlock, all 255, and is flagged blank.
        ReDim datablocks(numBlocks - 1)
        ReDim _isblank(numBlocks - 1)
        ReDim blankBlock(blockSize - 1)
        For i As Integer = 0 To blockSize - 1
            blankBlock(i) = 255
        Next
        _blockSize = blockSize
        _numBlocks = numBlocks
        For block As Integer = 0 To numBlocks - 1
            datablocks(block) = New Byte(blockSize - 1) {}
            Array.Copy(blankBlock, datablocks(block), blockSize)
            _isblank(block) = True
        Next
    End Sub

    Protected Overridable Sub Dispose(ByVal isDisposing As Boolean)
        If Not disposedValue Then
            If isDisposing Then
                RaiseEvent Disposing(Me, EventArgs.Empty)
            End If
        End If
        ' Disposing is raised only on the first call that passes isDisposing True.
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
