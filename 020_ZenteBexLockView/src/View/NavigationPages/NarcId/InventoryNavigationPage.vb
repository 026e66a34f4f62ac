' Shows narcotic box inventory in two grids on a layout page. One grid counts, per drug type, the
' inventory entries that are neither in limbo nor tampered. The other lists locks with their
' counts, poll time and a computed last memory check, and each lock row expands to show its tag
' numbers. The constructor builds the layout, columns, print button and event wiring. LoadData
' fills both grids from fresh database contexts when the handle is created, when OnRefresh is
' called, and whenever an editor in _group1 changes, while grid events compute detail rows and
' memory-check cells per row.
Imports System.Data.Entity
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Layouts

Namespace View.NavigationPages.NarcId

    Partial Public Class InventoryNavigationPage

        Public Sub New()

            TopDownFillGroupLayout.Init(_lc, _groups, New List(Of Integer), False)
            TopDownFillGroupLayout.AssignButtons(_lc, {DialogResult.Yes})

            Dim lci = _lc.AddItem
            lci.Control = FormHelper.PriralixLabelAboutControl($"<size=+10>Narc Box Inventory at Last Check-in</size>", "", HorzAlignment.Center)
            ' Moving the label above the root's first item puts the title at the very top; Init
            ' must already have added at least one item, since First throws on an empty
            ' collection.
            lci.Move(_lc.Root.Items.First, DevExpress.XtraLayout.Utils.InsertType.Top)

            ' _lc must be in Me.Controls before the recursive Find below, which searches only this
            ' control's children.
            Me.Controls.Add(_lc)

            ' Each grid view gets its predefined columns and is made read-only; the count columns
            ' are then aligned to the near edge.
            _gc1v1.Columns.AddRange(_gc1v1Cols)
            FormHelper.PriralixDataMakeReadOnly(_gc1v1, False)
            _gc1v1.Columns("NarcCount").AppearanceCell.TextOptions.HAlignment = HorzAlignment.Near

            _gc2v1.Columns.AddRange(_gc2v1Cols)
            FormHelper.PriralixDataMakeReadOnly(_gc2v1, False)
            _gc2v1.Columns("NarcCount").AppearanceCell.TextOptions.HAlignment = HorzAlignment.Near

            _gc2V2.Columns.AddRange(_gc2v2Cols)
            FormHelper.PriralixDataMakeReadOnly(_gc2V2, False)

            MakeDetail()

            ' The button created for DialogResult.Yes is reused for print/export; it is located by
            ' the control name "Yes".
            btnPrint = TryCast(Me.Controls.Find("Yes", True).First, BaseButton)
            btnPrint.Text = "Print/Export"
            AddHandler btnPrint.Click, AddressOf OnPrintClick
            ' Both handlers serve the unbound LastMemoryCheck column of the lock grid: one
            ' supplies the cell value, the other the shown text.
            AddHandler _gc2v1.CustomUnboundColumnData, AddressOf GridView1_CustomUnboundColumnData
            AddHandler _gc2v1.CustomColumnDisplayText, AddressOf GridView1_CustomColumnDisplayText

            ' Any change in an editor of _group1 reloads both grids.
            FormHelper.OnChangeRegister(_group1.Values.ToList, Sub() LoadData())

            ColsHelper.PriralixDate(_date1)
            ColsHelper.PriralixDate(_date2)

            ' Makes the section holding the overview grid collapsible; if _gc1's layout item is
            ' not inside a group, nothing changes.
            Dim grp As LayoutControlGroup = TryCast(_lc.GetItemByControl(_gc1).Parent, LayoutControlGroup)
            If grp IsNot Nothing Then
                grp.ExpandButtonVisible = True
            End If

        End Sub

        Public Sub OnRefresh()
            Call LoadData()
        End Sub

        ''' <summary>
        ''' Turns the lock grid into a master-detail view with one relation per row, fetched from
        ''' the database only when a row is expanded.
        ''' </summary>
        Private Sub MakeDetail()
            AddHandler _gc2v1.MasterRowEmpty, Sub(sender As Object, e As DevExpress.XtraGrid.Views.Grid.MasterRowEmptyEventArgs)
                                                  ' Reporting never-empty keeps the expand button on
                                                  ' every row, even for locks whose detail turns out
                                                  ' empty.
                                                  e.IsEmpty = False
                                              End Sub
            AddHandler _gc2v1.MasterRowGetRelationCount, Sub(sender As Object, e As DevExpress.XtraGrid.Views.Grid.MasterRowGetRelationCountEventArgs)
                                                             e.RelationCount = 1
                                                         End Sub
            AddHandler _gc2v1.MasterRowGetRelationName, Sub(sender As Object, e As DevExpress.XtraGrid.Views.Grid.MasterRowGetRelationNameEventArgs)
                                                            e.RelationName = "Lock Tags"
                                                        End Sub
            AddHandler _gc2v1.MasterRowGetChildList, Sub(sender As Object, e As DevExpress.XtraGrid.Views.Grid.MasterRowGetChildListEventArgs)
                                                         ' Each expansion opens its own context and looks the
                                                         ' lock up again by serial number; if none matches,
                                                         ' ChildList is left unset. Otherwise the child list
                                                         ' is the plain tag numbers of entries that are
                                                         ' neither tampered nor in limbo.
                                                         Dim partialSelection = DirectCast(_gc2v1.GetRow(e.RowHandle), NarcGridPartial)
                                                         Using ctx As New lvupdate.Models.ContextSQL.ContextSql
                                                             Dim lx = ctx.Locks.FirstOrDefault(Function(f) f.LockSN = partialSelection.LockSN)
                                                             If lx IsNot Nothing Then
                                                                 e.ChildList = lx _
                                                                     .Inventories.Where(Function(f) Not f.Tamper AndAlso Not f.Limbo) _
                                                                     .Select(Function(f) f.TagNumber).ToList
                                                             End If
                                                         End Using
                                                     End Sub
        End Sub

        ''' <summary>
        ''' Loading waits for the handle because LoadData calls Me.Invoke, which needs a created
        ''' window handle.
        ''' </summary>
        Private Sub MeHandleCreated(sender As Object, e As EventArgs) Handles Me.HandleCreated
            Call LoadData()
        End Sub

        Private Sub MeHandleDestroyed(sender As Object, e As EventArgs) Handles Me.HandleDestroyed
        End Sub

        Private Sub OnPrintClick(sender As Object, e As EventArgs)
            PrintHelper.SendToPrintExport(_lc, Me.Controls, "NARC Box Inventory")
        End Sub

        Private Sub GridView1_CustomUnboundColumnData(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs)

            Dim view = TryCast(sender, DevExpress.XtraGrid.Views.Base.ColumnView)

            ' ListSourceRowIndex is a data-source index, so it is converted to a row handle before
            ' fetching the row; that row's LockIs drives the lookup.
            If e.Column.FieldName = "LastMemoryCheck" Then

                Dim pos As Integer = JcController.GetLastMemoryCheck(DirectCast(view.GetRow(view.GetRowHandle(e.ListSourceRowIndex)), NarcGridPartial).LockIs)

                ' A result of 0 means no memory check is known and leaves the cell empty; any
                ' other value is converted by DateHelper and formatted with the global date and
                ' time formats, so the column holds a string.
                If pos = 0 Then
                    e.Value = Nothing
                Else
                    e.Value = DateHelper.DateSinceUnixTimestamp(pos, 2000).ToString($"{modGlobal.DISPLAY_DATEFORMAT} {modGlobal.DISPLAY_TIMEFORMAT}")
                End If
            End If

        End Sub

        ''' <summary>
        ''' Repeats the same lookup and formatting so the shown text matches the unbound value; each
        ''' call queries JcController again for that row.
        ''' </summary>
        Private Sub GridView1_CustomColumnDisplayText(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs)

            Dim view = TryCast(sender, DevExpress.XtraGrid.Views.Base.ColumnView)

            If e.Column.FieldName = "LastMemoryCheck" Then

                Dim pos As Integer = JcController.GetLastMemoryCheck(DirectCast(view.GetRow(view.GetRowHandle(e.ListSourceRowIndex)), NarcGridPartial).LockIs)

                If pos = 0 Then
                    e.DisplayText = ""
                Else
                    e.DisplayText = DateHelper.DateSinceUnixTimestamp(pos, 2000).ToString($"{modGlobal.DISPLAY_DATEFORMAT} {modGlobal.DISPLAY_TIMEFORMAT}")
                End If
            End If

        End Sub

        ''' <summary>
        ''' Two independent Try blocks load the overview grid and then the lock grid, so a failure
        ''' in the first is reported and the second still runs. Being Async Sub, callers cannot
        ''' await it.
        ''' </summary>
        Public Async Sub LoadData()

            Try
                Using ctx As New lvupdate.Models.ContextSQL.ContextSql
                    ' For each non-deleted drug type, counts inventory entries whose tag number
                    ' belongs to one of that type's drugs and whose Limbo and Tamper are both 0;
                    ' the query only runs inside the Task.
                    Dim overview = From e In ctx.DrugTypes
                                   Where e.Deleted = False
                                   Select New NarcOverviewPartial With {
                                       .NarcType = e.NarcName,
                                       .NarcCount = ctx.Inventories.Count(Function(f) e.Drugs.Any(Function(g) g.TagNumber = f.TagNumber) AndAlso f.Limbo = 0 AndAlso f.Tamper = 0)
                                   }
                    _gc1v1.ShowLoadingPanel()
                    ' The query runs on a pool thread, so the loading panel is hidden through
                    ' Invoke; the Await stays inside Using so the context lives until ToList
                    ' finishes, and DataSource is set back on the calling context.
                    _gc1.DataSource = Await Task.Run(Async Function()
                                                         Await overview.LoadAsync
                                                         If Not Me.IsDisposed Then
                                                             Me.Invoke(Sub() _gc1v1.HideLoadingPanel())
                                                         End If
                                                         Return overview.ToList
                                                     End Function)
                End Using
            Catch ex As Exception
                ' Guarded by IsDisposed because the page may have closed while the load was
                ' running.
                If Not Me.IsDisposed Then
                    _gc1v1.HideLoadingPanel()
                End If
                Call FormHelper.ModalMsgError(ex)
            End Try

            Try
                Using cGrid As New lvupdate.Models.ContextSQL.ContextSql
                    ' Keeps locks whose serial has "71" at zero-based positions 4 and 5 and whose
                    ' LsLock record type is 1; for example "ABCD71EF" passes and "ABCD17EF" does
                    ' not. LockIs is carried for the memory-check column.
                    Dim masterDs = (From e In cGrid.Locks
                                    Where e.LockSN.Substring(4, 2) = "71" AndAlso e.LsLock.RecordType = 1).Select(
                                   Function(e) New NarcGridPartial With {
                                       .LockName = e.LockName,
                                       .LockSN = e.LockSN,
                                       .NarcCount = e.Inventories.Where(Function(f) f.Limbo = 0 AndAlso f.Tamper = 0).Count,
                                       .ReportDate = e.LsLock.PollTime,
                                       .LockIs = e.LsLock.LockIs
                                   })
                    _gc2v1.ShowLoadingPanel()
                    ' Same background load pattern as the overview grid, filling the lock grid.
                    _gc2.DataSource = Await Task.Run(Async Function()
                                                         Await masterDs.LoadAsync
                                                         If Not Me.IsDisposed Then
                                                             Me.Invoke(Sub() _gc2v1.HideLoadingPanel())
                                                         End If
                                                         Return masterDs.ToList
                                                     End Function)

                End Using
            Catch ex As Exception
                If Not Me.IsDisposed Then
                    _gc2v1.HideLoadingPanel()
                End If
                Call FormHelper.ModalMsgError(ex)
            End Try

        End Sub

    End Class
End Namespace
