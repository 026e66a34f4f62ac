' Print document that lays out one label from queued text and images and draws them on a single
' page. Callers construct it, which picks a printer, add items with addToStrings and addToImages
' in the order they should be painted, and then print. OnPrintPage switches to pixel units, draws
' each queued item at its position and scales each image to fit its box. Errors while drawing are
' shown in a modal message instead of being raised.
Imports System.Drawing.Printing
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvSysParamUtil.clsSysParamUtil

Public Class clsPrintLabel
    Inherits PrintDocument


    Private Class textToDraw
        Public font As Font = New Font("Times New Roman", 10)
        Public text As String
        Public point As Point

        Public Sub New(ByVal txt As String, ByVal pnt As Point, ByVal fnt As Font)
            text = txt
            point = pnt
            font = fnt
        End Sub
    End Class

    Private Class imageToDraw
        Public image As Image
        Public area As Rectangle = New Rectangle(0, 0, 0, 0)
        Public newWidth As Single
        Public newHeight As Single

        Public Sub New(ByVal img As Image, ByVal printArea As Rectangle)
            image = img
            area = printArea

            ' The image is scaled by the larger ratio so it fits the box and keeps its aspect. For
            ' example, 400x200 into 100x100 gives ratios 4 and 2 and a size of 100x50; 50x25 into
            ' 100x100 gives ratios 0.5 and 0.25, so it is enlarged to 100x50.
            Dim ratioX As Single = img.Width / printArea.Width
            Dim ratioY As Single = img.Height / printArea.Height
            Dim ratio As Single = Max(ratioX, ratioY) 'larger of two
            newHeight = img.Height / ratio
            newWidth = img.Width / ratio
        End Sub
    End Class

    Private printCollection As Collection = New Collection
    Private labelSizePixels As Size

    Public Sub New(ByVal width As Single, ByVal height As Single)
        labelSizePixels = New Size(CType(width, Integer), CType(height, Integer))
        setPrinter()
    End Sub

    Public Sub New()
        labelSizePixels = New Size(200, 100)
        setPrinter()
    End Sub

    Private Sub setPrinter()
        Dim reg As String = GetRegistry("BCPPrinter", "3742")
        Dim PrinterName As String
        For i As Integer = 0 To PrinterSettings.InstalledPrinters.Count - 1
            PrinterName = PrinterSettings.InstalledPrinters(i)
            ' The first installed printer whose name contains the setting is chosen; if none
            ' matches, the printer settings keep the default printer.
            If (InStr(1, PrinterName, reg) > 0) Then
                PrinterSettings.PrinterName = PrinterName
                Exit For
            End If
        Next
    End Sub

    Public Sub addToStrings(ByVal txt As String, ByVal X As Single, ByVal Y As Single, ByVal font As Font)
        Dim pnt As Point = New Point(X, Y)
        ' Nothing or empty text is dropped without notice, and a missing font falls back to bold
        ' 7-point Courier New. Single coordinates are rounded to whole pixels when converted to a
        ' Point.
        If Not String.IsNullOrEmpty(txt) Then
            If font Is Nothing Then
                font = New Font("Courier New", 7, FontStyle.Bold)
            End If
            printCollection.Add(New textToDraw(txt, pnt, font))
        End If
    End Sub

    Public Sub addToImages(ByVal img As Image, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
        Dim rect As Rectangle = New Rectangle(x, y, width, height)
        ' An image is queued only when it is not Nothing and the rectangle is not all zeros.
        If Not img Is Nothing And Not rect.IsEmpty Then
            printCollection.Add(New imageToDraw(img, rect))
        End If
    End Sub

    Protected Overrides Sub OnBeginPrint(ByVal e As System.Drawing.Printing.PrintEventArgs)
        MyBase.OnBeginPrint(e)
    End Sub

    Protected Overrides Sub OnPrintPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Try
            ' Pixel units make the queued coordinates device pixels instead of the default
            ' hundredths of an inch.
            e.Graphics.PageUnit = System.Drawing.GraphicsUnit.Pixel

            MyBase.OnPrintPage(e)

            Dim brush As Brush = Brushes.Black

            ' Items are drawn in insertion order, so later items paint over earlier ones. Types
            ' are matched exactly, and any other object raises an error that the Catch turns into
            ' a message.
            For Each toDraw As Object In printCollection
                If toDraw.GetType().Equals(GetType(imageToDraw)) Then
                    With CType(toDraw, imageToDraw)
                        ' Only the top-left corner of the area is used; the image is drawn at its
                        ' scaled size, so it may not fill the box.
                        e.Graphics.DrawImage(.image, CType(.area.X, Single), CType(.area.Y, Single), .newWidth, .newHeight)
                    End With
                ElseIf toDraw.GetType().Equals(GetType(textToDraw)) Then
                    With CType(toDraw, textToDraw)
                        e.Graphics.DrawString(.text, .font, brush, .point)
                    End With
                Else
                    Throw New InvalidCastException("Unknown 'ToDraw' Type")
                End If
            Next


        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub

    Private Shared Function Max(ByVal param1 As Single, ByVal param2 As Single) As Single
        If param1 > param2 Then
            Return param1
        End If
        ' When the two values are equal, param2 is returned.
        Return param2
    End Function
End Class
