''' <summary>003 VB6ExList as frmDashboard fills and filters it.</summary>
Public Class ExListTests

    Private Shared Function NewList() As VB6ExList
        Dim l As New VB6ExList()
        l.ForceInitialize()
        For Each caption In {"Device Name", "Compliant?"}
            l.Columns.Add(New Column())
            l.Columns(l.Columns.Count - 1).Caption = caption
            l.Columns(l.Columns.Count - 1).Visible = True
        Next
        For Each row In {({"Lock A", "YES"}), ({"Lock B", "NO"}), ({"Lock C", "NO"})}
            l.Nodes.Add().SetValue(0, row(0))
            l.Nodes(l.Nodes.Count - 1).SetValue(1, row(1))
        Next
        Return l
    End Function

    <Fact>
    Public Sub ShowsNodesAndFiltersThemByACriterion()
        Dim l = NewList()
        Dim changes = 0
        AddHandler l.FilterChange, Sub() changes += 1
        Assert.Equal(3, l.VisibleNodesCount)
        l.ActiveFilterString = "[Compliant?] = 'NO'"
        Assert.Equal(2, l.VisibleNodesCount)
        Assert.Equal("Lock B", l.Nodes(l.TopVisibleNodeIndex).GetDisplayText(0))
        Assert.Equal(1, changes)
        l.ClearColumnsFilter()
        Assert.Equal(3, l.VisibleNodesCount)
    End Sub

    <Fact>
    Public Sub VisitorCollectsTheFilteredColumnNames()
        Dim v As New Visitor()
        CriteriaOperator.Parse("[Compliant?] = 'NO' And [Device Name] In ('Lock A', 'Lock B')").Accept(v)
        Assert.Equal({"[Compliant?]", "[Device Name]"}, v.List)
    End Sub

    <Fact>
    Public Sub FillingLeavesNoNodeFocused()
        Dim l = NewList()
        Dim selections = 0
        AddHandler l.SelectionChanged, Sub() selections += 1
        l.Nodes.Add().SetValue(0, "Lock D")
        Assert.Null(l.FocusedNode)
        Assert.Equal(0, selections)
        l.FocusedNode = l.Nodes(1)
        Assert.Equal(1, selections)
    End Sub

End Class
