''' <summary>
''' This is a value type. Plain assignment copies the fields but shares the ControlDefinition array,
''' so use Clone when the copy must be independent.
''' </summary>
Friend Structure Panel
    Implements ICloneable

    Public FrameName As String
    Public PanelName As String
    Public PrevIdx As Short '-1 means is "special" panel
    Public NextIdx As Short '-1 means is "special" panel
    Public RedirectPrevIdx As Short '=0 no redirect used just the "prev" panel, otherwise contains the previous index to be redirected to
    Public Header As String
    Public Footer As String '=vbNullstring u sually.
    Public ControlQty As Short
    Public Events As Byte
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, ArraySubType:=System.Runtime.InteropServices.UnmanagedType.BStr, SizeConst:=5)>
    Public ControlDefinition() As String

    ''' <summary>
    ''' The argument only makes this constructor callable, since VB structures cannot declare a
    ''' parameterless one. Default(Panel) leaves ControlDefinition as Nothing.
    ''' </summary>
    Public Sub New(dummyArg As Boolean)
        Call InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        ' An upper bound of 4 gives 5 elements, matching SizeConst.
        ReDim ControlDefinition(4)
    End Sub

    Public Function Clone() As Panel
        Clone = Me
        ' Replaces the shared array with a copy, so later edits to the clone do not change the
        ' original.
        Clone.ControlDefinition = DorteTia.VB6Library.VB6Support.CloneArray6(ControlDefinition, False)
    End Function

#Region "ICloneable"

    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Me.Clone
    End Function

#End Region

End Structure
