' Stand-in for DevExpress.Data.Filtering (DevExpress is not to be had): criteria operators, their
' visitor, a parser for the criteria text the controls keep ([Field] = 'x' And ...), and evaluation
' of a criterion against a row.

Namespace DevExpress.Data.Filtering
    Public Interface ICriteriaVisitor
        Sub Visit(theOperator As BetweenOperator)
        Sub Visit(theOperator As BinaryOperator)
        Sub Visit(theOperator As UnaryOperator)
        Sub Visit(theOperator As InOperator)
        Sub Visit(theOperator As GroupOperator)
        Sub Visit(theOperand As OperandValue)
        Sub Visit(theOperator As FunctionOperator)
    End Interface

    Public Enum BinaryOperatorType
        Equal
        NotEqual
        Greater
        Less
        LessOrEqual
        GreaterOrEqual
        [Like]
    End Enum
    Public Enum UnaryOperatorType
        [Not]
        IsNull
        Minus
    End Enum
    Public Enum GroupOperatorType
        [And]
        [Or]
    End Enum
    Public Enum FunctionOperatorType
        Contains
        StartsWith
        EndsWith
        IsNullOrEmpty
        Upper
        Lower
    End Enum

    Public Class CriteriaOperatorCollection
        Inherits List(Of CriteriaOperator)
    End Class

    Public MustInherit Class CriteriaOperator
        Public MustOverride Sub Accept(visitor As ICriteriaVisitor)
        ''' <summary>The value of this criterion for a row whose fields are read through getField.</summary>
        Public MustOverride Function Evaluate(getField As Func(Of String, Object)) As Object

        Public Shared Function Parse(text As String, ParamArray parameters As Object()) As CriteriaOperator
            If String.IsNullOrWhiteSpace(text) Then Return Nothing
            Return New CriteriaParser(text, parameters).ParseAll()
        End Function

        Public Overloads Shared Function ToString(op As CriteriaOperator) As String
            Return If(op Is Nothing, "", op.ToString())
        End Function

        Public Shared Function Fits(op As CriteriaOperator, getField As Func(Of String, Object)) As Boolean
            If op Is Nothing Then Return True
            Dim v = op.Evaluate(getField)
            Return TypeOf v Is Boolean AndAlso CBool(v)
        End Function

        Friend Shared Function Compare(a As Object, b As Object) As Integer
            If a Is Nothing OrElse TypeOf a Is DBNull Then a = Nothing
            If b Is Nothing OrElse TypeOf b Is DBNull Then b = Nothing
            If a Is Nothing AndAlso b Is Nothing Then Return 0
            If a Is Nothing Then Return -1
            If b Is Nothing Then Return 1
            Dim da, db As Double
            If Not TypeOf a Is String AndAlso Not TypeOf b Is String AndAlso TypeOf a Is IConvertible AndAlso TypeOf b Is IConvertible AndAlso
                Not TypeOf a Is DateTime AndAlso Double.TryParse(System.Convert.ToString(a, CultureInfo.InvariantCulture), NumberStyles.Any, CultureInfo.InvariantCulture, da) AndAlso
                Double.TryParse(System.Convert.ToString(b, CultureInfo.InvariantCulture), NumberStyles.Any, CultureInfo.InvariantCulture, db) Then
                Return da.CompareTo(db)
            End If
            If TypeOf a Is DateTime AndAlso TypeOf b Is DateTime Then Return DirectCast(a, DateTime).CompareTo(b)
            If TypeOf a Is Boolean OrElse TypeOf b Is Boolean Then
                Dim ba, bb As Boolean
                If Boolean.TryParse(a.ToString(), ba) AndAlso Boolean.TryParse(b.ToString(), bb) Then Return ba.CompareTo(bb)
            End If
            Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCultureIgnoreCase)
        End Function

        Friend Shared Function Literal(v As Object) As String
            If v Is Nothing Then Return "null"
            If TypeOf v Is String Then Return "'" & CStr(v).Replace("'", "''") & "'"
            If TypeOf v Is DateTime Then Return "#" & DirectCast(v, DateTime).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "#"
            If TypeOf v Is Boolean Then Return If(CBool(v), "True", "False")
            Return System.Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class OperandProperty
        Inherits CriteriaOperator
        Public Property PropertyName As String
        Public Sub New()
        End Sub
        Public Sub New(propertyName As String)
            Me.PropertyName = propertyName
        End Sub
        Public Overrides Sub Accept(visitor As ICriteriaVisitor)
        End Sub
        Public Overrides Function Evaluate(getField As Func(Of String, Object)) As Object
            Return getField(PropertyName)
        End Function
        Public Overrides Function ToString() As String
            Return "[" & PropertyName & "]"
        End Function
    End Class

    Public Class OperandValue
        Inherits CriteriaOperator
        Public Property Value As Object
        Public Sub New()
        End Sub
        Public Sub New(value As Object)
            Me.Value = value
        End Sub
        Public Overrides Sub Accept(visitor As ICriteriaVisitor)
            visitor.Visit(Me)
        End Sub
        Public Overrides Function Evaluate(getField As Func(Of String, Object)) As Object
            Return Value
        End Function
        Public Overrides Function ToString() As String
            Return Literal(Value)
        End Function
    End Class

    Public Class ConstantValue
        Inherits OperandValue
        Public Sub New(value As Object)
            MyBase.New(value)
        End Sub
    End Class

    Public Class BinaryOperator
        Inherits CriteriaOperator
        Public Property LeftOperand As CriteriaOperator
        Public Property RightOperand As CriteriaOperator
        Public Property OperatorType As BinaryOperatorType
        Public Sub New()
        End Sub
        Public Sub New(left As CriteriaOperator, right As CriteriaOperator, type As BinaryOperatorType)
            LeftOperand = left : RightOperand = right : OperatorType = type
        End Sub
        Public Sub New(propertyName As String, value As Object, Optional type As BinaryOperatorType = BinaryOperatorType.Equal)
            Me.New(New OperandProperty(propertyName), New OperandValue(value), type)
        End Sub
        Public Overrides Sub Accept(visitor As ICriteriaVisitor)
            visitor.Visit(Me)
        End Sub
        Public Overrides Function Evaluate(getField As Func(Of String, Object)) As Object
            Dim a = LeftOperand.Evaluate(getField), b = RightOperand.Evaluate(getField)
            Select Case OperatorType
                Case BinaryOperatorType.Equal : Return Compare(a, b) = 0
                Case BinaryOperatorType.NotEqual : Return Compare(a, b) <> 0
                Case BinaryOperatorType.Greater : Return Compare(a, b) > 0
                Case BinaryOperatorType.Less : Return Compare(a, b) < 0
                Case BinaryOperatorType.GreaterOrEqual : Return Compare(a, b) >= 0
                Case BinaryOperatorType.LessOrEqual : Return Compare(a, b) <= 0
                Case Else
                    Dim pattern = "^" & System.Text.RegularExpressions.Regex.Escape(If(b, "").ToString()).Replace("%", ".*").Replace("_", ".") & "$"
                    Return System.Text.RegularExpressions.Regex.IsMatch(If(a, "").ToString(), pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            End Select
        End Function
        Public Overrides Function ToString() As String
            Dim ops = {"=", "<>", ">", "<", "<=", ">=", "Like"}
            Return LeftOperand.ToString() & " " & ops(OperatorType) & " " & RightOperand.ToString()
        End Function
    End Class

    Public Class UnaryOperator
        Inherits CriteriaOperator
        Public Property Operand As CriteriaOperator
        Public Property OperatorType As UnaryOperatorType
        Public Sub New()
        End Sub
        Public Sub New(type As UnaryOperatorType, operand As CriteriaOperator)
            OperatorType = type : Me.Operand = operand
        End Sub
        Public Overrides Sub Accept(visitor As ICriteriaVisitor)
            visitor.Visit(Me)
        End Sub
        Public Overrides Function Evaluate(getField As Func(Of String, Object)) As Object
            Dim v = Operand.Evaluate(getField)
            Select Case OperatorType
                Case UnaryOperatorType.Not : Return Not (TypeOf v Is Boolean AndAlso CBool(v))
                Case UnaryOperatorType.IsNull : Return v Is Nothing OrElse TypeOf v Is DBNull
                Case Else : Return -CDbl(v)
            End Select
        End Function
        Public Overrides Function ToString() As String
            Select Case OperatorType
                Case UnaryOperatorType.Not : Return "Not " & Operand.ToString()
                Case UnaryOperatorType.IsNull : Return Operand.ToString() & " Is Null"
                Case Else : Return "-" & Operand.ToString()
            End Select
        End Function
    End Class

    Public Class GroupOperator
        Inherits CriteriaOperator
        Public ReadOnly Property Operands As New CriteriaOperatorCollection
        Public Property OperatorType As GroupOperatorType
        Public Sub New()
        End Sub
        Public Sub New(type As GroupOperatorType, ParamArray operands As CriteriaOperator())
            OperatorType = type
            Me.Operands.AddRange(operands.Where(Function(o) o IsNot Nothing))
        End Sub
        Public Overrides Sub Accept(visitor As ICriteriaVisitor)
            visitor.Visit(Me)
        End Sub
        Public Overrides Function Evaluate(getField As Func(Of String, Object)) As Object
            If OperatorType = GroupOperatorType.And Then Return Operands.All(Function(o) Fits(o, getField))
            Return Operands.Any(Function(o) Fits(o, getField))
        End Function
        Public Overrides Function ToString() As String
            Return String.Join(If(OperatorType = GroupOperatorType.And, " And ", " Or "), Operands.Select(Function(o) If(TypeOf o Is GroupOperator, "(" & o.ToString() & ")", o.ToString())))
        End Function
    End Class

    Public Class InOperator
        Inherits CriteriaOperator
        Public Property LeftOperand As CriteriaOperator
        Public ReadOnly Property Operands As New CriteriaOperatorCollection
        Public Sub New()
        End Sub
        Public Sub New(left As CriteriaOperator, ParamArray operands As CriteriaOperator())
            LeftOperand = left
            Me.Operands.AddRange(operands)
        End Sub
        Public Sub New(propertyName As String, values As IEnumerable)
            LeftOperand = New OperandProperty(propertyName)
            For Each v In values
                Operands.Add(New OperandValue(v))
            Next
        End Sub
        Public Overrides Sub Accept(visitor As ICriteriaVisitor)
            visitor.Visit(Me)
        End Sub
        Public Overrides Function Evaluate(getField As Func(Of String, Object)) As Object
            Dim a = LeftOperand.Evaluate(getField)
            Return Operands.Any(Function(o) Compare(a, o.Evaluate(getField)) = 0)
        End Function
        Public Overrides Function ToString() As String
            Return LeftOperand.ToString() & " In (" & String.Join(", ", Operands.Select(Function(o) o.ToString())) & ")"
        End Function
    End Class

    Public Class BetweenOperator
        Inherits CriteriaOperator
        Public Property TestExpression As CriteriaOperator
        Public Property BeginExpression As CriteriaOperator
        Public Property EndExpression As CriteriaOperator
        Public Sub New()
        End Sub
        Public Sub New(test As CriteriaOperator, begin As CriteriaOperator, [end] As CriteriaOperator)
            TestExpression = test : BeginExpression = begin : EndExpression = [end]
        End Sub
        Public Overrides Sub Accept(visitor As ICriteriaVisitor)
            visitor.Visit(Me)
        End Sub
        Public Overrides Function Evaluate(getField As Func(Of String, Object)) As Object
            Dim v = TestExpression.Evaluate(getField)
            Return Compare(v, BeginExpression.Evaluate(getField)) >= 0 AndAlso Compare(v, EndExpression.Evaluate(getField)) <= 0
        End Function
        Public Overrides Function ToString() As String
            Return TestExpression.ToString() & " Between(" & BeginExpression.ToString() & ", " & EndExpression.ToString() & ")"
        End Function
    End Class

    Public Class FunctionOperator
        Inherits CriteriaOperator
        Public Property OperatorType As FunctionOperatorType
        Public ReadOnly Property Operands As New CriteriaOperatorCollection
        Public Sub New()
        End Sub
        Public Sub New(type As FunctionOperatorType, ParamArray operands As CriteriaOperator())
            OperatorType = type
            Me.Operands.AddRange(operands)
        End Sub
        Public Overrides Sub Accept(visitor As ICriteriaVisitor)
            visitor.Visit(Me)
        End Sub
        Public Overrides Function Evaluate(getField As Func(Of String, Object)) As Object
            Dim vals = Operands.Select(Function(o) If(o.Evaluate(getField), "").ToString()).ToArray()
            Select Case OperatorType
                Case FunctionOperatorType.Contains : Return vals(0).IndexOf(vals(1), StringComparison.CurrentCultureIgnoreCase) >= 0
                Case FunctionOperatorType.StartsWith : Return vals(0).StartsWith(vals(1), StringComparison.CurrentCultureIgnoreCase)
                Case FunctionOperatorType.EndsWith : Return vals(0).EndsWith(vals(1), StringComparison.CurrentCultureIgnoreCase)
                Case FunctionOperatorType.IsNullOrEmpty : Return vals(0) = ""
                Case FunctionOperatorType.Upper : Return vals(0).ToUpper()
                Case Else : Return vals(0).ToLower()
            End Select
        End Function
        Public Overrides Function ToString() As String
            Return OperatorType.ToString() & "(" & String.Join(", ", Operands.Select(Function(o) o.ToString())) & ")"
        End Function
    End Class

    ''' <summary>Recursive-descent parser: Or, And, Not, comparisons, In, Between, Is Null, functions.</summary>
    Friend Class CriteriaParser
        Private ReadOnly s As String
        Private p As Integer
        Private ReadOnly params As Object()
        Private paramIndex As Integer

        Public Sub New(text As String, parameters As Object())
            s = text : params = If(parameters, New Object() {})
        End Sub

        Public Function ParseAll() As CriteriaOperator
            Dim r = ParseOr()
            SkipWs()
            If p < s.Length Then Throw New FormatException("Unexpected '" & s.Substring(p) & "' in criteria")
            Return r
        End Function

        Private Sub SkipWs()
            While p < s.Length AndAlso Char.IsWhiteSpace(s(p))
                p += 1
            End While
        End Sub

        Private Function PeekWord(word As String) As Boolean
            SkipWs()
            If p + word.Length > s.Length Then Return False
            If String.Compare(s.Substring(p, word.Length), word, True) <> 0 Then Return False
            Return p + word.Length = s.Length OrElse Not Char.IsLetterOrDigit(s(p + word.Length))
        End Function

        Private Function Accept(token As String) As Boolean
            SkipWs()
            If Char.IsLetter(token(0)) Then
                If Not PeekWord(token) Then Return False
            ElseIf p + token.Length > s.Length OrElse s.Substring(p, token.Length) <> token Then
                Return False
            End If
            p += token.Length
            Return True
        End Function

        Private Function ParseOr() As CriteriaOperator
            Dim left = ParseAnd()
            While Accept("||") OrElse Accept("Or")
                left = Join(GroupOperatorType.Or, left, ParseAnd())
            End While
            Return left
        End Function

        Private Function ParseAnd() As CriteriaOperator
            Dim left = ParseNot()
            While Accept("&&") OrElse Accept("And")
                left = Join(GroupOperatorType.And, left, ParseNot())
            End While
            Return left
        End Function

        Private Shared Function Join(type As GroupOperatorType, a As CriteriaOperator, b As CriteriaOperator) As CriteriaOperator
            Dim g = TryCast(a, GroupOperator)
            If g IsNot Nothing AndAlso g.OperatorType = type Then g.Operands.Add(b) : Return g
            Return New GroupOperator(type, a, b)
        End Function

        Private Function ParseNot() As CriteriaOperator
            If Accept("Not") OrElse (Not PeekAt("!=") AndAlso Accept("!")) Then Return New UnaryOperator(UnaryOperatorType.Not, ParseNot())
            Return ParseComparison()
        End Function

        Private Function PeekAt(t As String) As Boolean
            SkipWs()
            Return p + t.Length <= s.Length AndAlso s.Substring(p, t.Length) = t
        End Function

        Private Function ParseComparison() As CriteriaOperator
            Dim left = ParsePrimary()
            For Each op In {"==", "<>", "!=", "<=", ">=", "=", "<", ">"}
                If Accept(op) Then
                    Dim t = Array.IndexOf({"==", "<>", "!=", "<=", ">=", "=", "<", ">"}, op)
                    Dim types = {BinaryOperatorType.Equal, BinaryOperatorType.NotEqual, BinaryOperatorType.NotEqual, BinaryOperatorType.LessOrEqual,
                                 BinaryOperatorType.GreaterOrEqual, BinaryOperatorType.Equal, BinaryOperatorType.Less, BinaryOperatorType.Greater}
                    Return New BinaryOperator(left, ParsePrimary(), types(t))
                End If
            Next
            If Accept("Like") Then Return New BinaryOperator(left, ParsePrimary(), BinaryOperatorType.Like)
            If Accept("Is") Then
                Dim negate = Accept("Not")
                If Not Accept("Null") Then Throw New FormatException("Null expected in criteria")
                Dim isNull As CriteriaOperator = New UnaryOperator(UnaryOperatorType.IsNull, left)
                Return If(negate, New UnaryOperator(UnaryOperatorType.Not, isNull), isNull)
            End If
            If Accept("In") Then
                Expect("(")
                Dim items As New List(Of CriteriaOperator)
                If Not Accept(")") Then
                    Do
                        items.Add(ParsePrimary())
                    Loop While Accept(",")
                    Expect(")")
                End If
                Return New InOperator(left, items.ToArray())
            End If
            If Accept("Between") Then
                Expect("(")
                Dim a = ParsePrimary()
                Expect(",")
                Dim b = ParsePrimary()
                Expect(")")
                Return New BetweenOperator(left, a, b)
            End If
            Return left
        End Function

        Private Sub Expect(t As String)
            If Not Accept(t) Then Throw New FormatException("'" & t & "' expected in criteria")
        End Sub

        Private Function ParsePrimary() As CriteriaOperator
            SkipWs()
            If p >= s.Length Then Throw New FormatException("Criteria ends too early")
            Dim c = s(p)
            If c = "("c Then
                p += 1
                Dim r = ParseOr()
                Expect(")")
                Return r
            End If
            If c = "["c Then
                Dim e = s.IndexOf("]"c, p)
                Dim name = s.Substring(p + 1, e - p - 1)
                p = e + 1
                Return New OperandProperty(name)
            End If
            If c = "'"c Then
                Dim sb As New StringBuilder()
                p += 1
                Do
                    If p >= s.Length Then Throw New FormatException("Unclosed string in criteria")
                    If s(p) = "'"c Then
                        If p + 1 < s.Length AndAlso s(p + 1) = "'"c Then
                            sb.Append("'"c) : p += 2
                        Else
                            p += 1 : Exit Do
                        End If
                    Else
                        sb.Append(s(p)) : p += 1
                    End If
                Loop
                Return New OperandValue(sb.ToString())
            End If
            If c = "#"c Then
                Dim e = s.IndexOf("#"c, p + 1)
                Dim d = DateTime.Parse(s.Substring(p + 1, e - p - 1), CultureInfo.InvariantCulture)
                p = e + 1
                Return New OperandValue(d)
            End If
            If c = "?"c Then
                p += 1
                paramIndex += 1
                Return New OperandValue(params(paramIndex - 1))
            End If
            If Char.IsDigit(c) OrElse c = "-"c Then
                Dim st = p
                p += 1
                While p < s.Length AndAlso (Char.IsDigit(s(p)) OrElse s(p) = "."c)
                    p += 1
                End While
                Dim num = s.Substring(st, p - st)
                If num.Contains(".") Then Return New OperandValue(Double.Parse(num, CultureInfo.InvariantCulture))
                Return New OperandValue(Integer.Parse(num, CultureInfo.InvariantCulture))
            End If
            If Char.IsLetter(c) Then
                Dim st = p
                While p < s.Length AndAlso (Char.IsLetterOrDigit(s(p)) OrElse s(p) = "_"c)
                    p += 1
                End While
                Dim word = s.Substring(st, p - st)
                Select Case word.ToLowerInvariant()
                    Case "true" : Return New OperandValue(True)
                    Case "false" : Return New OperandValue(False)
                    Case "null" : Return New OperandValue(Nothing)
                End Select
                Dim ft As FunctionOperatorType
                If [Enum].TryParse(word, True, ft) AndAlso Accept("(") Then
                    Dim args As New List(Of CriteriaOperator)
                    If Not Accept(")") Then
                        Do
                            args.Add(ParseOr())
                        Loop While Accept(",")
                        Expect(")")
                    End If
                    Return New FunctionOperator(ft, args.ToArray())
                End If
                Return New OperandProperty(word)
            End If
            Throw New FormatException("Unexpected '" & c & "' in criteria")
        End Function
    End Class
End Namespace

Namespace DevExpress.Data.Filtering.Helpers
End Namespace
