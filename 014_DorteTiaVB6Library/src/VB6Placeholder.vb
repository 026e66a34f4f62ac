' Stands in for a control that has no working counterpart here: a ContainerControl with a red
' background, so it is easy to spot on a form. It still implements IVB6Control, so code expecting
' a VB6 control can use it. Name passes straight through to the base control. Index, Container and
' Parent are worked out by VB6Utils from this control each time they are read rather than stored,
' and the two CType operators convert to and from VB6Variant.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing

''' ------------------------------------------------------------------------
''' <exclude/>
''' <summary>
''' Special replacement for VB6 controls that are currently not supported 
''' </summary>
''' ------------------------------------------------------------------------
<DefaultEvent("Click"), ToolboxItem(False)> _
Public Class VB6Placeholder
    Inherits ContainerControl
    Implements IVB6Control

    Public Sub New()
        ' The red background is the only visible behaviour, marking where the unsupported control
        ' sits.
        BackColor = Color.Red
    End Sub

    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            ' Assigning Container moves the control through VB6Utils.ChangeContainer instead of
            ' keeping the value in a field.
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Placeholder
        Return VB6Variant.ConvertToType(Of VB6Placeholder)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6Placeholder) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Placeholder)(obj)
    End Operator
End Class
