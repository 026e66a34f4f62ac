' Wraps a late-bound COM printer object so .NET code can draw, print text, control pages and read
' or change printer settings. Construction only records a device name, either the default
' printer's or a given one. The first read of PrinterObject creates the COM object and selects
' that device, and nearly every member then forwards through PrinterObject. Optional numeric
' arguments default to a sentinel that is passed through unchanged. Colors convert between Color
' and OLE values, fonts are built from separate style flags, and Print/PrintLine break values into
' tabs and lines before forwarding them.
Imports System.Drawing
Imports System.ComponentModel
Imports Microsoft.VisualBasic.Compatibility

<VB6Object("VB.Printer", DependsOnComClasses:="VB6SupportLib.Printer")> Public Class VB6Printer

    ''' <summary>
    ''' Sentinel for omitted optional arguments (-32768). It widens to Integer or Single in the
    ''' optional parameters below and is forwarded as that number, so a real argument equal to
    ''' -32768 cannot be told apart from an omitted one.
    ''' </summary>
    Private Const MISSINGVAL As Short = Short.MinValue 'for short and int





    ''' <summary>
    ''' Cached COM printer. It stays Nothing until PrinterObject is first read or assigned.
    ''' </summary>
    Private m_Printer As Object

    ''' <summary>
    ''' Name of the printer to select when the COM object is created. Other library code can reach
    ''' it because it is Friend.
    ''' </summary>
    Friend m_DeviceName As String = Nothing


    ''' <summary>
    ''' The name comes from VB6Utils. If it is null or empty, nothing fails here; the error is
    ''' raised on the first PrinterObject access instead.
    ''' </summary>
    Public Sub New()
        ' by default, use the default printer
        m_DeviceName = VB6Utils.GetDefaultPrinterName()
    End Sub


    Friend Sub New(printerName As String)
        m_DeviceName = printerName
    End Sub

    ''' <summary>
    ''' Only the stored name changes. An already created COM object keeps its printer, because the
    ''' name is applied only when PrinterObject creates the object.
    ''' </summary>
    Friend Sub SetPrinterByName(printerName As String)
        m_DeviceName = printerName
    End Sub


    Public Property PrinterObject As Object
        Get
            ' Lazy creation: every forwarding member reaches the COM object through this getter,
            ' so the first such call pays the creation cost.
            If m_Printer Is Nothing Then
                If String.IsNullOrEmpty(m_DeviceName) Then
                    ' A wrapper with no usable device name fails on its first printer operation,
                    ' not at construction.
                    Throw New ArgumentException("No default printer")
                End If
                m_Printer = CreateObject6("VB6SupportLib.Printer")
                ' Late-bound call; the name is applied once, immediately after creation.
                m_Printer.SetPrinterByName(m_DeviceName)
            End If
            Return m_Printer
        End Get
        Set(value As Object)
            ' Replaces the cached object without applying m_DeviceName. Assigning Nothing makes
            ' the next read create a fresh object for the stored name.
            m_Printer = value
        End Set
    End Property


    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Circle(options As VBRUN.GraphicsOptions, _
            x As Single, y As Single, radius As Single, _
            Optional color As Integer = MISSINGVAL, _
            Optional arcStart As Single = MISSINGVAL, _
            Optional arcEnd As Single = MISSINGVAL, _
            Optional aspect As Single = 1)

        ' Omitted color and arc angles arrive as the sentinel and are forwarded unchanged. The
        ' aspect default of 1 is a real value.
        PrinterObject.DoCircle(options, x, y, radius, color, arcStart, arcEnd, aspect)
    End Sub


    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Line(options As VBRUN.GraphicsOptions, _
            x2 As Single, y2 As Single, _
            Optional color As Integer = MISSINGVAL)

        ' In this short form the given point is the second endpoint. A Step request is therefore
        ' rewritten to Step2: the Step bit is cleared and the Step2 bit is set. The If relies on a
        ' nonzero And result converting to True.
        If (options And VBRUN.GraphicsOptions.Step) Then
            options = (options And Not VBRUN.GraphicsOptions.Step) Or VBRUN.GraphicsOptions.Step2
        End If

        ' The start point is the current position, read from the COM object at the moment of the
        ' call.
        Line(options, CurrentX, CurrentY, x2, y2, color)
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Line(options As VBRUN.GraphicsOptions, _
            x1 As Single, y1 As Single, _
            x2 As Single, y2 As Single, _
            Optional color As Integer = MISSINGVAL)

        ' All flags and coordinates go to the COM object as received; interpreting Step/Step2 is
        ' left to DoLine.
        PrinterObject.DoLine(options, x1, y1, x2, y2, color)
    End Sub


    <VB6Annotation(GraphicMethod:=True)>
    Public Sub PSet(options As VBRUN.GraphicsOptions, _
            x As Single, y As Single, _
            Optional color As Integer = MISSINGVAL)

        PrinterObject.DoPSet(options, x, y, color)
    End Sub


    <VB6Annotation(GraphicMethod:=True)>
    Public Sub PrintLine(ParamArray arguments() As Object)
        ' arguments is already an Object(), so it is passed as the whole array, not wrapped in
        ' another one.
        PrintCore(arguments)
        ' The line break goes through the same split-and-print path as any value. A PrintLine with
        ' no arguments therefore still emits a line break.
        PrintCore(vbCrLf)
    End Sub


    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Print(ParamArray arguments() As Object)
        PrintCore(arguments)
    End Sub

    Private Sub PrintCore(ParamArray arguments() As Object)
        ' Nothing to print: no COM call is made.
        If arguments Is Nothing OrElse arguments.Length = 0 Then Return

        For Each value In arguments
            ' Reset for each value; PrepareValueForPrint may report a tab request through it.
            Dim tabCount As Integer = 0
            Dim printString As String = VB6Utils.PrepareValueForPrint(tabCount, value)

            ' A nonzero count means the value was a tab request: only DoPrintTab is sent and the
            ' value's text is not printed.
            If tabCount Then
                PrinterObject.DoPrintTab(tabCount)
            Else
                ' handle multiple lines
                Dim lines() As String = Functions.SplitLines(printString)
                ' Every piece except the last is sent with DoPrintLine, which ends the line. For a
                ' value split into {"a","b"}, "a" is printed as a full line and "b" is printed
                ' without a line end.
                For i = 0 To lines.Length - 2
                    PrinterObject.DoPrintLine(lines(i))
                Next i
                ' The last element is read unconditionally, so this step needs SplitLines to
                ' return at least one entry.
                Dim lastLine As String = lines(lines.Length - 1)
                ' DoPrint leaves the output position after the text, so the next value continues
                ' on the same line.
                PrinterObject.DoPrint(lastLine)
            End If
        Next
    End Sub


    Public Sub PaintPicture(picture As Image, _
            x1 As Single, y1 As Single, _
            Optional width1 As Integer = MISSINGVAL, _
            Optional height1 As Integer = MISSINGVAL, _
            Optional x2 As Single = MISSINGVAL, _
            Optional y2 As Single = MISSINGVAL, _
            Optional width2 As Integer = MISSINGVAL, _
            Optional height2 As Integer = MISSINGVAL, _
            Optional opcode As Integer = &HCC0020)

        ' The Image is converted to an IPictureDisp for the COM side. Omitted sizes and source
        ' coordinates travel as the sentinel, and opcode is forwarded as given.
        PrinterObject.PaintPicture(SupportMethods.ImageToIPictureDisp(picture), x1, y1, width1, height1, x2, y2, width2, height2, opcode)
    End Sub


    Public Sub EndDoc()
        ' Like the other page calls, this creates the COM object if it does not exist yet.
        PrinterObject.EndDoc()
    End Sub

    Public Sub KillDoc()
        PrinterObject.KillDoc()
    End Sub

    Public Sub NewPage()
        PrinterObject.NewPage()
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Scale(Optional x1 As Single = MISSINGVAL, _
            Optional y1 As Single = MISSINGVAL, _
            Optional x2 As Single = MISSINGVAL, _
            Optional y2 As Single = MISSINGVAL)

        ' simple case, i.e. set scale mode in twips
        If x1 = MISSINGVAL AndAlso y1 = MISSINGVAL AndAlso x2 = MISSINGVAL AndAlso y2 = MISSINGVAL Then
            ' All four omitted: only the scale mode is set to twips and no coordinate system is
            ' defined. Example: Scale() reaches this branch, while Scale(0, 0, 100, 50) goes to
            ' DoScale.
            PrinterObject.ScaleMode = VBRUN.ScaleModeConstants.vbTwips
        Else
            ' Partial argument sets reach DoScale with the missing values still equal to the
            ' sentinel.
            PrinterObject.DoScale(VBRUN.ScaleModeConstants.vbTwips, x1, y1, x2, y2)
        End If
    End Sub

    Public Property ScaleHeight() As Single
        Get
            ' Scale and layout properties are passed straight through. The late-bound result is
            ' converted implicitly to the declared type.
            Return PrinterObject.ScaleHeight
        End Get
        Set(ByVal value As Single)
            PrinterObject.ScaleHeight = value
        End Set
    End Property

    Public Property ScaleLeft() As Single
        Get
            Return PrinterObject.ScaleLeft
        End Get
        Set(ByVal value As Single)
            PrinterObject.ScaleLeft = value
        End Set
    End Property

    Public Property ScaleMode() As Short
        Get
            Return PrinterObject.ScaleMode
        End Get
        Set(ByVal value As Short)
            PrinterObject.ScaleMode = value
        End Set
    End Property

    Public Property ScaleTop() As Single
        Get
            Return PrinterObject.ScaleTop
        End Get
        Set(ByVal value As Single)
            PrinterObject.ScaleTop = value
        End Set
    End Property

    Public Property ScaleWidth() As Single
        Get
            Return PrinterObject.ScaleWidth
        End Get
        Set(ByVal value As Single)
            PrinterObject.ScaleWidth = value
        End Set
    End Property

    Public Function ScaleX(w As Single, Optional fromScale As Integer = MISSINGVAL, Optional toScale As Integer = MISSINGVAL) As Single
        ' Omitted scale modes are forwarded as the sentinel, leaving the default choice to the COM
        ' object.
        Return PrinterObject.ScaleX(w, fromScale, toScale)
    End Function

    Public Function ScaleY(h As Single, Optional fromScale As Integer = MISSINGVAL, Optional toScale As Integer = MISSINGVAL) As Single
        Return PrinterObject.ScaleY(h, fromScale, toScale)
    End Function

    Public Function TextHeight(str As String) As Single
        Return PrinterObject.TextHeight(str)
    End Function

    Public Function TextWidth(str As String) As Single
        Return PrinterObject.TextWidth(str)
    End Function

    Public Property CurrentX() As Single
        Get
            Return PrinterObject.CurrentX
        End Get
        Set(ByVal value As Single)
            PrinterObject.CurrentX = value
        End Set
    End Property

    Public Property CurrentY() As Single
        Get
            Return PrinterObject.CurrentY
        End Get
        Set(ByVal value As Single)
            PrinterObject.CurrentY = value
        End Set
    End Property

    Public Property DrawMode() As Short
        Get
            Return PrinterObject.DrawMode
        End Get
        Set(ByVal Value As Short)
            PrinterObject.DrawMode = Value
        End Set
    End Property

    Public Property DrawStyle() As Short
        Get
            Return PrinterObject.DrawStyle
        End Get
        Set(ByVal Value As Short)
            PrinterObject.DrawStyle = Value
        End Set
    End Property

    Public Property DrawWidth() As Short
        Get
            Return PrinterObject.DrawWidth
        End Get
        Set(ByVal Value As Short)
            PrinterObject.DrawWidth = Value
        End Set
    End Property

    Public Property FillColor() As Color
        Get
            ' The COM side stores OLE color values; VB6Utils converts them to and from Color on
            ' each access.
            Return VB6Utils.FromOleColor(PrinterObject.FillColor)
        End Get
        Set(ByVal Value As Color)
            PrinterObject.FillColor = VB6Utils.ToOleColor(Value)
        End Set
    End Property

    Public Property FillStyle() As Short
        Get
            Return PrinterObject.FillStyle
        End Get
        Set(ByVal Value As Short)
            PrinterObject.FillStyle = Value
        End Set
    End Property

    Public Property Font() As Font
        Get
            Dim isBold, isItalic As Boolean
            Dim faceName As String = ""
            Dim emSize As Single = 0
            Dim isStrikeout As Boolean
            Dim style As FontStyle
            Dim isUnderline As Boolean
            ' GetFont fills the local variables through its arguments. Each flag it returns as set
            ' is OR-ed into the style below.
            PrinterObject.GetFont(faceName, emSize, isBold, isItalic, isUnderline, isStrikeout)
            style = FontStyle.Regular
            If isBold Then style = style Or FontStyle.Bold
            If isItalic Then style = style Or FontStyle.Italic
            If isUnderline Then style = style Or FontStyle.Underline
            ' Example: bold plus underline gives Bold Or Underline; no flags leave Regular.
            If isStrikeout Then style = style Or FontStyle.Strikeout
            ' Each read creates a new Font object, so two reads never return the same instance.
            Return New Font(faceName, emSize, style)
        End Get
        Set(ByVal Value As Font)
            ' Font.Size is passed as-is, in the font's own unit, without conversion.
            PrinterObject.SetFont(Value.Name, Value.Size, Value.Bold, Value.Italic, Value.Underline, Value.Strikeout)
        End Set
    End Property

    Public Property FontBold() As Boolean
        Get
            Return PrinterObject.FontBold
        End Get
        Set(ByVal Value As Boolean)
            PrinterObject.FontBold = Value
        End Set
    End Property

    Public ReadOnly Property FontCount() As Short
        Get
            Return PrinterObject.FontCount
        End Get
    End Property

    Public Property FontItalic() As Boolean
        Get
            Return PrinterObject.FontItalic
        End Get
        Set(ByVal Value As Boolean)
            PrinterObject.FontItalic = Value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return PrinterObject.FontName
        End Get
        Set(ByVal Value As String)
            PrinterObject.FontName = Value
        End Set
    End Property

    Public Property FontSize() As Single
        Get
            Return PrinterObject.FontSize
        End Get
        Set(ByVal Value As Single)
            PrinterObject.FontSize = Value
        End Set
    End Property

    Public Property FontStrikethru() As Boolean
        Get
            Return PrinterObject.FontStrikethru
        End Get
        Set(ByVal Value As Boolean)
            PrinterObject.FontStrikethru = Value
        End Set
    End Property

    Public Property FontTransparent() As Boolean
        Get
            Return PrinterObject.FontTransparent
        End Get
        Set(ByVal Value As Boolean)
            PrinterObject.FontTransparent = Value
        End Set
    End Property

    Public Property FontUnderline() As Boolean
        Get
            Return PrinterObject.FontUnderLine
        End Get
        Set(ByVal Value As Boolean)
            PrinterObject.FontUnderline = Value
        End Set
    End Property

    Public Property ForeColor() As Color
        Get
            Return VB6Utils.FromOleColor(PrinterObject.ForeColor)
        End Get
        Set(ByVal Value As Color)
            PrinterObject.ForeColor = VB6Utils.ToOleColor(Value)
        End Set
    End Property

    Public Property ColorMode() As Short
        Get
            Return PrinterObject.ColorMode
        End Get
        Set(ByVal Value As Short)
            PrinterObject.ColorMode = Value
        End Set
    End Property

    Public Property Copies() As Short
        Get
            Return PrinterObject.Copies
        End Get
        Set(ByVal Value As Short)
            PrinterObject.Copies = Value
        End Set
    End Property

    Public ReadOnly Property DeviceName() As String
        Get
            ' The stored name wins whenever it is set. Only a Nothing name asks the COM object,
            ' and that path throws unless an object was first assigned through the PrinterObject
            ' setter.
            If (m_DeviceName Is Nothing) Then
                Return PrinterObject.DeviceName
            End If
            Return m_DeviceName
        End Get
    End Property

    Public ReadOnly Property DriverName() As String
        Get
            Return PrinterObject.DriverName
        End Get
    End Property

    Public Property Duplex() As Short
        Get
            Return PrinterObject.Duplex
        End Get
        Set(ByVal Value As Short)
            PrinterObject.Duplex = Value
        End Set
    End Property

    Public ReadOnly Property Fonts(index As Integer) As String
        Get
            ' The index is forwarded unchecked; range handling is left to the COM object.
            Return PrinterObject.Fonts(index)
        End Get
    End Property

    Public ReadOnly Property hDC() As Integer
        Get
            ' Device context handle as reported by the COM printer, narrowed to Integer.
            Return PrinterObject.hDC
        End Get
    End Property

    Public Property Height() As Integer
        Get
            Return PrinterObject.Height
        End Get
        Set(ByVal Value As Integer)
            PrinterObject.Height = Value
        End Set
    End Property

    Public Property Orientation() As Short
        Get
            Return PrinterObject.Orientation
        End Get
        Set(ByVal Value As Short)
            PrinterObject.Orientation = Value
        End Set
    End Property

    Public ReadOnly Property Page() As Short
        Get
            Return PrinterObject.Page
        End Get
    End Property

    Public Property PaperBin() As Short
        Get
            Return PrinterObject.PaperBin
        End Get
        Set(ByVal Value As Short)
            PrinterObject.PaperBin = Value
        End Set
    End Property

    Public Property PaperSize() As Short
        Get
            Return PrinterObject.PaperSize
        End Get
        Set(ByVal Value As Short)
            PrinterObject.PaperSize = Value
        End Set
    End Property

    Public ReadOnly Property Port() As String
        Get
            Return PrinterObject.Port
        End Get
    End Property

    Public Property PrintQuality() As Short
        Get
            Return PrinterObject.PrintQuality
        End Get
        Set(ByVal Value As Short)
            PrinterObject.PrintQuality = Value
        End Set
    End Property

    Public Property RightToLeft() As Boolean
        Get
            Return PrinterObject.RightToLeft
        End Get
        Set(ByVal Value As Boolean)
            PrinterObject.RightToLeft = Value
        End Set
    End Property

    Public Property TrackDefault() As Boolean
        Get
            Return PrinterObject.TrackDefault
        End Get
        Set(ByVal Value As Boolean)
            PrinterObject.TrackDefault = Value
        End Set
    End Property

    Public ReadOnly Property TwipsPerPixelX() As Single
        Get
            Return PrinterObject.TwipsPerPixelX
        End Get
    End Property

    Public ReadOnly Property TwipsPerPixelY() As Single
        Get
            Return PrinterObject.TwipsPerPixelY
        End Get
    End Property

    Public Property Width() As Integer
        Get
            Return PrinterObject.Width
        End Get
        Set(ByVal Value As Integer)
            PrinterObject.Width = Value
        End Set
    End Property

    Public Property Zoom() As Integer
        Get
            Return PrinterObject.Zoom
        End Get
        Set(ByVal Value As Integer)
            PrinterObject.Zoom = Value
        End Set
    End Property


    ''' <summary>
    ''' Lets a VB6Printer be stored wherever a VB6Variant is expected.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6Printer) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Printer
        ' Reverse conversion; VB6Variant.ConvertToType decides how an unsuitable variant is
        ' handled.
        Return VB6Variant.ConvertToType(Of VB6Printer)(var)
    End Operator


End Class
