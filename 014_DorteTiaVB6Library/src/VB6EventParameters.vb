Imports System.Collections.Generic

''' <summary>
''' Represents a collection of EventParameter objects. 
''' </summary>
<VB6Object("VBRUN.EventParameters", DefaultMember:="Item")>
Public Class VB6EventParameters
    Implements IEnumerable

    Private items As New List(Of VB6EventParameter)

    Friend Sub New()

    End Sub

    ''' <summary>
    ''' Returns the number of items in the collection.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return items.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns the item with either the specified parameter name or the specified index.
    ''' </summary>
    Public Default ReadOnly Property Item(index As Object) As VB6EventParameter
        Get
            ' The choice depends on the run-time type. A String selects by name, and anything else
            ' goes through CInt. For example, a Double 2.6 becomes position 3, while 2.5 rounds to
            ' even and becomes 2.
            If TypeOf index Is String Then
                Return Item(CStr(index))
            Else : Return Item(CInt(index))
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the item with the specified ordinal position 
    ''' in the collection, where the first parameter has position one.
    ''' </summary>
    Public Default ReadOnly Property Item(index As Integer) As VB6EventParameter
        Get
            ' Position one maps to list index zero. Position 0, or any position above Count, makes
            ' the List throw ArgumentOutOfRangeException.
            Return items.Item(index - 1)
        End Get
    End Property

    ''' <summary>
    ''' Returns the item with the specified parameter name.
    ''' </summary>
    Public Default ReadOnly Property Item(name As String) As VB6EventParameter
        Get
            ' Names are compared in list order, so if two parameters share a name the first one
            ' wins.
            For Each param As VB6EventParameter In items
                If param.Name = name Then Return param
            Next
            VB6Errors.SubscriptOutOfRange(Nothing)
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Friend, so only the library fills the collection. Items keep the order of the event's
    ''' parameters.
    ''' </summary>
    Friend Sub Add(evPar As VB6EventParameter)
        items.Add(evPar)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return items.GetEnumerator()
    End Function

End Class
