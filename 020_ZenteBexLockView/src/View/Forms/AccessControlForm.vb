' Shows every user and, for the selected user, two trees of locks with their latches: the latches
' the user cannot open and the latches the user can. SetupLayout places the three groups and wires
' the handlers. InitSqlDb creates the context that every query shares. ShownSqlDb fills the user
' list. Each new selection runs LoadDataSource, which loads the user's access rights into Ar
' first, because both tree loaders read Ar, and then rebuilds both trees. ClosedSqlDb raises
' _closed, which pending loads check before touching the form.
Imports System.Data.Entity
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports DevExpress.Utils.DragDrop
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Layouts
Imports ZenteBex.lvupdate.Models.ContextSQL

Namespace View.Forms

    <System.ComponentModel.DesignerCategory("")>
    Public Class AccessControlForm
        Inherits NavigationPageFormTemplate



        Public Overrides Property OleDb As System.Data.OleDb.OleDbConnection
        Public Overrides Property SqlDb As ContextSql
        ''' <summary>
        ''' Marks the form as working against SQL Server only, not Access.
        ''' </summary>
        Public Overrides Property Facts As New FormFacts With {
            .HasAccessSupport = False,
            .HasMsSqlSupport = True}

        Public Overrides ReadOnly Property Title As String = "Access Control"
        ''' <summary>
        ''' Starting size is 600 wide by 400 high.
        ''' </summary>
        Public Overrides ReadOnly Property InitSize As Size = New Size(600, 400)


#Region ".ctor"

        Sub New()
        End Sub

#End Region


#Region " Multithreading Not Required "

        ''' <summary>
        ''' Selecting a user reloads both trees. The paint handlers draw colored borders, and both
        ''' trees get identical column and drag options.
        ''' </summary>
        Public Overrides Sub SetupLayout()
            TopDownFillGroupLayout.Init(Lc, _groups, New List(Of Integer) From {3}, False)
            Controls.Add(Lc)

            AddHandler _ctrlUsers.SelectedValueChanged, AddressOf LoadDataSource
            AddHandler _ctrlNo.Paint, AddressOf ctrlNo_Paint
            AddHandler _ctrlYes.Paint, AddressOf ctrlYes_Paint

            AssignControlOptions(_ctrlNo)
            AssignControlOptions(_ctrlYes)

        End Sub

        Public Overrides Sub InitOleDb()
            Throw New NotImplementedException()
        End Sub

        Public Overrides Sub InitSqlDb()
            ' Reset on each init so that a form shown again does not keep suppressing its loading
            ' cleanup.
            _closed = False
            SqlDb = New ContextSql
        End Sub

        Public Overrides Sub ShownOleDb()
            Throw New NotImplementedException()
        End Sub

        Public Overrides Sub ClosedOleDb()
            Bm.Dispose()
        End Sub

        ''' <summary>
        ''' The context is disposed when the form closes. A load still awaiting at this point ends without updating the form.
        ''' </summary>
        Public Overrides Sub ClosedSqlDb()
            ' Set before disposing, so the flag is already true when disposing the context makes a
            ' pending query fail.
            _closed = True
            SqlDb.Dispose()
            Bm.Dispose()
        End Sub

        Public Overrides Sub SaveOleDb()
            Throw New NotImplementedException()
        End Sub

        Public Overrides Sub SaveSqlDb()
            Throw New NotImplementedException()
        End Sub


#Region ".Designer"

        ''' <summary>
        ''' The labels start empty and only get their text once a user is selected.
        ''' </summary>
        Private ReadOnly _ctrlUsers As ListBoxControl = FormHelper.PriralixListBoxControl(Nothing)
        Private ReadOnly _ctrlYes As TreeList = FormHelper.PriralixTreeListControl()
        Private ReadOnly _ctrlNo As TreeList = FormHelper.PriralixTreeListControl()
        Private ReadOnly _lbUsers As LabelControl = FormHelper.PriralixLabelAboutControl("", DevExpress.Utils.HorzAlignment.Center)
        Private ReadOnly _lbYes As LabelControl = FormHelper.PriralixLabelAboutControl("", DevExpress.Utils.HorzAlignment.Center)
        Private ReadOnly _lbNo As LabelControl = FormHelper.PriralixLabelAboutControl("", DevExpress.Utils.HorzAlignment.Center)

        ''' <summary>
        ''' Each group pairs its label under key "l" with its control under key "c".
        ''' </summary>
        Private ReadOnly _group1 As New Dictionary(Of String, Control) From {
                {"l", _lbUsers},
                {"c", _ctrlUsers}}
        ReadOnly _group2 As New Dictionary(Of String, Control) From {
                {"l", _lbNo},
                {"c", _ctrlNo}}
        ReadOnly _group3 As New Dictionary(Of String, Control) From {
                {"l", _lbYes},
                {"c", _ctrlYes}}

        ''' <summary>
        ''' The outer keys are the group captions, in the order Users, No Access, Has Access.
        ''' </summary>
        Private ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
            {"Users", _group1},
            {"No Access", _group2},
            {"Has Access", _group3}
        }

#End Region


#End Region

#Region " Multithreading Required "

        ''' <summary>
        ''' Users are queried on a pool thread. After the Await the code resumes on the UI thread,
        ''' where the list box can be bound, and DisplayMember makes each item show its UserName.
        ''' </summary>
        Public Overrides Async Sub ShownSqlDb()

            _ctrlUsers.DataSource = Await Task.Run(AddressOf LoadUsers)
            _ctrlUsers.DisplayMember = NameOf(UserDef.UserName)

        End Sub

        ''' <summary>
        ''' Runs on every selection change. Both trees are emptied at once so the previous user's
        ''' locks never show while the new ones load, and the user list stays disabled until loading
        ''' ends, so a second selection cannot start an overlapping load.
        ''' </summary>
        Private Async Sub LoadDataSource(ByVal sender As ListBoxControl, ByVal e As EventArgs)
            ' A cleared selection leaves the labels and trees as they were.
            If sender.SelectedItem Is Nothing Then
                Return
            End If

            Dim usr As UserDef

            usr = sender.SelectedItem

            _lbUsers.Text = "User/Group Name: "
            _lbNo.Text = $"Locks to which {usr.UserName} does not have access:"
            _lbYes.Text = $"Locks to which {usr.UserName} has access:"

            AssignDataSource(_ctrlNo, New List(Of Lock))
            AssignDataSource(_ctrlYes, New List(Of Lock))

            FormHelper.InvokeIfNeeded(Me, AddressOf AccessControlFormLoadingBegin)
            ' Copied into a field so the background loaders read the selection without touching
            ' the list box from a pool thread.
            _selectedItem = sender.SelectedItem

            Try
                ' These three steps run one after another. Ar is assigned on the UI thread before
                ' either tree loader starts, and both loaders read it.
                Ar = Await Task.Run(AddressOf LoadAccessRights)
                AssignDataSource(_ctrlNo, Await Task.Run(AddressOf LoadAccessNo))
                AssignDataSource(_ctrlYes, Await Task.Run(AddressOf LoadAccessYes))
            Catch ex As Exception
                ' Once the form has closed, a failure caused by the disposed context is not
                ' reported.
                If Not _closed Then
                    XtraMessageBox.Show(Me, ex.Message, Title)
                End If
            Finally
                If Not _closed Then
                    FormHelper.InvokeIfNeeded(Me, AddressOf AccessControlFormLoadingEnd)
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Paired with AccessControlFormLoadingEnd, which reverses each of these three steps.
        ''' </summary>
        Private Sub AccessControlFormLoadingBegin()
            _ctrlYes.ShowLoadingPanel()
            _ctrlNo.ShowLoadingPanel()
            _ctrlUsers.Enabled = False
        End Sub

        Private Sub AccessControlFormLoadingEnd()
            _ctrlYes.HideLoadingPanel()
            _ctrlNo.HideLoadingPanel()
            _ctrlUsers.Enabled = True
        End Sub

        ''' <summary>
        ''' Access rights of the currently selected user, replaced on every selection.
        ''' </summary>
        Friend Ar As New List(Of AccessRight)
        Private _selectedItem As Object
        ''' <summary>
        ''' True between ClosedSqlDb and the next InitSqlDb.
        ''' </summary>
        Private _closed As Boolean

        Private Async Function LoadAccessRights() As Task(Of List(Of AccessRight))
            Dim usr = TryCast(_selectedItem, UserDef)
            ' Only the rights whose UserID matches the selected user are fetched.
            Return Await SqlDb.AccessRights.Where(Function(e) e.UserID = usr.UserID).ToListAsync
        End Function

        ''' <summary>
        ''' LoadAsync fills the context's local cache with the ordered query. The returned list
        ''' holds every UserDef the context then tracks.
        ''' </summary>
        Private Async Function LoadUsers() As Task(Of List(Of UserDef))
            Await SqlDb.UserDefs.OrderBy(Function(e) e.UserName).LoadAsync
            Return SqlDb.UserDefs.Local.ToList
        End Function

        ''' <summary>
        ''' Returns only the locks whose serial appears in Ar, each keeping the latches whose ID
        ''' appears anywhere in Ar. For example, if Ar holds (A, 1) and (A, 3) and lock A has
        ''' latches 1, 2 and 3, the result is lock A with latches 1 and 3, and every other lock is
        ''' left out.
        ''' </summary>
        Private Async Function LoadAccessYes() As Task(Of List(Of Lock))
            Dim lids = Ar.Select(Function(e) e.LatchID).Distinct.ToList
            Dim snns = Ar.Select(Function(e) e.LockSN).Distinct.ToList
            ' The query runs without tracking, so this load gets its own Lock objects holding
            ' only the rows this query returned.
            Dim lks = Await SqlDb.Locks.AsNoTracking() _
                .Include(Function(e) e.Latches) _
                .Where(Function(e) snns.Contains(e.LockSN)) _
                .OrderBy(Function(e) e.LockName) _
                .ToListAsync()
            ' The context does not track these objects, so replacing the Latches collection is not
            ' recorded as a change to the database rows.
            For Each lk In lks
                lk.Latches = lk.Latches.
                    Where(Function(e) lids.Contains(e.LatchID)).
                    ToList
            Next
            Return lks
        End Function
        ''' <summary>
        ''' Returns every lock, each keeping only the latches whose ID is absent from Ar. Continuing
        ''' the example, lock A appears here with latch 2 alone. A lock whose latches are all
        ''' granted still appears, with an empty latch list.
        ''' </summary>
        Private Async Function LoadAccessNo() As Task(Of List(Of Lock))
            Dim lids = Ar.Select(Function(e) e.LatchID).Distinct.ToList
            Dim lks = Await SqlDb.Locks.AsNoTracking().Include(Function(e) e.Latches).OrderBy(Function(e) e.LockName).ToListAsync()
            For Each lk In lks
                lk.Latches = lk.Latches.
                    Where(Function(e) Not lids.Contains(e.LatchID)).
                    ToList
            Next
            Return lks
        End Function

        ''' <summary>
        ''' Both trees show one read-only LockName column with no headers, indicator or grid lines.
        ''' Multi-selection lets several nodes be dragged at once.
        ''' </summary>
        Private Sub AssignControlOptions(ByVal ctrl As TreeList)
            ctrl.TreeLineStyle = LineStyle.Solid
            ctrl.OptionsView.ShowColumns = False
            ctrl.OptionsView.ShowIndicator = False
            ctrl.OptionsView.ShowHorzLines = False
            ctrl.OptionsView.ShowVertLines = False
            ctrl.Columns.AddRange(New TreeListColumn() {
                                  New TreeListColumn With {
                                  .Name = NameOf(Lock.LockName),
                                  .Caption = "Lock Name",
                                  .FieldName = NameOf(Lock.LockName),
                                  .Visible = True
                                  }
                                  })
            ctrl.Columns(NameOf(Lock.LockName)).OptionsColumn.AllowEdit = False
            ctrl.OptionsBehavior.AllowBoundCheckBoxesInVirtualMode = True
            ctrl.OptionsBehavior.Editable = False
            ctrl.OptionsSelection.MultiSelect = True
            ctrl.OptionsSelection.EnableAppearanceFocusedCell = True

            ' Selected and focused rows share one color, so multi-selection looks uniform.
            ctrl.Appearance.SelectedRow.BackColor = Color.RoyalBlue
            ctrl.Appearance.FocusedRow.BackColor = Color.RoyalBlue

            Try
                ' The drag handlers are attached here, so both trees share the same enter, over
                ' and drop logic.
                Bm.Attach(Of DragDropBehavior)(ctrl, Sub(behavior)
                                                         AddHandler behavior.DragEnter, AddressOf BehaviorDragEnter
                                                         AddHandler behavior.DragOver, AddressOf BehaviorDragOver
                                                         AddHandler behavior.DragDrop, AddressOf BehaviorDragDrop

                                                         behavior.Properties.AllowDrop = False
                                                         behavior.Properties.InsertIndicatorVisible = False
                                                         behavior.Properties.PreviewVisible = True

                                                     End Sub)

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Builds a three-level tree: a parameterless root, one node per lock created under it, and
        ''' one node per latch created under its lock. Passing an empty list leaves the tree with
        ''' only the root, which is how LoadDataSource clears it.
        ''' </summary>
        Private Sub AssignDataSource(ByVal ctrl As TreeList, ByVal locks As List(Of Lock))
            ' BeginUpdate and EndUpdate keep the tree from redrawing while its data source is
            ' replaced.
            ctrl.BeginUpdate()
            Dim root As New LockLatchesTreeList
            For Each lk As Lock In locks
                Dim lkroot As New LockLatchesTreeList(root, lk, Me)
                For Each lt As Latch In lk.Latches
                    Dim ltroot = New LockLatchesTreeList(lkroot, lt, Me)
                Next
            Next
            ctrl.DataSource = root
            ctrl.EndUpdate()
        End Sub

#End Region

#Region " Custom Paint "

        ''' <summary>
        ''' The No Access tree gets a solid red border of width 3.
        ''' </summary>
        Private Sub ctrlNo_Paint(ByVal sender As Control, ByVal e As PaintEventArgs)
            FormHelper.DrawBorder(sender, e, KnownColor.Red, 3, ButtonBorderStyle.Solid)
        End Sub

        ''' <summary>
        ''' The Has Access tree gets the same border in green.
        ''' </summary>
        Private Sub ctrlYes_Paint(ByVal sender As Control, ByVal e As PaintEventArgs)
            FormHelper.DrawBorder(sender, e, KnownColor.Green, 3, ButtonBorderStyle.Solid)
        End Sub

#End Region

#Region " Drag & Drop "

        Private Sub BehaviorDragEnter(ByVal sender As Object, ByVal e As DevExpress.Utils.DragDrop.DragEnterEventArgs)
            ' A drop is allowed only between the two trees. Dragging within the same tree is
            ' refused because source and target are then the same control.
            e.AllowDrop = Not ReferenceEquals(e.Source, e.Target)

            e.Handled = True
        End Sub


        Private Sub BehaviorDragOver(ByVal sender As Object, ByVal e As DevExpress.Utils.DragDrop.DragOverEventArgs)
            ' Marking every drag-over as handled stops the behavior's default processing.
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Writes to the console which tree the drag came from, then reads the payload as a list of
        ''' locks and as a list of latches, handling each one only if it is present.
        ''' </summary>
        Private Sub BehaviorDragDrop(ByVal sender As Object, ByVal e As DevExpress.Utils.DragDrop.DragDropEventArgs)
            If e.Source Is _ctrlYes Then
                Console.WriteLine("FROM: ctrlYes")
            ElseIf e.Source Is _ctrlNo Then
                Console.WriteLine("FROM: ctrlNo")
            End If

            Dim tree_lock = e.GetData(Of List(Of Lock))()
            If tree_lock IsNot Nothing Then
                For Each k As Lock In tree_lock
                Next
            End If

            Dim tree_latch = e.GetData(Of List(Of Latch))()
            If tree_latch IsNot Nothing Then
                For Each t As Latch In tree_latch
                Next
            End If
        End Sub

#End Region

    End Class

End Namespace
