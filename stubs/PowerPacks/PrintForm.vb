' Stand-in for Microsoft.VisualBasic.PowerPacks.Printing.PrintForm: prints the image of a form.
Namespace Microsoft.VisualBasic.PowerPacks.Printing

    Public Class PrintForm
        Inherits Component

        Private ReadOnly m_Form As Form

        Public Sub New(form As Form)
            m_Form = form
        End Sub

        Public Property PrinterSettings As New PrinterSettings()

        ''' <summary>Prints the image of the form's client area on one page, inside the margins.</summary>
        Public Sub Print()
            Using img As New Bitmap(m_Form.ClientSize.Width, m_Form.ClientSize.Height), doc As New PrintDocument()
                Draw(m_Form, img, Point.Empty)
                doc.PrinterSettings = PrinterSettings
                doc.PrintController = New StandardPrintController()
                AddHandler doc.PrintPage, Sub(s, e) e.Graphics.DrawImage(img, e.MarginBounds.Location)
                doc.Print()
            End Using
        End Sub

        ''' <summary>Draws the control and then its children over it, front-most last.</summary>
        Private Shared Sub Draw(c As Control, img As Bitmap, at As Point)
            c.DrawToBitmap(img, New Rectangle(at, c.Size))
            For i = c.Controls.Count - 1 To 0 Step -1
                Dim child = c.Controls(i)
                If child.Visible Then Draw(child, img, New Point(at.X + child.Left, at.Y + child.Top))
            Next
        End Sub
    End Class

End Namespace
