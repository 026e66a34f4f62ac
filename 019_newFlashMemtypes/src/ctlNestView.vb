' Provides a two-list browser over a pluggable query source. Typing a query, or clicking a row in
' lstData, runs myQuerier.queryIt and appends the query and its results, one level deeper, to
' lstData. lstIndex holds bookmarked rows that expand and collapse in place. Each list splits a
' click by where the mouse went down: the "<" icon column, the "X" icon column or the text.
' MouseDown stores that choice and the following Click acts on it, so Click relies on MouseDown
' having run first. Rows starting with "*" are data rows that are drawn in a fixed-width font and
' never run as queries.
Option Explicit On
Imports System.Drawing

Public Class ctlNestView


    '*********************************************************************
    Private lstIndexMouseAct As Integer
    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click

        If lstIndex.SelectedIndex < 0 Or lstIndex.SelectedIndex >= lstIndex.Items.Count Then
            Return
        End If
        ' A text click runs the row as a new root query at level 0, which clears lstData first.
        If lstIndexMouseAct = 0 Then
            Dim ni As nestItem = TryCast(lstIndex.Items(lstIndex.SelectedIndex), nestItem)
            If ni IsNot Nothing Then
                Dim qs As String = ni.dat
                If String.IsNullOrEmpty(qs) Then Return
                If qs(0) = "*"c Then Return
                handleQuery(qs, 0)
            End If
            Return
        End If
        If lstIndexMouseAct = 1 Then
            Dim extended As Boolean = False
            Dim ni As nestItem = TryCast(lstIndex.Items(lstIndex.SelectedIndex), nestItem)
            If ni Is Nothing Then
                Return
            End If
            ' Collapse removes the row just below the clicked one for as long as that row is
            ' indented deeper, so the whole subtree goes; levels 0,1,2,0 with the first row
            ' clicked leave 0,0.
            Do
                Dim nix As nestItem = Nothing
                If lstIndex.SelectedIndex < (lstIndex.Items.Count - 1) Then
                    nix = TryCast(lstIndex.Items(lstIndex.SelectedIndex + 1), nestItem)
                End If
                If nix IsNot Nothing Then
                    If nix.indentLevel > ni.indentLevel Then
                        lstIndex.Items.RemoveAt(lstIndex.SelectedIndex + 1)
                        extended = True
                        Continue Do
                    End If
                End If
                Exit Do
            Loop
            ' Nothing was removed, so expand instead: each result is inserted directly beneath the
            ' clicked row, one level deeper, keeping the result order.
            If Not extended Then
                'query for additional items
                Dim indexAnchor As Integer = lstIndex.SelectedIndex
                Dim rows As IEnumerable(Of String) = myQuerier.queryIt(ni.dat)
                For Each item As String In rows
                    indexAnchor = indexAnchor + 1
                    lstIndex.Items.Insert(indexAnchor, New nestItem(item, ni.indentLevel + 1))
                Next
            End If
        End If
        If lstIndexMouseAct = 2 Then
            lstIndex.Items.RemoveAt(lstIndex.SelectedIndex)
        End If
    End Sub
    Private Sub lstIndex_MouseDown(sender As Object, e As MouseEventArgs) Handles lstIndex.MouseDown
        lstIndexMouseAct = 0
        ' Hit test against the icon columns painted by nestItem.draw: x 0 to 15 is the add icon,
        ' 16 to 31 the delete icon, anything further right is text.
        If e.X < nestItem.AddIconWidth Then
            lstIndexMouseAct = 1
            Return
        End If
        If e.X < nestItem.AddIconWidth + nestItem.DeleteIconWidth Then
            lstIndexMouseAct = 2
            Return
        End If
    End Sub
    '*********************************************************************
    Private lstDataMouseAct As Integer
    Private Sub lstData_Click(sender As Object, e As EventArgs) Handles lstData.Click
        If lstData.SelectedIndex < 0 Or lstData.SelectedIndex >= lstData.Items.Count Then
            Return
        End If
        If lstDataMouseAct = 0 Then
            Dim ni As nestItem = TryCast(lstData.Items(lstData.SelectedIndex), nestItem)
            If ni IsNot Nothing Then
                Dim qs As String = ni.dat
                If String.IsNullOrEmpty(qs) Then Return
                If qs(0) = "*"c Then Return
                ' Passing the row's own level as ref keeps the rows above that level and replaces
                ' everything at or below it with this query and its results.
                handleQuery(qs, ni.indentLevel)
            End If
            Return
        End If

        If lstDataMouseAct = 1 Then
            Dim ni As nestItem = TryCast(lstData.Items(lstData.SelectedIndex), nestItem)
            If ni IsNot Nothing Then
                ' The add icon bookmarks the row in lstIndex as a new top-level entry, copying
                ' only its text.
                lstIndex.Items.Add(New nestItem(ni.dat, 0))
            End If
            Return
        End If
        If lstDataMouseAct = 2 Then
            lstData.Items.RemoveAt(lstData.SelectedIndex)
            Return
        End If
    End Sub
    Private Sub lstData_MouseDown(sender As Object, e As MouseEventArgs) Handles lstData.MouseDown
        lstDataMouseAct = 0
        If e.X < nestItem.AddIconWidth Then
            lstDataMouseAct = 1
            Return
        End If
        If e.X < nestItem.AddIconWidth + nestItem.DeleteIconWidth Then
            lstDataMouseAct = 2
            Return
        End If
    End Sub
    '*********************************************************************

    Private Sub lstData_DrawItem(sender As Object, e As DrawItemEventArgs) Handles lstData.DrawItem, lstIndex.DrawItem
        ' Both lists are painted here: a selected row gets a yellow diagonal from bottom-left to
        ' top-right and other rows a GhostWhite one, and then the item paints its icons and text.
        Try
            If e.Index >= 0 Then
                If (e.State And DrawItemState.Selected) Then
                    e.Graphics.DrawLine(Pens.Yellow, e.Bounds.Left, e.Bounds.Bottom, e.Bounds.Right, e.Bounds.Top)
                Else

                    e.Graphics.DrawLine(Pens.GhostWhite, e.Bounds.Left, e.Bounds.Bottom, e.Bounds.Right, e.Bounds.Top)
                End If
                Dim nitm As nestItem = DirectCast(DirectCast(sender, ListBox).Items(e.Index), nestItem)
                nitm.draw(e.Graphics, e.Bounds)
            End If
        Catch ex As Exception
            ' Any failure, such as a row that is not a nestItem, is drawn as a red cross over the
            ' row and is not raised from the paint event.
            e.Graphics.DrawLine(Pens.Red, e.Bounds.Left, e.Bounds.Top, e.Bounds.Right, e.Bounds.Bottom)
            e.Graphics.DrawLine(Pens.Red, e.Bounds.Left, e.Bounds.Bottom, e.Bounds.Right, e.Bounds.Top)
        End Try
    End Sub

    '*********************************************************************
    Public myQuerier As iQueryCollection = New nullQuery()
    ''' <summary>
    ''' Runs query and shows it at level ref. A ref of 0 or less starts over; otherwise every row at
    ''' level ref or deeper, anywhere in the list, is removed first. With TEST(0), TEST1234(1),
    ''' *TEST1234(2), TEST4567(1), clicking TEST4567 leaves only TEST, then appends TEST4567 at 1
    ''' and its results at 2. The default nullQuery adds no result rows.
    ''' </summary>
    Public Sub handleQuery(ByVal query As String, ByVal ref As Integer)

        If ref <= 0 Then
            lstData.Items.Clear()
        Else
            If lstData.Items.Count <> 0 Then lstData.SelectedIndex = 0
            ' Walking backwards means each RemoveAt never shifts a row that is still to be
            ' checked.
            For i As Integer = lstData.Items.Count - 1 To 0 Step -1
                Dim ni As nestItem = TryCast(lstData.Items(i), nestItem)
                If ni Is Nothing OrElse ni.indentLevel >= ref Then lstData.Items.RemoveAt(i)
            Next
            ' Selects the last row kept, or clears the selection with -1 when none is left.
            lstData.SelectedIndex = lstData.Items.Count - 1
        End If
        ' queryIt takes its argument ByRef, so an implementation that reassigns it changes the
        ' text of the row added next and of txtEntry.
        Dim xr As IEnumerable(Of String) = myQuerier.queryIt(query)
        lstData.Items.Add(New nestItem(query, ref))
        For Each s As String In xr
            lstData.Items.Add(New nestItem(s, ref + 1))
        Next
        ' The query is left fully selected in txtEntry so the next typed text replaces it.
        txtEntry.Text = query
        txtEntry.Focus()
        txtEntry.SelectAll()
    End Sub
    Private Sub txtEntry_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtEntry.KeyPress
        ' Enter runs the typed text as a new root query; row 0 always exists afterwards because
        ' handleQuery adds the query row itself.
        If e.KeyChar = Chr(13) Then
            handleQuery(txtEntry.Text, 0)
            lstData.SelectedIndex = 0
        End If
    End Sub
    '*********************************************************************

    Public Interface iQueryCollection
        ''' <summary>
        ''' Returns the child rows for a query; a result starting with "*" becomes a data row that
        ''' cannot be queried further.
        ''' </summary>
        Function queryIt(ByRef theQuery As String) As IEnumerable(Of String)
    End Interface

    Public Class nullQuery
        Implements iQueryCollection
        ''' <summary>
        ''' An empty result for every query means a query shows only its own row until a real
        ''' querier is assigned.
        ''' </summary>
        Public Function queryIt(ByRef theQuery As String) As IEnumerable(Of String) Implements iQueryCollection.queryIt
            Return New String() {}
        End Function
    End Class
    '*********************************************************************
    Public Class nestItem
        ''' <summary>
        ''' These widths set the hit-test columns of both MouseDown handlers, while draw uses the
        ''' literal offsets 0, 16 and 32, so the two must be kept in step.
        ''' </summary>
        Public Const AddIconWidth As Integer = 16
        Public Const DeleteIconWidth As Integer = 16

        Public indentLevel As Integer
        Public dat As String
        ''' <summary>
        ''' The fonts are shared by every item: bold Arial for query rows and Lucida Console for "*"
        ''' data rows, both 12 pixels.
        ''' </summary>
        Private Shared myNormalFont As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Pixel, 0)
        Private Shared myDataFont As New Font("Lucida Console", 12, FontStyle.Regular, GraphicsUnit.Pixel, 0)
        Private Shared myIconFont As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Pixel, 0)
        Dim xOfs As Integer
        ''' <summary>
        ''' Paints nothing for an empty row; otherwise it draws both icons, then the text after the
        ''' 32-pixel icon area, indented 8 pixels per level, so level 2 starts at 48.
        ''' </summary>
        Public Sub draw(g As Graphics, b As Rectangle)
            With g
                If Not String.IsNullOrEmpty(dat) Then
                    .DrawString("<", myIconFont, Brushes.Green, b.Left, b.Top)
                    .DrawString("X", myIconFont, Brushes.Red, b.Left + 16, b.Top)
                    If dat(0) <> "*"c Then
                        xOfs = 32 + indentLevel * 8
                        .DrawString(dat, myNormalFont, Brushes.Black, b.Left + xOfs, b.Top)
                    Else
                        xOfs = 32 + indentLevel * 8
                        .DrawString(dat, myDataFont, Brushes.Black, b.Left + xOfs, b.Top)
                    End If
                End If
            End With
        End Sub

        Public Sub New(dat As String, indent As Integer)
            Me.dat = dat
            Me.indentLevel = indent
        End Sub
    End Class

End Class
