Imports DorteTia.VB6Library

''' <summary>
''' Migrates a VB6 ImageList: decodes each embedded picture, builds a WinForms ImageList in
''' memory to serialize as a form resource, and emits code on a companion "_Control" component
''' that loads it.
''' </summary>
<VB6ControlSupport(GetType(VB6ImageList))> _
Public Class VB6ImageList_Support : Inherits VB6ControlSupportBase


#Region "Direct migration"

    ' ====================================================================
    ' OVERRIDABLES
    ' Override the default parsing logic as needed.
    ' ====================================================================


    Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()
        ' Decodes the binary picture properties and creates the companion component that
        ' GeneratePropertyCode fills in.
        Dim vb6Component As VBComponent = info.Component

        ' migrate resource
        Dim iconCount As Integer = vb6Component.GetPropertyValue(Of Integer)("Images.NumListImages", 0)
        ' VB6 ListImage indexes are 1-based, so the loop runs from 1 to NumListImages; with a
        ' count of 0 nothing is decoded.
        For i As Integer = 1 To iconCount
            Dim iconName = OutputCode.FormatString("Images.ListImage§0.Picture", i)
            ' Each picture property is replaced under the same name that GeneratePropertyCode
            ' later reads as a Byte array.
            ResourceUtils.ReplaceBinaryProperty(vb6Component, iconName, info.FileBytes, VB6BinaryFormat.Picture, Nothing)
        Next i

        ' Create the companion ImageList component
        Dim ccNETComponent = New VBComponent(vb6Component.NetName & "_Control", GetType(Windows.Forms.ImageList), vb6Component.Parent)
        ' Stored so GeneratePropertyCode can reach the companion and build its resource name
        ' from the companion's NetName.
        vb6Component.CompanionComponent = ccNETComponent
        ' Returned so the companion ImageList is emitted alongside the original control.
        Return New VBComponent() {ccNETComponent}
    End Function

    ''' <summary>
    ''' Emits the ImageList setup code and, as a side effect, adds the serialized ImageStream
    ''' resource and the Key/Tag text to the companion.
    ''' </summary>
    Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
        ' The C# variant repeats the same steps with C# syntax, so changes here usually belong
        ' there too.
        If info.UseCSharp Then Return GeneratePropertyCodeCS(info)
        Dim vb6Component As VBComponent = info.Component
        Dim CompRef = info.CompRef
        Dim code = ""

        Dim ccComponent As VBComponent
        ' Uses the same "_Control" suffix given to the companion in ParseProperties.
        Dim refName = info.CompRef & "_Control"
        ccComponent = vb6Component.CompanionComponent


        ' ====================================================================
        ' ImageList Config
        ' ====================================================================
        Dim internalImagesCount As Integer = vb6Component.GetPropertyValue(Of Integer)("Images.NumListImages", 0)

        ' This list is never emitted; it only exists to produce the ImageStream bytes stored
        ' in the resource below.
        Dim imgList = New Windows.Forms.ImageList
        ' Kept the same as the emitted ColorDepth so the serialized stream matches the runtime
        ' list.
        imgList.ColorDepth = Windows.Forms.ColorDepth.Depth32Bit
        code &= OutputCode.FormatString("§t§t§0.ImageList = §1§n", CompRef, refName)
        code &= OutputCode.FormatString("§t§t§0.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit§n", refName)

        ' The MaskColor property uses the Long data type and specifies the color of Bitmap images that 
        ' will be masked when the UseMaskColor property is set to True. Pixels in an Image control 
        ' encompassed by the MaskColor will be displayed as transparent. The MaskColor property is 
        ' ignored on Icon and Metafile images. Windows uses a color index of 0 for black, 1 for white,
        ' and so on. (In Visual Basic, these colors can also be represented by the QBColor function.)
        Dim maskColor = vb6Component.GetPropertyValue(Of Integer)("MaskColor", Integer.MinValue)

        ' The UseMaskColor property determines whether colors in Bitmap images that match the MaskColor
        ' color map into a transparent color. When UseMaskColor is True, all pixels in a Bitmap image 
        ' corresponding to a pixel with the color MaskColor become maps to the background or transparent
        ' color.
        Dim useMaskColor = vb6Component.GetPropertyValue(Of Boolean)("UseMaskColor", True)
        Dim tagCollection As String = ""

        ' ====================================================================
        ' Default Dimensions
        ' ====================================================================
        ' see: http://msdn.microsoft.com/en-us/library/stw73cfd%28v=vs.100%29.aspx
        Dim width As Integer = vb6Component.GetPropertyValue(Of Integer)("ImageWidth", 0)
        Dim height As Integer = vb6Component.GetPropertyValue(Of Integer)("ImageHeight", 0)

        ' Both dimensions must be positive; otherwise no ImageSize is emitted and the
        ' ImageList default size applies.
        If width > 0 AndAlso height > 0 Then
            ' ImageList.ImageSize rejects dimensions above 256, so larger VB6 sizes are
            ' capped. For example, 300x48 becomes 256x48.
            width = Math.Min(width, 256)
            height = Math.Min(height, 256)
            code &= OutputCode.FormatString("§t§t§0.ImageSize = New System.Drawing.Size(§1, §2)§n", refName, width, height)
            ' Set on the in-memory list as well so the serialized stream uses the same size as
            ' the emitted code.
            imgList.ImageSize = New Drawing.Size(width, height)
        End If

        Dim resourceName = ccComponent.NetName & ".ImageStream"

        ' ====================================================================
        ' Load the ImageStream from the form resources
        ' ====================================================================
        If internalImagesCount > 0 Then
            ' The name in this GetObject call must equal the key used when the resource is
            ' added at the end of the method.
            code &= OutputCode.FormatCode("§t§t§0.ImageStream = CType(resources.GetObject(""§1""), System.Windows.Forms.ImageListStreamer)§n", refName, resourceName)
        End If

        ' Counts failed images that had no earlier image to copy; those gaps are filled once
        ' an image becomes available.
        Dim index As Integer = 0

        ' ====================================================================
        ' Add Internal VB6 Images to the ControlList
        ' ====================================================================
        ' Loop and add the images (bitmaps) from the UserControl object to the
        ' DotNet ImageList collection. In a loop, retrieve all binaryImage 
        ' data with the VB6 component handler and create a memory-stream from
        ' the data..
        For i As Integer = 1 To internalImagesCount

            Dim readOpName = OutputCode.FormatString("Images.ListImage§0.Picture", i)
            Dim listImage As Byte() = Nothing
            ' Stays Nothing if the picture property is absent.
            listImage = vb6Component.GetPropertyValue(Of Byte())(readOpName, listImage)

            ' Load into memory stream
            Dim msLinkData As New IO.MemoryStream(If(listImage, New Byte() {}))
            ' A copy used only for format detection; the converters read the stream itself and
            ' rewind it first.
            Dim linkData As Byte() = msLinkData.ToArray

            ' Integer.MinValue marks a missing MaskColor, so icons become bitmaps only when
            ' UseMaskColor is True and a MaskColor was read.
            Dim backcolorTransparancy As Boolean = (useMaskColor AndAlso (maskColor <> Integer.MinValue))

            ' Find the correct data format
            Dim imgFmt = Functions.GetImageFormat(linkData)

            ' Convert data to windows object
            ' Also look for any supported data format
            Dim success As Boolean = False
            If (imgFmt = ImgFormat.icon) Then
                success = ConvertAddIcon(msLinkData, imgList, backcolorTransparancy)
            ElseIf (imgFmt = ImgFormat.cursor) Then
                success = ConvertAddCursor(msLinkData, imgList)
            ElseIf (imgFmt = ImgFormat.bitmap) Then
                success = ConvertAddImage(msLinkData, imgList)
            End If

            ' If the detected decoder fails or the format is unknown, the other decoders are
            ' tried in the order icon, cursor, bitmap, skipping the one already tried.
            If (Not success) AndAlso (imgFmt <> ImgFormat.icon) Then
                success = ConvertAddIcon(msLinkData, imgList, backcolorTransparancy)
            End If

            If (Not success) AndAlso (imgFmt <> ImgFormat.cursor) Then
                success = ConvertAddCursor(msLinkData, imgList)
            End If

            If (Not success) AndAlso (imgFmt <> ImgFormat.bitmap) Then
                success = ConvertAddImage(msLinkData, imgList)
            End If

            ' ====================================================================
            ' Error Handling
            ' ====================================================================
            If Not success Then
                If VB6SpecialMethods.ConditionalBreak(1) Then Debugger.Break()

                ' A failed image is replaced with a copy of the last added one, so every later
                ' image keeps its position.
                If imgList.Images.Count > 0 Then
                    ' VB6 Semantic Index Preservation
                    imgList.Images.Add(imgList.Images(imgList.Images.Count - 1))
                    LogWarning(info, ParserMessageCategory.InternalImageCorruption, "Unable to extract image #§0 from ImageList control §1. Replaced with previous image to preserve image index.", i, CompRef)
                Else
                    ' VB6 Semantic Index Preservation
                    LogWarning(info, ParserMessageCategory.InternalImageCorruption, "Unable to extract image #§0 from ImageList control §1. Replaced with subsequent image to preserve image index.", i, CompRef)
                    ' No image exists yet to copy, so the gap is counted and filled after the
                    ' first image that decodes.
                    index += 1
                End If
            End If

            ' ====================================================================
            ' Error Handling (Trailing)
            ' ====================================================================
            If index > 0 AndAlso imgList.Images.Count > 0 Then
                ' Example: images 1 and 2 fail and image 3 decodes. Index is 2, and two copies
                ' of the first image are appended, giving 3 images in total.
                For curImg = 1 To index
                    imgList.Images.Add(imgList.Images(0))
                Next curImg
                index = 0
            End If

            ' ====================================================================
            ' Load Image Tags
            ' ====================================================================
            Dim keyName As String = OutputCode.FormatString("Images.ListImage§0.Key", i)
            Dim keyValue As String = vb6Component.GetPropertyValue(Of String)(keyName, "")
            ' Keys and Tags of all images are collected into one Tag string on the companion;
            ' the names are numbered from 1, like the VB6 indexes.
            tagCollection &= VB6Utils.GetTagPropertyText("Key" & i, keyValue, "")

            If keyValue.Length > 0 Then
                ' SetKeyName is zero-based, while VB6 ListImage indexes start at 1, hence i -
                ' 1.
                code &= OutputCode.FormatCode("§t§t§0.Images.SetKeyName(§1, ""§2"")§n", refName, i - 1, keyValue)
            End If

            Dim tagName As String = OutputCode.FormatString("Images.ListImage§0.Object.Tag", i)
            Dim tagValue As String = vb6Component.GetPropertyValue(Of String)(tagName, "")
            tagCollection &= VB6Utils.GetTagPropertyText("Tag" & i, tagValue, "")
        Next i


        ' After everything, log if no image got properly extracted
        ' This message is logged after everything else. Consider putting it earlier
        ' if it conflicts with other compiler warnings.
        If index > 0 Then LogWarning(info, ParserMessageCategory.InternalImageCorruption, "All images in ImageList §0 control are corrupted.", CompRef)


        ' The companion gets a Tag only when at least one Key or Tag entry was produced.
        If tagCollection.Length > 0 Then ccComponent.SetProperty("Tag", tagCollection)

        ' ====================================================================
        '    *** IMPORT FROM MEMORY CONVERSION ***
        ' ====================================================================
        If imgList.Images.Count > 0 AndAlso Not imgList.ImageStream Is Nothing Then

            ' Convert ImageStream to byte() array
            Dim bf = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            Dim ms = New IO.MemoryStream
            ' ImageStream is non-null only after images were added, which the condition above
            ' requires before serializing.
            bf.Serialize(ms, imgList.ImageStream)
            Dim ImgListBuf As Byte() = ms.GetBuffer()

            ' Add the resource to the output form
            Dim listStreamRes = New VBResource(resourceName, ImgListBuf, GetType(Windows.Forms.ImageListStreamer), GetType(Windows.Forms.ImageListStreamer).FullName, "application/x-microsoft.net.object.binary.base64")
            ' Keyed by resourceName, the same name the emitted GetObject call reads.
            info.Resources.Add(resourceName, listStreamRes)
        End If

        Return code
    End Function

    ''' <summary>
    ''' Same steps as GeneratePropertyCode with C# syntax, so both languages produce the same
    ''' resource and Tag data.
    ''' </summary>
    Public Overrides Function GeneratePropertyCodeCS(ByVal info As ControlSupportInfo) As String
        Dim vb6Component As VBComponent = info.Component
        Dim CompRef = info.CompRefCS
        Dim code = ""

        Dim ccComponent As VBComponent
        ' Uses the same "_Control" suffix given to the companion in ParseProperties.
        Dim refName = CompRef & "_Control"
        ccComponent = vb6Component.CompanionComponent


        ' ====================================================================
        ' ImageList Config
        ' ====================================================================
        Dim internalImagesCount As Integer = vb6Component.GetPropertyValue(Of Integer)("Images.NumListImages", 0)

        ' Built only to produce the serialized ImageStream resource; it is never emitted
        ' itself.
        Dim imgList = New Windows.Forms.ImageList
        imgList.ColorDepth = Windows.Forms.ColorDepth.Depth32Bit
        code &= OutputCode.FormatString("§t§t§0.ImageList = §1;§n", CompRef, refName)
        code &= OutputCode.FormatString("§t§t§0.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;§n", refName)

        ' The MaskColor property uses the Long data type and specifies the color of Bitmap images that 
        ' will be masked when the UseMaskColor property is set to True. Pixels in an Image control 
        ' encompassed by the MaskColor will be displayed as transparent. The MaskColor property is 
        ' ignored on Icon and Metafile images. Windows uses a color index of 0 for black, 1 for white,
        ' and so on. (In Visual Basic, these colors can also be represented by the QBColor function.)
        Dim maskColor = vb6Component.GetPropertyValue(Of Integer)("MaskColor", Integer.MinValue)

        ' The UseMaskColor property determines whether colors in Bitmap images that match the MaskColor
        ' color map into a transparent color. When UseMaskColor is True, all pixels in a Bitmap image 
        ' corresponding to a pixel with the color MaskColor become maps to the background or transparent
        ' color.
        Dim useMaskColor = vb6Component.GetPropertyValue(Of Boolean)("UseMaskColor", True)
        Dim tagCollection As String = ""

        ' ====================================================================
        ' Default Dimensions
        ' ====================================================================
        ' see: http://msdn.microsoft.com/en-us/library/stw73cfd%28v=vs.100%29.aspx
        Dim width As Integer = vb6Component.GetPropertyValue(Of Integer)("ImageWidth", 0)
        Dim height As Integer = vb6Component.GetPropertyValue(Of Integer)("ImageHeight", 0)

        If width > 0 AndAlso height > 0 Then
            ' ImageList.ImageSize rejects dimensions above 256, so larger VB6 sizes are
            ' capped.
            width = Math.Min(width, 256)
            height = Math.Min(height, 256)
            code &= OutputCode.FormatString("§t§t§0.ImageSize = new System.Drawing.Size(§1, §2);§n", refName, width, height)
            imgList.ImageSize = New System.Drawing.Size(width, height)
        End If

        Dim resourceName = ccComponent.NetName & ".ImageStream"

        ' ====================================================================
        ' Load the ImageStream from the form resources
        ' ====================================================================
        If internalImagesCount > 0 Then
            ' The resource name must equal the key used when the resource is added below.
            code &= OutputCode.FormatCode("§t§t§0.ImageStream = (System.Windows.Forms.ImageListStreamer)resources.GetObject(""§1"");§n", refName, resourceName)
        End If

        Dim index As Integer = 0

        ' ====================================================================
        ' Add Internal VB6 Images to the ControlList
        ' ====================================================================
        ' Loop and add the images (bitmaps) from the UserControl object to the
        ' DotNet ImageList collection. In a loop, retrieve all binary image 
        ' data with the VB6 component handler and create a memory-stream from
        ' the data..
        For i As Integer = 1 To internalImagesCount
            Dim readOpName = OutputCode.FormatString("Images.ListImage§0.Picture", i)
            Dim listImage As Byte() = Nothing
            listImage = vb6Component.GetPropertyValue(Of Byte())(readOpName, listImage)

            ' Load into memory stream
            Dim msLinkData As New IO.MemoryStream(If(listImage, New Byte() {}))
            Dim linkData As Byte() = msLinkData.ToArray

            ' Integer.MinValue marks a missing MaskColor; icons are added as bitmaps only when
            ' a MaskColor exists and UseMaskColor is True.
            Dim backcolorTransparancy As Boolean = (useMaskColor AndAlso (maskColor <> Integer.MinValue))

            ' Find the correct data format
            Dim imgFmt = Functions.GetImageFormat(linkData)

            ' Convert data to windows object
            ' Also look for any supported data format
            Dim success As Boolean = False
            If (imgFmt = ImgFormat.icon) Then
                success = ConvertAddIcon(msLinkData, imgList, backcolorTransparancy)
            ElseIf (imgFmt = ImgFormat.cursor) Then
                success = ConvertAddCursor(msLinkData, imgList)
            ElseIf (imgFmt = ImgFormat.bitmap) Then
                success = ConvertAddImage(msLinkData, imgList)
            End If

            ' Fallback decoders run in the order icon, cursor, bitmap, skipping the one
            ' already tried.
            If (Not success) AndAlso (imgFmt <> ImgFormat.icon) Then
                success = ConvertAddIcon(msLinkData, imgList, backcolorTransparancy)
            End If

            If (Not success) AndAlso (imgFmt <> ImgFormat.cursor) Then
                success = ConvertAddCursor(msLinkData, imgList)
            End If

            If (Not success) AndAlso (imgFmt <> ImgFormat.bitmap) Then
                success = ConvertAddImage(msLinkData, imgList)
            End If

            ' ====================================================================
            ' Error Handling
            ' ====================================================================
            If Not success Then
                If VB6SpecialMethods.ConditionalBreak(1) Then Debugger.Break()

                ' A copy of the last added image keeps the positions of all later images
                ' unchanged.
                If imgList.Images.Count > 0 Then
                    ' VB6 Semantic Index Preservation
                    imgList.Images.Add(imgList.Images(imgList.Images.Count - 1))
                    LogWarning(info, ParserMessageCategory.InternalImageCorruption, "Unable to extract image #§0 from ImageList control §1. Replaced with previous image to preserve image index.", i, CompRef)
                Else
                    ' VB6 Semantic Index Preservation
                    LogWarning(info, ParserMessageCategory.InternalImageCorruption, "Unable to extract image #§0 from ImageList control §1. Replaced with subsequent image to preserve image index.", i, CompRef)
                    ' Leading failures are counted here and filled with copies of the first
                    ' image that decodes.
                    index += 1
                End If
            End If

            ' ====================================================================
            ' Error Handling (Trailing)
            ' ====================================================================
            If index > 0 AndAlso imgList.Images.Count > 0 Then
                For curImg = 1 To index
                    imgList.Images.Add(imgList.Images(0))
                Next curImg
                index = 0
            End If

            ' ====================================================================
            ' Load Image Tags
            ' ====================================================================
            Dim keyName As String = OutputCode.FormatString("Images.ListImage§0.Key", i)
            Dim keyValue As String = vb6Component.GetPropertyValue(Of String)(keyName, "")
            ' Keys and Tags go into the companion's Tag text, and each key is also set on its image.
            tagCollection &= VB6Utils.GetTagPropertyText("Key" & i, keyValue, "")

            If keyValue.Length > 0 Then
                ' SetKeyName is zero-based, while VB6 ListImage indexes start at 1, hence i - 1.
                code &= OutputCode.FormatCode("§t§t§0.Images.SetKeyName(§1, ""§2"");§n", refName, i - 1, keyValue)
            End If

            Dim tagName As String = OutputCode.FormatString("Images.ListImage§0.Object.Tag", i)
            Dim tagValue As String = vb6Component.GetPropertyValue(Of String)(tagName, "")
            tagCollection &= VB6Utils.GetTagPropertyText("Tag" & i, tagValue, "")
        Next i


        ' After everything, log if no image got properly extracted
        ' This message is logged after everything else. Consider putting it earlier
        ' if it conflicts with other compiler warnings.
        If index > 0 Then LogWarning(info, ParserMessageCategory.InternalImageCorruption, "All images in ImageList §0 control are corrupted.", CompRef)


        If tagCollection.Length > 0 Then ccComponent.SetProperty("Tag", tagCollection)

        ' ====================================================================
        '    *** IMPORT FROM MEMORY CONVERSION ***
        ' ====================================================================
        If imgList.Images.Count > 0 AndAlso Not imgList.ImageStream Is Nothing Then

            ' Convert ImageStream to byte() array
            Dim bf = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            Dim ms = New IO.MemoryStream
            bf.Serialize(ms, imgList.ImageStream)
            Dim ImgListBuf As Byte() = ms.GetBuffer()

            ' Add the resource to the output form
            Dim listStreamRes = New VBResource(resourceName, ImgListBuf, GetType(Windows.Forms.ImageListStreamer), GetType(Windows.Forms.ImageListStreamer).FullName, "application/x-microsoft.net.object.binary.base64")
            ' Keyed by resourceName, matching the emitted GetObject call.
            info.Resources.Add(resourceName, listStreamRes)
        End If

        Return code
    End Function


#End Region

#Region "Conversion Methods"

    ''' <summary>
    ''' Converts an icon file to an icon object that is compatible with the .net framework, 
    ''' and adds the icon object into the ImageList Object.
    ''' </summary>
    ''' <param name="ms">Icon image data</param>
    ''' <param name="imgList">List of images</param>
    ''' <param name="addAsBitmap">Control if the backcolor should be converted in the image alpha channel</param>
    Private Function ConvertAddIcon(ByVal ms As IO.MemoryStream, ByVal imgList As Windows.Forms.ImageList, ByVal addAsBitmap As Boolean) As Boolean
        ' Any exception returns False, so the caller can try the next decoder.
        Try
            ' use the image data from the BLOB
            ms.Position = 0
            Dim iconData As New Drawing.Icon(ms)
            If addAsBitmap Then
                ' Used when mask transparency applies; otherwise the Icon object is added as
                ' is.
                imgList.Images.Add(iconData.ToBitmap)
            Else
                ' Add the ICON directly
                imgList.Images.Add(iconData)
            End If
            Return True
        Catch ex As System.Exception
            ' Do Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Converts an extracted image file to .NET image objects that are compatible with the .net framework, 
    ''' and adds the icon object into the ImageList Object.
    ''' </summary>
    ''' <param name="ms">Icon image data</param>
    ''' <param name="imgList">List of images</param>
    Private Function ConvertAddImage(ByVal ms As IO.MemoryStream, ByVal imgList As Windows.Forms.ImageList) As Boolean
        Try
            ' The stream is shared by all decoder attempts, and an earlier failed attempt may
            ' have moved its position.
            ms.Position = 0
            ' Image.FromStream needs the stream kept open while the image is in use; the
            ' caller never disposes it.
            Dim imageData = System.Drawing.Image.FromStream(ms)
            imgList.Images.Add(imageData)
            Return True
        Catch ex As System.Exception
            ' Do Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Converts an extracted image file to .NET image objects that are compatible with the .net framework, 
    ''' and adds the icon object into the ImageList Object.
    ''' </summary>
    ''' <param name="ms">Icon image data</param>
    ''' <param name="imgList">List of images</param>
    Private Function ConvertAddCursor(ByVal ms As IO.MemoryStream, ByVal imgList As Windows.Forms.ImageList) As Boolean
        Try
            ' Convert Icon from .NET cursor format to BMP
            ms.Position = 0
            ' Cursor data is loaded through WinForms and then drawn onto a bitmap, since the
            ' ImageList stores images, not cursors.
            Using icon = New System.Windows.Forms.Cursor(ms)

                Dim result = New System.Drawing.Bitmap(icon.Size.Width, icon.Size.Height)

                ' Draw the icon as an image
                Using graph = System.Drawing.Graphics.FromImage(result)
                    ' The cursor is drawn over a white background, so its transparent areas
                    ' end up white in the bitmap.
                    graph.Clear(System.Drawing.Color.White)
                    icon.Draw(graph, New System.Drawing.Rectangle(0, 0, icon.Size.Width, icon.Size.Height))

                    ' Add the converted version to the image list
                    imgList.Images.Add(result)
                End Using
            End Using

            Return True
        Catch ex As System.Exception
            ' Do Nothing
            Return False
        End Try
    End Function

#End Region

End Class
