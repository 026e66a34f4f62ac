' Builds an expression converter that shares its generator's project context, and repairs
' mismatched brackets in argument text for arrays of arrays by tracking openers on a stack.
Imports DorteTia.VB6Library
Imports System.Text

Partial Public Class ExpressionConverter

#Region "Fields"

   Private EnumTypeDict As New StringDictionary(Of Boolean)

#End Region ' Fields

   ''' <summary>
   ''' Copies the generator's project item, project and solution so later conversion work uses the
   ''' same context.
   ''' </summary>
   Public Sub New(generator As CodeGenerator)
      Me.CodeGenerator = generator
      Me.ProjectItem = generator.ProjectItem
      Me.Project = generator.Project
      Me.Solution = generator.Solution
   End Sub

   Protected ReadOnly ArgumentStack As New Stack(Of VBArgument)

#Region "AdjustWrongArraysOfArrays"

   ' array of arrays
   Private Function AdjustWrongArraysOfArrays(argText As String) As String
      ' Only text holding a "][" pair is scanned; anything else is returned unchanged.
      If Not (argText.Contains("][")) Then
         Return argText
      End If

      Dim bInQuotes As Boolean
      Dim sb As New StringBuilder
      Dim bkStack As New Stack(Of Char)
      For i = 0 To argText.Length - 1
         Dim c = argText.Chars(i)
         Select Case c
            Case """"c
               bInQuotes = Not bInQuotes
            Case "("c, "["c : bkStack.Push(argText.Chars(i))
            Case ")"c
               ' A closer takes the shape of the innermost still open opener, e.g. "a[0][1)" becomes
               ' "a[0][1]"; closers inside quotes stay as written.
               If Not bInQuotes AndAlso bkStack.Count > 0 AndAlso bkStack.Pop <> "(" Then c = "]"c
            ' Mirror case: "x(0][1]" becomes "x(0)[1]", because the first "]" pops a "(". A closer
            ' with nothing open is kept as written.
            Case "]"c
               If Not bInQuotes AndAlso bkStack.Count > 0 AndAlso bkStack.Pop <> "[" Then c = ")"c
         End Select
         sb.Append(c)
      Next

      Return sb.ToString
   End Function

#End Region ' AdjustWrongArraysOfArrays


End Class
