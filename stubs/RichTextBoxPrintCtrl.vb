' Stand-in for the outside RichTextBox that prints itself. On Windows it renders through a Win32
' message that Mono lacks, and no renderer is rebuilt here: Print draws the plain text in the box's
' font, page by page.
Namespace ExtendedRichTextBox
    Public Class RichTextBoxPrintCtrl
        Inherits RichTextBox

        ''' <summary>
        ''' Draws as much of the text from charFrom up to charTo as fits within the page's margins and
        ''' returns the index of the first character not drawn (charTo when all fit).
        ''' </summary>
        Public Function Print(ByVal charFrom As Integer, ByVal charTo As Integer, ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Integer
            Dim pageText As String = Text.Substring(charFrom, charTo - charFrom)
            Dim charsFitted, linesFilled As Integer
            ' Mono's printer surface draws in points while it reports the printer's resolution; scale
            ' the hundredths of an inch of MarginBounds to points there.
            If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso e.Graphics.DpiX = e.PageSettings.PrinterResolution.X Then
                e.Graphics.ScaleTransform(0.72F, 0.72F)
            End If
            Using format As New StringFormat(StringFormatFlags.LineLimit)
                e.Graphics.MeasureString(pageText, Font, e.MarginBounds.Size, format, charsFitted, linesFilled)
                ' At least one character a page, so that printing always ends.
                charsFitted = Math.Max(charsFitted, Math.Min(1, pageText.Length))
                ' Only what fits is drawn, in a box of no set height (0), so that Mono cuts no line.
                Dim box As New RectangleF(e.MarginBounds.X, e.MarginBounds.Y, e.MarginBounds.Width, 0)
                e.Graphics.DrawString(pageText.Substring(0, charsFitted), Font, Brushes.Black, box, format)
            End Using
            Return charFrom + charsFitted
        End Function
    End Class
End Namespace
