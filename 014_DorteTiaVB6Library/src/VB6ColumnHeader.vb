' Wraps a Windows Forms ColumnHeader as a VB6-style column header object that belongs to a
' VB6ColumnHeaders collection. Key and Index are delegated to that collection, which tracks keys
' and positions. Other properties read and write the wrapped header directly. Icon, Position and
' SubItemIndex use 1-based values, while the .NET properties behind them are 0-based, so each one
' shifts by one. Width is converted between pixels and the parent control's units, and Left is
' added up from the widths of earlier headers.
Option Explicit On
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing

''' <summary>
''' Represents a column header in a <see cref="VB6ListView">VB6ListView</see> control. This class emulates the VB6 MSComctlLib.ColumnHeader class.
''' </summary>
<VB6Object("MSComctlLib.ColumnHeader", DefaultMember:="Text")>
Public Class VB6ColumnHeader
    Inherits VB6ControlItemBase(Of VB6ColumnHeaders, ColumnHeader)

    Private m_Key As String = ""
    Private m_Width As Single

    Friend Sub New(ByVal item As ColumnHeader, ByVal collection As VB6ColumnHeaders)
        MyBase.New(item, collection)
        item.Tag = SplitAssignTagProperty(Me, item.Tag)
    End Sub

    Public Overrides Property Key As String
        Get
            Return m_Key
        End Get
        Set(ByVal value As String)
            ' The stored key is whatever the collection returns, so the field stays in step with
            ' the collection's key lookup.
            m_Key = Collection.ChangeItemKey(Me, value)
        End Set
    End Property

    Public Overloads Overrides ReadOnly Property Index As Short
        Get
            Return Collection.GetItemIndex(Me)
        End Get
    End Property

    Public Property Icon As Object
        Get
            ' ImageIndex is -1 when no numeric image is set, so the key is returned instead;
            ' ImageIndex 2 comes back as 3.
            If Me.Object.ImageIndex >= 0 Then
                Return Me.Object.ImageIndex + 1
            Else
                Return Me.Object.ImageKey
            End If
        End Get
        Set(ByVal value As Object)
            ' When column header icons are disabled on the parent, assignments are silently
            ' ignored.
            If Not Collection.ParentControl.ColumnHeaderIconsEnabled Then Exit Property
            ' The value is checked against the SmallIcons list; the final flag is False while the
            ' parent control is initializing.
            VB6ImageList.CheckImageIndex(Collection.ParentControl.SmallIcons, value, Not Collection.ParentControl.ObjectIsInitializing)
            If TypeOf value Is String Then
                ' If the property is set to a string, use it as the key of a ListImage object
                Me.Object.ImageKey = CStr(value)
            Else
                ' A VB6 icon number of 1 becomes ImageIndex 0.
                Me.Object.ImageIndex = CInt(value) - 1 ' Offset index by 1
            End If
        End Set
    End Property

    Public Property ImageKey As String
        Get
            Return Me.Object.ImageKey
        End Get
        Set(ByVal value As String)
            Me.Object.ImageKey = value
        End Set
    End Property

    Public Property Alignment As MSComctlLib.ListColumnAlignmentConstants
        Get
            Select Case Me.Object.TextAlign
                Case HorizontalAlignment.Left
                    Return MSComctlLib.ListColumnAlignmentConstants.lvwColumnLeft
                Case HorizontalAlignment.Right
                    Return MSComctlLib.ListColumnAlignmentConstants.lvwColumnRight
                ' Any alignment other than Left or Right, including Center, reports as
                ' lvwColumnCenter.
                Case Else
                    Return MSComctlLib.ListColumnAlignmentConstants.lvwColumnCenter
            End Select
        End Get
        Set(ByVal value As MSComctlLib.ListColumnAlignmentConstants)
            Select Case value
                Case MSComctlLib.ListColumnAlignmentConstants.lvwColumnLeft
                    Me.Object.TextAlign = HorizontalAlignment.Left
                Case MSComctlLib.ListColumnAlignmentConstants.lvwColumnRight
                    Me.Object.TextAlign = HorizontalAlignment.Right
                Case MSComctlLib.ListColumnAlignmentConstants.lvwColumnCenter
                    Me.Object.TextAlign = HorizontalAlignment.Center
                Case Else
                    ' Values outside the three constants are rejected rather than mapped.
                    InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    Public Property [Text] As String
        Get
            Return Me.Object.Text
        End Get
        Set(ByVal value As String)
            Me.Object.Text = FixNullString(value)
        End Set
    End Property

    Public Property Tag As Object
        Get
            Return Me.Object.Tag
        End Get
        Set(ByVal value As Object)
            Me.Object.Tag = value
        End Set
    End Property

    Public Property Left As Single
        Get
            Dim x = 0.0F
            ' Widths of the headers at collection indexes 1 through Index-1 are summed, which
            ' follows collection order rather than display order; for Index 3 with widths 100 and
            ' 200 this gives 300, and for Index 1 it gives 0.
            For i = 1 To Index - 1
                x += Collection(i).Width
            Next
            Return x
        End Get
        Set(ByVal value As Single)
            ' Left is derived, so any assignment raises the read-only error.
            ReadOnlyProperty(Nothing)
        End Set
    End Property

    Public Property Width As Single
        Get
            Return FromPixelX(Collection.ParentControl, Me.Object.Width, True)
        End Get
        Set(ByVal value As Single)
            Me.Object.Width = ToPixelX(Collection.ParentControl, value, True)
        End Set
    End Property

    Public Property Position As Short
        Get
            ' DisplayIndex is 0-based, so the leftmost displayed column reports Position 1.
            Return Me.Object.DisplayIndex + 1
        End Get
        Set(ByVal value As Short)
            Me.Object.DisplayIndex = value - 1
        End Set
    End Property

    Public ReadOnly Property SubItemIndex As Short
        Get
            ' The first header (Index 1) maps to sub-item 0, the item's own text.
            Return CShort(Index - 1)
        End Get
    End Property

    Public Shared Shadows Widening Operator CType(ByVal var As VB6Variant) As VB6ColumnHeader
        Return VB6Variant.ConvertToType(Of VB6ColumnHeader)(var)
    End Operator

    Public Shared Shadows Widening Operator CType(ByVal obj As VB6ColumnHeader) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
End Class
