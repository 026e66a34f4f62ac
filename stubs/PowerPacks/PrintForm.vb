' Stand-in for Microsoft.VisualBasic.PowerPacks.Printing.PrintForm: prints the image of a form.
Namespace Microsoft.VisualBasic.PowerPacks.Printing

    Public Class PrintForm
        Inherits Component

        Private ReadOnly m_Form As Form

        Public Sub New(form As Form)
            m_Form = form
        End Sub

        Public Property PrinterSettings As New PrinterSettings()

        ''' <summary>Prints the form's image on one page, inside the page margins.</summary>
        Public Sub Print()
            Using img As New Bitmap(m_Form.Width, m_Form.Height), doc As New PrintDocument()
                m_Form.DrawToBitmap(img, New Rectangle(0, 0, img.Width, img.Height))
                doc.PrinterSettings = PrinterSettings
                doc.PrintController = New StandardPrintController()
                AddHandler doc.PrintPage, Sub(s, e) e.Graphics.DrawImage(img, e.MarginBounds.Location)
                doc.Print()
            End Using
        End Sub
    End Class

End Namespace
