Imports Microsoft.VisualBasic.PowerPacks
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.VBRUN
Imports Microsoft.VisualBasic.PowerPacks.Printing

''' <summary>
''' Class that maps the Printer class of the VB6 PowerPack
''' </summary>
<VB6ObjectAttribute("VB.Printer", DependsOnAssemblies:="Microsoft.VisualBasic.PowerPacks.Vs.dll",
 Priority:=10)> _
Public Class VB6PrinterPP

    ''' <summary>
    ''' Sentinel meaning the argument was omitted, used by the optional Single parameters of
    ''' Circle and Scale. A caller who passes exactly -32768 is treated as if the argument had
    ''' been left out.
    ''' </summary>
    Private Const MISSINGVAL As Short = -32768

    ''' <summary>
    ''' Binds to the current system default right away and records its name.
    ''' </summary>
    Public Sub New()
        m_Printer = New Compatibility.VB6.Printer()
        m_DeviceName = m_Printer.DeviceName
    End Sub

    ''' <summary>
    ''' Stores only the name. The printer object is created on first use through PrinterObject.
    ''' </summary>
    Friend Sub New(ByVal printerName As String)
        m_DeviceName = printerName
    End Sub

    ''' <summary>
    ''' Changes the name and drops any existing printer object, so the next access to
    ''' PrinterObject builds it for the new name.
    ''' </summary>
    Friend Sub SetPrinterByName(ByVal printerName As String)
        m_DeviceName = printerName
        m_Printer = Nothing
    End Sub

    ''' <summary>
    ''' Creates the printer lazily, because printers from the Printers collection start with
    ''' only a name. The Printer constructor binds to the system default printer. For a named
    ''' printer that isn't the default, the getter switches the system default, builds the
    ''' printer, and restores the previous default. With TrackDefault on, the stored name is
    ''' ignored and the object is rebuilt whenever its device no longer matches the system
    ''' default.
    ''' </summary>
    Public Property PrinterObject As Compatibility.VB6.Printer
        Get
            If m_Printer Is Nothing Then
                ' Captured before any switch so the original default can be restored
                ' afterwards.
                Dim defPrinterName As String = VB6Utils.GetDefaultPrinterName()
                ' Evaluated on every access, so a change to TrackDefault or to the system
                ' default takes effect on the next member call, not when it is made.
                If TrackDefault OrElse VB6Utils.IsDefaultPrinterName(m_DeviceName) Then
                    m_Printer = New Compatibility.VB6.Printer()
                Else
                    ' Set default printer
                    VB6Utils.SetDefaultPrinter(m_DeviceName)
                    ' Built while the requested printer is the system default, which is how it
                    ' binds to m_DeviceName.
                    m_Printer = New Compatibility.VB6.Printer()
                    ' Restore default printer
                    VB6Utils.SetDefaultPrinter(defPrinterName)
                End If
            ElseIf TrackDefault AndAlso Not VB6Utils.IsDefaultPrinterName(m_Printer.DeviceName) Then
                ' Reset default printer
                m_Printer = New Compatibility.VB6.Printer()
            End If
            Return m_Printer
        End Get
        Set(ByVal value As Compatibility.VB6.Printer)
            ' An assigned printer is used as it is. The only exception is when TrackDefault is
            ' on and its device isn't the system default: the next read then replaces it.
            m_Printer = value
        End Set
    End Property
    Dim m_Printer As Compatibility.VB6.Printer

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    ''' <param name="options">A numeric expression that determines whether the coordinates are absolute or relative, and whether the shape is filled.</param>
    ''' <param name="x">A Single that represents the horizontal center, in the current ScaleX units, of the ellipse or circle.</param>
    ''' <param name="y">A Single that represents the vertical center, in the current ScaleY units, of the ellipse or circle.</param>
    ''' <param name="radius">A Single value that represents the radius, in the current ScaleX units of the ellipse or circle.</param>
    ''' <param name="color">A Long value that represents the RGB color value. The default is the current ForeColor.</param>
    ''' <param name="arcStart">A Single value that represents the counterclockwise start, in radians, of the ellipse or circular arc.</param>
    ''' <param name="arcEnd">A Single value that represents the counterclockwise end, in radians, of the ellipse or circular arc. The range is - (2 × pi) to (2 × pi).</param>
    ''' <param name="aspect">A Single value that represents the aspect ratio of the ellipse or circle.</param>
    <VB6AnnotationAttribute(GraphicMethod:=True)> _
    Public Sub Circle(ByVal options As GraphicsOptions, ByVal x As Single, ByVal y As Single, ByVal radius As Single, Optional ByVal color As Integer = -1, Optional ByVal arcStart As Single = MISSINGVAL, Optional ByVal arcEnd As Single = MISSINGVAL, Optional ByVal aspect As Single = 1.0F)
        ' Only the vbRelative1 bit is read; every other bit of options is ignored here.
        Dim rel As Boolean = (options And GraphicsOptions.vbRelative1) <> 0
        ' If both arc angles are omitted they are passed on as NaN, and if both are given they
        ' are passed as is. Omitting only one throws.
        If arcStart = MISSINGVAL AndAlso arcEnd = MISSINGVAL Then
            ' 4 arguments
            PrinterObject.Circle(rel, x, y, radius, color, Single.NaN, Single.NaN, aspect)
        ElseIf arcStart <> MISSINGVAL AndAlso arcEnd <> MISSINGVAL Then
            ' Full
            PrinterObject.Circle(rel, x, y, radius, color, arcStart, arcEnd, aspect)
        Else
            Throw New System.ArgumentException("Can't omit only the arc start or arc end parameter")
        End If
    End Sub

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    ''' <param name="options">A numeric expression that determines whether the coordinates are absolute or relative, whether the line is stippled, and whether the line is drawn as a box, or the box is filled with the color of the line.</param>
    ''' <param name="x2">The horizontal and vertical coordinates of the end of the line or rectangle.</param>
    ''' <param name="y2">The horizontal and vertical coordinates of the end of the line or rectangle.</param>
    ''' <param name="color">A Long value that represents the RGB color value. The default is the current ForeColor.</param>
    <VB6AnnotationAttribute(GraphicMethod:=True)> _
    Public Sub Line(ByVal options As GraphicsOptions, ByVal x2 As Single, ByVal y2 As Single, Optional ByVal color As Integer = -1)
        ' The short form starts at CurrentX, CurrentY, so a relative flag on its single point
        ' is moved to vbRelative2 and applies to the end point. Example: vbRelative1 with x2 =
        ' 50, y2 = 0 calls the full overload with vbRelative2, start (CurrentX, CurrentY) and
        ' end (50, 0).
        If (options And GraphicsOptions.vbRelative1) <> 0 Then
            options = (options And (Not GraphicsOptions.vbRelative1)) Or GraphicsOptions.vbRelative2
        End If
        Line(options, CurrentX, CurrentY, x2, y2, color)
    End Sub

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    ''' <param name="options">A numeric expression that determines whether the coordinates are absolute or relative, whether the line is stippled, and whether the line is drawn as a box, or the box is filled with the color of the line.</param>
    ''' <param name="x1">The horizontal and vertical coordinates of the start of the line or rectangle.</param>
    ''' <param name="y1">The horizontal and vertical coordinates of the start of the line or rectangle.</param>
    ''' <param name="x2">The horizontal and vertical coordinates of the end of the line or rectangle.</param>
    ''' <param name="y2">The horizontal and vertical coordinates of the end of the line or rectangle.</param>
    ''' <param name="color">A Long value that represents the RGB color value. The default is the current ForeColor.</param>
    <VB6AnnotationAttribute(GraphicMethod:=True)> _
    Public Sub Line(ByVal options As GraphicsOptions, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, Optional ByVal color As Integer = -1)
        Dim rel1 As Boolean = (options And GraphicsOptions.vbRelative1) <> 0
        Dim rel2 As Boolean = (options And GraphicsOptions.vbRelative2) <> 0
        ' vbFilled (VB6's BF) alone also draws a box, as VB6Form.Line reads it.
        Dim box As Boolean = (options And (GraphicsOptions.vbBorder Or GraphicsOptions.vbFilled)) <> 0
        ' vbBorder alone draws an outlined box; vbFilled fills it.
        Dim fill As Boolean = ((options And GraphicsOptions.vbFilled) <> 0)
        PrinterObject.Line(rel1, x1, y1, rel2, x2, y2, color, fill, box)
    End Sub

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    ''' <param name="options">A DrawModeConstants value that determines whether the coordinates are absolute or relative.</param>
    ''' <param name="x">The horizontal and vertical coordinates for the point to set.</param>
    ''' <param name="y">The horizontal and vertical coordinates for the point to set.</param>
    ''' <param name="color">The RGB color of the point. When using the RGB function, values from 0 to 255 must be used.</param>
    <VB6AnnotationAttribute(GraphicMethod:=True)> _
    Public Sub PSet(ByVal options As GraphicsOptions, ByVal x As Single, ByVal y As Single, Optional ByVal color As Integer = -1)
        ' Only the vbRelative1 bit of options is read.
        Dim rel As Boolean = (options And GraphicsOptions.vbRelative1) <> 0
        PrinterObject.PSet(rel, x, y, color)
    End Sub

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    ''' <param name="arguments">Optional. Any number of arguments to print.</param>
    <VB6AnnotationAttribute(GraphicMethod:=True)> _
     Public Sub PrintLine(ByVal ParamArray arguments() As Object)
        ' The final Print with no arguments ends the line, so output after PrintLine starts on
        ' a new line.
        PrintCore(arguments)
        PrinterObject.Print()
    End Sub

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    ''' <param name="arguments">Optional. Any number of arguments to print.</param>
    <VB6AnnotationAttribute(GraphicMethod:=True)> _
     Public Sub Print(ByVal ParamArray arguments() As Object)
        ' No line end is written, so the next Print continues on the same line.
        PrintCore(arguments)
    End Sub

    ''' <summary>
    ''' A null or empty argument list prints nothing. An argument equal to vbNewLine ends the
    ''' line instead of being written. Nothing arguments are skipped, and every other value,
    ''' string or not, is written in order. Example: ("A", vbNewLine, Nothing, 5) writes A, ends
    ''' the line, then writes 5.
    ''' </summary>
    Private Sub PrintCore(ByVal ParamArray arguments() As Object)
        If arguments Is Nothing OrElse arguments.Length = 0 Then
            Exit Sub
        End If
        For Each arg As Object In arguments
            If vbNewLine.Equals(arg) Then
                PrinterObject.Print()
            ElseIf arg IsNot Nothing Then
                PrinterObject.Write(arg)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    ''' <param name="picture">The picture to be displayed.</param>
    ''' <param name="x1">The horizontal coordinate to set the left side of the output.</param>
    ''' <param name="y1">The vertical coordinate to set the top of the output.</param>
    ''' <param name="width1">A Single value that represents the width of the output in ScaleX units (used to size the picture).</param>
    ''' <param name="height1">A Single value that represents the height of the output in ScaleX units (used to size the picture).</param>
    ''' <param name="x2">The portion of the picture to be output.</param>
    ''' <param name="y2">The portion of the picture to be output.</param>
    ''' <param name="width2">The portion of the picture to be output.</param>
    ''' <param name="height2">The portion of the picture to be output.</param>
    ''' <param name="opcode">A Long value that affects the bits between the source and destination when painting the picture.</param>
    Public Sub PaintPicture(ByVal picture As System.Drawing.Image, ByVal x1 As Single, ByVal y1 As Single, Optional ByVal width1 As Single = Single.NaN, Optional ByVal height1 As Single = Single.NaN, Optional ByVal x2 As Single = 0, Optional ByVal y2 As Single = 0, Optional ByVal width2 As Single = Single.NaN, Optional ByVal height2 As Single = Single.NaN, Optional ByVal opcode As Integer = &HCC0020)
        ' opcode is never passed to PrinterObject. Any value other than the default is
        ' reported as unsupported.
        If opcode <> &HCC0020 Then
            VB6Errors.UnsupportedMember(Me, "Only the vbScrCopy raster mode is supported for the PaintPicture method")
        End If
        PrinterObject.PaintPicture(picture, x1, y1, width1, height1, x2, y2, width2, height2)
    End Sub

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    Public Sub EndDoc()
        PrinterObject.EndDoc()
    End Sub

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    Public Sub KillDoc()
        PrinterObject.KillDoc()
    End Sub

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    Public Sub NewPage()
        PrinterObject.NewPage()
    End Sub

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    ''' <param name="x1">The width of the area in twips, or the coordinate of the upper-left corner.</param>
    ''' <param name="y1">The height of the area in twips, or the coordinate of the upper-left corner.</param>
    ''' <param name="x2">The width of the area in twips, or the coordinate of the lower-right corner.</param>
    ''' <param name="y2">The height of the area in twips, or the coordinate of the lower-right corner.</param>
    <VB6AnnotationAttribute(GraphicMethod:=True)> _
    Public Sub Scale(Optional ByVal x1 As Single = MISSINGVAL, Optional ByVal y1 As Single = MISSINGVAL, _
                     Optional ByVal x2 As Single = MISSINGVAL, Optional ByVal y2 As Single = MISSINGVAL)
        ' If all four coordinates are omitted, Scale is called with no arguments; if all four
        ' are given, they are passed through. Any mix throws ArgumentException.
        If x1 = MISSINGVAL AndAlso y1 = MISSINGVAL AndAlso x2 = MISSINGVAL AndAlso y2 = MISSINGVAL Then
            PrinterObject.Scale()
        ElseIf x1 <> MISSINGVAL AndAlso y1 <> MISSINGVAL AndAlso x2 <> MISSINGVAL AndAlso y2 <> MISSINGVAL Then
            PrinterObject.Scale(x1, y1, x2, y2)
        Else
            Throw New System.ArgumentException("Must specify all four parameters, on none")
        End If
    End Sub

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property ScaleHeight() As Single
        Get
            Return PrinterObject.ScaleHeight
        End Get
        Set(ByVal value As Single)
            PrinterObject.ScaleHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property ScaleLeft() As Single
        Get
            Return PrinterObject.ScaleLeft
        End Get
        Set(ByVal value As Single)
            PrinterObject.ScaleLeft = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property ScaleMode() As Short
        Get
            Return PrinterObject.ScaleMode
        End Get
        Set(ByVal value As Short)
            PrinterObject.ScaleMode = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property ScaleTop() As Single
        Get
            Return PrinterObject.ScaleTop
        End Get
        Set(ByVal value As Single)
            PrinterObject.ScaleTop = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property ScaleWidth() As Single
        Get
            Return PrinterObject.ScaleWidth
        End Get
        Set(ByVal value As Single)
            PrinterObject.ScaleWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    Function ScaleX(ByVal w As Single, Optional ByVal fromScale As Short = 8, Optional ByVal toScale As Short = -1) As Single
        Return PrinterObject.ScaleX(w, fromScale, toScale)
    End Function

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    Function ScaleY(ByVal h As Single, Optional ByVal fromScale As Short = 8, Optional ByVal toScale As Short = -1) As Single
        Return PrinterObject.ScaleY(h, fromScale, toScale)
    End Function

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    Function TextHeight(ByVal str As String) As Single
        Return PrinterObject.TextHeight(str)
    End Function

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    Function TextWidth(ByVal str As String) As Single
        Return PrinterObject.TextWidth(str)
    End Function

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property DrawStyle() As Short
        Get
            Return PrinterObject.DrawStyle
        End Get
        Set(ByVal value As Short)
            ' These two values are reported as unsupported and not forwarded, so DrawStyle
            ' keeps its previous value.
            If value = Compatibility.VB6.DrawStyleConstants.vbInvisible OrElse value = Compatibility.VB6.DrawStyleConstants.vbInsideSolid Then
                VB6Errors.UnsupportedMember(Me, "The DrawStyle property doesn't support the values 5-vbInvisible and 5-vbInsideSolid")
            Else
                PrinterObject.DrawStyle = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property CurrentX() As Single
        Get
            Return PrinterObject.CurrentX
        End Get
        Set(ByVal value As Single)
            PrinterObject.CurrentX = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property CurrentY() As Single
        Get
            Return PrinterObject.CurrentY
        End Get
        Set(ByVal value As Single)
            PrinterObject.CurrentY = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property DrawWidth() As Short
        Get
            Return PrinterObject.DrawWidth
        End Get
        Set(ByVal value As Short)
            PrinterObject.DrawWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property FillColor() As System.Drawing.Color
        Get
            ' PrinterObject holds colors as OLE color integers. Both directions convert
            ' through VB6Utils so callers work with System.Drawing.Color; ForeColor does the
            ' same.
            Return VB6Utils.FromOleColor(PrinterObject.FillColor)
        End Get
        Set(ByVal value As System.Drawing.Color)
            PrinterObject.FillColor = VB6Utils.ToOleColor(value)
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property FillStyle() As Short
        Get
            Return PrinterObject.FillStyle
        End Get
        Set(ByVal value As Short)
            PrinterObject.FillStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property Font() As System.Drawing.Font
        Get
            Return PrinterObject.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            PrinterObject.Font = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property FontBold() As Boolean
        Get
            Return PrinterObject.FontBold
        End Get
        Set(ByVal value As Boolean)
            PrinterObject.FontBold = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    ReadOnly Property FontCount() As Short
        Get
            Return PrinterObject.FontCount
        End Get
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property FontItalic() As Boolean
        Get
            Return PrinterObject.FontItalic
        End Get
        Set(ByVal value As Boolean)
            PrinterObject.FontItalic = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property FontName() As String
        Get
            Return PrinterObject.FontName
        End Get
        Set(ByVal value As String)
            PrinterObject.FontName = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property FontSize() As Single
        Get
            Return PrinterObject.FontSize
        End Get
        Set(ByVal value As Single)
            PrinterObject.FontSize = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property FontStrikethru() As Boolean
        Get
            Return PrinterObject.FontStrikethru
        End Get
        Set(ByVal value As Boolean)
            PrinterObject.FontStrikethru = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property FontTransparent() As Boolean
        Get
            Return PrinterObject.FontTransparent
        End Get
        Set(ByVal value As Boolean)
            PrinterObject.FontTransparent = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property FontUnderline() As Boolean
        Get
            Return PrinterObject.FontUnderline
        End Get
        Set(ByVal value As Boolean)
            PrinterObject.FontUnderline = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property ForeColor() As System.Drawing.Color
        Get
            Return VB6Utils.FromOleColor(PrinterObject.ForeColor)
        End Get
        Set(ByVal value As System.Drawing.Color)
            PrinterObject.ForeColor = VB6Utils.ToOleColor(value)
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    ReadOnly Property DeviceName() As String
        Get
            ' The fallback reads the device from PrinterObject, which creates the printer if
            ' it doesn't exist yet.
            If m_DeviceName Is Nothing Then
                Return PrinterObject.DeviceName
            Else : Return m_DeviceName
            End If
        End Get
    End Property
    Friend m_DeviceName As String = Nothing

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property TrackDefault() As Boolean
        Get
            Return m_TrackDefault
        End Get
        Set(ByVal value As Boolean)
            ' Only stores the flag. Any rebuild of the printer happens on the next access to
            ' PrinterObject.
            m_TrackDefault = value
        End Set
    End Property
    Dim m_TrackDefault As Boolean = False

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property ColorMode() As Short
        Get
            Return PrinterObject.ColorMode
        End Get
        Set(ByVal value As Short)
            PrinterObject.ColorMode = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property Copies() As Short
        Get
            Return PrinterObject.Copies
        End Get
        Set(ByVal value As Short)
            PrinterObject.Copies = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property Duplex() As Short
        Get
            Return PrinterObject.Duplex
        End Get
        Set(ByVal value As Short)
            PrinterObject.Duplex = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Default ReadOnly Property Fonts(ByVal index As Integer) As String
        Get
            ' index is passed through unchanged, so its base and valid range are those of
            ' PrinterObject.Fonts.
            Return PrinterObject.Fonts(index)
        End Get
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property Height() As Integer
        Get
            Return PrinterObject.Height
        End Get
        Set(ByVal value As Integer)
            PrinterObject.Height = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property Orientation() As Short
        Get
            Return PrinterObject.Orientation
        End Get
        Set(ByVal value As Short)
            PrinterObject.Orientation = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    ReadOnly Property Page() As Short
        Get
            Return PrinterObject.Page
        End Get
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property PaperBin() As Short
        Get
            Return PrinterObject.PaperBin
        End Get
        Set(ByVal value As Short)
            PrinterObject.PaperBin = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property PaperSize() As Short
        Get
            Return PrinterObject.PaperSize
        End Get
        Set(ByVal value As Short)
            PrinterObject.PaperSize = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property PrintQuality() As Short
        Get
            Return PrinterObject.PrintQuality
        End Get
        Set(ByVal value As Short)
            PrinterObject.PrintQuality = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property RightToLeft() As Boolean
        Get
            Return PrinterObject.RightToLeft
        End Get
        Set(ByVal value As Boolean)
            PrinterObject.RightToLeft = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    ReadOnly Property TwipsPerPixelX() As Single
        Get
            Return PrinterObject.TwipsPerPixelX
        End Get
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    ReadOnly Property TwipsPerPixelY() As Single
        Get
            Return PrinterObject.TwipsPerPixelY
        End Get
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    Property Width() As Integer
        Get
            Return PrinterObject.Width
        End Get
        Set(ByVal value As Integer)
            PrinterObject.Width = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
     <Obsolete()> _
    Property DrawMode() As Short
        Get
            ' Always reads CopyPen and stores nothing. Setting any other value is reported as
            ' unsupported.
            Return Compatibility.VB6.DrawModeConstants.CopyPen
        End Get
        Set(ByVal value As Short)
            If value <> Compatibility.VB6.DrawModeConstants.CopyPen Then
                VB6Errors.UnsupportedMember(Me, "DrawMode values other than 13-CopyPen aren't supported")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    <Obsolete()> _
    ReadOnly Property DriverName() As String
        Get
            ' Reports the member as unsupported and returns an empty string for every printer;
            ' Port behaves the same.
            VB6Errors.UnsupportedMember("DriverName", Nothing)
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    <Obsolete()> _
    ReadOnly Property hDC() As Integer
        Get
            ' Every read throws, so callers can't even compare hDC with zero.
            Throw New System.NotSupportedException("hDC property isn't supported")
        End Get
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    <Obsolete()> _
    ReadOnly Property Port() As String
        Get
            VB6Errors.UnsupportedMember("Port", Nothing)
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    <Obsolete()> _
    Property Zoom() As Integer
        Get
            ' Always reads 0. Setting 0 is accepted silently, any other value is reported as
            ' unsupported, and nothing is stored.
            Return 0
        End Get
        Set(ByVal value As Integer)
            If value <> 0 Then
                VB6Errors.UnsupportedMember(Me, "Non-zero Zoom values aren't supported")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Future support for type safety
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6PrinterPP
        Return VB6Variant.ConvertToType(Of VB6PrinterPP)(var)
    End Operator

    ''' <summary>
    ''' Future support for type safety
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6PrinterPP) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6PrinterPP)(obj)
    End Operator

End Class
