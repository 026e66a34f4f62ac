' Wraps the DevExpress BarCodeControl so it can be used through a VB6-style control interface.
' Name, index, container and parent come from VB6Utils, and position and size are converted
' between pixels and the caller's units. Font attributes are split into separate properties. The
' barcode is driven through Message, which writes the base Text, and Symbology, which replaces the
' underlying generator object with a PDF417 or Data Matrix one. The PDF417 properties read and
' write that generator directly, so they only act while a PDF417 generator is installed and must
' be set after Symbology; BarcodeType supplies the numeric codes Symbology accepts.
Imports System.ComponentModel
Imports DorteTia.VB6Library
Imports DorteTia.VBMigrationEngine
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting.BarCode

''' <summary>
''' Registers the class under the TALBarCodeCtl.TALBarCd name with Text as its default member, and
''' lists the DevExpress assemblies it needs at run time.
''' </summary>
<VB6ObjectAttribute("TALBarCodeCtl.TALBarCd", DefaultMember:="Text", DependsOnAssemblies:="DevExpress.Data.v14.2.dll,DevExpress.Printing.v14.2.Core.dll,DevExpress.Sparkline.v14.2.Core.dll,DevExpress.Utils.v14.2.dll,DevExpress.XtraEditors.v14.2.dll", IgnoreMembers:="", TranslateProperties:="", TranslateMembers:="", TranslateEvents:="")> _
<ToolboxItem(True)> _
Public Class VB6TALBarCd
    Inherits DevExpress.XtraEditors.BarCodeControl
    Implements IVB6Control

    Public Overloads Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            ' The index is computed by VB6Utils from this control's place among its siblings
            ' rather than stored here.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    Public Overridable Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Autosize() As Boolean
        Get
            ' Autosize is backed by the base control's AutoModule setting, so turning it on lets
            ' the base control size the barcode modules itself.
            Autosize = MyBase.AutoModule
        End Get
        Set(ByVal value As Boolean)
            MyBase.AutoModule = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Overloads Property Left() As Single
        Get
            ' MyBase.Left is in pixels; VB6Utils converts it to the caller's unit, and the setter
            ' converts back, so a value read and written again keeps the same position.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Overloads Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Overloads Property Width() As Single
        Get
            ' Width and Height pass True as the third argument where Left and Top pass False, so
            ' size and position go through different VB6Utils conversion paths.
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Overloads Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal value As String)
            ' The Font object is replaced rather than edited, and the comparison skips building a
            ' new Font when the name is unchanged.
            If value <> FontName Then
                MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal value As Single)
            If value <> FontSize Then
                MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property FontBold() As Boolean
        Get
            Return Me.Font.Bold
        End Get
        Set(ByVal value As Boolean)
            ' Style flags are changed through VB6Utils, which rebuilds the font with the one style
            ' bit added or removed, leaving the other flags as they are.
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property FontItalic() As Boolean
        Get
            Return Me.Font.Italic
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property FontUnderline() As Boolean
        Get
            Return Me.Font.Underline
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Zero brings the control to the front; any other value, for example ZOrder(1), sends it
        ' to the back.
        If position = 0 Then
            MyBase.BringToFront()
        Else
            MyBase.SendToBack()
        End If
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Picture() As Image
        Get
            ' The bitmap is sized from the base pixel Width and Height, not the converted Single
            ' properties, so it matches the client area being drawn.
            Dim b As New Bitmap(MyBase.Width, MyBase.Height)
            MyBase.DrawToBitmap(b, MyBase.ClientRectangle)
            Return b
        End Get
    End Property

    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue("12345678901")> _
    Public Overloads Property Message As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            ' Every assignment also turns ShowText off, so the encoded text is never printed under
            ' the barcode once a message is set, even if ShowText was turned on earlier.
            MyBase.Text = value
            MyBase.ShowText = False
        End Set
    End Property

    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(GetType(BarcodeType), "bcPDF417")> _
    Public Shadows Property Symbology As BarcodeType
        Get
            ' The enum value is worked out from the runtime type of the current generator, because
            ' the base control stores only the generator object.
            If TypeOf MyBase.Symbology Is DataMatrixGenerator Then
                Return BarcodeType.bcDataMatrix
            ElseIf TypeOf MyBase.Symbology Is PDF417Generator Then
                Return BarcodeType.bcPDF417
            End If
        End Get
        Set(value As BarcodeType)
            ' Each accepted value creates a fresh generator, so PDF417 settings such as
            ' TruncateSymbol and YToXRatio go back to the generator's own defaults; values other
            ' than these two leave the current generator in place.
            Select Case value
                Case BarcodeType.bcPDF417
                    MyBase.Symbology = New PDF417Generator()
                Case BarcodeType.bcDataMatrix
                    MyBase.Symbology = New DataMatrixGenerator()
            End Select
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataMatrixTildeCodes As Boolean
        Get

        End Get
        Set(value As Boolean)

        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property PDFTruncatedSymbol As Boolean
        Get
            ' Reports False whenever the current generator is not PDF417, for example after
            ' Symbology is set to bcDataMatrix.
            If TypeOf MyBase.Symbology Is PDF417Generator Then
                Return DirectCast(MyBase.Symbology, PDF417Generator).TruncateSymbol
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            ' The value is dropped without error unless a PDF417 generator is installed, so set
            ' Symbology first.
            If TypeOf MyBase.Symbology Is PDF417Generator Then
                DirectCast(MyBase.Symbology, PDF417Generator).TruncateSymbol = value
            End If
        End Set
    End Property

    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(0.5)> _
    Public Property PDFAspectRatio As Single
        Get
            ' With a non-PDF417 generator the getter returns the declared default of 0.5 instead
            ' of a stored value.
            If TypeOf MyBase.Symbology Is PDF417Generator Then
                Return DirectCast(MyBase.Symbology, PDF417Generator).YToXRatio
            Else
                Return 0.5F
            End If
        End Get
        Set(value As Single)
            If TypeOf MyBase.Symbology Is PDF417Generator Then
                ' The ratio is written onto the current generator only, so a later Symbology
                ' assignment replaces it with a new generator's default.
                DirectCast(MyBase.Symbology, PDF417Generator).YToXRatio = value
            End If
        End Set
    End Property

End Class

<VB6ObjectAttribute("TALBarCodeCtl.TALSYMBOLOGYENUM")> _
Public Enum BarcodeType
    ''' <summary>
    ''' PDF417 and bcPDF417 share the value 15, so either name selects the same case in the
    ''' Symbology setter.
    ''' </summary>
    bcPDF417 = 15
    PDF417 = bcPDF417 ' the other name LockView's designer uses
    bcDataMatrix = 17
End Enum
