''' <summary>
''' A flash device seen as numbered blocks of equal size (jFlash holds one in memory); the viewers
''' attach to it and follow its blockChanged event.
''' </summary>
Public Interface ijFlash
    Inherits IDisposable

    Class blockChangedArgs
        Inherits EventArgs
        Public ReadOnly kind As Integer
        Public ReadOnly block As Integer
        Public ReadOnly startOfs As Integer
        Public ReadOnly length As Integer
        Public ReadOnly data As Byte()
        Public Sub New(kind As Integer, block As Integer, startOfs As Integer, length As Integer, data As Byte())
            Me.kind = kind : Me.block = block : Me.startOfs = startOfs : Me.length = length : Me.data = data
        End Sub
    End Class

    Event blockChanged(sender As Object, e As blockChangedArgs)
    Event Disposing(sender As Object, e As EventArgs)
    ReadOnly Property blockSize As Integer
    ReadOnly Property numBlocks As Integer
    Sub readBlock(block As Integer, blockOfs As Integer, numBytes As Integer, dat As Byte(), datOfs As Integer)
    Sub eraseBlock(block As Integer)
    Sub writeBlock(block As Integer, startOfs As Integer, length As Integer, dat As Byte(), datOfs As Integer)
    Sub magicWriteBlock(block As Integer, startOfs As Integer, length As Integer, dat As Byte(), datOfs As Integer)
    Sub magicFillBlock(block As Integer, startOfs As Integer, length As Integer, val As Integer)
    Function isBlank(block As Integer) As Boolean
    Function readByte(block As Integer, blockoffset As Integer) As Integer
    Function readWord(block As Integer, blockoffset As Integer) As Integer
End Interface
