' Converts report layout values into System.Drawing types for drawing. It turns twips into inches,
' color names or RGB text into Color, RMFont into Font, alignment names into StringAlignment, and
' rotation angles into StringFormatFlags. Option Compare Text makes every Select Case string match
' ignore case, so "black" and "LEFT" still match.
Option Compare Text

Imports ObjectModel

Public Class Converter

    ''' <summary>
    ''' A twip is 1/1440 inch, and the `/` operator divides in floating point before rounding to two
    ''' places; for example, 2160 gives 1.5 and 1000 gives 0.69.
    ''' </summary>
    Public Shared Function getHeight(ByVal height As Long) As Double
        Return Math.Round(height / 1440, 2)
    End Function

    ''' <summary>
    ''' Does the same conversion as getHeight.
    ''' </summary>
    Public Shared Function toInches(ByVal twips As Long) As Double
        Return Math.Round(twips / 1440, 2)
    End Function

    ''' <summary>
    ''' The sixteen named colors map to fixed RGB triples, and any other name goes to the RGB text
    ''' parser below.
    ''' </summary>
    Public Shared Function getColor(ByVal colorName As String) As Drawing.Color

        Select Case colorName
            Case "Black"
                Return Drawing.Color.FromArgb(0, 0, 0)
            Case "Maroon"
                Return Drawing.Color.FromArgb(128, 0, 0)
            Case "Green"
                Return Drawing.Color.FromArgb(0, 128, 0)
            Case "Olive"
                Return Drawing.Color.FromArgb(128, 128, 0)
            Case "Navy"
                Return Drawing.Color.FromArgb(0, 0, 128)
            Case "Purple"
                Return Drawing.Color.FromArgb(128, 0, 128)
            Case "Teal"
                Return Drawing.Color.FromArgb(0, 128, 128)
            Case "Gray"
                Return Drawing.Color.FromArgb(128, 128, 128)
            Case "Silver"
                Return Drawing.Color.FromArgb(192, 192, 192)
            Case "Red"
                Return Drawing.Color.FromArgb(255, 0, 0)
            Case "Lime"
                Return Drawing.Color.FromArgb(0, 255, 0)
            Case "Yellow"
                Return Drawing.Color.FromArgb(255, 255, 0)
            Case "Blue"
                Return Drawing.Color.FromArgb(0, 0, 255)
            Case "Fuchsia"
                Return Drawing.Color.FromArgb(255, 0, 255)
            Case "Aqua"
                Return Drawing.Color.FromArgb(0, 255, 255)
            Case "White"
                Return Drawing.Color.FromArgb(255, 255, 255)
            Case Else
                ' Expects text shaped like "Red(10), Green(20), Blue(30)". Red is read from index
                ' 4 up to the first ")", Green from after "Green(" up to the next ")", and Blue
                ' from after "Blue(" up to the final character, which must be ")". This gives 10,
                ' 20 and 30. Other shapes can make Substring or Integer.Parse throw, or read the
                ' wrong digits.
                Dim r, g, b As Integer
                r = Integer.Parse(colorName.Substring(4, colorName.IndexOf(")") - 4))
                g = Integer.Parse(colorName.Substring(colorName.IndexOf("Green(") + 6, _
                                                      colorName.IndexOf(")", colorName.IndexOf("Green(") + 6) - _
                                                      (colorName.IndexOf("Green(") + 6)))
                b = Integer.Parse(colorName.Substring(colorName.IndexOf("Blue(") + 5, _
                                                     (colorName.Length - 1) - (colorName.IndexOf("Blue(") + 5)))
                Return Drawing.Color.FromArgb(r, g, b)

        End Select

    End Function

    Public Shared Function getFont(ByVal rmFnt As RMFont) As Drawing.Font
        ' fStyle starts at zero, which is FontStyle.Regular, and each set flag is ORed in, so any
        ' mix of bold, italic, strikeout and underline works.
        Dim fStyle As Drawing.FontStyle

        If rmFnt.Bold Then fStyle = fStyle Or Drawing.FontStyle.Bold
        If rmFnt.Italic Then fStyle = fStyle Or Drawing.FontStyle.Italic
        If rmFnt.Strikethrough Then fStyle = fStyle Or Drawing.FontStyle.Strikeout
        If rmFnt.Underline Then fStyle = fStyle Or Drawing.FontStyle.Underline

        ' The size is read as points.
        Return New Drawing.Font(rmFnt.Name, CSng(rmFnt.Size), fStyle, Drawing.GraphicsUnit.Point)
    End Function

    Public Shared Function getAlignment(ByVal alignment As String) As Drawing.StringAlignment
        Select Case alignment
            ' Decimal, Default, Unknown and any unlisted name all fall back to Near, and Justified
            ' is drawn as Center.
            Case "Left", "Decimal", "Default", "Unknown"
                Return Drawing.StringAlignment.Near
            Case "Center", "Justified"
                Return Drawing.StringAlignment.Center
            Case "Right"
                Return Drawing.StringAlignment.Far
            Case Else
                Return Drawing.StringAlignment.Near
        End Select
    End Function

    Public Shared Function getFormatFlags(ByVal rptObject As RMRptObject) As Integer

        ' Only the values "90" and "270" give vertical right-to-left flags. Every other angle,
        ' including 0 and 180, returns 0, meaning no flags.
        Select Case rptObject.objectFormat.TextRotationAngle
            Case "90", "270"
                Return CInt(Drawing.StringFormatFlags.DirectionRightToLeft Or Drawing.StringFormatFlags.DirectionVertical)
            Case Else
                Return 0
        End Select

    End Function

End Class
