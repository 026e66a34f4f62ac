' Stand-in for DevExpress.XtraRichEdit, DevExpress.XtraCharts and DevExpress.XtraTab (DevExpress is
' not to be had): a rich text editor over RichTextBox with its two rulers, a chart control, and the
' namespace XtraTab, empty (the code only imports it).
Namespace DevExpress.XtraRichEdit
    ''' <summary>A RichTextBox with a horizontal and a vertical ruler (children 2 and 3).</summary>
    Public Class RichEditControl
        Inherits Control
        Private ReadOnly box As New RichTextBox With {.Dock = DockStyle.Fill}
        Public Sub New()
            Size = New Size(400, 300)
            Controls.Add(box)
            Controls.Add(New Panel With {.Dock = DockStyle.Bottom, .Height = 0})
            Controls.Add(New Ruler.HorizontalRulerControl With {.Dock = DockStyle.Top})
            Controls.Add(New Ruler.VerticalRulerControl With {.Dock = DockStyle.Left})
            AddHandler box.TextChanged, Sub(s, e) OnTextChanged(e)
        End Sub
        Public Overrides Property Text As String
            Get
                Return box.Text
            End Get
            Set(value As String)
                box.Text = value
            End Set
        End Property
        Public Property RtfText As String
            Get
                Return box.Rtf
            End Get
            Set(value As String)
                box.Rtf = value
            End Set
        End Property
        Public Property [ReadOnly] As Boolean
            Get
                Return box.ReadOnly
            End Get
            Set(value As Boolean)
                box.ReadOnly = value
            End Set
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraRichEdit.Ruler
    ''' <summary>Draws a tick every 10 pixels along its length.</summary>
    Public MustInherit Class RulerControlBase
        Inherits Control
        Protected MustOverride ReadOnly Property Horizontal As Boolean
        Public Sub New()
            If Horizontal Then Height = 16 Else Width = 16
            BackColor = SystemColors.Control
        End Sub
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim length = If(Horizontal, Width, Height)
            For p = 0 To length Step 10
                Dim tick = If(p Mod 50 = 0, 8, 4)
                If Horizontal Then e.Graphics.DrawLine(SystemPens.ControlDark, p, Height - tick, p, Height) Else e.Graphics.DrawLine(SystemPens.ControlDark, Width - tick, p, Width, p)
            Next
        End Sub
    End Class
    Public Class HorizontalRulerControl
        Inherits RulerControlBase
        Protected Overrides ReadOnly Property Horizontal As Boolean
            Get
                Return True
            End Get
        End Property
    End Class
    Public Class VerticalRulerControl
        Inherits RulerControlBase
        Protected Overrides ReadOnly Property Horizontal As Boolean
            Get
                Return False
            End Get
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraCharts
    Public Class ChartControl
        Inherits Control
    End Class
End Namespace

Namespace DevExpress.XtraTab
End Namespace
