' Keeps the VB6-style one-based ListImages collection and the wrapped Windows Forms image list in
' step. The public Add places a new VB6ListImage in ItemList and appends its picture to the
' wrapped list. After an insert, it rewrites the later slots so both orders match, then registers
' the key and picture lookups. The internal Add only registers an existing wrapper without adding
' pictures, and EndInit and CopyFrom use it. Each VB6ListImage takes its key position and mask
' settings from the parent VB6ImageList, and Draw and ExtractIcon use those settings when
' rendering.
Imports System.ComponentModel

<VB6Object("MSComctlLib.ListImages", DefaultMember:="Item")>
Public Class VB6ListImages
    Inherits VB6ControlItemCollectionBase(Of VB6ImageList, VB6ListImage, Windows.Forms.ImageList.ImageCollection, Image)

#Region "Constructor"

    Friend Sub New(ByVal imageList As VB6ImageList)
        ' No wrapped collection is passed; the images are reached through
        ' ParentControl.ImageList.Images instead.
        MyBase.New(imageList, Nothing, 1)
    End Sub

#End Region

#Region "Methods"

    Public Function Add(Optional ByVal index As Integer = -1,
    Optional ByVal key As String = Nothing,
       Optional ByVal picture As Image = Nothing) As VB6ListImage

        OnAddItem(index, key)

        Dim item As New VB6ListImage(picture, Me, key)

        ' Index -1 or one past the end appends; 1 through Count inserts at zero-based slot index -
        ' 1; any other value raises 35600 after the item is built but before it is placed
        ' anywhere.
        If index = -1 OrElse index = ItemList.Count + 1 Then
            ItemList.Add(item)
        ElseIf index >= 1 AndAlso index <= ItemList.Count Then
            ItemList.Insert(index - 1, item)
        Else
            Err.Raise(35600, , "Index out of bounds")
        End If

        ' A keyed picture gets the key name of the new last slot; after an insert, the loop below
        ' corrects the slot's name.
        If key IsNot Nothing Then
            ParentControl.ImageList.Images.Add(key, picture)
        Else
            ParentControl.ImageList.Images.Add(picture)
        End If
        ' Images has no Insert and took the picture at its end. After an insert, the slots from
        ' index - 1 on take their items' pictures and keys again, so slot i - 1 holds item i.
        If index <> -1 Then
            ' For example, inserting at index 2 into three items rewrites slots 1 through 3 with
            ' the pictures and keys of items 2 through 4.
            For i As Integer = index To ItemList.Count
                ParentControl.ImageList.Images(i - 1) = ItemList(i - 1).Picture
                ParentControl.ImageList.Images.SetKeyName(i - 1, ItemList(i - 1).Key)
            Next
        End If
        If key IsNot Nothing Then
            ItemDict.Add(key, item)
        End If
        ' Only the first wrapper for a given Image object is recorded, so adding the same Image
        ' twice keeps the earlier link.
        If Not ItemTable.ContainsKey(picture) Then
            ItemTable.Add(picture, item)
        End If

        Return item

    End Function

    Friend Sub Add(ByVal vb6item As VB6ListImage)

        ItemList.Add(vb6item)

        'Follow original VB6 implementation
        If Not ItemTable.ContainsKey(vb6item.Picture) Then
            ItemTable.Add(vb6item.Picture, vb6item)
        End If

        If Not String.IsNullOrEmpty(vb6item.Key) Then
            ItemDict.Add(vb6item.Key, vb6item)
            ' Running the Key setter again now that the item is in ItemList writes its key name
            ' into the image slot at its position.
            vb6item.Key = vb6item.Key
        End If

    End Sub

#End Region

#Region "Conversion Operators"
    'Conversion operators

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ListImages
        Return VB6Variant.ConvertToType(Of VB6ListImages)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6ListImages) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

#End Region

End Class

<VB6Object("MSComctlLib.ListImage")>
Public Class VB6ListImage
    Inherits VB6ControlItemBase(Of VB6ListImages, Image)

#Region "Constructor"

    Friend Sub New(ByVal picture As Image, ByVal listImages As VB6ListImages, ByVal key As String)

        MyBase.New(picture, listImages)
        ' The key is set before the item joins the collection, so callers assign it again after
        ' adding for the name to reach the image list.
        Me.Key = key

        ' m_Picture is set only outside initialization when KeepOriginalPictures is on; Picture
        ' returns it when set and otherwise falls back to the base Object.
        If Not Collection.ParentControl.ObjectIsInitializing AndAlso Collection.ParentControl.KeepOriginalPictures Then
            m_Picture = picture
        End If

    End Sub

#End Region

#Region "Collection Item implementation"

    Private m_Key As String = ""
    Public Overrides Property Key() As String
        Get
            Return m_Key
        End Get
        Set(ByVal value As String)
            m_Key = value
            Dim Index As Integer = Me.Index
            ' Positive indices are one-based, so item 1 names image slot 0; a non-positive index
            ' leaves the image list untouched.
            If Index > 0 Then
                Collection.ParentControl.ImageList.Images.SetKeyName(Index - 1, value)
            End If
        End Set
    End Property

    Public Overloads Overrides ReadOnly Property Index() As Short
        Get
            Return Collection.GetItemIndex(Me)
        End Get
    End Property

#End Region

#Region "Properties"

    Public ReadOnly Property Picture As Image
        Get
            If m_Picture IsNot Nothing Then Return m_Picture
            Return [Object]
        End Get
    End Property
    Private m_Picture As Image

    Public Property Tag() As Object
        Get
            Return m_Tag
        End Get
        Set(ByVal value As Object)
            m_Tag = value
        End Set
    End Property
    Private m_Tag As Object

#End Region

#Region "Methods"

    <VB6Annotation(WarningID:=VB6WarningID.ImageList_Draw)>
    Public Sub Draw(hDC As Integer,
                    Optional ByVal X As Single = 0, Optional ByVal Y As Single = 0,
                    Optional ByVal Style As MSComctlLib.ImageDrawConstants = MSComctlLib.ImageDrawConstants.imlNormal)

        ' A zero device context draws nothing.
        If hDC = 0 Then Exit Sub
        ' Works on a copy so that the mask processing never alters the stored picture.
        Using buffer As New Bitmap(Me.Picture)
        If Collection.ParentControl.UseMaskColor Then
            ' imlTransparent clears mask-colored pixels; imlNormal repaints the copy with
            ' mask-colored pixels mapped to BackColor.
            If Style = MSComctlLib.ImageDrawConstants.imlTransparent Then
                buffer.MakeTransparent(Collection.ParentControl.MaskColor)
            ElseIf Style = MSComctlLib.ImageDrawConstants.imlNormal Then
                Dim imgAttributes As New System.Drawing.Imaging.ImageAttributes
                Dim colorMap As New System.Drawing.Imaging.ColorMap

                colorMap.OldColor = Collection.ParentControl.MaskColor
                colorMap.NewColor = Collection.ParentControl.BackColor

                imgAttributes.SetRemapTable(New System.Drawing.Imaging.ColorMap() {colorMap})
                Using G As Graphics = G.FromImage(buffer)
                    G.DrawImage(Me.Picture, New Rectangle(
                        0, 0, buffer.Width, buffer.Height), 0, 0, buffer.Width, buffer.Height,
                        GraphicsUnit.Pixel, imgAttributes)
                End Using
                imgAttributes.Dispose()
            Else
                VB6Errors.UnsupportedMember(Me,
                    "The Draw method does not support the imlSelected and imlFocus values for the Style parameter.")
            End If
        End If

        Dim Form = Collection.ParentControl.ParentForm
        ' A form Graphics is allocated around the coordinate conversion and released before
        ' drawing to the given device context.
        Dim formGraphics = Form.AllocateGraphics(Nothing)
        ' X and Y are converted to pixels through the parent form before the image is drawn at
        ' that point.
        X = Form.ToPixelsX(X, False)
        Y = Form.ToPixelsY(Y, False, False)
        Form.ReleaseGraphics(formGraphics)
        Using G = Graphics.FromHdc(New IntPtr(hDC))
            G.DrawImage(buffer, X, Y)
        End Using
        End Using

    End Sub

    Public Function ExtractIcon() As Image
        Dim ImageListCtrl = Collection.ParentControl
        ' The copy is scaled to ImageWidth and ImageHeight, which read the wrapped list's
        ' ImageSize.
        Dim buffer As New Bitmap(Me.Picture, ImageListCtrl.ImageWidth, ImageListCtrl.ImageHeight)
        If ImageListCtrl.UseMaskColor Then
            buffer.MakeTransparent(ImageListCtrl.MaskColor)
        End If
        Return buffer
    End Function

#End Region

#Region "Conversion Operators"
    'Conversion operators

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ListImage
        Return VB6Variant.ConvertToType(Of VB6ListImage)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6ListImage) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

#End Region

End Class
