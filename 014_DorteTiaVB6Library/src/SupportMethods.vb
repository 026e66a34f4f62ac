''' <summary>
''' The VB6 compatibility helpers this library calls: twip/pixel ratios of the screen, VB6 Format,
''' font changes (a Font is immutable, so each returns a new one) and the conversions between
''' .NET pictures and fonts and their OLE (StdPicture, StdFont) forms.
''' </summary>
Public NotInheritable Class SupportMethods

    Private Shared m_DpiX As Single
    Private Shared m_DpiY As Single

    Private Shared Sub ReadScreenDpi()
        If m_DpiX > 0 Then Return
        Using gr As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            m_DpiX = gr.DpiX
            m_DpiY = gr.DpiY
        End Using
    End Sub

    ''' <summary>Twips in one screen pixel horizontally: 15 at 96 dpi.</summary>
    Public Shared Function TwipsPerPixelX() As Single
        ReadScreenDpi()
        Return 1440.0F / m_DpiX
    End Function

    Public Shared Function TwipsPerPixelY() As Single
        ReadScreenDpi()
        Return 1440.0F / m_DpiY
    End Function

    Public Shared Function PixelsToTwipsX(ByVal x As Double) As Double
        Return x * TwipsPerPixelX()
    End Function

    Public Shared Function PixelsToTwipsY(ByVal y As Double) As Double
        Return y * TwipsPerPixelY()
    End Function

    ''' <summary>VB6 Format: named and user formats of numbers and dates, "@"/"&amp;" string masks.</summary>
    Public Shared Function Format(ByVal expression As Object, Optional ByVal style As String = "", Optional ByVal dayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, Optional ByVal weekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As String
        If expression Is Nothing OrElse TypeOf expression Is DBNull Then Return ""
        If TypeOf expression Is String AndAlso style <> "" AndAlso (style.Contains("@") OrElse style.Contains("&")) Then
            Return FormatStringMask(CStr(expression), style)
        End If
        Return Strings.Format(expression, style)
    End Function

    ' "@" puts a character or a space, "&" a character or nothing; filled right to left unless the
    ' mask starts with "!"; "<" and ">" force lower and upper case.
    Private Shared Function FormatStringMask(ByVal value As String, ByVal style As String) As String
        Dim leftToRight As Boolean = style.StartsWith("!")
        If leftToRight Then style = style.Substring(1)
        If style.Contains("<") Then value = value.ToLower()
        If style.Contains(">") Then value = value.ToUpper()
        style = style.Replace("<", "").Replace(">", "")
        Dim slots As Integer = style.Count(Function(c) c = "@"c OrElse c = "&"c)
        Dim sb As New System.Text.StringBuilder()
        If leftToRight Then
            Dim vi As Integer = 0
            For Each c As Char In style
                If c = "@"c OrElse c = "&"c Then
                    If vi < value.Length Then
                        sb.Append(value(vi)) : vi += 1
                    ElseIf c = "@"c Then
                        sb.Append(" "c)
                    End If
                Else
                    sb.Append(c)
                End If
            Next
            If vi < value.Length Then sb.Append(value.Substring(vi))
        Else
            Dim vi As Integer = value.Length - 1
            For i As Integer = style.Length - 1 To 0 Step -1
                Dim c As Char = style(i)
                If c = "@"c OrElse c = "&"c Then
                    If vi >= 0 Then
                        sb.Insert(0, value(vi)) : vi -= 1
                    ElseIf c = "@"c Then
                        sb.Insert(0, " "c)
                    End If
                Else
                    sb.Insert(0, c)
                End If
            Next
            If vi >= 0 Then sb.Insert(0, value.Substring(0, vi + 1))
        End If
        Return sb.ToString()
    End Function

    Public Shared Function FontChangeName(ByVal font As Font, ByVal name As String) As Font
        Return New Font(name, font.Size, font.Style, font.Unit, font.GdiCharSet, font.GdiVerticalFont)
    End Function

    Public Shared Function FontChangeSize(ByVal font As Font, ByVal size As Single) As Font
        Return New Font(font.FontFamily, size, font.Style, font.Unit, font.GdiCharSet, font.GdiVerticalFont)
    End Function

    Public Shared Function FontChangeBold(ByVal font As Font, ByVal bold As Boolean) As Font
        Return ChangeStyle(font, FontStyle.Bold, bold)
    End Function

    Public Shared Function FontChangeItalic(ByVal font As Font, ByVal italic As Boolean) As Font
        Return ChangeStyle(font, FontStyle.Italic, italic)
    End Function

    Public Shared Function FontChangeStrikeout(ByVal font As Font, ByVal strikeout As Boolean) As Font
        Return ChangeStyle(font, FontStyle.Strikeout, strikeout)
    End Function

    Public Shared Function FontChangeUnderline(ByVal font As Font, ByVal underline As Boolean) As Font
        Return ChangeStyle(font, FontStyle.Underline, underline)
    End Function

    Public Shared Function FontChangeGdiCharSet(ByVal font As Font, ByVal gdiCharSet As Byte) As Font
        Return New Font(font.FontFamily, font.Size, font.Style, font.Unit, gdiCharSet, font.GdiVerticalFont)
    End Function

    Private Shared Function ChangeStyle(ByVal font As Font, ByVal style As FontStyle, ByVal value As Boolean) As Font
        Dim newStyle As FontStyle = If(value, font.Style Or style, font.Style And Not style)
        Return New Font(font, newStyle)
    End Function

    ' AxHost holds the framework's OLE picture and font conversions as protected shared members.
    Private Sub New()
    End Sub

    Private NotInheritable Class OleConverter
        Inherits AxHost

        Private Sub New()
            MyBase.New(Guid.Empty.ToString())
        End Sub

        Public Shared Function ToPictureDisp(ByVal image As Image) As Object
            Return GetIPictureDispFromPicture(image)
        End Function

        Public Shared Function ToPicture(ByVal image As Image) As Object
            Return GetIPictureFromPicture(image)
        End Function

        Public Shared Function FromPictureDisp(ByVal picture As Object) As Image
            Return GetPictureFromIPictureDisp(picture)
        End Function

        Public Shared Function FromPicture(ByVal picture As Object) As Image
            Return GetPictureFromIPicture(picture)
        End Function

        Public Shared Function ToFontDisp(ByVal font As Font) As Object
            Return GetIFontDispFromFont(font)
        End Function

        Public Shared Function FromFont(ByVal font As Object) As Font
            Return GetFontFromIFont(font)
        End Function
    End Class

    Public Shared Function ImageToIPictureDisp(ByVal image As Image) As Object
        Return OleConverter.ToPictureDisp(image)
    End Function

    Public Shared Function ImageToIPicture(ByVal image As Image) As Object
        Return OleConverter.ToPicture(image)
    End Function

    Public Shared Function IPictureDispToImage(ByVal picture As Object) As Image
        Return OleConverter.FromPictureDisp(picture)
    End Function

    Public Shared Function IPictureToImage(ByVal picture As Object) As Image
        Return OleConverter.FromPicture(picture)
    End Function

    Public Shared Function CursorToIPicture(ByVal cursor As Cursor) As Object
        Using bmp As New Bitmap(cursor.Size.Width, cursor.Size.Height)
            Using gr As Graphics = Graphics.FromImage(bmp)
                cursor.Draw(gr, New Rectangle(Point.Empty, cursor.Size))
            End Using
            Return OleConverter.ToPicture(bmp)
        End Using
    End Function

    Public Shared Function IconToIPicture(ByVal icon As Icon) As Object
        Return OleConverter.ToPicture(icon.ToBitmap())
    End Function

    Public Shared Function IFontToFont(ByVal font As Object) As Font
        Return OleConverter.FromFont(font)
    End Function

    Public Shared Function FontToIFont(ByVal font As Font) As Object
        Return OleConverter.ToFontDisp(font)
    End Function

End Class
