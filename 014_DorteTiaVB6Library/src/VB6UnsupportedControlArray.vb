' Presents a control collection that is always empty: Count, LBound, UBound and Item each return
' zero, enumeration yields nothing, and Load and Unload accept an index but do nothing, so For
' Each over it never runs its body.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.ComponentModel.Design
Imports System.Collections
Imports System.Diagnostics

Public Class VB6UnsupportedControlArray
    Implements IEnumerable

    <DebuggerNonUserCode()>
    Public Sub New()
    End Sub

    Public ReadOnly Property Count() As Short
        Get
            Return 0
        End Get
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public ReadOnly Property Item(ByVal index As Short) As Object
        Get
            ' Any index gives the boxed integer zero, not a control.
            Return 0
        End Get
    End Property

    Public Function LBound() As Short
        Return 0
    End Function

    Public Function UBound() As Short
        Return 0
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' A fresh empty list each call, so enumeration ends at once.
        Dim lst As New List(Of Object)
        Return lst.GetEnumerator
    End Function

    Public Sub Load(ByVal index As Short)
    End Sub

    Public Sub Unload(ByVal index As Short)
    End Sub

End Class
