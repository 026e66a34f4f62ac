' Wraps an ImageCombo's item list as a one-based, keyed collection of VB6ComboItem objects. Add
' validates the position and key through the base class. It then builds a VB6ComboItem that is
' itself the object placed in the underlying ComboBox.ObjectCollection, and links it into the base
' tables with UpdateTables. Add and Remove both raise the parent control's change event after the
' list changes. Each item checks Image and SelImage against the parent's ImageList and reports
' selection through the parent's SelectedItem.
Imports System.ComponentModel

<VB6Object("MSComctlLib.ComboItems", DefaultMember:="Item")>
Public Class VB6ComboItems
    Inherits VB6ControlItemCollectionBase(Of VB6ImageCombo, VB6ComboItem, System.Windows.Forms.ComboBox.ObjectCollection, Object)

#Region "Constructor"

    Friend Sub New(ByVal control As VB6ImageCombo)
        ' Base index 1 makes Add's index one-based, and the wrapped collection is the control's
        ' own Items list, so changes made here appear in the control directly.
        MyBase.New(control, control.Items, 1)
    End Sub

#End Region
    Public Function Add(Optional ByVal index As Integer = -1, Optional ByVal key As String = Nothing, Optional ByVal text As String = "", Optional ByVal image As Object = Nothing, Optional ByVal selImage As Object = Nothing, Optional ByVal indentation As Integer = -1) As VB6ComboItem

        ' Runs the base class's checks on the requested position and key before the item is built
        ' or stored.
        OnAddItem(index, key)
        ' Any negative indentation, including the default -1, takes the control's own Indentation
        ' value.
        If indentation < 0 Then indentation = ParentControl.Indentation
        ' The VB6ComboItem itself is the object stored in the combo box, which shows its Text
        ' through ToString; items of equal text stay apart. UpdateTables gets the same reference
        ' to link it back to this VB6ComboItem.
        Dim vb6Item As New VB6ComboItem(Nothing, Me)
        Dim item As Object = vb6Item
        ' The wrapper's Object is set to the same reference that is placed in the list below.
        DirectCast(vb6Item, VB6ControlItemBase).Object = item
        vb6Item.Text = text
        If key IsNot Nothing Then
            ' Only a supplied key goes through the Key setter, which registers it through
            ' ChangeItemKey; a Nothing key keeps the empty default.
            vb6Item.Key = key
        End If
        ' Image is set before SelImage because the Image setter copies into an empty SelImage; the
        ' next line then overwrites that copy with the explicit selImage, even when selImage is
        ' Nothing.
        vb6Item.Image = image
        vb6Item.SelImage = selImage
        vb6Item.Indentation = indentation

        If index = -1 Then
            Collection.Add(item)
        Else
            ' Converts the one-based index to a zero-based list slot, so index 3 inserts at slot
            ' 2.
            Collection.Insert(index - BaseIndex, item)
        End If

        UpdateTables(index, item, vb6Item)

        ParentControl.FireChangeEvent()
        Return vb6Item

    End Function

    Public Overrides Sub Remove(ByVal indexOrKey As Object)
        MyBase.Remove(indexOrKey)
        ParentControl.FireChangeEvent()
    End Sub

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ComboItems
        Return VB6Variant.ConvertToType(Of VB6ComboItems)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6ComboItems) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

End Class


<VB6Object("MSComctlLib.ComboItem", DefaultMember:="Text")>
Public Class VB6ComboItem
    Inherits VB6ControlItemBase(Of VB6ComboItems, Object)

#Region "Constructor"

    Friend Sub New(ByVal item As Object, ByVal collection As VB6ComboItems)
        MyBase.New(item, collection)
    End Sub

#End Region
    Public Overrides Function ToString() As String
        Return Text
    End Function

#Region "Properties"

    Private m_Key As String = ""
    Public Overrides Property Key() As String
        Get
            Return m_Key
        End Get
        Set(ByVal value As String)
            ' Stores the key that ChangeItemKey returns, not necessarily the value requested.
            m_Key = Collection.ChangeItemKey(Me, value)
        End Set
    End Property

    Public Overloads Overrides ReadOnly Property Index() As Short
        Get
            Return Collection.GetItemIndex(Me)
        End Get
    End Property

    Private m_Text As String
    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            ' The value is stored through FixNullString0, and that stored text is what ToString
            ' returns for the combo to display.
            m_Text = VB6Support.FixNullString0(value)
        End Set
    End Property

    Private m_Indentation As Integer
    Public Property Indentation() As Integer
        Get
            Return m_Indentation
        End Get
        Set(ByVal value As Integer)
            m_Indentation = value
        End Set
    End Property

    Public Property Image() As Object
        Get
            Return m_Image
        End Get
        Set(ByVal value As Object)
            ' CheckImageIndex raises before anything is stored when a numeric index is out of
            ' range or the value is neither Nothing, a string nor numeric.
            VB6ImageList.CheckImageIndex(Me.Collection.ParentControl.ImageList, value, True)
            m_Image = value
            ' A new Image also becomes the SelImage, but only while no SelImage has been set.
            If SelImage Is Nothing Then
                SelImage = value
            End If
        End Set
    End Property
    Private m_Image As Object

    Public Property SelImage() As Object
        Get
            Return m_SelImage
        End Get
        Set(ByVal value As Object)
            VB6ImageList.CheckImageIndex(Me.Collection.ParentControl.ImageList, value, True)
            m_SelImage = value
        End Set
    End Property
    Private m_SelImage As Object

    Public Property Selected() As Boolean
        Get
            ' Uses a reference comparison, so only this exact wrapper counts as selected.
            Return (Me Is Me.Collection.ParentControl.SelectedItem)
        End Get
        Set(ByVal value As Boolean)
            ' True makes this item the control's SelectedItem; False deselects it when it is the
            ' SelectedItem and leaves another item's selection alone.
            If value Then
                Me.Collection.ParentControl.SelectedItem = Me
            ElseIf Selected Then
                Me.Collection.ParentControl.SelectedItem = Nothing
            End If
        End Set
    End Property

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

#Region "Conversion Operators"
    'Conversion operators

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ComboItem
        Return VB6Variant.ConvertToType(Of VB6ComboItem)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6ComboItem) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

#End Region

End Class
