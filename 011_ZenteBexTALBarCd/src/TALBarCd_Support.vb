<VB6ControlSupportAttribute(GetType(VB6TALBarCd))> _
Public Class VB6TALBarCd_Support
    Inherits VB6ObjectSupportBase

    Public Overrides Function ParseProperties(ByVal objInfo As Object) As Object
        'Remove unsupported properties

        On Error Resume Next
        Dim csi As ControlSupportInfo = objInfo
        Dim c As VBComponent = csi.Component

        Dim strProperites As String
        ' These names must match the legacy property names exactly. Each listed setting is
        ' dropped from the migrated form. The trailing separator leaves an empty last entry,
        ' which the error handling absorbs.
        strProperites = "CtlAutoSize|Comment|BarHeight|NarrowBarWidth|BarWidthReduction|NarrowToWideRatio|MatrixModuleSize|CommentAlignment|TextOnTop|CommentOnTop|QuietZones|BearerBars|ShowCheckDigit|AztecSymbolType|MaxiZipCode|Code39StartStopChars|Code39OptionalCheckDigit|I2of5OptionalCheckDigit|CodaBarOptionalCheckDigit|UccEan128OptionalCheckDigit|AztecTotalLayers|AztecPctECC|MaxiSymbolNum|MaxiNumSymbols|MaxiCodeMode|MaxiCountryCode|MaxiCodeClass|BackStyle|Rotation|TextColor|FontTextColor|FontStrikeout|BitsPerPixel|RasterImageResolution|JPEGQuality|PNGInterlace|BMPCompression|TGACompression|GIFCompression|LZWUnlockKey|TIFFCompression|PNGFilter|CtlWidth|CtlHeight|DataMatrixECC|TabIndex|BackColor|ForeColor|DataMatrixFormatID|PDFModuleWidth|PDFModuleHeight|PDFSecurityLevel|PDFPctOverhead|PDFMaxRows|PDFMaxCols|ShowHRText|"
        Dim astrProperties() As String
        astrProperties = VB6Methods.Split6(strProperites, "|", -1, CompareMethod.Binary)
        Dim strProperty As String
        For Each strProperty In astrProperties
            c.RemoveProperty(strProperty)
        Next

        ' Properties are removed from the component; no value is returned.
        Return Nothing
    End Function

    Public Overrides Function GeneratePropertyCode(ByVal objInfo As Object) As String
        Dim csi As ControlSupportInfo = objInfo
        Dim strCode As String

        ' No extra initialisation code is emitted for this control.
        strCode = ""

        Return strCode
    End Function
End Class

