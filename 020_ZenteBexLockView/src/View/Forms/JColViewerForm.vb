' Turns text typed into a memo into a jCollection and shows its nested dictionaries as a read-only
' tree of key and value rows. The Preview button runs DoWork, which clears the tree, imports the
' memo text and hands it to ToTree. ToTree walks the collection's root dictionary recursively and
' builds JColTreeList nodes. The TreeList then pulls each node's cell text and children through
' the virtual-data interface, which JColTreeList implements. The form declares no Access or MS SQL
' support, and its database lifecycle hooks do nothing.
Imports System.ComponentModel
Imports DorteTia
Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports ZenteBex.JColDLL
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Layouts

Namespace View.Forms
''' <summary>
''' One node of the virtual tree: a key, a value and the nodes nested under it, built by
''' TraverseDictionary and read back by the TreeList on demand.
''' </summary>
Public Class JColTreeList
    Implements TreeList.IVirtualTreeListData
    ''' <summary>
    ''' Containing node; Nothing for the root.
    ''' </summary>
    Private ReadOnly _parent As JColTreeList
    Private ReadOnly Children As New List(Of JColTreeList)
    Private ReadOnly _key As String
    Private ReadOnly _value As String

    ''' <summary>
    ''' Root constructor: key and value stay Nothing, and the root serves as the DataSource whose
    ''' children become the top-level rows.
    ''' </summary>
    Public Sub New(parent As JColTreeList)
        _parent = parent
    End Sub

    Public Sub New(parent As JColTreeList, key As String, value As String)
        _parent = parent
        _key = key
        _value = value
    End Sub

    Sub AddChild(item As JColTreeList)
        Children.Add(item)
    End Sub

    ''' <summary>
    ''' Supplies the text for one cell by comparing the requested column's Name against the key and
    ''' name columns; a column matching neither leaves CellData unset.
    ''' </summary>
    Sub VirtualTreeGetCellValue(info As VirtualTreeGetCellValueInfo) Implements TreeList.IVirtualTreeListData.VirtualTreeGetCellValue
        With info


            ' Check-state requests get Nothing, so rows carry no check value.
            If .IsCheckState Then
                .CellData = Nothing
                Return
            End If

            If .Column.Name = JColViewerForm.ColKey.Name Then
                .CellData = _key
            ElseIf .Column.Name = JColViewerForm.ColName.Name Then
                .CellData = _value
            End If

        End With

    End Sub

    ''' <summary>
    ''' Hands over the node's own list; a node with no children yields an empty list and shows as a
    ''' leaf.
    ''' </summary>
    Public Sub VirtualTreeGetChildNodes(info As VirtualTreeGetChildNodesInfo) Implements TreeList.IVirtualTreeListData.VirtualTreeGetChildNodes
        info.Children = Children
    End Sub

    ''' <summary>
    ''' Nothing is written back; SetupLayout makes the tree non-editable.
    ''' </summary>
    Public Sub VirtualTreeSetCellValue(info As VirtualTreeSetCellValueInfo) Implements TreeList.IVirtualTreeListData.VirtualTreeSetCellValue
    End Sub
End Class
<DesignerCategory("")>
Public Class JColViewerForm : Inherits NavigationPageFormTemplate
    ''' <summary>
    ''' These Names are what JColTreeList matches on; renaming a column without matching it there
    ''' leaves its cells blank.
    ''' </summary>
    Public ReadOnly ColKey As New TreeListColumn() With {.Name = "Key", .FieldName = "Key", .Visible = True}
    Public ReadOnly ColName As New TreeListColumn() With {.Name = "Name", .FieldName = "Name", .Visible = True}
    Dim _OleDb As OleDb.OleDbConnection
    Public Overrides Property OleDb As OleDb.OleDbConnection
        Get
            Return _OleDb
        End Get
        Set(value As OleDb.OleDbConnection)
            _OleDb = value
        End Set
    End Property

    Dim _SqlDb As lvupdate.Models.ContextSQL.ContextSql
    Public Overrides Property SqlDb As lvupdate.Models.ContextSQL.ContextSql
        Get
            Return _SqlDb
        End Get
        Set(value As lvupdate.Models.ContextSQL.ContextSql)
            _SqlDb = value
        End Set
    End Property

    ''' <summary>
    ''' Both support flags are False, which fits the empty database hooks below.
    ''' </summary>
    Dim _Facts As New FormFacts() With {.HasAccessSupport = False, .HasMsSqlSupport = False}
    Public Overrides Property Facts As FormFacts
        Get
            Return _Facts
        End Get
        Set(value As FormFacts)
            _Facts = value
        End Set
    End Property

    Dim _Title As String = "jCol Viewer"
    Public Overrides ReadOnly Property Title As String
        Get
            Return _Title
        End Get
    End Property

    Dim _InitSize As New Size(600, 400)
    Public Overrides ReadOnly Property InitSize As Size
        Get
            Return _InitSize
        End Get
    End Property

    ''' <summary>
    ''' Input memo, 140 pixels tall, holding the text to parse.
    ''' </summary>
    Dim ReadOnly _txt As MemoEdit = FormHelper.PriralixMemoControl(New Size(0, 140), False)
    Dim ReadOnly _tl As TreeList = FormHelper.PriralixTreeListControl()
    Dim ReadOnly _btnDo As BaseButton = FormHelper.PriralixButton("Preview")

    ''' <summary>
    ''' The Preview button and its tooltip text; clicking it runs DoWork.
    ''' </summary>
    Dim ReadOnly _grp1Actions As List(Of ActionInfo) =
    New List(Of ActionInfo) From {New ActionInfo(_btnDo, "Display the string as tree.",
                                                 Sub() DoWork())}

    ''' <summary>
    ''' Contents of the "Tree" group: the action button row, the memo and the tree, laid out
    ''' top-down by SetupLayout.
    ''' </summary>
    Dim ReadOnly _group1 As Dictionary(Of String, Control) _
       = New Dictionary(Of String, Control) _
       From {{"_a", FormHelper.CreateActionButtonGroup(_grp1Actions)},
             {"_b", _txt},
             {"_c", _tl}}


    Dim ReadOnly _groups As Dictionary(Of String, Dictionary(Of String, Control)) _
        = New Dictionary(Of String, Dictionary(Of String, Control)) _
        From {{"Tree", _group1}}


    ''' <summary>
    ''' Builds the layout into Lc and adds it to the form, then strips headers, indicator and grid
    ''' lines so only the indented rows show. The two columns are added here so the name checks in
    ''' JColTreeList can find them.
    ''' </summary>
    Public Overrides Sub SetupLayout()
        TopDownFillGroupLayout.Init(Me.Lc, _groups, Nothing, False)
        Me.Controls.Add(Lc)
        _tl.TreeLineStyle = LineStyle.Percent50
        _tl.OptionsView.ShowColumns = False
        _tl.OptionsView.ShowIndicator = False
        _tl.OptionsView.ShowHorzLines = False
        _tl.OptionsView.ShowVertLines = False
        _tl.Columns.AddRange({ColKey, ColName
                             })
        _tl.OptionsBehavior.Editable = False
    End Sub

    Public Overrides Sub InitOleDb()
    End Sub

    Public Overrides Sub InitSqlDb()
    End Sub

    Public Overrides Sub ShownOleDb()
    End Sub


    Public Overrides Sub ShownSqlDb()
    End Sub


    Public Overrides Sub ClosedOleDb()
    End Sub


    Public Overrides Sub ClosedSqlDb()
    End Sub

    Public Overrides Sub SaveOleDb()
    End Sub

    Public Overrides Sub SaveSqlDb()
    End Sub

    ''' <summary>
    ''' Clears the DataSource before parsing, so a failed import leaves an empty tree rather than
    ''' the previous result. Any exception from the import or the traversal is shown as a modal
    ''' error.
    ''' </summary>
    Sub DoWork()
        Try
            _tl.DataSource = Nothing
            Dim jc As New jCollection

            jc.importString(_txt.EditValue, Nothing)
            _tl.DataSource = ToTree(jc)
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the collection's root dictionary and fills a fresh root node with it.
    ''' </summary>
    Private Function ToTree(jc As jCollection) As JColTreeList
        Dim dict As VB6Library.VB6Dictionary = jc.peekBindRead()
        Return TraverseDictionary(dict, New JColTreeList(Nothing))

    End Function
    ''' <summary>
    ''' Adds one child to ref per string key; keys that are not strings are dropped by OfType. A
    ''' nested dictionary becomes a node with an empty value and is filled recursively; any other
    ''' item becomes a leaf showing CStr(item). Example: {"a": "1", "b": {"c": "2"}} gives leaf a→1
    ''' and node b with a blank value holding leaf c→2. A value CStr cannot convert throws, and
    ''' DoWork reports it.
    ''' </summary>
    Private Function TraverseDictionary(obj As VB6Library.VB6Dictionary, ByRef ref As JColTreeList) As JColTreeList
        For Each key As String In CType(obj.Keys(), Object()).OfType(Of String)()
            Dim item As Object = obj(key)
            If TypeOf item Is VB6Library.VB6Dictionary Then
                Dim child As VB6Library.VB6Dictionary = CType(item, VB6Library.VB6Dictionary)
                ref.AddChild(TraverseDictionary(child,
                                                New JColTreeList(ref, key, "")))
            Else
                ref.AddChild(New JColTreeList(ref, key, CStr(item)))
            End If
        Next
        Return ref
    End Function
End Class
End Namespace
