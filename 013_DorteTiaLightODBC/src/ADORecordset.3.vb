' Implements record navigation over a server-side cursor, together with the recordset's
' configuration and status properties. SqlServerCursorMove fetches one row at a time through
' sp_cursorfetch into m_DataTable and skips empty or filtered-out rows. It then derives CursorRow
' and the BOF/EOF flags that BOF, EOF, AbsolutePosition and Bookmark later read. Sort and Filter
' both go through ApplySortAndFilter, which applies them to DataView (converting ADO filter syntax
' with ConvertFilterExpression) and then rewinds the position. Bookmark, AbsolutePosition and
' AbsolutePage are layered so each converts to the next: a page becomes a position, and a bookmark
' becomes a DataView index and then a position.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Imports DorteTia.VB6Library

Partial Public Class ADORecordset
   Inherits ADOElementBase

#Region "Move methods"
   ''' <summary>
   ''' Moves a server cursor for one navigation reason and refreshes the single cached row.
   ''' Will-events fire first, then the row is fetched and empty rows are skipped in the move
   ''' direction, as are rows hidden by the active filter. CursorRow is then clamped to
   ''' 0..CursorRowCount+1 and BOF/EOF are recomputed from it. rowNumber is ByRef, so callers see
   ''' the row actually reached. With fireEvent False, only OnMoveComplete is raised, and it reports
   ''' a zero reason.
   ''' </summary>
   Friend Sub SqlServerCursorMove(reason As ADOEventReasonEnum, Optional ByRef rowNumber As Int32 = 0, Optional ByRef rowCount As Int32 = 0, Optional fireEvent As Boolean = True)
      Dim adStatus As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK

      ' Will-events are raised before anything is fetched; dynamic cursors also get
      ' WillChangeRecordset, paired with the RecordsetChangeComplete raised at the end.
      If fireEvent Then
         OnWillMove(reason, adStatus, Me)
         If IsDynamicCursor() Then
            OnWillChangeRecordset(ADOEventReasonEnum.adRsnMove, adStatus, Me)
         End If
      End If

      ' sp_cursor is called with the currently cached row before any fetch. EditInProgress is
      ' cleared so EditMode no longer reports an edit in progress on the next row.
      sp_cursor(CursorHandle, CurrentCursorRow)
      EditInProgress = False

      Dim moveType As Int32
      Dim moveDirection As Int32 = 0
      Dim found As Boolean
      ' Each reason picks a fetch type code and a target row. moveDirection is +1 or -1 for the
      ' relative moves and 0 for adRsnMove, which keeps the caller-supplied rowNumber and never
      ' skips. For example, MoveNext from CursorRow 4 targets row 5, and MoveLast targets
      ' CursorRowCount. adRsnRequery rewinds like MoveFirst; any other reason throws
      ' ArgumentException.
      Select Case reason
         Case ADOEventReasonEnum.adRsnMoveFirst, ADOEventReasonEnum.adRsnRequery
            moveType = 1
            rowNumber = 1
            moveDirection = 1
         Case ADOEventReasonEnum.adRsnMoveNext
            moveType = 2
            rowNumber = CursorRow + 1
            moveDirection = 1
            ' Forward-only cursors use code 32 for MoveNext, and the fetch below then passes 1
            ' instead of the absolute row number.
            If CursorType = ADOCursorTypeEnum.adOpenForwardOnly Then moveType = 32
         Case ADOEventReasonEnum.adRsnMovePrevious
            moveType = 4
            rowNumber = CursorRow - 1
            moveDirection = -1
         Case ADOEventReasonEnum.adRsnMoveLast
            moveType = 8
            rowNumber = CursorRowCount
            moveDirection = -1
         Case ADOEventReasonEnum.adRsnMove
            moveType = 16
         Case Else : Throw New ArgumentException
      End Select

      ' Repeats the fetch while the row just read has to be skipped; each pass replaces the
      ' one-row cache.
      Do
         found = False

         Dim newDataTable As DataTable
         If IsKeysetOrStaticCursor() Then
            ' AndAlso binds tighter than OrElse. The end check runs when already at BOF and asked
            ' for a negative row, or already at EOF with a known count and asked for a row past
            ' it. Keyset and static cursors always fetch by absolute row number with code 16,
            ' whatever moveType was chosen.
            If BOF AndAlso rowNumber < 0 OrElse EOF AndAlso RecordCount >= 0 AndAlso rowNumber > RecordCount Then
               CheckEndOfRecordset(True, adStatus, reason, True)
            End If
            newDataTable = sp_cursorfetch(CursorHandle, 16, rowNumber, 1)
         Else
            ' Other cursors fetch with the reason's own code.
            newDataTable = sp_cursorfetch(CursorHandle, moveType, If(moveType = 32, 1, rowNumber), 1)
         End If

         ' The first fetch adopts the new table and drops m_DataView. Later fetches Clear and
         ' Merge into the same DataTable instance, so it keeps being used.
         If m_DataTable Is Nothing Then
            m_DataTable = newDataTable
            m_DataView = Nothing
         Else
            m_DataTable.Clear()
            m_DataTable.Merge(newDataTable)
         End If
         ' m_CurrentDataViewRow is reset because the table contents it pointed into were just
         ' replaced.
         m_CurrentDataViewRow = Nothing
         If CurrentCursorRow IsNot Nothing Then
            If DataRowIsEmpty(CurrentCursorRow, Nothing) Then
               CurrentCursorRow.Delete()
               ' With a direction, found is set without a range check, so the loop keeps stepping
               ' as long as fetched rows come back empty.
               If moveDirection <> 0 Then
                  ' skip deleted rows by looking for the next non-deleted row
                  rowNumber += moveDirection
                  found = True
               End If
            ElseIf IsFilterActive() AndAlso FindDataRow(DataView, CurrentCursorRow) < 0 Then
               ' A row that exists but is not visible through the filtered DataView is also
               ' skipped, but only while the next number stays within 1..CursorRowCount. Past
               ' either end the loop stops, and the clamp below turns the position into BOF or
               ' EOF.
               If moveDirection <> 0 Then
                  rowNumber += moveDirection
                  found = rowNumber >= 1 AndAlso rowNumber <= CursorRowCount
               End If
            End If
         End If
      Loop While found

      ' Clamps to sentinel positions: 0 is before the first row and CursorRowCount+1 is after the
      ' last. With 10 rows, MoveNext from row 10 gives 11 and sets EOF below, while MovePrevious
      ' from row 1 gives 0 and sets BOF. A negative CursorRowCount disables the upper clamp.
      CursorRow = rowNumber
      If CursorRow < 0 Then
         CursorRow = 0
      ElseIf CursorRowCount >= 0 AndAlso CursorRow > CursorRowCount Then
         CursorRow = CursorRowCount + 1
      End If

      ' A fetched row inside the valid range clears both flags. Otherwise keyset/static cursors
      ' decide from the clamped position. An empty cursor, or crossing from BOF to past the end
      ' (or from EOF to before the start), sets both flags. In other cases only the flag for the
      ' side reached is set, and the other keeps its previous value.
      If CurrentCursorRow IsNot Nothing AndAlso CursorRow >= 1 AndAlso CursorRow <= CursorRowCount Then
         m_BOF = False
         m_EOF = False
      ElseIf IsKeysetOrStaticCursor() Then
         If CursorRowCount = 0 OrElse BOF AndAlso CursorRow > CursorRowCount OrElse EOF AndAlso CursorRow <= 0 Then
            m_BOF = True
            m_EOF = True
         ElseIf CursorRow = 0 Then
            m_BOF = True
         ElseIf CursorRow > CursorRowCount Then
            m_EOF = True
         End If
      ElseIf IsDynamicCursor() Then
         ' Dynamic cursors give no usable position, so the flag follows the direction of the
         ' failed move; any other reason sets both flags.
         If reason = ADOEventReasonEnum.adRsnMovePrevious Then
            m_BOF = True
         ElseIf reason = ADOEventReasonEnum.adRsnMoveNext Then
            m_EOF = True
         Else
            m_BOF = True
            m_EOF = True
         End If
      End If

      ' Dynamic cursors report the move as a recordset change, with adStatusErrorsOccurred when it
      ' ended at EOF. CheckEndOfRecordset is then told whether either end was reached.
      If fireEvent Then
         If IsDynamicCursor() Then
            Dim status As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK
            If EOF Then
               status = ADOEventStatusEnum.adStatusErrorsOccurred
            End If
            OnRecordsetChangeComplete(ADOEventReasonEnum.adRsnMove, Nothing, status, Me)
         End If
         CheckEndOfRecordset(EOF OrElse BOF, ADOEventStatusEnum.adStatusOK, reason, False)
      End If

      ' OnMoveComplete is raised even when the other events are suppressed; in that case it
      ' reports reason 0.
      If Not fireEvent Then reason = CType(0, ADOEventReasonEnum)
      OnMoveComplete(reason, Nothing, adStatus, Me)
   End Sub
#End Region

#Region "Properties"
   ''' <summary>
   ''' DispId 0 makes Fields the default member for COM callers. The collection is created on first
   ''' access and reused afterwards.
   ''' </summary>
   <DispId(0)> _
   Public ReadOnly Property Fields As ADOFields
      Get
         If m_Fields Is Nothing Then m_Fields = New ADOFields(Me)
         Return m_Fields
      End Get
   End Property

   ''' <summary>
   ''' Hidden default indexer, so rs(index) reaches a field. The setter does not replace the field;
   ''' it assigns the given ADOField object to the indexed field's Value.
   ''' </summary>
   <EditorBrowsable(EditorBrowsableState.Never)> _
   Default Public Property _Field(ByVal index As Object) As ADOField
      Get
         Return Fields(index)
      End Get
      Set(value As ADOField)
         Fields(index).Value = value
      End Set
   End Property

   ''' <summary>
   ''' Changes go through the CheckIsClosed guard. CursorLocationHasBeenAssigned records that a
   ''' value was set explicitly, even when it equals the current one.
   ''' </summary>
   Public Property CursorLocation As ADOCursorLocationEnum
      Get
         ADOTrace.TraceMethodReturn(Me, m_CursorLocation)
         Return m_CursorLocation
      End Get
      Set(value As ADOCursorLocationEnum)
         ADOTrace.TraceMethod(Me, value)
         CheckIsClosed()
         m_CursorLocation = value
         CursorLocationHasBeenAssigned = True
      End Set
   End Property

   ''' <summary>
   ''' The CursorType and LockType setters share the same checks: the closed-state guard, then
   ''' ADOHelpers.CheckEnumValue, before storing.
   ''' </summary>
   Public Property CursorType As ADOCursorTypeEnum
      Get
         ADOTrace.TraceMethodReturn(Me, m_CursorType)
         Return m_CursorType
      End Get
      Set(value As ADOCursorTypeEnum)
         ADOTrace.TraceMethod(Me, value)
         CheckIsClosed()
         ADOHelpers.CheckEnumValue(value)
         m_CursorType = value
      End Set
   End Property

   Public Property LockType As ADOLockTypeEnum
      Get
         ADOTrace.TraceMethodReturn(Me, m_LockType)
         Return m_LockType
      End Get
      Set(value As ADOLockTypeEnum)
         ADOTrace.TraceMethod(Me, value)
         CheckIsClosed()
         ADOHelpers.CheckEnumValue(value)
         m_LockType = value
      End Set
   End Property

   ''' <summary>
   ''' Accepts three forms: Nothing clears the connection, an ADOConnection must already be open or
   ''' InvalidConnection is raised, and a String is used as a connection string to open a new
   ''' ADOConnection of the same LibraryKind. Anything else raises WrongArgument. The result is
   ''' pushed to the ActiveCommand, and ActiveConnectionSetToNothing records an explicit clear,
   ''' which makes ActiveCommand read as Nothing.
   ''' </summary>
   Public Property ActiveConnection As Object
      Get
         ADOTrace.TraceMethodReturn(Me, m_ActiveConnection)
         Return m_ActiveConnection
      End Get
      Set(value As Object)
         value = ADOHelpers.GetRealValue(value)
         ADOTrace.TraceMethod(Me, value)

         Dim adoValue As ADOConnection = TryCast(value, ADOConnection)

         If value Is Nothing Then
            m_ActiveConnection = Nothing
         ElseIf adoValue IsNot Nothing Then
            If Not adoValue.IsOpen() Then ADOException.InvalidConnection()
            m_ActiveConnection = adoValue
         ElseIf TypeOf value Is String Then
            adoValue = New ADOConnection(LibraryKind, CStr(value))
            adoValue.Open(Nothing, Nothing, Nothing, -1)
            m_ActiveConnection = adoValue
         Else
            ADOException.WrongArgument()
         End If

         If m_ActiveCommand IsNot Nothing Then m_ActiveCommand.ActiveConnection = m_ActiveConnection
         ActiveConnectionSetToNothing = m_ActiveConnection Is Nothing
      End Set
   End Property

   ''' <summary>
   ''' Typed view of ActiveConnection; it is Nothing when the stored value is not an ADOConnection.
   ''' </summary>
   Friend ReadOnly Property ActiveADOConnection As ADOConnection
      Get
         Return TryCast(ActiveConnection, ADOConnection)
      End Get
   End Property
   ''' <summary>
   ''' The getter returns Nothing after ActiveConnection was set to Nothing, although
   ''' m_ActiveCommand itself is kept.
   ''' </summary>
   Public Property ActiveCommand As ADOCommand
      Get
         ADOTrace.TraceMethodReturn(Me, m_ActiveCommand)
         If ActiveConnectionSetToNothing Then Return Nothing
         Return m_ActiveCommand
      End Get
      Protected Friend Set(value As ADOCommand)
         ADOTrace.TraceMethod(Me, value)
         m_ActiveCommand = value
      End Set
   End Property
   ''' <summary>
   ''' The getter normalises a string source through FixNullString and reports a command source as
   ''' its CommandText rather than the command object. The setter allows only a String or an
   ''' ADOCommand, after the closed-state check.
   ''' </summary>
   Public Property Source As Object
      Get
         ADOTrace.TraceMethod(Me)
         If TypeOf m_Source Is String Then
            Return ADOHelpers.FixNullString(m_Source)
         ElseIf TypeOf m_Source Is ADOCommand Then
            Return DirectCast(m_Source, ADOCommand).CommandText
         Else
            Return m_Source
         End If
      End Get
      Set(ByVal value As Object)
         value = ADOHelpers.GetRealValue(value)
         ADOTrace.TraceMethod(Me, value)
         CheckIsClosed()
         If Not TypeOf value Is String AndAlso Not TypeOf value Is ADOCommand Then ADOException.WrongArgument()
         m_Source = value
      End Set
   End Property
   ''' <summary>
   ''' CheckNonNegative guards negative values. 0 means no limit, because ApplyMaxRecords returns
   ''' the SQL unchanged for values up to 0.
   ''' </summary>
   Public Property MaxRecords As Int32
      Get
         ADOTrace.TraceMethodReturn(Me, m_MaxRecords)
         Return m_MaxRecords
      End Get
      Set(ByVal value As Int32)
         ADOTrace.TraceMethod(Me, value)
         ADOHelpers.CheckNonNegative(value)
         m_MaxRecords = value
      End Set
   End Property
   ''' <summary>
   ''' Caps a SELECT at MaxRecords by rewriting its TOP clause, keeping whichever of the existing
   ''' TOP and MaxRecords is smaller. With MaxRecords 50, TOP 100 becomes TOP 50, TOP 20 stays 20,
   ''' and a SELECT without TOP gets TOP 50. Regex.Replace rewrites every reSelectTop match with the
   ''' value taken from the first match.
   ''' </summary>
   Private Function ApplyMaxRecords(ByVal sql As String) As String
      If MaxRecords <= 0 Then Return sql
      Dim connection As ADOConnection = ActiveCommand.ActiveConnection
      ' AndAlso binds tighter, so the SQL is left alone when there is no connection or when it is
      ' neither an Access nor a SQL Server connection.
      If connection Is Nothing OrElse Not connection.IsAccessConnection(Nothing) AndAlso Not connection.IsSqlServerConnection() Then Return sql

      Dim selectMatch As Match = ADOHelpers.reSelectTop.Match(sql)
      If Not selectMatch.Success Then Return sql

      Dim top As Int32 = Integer.MaxValue
      If selectMatch.Groups("top").Value.Length > 0 Then
         top = CInt(selectMatch.Groups("top").Value)
      End If
      If top > MaxRecords Then top = MaxRecords
      sql = ADOHelpers.reSelectTop.Replace(sql, "SELECT TOP " + top.ToString + " ")
      Return sql
   End Function

   ''' <summary>
   ''' The getter returns the stored filter as a VB6 variant type. The setter is refused for an open
   ''' forward-only read-only recordset. Otherwise it reapplies the current Sort with the new filter
   ''' and rewinds the position.
   ''' </summary>
   Public Property Filter As Object
      Get
         ADOTrace.TraceMethodReturn(Me, m_Filter)
         Return ADOHelpers.ToVB6VariantType(m_Filter)
      End Get
      Set(ByVal value As Object)
         ADOTrace.TraceMethod(Me, value)
         If IsOpen AndAlso IsForwardOnlyReadOnly() Then ADOException.UnsupportedFilterAndSort()
         ApplySortAndFilter(Sort, value, True)
      End Set
   End Property
   ''' <summary>
   ''' Applies sort and filter to DataView and stores them in m_Sort and m_Filter; before any data
   ''' exists, only the values are stored. A numeric filter selects row states through
   ''' ADOFilterGroupEnum and clears RowFilter. A string filter becomes a DataView RowFilter over
   ''' current rows. With resetPosition, the recordset moves back to the start and raises move
   ''' events.
   ''' </summary>
   Private Sub ApplySortAndFilter(ByVal newSort As String, ByVal newFilter As Object, ByVal resetPosition As Boolean)
      newSort = ADOHelpers.FixNullString(newSort)
      newFilter = ADOHelpers.GetRealValue(newFilter)
      ' Nothing or an empty string becomes the numeric filter 0, which the numeric branch below
      ' handles.
      If newFilter Is Nothing OrElse newFilter.Equals("") Then newFilter = 0

      If DataTable Is Nothing Then
         ' the data never arrived
         m_Sort = newSort
         m_Filter = newFilter
         Return
      End If

      ' Makes the sort and filter string comparisons on the DataTable ignore case.
      DataTable.CaseSensitive = False
      ' An IndexOutOfRangeException from DataView.Sort is reported as WrongCollectionIndex.
      Try
         ' set sort
         DataView.Sort = newSort
      Catch e As IndexOutOfRangeException
         ' if a field of the sorting string doesn't exists in the data source 
         ADOException.WrongCollectionIndex()
      End Try

      If TypeOf newFilter Is Array Then
         ADOException.UnsupportedFilterValue()
      ElseIf IsNumeric(newFilter) Then
         newFilter = CInt(newFilter)
         ' rowState starts at 0, which is DataViewRowState.None. Any group value not matched
         ' below, and affected or conflicting records when AffectRecords is -1, therefore leave
         ' the view showing no rows.
         Dim rowState As DataViewRowState = 0
         Select Case CType(CInt(newFilter), ADOFilterGroupEnum)
            Case ADOFilterGroupEnum.adFilterNone
               rowState = DataViewRowState.CurrentRows
            Case ADOFilterGroupEnum.adFilterPendingRecords
               rowState = DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent
            Case ADOFilterGroupEnum.adFilterAffectedRecords
               If Me.AffectRecords <> -1 Then rowState = DataViewRowState.ModifiedCurrent
            Case ADOFilterGroupEnum.adFilterConflictingRecords
               ADOException.UnsupportedMember("adFilterConflictingRecords enum value isn't currently supported")
               If Me.AffectRecords <> -1 Then rowState = DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent
            Case ADOFilterGroupEnum.adFilterFetchedRecords
               rowState = DataViewRowState.OriginalRows
            Case ADOFilterGroupEnum.adFilterPredicate
               ADOException.UnsupportedFilterValue()
         End Select
         ' reset view filter
         DataView.RowStateFilter = rowState
         ' A numeric filter replaces any earlier string filter by clearing RowFilter.
         DataView.RowFilter = ""
      ElseIf TypeOf newFilter Is String Then
         Try
            ' Any failure while converting or applying the expression is reported as
            ' WrongArgument.
            DataView.RowFilter = ConvertFilterExpression(newFilter.ToString)
            DataView.RowStateFilter = DataViewRowState.CurrentRows
         Catch e As Exception
            ADOException.WrongArgument()
         End Try
      End If
      ' Stored only after the view has been updated; a numeric filter is kept as an Integer.
      m_Sort = newSort
      m_Filter = newFilter

      ' Server cursors rewind by requerying the cursor to row 1, and client data returns to view
      ' index 0; both use adRsnRequery.
      If resetPosition Then
         If IsServerCursor() Then
            SqlServerCursorMove(ADOEventReasonEnum.adRsnRequery, 0, 0, True)
         Else
            SetRowIndex(0, ADOEventReasonEnum.adRsnRequery)
         End If
      End If
   End Sub

   ''' <summary>Convert ADO filter expression to Net expression.</summary>
   ''' <remarks>
   ''' The converter translate:
   ''' #val#     -> 'val'
   ''' '{...}'   -> '...'
   ''' formats with ',': 1,000 -> 1000
   ''' 'field' = NULL -> ISNULL('field', '°°§§##@@') = '°°§§##@@'
   ''' boolean field = '1' / '0' -> True / False
   ''' AND following OR -> parentheses around the AND operands
   ''' Parent, Child -> [Parent], [Child]
   ''' </remarks>
   Private Function ConvertFilterExpression(ByVal expression As String) As String
      ' The expression is split into tokens by reToken, and each token is rewritten in place by
      ' looking one token back and one ahead. The result is rejoined with single spaces, so the
      ' original spacing is not preserved.
      Dim matches As MatchCollection = ADOHelpers.reToken.Matches(expression)
      ' parenthesesLevel tracks the depth of bare '(' and ')' tokens seen so far. ORCount counts
      ' the OR tokens seen so far, so AND grouping only starts after an OR.
      Dim parenthesesLevel As Int32 = 0
      Dim ORCount As Int32 = 0
      Dim tokens(matches.Count - 1) As String
      For i = 0 To matches.Count - 1
         tokens(i) = matches(i).Value
      Next

      For i = 0 To tokens.Length - 1
         Dim token As String = tokens(i)
         ' A comparison needs a left and a right operand, so '=' or '<>' as the first or last
         ' token is left as it is.
         If ADOHelpers.IsAnyOf(token, {"=", "<>"}) AndAlso i > 0 AndAlso i + 1 < tokens.Length Then
            If ADOHelpers.IsAnyOf(tokens(i + 1), {"NULL"}) Then
               ' The operand before the operator is looked up in Fields with its brackets removed.
               ' Non-string columns are wrapped in CONVERT to System.String so ISNULL can
               ' substitute the string sentinel. For example, Age = NULL becomes
               ' ISNULL(CONVERT(Age, 'System.String'), sentinel) = sentinel, which holds for null
               ' Age values.
               Dim fieldName As String = tokens(i - 1)
               Select Case Fields(ADOHelpers.DropSquareBrackets(fieldName)).Type
                  Case ADODataTypeEnum.adBSTR
                  Case ADODataTypeEnum.adChar
                  Case ADODataTypeEnum.adVarChar, ADODataTypeEnum.adLongVarChar, ADODataTypeEnum.adVarWChar, ADODataTypeEnum.adLongVarWChar
                  Case Else
                     fieldName = String.Format("CONVERT({0}, 'System.String')", fieldName)
               End Select

               tokens(i - 1) = String.Format("ISNULL({0}, {1})", fieldName, "'°°§§##@@'")
               tokens(i + 1) = "'°°§§##@@'"
            ElseIf ADOHelpers.IsAnyOf(tokens(i + 1), {"'1'", "'0'"}) Then
               ' '1' and '0' compared with an adBoolean field become True and False; for any other
               ' field type the quoted digits stay.
               Dim fieldName As String = ADOHelpers.DropSquareBrackets(tokens(i - 1))
               If Fields(fieldName).Type = ADODataTypeEnum.adBoolean Then
                  tokens(i + 1) = IIf(tokens(i + 1).Contains("1"), "True", "False")
               End If
            End If
         ElseIf token.StartsWith("#") AndAlso token.EndsWith("#") Then
            ' rimuove i #datevalue# e li rimpiazza con 'datevalue'
            tokens(i) = token.Replace("'", "''").Replace("#", "'")
         ElseIf token.StartsWith("'{") AndAlso token.EndsWith("}'") Then
            ' Braces inside a quoted '{...}' token are removed and the quotes are kept.
            tokens(i) = token.Replace("{", "").Replace("}", "")
         ElseIf token.Contains(",") AndAlso ADOHelpers.reNumber.IsMatch(token) Then
            ' A numeric token written with thousands separators, such as 1,000, loses its commas
            ' and becomes 1000.
            tokens(i) = token.Replace(",", "")
         ElseIf token = "(" Then
            ' Depth changes only for tokens that are exactly one parenthesis.
            parenthesesLevel += 1
         ElseIf token = ")" Then
            parenthesesLevel -= 1
         ElseIf ADOHelpers.IsAnyOf(token, "OR") Then
            ORCount += 1
         ElseIf ADOHelpers.IsAnyOf(token, "AND") AndAlso ORCount > 0 Then
            ' AND and OR have the same priority in DataTable filter expressions -> use parentheses to distinguish them
            Dim _parenthesesLevel As Int32 = parenthesesLevel
            ' Scans back from the AND to find where its left operand starts at the same depth. A
            ' token ending in ')' enters a nested group, and one starting with '(' leaves it and
            ' marks a possible start. An AND at this depth ends the scan just after it, and an OR
            ' at this depth is recorded. For A = 1 OR B = 2 AND C = 3, the scan reaches index 0
            ' after seeing OR, giving (A = 1 OR B = 2) AND C = 3.
            Dim ORIndex As Int32 = -1
            Dim leftIndex As Int32 = 0
            For tokenIndex As Int32 = i - 1 To 0 Step -1
               Dim previousToken As String = tokens(tokenIndex)
               ' Rewritten ISNULL(...) tokens end with ')' but open no group, so they are not
               ' counted.
               If previousToken.EndsWith(")") AndAlso Not previousToken.StartsWith("ISNULL(") Then
                  _parenthesesLevel += 1
               ElseIf previousToken.StartsWith("(") Then
                  _parenthesesLevel -= 1
                  leftIndex = tokenIndex
                  If _parenthesesLevel < parenthesesLevel Then
                     Exit For
                  End If
               ElseIf _parenthesesLevel <= parenthesesLevel Then
                  If ADOHelpers.IsAnyOf(previousToken, "AND") Then
                     leftIndex = tokenIndex + 1
                     Exit For
                  ElseIf ADOHelpers.IsAnyOf(previousToken, "OR") Then
                     ORIndex = tokenIndex
                  End If
               End If
            Next
            ' Parentheses are added only when an OR at this depth was seen. The opening one is
            ' prefixed to the first operand token and the closing one is appended to the token
            ' before AND, so no tokens are inserted and the indexes stay valid for the rest of the
            ' loop.
            If ORIndex >= 0 Then
               tokens(leftIndex) = "(" + tokens(leftIndex)
               tokens(i - 1) &= ")"
            End If
         ElseIf ADOHelpers.IsAnyOf(token, "Parent", "Child") Then
            ' Parent and Child are keywords in DataColumn expressions; bracketing them makes them
            ' plain column names.
            tokens(i) = String.Format("[{0}]", token)
         End If
      Next
      Return String.Join(" ", tokens)
   End Function

   ''' <summary>
   ''' Steps from index by increment and returns the first token that is not blank, skipping the
   ''' tokens that ConvertFilterExpression_GetClearTokens emptied. It returns -1 when the scan runs
   ''' past the end of the array.
   ''' </summary>
   Private Function ConvertFilterExpression_FindToken(ByVal tokens() As String, ByVal index As Int32, ByVal increment As Int32) As Int32
      Dim _parenthesesLevel As Int32 = 0
      While index >= 0 AndAlso index < tokens.Length - 1
         index += increment
         Dim token As String = tokens(index)
         If token = "(" Then
            _parenthesesLevel += 1
         ElseIf token = ")" Then
            _parenthesesLevel -= 1
         End If
         If token.Trim.Length > 0 Then
            Return index
         End If
      End While
      Return -1
   End Function
   ''' <summary>
   ''' Joins tokens startIndex..endIndex (both inclusive), each followed by a space. It also blanks
   ''' them in the caller's array, so later scans with ConvertFilterExpression_FindToken skip them.
   ''' </summary>
   Private Function ConvertFilterExpression_GetClearTokens(ByVal tokens() As String, ByVal startIndex As Int32, ByVal endIndex As Int32) As String
      Dim sb As New System.Text.StringBuilder
      For i As Int32 = startIndex To endIndex
         sb.Append(tokens(i)).Append(" "c)
         tokens(i) = ""
      Next
      Return sb.ToString
   End Function

   ''' <summary>
   ''' The setter mirrors Filter: it is refused on an open forward-only read-only recordset.
   ''' Otherwise it reapplies the current Filter together with the new sort and rewinds the
   ''' position.
   ''' </summary>
   Public Property Sort As String
      Get
         ADOTrace.TraceMethodReturn(Me, m_Sort)
         Return m_Sort
      End Get
      Set(ByVal value As String)
         ADOTrace.TraceMethod(Me, value)
         If IsOpen AndAlso IsForwardOnlyReadOnly() Then ADOException.UnsupportedFilterAndSort()
         ApplySortAndFilter(value, Filter, True)
      End Set
   End Property
   ''' <summary>
   ''' CheckNonNegative allows 0 here, and AbsolutePage and PageCount both divide by this value.
   ''' </summary>
   Public Property PageSize As Int32
      Get
         ADOTrace.TraceMethodReturn(Me, m_PageSize)
         Return m_PageSize
      End Get
      Set(ByVal value As Int32)
         ADOTrace.TraceMethod(Me, value)
         ADOHelpers.CheckNonNegative(value)
         m_PageSize = value
      End Set
   End Property
   ''' <summary>
   ''' Stored as given, with no validation or tracing.
   ''' </summary>
   Public Property CacheSize As Int32
      Get
         Return m_CacheSize
      End Get
      Set(value As Int32)
         m_CacheSize = value
      End Set
   End Property
   ''' <summary>
   ''' Null strings are normalised with FixNullString when assigned.
   ''' </summary>
   Public Property DataMember As String
      Get
         ADOTrace.TraceMethodReturn(Me, m_DataMember)
         Return m_DataMember
      End Get
      Set(ByVal value As String)
         ADOTrace.TraceMethod(Me, value)
         m_DataMember = ADOHelpers.FixNullString(value)
      End Set
   End Property
   ''' <summary>
   ''' Only Nothing is accepted; any other value raises WrongArgument.
   ''' </summary>
   Public Property DataSource As Object
      Get
         ADOTrace.TraceMethodReturn(Me, m_DataSource)
         Return m_DataSource
      End Get
      Set(ByVal value As Object)
         value = ADOHelpers.GetRealValue(value)
         ADOTrace.TraceMethod(Me, value)
         If value IsNot Nothing Then
            ADOException.WrongArgument()
         End If
         m_DataSource = value
      End Set
   End Property
   ''' <summary>
   ''' These Friend properties read and write named entries of the Properties collection, so they
   ''' share state with any code that uses Properties directly. The getters convert the values with
   ''' CInt or CStr.
   ''' </summary>
   Friend Property UpdateCriteria As ADOADCPROP_UPDATECRITERIA_ENUM
      Get
         Return CInt(Properties("Update Criteria").Value)
      End Get
      Set(value As ADOADCPROP_UPDATECRITERIA_ENUM)
         Properties("Update Criteria").Value = value
      End Set
   End Property
   Friend Property UpdateResync As ADOADCPROP_UPDATERESYNC_ENUM
      Get
         Return CInt(Properties("Update Resync").Value)
      End Get
      Set(value As ADOADCPROP_UPDATERESYNC_ENUM)
         Properties("Update Resync").Value = value
      End Set
   End Property
   Friend Property UniqueTable As String
      Get
         Return CStr(Properties("Unique Table").Value)
      End Get
      Set(value As String)
         Properties("Unique Table").Value = value
      End Set
   End Property
   Friend Property UniqueSchema As String
      Get
         Return CStr(Properties("Unique Schema").Value)
      End Get
      Set(value As String)
         Properties("Unique Schema").Value = value
      End Set
   End Property
   Friend Property UniqueCatalog As String
      Get
         Return CStr(Properties("Unique Catalog").Value)
      End Get
      Set(value As String)
         Properties("Unique Catalog").Value = value
      End Set
   End Property
   Friend Property ResyncCommand As String
      Get
         Return CStr(Properties("Resync Command").Value)
      End Get
      Set(value As String)
         Properties("Resync Command").Value = value
      End Set
   End Property

   ''' <summary>
   ''' Derived from AbsolutePosition: negative position codes pass through unchanged, and otherwise
   ''' pages are numbered from 1. With PageSize 10, position 25 gives (24 \ 10) + 1 = 3, and setting
   ''' page 3 moves to position 21.
   ''' </summary>
   Public Property AbsolutePage As Int32
      Get
         ADOTrace.TraceMethod(Me)
         CheckIsOpen()
         Dim absPos As Int32 = AbsolutePosition
         If absPos < 0 Then Return absPos
         Return (absPos - 1) \ PageSize + 1
      End Get
      Set(ByVal value As Int32)
         ADOTrace.TraceMethod(Me, value)
         CheckIsOpen()
         AbsolutePosition = (value - 1) * PageSize + 1
      End Set
   End Property
   ''' <summary>
   ''' The getter returns a 1-based position or a negative code: -1 when the position is unknown or
   ''' the recordset is empty, -2 at BOF and -3 at EOF. Forward-only read-only recordsets and
   ''' dynamic server cursors always report -1. Server cursors use CursorRow directly, while client
   ''' data uses RowIndex + 1 within the DataView.
   ''' </summary>
   Public Property AbsolutePosition As Int32
      Get
         ADOTrace.TraceMethod(Me)
         CheckIsOpen()
         If IsForwardOnlyReadOnly() Then Return -1
         If IsServerCursor() Then
            If IsDynamicCursor() Then Return -1
            ' A newly added row on a server cursor has no position yet, so ValueNotAvailable is
            ' raised.
            If IsAddedRow() Then ADOException.ValueNotAvailable() : Return 0
            If RecordCount = 0 Then Return -1
            If CursorRow = 0 Then Return -2
            If CursorRow > RecordCount Then Return -3
            Return CursorRow
         Else
            If BOF Then
               If EOF Then Return -1
               Return -2
            ElseIf EOF Then
               Return -3
            End If
            Return RowIndex + 1
         End If
      End Get
      Set(value As Int32)
         ' The setter requires a bookmarkable recordset and a position of at least 1. Keyset and
         ' static cursors fetch that row by absolute number through SqlServerCursorMove; other
         ' recordsets use the 0-based SetRowIndex with reason 0.
         ADOTrace.TraceMethod(Me, value)
         CheckIsBookmarkable()
         If value <= 0 Then ADOException.WrongArgument() : Return
         If IsKeysetOrStaticCursor() Then
            SqlServerCursorMove(ADOEventReasonEnum.adRsnMove, value, 0, True)
         Else
            SetRowIndex(value - 1, CType(0, ADOEventReasonEnum))
         End If
      End Set
   End Property
   ''' <summary>
   ''' The getter starts from AbsolutePosition as a Double. A positive position is replaced by the
   ''' current row's bookmark, and the negative codes are returned as they are. The setter maps a
   ''' bookmark to a DataView index and adds 1; unmatched bookmarks go to the first record, and a
   ''' negative code such as -2 gives -1, which AbsolutePosition rejects.
   ''' </summary>
   Public Property Bookmark As Object
      Get
         ADOTrace.TraceMethod(Me)
         CheckIsBookmarkable()
         Dim value As Double = AbsolutePosition
         If value > 0 Then value = GetDataRowBookmark(CurrentDataViewRow.Row)
         Return value
      End Get
      Set(ByVal value As Object)
         ADOTrace.TraceMethod(Me, value)
         CheckIsBookmarkable()
         AbsolutePosition = GetBookmarkValue(value, False, True) + 1
      End Set
   End Property

   ''' <summary>
   ''' A row's bookmark is the id read from the DataRow through RowIdFieldInfo, plus DeltaBookmark.
   ''' </summary>
   Private Function GetDataRowBookmark(ByVal dataRow As DataRow) As Int32
      Return CInt(RowIdFieldInfo.GetValue(dataRow)) + DeltaBookmark
   End Function

   ''' <summary>
   ''' Converts a bookmark to a 0-based DataView index. With acceptEnums, Nothing or 0 means the
   ''' current row, 1 the first row and 2 the last (RecordCount - 1). Otherwise only Double values
   ''' are accepted: negatives are returned unchanged, and others are matched by a linear scan of
   ''' DataView. A miss returns 0 when returnFirstRecIfNotFound is set. Other types, misses and
   ''' conversion errors end in WrongArgument.
   ''' </summary>
   Friend Function GetBookmarkValue(ByVal value As Object, ByVal acceptEnums As Boolean, Optional ByVal returnFirstRecIfNotFound As Boolean = False) As Int32
      value = ADOHelpers.GetRealValue(value)

      ' accept enum values instead of bookmark value
      If acceptEnums Then
         If value Is Nothing OrElse CInt(value) = 0 Then
            ' current record
            Return RowIndex
         ElseIf CInt(value) = 1 Then
            ' first record
            Return 0
         ElseIf CInt(value) = 2 Then
            ' last record
            Return RecordCount - 1
         End If
      End If

      ' bookmark param can be a number or a String if it contains a number
      Try
         If TypeOf value Is Double Then
            Dim bookValue As Int32 = CInt(value)
            ' position
            If bookValue < 0 Then Return bookValue

            ' search matching bookmark value
            For i As Int32 = 0 To DataView.Count - 1
               If GetDataRowBookmark(DataView(i).Row) = bookValue Then
                  Return i
               End If
            Next

            If returnFirstRecIfNotFound Then
               Return 0
            End If
         End If
      Catch ex As Exception
         ' Double convert error
      End Try

      ADOException.WrongArgument()
      Return 0
   End Function
   ''' <summary>
   ''' BOF and EOF return, after CheckIsOpen, the flags last computed by move logic such as
   ''' SqlServerCursorMove.
   ''' </summary>
   Public ReadOnly Property BOF As Boolean
      Get
         ADOTrace.TraceMethod(Me)
         CheckIsOpen()
         Return m_BOF
      End Get
   End Property
   Public ReadOnly Property EOF As Boolean
      Get
         ADOTrace.TraceMethod(Me)
         CheckIsOpen()
         Return m_EOF
      End Get
   End Property
   ''' <summary>
   ''' Forward-only read-only recordsets report -1. Server cursors report m_RecordCount, or 0 while
   ''' a filter is active. Client data reports the rows visible in the filtered DataView, so the
   ''' count follows Filter.
   ''' </summary>
   Public ReadOnly Property RecordCount As Int32
      Get
         ADOTrace.TraceMethod(Me)
         If IsForwardOnlyReadOnly() Then Return -1
         If IsServerCursor() Then
            ' the recordcount is inaccurate when a filter is applied 
            ' because the recordcount is not adjusted to reflect the corretc number of records
            If Not IsFilterActive() Then Return m_RecordCount
            Return 0
         End If
         Return DataView.Count
      End Get
   End Property
   ''' <summary>
   ''' Open takes precedence. adStateExecuting is reported while OpenThread is set and the recordset
   ''' is not yet open.
   ''' </summary>
   Public ReadOnly Property State As Int32
      Get
         ADOTrace.TraceMethod(Me)
         If IsOpen() Then Return ADOObjectStateEnum.adStateOpen
         If OpenThread IsNot Nothing Then Return ADOObjectStateEnum.adStateExecuting
         Return ADOObjectStateEnum.adStateClosed
      End Get
   End Property
   ''' <summary>
   ''' Derived from the current row's RowState: Added and Deleted map directly. Modified counts as
   ''' an edit in progress only while EditInProgress is set, and otherwise reports adEditNone.
   ''' </summary>
   Public Overloads ReadOnly Property EditMode As ADOEditModeEnum
      Get
         ADOTrace.TraceMethod(Me)
         If IsForwardOnlyReadOnly() Then Return ADOEditModeEnum.adEditNone
         Select Case CurrentDataViewRow.Row.RowState
            Case DataRowState.Added : Return ADOEditModeEnum.adEditAdd
            Case DataRowState.Deleted : Return ADOEditModeEnum.adEditDelete
            Case DataRowState.Modified
               If EditInProgress Then Return ADOEditModeEnum.adEditInProgress
            Case Else
         End Select
         Return ADOEditModeEnum.adEditNone
      End Get
   End Property

#Region "Record events shortcut"
   ''' <summary>
   ''' Returns False without raising WillChangeRecord while an Edit-Update is in progress, so
   ''' callers can tell whether the event was raised.
   ''' </summary>
   Private Function FireWillChangeRecord(ByVal adReason As ADOEventReasonEnum, ByVal cRecords As Int32, _
                                         ByRef adStatus As ADOEventStatusEnum, ByVal pRecordset As ADORecordset) As Boolean
      ' Record events are disabled during Edit-Update operations
      If EditInProgress Then Return False
      OnWillChangeRecord(adReason, cRecords, adStatus, pRecordset)
      Return True
   End Function
#End Region

#Region "Info properties"
   ''' <summary>
   ''' Ceiling division of RecordCount by PageSize: 25 records with PageSize 10 give (25 + 9) \ 10 =
   ''' 3 pages. Returns -1 for forward-only read-only and dynamic cursors, whose count is not known.
   ''' </summary>
   Public ReadOnly Property PageCount As Int32
      Get
         ADOTrace.TraceMethod(Me)
         CheckIsOpen()
         If IsForwardOnlyReadOnly() OrElse IsDynamicCursor() Then Return -1
         Return (RecordCount + PageSize - 1) \ PageSize
      End Get
   End Property
#End Region

#End Region
End Class
