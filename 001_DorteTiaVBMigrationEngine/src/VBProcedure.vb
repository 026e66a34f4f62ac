Imports System.Collections.Generic

#Region "VBProcedure"
''' <summary>
''' Information about a VB6 procedure.
''' </summary>
Public Class VBProcedure

	Public ProjectItem As VBProjectItem
	'statement number of the procedure header 
	Public StatIndex As Integer
	Public HasGotos As Boolean
	Public HasGosubs As Boolean
	Public HasResumes As Boolean
	Public HasOnErrorResumeNext As Boolean
	Public CanUseTryCatch As Boolean = True
	'target label of the On Error GoTo statement
	Public OnErrorLabel As String
	'symbol collection with non-arg variables that were created while converting this proc.
	Public GeneratedLocalVars As New VBSymbolCollection
	Public InsideMethodBody As Boolean
	''' <summary>
	''' True once the label of the error handler has been reached.
	''' </summary>
	Public InsideErrorHandler As Boolean
	''' <summary>
	''' Info about each label seen from function beginning to end.
	''' </summary>
	Public ReadOnly LabelInfos As New List(Of LabelInfo)
	''' <summary>
	''' The label that can be converted to a separate method, if any.
	''' </summary>
	Public OpenLabel As LabelInfo

	''' <summary>
	''' The entry is created on first lookup, so a label referenced before its definition shares one
	''' LabelInfo with that definition.
	''' </summary>
	Public Function GetLabelInfo(ByVal labelName As String) As LabelInfo
		For Each labInfo As LabelInfo In Me.LabelInfos
			If EqualStrings(labInfo.Name, labelName) Then Return labInfo
		Next
		Dim label As New LabelInfo(labelName, Me)
		Me.LabelInfos.Add(label)
		Return label
	End Function

	Public Function AddLabel(ByVal labelName As String, ByVal statIndex As Integer, _
		ByVal projectItem As VBProjectItem) As LabelInfo
		Dim labelInfo As LabelInfo = Me.GetLabelInfo(labelName)
		labelInfo.StatIndex = statIndex
		labelInfo.CodeBlockLevel = projectItem.CodeBlockStack.Count
		labelInfo.IsInsideErrorHandler = Me.InsideErrorHandler
		' A label nested inside a code block, in an item that is not a candidate, or in a
		' procedure using Resume cannot become a separate method.
		If Not projectItem.CandidateForSeparateMethod OrElse labelInfo.CodeBlockLevel > 0 OrElse Me.HasResumes Then
			labelInfo.CanBeConvertedToMethod = False
		End If
		' Reaching the On Error target marks the start of the error handler. If the body had
		' already jumped to it, the label is flagged as referenced from the body.
		If EqualStrings(labelName, Me.OnErrorLabel) Then
			labelInfo.CanBeConvertedToMethod = False
			If Me.InsideMethodBody OrElse labelInfo.IsReferenced Then
				labelInfo.IsReferencedFromMethodBody = True
				Me.InsideMethodBody = False
			End If
			labelInfo.IsReferenced = True
			Me.InsideErrorHandler = True
		End If
		' Only one label may be open. A second label cancels conversion for both.
		If Me.OpenLabel IsNot Nothing Then
			Me.OpenLabel.CanBeConvertedToMethod = False
			labelInfo.CanBeConvertedToMethod = False
		ElseIf labelInfo.CanBeConvertedToMethod Then
			Me.OpenLabel = labelInfo
		End If
		' Once inside the handler, a label the body jumps to rules out Try/Catch.
		If Me.InsideErrorHandler AndAlso labelInfo.IsReferencedFromMethodBody Then
			Me.CanUseTryCatch = False
		End If
		Return labelInfo
	End Function

	''' <summary>
	''' The keyword is expected in lowercase, for example "goto", "on gosub" or "gosub". A plain
	''' GoSub target may still become a method; every other kind of reference blocks that.
	''' </summary>
	Public Function RegisterLabel(ByVal labelName As String, ByVal keyword As String) As LabelInfo
		Dim labelInfo As LabelInfo = Me.GetLabelInfo(labelName)
		labelInfo.IsReferenced = True
		If Not Me.InsideErrorHandler Then
			labelInfo.IsReferencedFromMethodBody = True
		End If
		If Me.HasResumes Then
			labelInfo.CanBeConvertedToMethod = False
		End If
		If keyword.Contains("gosub") Then				'covers both on-gosub and gosub cases
			labelInfo.IsGosubTarget = True
			Me.HasGosubs = True
			If keyword = "on gosub" Then
				labelInfo.CanBeConvertedToMethod = False
				Me.CanUseTryCatch = False
			End If
		Else
			labelInfo.CanBeConvertedToMethod = False
			If keyword.Contains("goto") Then			'covers both on-goto and goto cases
				Me.HasGotos = True
			End If
		End If
		Return labelInfo
	End Function


	Public Sub AddGeneratedVariable(ByVal symb As VBSymbol)
		If Not Me.GeneratedLocalVars.Contains(symb) Then
			Me.GeneratedLocalVars.Add(symb)
		End If
	End Sub

	''' <summary>
	''' Returns the state from before marking, so the first call with markAsGenerated True returns
	''' False.
	''' </summary>
	Public Function IsLocalVariableGenerated(ByVal symb As VBSymbol, _
		Optional ByVal markAsGenerated As Boolean = False) As Boolean
		Dim generated As Boolean = Me.GeneratedLocalVars.Contains(symb)
		If markAsGenerated Then
			Me.AddGeneratedVariable(symb)
		End If
		Return generated
	End Function

	''' <summary>
	''' Try/Finally requires no On Error GoTo label, no Resume Next and no Resume.
	''' </summary>
	Public Function CanUseTryFinally() As Boolean
		Return String.IsNullOrEmpty(Me.OnErrorLabel) _
			AndAlso Not Me.HasOnErrorResumeNext AndAlso Not Me.HasResumes
	End Function

	Public Function GetExecutableLinesCount() As Integer
		Dim count As Integer = 0
		' Counting stops at the first End Sub, End Function or End Property, or at the end of the
		' item. Remarks and empty statements are not counted.
		For i As Integer = Me.StatIndex + 1 To Me.ProjectItem.Statements.Count - 1
			Dim stat As VBStatement = Me.ProjectItem.Statements(i)
			If Functions.IsAnyOf(stat.Keyword, "end sub", "end function", "end property") Then Exit For
			If Not stat.IsRemarkOrEmpty(False) Then count += 1
		Next
		Return count
	End Function

End Class
#End Region
