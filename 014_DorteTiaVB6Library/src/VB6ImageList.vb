' Provides a VB6-style ImageList component around a Windows Forms ImageList and exposes its images
' as a one-based VB6ListImages collection. BeginInit sets ObjectIsInitializing. EndInit rebuilds
' ListImages from the wrapped list's images, taking keys and tags from the list's Tag string, and
' then clears the flag. BackColor, MaskColor and UseMaskColor are shared settings that Overlay
' here, and the list images' Draw and ExtractIcon, read when rendering. CheckImageIndex is a
' shared helper that the combo items call to validate an image key or index against a given list.
Imports System.ComponentModel
Imports System.ComponentModel.Design

''' <summary>
''' Represents a List of Images to be used by other controls. Similar to the .NET ImageList.
''' </summary>
<ToolboxItem(True)>
<VB6Object("MSComctlLib.ImageList", AlternateName:="MSComctlLib.ImageListCtrl.2",
           IgnoreMembers:="Left|Top|ImageWidth|ImageHeight|Images\..+|Tag")>
Public Class VB6ImageList
    Inherits VB6Component
    Implements IVB6CopyProperties, ISupportInitialize

    ''' <summary>
    ''' True between BeginInit and EndInit; VB6ListImage's constructor reads it to decide whether to
    ''' keep a separate original picture.
    ''' </summary>
    Friend ObjectIsInitializing As Boolean

#Region "Initialization"

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        ObjectIsInitializing = True
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit

        ' In design mode ListImages is left empty and ObjectIsInitializing stays True.
        If VB6Utils.IsDesignMode Then Exit Sub

        ' The Tag string carries per-image settings named Key1, Tag1, Key2 and so on, numbered
        ' from 1 to match the counter below.
        Dim properties = VB6Utils.SplitTagProperty(ImageList.Tag)

        Dim Index As Integer
        For Each image As Image In ImageList.Images
            ' Incremented before use, so the first image is number 1 in the property names and
            ' position 0 in Keys.
            Index += 1

            Dim Key As String = Nothing
            properties.TryGetValue("Key" & Index.ToString(), Key)
            Dim reservedKey = ImageList.Images.Keys(Index - 1)
            ' A key already stored on the wrapped image list takes precedence over one from the
            ' Tag string.
            If Not String.IsNullOrEmpty(reservedKey) Then Key = reservedKey

            Dim validImage = New VB6ListImage(image, ListImages, Key)
            Dim Tag As String = Nothing
            If properties.TryGetValue("Tag" & Index.ToString(), Tag) Then
                validImage.Tag = Tag
            End If
            ListImages.Add(validImage)
            ' Assigned again after Add because the Key setter writes the key name into the image
            ' list only when Index is above 0, which the item gains once it is in the collection.
            validImage.Key = Key
        Next
        ObjectIsInitializing = False

    End Sub

#End Region

#Region "Conversion Methods"

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject() As Windows.Forms.ImageList
        Get
            Return ImageList
        End Get
    End Property

#End Region

    Sub CopyFrom(control As Object) Implements IVB6CopyProperties.CopyFrom

        Dim source = TryCast(control, VB6ImageList)
        If source Is Nothing Then Exit Sub
        ' The wrapped ImageList is shared with the source by reference rather than copied.
        m_ImageList = source.ImageList
        VB6Utils.CopyProperties(source, Me)

        'Add the ListImage objects to the collection. The Add method will not
        'make a copy of the images.

        Dim validImage, newImage As VB6ListImage
        ' New wrappers are built over the same Picture objects and go through the internal Add,
        ' which adds no images to the shared list, so the pictures are not duplicated.
        For Each validImage In source.ListImages
            newImage = New VB6ListImage(validImage.Picture, ListImages, validImage.Key)
            newImage.Tag = validImage.Tag
            ListImages.Add(newImage)
        Next

    End Sub

#Region "ImageList Properties"

    <Browsable(False)>
    Public Property ImageList() As Windows.Forms.ImageList
        Get
            Return m_ImageList
        End Get
        Set(ByVal value As Windows.Forms.ImageList)
            m_ImageList = value
        End Set
    End Property
    Private m_ImageList As Windows.Forms.ImageList

    Private LegacyBehavior As Boolean
    <Browsable(False)>
    Public Property ImageStream As Windows.Forms.ImageListStreamer
        Get
            Return ImageList.ImageStream
        End Get
        Set(value As Windows.Forms.ImageListStreamer)
            ' Setting a stream makes ShouldSerializeImageStream return True so the designer writes
            ' ImageStream back; a fresh 32-bit list replaces the current one before the stream is
            ' loaded.
            LegacyBehavior = True
            ImageList = New Windows.Forms.ImageList With {.ColorDepth = ColorDepth.Depth32Bit}
            ImageList.ImageStream = value
        End Set
    End Property

    Function ShouldSerializeImageStream() As Boolean
        Return LegacyBehavior
    End Function

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hImageList As Integer
        Get
            Return ImageList.Handle.ToInt32
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property ImageWidth As Short
        Get
            Return CShort(ImageList.ImageSize.Width)
        End Get
        Set(ByVal value As Short)
            ' Raises 35611 once the list holds images, so the size can only change while the list
            ' is empty.
            CheckImageSize()
            m_ImageWidth = value
            SetImageSize()
        End Set
    End Property
    Private m_ImageWidth As Short = 0

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property ImageHeight As Short
        Get
            Return CShort(ImageList.ImageSize.Height)
        End Get
        Set(ByVal value As Short)
            CheckImageSize()
            m_ImageHeight = value
            SetImageSize()
        End Set
    End Property
    Private m_ImageHeight As Short = 0

    Private Sub SetImageSize()
        ' The wrapped size changes only when both stored dimensions are positive; setting width 32
        ' alone leaves the size unchanged until a positive height is also set.
        If m_ImageWidth > 0 AndAlso m_ImageHeight > 0 Then
            ImageList.ImageSize = New Size(m_ImageWidth, m_ImageHeight)
        End If
    End Sub
    Private Sub CheckImageSize()
        If ImageList.Images.Count > 0 Then Err.Raise(35611, , "Property is read-only if image list contains images")
    End Sub

    <Localizable(True)>
    <Category("Appearance")>
    Public Property BackColor() As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal value As Color)
            m_BackColor = value
        End Set
    End Property
    Private m_BackColor As Color = SystemColors.Window

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub ResetBackColor()
        BackColor = SystemColors.Window
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeBackColor() As Boolean
        ' The designer writes BackColor only when it differs from SystemColors.Window, the value
        ' that ResetBackColor restores.
        Return Not BackColor.Equals(SystemColors.Window)
    End Function

    <Category("Appearance")>
    <Localizable(True)>
    Public Property MaskColor() As Color
        Get
            'In VB6, Windows 7, the property returns the last value assigned to it even
            'if UseMaskColor is true (VB6 bug)
            If Not UseMaskColor Then Return m_MaskColor
            Return m_MaskColor
        End Get
        Set(ByVal value As Color)
            m_MaskColor = value
        End Set
    End Property
    Private m_MaskColor As Color = Color.Black

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub ResetMaskColor()
        MaskColor = Color.FromArgb(12632256)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeMaskColor() As Boolean
        ' MaskColor is serialized only when it differs from the value that ResetMaskColor assigns.
        Return Not MaskColor.Equals(Color.FromArgb(12632256))
    End Function

    <Localizable(True)>
    <Category("Appearance")>
    <DefaultValue(True)>
    Public Property UseMaskColor() As Boolean
        Get
            Return m_UseMaskColor
        End Get
        Set(ByVal value As Boolean)
            m_UseMaskColor = value
        End Set
    End Property
    Private m_UseMaskColor As Boolean = True

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ListImages() As VB6ListImages
        Get
            Return m_ListImages
        End Get
    End Property
    Private m_ListImages As New VB6ListImages(Me)

    Public Function Overlay(ByRef key1 As Object, ByVal key2 As Object) As Image

        Dim Image1 As Image = Me.ListImages(key1).Picture
        Dim Image2 As Image = Me.ListImages(key2).Picture
        ' The result takes the first image's size; the second image is drawn at the origin on top
        ' of it and is clipped if it is larger.
        Dim bitmap As New Bitmap(Image1.Width, Image1.Height)
        Using graphics As Graphics = graphics.FromImage(bitmap)
            Dim bitmap2 As New Bitmap(Image1)
            Dim imageAttributes As New System.Drawing.Imaging.ImageAttributes
            ' While the first image is copied, its BackColor pixels are remapped to MaskColor.
            Dim colorMap As New System.Drawing.Imaging.ColorMap With {
              .OldColor = Me.BackColor,
              .NewColor = Me.MaskColor}

            imageAttributes.SetRemapTable(New System.Drawing.Imaging.ColorMap() {colorMap})
            graphics.DrawImage(bitmap2, New Rectangle(0, 0, bitmap2.Width, bitmap2.Height), 0, 0, bitmap2.Width, bitmap2.Height, GraphicsUnit.Pixel, imageAttributes)
            Dim bitmap3 As New Bitmap(Image2)
            If Me.UseMaskColor Then
                ' Mask-colored pixels in the second image become transparent so that the first
                ' image shows through.
                bitmap3.MakeTransparent(Me.MaskColor)
            End If
            graphics.DrawImage(bitmap3, New PointF(0.0F, 0.0F))
            bitmap2.Dispose()
            bitmap3.Dispose()
            imageAttributes.Dispose()
            ' The Using block disposes only the Graphics, so the returned bitmap stays usable by
            ' the caller.
            Return bitmap
        End Using

    End Function

#End Region

#Region "Utilities"

    Public Shared Sub CheckImageIndex(imgList As VB6ImageList, indexOrKey As Object, ByVal checkRange As Boolean)

        ' Nothing means no image and is accepted even when no list is assigned; a missing list
        ' raises 35613 only for a real key or index.
        If indexOrKey Is Nothing Then Exit Sub
        If imgList Is Nothing Then Err.Raise(35613, , "ImageList must be initialized before it can be used")

        ' Strings pass without any check that the key exists.
        If TypeOf indexOrKey Is String Then
            'no check required for string
        ElseIf IsNumeric(indexOrKey) Then
            Dim Index = CInt(indexOrKey)
            ' Numbers go through CInt and, when checkRange is set, must lie between 0 and the
            ' image count inclusive; with 3 images, values 0 through 3 pass and 4 raises 35600.
            If checkRange AndAlso (Index < 0 OrElse Index > imgList.ImageList.Images.Count) Then
                Err.Raise(35600, , "Index out of bounds")
            End If
        Else
            ' Any other type, such as an object reference, raises 35603.
            Err.Raise(35603, , "Invalid key")
        End If

    End Sub

#End Region

#Region "New Properties (not part of original VB6 object)"
    'Allows to keep original picures (like VB6). If set to false, pictures are
    'converted to bitmap and don't have the original color depth.

    <DefaultValue(False)>
    <Category("Behavior")>
    Public Property KeepOriginalPictures() As Boolean
        Get
            Return m_KeepOriginalPictures
        End Get
        Set(ByVal value As Boolean)
            m_KeepOriginalPictures = value
        End Set
    End Property
    ''' <summary>
    ''' Read by VB6ListImage's constructor: when True and not initializing, the item stores the
    ''' passed Image in its own m_Picture field.
    ''' </summary>
    Private m_KeepOriginalPictures As Boolean

#End Region

#Region "Conversion Operators"
    'Conversion operators

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ImageList
        Return VB6Variant.ConvertToType(Of VB6ImageList)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6ImageList) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

#End Region

End Class
