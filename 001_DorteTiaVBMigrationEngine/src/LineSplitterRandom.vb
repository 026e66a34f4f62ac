#Region " Imports "

#End Region

#Region " LineSplitterRandom "


''' <summary>
''' Splits text on CR/LF pairs into a start/length table, so any line can be fetched by index
''' without building all line strings. A lone CR or LF does not split.
''' </summary>
Public Class LineSplitterRandom

    Public ReadOnly Text As String
    Public ReadOnly TextLength As Integer

    Private LineStart() As Integer
    Private LineLength() As Integer

    ' ======================================================================================
    ' Create the break-down table of the text
    ' ======================================================================================
    Public Sub New(ByVal sourceText As String)

        Text = Functions.FixNullString(sourceText)
        TextLength = Text.Length

        ' == create the break down table (given line length average of 30 chars)
        ' == this may be enlarged during initialization (only if necessary)
        Dim capacity As Integer = (TextLength \ 30)
        ' ReDim allocates capacity + 1 slots, so 3000 characters give 101 slots before any
        ' growth.
        ReDim LineStart(capacity)
        ReDim LineLength(capacity)

        ' == single-pass split on CR/LF pairs
        Dim cntSplits As Integer = 0
        Dim splitStart As Integer = 0

        For i As Integer = 0 To TextLength - 2
            If sourceText.Chars(i) = ChrW(13) AndAlso sourceText.Chars(i + 1) = ChrW(10) Then

                ' == auto-grow the split tables if necessary
                If cntSplits >= LineStart.Length Then

                    ReDim Preserve LineStart(LineStart.Length + 5000)
                    ReDim Preserve LineLength(LineLength.Length + 5000)
                End If

                ' == store split, move to next start
                LineStart(cntSplits) = splitStart
                ' The stored length excludes the CR/LF pair, and the next line starts two
                ' characters later.
                LineLength(cntSplits) = i - splitStart

                splitStart = i + 2
                cntSplits += 1
            End If
        Next

        ' == truncate the table
        ReDim Preserve LineStart(cntSplits)
        ReDim Preserve LineLength(cntSplits)

        ' Text after the last CR/LF always forms the final line. It is empty when the text is
        ' empty or ends with CR/LF.
        LineStart(cntSplits) = splitStart
        LineLength(cntSplits) = TextLength - splitStart
    End Sub

    Public ReadOnly Property Length() As Integer
        Get
            ' This is always split count + 1, so at least one line; "a" CR/LF "b" gives 2.
            Return LineStart.Length
        End Get
    End Property

    Default Public ReadOnly Property Line(ByVal index As Integer) As String
        Get
            Return Text.Substring(LineStart(index), LineLength(index))
        End Get
    End Property

End Class

#End Region
