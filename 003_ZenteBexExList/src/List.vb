' Wraps the DevExpress tree list as a VB6-style list control, delegating the VB6 control members
' to VB6Utils and converting position and size between pixels and VB6 units. On load it becomes a
' flat, read-only, single-select list with column filtering. Filter and focus changes are raised
' as the VB6 FilterChange and SelectionChanged events through VB6EventDispatcher. The
' isUserNodeChanged flag links node adds and removes to the focus handler, so the next focus
' change after such an edit is cleared rather than reported, unless mouse or key input resets the
' flag first.
Imports DevExpress.XtraTreeList

Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

Imports DevExpress.XtraTreeList.Nodes

Imports DevExpress.Utils
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.Events
Imports DorteTia.VBMigrationEngine

''' <summary>
''' Registers the control under its VB6 class name and alternate name, with Text as default member
''' and the DevExpress assemblies it depends on.
''' </summary>
<VB6Object("EXLISTLib.List",
      DefaultMember:="Text",
      AlternateName:="EXLISTLibCtl.List",
      DependsOnAssemblies:="DevExpress.Data.v14.2.dll,DevExpress.Printing.v14.2.Core.dll,DevExpress.Utils.v14.2.dll,DevExpress.XtraEditors.v14.2.dll,DevExpress.XtraTreeList.v14.2.dll",
      TranslateProperties:="",
      TranslateMembers:="",
      TranslateEvents:="",
      IgnoreMembers:="")>
<ToolboxItem(True)>
Public Class VB6ExList
    Inherits TreeList
    Implements IVB6Control

    Public Sub New()

    End Sub

    Public Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' The getter converts the base pixel coordinate to VB6 units and the setter converts back;
    ''' hidden from serialization and the property grid so the designer never stores the converted
    ''' value.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Shadows Property Left() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get

        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get

        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get

        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get

        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Hands callers the underlying DevExpress tree list for members this wrapper does not expose.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property NetObject As TreeList
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Runs after MyBase.OnLoaded, so these values replace whatever the base load applied.
    ''' </summary>
    Protected Overrides Sub OnLoaded()
        MyBase.OnLoaded()

        OptionsSelection.EnableAppearanceFocusedCell = False 'avoid dotted line on focused cell

        ' Single selection, no root lines, indicator column or grid lines, and columns keep their
        ' own widths instead of stretching to fit.
        OptionsSelection.MultiSelect = False
        OptionsView.ShowRoot = False
        OptionsView.ShowIndicator = False
        OptionsView.ShowHorzLines = False
        OptionsView.ShowVertLines = False
        OptionsView.AutoWidth = False

        ' Filtering stays enabled while the auto filter row, filter editor and recent-filter list
        ' are turned off.
        OptionsView.ShowAutoFilterRow = False
        OptionsBehavior.Editable = False

        OptionsBehavior.EnableFiltering = True
        OptionsFilter.AllowFilterEditor = False
        OptionsFilter.AllowMRUFilterList = False
        OptionsFilter.FilterMode = DevExpress.XtraTreeList.FilterMode.Smart 'make filter case insensitive

        LookAndFeel.SetFlatStyle()

        ' Both gradient colours match, so the header panel shows one solid system colour.
        Appearance.HeaderPanel.BackColor = SystemColors.Control
        Appearance.HeaderPanel.BackColor2 = SystemColors.Control
    End Sub

    Public Event FilterChange As VB6EventHandler

    ''' <summary>
    ''' Base raising runs first, then each column filter change is reported as FilterChange.
    ''' </summary>
    Protected Overrides Sub RaiseColumnFilterChanged()
        MyBase.RaiseColumnFilterChanged()
        VB6EventDispatcher.Raise(Me, "FilterChange")
    End Sub

    Public Event SelectionChanged As VB6EventHandler

    ''' <summary>
    ''' True while focus changes come from the user; node adds and removes set it False, mouse and
    ''' key presses set it True.
    ''' </summary>
    Dim isUserNodeChanged As Boolean = True
    Protected Overrides Sub RaiseFocusedNodeChanged(ByVal oldNode As TreeListNode, ByVal newNode As TreeListNode)
        MyBase.RaiseFocusedNodeChanged(oldNode, newNode)

        ' First focus change after an add or remove: focus is cleared, no event is raised, and the
        ' flag is restored so later changes are reported.
        If isUserNodeChanged = False Then
            Me.FocusedNode = Nothing
            isUserNodeChanged = True
            Exit Sub
        End If

        ' An empty list raises no SelectionChanged.
        If Me.Nodes.Count > 0 Then
            VB6EventDispatcher.Raise(Me, "SelectionChanged")
        End If

    End Sub

    Protected Overrides Sub RaiseNodeChanged(e As NodeChangedEventArgs)
        MyBase.RaiseNodeChanged(e)

        ' Only additions and removals arm the suppression; other change types leave the flag as it
        ' is.
        If e.ChangeType = NodeChangeTypeEnum.Add Or e.ChangeType = NodeChangeTypeEnum.Remove Then
            isUserNodeChanged = False
        End If

    End Sub

    ''' <summary>
    ''' Set before base handling, so a focus change caused by this click raises SelectionChanged
    ''' even right after a node was added or removed.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        isUserNodeChanged = True
        MyBase.OnMouseDown(e)
    End Sub

    ''' <summary>
    ''' Same reset for keyboard navigation.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        isUserNodeChanged = True
        MyBase.OnKeyDown(e)
    End Sub

End Class
