Option Compare Text

Imports ObjectModel
Imports System.Drawing
Imports System.IO

''' <summary>
''' Draws a report's layout as the designer shows it: its sections stacked at their heights, each
''' with its objects at their positions, into an image file in the given folder.
''' </summary>
Public Class PreviewGenerator
    ' Twips to pixels at 96 dots per inch.
    Private Const imgScale As Double = 96 / 1440

    ''' <summary>
    ''' Returns the paths of the images drawn. The document is the Word document the images go
    ''' into; the drawing does not need it.
    ''' </summary>
    Public Shared Function generatePreview(ByVal rpt As RMReport, ByVal document As Object, ByVal folder As String) As List(Of String)
        ' The image is as wide as the widest section or the object reaching furthest right.
        Dim widthTwips As Integer = 1
        For Each area As RMArea In rpt.Areas
            For Each section As RMSection In area.Sections
                widthTwips = Math.Max(widthTwips, section.WidthTwips)
                For Each rptObject As RMRptObject In section.ReportObjects
                    widthTwips = Math.Max(widthTwips, rptObject.position.LeftTwips + rptObject.position.WidthTwips)
                Next
            Next
        Next

        ' The image is saved by the native drawing library, which does not map "\" to "/".
        Dim fileName As String = (folder & "layout.png").Replace("\"c, Path.DirectorySeparatorChar)
        Using img As New Bitmap(CInt(widthTwips * imgScale) + 1, CInt(rpt.totalDesignerHeight * imgScale) + 1)
            Using g As Graphics = Graphics.FromImage(img)
                g.Clear(Color.White)
                For Each area As RMArea In rpt.Areas
                    For Each section As RMSection In area.Sections
                        drawSection(g, section, img.Width)
                    Next
                Next
            End Using
            img.Save(fileName, Imaging.ImageFormat.Png)
        End Using
        Return New List(Of String) From {fileName}
    End Function

    ' A section is a band with its name at the top left and a line above it.
    Private Shared Sub drawSection(ByVal g As Graphics, ByVal section As RMSection, ByVal width As Integer)
        Dim top As Integer = CInt(section.Top * imgScale)
        g.DrawLine(Pens.Silver, 0, top, width, top)
        g.DrawString(section.name, SystemFonts.DefaultFont, Brushes.Silver, 0, top)
        For Each rptObject As RMRptObject In section.ReportObjects
            drawObject(g, rptObject, top)
        Next
    End Sub

    Private Shared Sub drawObject(ByVal g As Graphics, ByVal rptObject As RMRptObject, ByVal sectionTop As Integer)
        Dim p As RMPosition = rptObject.scaledTwipsPosition(imgScale)
        Dim bounds As New Rectangle(p.LeftTwips, sectionTop + p.TopTwips, Math.Max(p.WidthTwips, 1), Math.Max(p.HeightTwips, 1))

        If TypeOf rptObject Is RMTextObject Then
            Dim textObject As RMTextObject = rptObject
            drawText(g, textObject.text, textObject.fontColor, rptObject, bounds)
        ElseIf TypeOf rptObject Is RMFieldHeadingObject Then
            Dim headingObject As RMFieldHeadingObject = rptObject
            drawText(g, headingObject.Text, headingObject.FontColor, rptObject, bounds)
        ElseIf TypeOf rptObject Is RMFieldObject Then
            Dim fieldObject As RMFieldObject = rptObject
            drawText(g, fieldObject.DataSourceName, fieldObject.FontColor, rptObject, bounds)
        ElseIf TypeOf rptObject Is RMLineObject Then
            Dim lineObject As RMLineObject = rptObject
            Using pen As New Pen(Converter.getColor(lineObject.LineColor), CSng(Math.Max(lineObject.LineThickness * imgScale, 1)))
                g.DrawLine(pen, bounds.Left, bounds.Top, bounds.Left + p.WidthTwips, bounds.Top + p.HeightTwips)
            End Using
        ElseIf TypeOf rptObject Is RMBoxObject Then
            Dim boxObject As RMBoxObject = rptObject
            Using pen As New Pen(Converter.getColor(boxObject.LineColor), CSng(Math.Max(boxObject.LineThickness * imgScale, 1)))
                g.DrawRectangle(pen, bounds)
            End Using
        Else
            ' Charts, pictures, subreports and the other objects are shown as a named frame.
            Using pen As New Pen(Color.Gray)
                pen.DashStyle = Drawing2D.DashStyle.Dash
                g.DrawRectangle(pen, bounds)
            End Using
            g.DrawString(rptObject.kind & ": " & rptObject.name, SystemFonts.DefaultFont, Brushes.Gray, bounds)
        End If
    End Sub

    Private Shared Sub drawText(ByVal g As Graphics, ByVal text As String, ByVal fontColor As RMFontColor, ByVal rptObject As RMRptObject, ByVal bounds As Rectangle)
        Using fnt As Font = Converter.getFont(fontColor.Font), brush As New SolidBrush(Converter.getColor(fontColor.Color)), _
              fmt As New StringFormat(CType(Converter.getFormatFlags(rptObject), StringFormatFlags))
            fmt.Alignment = Converter.getAlignment(rptObject.objectFormat.HorizontalAlignment)
            g.DrawString(text, fnt, brush, bounds, fmt)
        End Using
    End Sub
End Class
