''' <summary>011 VB6TALBarCd as frmManufacturer prints its labels: the Picture of a Message reads back
''' as the same message.</summary>
Public Class BarcodeTests

    Private Shared Function Decode(picture As Image, format As ZXing.BarcodeFormat) As String
        Dim reader As New ZXing.BarcodeReader()
        reader.Options.PossibleFormats = New List(Of ZXing.BarcodeFormat) From {format}
        reader.Options.TryHarder = True
        Dim result = reader.Decode(DirectCast(picture, Bitmap))
        Return If(result Is Nothing, Nothing, result.Text)
    End Function

    <Fact>
    Public Sub Pdf417PictureReadsBackAsTheMessage()
        Using bc As New VB6TALBarCd With {.Size = New Size(300, 150), .Symbology = BarcodeType.bcPDF417}
            bc.Message = "SN12345678-LOCK"
            Using pic = bc.Picture
                Assert.Equal("SN12345678-LOCK", Decode(pic, ZXing.BarcodeFormat.PDF_417))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DataMatrixPictureReadsBackAsTheMessage()
        Using bc As New VB6TALBarCd With {.Size = New Size(200, 200), .Symbology = BarcodeType.bcDataMatrix}
            bc.Message = "ABC-987"
            Assert.Equal(BarcodeType.bcDataMatrix, bc.Symbology)
            Using pic = bc.Picture
                Assert.Equal("ABC-987", Decode(pic, ZXing.BarcodeFormat.DATA_MATRIX))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TruncatedSymbolAppliesOnlyToPdf417()
        Using bc As New VB6TALBarCd With {.Symbology = BarcodeType.bcPDF417}
            bc.PDFTruncatedSymbol = True
            Assert.True(bc.PDFTruncatedSymbol)
            bc.Symbology = BarcodeType.bcDataMatrix
            bc.PDFTruncatedSymbol = True
            Assert.False(bc.PDFTruncatedSymbol)
            Assert.Equal(0.5F, bc.PDFAspectRatio)
        End Using
    End Sub
End Class
