' Stand-in for Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6 (Printer and the
' constants that 004 names). Output is drawn onto page images at 300 dpi; EndDoc sends them to
' the printer through a PrintDocument or, with PrintAction = PrintToFile, saves them as PNG
' images at PrintFileName (page 2 on gets "_2", "_3"... before the extension).

Namespace Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6

    Public Enum DrawStyleConstants
        vbSolid = 0
        vbDash = 1
        vbDot = 2
        vbDashDot = 3
        vbDashDotDot = 4
        vbInvisible = 5
        vbInsideSolid = 6
    End Enum

    Public Enum DrawModeConstants
        CopyPen = 13
    End Enum

    Public Class Printer
        Private Const Dpi As Single = 300
        Private ReadOnly m_Settings As New PrinterSettings()
        Private ReadOnly m_Pages As New List(Of Bitmap)
        Private ReadOnly m_Measure As Graphics
        Private m_Graphics As Graphics
        Private m_Page As Short = 1
        Private m_PageW, m_PageH As Single
        Private m_ScaleMode As Short = 1
        Private m_ScaleLeft, m_ScaleTop, m_ScaleWidth, m_ScaleHeight As Single
        Private m_Orientation As Short = 1
        Private m_Font As New Font("Arial", 10)

        Public Property PrintAction As PrintAction = PrintAction.PrintToPrinter
        Public Property PrintFileName As String
        Public Property CurrentX As Single
        Public Property CurrentY As Single
        Public Property ForeColor As Integer = 0
        Public Property FillColor As Integer = 0
        Public Property FillStyle As Short = 1
        Public Property DrawStyle As Short = 0
        Public Property DrawWidth As Short = 1
        Public Property FontTransparent As Boolean = True
        Public Property ColorMode As Short = 2
        Public Property Duplex As Short = 1
        Public Property PaperBin As Short
        Public Property PaperSize As Short
        Public Property PrintQuality As Short
        Public Property RightToLeft As Boolean

        ''' <summary>Binds to the system's default printer; its paper size, or Letter when no
        ''' printer is installed.</summary>
        Public Sub New()
            Dim bmp As New Bitmap(1, 1)
            bmp.SetResolution(Dpi, Dpi)
            m_Measure = Graphics.FromImage(bmp)
            If m_Settings.IsValid Then
                Dim ps = m_Settings.DefaultPageSettings.PaperSize
                SetPage(ps.Width * 14.4F, ps.Height * 14.4F)
            Else
                SetPage(8.5F * 1440, 11 * 1440)
            End If
        End Sub

        Public ReadOnly Property DeviceName As String
            Get
                Return m_Settings.PrinterName
            End Get
        End Property

#Region "Scale"
        Private Sub SetPage(w As Single, h As Single)
            m_PageW = w : m_PageH = h
            If m_ScaleMode <> 0 Then ScaleMode = m_ScaleMode
        End Sub

        ''' <summary>Twips in one unit of a VB6 scale mode (-1: the current one).</summary>
        Private Function TwipsPer(mode As Integer, horizontal As Boolean) As Single
            If mode = -1 Then mode = m_ScaleMode
            Select Case mode
                Case 0 : Return If(horizontal, m_PageW / m_ScaleWidth, m_PageH / m_ScaleHeight)
                Case 1 : Return 1
                Case 2 : Return 20
                Case 3 : Return 1440 / Dpi
                Case 4 : Return If(horizontal, 120, 240)
                Case 5 : Return 1440
                Case 6 : Return 1440 / 25.4F
                Case 7 : Return 1440 / 2.54F
                Case 8 : Return 1440 / 2540.0F
            End Select
            Throw New ArgumentException("Invalid scale mode " & mode)
        End Function

        Public Property ScaleMode As Short
            Get
                Return m_ScaleMode
            End Get
            Set(value As Short)
                Dim tx = TwipsPer(value, True), ty = TwipsPer(value, False)
                m_ScaleMode = value
                m_ScaleLeft = 0 : m_ScaleTop = 0
                m_ScaleWidth = m_PageW / tx : m_ScaleHeight = m_PageH / ty
            End Set
        End Property
        Public Property ScaleLeft As Single
            Get
                Return m_ScaleLeft
            End Get
            Set(value As Single)
                m_ScaleLeft = value : m_ScaleMode = 0
            End Set
        End Property
        Public Property ScaleTop As Single
            Get
                Return m_ScaleTop
            End Get
            Set(value As Single)
                m_ScaleTop = value : m_ScaleMode = 0
            End Set
        End Property
        Public Property ScaleWidth As Single
            Get
                Return m_ScaleWidth
            End Get
            Set(value As Single)
                m_ScaleWidth = value : m_ScaleMode = 0
            End Set
        End Property
        Public Property ScaleHeight As Single
            Get
                Return m_ScaleHeight
            End Get
            Set(value As Single)
                m_ScaleHeight = value : m_ScaleMode = 0
            End Set
        End Property

        Public Sub Scale()
            ScaleMode = 1
        End Sub

        Public Sub Scale(x1 As Single, y1 As Single, x2 As Single, y2 As Single)
            m_ScaleLeft = x1 : m_ScaleTop = y1 : m_ScaleWidth = x2 - x1 : m_ScaleHeight = y2 - y1
            m_ScaleMode = 0
        End Sub

        Public Function ScaleX(width As Single, Optional fromScale As Short = 8, Optional toScale As Short = -1) As Single
            Return width * TwipsPer(fromScale, True) / TwipsPer(toScale, True)
        End Function

        Public Function ScaleY(height As Single, Optional fromScale As Short = 8, Optional toScale As Short = -1) As Single
            Return height * TwipsPer(fromScale, False) / TwipsPer(toScale, False)
        End Function

        Public ReadOnly Property TwipsPerPixelX As Single
            Get
                Return 1440 / Dpi
            End Get
        End Property
        Public ReadOnly Property TwipsPerPixelY As Single
            Get
                Return 1440 / Dpi
            End Get
        End Property

        ''' <summary>Page width in twips.</summary>
        Public Property Width As Integer
            Get
                Return CInt(m_PageW)
            End Get
            Set(value As Integer)
                SetPage(value, m_PageH)
            End Set
        End Property
        Public Property Height As Integer
            Get
                Return CInt(m_PageH)
            End Get
            Set(value As Integer)
                SetPage(m_PageW, value)
            End Set
        End Property

        ''' <summary>1 portrait, 2 landscape: turning the page swaps its width and height.</summary>
        Public Property Orientation As Short
            Get
                Return m_Orientation
            End Get
            Set(value As Short)
                If value <> 1 AndAlso value <> 2 Then Throw New ArgumentException("Invalid orientation " & value)
                If value <> m_Orientation Then SetPage(m_PageH, m_PageW)
                m_Orientation = value
            End Set
        End Property

        Public Property Copies As Short
            Get
                Return m_Settings.Copies
            End Get
            Set(value As Short)
                m_Settings.Copies = value
            End Set
        End Property

        ' scale units to page pixels
        Private Function PX(x As Single) As Single
            Return (x - m_ScaleLeft) * TwipsPer(-1, True) * Dpi / 1440
        End Function
        Private Function PY(y As Single) As Single
            Return (y - m_ScaleTop) * TwipsPer(-1, False) * Dpi / 1440
        End Function
#End Region

#Region "Drawing"
        Public ReadOnly Property Page As Short
            Get
                Return m_Page
            End Get
        End Property

        ''' <summary>The current page, made when first drawn on.</summary>
        Private Function G() As Graphics
            If m_Graphics Is Nothing Then
                Dim bmp As New Bitmap(CInt(m_PageW * Dpi / 1440), CInt(m_PageH * Dpi / 1440))
                bmp.SetResolution(Dpi, Dpi)
                m_Pages.Add(bmp)
                m_Graphics = Graphics.FromImage(bmp)
                m_Graphics.Clear(Color.White)
                m_Graphics.PageUnit = GraphicsUnit.Pixel
            End If
            Return m_Graphics
        End Function

        ''' <summary>The font in page pixels (the page images are 300 dpi).</summary>
        Private Function PageFont() As Font
            Return New Font(m_Font.FontFamily, m_Font.SizeInPoints * Dpi / 72, m_Font.Style, GraphicsUnit.Pixel)
        End Function

        Private Function ColorOf(color As Integer) As Color
            Return ColorTranslator.FromOle(If(color = -1, ForeColor, color))
        End Function

        Private Function PenFor(color As Integer) As Pen
            Dim styles = {DashStyle.Solid, DashStyle.Dash, DashStyle.Dot, DashStyle.DashDot, DashStyle.DashDotDot}
            Return New Pen(ColorOf(color), DrawWidth) With {.DashStyle = If(DrawStyle >= 0 AndAlso DrawStyle < 5, styles(DrawStyle), DashStyle.Solid)}
        End Function

        Public Sub Line(relativeStart As Boolean, x1 As Single, y1 As Single, relativeEnd As Boolean, x2 As Single, y2 As Single, Optional color As Integer = -1, Optional fill As Boolean = False, Optional box As Boolean = False)
            If relativeStart Then x1 += CurrentX : y1 += CurrentY
            If relativeEnd Then x2 += x1 : y2 += y1
            Dim left = Math.Min(PX(x1), PX(x2)), top = Math.Min(PY(y1), PY(y2))
            Dim w = Math.Abs(PX(x2) - PX(x1)), h = Math.Abs(PY(y2) - PY(y1))
            If box AndAlso fill Then
                Using b As New SolidBrush(ColorOf(color)) : G().FillRectangle(b, left, top, Math.Max(w, 1), Math.Max(h, 1)) : End Using
            ElseIf box Then
                Using p = PenFor(color) : G().DrawRectangle(p, left, top, w, h) : End Using
            Else
                Using p = PenFor(color) : G().DrawLine(p, PX(x1), PY(y1), PX(x2), PY(y2)) : End Using
            End If
            CurrentX = x2 : CurrentY = y2
        End Sub

        ''' <summary>Angles in radians, counterclockwise; NaN for a whole circle. Aspect is the
        ''' ratio of the vertical to the horizontal radius.</summary>
        Public Sub Circle(relative As Boolean, x As Single, y As Single, radius As Single, Optional color As Integer = -1, Optional startAngle As Single = Single.NaN, Optional endAngle As Single = Single.NaN, Optional aspect As Single = 1)
            If relative Then x += CurrentX : y += CurrentY
            Dim rx = Math.Abs(radius * TwipsPer(-1, True) * Dpi / 1440), ry = rx
            If aspect < 1 Then ry = rx * aspect Else rx = rx / aspect
            Dim r As New RectangleF(PX(x) - rx, PY(y) - ry, 2 * rx, 2 * ry)
            Using p = PenFor(color)
                If Single.IsNaN(startAngle) Then
                    If FillStyle = 0 Then
                        Using b As New SolidBrush(ColorTranslator.FromOle(FillColor)) : G().FillEllipse(b, r) : End Using
                    ElseIf FillStyle > 1 AndAlso FillStyle < 8 Then
                        Dim hatches = {HatchStyle.Horizontal, HatchStyle.Vertical, HatchStyle.ForwardDiagonal, HatchStyle.BackwardDiagonal, HatchStyle.Cross, HatchStyle.DiagonalCross}
                        Using b As New HatchBrush(hatches(FillStyle - 2), ColorTranslator.FromOle(FillColor), Drawing.Color.Transparent) : G().FillEllipse(b, r) : End Using
                    End If
                    G().DrawEllipse(p, r)
                Else
                    Dim a0 = Math.Abs(startAngle), a1 = Math.Abs(endAngle)
                    Dim sweep = (a1 - a0) * 180 / Math.PI
                    If sweep <= 0 Then sweep += 360
                    G().DrawArc(p, r, CSng(-a1 * 180 / Math.PI), CSng(sweep))
                End If
            End Using
            CurrentX = x : CurrentY = y
        End Sub

        Public Sub PSet(relative As Boolean, x As Single, y As Single, Optional color As Integer = -1)
            If relative Then x += CurrentX : y += CurrentY
            Using b As New SolidBrush(ColorOf(color)) : G().FillRectangle(b, PX(x), PY(y), DrawWidth, DrawWidth) : End Using
            CurrentX = x : CurrentY = y
        End Sub

        ''' <summary>Ends the line: CurrentX back to the left, CurrentY one line down.</summary>
        Public Sub Print()
            CurrentX = m_ScaleLeft
            CurrentY += TextHeight("A")
        End Sub

        ''' <summary>Writes the values one after another at CurrentX, CurrentY.</summary>
        Public Sub Write(ParamArray args() As Object)
            For Each arg In args
                Dim text = CStr(arg)
                Dim w = TextWidth(text)
                If Not FontTransparent Then G().FillRectangle(Brushes.White, PX(CurrentX), PY(CurrentY), PX(CurrentX + w) - PX(CurrentX), PY(CurrentY + TextHeight(text)) - PY(CurrentY))
                Using b As New SolidBrush(ColorOf(-1)), f = PageFont() : G().DrawString(text, f, b, PX(CurrentX), PY(CurrentY), StringFormat.GenericTypographic) : End Using
                CurrentX += w
            Next
        End Sub

        Public Function TextWidth(str As String) As Single
            Dim widest As Single
            Using f = PageFont()
                For Each ln In str.Split({vbCrLf, vbLf}, StringSplitOptions.None)
                    widest = Math.Max(widest, m_Measure.MeasureString(ln, f, PointF.Empty, StringFormat.GenericTypographic).Width)
                Next
            End Using
            Return widest * 1440 / Dpi / TwipsPer(-1, True)
        End Function

        Public Function TextHeight(str As String) As Single
            Dim lines = str.Split({vbCrLf, vbLf}, StringSplitOptions.None).Length
            Return lines * m_Font.GetHeight(Dpi) * 1440 / Dpi / TwipsPer(-1, False)
        End Function

        ''' <summary>Draws picture (or the part x2, y2, width2, height2 of it) at x1, y1, sized to
        ''' width1 x height1; a NaN size is the picture's own.</summary>
        Public Sub PaintPicture(picture As Image, x1 As Single, y1 As Single, Optional width1 As Single = Single.NaN, Optional height1 As Single = Single.NaN, Optional x2 As Single = 0, Optional y2 As Single = 0, Optional width2 As Single = Single.NaN, Optional height2 As Single = Single.NaN)
            ' image pixels in one scale unit (an image without a resolution counts as 96 dpi)
            Dim kx = TwipsPer(-1, True) * If(picture.HorizontalResolution > 0, picture.HorizontalResolution, 96) / 1440
            Dim ky = TwipsPer(-1, False) * If(picture.VerticalResolution > 0, picture.VerticalResolution, 96) / 1440
            If Single.IsNaN(width1) Then width1 = picture.Width / kx
            If Single.IsNaN(height1) Then height1 = picture.Height / ky
            If Single.IsNaN(width2) Then width2 = picture.Width / kx - x2
            If Single.IsNaN(height2) Then height2 = picture.Height / ky - y2
            Dim dest = RectangleF.FromLTRB(PX(x1), PY(y1), PX(x1 + width1), PY(y1 + height1))
            G().DrawImage(picture, dest, New RectangleF(x2 * kx, y2 * ky, width2 * kx, height2 * ky), GraphicsUnit.Pixel)
        End Sub

        Public Sub NewPage()
            G()
            m_Graphics.Dispose() : m_Graphics = Nothing
            m_Page += 1S
            CurrentX = 0 : CurrentY = 0
        End Sub

        ''' <summary>Sends the pages drawn so far to the printer (or the file) and starts a new
        ''' document. Right after NewPage no blank page is added (as VB6's EndDoc); a document with
        ''' nothing drawn is one blank page.</summary>
        Public Sub EndDoc()
            If m_Pages.Count = 0 Then G()
            Try
                If PrintAction = PrintAction.PrintToFile Then
                    For i = 0 To m_Pages.Count - 1
                        Dim name = If(i = 0, PrintFileName, IO.Path.ChangeExtension(PrintFileName, Nothing) & "_" & (i + 1) & IO.Path.GetExtension(PrintFileName))
                        m_Pages(i).Save(name, ImageFormat.Png)
                    Next
                Else
                    Using doc As New PrintDocument()
                        doc.PrinterSettings = m_Settings
                        doc.PrinterSettings.Duplex = {System.Drawing.Printing.Duplex.Simplex, System.Drawing.Printing.Duplex.Horizontal, System.Drawing.Printing.Duplex.Vertical}(Math.Max(0, Math.Min(2, Duplex - 1)))
                        doc.DefaultPageSettings.Color = (ColorMode = 2)
                        doc.PrintController = New StandardPrintController()
                        Dim index = 0
                        AddHandler doc.PrintPage, Sub(s, e)
                                                      ' A landscape page is turned onto the portrait sheet, as a printer turns it
                                                      ' (Mono's PrintDocument lays a landscape page out in portrait bounds, and
                                                      ' prints the pages after the first on portrait paper).
                                                      If m_Orientation = 2 Then m_Pages(index).RotateFlip(RotateFlipType.Rotate270FlipNone)
                                                      e.Graphics.DrawImage(m_Pages(index), e.PageBounds)
                                                      index += 1
                                                      e.HasMorePages = index < m_Pages.Count
                                                  End Sub
                        doc.Print()
                    End Using
                End If
            Finally
                KillDoc()
            End Try
        End Sub

        ''' <summary>Drops the pages drawn so far.</summary>
        Public Sub KillDoc()
            If m_Graphics IsNot Nothing Then m_Graphics.Dispose() : m_Graphics = Nothing
            For Each p In m_Pages : p.Dispose() : Next
            m_Pages.Clear()
            m_Page = 1
            CurrentX = 0 : CurrentY = 0
        End Sub
#End Region

#Region "Fonts"
        Public Property Font As Font
            Get
                Return m_Font
            End Get
            Set(value As Font)
                m_Font = value
            End Set
        End Property
        Public Property FontName As String
            Get
                Return m_Font.Name
            End Get
            Set(value As String)
                m_Font = New Font(value, m_Font.Size, m_Font.Style)
            End Set
        End Property
        Public Property FontSize As Single
            Get
                Return m_Font.Size
            End Get
            Set(value As Single)
                m_Font = New Font(m_Font.FontFamily, value, m_Font.Style)
            End Set
        End Property
        Private Sub SetStyle(style As FontStyle, value As Boolean)
            m_Font = New Font(m_Font, If(value, m_Font.Style Or style, m_Font.Style And Not style))
        End Sub
        Public Property FontBold As Boolean
            Get
                Return m_Font.Bold
            End Get
            Set(value As Boolean)
                SetStyle(FontStyle.Bold, value)
            End Set
        End Property
        Public Property FontItalic As Boolean
            Get
                Return m_Font.Italic
            End Get
            Set(value As Boolean)
                SetStyle(FontStyle.Italic, value)
            End Set
        End Property
        Public Property FontUnderline As Boolean
            Get
                Return m_Font.Underline
            End Get
            Set(value As Boolean)
                SetStyle(FontStyle.Underline, value)
            End Set
        End Property
        Public Property FontStrikethru As Boolean
            Get
                Return m_Font.Strikeout
            End Get
            Set(value As Boolean)
                SetStyle(FontStyle.Strikeout, value)
            End Set
        End Property
        Public ReadOnly Property FontCount As Short
            Get
                Return CShort(New InstalledFontCollection().Families.Length)
            End Get
        End Property
        Public ReadOnly Property Fonts(index As Integer) As String
            Get
                Return New InstalledFontCollection().Families(index).Name
            End Get
        End Property
#End Region
    End Class

End Namespace
