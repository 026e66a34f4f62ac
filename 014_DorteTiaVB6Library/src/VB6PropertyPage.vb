' Base class for VB6-style property pages, built on VB6UserControl, holding a caption and a
' Changed flag and declaring the property-page events. The VB6Object attribute lists members to
' ignore and, through a negative-lookahead pattern, which inherited members are carried over.
' VB6SelectedControls is a read-only collection of objects whose default member is Item.
' SelectedControls hands back a new instance of it on every read.
Imports DorteTia.VB6Library.Events
Imports System.Windows.Forms
Imports System.ComponentModel

''' ------------------------------------------------------------------------
''' <exclude/>
''' <summary>
''' VB6 property page base class.
''' </summary>
''' ------------------------------------------------------------------------
<ToolboxItem(False)> _
<VB6Object("VB.PropertyPage", IgnoreMembers:="Caption|ClientHeight|ClientLeft|ClientTop|ClientWidth|ScaleWidth|ScaleHeight", InheritedMembers:="(?!AccessKeys|Ambient|BackColor|BackStyle|ClipBehavior|ContainedControls|ContainerHwnd|DataMembers|Enabled|EventsFrozen|Extender|HitBehavior|HyperLink|MaskColor|MaskPicture|Parent|ParentControls|PropertyPages|AsyncRead|CancelAsyncRead|CanPropertyChange|DataMemberChanged|PropertyChanged|Size|AccessKeyPress|AmbientChanged|AsyncReadComplete|AsyncReadProgress|EnterFocus|ExitFocus|GetDataMember|Hide|HitTest|InitProperties|ReadProperties|Resize|Show|WriteProperties).+")> _
<DefaultEvent("Click")> _
Public Class VB6PropertyPage
    Inherits VB6UserControl
    Private m_Caption As String = ""
    Private m_Changed As Boolean

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Caption() As String
        Get
            Return m_Caption
        End Get
        Set(ByVal value As String)
            m_Caption = VB6Support.FixNullString0(value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Changed() As Boolean
        Get
            Return m_Changed
        End Get
        Set(ByVal Value As Boolean)
            ' Changed is a plain flag: setting it raises no event and triggers no other action in
            ' this class.
            m_Changed = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelectedControls() As VB6SelectedControls
        Get
            ' Each read builds a new collection, so two reads never return the same object and a
            ' caller holding an earlier result does not see later changes.
            Return New VB6SelectedControls
        End Get
    End Property

    ''' <summary>
    ''' These events are Protected, so only the page itself and classes derived from it can attach
    ''' handlers.
    ''' </summary>
    Protected Event ApplyChanges As VB6EventHandler
    Protected Event EditProperty As VB6StringEventHandler
    Protected Event SelectionChanged As VB6EventHandler

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6PropertyPage
        ' Both conversions go through VB6Variant's generic helpers, so a page can be stored in a
        ' VB6Variant and read back from it.
        Return VB6Variant.ConvertToType(Of VB6PropertyPage)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6PropertyPage) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6PropertyPage)(obj)
    End Operator

End Class

''' ------------------------------------------------------------------------
''' <exclude/>
''' <summary>
''' This class represents a collection of the currently selected controls.
''' This class is replaced by simply using a array of controls.
''' </summary>
''' <remarks>
''' This class in not fully implemented but all its methods and properties
''' are replaced.
''' </remarks>
''' ------------------------------------------------------------------------
<VB6Object("VB.SelectedControls", DefaultMember:="Item")> _
Public Class VB6SelectedControls
    Inherits VB6ReadOnlyCollection(Of Object)
End Class
