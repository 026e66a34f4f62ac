' Gives indexed access to the lines of a text split at CR LF. When DebugHelpers.AutoCollectLevel
' is 0, the text is split into an array at once and any index can be read. Otherwise lines are
' extracted lazily and only forward, each read scanning on from the cached line, and an earlier
' index throws. Length is the line count in both modes.
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary

Public Class LineSplitter

  Public ReadOnly Text As String

  Public ReadOnly TextLength As Integer

  Public ReadOnly Length As Integer

  Private LineNumber As Integer = 0

  Private LineStart As Integer = 0

  Private LineLength As Integer = -1

  Private LineText As String

  Private TextLines As String()

  Public Sub New(ByVal text As String)
    If DebugHelpers.AutoCollectLevel = 0 Then
      TextLines = FixNullString(text).Split(New String() {vbNewLine}, StringSplitOptions.None)
      Length = TextLines.Length
      Return
    End If
    Me.Text = FixNullString(text)
    TextLength = Me.Text.Length
    Length = 1
    For i As Integer = 0 To TextLength - 2
      If text(i) = ControlChars.Cr AndAlso text(i + 1) = ControlChars.Lf Then
        Length += 1
        If LineLength < 0 Then
          LineLength = i
        End If
      End If
    Next
    If LineLength < 0 Then
      LineLength = TextLength
    End If
    LineText = Me.Text.Substring(LineStart, LineLength)
  End Sub

  Default Public ReadOnly Property Line(ByVal index As Integer) As String
    Get
      If TextLines IsNot Nothing Then
        Return TextLines(index)
      End If
      If index = LineNumber Then
        Return LineText
      End If
      If index < LineNumber Then
        Throw New ArgumentException("This line has been already parsed")
      End If
      For i As Integer = LineNumber + 1 To index
        LineStart += LineLength + 2
        LineLength = -1
        For j As Integer = LineStart To TextLength - 2
          If Text(j) = ControlChars.Cr AndAlso Text(j + 1) = ControlChars.Lf Then
            LineLength = j - LineStart
            Exit For
          End If
        Next
      Next
      If LineLength < 0 Then
        LineLength = TextLength - LineStart
      End If
      LineNumber = index
      LineText = Text.Substring(LineStart, LineLength)
      Return LineText
    End Get
  End Property

End Class
