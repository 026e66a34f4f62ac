' Stand-in for DevExpress.Utils, DevExpress.LookAndFeel and DevExpress.Skins (DevExpress is not
' to be had): appearance and format objects are plain settable objects; FormatInfo formats values.
Namespace DevExpress.Utils
    Public Enum DefaultBoolean
        [True] = 0
        [False] = 1
        [Default] = 2
    End Enum
    Public Enum HorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum
    Public Enum VertAlignment
        [Default]
        Top
        Center
        Bottom
    End Enum
    Public Enum WordWrap
        [Default]
        Wrap
        NoWrap
    End Enum
    Public Enum FormatType
        None
        Numeric
        DateTime
        Custom
    End Enum
    Public Enum Locations
        [Default]
        Left
        Top
        Right
        Bottom
    End Enum
    Public Enum ToolTipAnchor
        [Default]
        [Object]
        Cursor
    End Enum
    Public Enum ToolTipIconType
        None
        Application
        [Error]
        Exclamation
        Information
        Question
        Warning
    End Enum

    Public Class FormatInfo
        Public Property FormatType As FormatType
        Public Property FormatString As String = ""
        ''' <summary>The value as text, through FormatString when one is set.</summary>
        Public Function GetDisplayText(value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            If FormatString <> "" AndAlso TypeOf value Is IFormattable Then
                If FormatString.Contains("{") Then Return String.Format(FormatString, value)
                Return DirectCast(value, IFormattable).ToString(FormatString, Nothing)
            End If
            Return value.ToString()
        End Function
    End Class

    Public Class TextOptions
        Public Property HAlignment As HorzAlignment
        Public Property VAlignment As VertAlignment
        Public Property WordWrap As WordWrap
        Public Property Trimming As Integer
    End Class

    Public Class AppearanceOptions
        Public Property UseBackColor As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseFont As Boolean
        Public Property UseTextOptions As Boolean
        Public Property UseBorderColor As Boolean
        Public Property UseImage As Boolean
    End Class

    Public Class AppearanceObject
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property ForeColor As Color
        Public Property BorderColor As Color
        Public Property Font As Font
        Public Property FontStyleDelta As FontStyle
        Public Property GradientMode As Drawing2D.LinearGradientMode
        Public Property Image As Image
        Public ReadOnly Property Options As New AppearanceOptions
        Public ReadOnly Property TextOptions As New TextOptions
        ''' <summary>Copies this appearance's set values onto a WinForms control.</summary>
        Public Sub ApplyTo(c As Control)
            If Not BackColor.IsEmpty Then c.BackColor = BackColor
            If Not ForeColor.IsEmpty Then c.ForeColor = ForeColor
            If Font IsNot Nothing Then c.Font = Font
        End Sub
    End Class

    Public Class SerializableAppearanceObject
        Inherits AppearanceObject
    End Class


    Public Class KeyShortcut
        Public ReadOnly Property Key As Keys
        Public Sub New(key As Keys)
            Me.Key = key
        End Sub
    End Class

    Public Class ToolTipItemText
        Public Property Text As String = ""
    End Class
    Public Class SuperToolTipSetupArgs
        Public ReadOnly Property Title As New ToolTipItemText
        Public ReadOnly Property Contents As New ToolTipItemText
        Public ReadOnly Property Footer As New ToolTipItemText
    End Class
    ''' <summary>A tooltip with a title and contents.</summary>
    Public Class SuperToolTip
        Public Property Title As String = ""
        Public Property Contents As String = ""
        Public Sub Setup(args As SuperToolTipSetupArgs)
            Title = args.Title.Text
            Contents = args.Contents.Text
        End Sub
        Public Overrides Function ToString() As String
            Return If(Title = "", Contents, Title & vbCrLf & Contents)
        End Function
    End Class

    Public Class ImageCollection
        Inherits Component
        Public ReadOnly Property Images As New List(Of Image)
    End Class
End Namespace

Namespace DevExpress.Utils.Behaviors
    Public MustInherit Class Behavior
        Friend MustOverride Sub AttachTo(control As Control)
    End Class

    ''' <summary>Attaches behaviors (such as drag and drop) to controls.</summary>
    Public Class BehaviorManager
        Inherits Component
        Implements ISupportInitialize
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub
        Public Sub Attach(Of T As {Behavior, New})(control As Control, Optional configure As Action(Of T) = Nothing)
            Dim b As New T()
            If configure IsNot Nothing Then configure(b)
            b.AttachTo(control)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace DevExpress.Utils.DragDrop
    Public Class DragDropEventArgs
        Inherits EventArgs
        Public Property Data As Object
        Public Property Source As Object
        Public Property Target As Object
        Public Property Action As DragDropEffects
        Public Property Handled As Boolean
        Public Property Location As Point
        Public Property AllowDrop As Boolean = True
        Public Function GetData(Of T As Class)() As T
            Return TryCast(Data, T)
        End Function
    End Class

    Public Class DragDropBehaviorProperties
        Public Property AllowDrop As Boolean = True
        Public Property InsertIndicatorVisible As Boolean = True
        Public Property PreviewVisible As Boolean = True
    End Class

    ''' <summary>Raises DragEnter/DragOver/DragDrop for what is dragged onto its control.</summary>
    Public Class DragDropBehavior
        Inherits Behaviors.Behavior
        Private Shared dragSource As Object
        Public ReadOnly Property Properties As New DragDropBehaviorProperties
        Public Event DragEnter As EventHandler(Of DragEnterEventArgs)
        Public Event DragOver As EventHandler(Of DragOverEventArgs)
        Public Event DragDrop As EventHandler(Of DragDropEventArgs)
        Friend Overrides Sub AttachTo(control As Control)
            control.AllowDrop = True
            AddHandler control.MouseDown, Sub(s, e) If e.Button = MouseButtons.Left AndAlso Properties.AllowDrop Then dragSource = control
            AddHandler control.DragEnter, Sub(s, e)
                                              Dim a As New DragEnterEventArgs With {.Source = dragSource, .Target = control, .Data = DataOf(e.Data)}
                                              RaiseEvent DragEnter(Me, a)
                                              e.Effect = If(a.AllowDrop, DragDropEffects.Move, DragDropEffects.None)
                                          End Sub
            AddHandler control.DragOver, Sub(s, e)
                                             Dim a As New DragOverEventArgs With {.Source = dragSource, .Target = control, .Data = DataOf(e.Data)}
                                             RaiseEvent DragOver(Me, a)
                                         End Sub
            AddHandler control.DragDrop, Sub(s, e) RaiseEvent DragDrop(Me, New DragDropEventArgs With {.Source = dragSource, .Target = control, .Data = DataOf(e.Data), .Action = e.Effect})
        End Sub
        Private Shared Function DataOf(d As IDataObject) As Object
            Dim f = d.GetFormats()
            Return If(f.Length = 0, Nothing, d.GetData(f(0)))
        End Function
    End Class
    Public Class DragOverEventArgs
        Inherits DragDropEventArgs
    End Class
    Public Class DragEnterEventArgs
        Inherits DragDropEventArgs
    End Class
End Namespace

Namespace DevExpress.Utils.Menu
    Public Class DXMenuItem
        Public Property Caption As String
        Public Property Tag As Object
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Event Click As EventHandler
        Public Sub New()
        End Sub
        Public Sub New(caption As String, Optional click As EventHandler = Nothing)
            Me.Caption = caption
            If click IsNot Nothing Then AddHandler Me.Click, click
        End Sub
        Public Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class
    Public Class DXMenuItemCollection
        Inherits List(Of DXMenuItem)
    End Class
    Public Class DXSubMenuItem
        Inherits DXMenuItem
        Public ReadOnly Property Items As New DXMenuItemCollection
    End Class
    Public Class DXPopupMenu
        Inherits DXSubMenuItem
    End Class
End Namespace

Namespace DevExpress.LookAndFeel
    Public Enum LookAndFeelStyle
        Flat
        UltraFlat
        Style3D
        Office2003
        Skin
    End Enum
    Public Class UserLookAndFeel
        Public Property Style As LookAndFeelStyle = LookAndFeelStyle.Skin
        Public Property UseDefaultLookAndFeel As Boolean = True
        Public Shared ReadOnly Property [Default] As New UserLookAndFeel
        Public Sub SetFlatStyle()
            Style = LookAndFeelStyle.Flat
            UseDefaultLookAndFeel = False
        End Sub
    End Class
End Namespace

Namespace DevExpress.Skins
End Namespace
