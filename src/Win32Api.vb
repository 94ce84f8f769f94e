Imports System.Drawing.Printing

''' <summary>
''' Scrolling and printing of a RichTextBox without user32, which Mono does not have: the text is
''' laid out with GDI+ in the page's margins.
''' </summary>
Public Class Win32Api

    Public Shared Sub Top(ByVal rtb As RichTextBox)
        rtb.SelectionStart = 0
        rtb.SelectionLength = 0
        rtb.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Draws the characters from charFrom that fit on the page and returns the offset where the
    ''' next page starts, charTo when the text is done.
    ''' </summary>
    Public Shared Function Print(ByVal rtb As RichTextBox, ByVal charFrom As Integer, ByVal charTo As Integer,
                                 ByVal e As PrintPageEventArgs) As Integer
        Dim t As String = rtb.Text.Substring(charFrom, charTo - charFrom)
        Dim fitted As Integer
        Dim lines As Integer
        ' Laid out in points, the margins (hundredths of an inch) turned into points: Mono's printer
        ' graphics place text in Display units as if they were points.
        e.Graphics.PageUnit = GraphicsUnit.Point
        Dim m As New RectangleF(e.MarginBounds.X * 0.72F, e.MarginBounds.Y * 0.72F, e.MarginBounds.Width * 0.72F, e.MarginBounds.Height * 0.72F)
        e.Graphics.MeasureString(t, rtb.Font, m.Size, StringFormat.GenericDefault, fitted, lines)
        e.Graphics.DrawString(t.Substring(0, fitted), rtb.Font, Brushes.Black, m, StringFormat.GenericDefault)
        ' A page that takes no character ends the print, so it cannot run on forever.
        If fitted = 0 Then Return charTo
        Return charFrom + fitted
    End Function
End Class
