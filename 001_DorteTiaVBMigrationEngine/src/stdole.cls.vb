' Declares empty mirror classes for the stdole font, picture, enumerator and OLE scalar types,
' each tagged with VB6Object and VB6Translate attributes. StdFont holds the font properties that
' IFont, Font and IFontDisp inherit, and IFont adds handle members. StdPicture plays the same role
' for IPictureDisp and Picture, while IPicture stands apart with its own members. Getters return
' type defaults and setters and subs are empty. StdPicture is the picture type used by LoadPicture
' and SavePicture in the VB mirror.
Option Strict On
Imports DorteTia.VB6Library

Public Class Mirror_stdole

    ''' <summary>
    ''' Base of IFont, Font and IFontDisp, so a property added here appears on all three.
    ''' </summary>
    <VB6Object("stdole.StdFont"), VB6Translate("Font", VB6WarningID.None, MemberNameCS:="Font")> _
    Public Class StdFont

        Public Event FontChanged(ByVal PropertyName As String)

        Public Property Bold() As Boolean
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        ''' <summary>
        ''' Charset and Strikethrough are the only StdFont properties with their own VB6Translate
        ''' attribute, naming GdiCharset and Strikeout.
        ''' </summary>
        <VB6Translate("GdiCharset", VB6WarningID.None, MemberNameCS:="GdiCharset")> Public Property Charset() As Integer
            Get
                Return 0
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property Italic() As Boolean
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        ''' <summary>
        ''' DispId(0) makes Name the default member under COM late binding, so a font object read
        ''' without a member name targets this property.
        ''' </summary>
        <System.Runtime.InteropServices.DispId(0)> Public Property Name() As String
            Get
                Return Nothing
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        ''' <summary>
        ''' Size is Decimal, so a fractional point size such as 8.1 is held exactly, where a Single
        ''' would only approximate it.
        ''' </summary>
        Public Property Size() As Decimal
            Get
                Return Decimal.Zero
            End Get
            Set(ByVal value As Decimal)
            End Set
        End Property

        <VB6Translate("Strikeout", VB6WarningID.None, MemberNameCS:="Strikeout")> Public Property Strikethrough() As Boolean
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        Public Property Underline() As Boolean
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        Public Property Weight() As Integer
            Get
                Return 0
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The second VB6Translate argument is empty here, while Font and IFontDisp instead set
    ''' MemberNameCS to Font.
    ''' </summary>
    <VB6Object("stdole.IFont"), VB6Translate("Font", "", VB6WarningID.None)> _
    Public Class IFont
        Inherits StdFont

        ''' <summary>
        ''' The second translation argument is written as a call, ToHfont(), with parentheses, while
        ''' the first is the bare name.
        ''' </summary>
        <VB6Translate("ToHfont", "ToHfont()", VB6WarningID.None)> Public ReadOnly Property hFont() As Integer
            Get
                Return 0
            End Get
        End Property
        ''' <summary>
        ''' Every remaining IFont member is a Sub with an empty body, so calls compile but yield no
        ''' value.
        ''' </summary>
        Public Sub AddRefHFont(ByVal hFont As Integer)
        End Sub
        Public Sub Clone(ByVal font As Object)
        End Sub
        Public Sub IsEqual(ByVal otherFont As Object)
        End Sub
        Public Sub ReleaseHFont(ByVal hFont As Integer)
        End Sub
        Public Sub SetRatio(ByVal cyLogical As Integer, ByVal cyHimetric As Integer)
        End Sub
    End Class

    <VB6Object("stdole.Font"), VB6Translate("Font", VB6WarningID.None, MemberNameCS:="Font")> _
    Public Class Font
        Inherits StdFont
    End Class

    <VB6Object("stdole.IFontDisp"), VB6Translate("Font", VB6WarningID.None, MemberNameCS:="Font")> Public Class IFontDisp
        Inherits StdFont
    End Class


    ''' <summary>
    ''' Base of IPictureDisp and Picture. IPicture does not derive from it.
    ''' </summary>
    <VB6Object("stdole.StdPicture"), VB6Translate("Image", VB6WarningID.None, MemberNameCS:="Image")> _
    Public Class StdPicture

        ''' <summary>
        ''' DispId(0) makes Handle the default member, so a picture used without a member name under
        ''' COM late binding yields this value.
        ''' </summary>
        <System.Runtime.InteropServices.DispId(0)> Public ReadOnly Property Handle() As Integer
            Get
                Return 0
            End Get
        End Property
        ''' <summary>
        ''' Height and Width are Integer here but Single on IPicture, so code moving values between
        ''' the two types must convert.
        ''' </summary>
        Public ReadOnly Property Height() As Integer
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property hPal() As Integer
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property Type() As Short
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property Width() As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' The ten parameters give the destination position and size, the source offset and size,
        ''' and a bounds object, matching IPicture.Render exactly.
        ''' </summary>
        Public Sub Render(ByVal hdc As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal cxSrc As Integer, ByVal cySrc As Integer, ByVal prcWBounds As Object)
        End Sub

    End Class

    <VB6Object("stdole.IPictureDisp"), VB6Translate("Image", VB6WarningID.None, MemberNameCS:="Image")> Public Class IPictureDisp
        Inherits StdPicture
    End Class

    <VB6Translate("Image", VB6WarningID.None, MemberNameCS:="Image"), VB6Object("stdole.Picture")> _
    Public Class Picture
        Inherits StdPicture
    End Class

    ''' <summary>
    ''' Carries the same Image translation as StdPicture without deriving from it, so a StdPicture
    ''' variable cannot hold an IPicture.
    ''' </summary>
    <VB6Object("stdole.IPicture"), VB6Translate("Image", VB6WarningID.None, MemberNameCS:="Image")> _
    Public Class IPicture

        Public Property Attributes() As Integer
            Get
                Return 0
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property
        Public ReadOnly Property CurDC() As Integer
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property Handle() As Integer
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property Height() As Single
            Get
                Return 0.0!
            End Get
        End Property
        Public Property hPal() As Integer
            Get
                Return 0
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property
        Public Property KeepOriginalFormat() As Boolean
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property
        Public ReadOnly Property Type() As Short
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property Width() As Single
            Get
                Return 0.0!
            End Get
        End Property

        Public Sub PictureChanged()
        End Sub
        Public Sub Render(ByVal hdc As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal cxSrc As Integer, ByVal cySrc As Integer, ByVal prcWBounds As Object)
        End Sub
        Public Sub SaveAsFile(ByVal pstm As Object, ByVal fSaveMemCopy As Boolean, ByVal pcbSize As Integer)
        End Sub
        Public Sub SelectPicture(ByVal hdcIn As Integer, ByVal phdcOut As Integer, ByVal phbmpOut As Integer)
        End Sub
        Public Sub SetHdc(ByVal hdc As Integer)
        End Sub
    End Class


    <VB6Translate("IEnumerator", "", VB6WarningID.None), VB6Object("stdole.IEnumVARIANT")> Public Class IEnumVARIANT
        Public Sub Clone(ByVal ppenum As Object)
        End Sub

        ''' <summary>
        ''' Next is a reserved word in VB, so the brackets are required to use it as a method name.
        ''' </summary>
        Public Sub [Next](ByVal celt As Object, ByVal rgvar As Object, ByVal pceltFetched As Object)
        End Sub

        Public Sub Reset()
        End Sub

        Public Sub Skip(ByVal celt As Object)
        End Sub
    End Class

    ''' <summary>
    ''' These four OLE classes are empty. Each one carries a translation to a .NET type: Color,
    ''' Integer, or Boolean for both Boolean types. The MemberNameCS values int and bool are the C#
    ''' keywords for those types.
    ''' </summary>
    <VB6Translate("System.Drawing.Color", VB6WarningID.None, MemberNameCS:="System.Drawing.Color"), VB6Object("stdole.OLE_COLOR")> Public Class OLE_COLOR
    End Class

    <VB6Translate("Integer", VB6WarningID.None, MemberNameCS:="int"), VB6Object("stdole.OLE_HANDLE")> Public Class OLE_HANDLE
    End Class

    <VB6Translate("Boolean", VB6WarningID.None, MemberNameCS:="bool"), VB6Object("stdole.OLE_OPTEXCLUSIVE")> Public Class OLE_OPTEXCLUSIVE
    End Class


    <VB6Object("stdole.OLE_CANCELBOOL"), VB6Translate("Boolean", VB6WarningID.None, MemberNameCS:="bool")> Public Class OLE_CANCELBOOL
    End Class
End Class
