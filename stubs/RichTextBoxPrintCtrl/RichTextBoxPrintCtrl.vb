' Stand-in for RichTextBoxPrintCtrl, the print-capable RichTextBox that DiffForm prints the
' comparison with. The original formats its range through Windows' USER32, which cannot be had
' here; this one draws the range's text with System.Drawing instead, in the box's font and colour.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Namespace RichTextBoxPrintCtrl.RichTextBoxPrintCtrl

    Public Class RichTextBoxPrintCtrl
        Inherits RichTextBox

        ''' <summary>
        ''' Draws the text from charFrom up to charTo into e.MarginBounds, whole lines, wrapped at
        ''' words, and returns the index of the first character that did not fit (charTo when all
        ''' of it did), so a PrintPage handler can print page after page.
        ''' </summary>
        Public Function Print(ByVal charFrom As Integer, ByVal charTo As Integer, ByVal e As PrintPageEventArgs) As Integer
            Dim text As String = Me.Text.Substring(charFrom, Math.Min(charTo, TextLength) - charFrom)
            Dim fitted, lines As Integer
            Using format As New StringFormat(StringFormatFlags.LineLimit), brush As New SolidBrush(ForeColor)
                e.Graphics.MeasureString(text, Font, e.MarginBounds.Size, format, fitted, lines)
                e.Graphics.DrawString(text.Substring(0, fitted), Font, brush, e.MarginBounds, format)
            End Using
            Return charFrom + fitted
        End Function
    End Class

End Namespace
