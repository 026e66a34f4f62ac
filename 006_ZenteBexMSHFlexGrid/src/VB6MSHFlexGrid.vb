' Presents a DevExpress GridControl through the properties and methods of a VB6 hierarchical flex
' grid, so migrated code can keep using row and column numbers, twip widths, alignment codes and
' text-matrix access. OnLoaded caches the main view as a GridView in lview and sets it up for
' read-only single-row selection; every member that touches lview depends on that call having run.
' When headers are shown and columns exist, row numbers are shifted so that 0 addresses the header
' row and data rows start at 1. Position and size go through VB6Utils unit conversion, and
' assigning Cols or DataSource discards the existing columns.
Imports DorteTia.VB6Library
Imports System.ComponentModel
Imports DorteTia.VBMigrationEngine
Imports DevExpress.Utils
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DorteTia.LightODBC

''' <summary>
''' MSHFlexGrid object wrapper
''' </summary>
<VB6Object("MSHierarchicalFlexGridLib.MSHFlexGrid", Priority:=10, DefaultMember:="Text", DependsOnAssemblies:="DevExpress.Data.v14.2.dll,DevExpress.Printing.v14.2.Core.dll,DevExpress.Utils.v14.2.dll,DevExpress.XtraEditors.v14.2.dll,DevExpress.XtraGrid.v14.2", IgnoreMembers:="", TypeLibraryNamespace:="", TranslateProperties:="", TranslateMembers:="", TranslateEvents:="")>
<ToolboxItem(True)>
Public Class VB6MSHFlexGrid
    Inherits DevExpress.XtraGrid.GridControl
    Implements IVB6Control

    ''' <summary>
    ''' Main view cast to GridView and assigned only in OnLoaded; it stays Nothing until then, so
    ''' properties that read it need the control to have loaded.
    ''' </summary>
    Private WithEvents lview As GridView

    ''' <summary>
    ''' Runs the base OnLoaded, then casts MainView (CType throws if the main view is not a
    ''' GridView). It turns off editing, the focus rectangle, the focused-cell highlight, the row
    ''' indicator and multi-selection, so focus shows as a single whole row.
    ''' </summary>
    Protected Overrides Sub OnLoaded()
        MyBase.OnLoaded()
        lview = CType(MainView, GridView)
        lview.FocusRectStyle = DrawFocusRectStyle.None
        lview.OptionsSelection.MultiSelect = False
        lview.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect
        lview.OptionsSelection.EnableAppearanceFocusedCell = False
        lview.OptionsView.ShowIndicator = False
        lview.OptionsBehavior.Editable = False
        LookAndFeel.SetFlatStyle()
    End Sub

    ''' <summary>
    ''' Passes through to the cached view's group panel option; it is hidden from the designer and
    ''' not serialized, so it is meant for run-time assignment.
    ''' </summary>
    <browsable(False)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Property ShowGroupPanel As Boolean
        Get
            Return lview.OptionsView.ShowGroupPanel
        End Get
        Set(value As Boolean)
            lview.OptionsView.ShowGroupPanel = value
        End Set
    End Property

    ''' <summary>
    ''' Same pass-through pattern as ShowGroupPanel, for automatic sizing of columns to the control
    ''' width.
    ''' </summary>
    <browsable(False)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Property ColumnAutoWidth As Boolean
        Get
            Return lview.OptionsView.ColumnAutoWidth
        End Get
        Set(value As Boolean)
            lview.OptionsView.ColumnAutoWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to the view's customization option that lets users filter columns.
    ''' </summary>
    <browsable(False)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Property AllowFilter As Boolean
        Get
            Return lview.OptionsCustomization.AllowFilter
        End Get
        Set(value As Boolean)
            lview.OptionsCustomization.AllowFilter = value
        End Set
    End Property

    ''' <summary>
    ''' Satisfies the IVB6Component contract by forwarding to the control's own Name.
    ''' </summary>
    Public Overloads Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Computed by VB6Utils from this control on each read; there is no setter.
    ''' </summary>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' Both directions delegate to VB6Utils; assigning a new container moves the control through
    ''' ChangeContainer.
    ''' </summary>
    Public Overloads Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    Public ReadOnly Overloads Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Converts between the base control's pixel Left and the caller's scale units through
    ''' VB6Utils; Width and Height pass True as the third argument where Left and Top pass False.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    <Browsable(True)>
    Public Shadows Property Left As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    <Browsable(True)>
    Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    ''' <summary>
    ''' Shadows the pixel Width so callers read and write in converted units; unlike Left and Top,
    ''' it is hidden from the designer.
    ''' </summary>
    <browsable(False)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <browsable(False)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Returns the control itself typed as GridControl, giving callers the full grid API behind the
    ''' wrapper.
    ''' </summary>
    <browsable(False)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject As GridControl
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Default member that maps the header text alignment of a column to a code from 0 to 8. The
    ''' code is 3 times the horizontal part (Near 0, Far 1, Center 2) plus the vertical part (Top 0,
    ''' Center 1, Bottom 2), so Center vertical with Far horizontal gives 3*1+1 = 4. Only the header
    ''' appearance is read or changed.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Default Public Property ColAlignment(ByVal index As Integer) As Short
        Get
            Dim view As GridView
            view = CType(MainView, GridView)
            ' A missing column object gives 9, the same code returned for any pairing outside the
            ' table, such as Default alignment.
            If view.Columns.Item(index) Is Nothing Then Return 9
            Dim alignVert As VertAlignment = view.Columns.Item(index).AppearanceHeader.TextOptions.VAlignment
            Dim alignHorz As HorzAlignment = view.Columns.Item(index).AppearanceHeader.TextOptions.HAlignment
            If alignVert = VertAlignment.Bottom AndAlso alignHorz = HorzAlignment.Far Then Return 5
            If alignVert = VertAlignment.Bottom AndAlso alignHorz = HorzAlignment.Near Then Return 2
            If alignVert = VertAlignment.Bottom AndAlso alignHorz = HorzAlignment.Center Then Return 8
            If alignVert = VertAlignment.Center AndAlso alignHorz = HorzAlignment.Far Then Return 4
            If alignVert = VertAlignment.Center AndAlso alignHorz = HorzAlignment.Near Then Return 1
            If alignVert = VertAlignment.Center AndAlso alignHorz = HorzAlignment.Center Then Return 7
            If alignVert = VertAlignment.Top AndAlso alignHorz = HorzAlignment.Far Then Return 3
            If alignVert = VertAlignment.Top AndAlso alignHorz = HorzAlignment.Near Then Return 0
            If alignVert = VertAlignment.Top AndAlso alignHorz = HorzAlignment.Center Then Return 6
            Return 9
        End Get
        Set(ByVal value As Short)
            Dim view As GridView
            view = CType(MainView, GridView)
            If Not (view.Columns.Item(index) Is Nothing) Then
                Select Case value
                    Case 5
                        view.Columns.Item(index).AppearanceHeader.TextOptions.VAlignment = VertAlignment.Bottom
                        view.Columns.Item(index).AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Far
                        Exit Select
                    Case 2
                        view.Columns.Item(index).AppearanceHeader.TextOptions.VAlignment = VertAlignment.Bottom
                        view.Columns.Item(index).AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Near
                        Exit Select
                    Case 8
                        view.Columns.Item(index).AppearanceHeader.TextOptions.VAlignment = VertAlignment.Bottom
                        view.Columns.Item(index).AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center
                        Exit Select
                    Case 4
                        view.Columns.Item(index).AppearanceHeader.TextOptions.VAlignment = VertAlignment.Center
                        view.Columns.Item(index).AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Far
                        Exit Select
                    Case 1
                        view.Columns.Item(index).AppearanceHeader.TextOptions.VAlignment = VertAlignment.Center
                        view.Columns.Item(index).AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Near
                        Exit Select
                    Case 7
                        view.Columns.Item(index).AppearanceHeader.TextOptions.VAlignment = VertAlignment.Center
                        view.Columns.Item(index).AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center
                        Exit Select
                    Case 3
                        view.Columns.Item(index).AppearanceHeader.TextOptions.VAlignment = VertAlignment.Top
                        view.Columns.Item(index).AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Far
                        Exit Select
                    Case 0
                        view.Columns.Item(index).AppearanceHeader.TextOptions.VAlignment = VertAlignment.Top
                        view.Columns.Item(index).AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Near
                        Exit Select
                    Case 6
                        view.Columns.Item(index).AppearanceHeader.TextOptions.VAlignment = VertAlignment.Top
                        view.Columns.Item(index).AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center
                        Exit Select
                    ' Codes outside 0 to 8 reset both alignments to Default, so reading the
                    ' property back then yields 9.
                    Case Else
                        view.Columns.Item(index).AppearanceHeader.TextOptions.VAlignment = VertAlignment.Default
                        view.Columns.Item(index).AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Default
                        Exit Select
                End Select
            End If
        End Set
    End Property

    <browsable(True)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)>
    Public ReadOnly Property FixedCols As Integer
        Get
        End Get
    End Property

    ''' <summary>
    ''' Counts the header as a row: 10 data rows give 11, no data rows but at least one column give
    ''' 1, and no columns give 0. Unlike Row, it does not check ShowColumnHeaders.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Rows As Integer
        Get
            If lview.RowCount > 0 Then
                Return lview.RowCount + 1
            ElseIf lview.Columns.Count = 0 Then
                Return 0
            Else
                Return 1
            End If
        End Get
    End Property

    ''' <summary>
    ''' The count includes hidden columns. Assigning rebuilds the collection: all existing columns
    ''' are removed along with their captions, widths and alignments, and value new blank columns
    ''' are added; zero or a negative value leaves none.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Property Cols As Integer
        Get
            Return lview.Columns.Count
        End Get
        Set(value As Integer)
            lview.Columns.Clear()
            Dim i As Integer
            For i = 0 To value - 1
                lview.Columns.Add()
            Next
        End Set
    End Property

    ''' <summary>
    ''' Converts between flex-grid row numbers and view row handles: with headers shown and at least
    ''' one column, Row 1 is handle 0; otherwise the handle is used unchanged.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Property Row As Integer
        Get
            If lview.OptionsView.ShowColumnHeaders AndAlso lview.Columns.Count > 0 Then
                Return lview.FocusedRowHandle + 1
            Else
                Return lview.FocusedRowHandle
            End If
        End Get
        Set(value As Integer)
            ' Values above RowCount are ignored: with 5 data rows and headers shown, Row = 5
            ' focuses handle 4 and Row = 6 does nothing. Values below zero pass this check and go
            ' straight to the view.
            If lview.RowCount >= value Then
                If lview.OptionsView.ShowColumnHeaders AndAlso lview.Columns.Count > 0 Then
                    lview.FocusedRowHandle = value - 1
                Else
                    lview.FocusedRowHandle = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Derived from the focused row handle with the same header shift as Row.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property MouseRow As Integer
        Get
            If lview.OptionsView.ShowColumnHeaders AndAlso lview.Columns.Count > 0 Then
                Return lview.FocusedRowHandle + 1
            Else
                Return lview.FocusedRowHandle
            End If
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the focused column's visible position, while the setter indexes the
    ''' Columns collection directly, so the two agree only while no column is hidden or moved. With
    ''' no columns the getter returns -1, and out-of-range assignments are ignored.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Property Col As Integer
        Get
            If lview.Columns.Count > 0 Then
                Return lview.FocusedColumn.VisibleIndex
            Else
                Return -1
            End If
        End Get
        Set(value As Integer)
            If value >= 0 AndAlso value < lview.Columns.Count Then lview.FocusedColumn = lview.Columns(value)
        End Set
    End Property

    ''' <summary>
    ''' Accepts any source the base grid accepts, plus ADORecordset, which is bound through its
    ''' DataView.
    ''' </summary>
    <browsable(True)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)>
    <DefaultValue(GetType(Object), Nothing)>
    Public Overloads Property DataSource As Object
        Get
            Return MyBase.DataSource
        End Get
        Set(value As Object)
            ' Columns are cleared and the old source detached before binding, so columns come only
            ' from the new source; assigning Nothing leaves the grid unbound with no columns.
            lview.Columns.Clear()
            MyBase.DataSource = Nothing
            If value Is Nothing Then Exit Property
            ' Matches on the exact runtime type name, so a subclass of ADORecordset with a
            ' different name falls to Case Else and is bound as is.
            Select Case value.GetType().Name
                Case "ADORecordset"
                    MyBase.DataSource = CType(value, ADORecordset).DataView
                    Exit Select
                Case Else
                    MyBase.DataSource = value
                    Exit Select
            End Select
        End Set
    End Property

    <browsable(True)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)>
    <DefaultValue(GetType(AllowUserResizeSettings), "flexResizeNone")>
    Public Property AllowUserResizing As AllowUserResizeSettings
        Get

        End Get
        Set(value As AllowUserResizeSettings)

        End Set
    End Property

    ''' <summary>
    ''' Width is in twips: the getter multiplies pixels by Screen6.TwipsPerPixelX, so at 15 twips
    ''' per pixel a 100-pixel column reads 1500. Indices at or beyond Cols read 0.
    ''' </summary>
    Public Property ColWidth(index As Integer) As Integer
        Get
            If index < lview.Columns.Count Then
                Return lview.Columns(index).Width * Screen6.TwipsPerPixelX
            Else
                Return 0
            End If
        End Get
        Set(value As Integer)
            ' Adds blank columns until index exists: with 2 columns, setting index 4 adds columns
            ' 2, 3 and 4.
            If lview.Columns.Count <= index Then
                Dim i As Integer
                For i = lview.Columns.Count To index
                    lview.Columns.Add()
                Next
            End If
            ' Twips are divided back to pixels, and the Double result is rounded when assigned to
            ' the integer width; 1500 at 15 twips per pixel gives 100.
            lview.Columns(index).Width = value / Screen6.TwipsPerPixelX
            ' A width of 0 hides the column and any other value shows it, so this setter can also
            ' make a hidden column visible again.
            lview.Columns(index).Visible = value <> 0
        End Set
    End Property

    ''' <summary>
    ''' Row 0 addresses the header, and row r above 0 addresses data handle r - 1, matching the
    ''' shift in Row. The guard yields an empty string when the display text lookup returns Nothing
    ''' or row is negative.
    ''' </summary>
    Public Property TextMatrix(row As Integer, col As Integer) As String
        Get
            If Not (lview.GetRowCellDisplayText(row, lview.Columns(col)) Is Nothing) AndAlso row >= 0 Then
                If row = 0 Then
                    Return lview.Columns(col).ToString()
                Else
                    Return lview.GetRowCellDisplayText(row - 1, lview.Columns(col))
                End If
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            If Not (lview.GetRowCellDisplayText(row, lview.Columns(col)) Is Nothing) Then
                ' Row 0 writes the column caption; other rows store the string into the cell at
                ' handle row - 1 through SetRowCellValue.
                If row = 0 Then
                    lview.Columns(col).Caption = value
                Else
                    lview.SetRowCellValue(row - 1, lview.Columns(col), value)
                End If
            End If
        End Set
    End Property

    <browsable(True)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)>
    <DefaultValue(GetType(PictureTypeSettings), "flexPictureColor")>
    Public Property PictureType As PictureTypeSettings
        Get

        End Get
        Set(value As PictureTypeSettings)

        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Property FontFixed As System.Drawing.Font
        Get
            Return Nothing
        End Get
        Set(value As System.Drawing.Font)
        End Set
    End Property

    ''' <summary>
    ''' Sizes the column to fit its content; indices at or above the column count are ignored.
    ''' </summary>
    Public Sub BestFitCol(index As Integer)
        If index < lview.Columns.Count Then lview.Columns(index).BestFit()
    End Sub

    ''' <summary>
    ''' VB6-style name for giving the grid input focus.
    ''' </summary>
    Public Sub SetFocus()
        Focus()
    End Sub

    ''' <summary>
    ''' An Integer compared with Nothing is compared with 0, so omitting position or passing 0
    ''' brings the grid to the front, and any other value sends it to the back.
    ''' </summary>
    Public Sub ZOrder(Optional position As Integer = Nothing)
        If position = Nothing Then BringToFront() Else SendToBack()
    End Sub

End Class
