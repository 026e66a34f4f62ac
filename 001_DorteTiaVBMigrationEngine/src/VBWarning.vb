Imports DorteTia.VB6Library
Imports System.Text.RegularExpressions

Public Class VBWarning

   ' the words before the message text
   Private Const WarningText As String = "UPGRADE_WARNING"
   Private Const IssueText As String = "UPGRADE_ISSUE"
   Private Const InfoText As String = "UPGRADE_INFO"
   Private Const ToDoText As String = "UPGRADE_TODO"


   ' create a warning text from its ID and additional arguments
   Public Shared Function GetText(ByVal warningID As VB6WarningID, ByVal ParamArray arguments() As Object) As String
      ' retrieve the text template by using reflection
      Dim fieldName As String = warningID.ToString()
      ' The template is a public static field of VB6WarningMessages named after the enum member.
      ' It uses {0}-style placeholders, so literal braces must be doubled.
      Dim text As String = GetType(VB6WarningMessages).GetField(fieldName, Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public).GetValue(Nothing).ToString()
      text = String.Format(text, arguments)

      ' prepend the ID and warning kind
      Dim warningKind As WarningKind = warningID And &HF
      ' The kind is the low four bits of the ID. Its name plus "Text" must match one of the
      ' private constants above, e.g. Warning gives WarningText.
      Dim prefixField As String = CStr(warningKind.ToString() & "Text")
      Dim prefix As String = GetType(VBWarning).GetField(prefixField, _
         Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing).ToString()

      ' The enum formats as eight hex digits and the last four are shown: an ID of &H4F8 gives
      ' "000004F8" and so "(#04F8)".
      Return String.Format("{0} (#{1}): {2}", prefix, warningID.ToString("X").Substring(4), text)
   End Function

   ' create a warning/issue/whatever text from its ID and additional arguments
   Public Shared Function GetText(ByVal warningID As Object, ByVal ParamArray arguments() As Object) As String
      ' retrieve the text template by using reflection
      Dim warningIDType As Type = warningID.GetType()
      ' The messages type is found by replacing "WarningID" with "WarningMessages" in the ID
      ' enum's full name, in the same assembly. Its templates use §0-style placeholders.
      Dim warningMessagesTypeName As String = warningIDType.FullName.Replace("WarningID", "WarningMessages")
      Dim warningMessagesType As Type = warningIDType.Assembly.GetType(warningMessagesTypeName)
      Dim fieldName As String = warningID.ToString()
      Dim text As String = warningMessagesType.GetField(fieldName, Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public).GetValue(Nothing).ToString()
      text = OutputCode.FormatCode(text, arguments)

      ' prepend the ID and warning kind
      Dim warningIDnum As Integer = CInt(warningID)
      Dim warningKind As WarningKind = warningIDnum And &HF
      Dim prefixField As String = CStr(warningKind.ToString() & "Text")
      Dim prefix As String = GetType(VBWarning).GetField(prefixField, _
         Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing).ToString()

      Return OutputCode.FormatCode("§0 (#§1): §2", prefix, warningIDnum.ToString("X8").Substring(4), text)
   End Function

   ' get a remark string prefixed by "UPGRADE_WARNING: " followed by indent tabs and an EOL
   ' return an empty string if warning is disabled in context
   Public Shared Function GetRemarkText(ByVal context As VBSymbol, ByVal warningId As VB6WarningID, ByVal indentLevel As Integer, ByVal ParamArray arguments() As Object) As String
      ' The text is preceded by indentLevel tabs and the remark prefix and ends with CRLF; a
      ' disabled warning yields "".
      If CheckWarningIsEnabled(warningId, context) Then
         Return StrDup(indentLevel, ControlChars.Tab) & TranslateHelpers.GetRemarkPrefix() & " " & GetText(warningId, arguments) & vbCrLf
      Else
         Return ""
      End If
   End Function

   ' return False if warning is disabled by pragmas at this location
   Public Shared Function CheckWarningIsEnabled(ByVal warningID As VB6WarningID, ByVal context As VBSymbol) As Boolean
      ' With no context, every warning is enabled.
      If context Is Nothing Then Return True
      Dim symbol As VBSymbol = context
      Dim category As WarningCategory = GetWarningCategory(warningID)
      Dim kind As WarningKind = GetWarningKind(warningID)
      If category = WarningCategory.CodeAnalysis AndAlso ParseHelpers.ParsingStep < 3 Then
         ' Category CodeAnalysis is only valid in NetTree mode and above
         Return False
      End If
      While Not symbol Is Nothing
         For i As Integer = symbol.PragmaCount - 1 To 0 Step -1
            Dim pragma As VBPragma = symbol.Pragmas(i)
            If Functions.IsAnyOf(pragma.Name, New String() {"disablemessage", "enablemessage"}) Then
               ' Control only this message
               Dim enable As Boolean = Functions.EqualStrings(pragma.Name, "enablemessage")
               ' The argument is the ID in hex, e.g. "04F8" for &H4F8; text that is not hex
               ' throws.
               Dim id As Integer = Convert.ToInt32(pragma.Arguments(0), 16)
               If id = warningID Then Return enable
            ElseIf Functions.IsAnyOf(pragma.Name, New String() {"disablemessages", "enablemessages"}) Then
               ' Control all messages in this category
               Dim enable As Boolean = Functions.EqualStrings(pragma.Name, "enablemessages")
               Dim pragmaCategory As String = pragma.Arguments(0)
               Select Case pragmaCategory.ToLower()
                  Case "all"
                     ' General messages state
                     Return enable
                  Case "syntax"
                     ' Control syntax messaging
                     If category = WarningCategory.Syntax Then Return enable
                  Case "language"
                     ' Control language-based messaging
                     If category = WarningCategory.Language Then Return enable
                  Case "codeanalysis"
                     ' Control code analysis warnings
                     If category = WarningCategory.CodeAnalysis Then Return enable
                  Case "library"
                     ' Control library-based messaging
                     If category = WarningCategory.Library Then Return enable
                  Case "info"
                     ' Control info messages
                     If kind = WarningKind.Info Then Return enable
                  Case "todo"
                     ' Control to-do messages
                     If kind = WarningKind.ToDo Then Return enable
                  Case "warning"
                     ' Control warning messages
                     If kind = WarningKind.Warning Then Return enable
                  Case "issue"
                     ' Control issue messages
                     If kind = WarningKind.Issue Then Return enable
               End Select
            End If
         Next i
         symbol = symbol.ParentSymbol
      End While
      Return True
   End Function

   ' get warning type (issue, warning, to-do, info) from the code (can return None)
   Public Shared Function GetWarningKind(ByVal codeText As String) As WarningKind
      ' delete leading white space
      codeText = codeText.TrimStart()
      ' The prefix must match case-sensitively, while the kind word after it is compared after
      ' upper-casing.
      Dim prefix As String = TranslateHelpers.GetRemarkPrefix & " "
      If Not codeText.StartsWith(prefix) Then
         ' it's not an upgrade warning
         Return WarningKind.None
      End If
      ' remove the remark prefix
      codeText = codeText.ToUpper().Substring(prefix.Length)
      If codeText.StartsWith(InfoText) Then
         Return WarningKind.Info
      ElseIf codeText.StartsWith(ToDoText) Then
         Return WarningKind.ToDo
      ElseIf codeText.StartsWith(WarningText) Then
         Return WarningKind.Warning
      ElseIf codeText.StartsWith(IssueText) Then
         Return WarningKind.Issue
      Else
         Return WarningKind.None
      End If
   End Function

   ' get warning type (issue, warning, to-do) from the ID (can return None)
   Public Shared Function GetWarningKind(ByVal warningID As VB6WarningID) As WarningKind
      ' The kind is the low four bits of the ID, the same rule GetText uses.
      Return warningID And &HF
   End Function

   ' get warning category from the ID
   Public Shared Function GetWarningCategory(ByVal warningID As VB6WarningID) As WarningCategory
      ' Cases are checked top down, so the bounds must stay ascending: &H4F8 is Syntax, &H4F9
      ' CodeAnalysis, &H1179 Syntax again and &H12E9 Library.
      Select Case warningID
         Case Is <= &H4F8
            Return WarningCategory.Syntax
         Case Is <= &H7F1
            Return WarningCategory.CodeAnalysis
         Case Is <= &H1178
            Return WarningCategory.Language
         Case Is <= &H12E8
            Return WarningCategory.Syntax
         Case Else
            Return WarningCategory.Library
      End Select
   End Function

#Region "Object implementation"

   Public ReadOnly ProjectItem As VBProjectItem
   Public ReadOnly LineNumber As Integer
   Public ReadOnly Code As String

   Sub New(ByVal prjItem As VBProjectItem, ByVal lineNumber As Integer, ByVal code As String)
      Me.ProjectItem = prjItem
      Me.LineNumber = lineNumber
      Me.Code = code
   End Sub

   ' that project warning originated from
   Public ReadOnly Property Project() As VBProject
      Get
         Return Me.ProjectItem.Project
      End Get
   End Property

   ' the warning's ID
   Public ReadOnly Property WarningID() As String
      Get
         ' use regular expressions to extract the warning ID
         Dim match As Match = Regex.Match(Code, "\(#(?<id>[0-9A-F]{4})\):", RegexOptions.IgnoreCase)
         ' Reads the four hex digits between "(#" and "):", as GetText writes them; without a
         ' match the result is "".
         Return match.Groups("id").Value.ToUpper()

      End Get
   End Property

   ' the warning's description text
   Public ReadOnly Property Text() As String
      Get
         Return Code.DeleteBeforeSubstring(TranslateHelpers.GetRemarkPrefix).Trim()
      End Get
   End Property

   ' the warning's message (without issuer pattern)
   Public ReadOnly Property Message() As String
      Get
         Return Code.DeleteBeforeSubstring(":").Trim()
      End Get
   End Property

   ' the statement that caused this warning
   Public ReadOnly Property StatementCode() As String
      Get
         Dim line As Integer = StatementLineNumber
         ' 0 means no statement was found; line - 1 turns the 1-based number into an index.
         If line > 0 Then
            Dim lines As New LineSplitter(ProjectItem.NetCodeText)
            Return lines(line - 1)
         End If
         Return ""
      End Get
   End Property

   ' the line number of the statement that caused this warning
   Public ReadOnly Property StatementLineNumber() As Integer
      Get
         Dim lines As New LineSplitter(ProjectItem.NetCodeText)
         ' now locate the commented statement
         For i As Integer = (LineNumber - 1) To lines.Length - 1
            If Not lines(i).TrimStart().StartsWith(TranslateHelpers.GetRemarkPrefix()) Then
               Return i + 1
            End If
         Next
         Return 0
      End Get
   End Property

   ' true if warning is related to a library member
   Public ReadOnly Property IsLibraryRelated() As Boolean
      Get
         Return False
      End Get
   End Property

   ' the warning type
   Public ReadOnly Property Kind() As WarningKind
      Get
         ' Kind comes from the remark text rather than from an ID, so it is None when Code does
         ' not start with the remark prefix.
         Return GetWarningKind(Code)
      End Get
   End Property
#End Region

End Class
