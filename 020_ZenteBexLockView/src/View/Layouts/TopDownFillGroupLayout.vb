' Fills DevExpress layout controls from dictionaries of controls and adds a strip of dialog
' buttons. Init turns each non-empty named group into a captioned layout group and, given a row
' plan, moves later groups beside earlier ones. InitComplexLayout deals controls into row or
' column groups in enumeration order, and AssignButtons appends a borderless right-to-left button
' group. The shared counter is the only state kept between calls.
Imports System.Runtime.CompilerServices
Imports DevExpress.XtraLayout

Namespace View.Layouts
Public NotInheritable Class TopDownFillGroupLayout
   Public Sub New()

   End Sub

   ''' <summary>
   ''' Shared by all Init calls and never reset, so GRP names stay distinct across every layout
   ''' control built in one process.
   ''' </summary>
   Private Shared groupCtx As Integer = 1

   ''' <summary>
   ''' A control whose key starts with an underscore gets no caption. rows gives how many
   ''' consecutive non-empty groups share each row, and its values are removed from the caller's
   ''' list as they are used.
   ''' </summary>
   Public Shared Sub Init(lc As LayoutControl, groups As Dictionary(Of String, Dictionary(Of String, Control)), Optional rows As List(Of Integer) = Nothing,
                          Optional withEmptySpace As Boolean = True)
      lc.AllowCustomization = False
      lc.Dock = DockStyle.Fill

      'enables us to group tabs back to rows, again
      Dim groupList As New List(Of LayoutGroup)
      'hold the amount of items to group together
      Dim rowCounter As Integer
      'indicable if in just added row there were enought items to fill the whole row
      Dim justAdded As Boolean

      For Each group In groups
         If group.Value.Count = 0 Then
            Continue For
         End If

         Dim g As New LayoutControlGroup With {
             .Name = $"GRP{groupCtx}",
             .Text = group.Key
         }

         ' Select is lazy, so AddItem runs as Where pulls each entry. Every control is added, and
         ' only underscore-keyed items reach the loop body.
         For Each c In group.Value.Select(Function(control As KeyValuePair(Of String, Control)) New With {control, .item11 = g.AddItem(control.Key, control.Value)}).Where(Function(a) a.control.Key.ToString.StartsWith("_")).Select(Function(a) a.item11)
            c.TextVisible = False
         Next

         lc.Root.AddGroup(g)

         'group again
         If Not rows Is Nothing Then
            'in this case the rowCounter is 0 if and only if one of the following case are true:
            '1. It is the very first loop
            '2. The amount of items in one row was enough to fill a whole row
            If rowCounter = 0 AndAlso rows.Count <> 0 Then
               rowCounter = rows(0)
               rows.RemoveAt(0)
               justAdded = True
            End If

            ' Example with rows {2, 3} and groups A to F: A takes 2 and stays put; B moves right
            ' of A and the counter reaches 0; C takes 3; D and E follow C; F finds the list empty
            ' and sits alone. A value of 0 or 1 leaves its group alone.
            If Not justAdded AndAlso rowCounter <> 0 AndAlso groupList.Count <> 0 Then
               g.Move(groupList.Last, DevExpress.XtraLayout.Utils.InsertType.Right)
            End If

            If rowCounter > 0 Then
               rowCounter -= 1
            End If

            justAdded = False
         End If

         groupList.Add(g)

         groupCtx += 1
      Next

      'add empty space item to make it visuall more appealing
      If groups.Count > 0 AndAlso withEmptySpace Then
         ' The check uses the dictionary count, so the filler is added even when every group was
         ' empty and skipped.
         lc.Root.AddItem(New EmptySpaceItem)
      End If
   End Sub

   ''' <summary>
   ''' Controls go into groups in enumeration order. Surplus controls are left out, and groups after
   ''' the controls run out are still added empty. Sizes are percentages of the control's current
   ''' size, so a 400-pixel-high control with rowHeights(0) = 25 gives row one 100 pixels; groups
   ''' without an entry keep their default size.
   ''' </summary>
   Public Shared Sub InitComplexLayout(lc As LayoutControl, controls As Dictionary(Of String, Control), Optional rows As List(Of Integer) = Nothing, Optional columns As List(Of Integer) = Nothing,
                                       Optional rowHeights As List(Of Integer) = Nothing, Optional columnWidths As List(Of Integer) = Nothing)
      lc.AllowCustomization = False
      lc.Dock = DockStyle.Fill

      Dim controlIndex As Integer = 0

      ' Exactly one of rows and columns must be supplied; passing both or neither throws
      ' ArgumentException.
      If rows IsNot Nothing AndAlso columns IsNot Nothing Then
         Throw New ArgumentException("You cannot specify both rows and columns at the same time. Please choose one layout method.")
      End If

      If rows IsNot Nothing Then
         'Horizontal Stack - Rows Layout
         Dim totalHeight As Integer = lc.Height

         For rowIdx = 0 To rows.Count - 1
            Dim rowGroup As New LayoutControlGroup With {
               .Name = $"ROW{rowIdx}",
               .Text = $"Row {rowIdx + 1}"
            }

            If rowHeights IsNot Nothing AndAlso rowIdx < rowHeights.Count Then
               rowGroup.Height = CInt(totalHeight * rowHeights(rowIdx) / 100.0)
            End If


            For itemInRow = 0 To rows(rowIdx) - 1
               If controlIndex >= controls.Count Then Exit For
               Dim kv = controls.ElementAt(controlIndex)
               rowGroup.AddItem(kv.Key, kv.Value)
               controlIndex += 1
            Next
            lc.Root.AddGroup(rowGroup)
         Next
      ElseIf columns IsNot Nothing Then
         'Vertical Stack - Columns Layout
         Dim totalWidth As Integer = lc.Width

         For colIdx = 0 To columns.Count - 1
            Dim colGroup As New LayoutControlGroup With {
               .Name = $"COL{colIdx}",
               .Text = $"Column {colIdx + 1}"
            }
            If columnWidths IsNot Nothing AndAlso colIdx < columnWidths.Count Then
               colGroup.Width = CInt(totalWidth * columnWidths(colIdx) / 100.0)
            End If

            For itemInColumn = 0 To columns(colIdx) - 1
               If controlIndex >= controls.Count Then Exit For
               Dim kv = controls.ElementAt(controlIndex)
               colGroup.AddItem(kv.Key, kv.Value)
               controlIndex += 1
            Next
            lc.Root.AddGroup(colGroup)
         Next
      Else
         Throw New ArgumentException("Either rows or columns must be specified to build the layout.")
      End If
   End Sub


   ''' <summary>
   ''' Each DialogResult becomes an 88 by 25 button named and labelled with its enum name, spaced 8
   ''' pixels on the left. With right-to-left flow, the first entry sits at the right edge.
   ''' </summary>
   Public Shared Sub AssignButtons(ByRef lc As LayoutControl, ByRef buttons() As DialogResult)
      Dim buttonGroup As New LayoutControlGroup

      With buttonGroup
         .GroupBordersVisible = False
         .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
         .LayoutMode = DevExpress.XtraLayout.Utils.LayoutMode.Flow
      End With

      For Each button In buttons
         Dim buttonItem = buttonGroup.AddItem
         buttonItem.TextVisible = False
         buttonItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
         buttonItem.Size = New Size(88, 25)
         buttonItem.Spacing = New DevExpress.XtraLayout.Utils.Padding(8, 0, 0, 0)

         buttonItem.Control = New DevExpress.XtraEditors.BaseButton With {
             .Name = button.ToString,
             .Text = button.ToString,
             .DialogResult = button
         }

         buttonGroup.AddItem(buttonItem)
      Next

      lc.Root.AddGroup(buttonGroup)
   End Sub
End Class
End Namespace
