Imports DorteTia.VB6Library.Events

''' <summary>
''' Specified those classes that can hold Control array
''' This interface will be uses by VB6Site to recognize such classes
''' </summary>
Public Interface IVB6CanContainControls
    ''' <summary>
    ''' ctrl has no type, so it is Object and any value can be passed.
    ''' </summary>
    Function IsConstituentControl(ByVal ctrl) As Boolean
End Interface
Public Interface IVB6DataEnvironment
    Function GetDataMember(ByVal dataMember As String) As Object
End Interface
Public Interface IVB6DataEnvironmentInstance
    Function GetDataEnvironment() As IVB6DataEnvironment
End Interface
Public Interface IVB6DataSourceClass
    ''' <summary>
    ''' Both arguments are ByRef, so an implementer can hand back the data and also change the
    ''' member name the caller sees.
    ''' </summary>
    Sub GetDataMember(ByRef dataMember As String, ByRef Data As Object)
    Sub DataMemberChanged(ByVal dataMember As String)
    ReadOnly Property DataMembers() As VB6DataMembers
End Interface
Public Interface IVB6BoundControl
    Property DataField() As String
    Property DataFormat() As VB6StdDataFormat
    Property BoundValue() As Object
    Property DataChanged() As Boolean
    Property DataMember() As String
    ' Since VB6can't point to Non native controls as DataSource of bound controls
    ' (DataCombo, for example)
    ' I create this property New to save the DataSource provided by VBSite
    ' When VB6 handles a Data Control, it sets _DataSource in the native control DataCombo
    ' and the RealDataSource property in the VBSite wrapping that native control
    ' In the Save back, the VBSite serializes the RealDataSource to persisted it.
    ' The Binder in VBDesign (BindComponents) picks up (if necessary) the object 
    ' held into that property form a compatible Interface
    ' In this case, the DataSource should be any object implementing Interface IVB6DataSource 
    Property DataSource() As Object
    ''' <summary>
    ''' Typed as IVB6DataSource while DataSource is Object, so only an implementing object can be
    ''' stored here.
    ''' </summary>
    Property RealDataSource() As IVB6DataSource
End Interface
''' <summary>
''' Must be implemented by data providers compatible with the 
''' Data Bound control set. All this controls runs on their own
''' If such a control is on a form, they can use the Control Container as Data Souce Provider
''' </summary>
''' <remarks></remarks>
Public Interface IVB6DataSource
    Sub UpdateBoundControl(ByVal ctrl As IVB6BoundControl)
    Sub UpdateDataSource(ByVal ctrl As IVB6BoundControl)
    Event DataSourceOpen As EventHandler
    Event DataSourceClose As EventHandler
End Interface
''' <summary>
''' Must be implemented by data providers compatible with the 
''' Data Bound control set. This is used on common collections of And
''' Data Bound controls known As Forms Or User Controls, For example
''' </summary>
''' <remarks></remarks>
Public Interface IVB6DataSourceSimple
    Inherits IVB6DataSource
    ''' <summary>
    ''' Implementers also owe UpdateBoundControl, UpdateDataSource and both events from
    ''' IVB6DataSource.
    ''' </summary>
    Sub AddBoundControl(ByVal ctrl As IVB6BoundControl)
    Sub RemoveBoundControl(ByVal ctrl As IVB6BoundControl)
End Interface
Public Interface IClassicDragDrop
    Property DragMode() As VBRUN.DragModeConstants
    Property DragIcon() As System.Drawing.Bitmap
    Event DragDrop As VB6DragDropEventHandler
    Event DragOver As VB6DragOverEventHandler
End Interface
Public Interface IVB6SimpleBoundClass
    Function CanPropertyChange(ByVal propertyName As String) As Boolean
    Sub PropertyChanged(ByVal propertyName As String)
    Event BoundPropertyChanged As BoundPropertyChangedEventHandler
End Interface
''' <summary>
''' Unlike the classic-style delegates, this one follows the sender and EventArgs pattern.
''' </summary>
Public Delegate Sub BoundPropertyChangedEventHandler(ByVal sender As Object, ByVal e As BoundPropertyChangedEventArgs)
Public Interface IVB6FixedString
    Property Value() As String
End Interface
Public Interface IVB6Component
    Property Name() As String
    ReadOnly Property Index() As Short
    ReadOnly Property Parent() As Object
End Interface
Public Interface IVB6Control
    Inherits IVB6Component
    Property Container() As Object
End Interface
Public Interface IVB6Array
    ''' <summary>
    ''' rank is 1-based by default: a call without an argument passes 1, not 0.
    ''' </summary>
    Function LBound(Optional ByVal rank As Integer = 1) As Integer
    Function UBound(Optional ByVal rank As Integer = 1) As Integer
    Sub Clear()
    ReadOnly Property Rank() As Integer
    ''' <summary>
    ''' Brackets are needed because ReDim is a keyword. bounds is a ParamArray, so callers list the
    ''' values, e.g. ReDim(3, 4).
    ''' </summary>
    Sub [ReDim](ByVal ParamArray bounds() As Integer)
    Sub ReDimPreserve(ByVal ParamArray bounds() As Integer)
    Sub SetValue(ByVal value As Object, ByVal ParamArray args() As Integer)
    Function GetValue(ByVal ParamArray args() As Integer) As Object
    ''' <summary>
    ''' Brackets are needed because GetType is a keyword.
    ''' </summary>
    Function [GetType]() As Type
    Function Clone(ByVal deepCloning As Boolean) As Object
End Interface
Public Interface IVB6ControlContainer
    Property ScaleMode() As VBRUN.ScaleModeConstants
    Function ScaleX(ByVal width As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single
    Function ScaleY(ByVal height As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single
    Function ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer
    Function ToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Integer
    Function FromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single
    Function FromPixelsY(ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Single
    Function AllocateGraphics(Optional ByVal defaultGraphics As Graphics = Nothing) As Graphics
    Sub ReleaseGraphics(gr As Graphics)
    Property TransparentControls() As List(Of IVB6TransparentControl)
    Sub Invalidate()
End Interface

Public Interface IVB6HasParentForm
    Property ParentForm() As IVB6ComponentContainer
    Property Name6() As String
End Interface
Public Interface IVB6HasChildControls
    Function GetContainedControls() As IEnumerable(Of Object)
End Interface
Public Interface IVB6CopyProperties
    Sub CopyFrom(ByVal control As Object)
End Interface
Public Interface IVB6GraphicsContainer
    Inherits IVB6ControlContainer
    Property ScaleLeft As Single
    Property ScaleTop As Single
    Property ScaleWidth As Single
    Property ScaleHeight As Single
End Interface
Public Interface IVB6TransparentControl
    Property IsBackgroundControl As Boolean
    Function IsTransparent() As Boolean
    Function ToClientPoint(ByVal pt As Point) As Point
    Function ContainsPoint(ByVal pt As Point) As Boolean
End Interface
Public Interface IVB6ComponentContainer
    Inherits IVB6ControlContainer
    ReadOnly Property Controls6 As VB6ControlCollection
    ''' <summary>
    ''' ReadOnly only stops the list from being replaced. Callers can still add and remove
    ''' components through it.
    ''' </summary>
    ReadOnly Property Components6 As List(Of System.ComponentModel.Component)
    ReadOnly Property ComponentsNET As System.ComponentModel.IContainer
    ReadOnly Property TooltipControl As System.Windows.Forms.ToolTip
    Function EventsAreDisabled() As Boolean
    Property LightweightControls() As List(Of VB6LightweightControl)
End Interface
Public Interface IVB6UserControl
    Property ObjectIsInitializing As Boolean
    ''' <summary>
    ''' The same holds for BoundControls: the list itself stays mutable.
    ''' </summary>
    ReadOnly Property BoundControls As List(Of IVB6BoundControl)
End Interface
Public Interface IVB6FileGetPut
    ''' <summary>
    ''' recordNumber is Long, which is 64 bits in .NET, while fileNumber is a 32-bit Integer.
    ''' </summary>
    Function Read(ByVal fileNumber As Integer, ByVal recordNumber As Long, ByVal arrayIsDynamic As Boolean, ByVal stringIsFixedLength As Boolean) As Object
    Sub Write(ByVal fileNumber As Integer, ByVal recordNumber As Long, ByVal arrayIsDynamic As Boolean, ByVal stringIsFixedLength As Boolean)
End Interface
Public Interface IVB6DragDropSource
    ''' <summary>
    ''' ByRef lets the implementer replace the data object and change effects for the caller.
    ''' </summary>
    Sub OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer)
    Sub OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean)
    Sub OLECompleteDrag(ByRef effects As Integer)
End Interface
