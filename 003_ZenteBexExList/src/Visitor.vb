' Walks a DevExpress filter criteria tree and collects, in visit order, the string form of the
' operand each operator tests. Group operators recurse into their children, plain operand values
' contribute their value, and function operators contribute nothing.
Imports DevExpress

Public Class Visitor
	Implements Data.Filtering.ICriteriaVisitor

	''' <summary>
	''' Accumulates across calls and is never cleared here, so reusing one instance appends to
	''' earlier results.
	''' </summary>
	Public List As New List(Of String)

	Public Sub Visit(theOperator As Data.Filtering.BetweenOperator) Implements Data.Filtering.ICriteriaVisitor.Visit
		List.Add(theOperator.TestExpression.ToString)
	End Sub

	''' <summary>
	''' The right operand is ignored; only the left side is recorded.
	''' </summary>
	Public Sub Visit(theOperator As Data.Filtering.BinaryOperator) Implements Data.Filtering.ICriteriaVisitor.Visit
		List.Add(theOperator.LeftOperand.ToString)
	End Sub

	Public Sub Visit(theOperator As Data.Filtering.UnaryOperator) Implements Data.Filtering.ICriteriaVisitor.Visit
		List.Add(theOperator.Operand.ToString)
	End Sub

	Public Sub Visit(theOperator As Data.Filtering.InOperator) Implements Data.Filtering.ICriteriaVisitor.Visit
		List.Add(theOperator.LeftOperand.ToString)
	End Sub

	Public Sub Visit(theOperator As Data.Filtering.GroupOperator) Implements Data.Filtering.ICriteriaVisitor.Visit
		For i As Integer = 0 To theOperator.Operands.Count - 1
			theOperator.Operands(i).Accept(Me)
		Next
	End Sub

	Public Sub Visit(theOperand As Data.Filtering.OperandValue) Implements Data.Filtering.ICriteriaVisitor.Visit
		List.Add(theOperand.Value.ToString)
	End Sub

	Public Sub Visit(theOperator As Data.Filtering.FunctionOperator) Implements Data.Filtering.ICriteriaVisitor.Visit
	End Sub

End Class
