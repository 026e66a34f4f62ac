' Lists users whose user name contains characters outside an allowed set and whose PIN type is
' "EB", and deletes them on request. Tick loads the list on a worker thread through LoadData and
' binds it to the grid on the UI thread. The Fix button walks the bound rows, passes each UserID
' to the two delete routines, then calls Tick again to refresh the grid. SetupLayout adds the grid
' columns and places the label, grid and button into one named group.
Imports System.Data.Entity
Imports System.Text.RegularExpressions
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Layouts
Imports ZenteBex.lvupdate.Models.ContextSQL

Namespace View.Forms
<System.ComponentModel.DesignerCategory("")>
Partial Public Class ProblemResolverForm
    Inherits BaseFormTemplate

    ReadOnly _lbl1 As LabelControl = FormHelper.PriralixLabelAboutControl($"<color=255, 0, 0>Problem</color>: some NarcID users have been improperly imported.<br><color=0, 128, 0>Solution</color>: hard delete these users (shown below) from this database.", DevExpress.Utils.HorzAlignment.Near)
    ReadOnly _dg1 As GridControl = FormHelper.PriralixDataControl(Nothing, True)
    ReadOnly _dg1v1 As GridView = CType(_dg1.MainView, GridView)
    ReadOnly _btn1 As BaseButton = FormHelper.PriralixButton("Fix", Sub(sender, e) Fix())

    ReadOnly _group1 As Dictionary(Of String, Control) =
        New Dictionary(Of String, Control) From {
            {"lbl1", _lbl1},
            {"dg1", _dg1},
            {"btn1", _btn1}}

    ''' <summary>
    ''' Maps the group caption to its controls; SetupLayout passes this map to
    ''' TopDownFillGroupLayout.Init.
    ''' </summary>
    ReadOnly _groups As Dictionary(Of String, Dictionary(Of String, Control)) =
        New Dictionary(Of String, Dictionary(Of String, Control)) From {
            {"NarcID Corrupt Users", _group1}}

    Public Overrides ReadOnly Property Title() As String
        Get
            Return "Problem Resolver"
        End Get
    End Property

    ''' <summary>
    ''' Matches only names made entirely of ASCII letters, digits, space, underscore, dot, plus and
    ''' hyphen; the star also lets an empty name match. For example "j.doe" matches and is kept out
    ''' of the list, while "jdoe@x" fails and is listed.
    ''' </summary>
    Public Shared UserNameRegex As String = "^[a-zA-Z0-9 _.+-]*$"
    Public Overrides ReadOnly Property InitSize() As Size
        Get
            Return New Size(500, 500)
        End Get
    End Property

    Public Overrides Sub SetupLayout()
        Dim columnCollection As New List(Of GridColumn) From {
                New GridColumn() With {.Caption = "User Name", .FieldName = NameOf(UserDef.UserName), .Visible = True},
                New GridColumn() With {.Caption = "PIN Type", .FieldName = NameOf(UserDef.PINType), .Visible = True},
                New GridColumn() With {.Caption = "Full Name", .FieldName = NameOf(UserDef.FullName), .Visible = True}}
        _dg1v1.Columns.AddRange(columnCollection.ToArray)
        Layouts.TopDownFillGroupLayout.Init(Lc, _groups, Nothing, False)
        Controls.Add(Lc)
    End Sub

    Public Sub InitDB()
    End Sub

    Private Sub Fix()
        ' Rows are reached through the view's row handles, so the loop covers the data rows the
        ' view currently holds, in its current order.
        For i = 0 To _dg1v1.DataRowCount - 1
            Dim user = CType(_dg1v1.GetRow(i), UserDef)
            DoDeleteUser(user.UserID)
            HardDeleteUser(user.UserID, False, True)
        Next
        ' Reloads from the database so the deleted users drop out of the grid.
        Tick()
        FormHelper.ModalMsgInfo("Fix complete.")
    End Sub

    Public Function GetFormName(form As Form) As String
        Return $"Opens ""{form.Text}"" form."
    End Function

    Public Async Sub Tick()
        FormHelper.InvokeIfNeeded(Me, Sub() _dg1v1.ShowLoadingPanel())
        Dim x As List(Of UserDef)

        ' The query runs on a pool thread so the form stays responsive while the loading panel is
        ' shown.
        x = Await Task.Run(Function() LoadData())

        FormHelper.InvokeIfNeeded(Me, Sub()
                                          _dg1v1.HideLoadingPanel()
                                          _dg1.DataSource = x
                                      End Sub)
    End Sub


    Private Async Function LoadData() As Task(Of List(Of UserDef))
        Dim results As New List(Of UserDef)
        Using context As New ContextSql
            Await context.UserDefs.LoadAsync 'Data entities are loaded
            Dim userDefs = context.UserDefs.Local.ToList 'to make it to be filtered locally (local = in memory)
            ' The regex test runs in memory on the loaded list, since Entity Framework cannot turn
            ' Regex.IsMatch into SQL. A null UserName would make IsMatch throw.
            results.AddRange(userDefs _
                             .Where(Function(e) Not Regex.IsMatch(e.UserName, UserNameRegex) AndAlso e.PINType = "EB") _
                             )
        End Using
        Return results
    End Function

End Class
End Namespace
