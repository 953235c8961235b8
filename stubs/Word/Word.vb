' Stand-in for Word's automation object model (Word.Application), for a machine without Word or
' COM: a plain stand-in that writes RTF. CreateObject("Word.Application") finds Application below
' by its ProgId. It holds only the members WordDocWriter calls, under the parameter names its
' named arguments use, with Word's meaning for the constants it passes.
'
' A document holds three stories (body, header, footer). A story is a list of items: runs of typed
' text, fields, pictures, page breaks, tables, tables of contents, and the paragraph marks that end
' each paragraph and carry its style and format. A story always ends with a paragraph mark, and
' its selection is a pair of item positions; typing goes in at the selection's end. Document.SaveAs
' writes the whole as RTF at exactly the path it is given, whatever its extension. There is no page
' layout: a table of contents numbers each heading's page by the page breaks before it.
'
' Template files (what Documents.Open reads) are plain text, UTF-8, one paragraph a line:
'   [body], [header], [footer]   a line holding only one of these starts that story; lines before
'                                any of them go to the body.
'   Style name|text              a paragraph in that style, which must exist (Normal, Heading 1 to
'                                Heading 4, TOC 1 to TOC 4); a line without "|" is a Normal one.
'   { Code }                     in the text: a field whose code is what stands between the
'                                braces, spaces included: { ReportName }, { ReportDateTime },
'                                { ReportRevision }, { PAGE }.
' For example:
'   Heading 1|Report Documentation
'   { ReportName }, revision { ReportRevision }
'   [footer]
'   Page { PAGE }
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Word

    <ProgId("Word.Application")>
    Public Class Application
        Public Property ScreenUpdating As Boolean = True
        Public ReadOnly Property Options As New Options
        Public ReadOnly Property Documents As New Documents
        Public ReadOnly Property ListGalleries As New ItemList(Of ListGallery)

        Public Sub New()
            ' Word's three galleries: bullets, numbers, outline numbers.
            For i As Integer = 1 To 3
                ListGalleries.List.Add(New ListGallery)
            Next
        End Sub

        Public ReadOnly Property ActiveDocument As Document
            Get
                If Documents.Active Is Nothing Then Throw New InvalidOperationException("No document is open.")
                Return Documents.Active
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return ActiveDocument.Window
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return ActiveDocument.Selection
            End Get
        End Property

        Public Function InchesToPoints(Inches As Single) As Single
            Return Inches * 72
        End Function

        ''' <summary>Closes every document without saving.</summary>
        Public Sub Quit()
            Documents.List.Clear()
            Documents.Active = Nothing
        End Sub
    End Class

    Public Class Options
        Public Property CheckSpellingAsYouType As Boolean
        Public Property CheckGrammarWithSpelling As Boolean
    End Class

    ''' <summary>A 1-based list read through its default Item, as Word's collections are.</summary>
    Public Class ItemList(Of T)
        Friend ReadOnly List As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As T
            Get
                Return List(Index - 1)
            End Get
        End Property
    End Class

    Public Class ListGallery
        Public ReadOnly Property ListTemplates As New ItemList(Of ListTemplate)

        Public Sub New()
            For i As Integer = 1 To 7
                ListTemplates.List.Add(New ListTemplate)
            Next
        End Sub
    End Class

    Public Class ListTemplate
    End Class

    Public Class Documents
        Friend ReadOnly List As New List(Of Document)
        Friend Active As Document

        ''' <summary>Opens a template file (format at the top of this file).</summary>
        Public Function Open(FileName As Object) As Document
            Dim doc As New Document(Me)
            doc.Load(CStr(FileName))
            Return Opened(doc)
        End Function

        Private Function Opened(doc As Document) As Document
            List.Add(doc)
            Active = doc
            Return doc
        End Function

        Friend Sub Closed(doc As Document)
            List.Remove(doc)
            Active = If(List.Count > 0, List(List.Count - 1), Nothing)
        End Sub
    End Class

    Public Class Document
        Private ReadOnly owner As Documents
        Public ReadOnly Property Styles As New Styles
        Public ReadOnly Property Tables As Tables
        Public ReadOnly Property TablesOfContents As TablesOfContents
        Friend ReadOnly Main, Header, Footer As Story
        Friend Current As Story
        Friend ReadOnly Window As Window
        Friend ReadOnly Selection As Selection

        Friend Sub New(owner As Documents)
            Me.owner = owner
            Main = New Story(Styles("Normal"))
            Header = New Story(Styles("Normal"))
            Footer = New Story(Styles("Normal"))
            Current = Main
            Window = New Window(Me)
            Selection = New Selection(Me)
            Tables = New Tables(Me)
            TablesOfContents = New TablesOfContents(Me)
        End Sub

        Friend Sub Load(path As String)
            Dim story As Story = Main
            For Each line As String In File.ReadAllLines(path)
                Select Case line.Trim().ToLowerInvariant()
                    Case "[body]"
                        story = Main
                        Continue For
                    Case "[header]"
                        story = Header
                        Continue For
                    Case "[footer]"
                        story = Footer
                        Continue For
                End Select
                Dim bar As Integer = line.IndexOf("|"c)
                Dim style As Style = Styles(If(bar < 0, "Normal", line.Substring(0, bar)))
                Dim text As String = line.Substring(bar + 1)
                Do While text <> ""
                    Dim open As Integer = text.IndexOf("{"c)
                    Dim close As Integer = If(open < 0, -1, text.IndexOf("}"c, open))
                    If close < 0 Then
                        story.Append(New Run(text, New Font))
                        Exit Do
                    End If
                    If open > 0 Then story.Append(New Run(text.Substring(0, open), New Font))
                    story.Append(New Field(story, text.Substring(open + 1, close - open - 1)))
                    text = text.Substring(close + 1)
                Loop
                story.Append(New Paragraph(style))
            Next
        End Sub

        Public Function Range(Start As Integer, [End] As Integer) As Word.Range
            Return New Word.Range(Main, Start, [End])
        End Function

        Public Sub SaveAs(FileName As String)
            File.WriteAllText(FileName, New RtfWriter(Me).Write(), Encoding.ASCII)
        End Sub

        ''' <summary>Closes without saving; SaveAs is what writes the file.</summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            owner.Closed(Me)
        End Sub
    End Class

    Public Class Window
        Public ReadOnly Property View As View

        Friend Sub New(doc As Document)
            View = New View(doc)
        End Sub

        ''' <summary>A window here has one pane: itself.</summary>
        Public ReadOnly Property ActivePane As Window
            Get
                Return Me
            End Get
        End Property
    End Class

    Public Class View
        Private ReadOnly doc As Document
        Private _seekView As Integer
        Public Property [Type] As Integer = 3
        Public Property ShowFieldCodes As Boolean

        Friend Sub New(doc As Document)
            Me.doc = doc
        End Sub

        ''' <summary>9 (wdSeekCurrentPageHeader) and 10 (wdSeekCurrentPageFooter) choose the header and
        ''' footer, 0 (wdSeekMainDocument) the body; the selection goes to the end of that story.</summary>
        Public Property SeekView As Integer
            Get
                Return _seekView
            End Get
            Set(value As Integer)
                _seekView = value
                doc.Current = If(value = 9, doc.Header, If(value = 10, doc.Footer, doc.Main))
                doc.Current.Select(doc.Current.LastIndex, doc.Current.LastIndex)
            End Set
        End Property
    End Class

    ''' <summary>One story's items and its selection, from SelStart up to (not including) SelEnd.</summary>
    Friend Class Story
        Friend ReadOnly Items As New List(Of Object)
        Friend SelStart, SelEnd As Integer

        Friend Sub New(normal As Style)
            Items.Add(New Paragraph(normal))
        End Sub

        ''' <summary>The position of the story's last paragraph mark.</summary>
        Friend ReadOnly Property LastIndex As Integer
            Get
                Return Items.Count - 1
            End Get
        End Property

        ''' <summary>The mark of the paragraph the selection ends in.</summary>
        Friend ReadOnly Property Mark As Paragraph
            Get
                Return MarkAt(SelEnd)
            End Get
        End Property

        Friend Function MarkAt(index As Integer) As Paragraph
            For i As Integer = index To LastIndex
                If TypeOf Items(i) Is Paragraph Then Return DirectCast(Items(i), Paragraph)
            Next
            Return Nothing
        End Function

        Friend Sub [Select](start As Integer, [end] As Integer)
            SelStart = start
            SelEnd = [end]
        End Sub

        ''' <summary>Inserts at a position; a selection boundary at or after it moves along.</summary>
        Friend Sub InsertAt(index As Integer, item As Object)
            Items.Insert(index, item)
            If SelStart >= index Then SelStart += 1
            If SelEnd >= index Then SelEnd += 1
        End Sub

        ''' <summary>Inserts at the selection's end and leaves the selection collapsed after it.</summary>
        Friend Sub Insert(item As Object)
            [Select](SelEnd, SelEnd)
            InsertAt(SelEnd, item)
        End Sub

        ''' <summary>Inserts before the story's last paragraph mark.</summary>
        Friend Sub Append(item As Object)
            InsertAt(LastIndex, item)
        End Sub

        Friend Sub Remove(item As Object)
            Dim index As Integer = Items.IndexOf(item)
            Items.RemoveAt(index)
            If SelStart > index Then SelStart -= 1
            If SelEnd > index Then SelEnd -= 1
        End Sub

        ''' <summary>Where a table or table of contents goes in for a position: at the start of a
        ''' paragraph, so text before it in the same paragraph is ended first.</summary>
        Friend Function BlockAt(index As Integer) As Integer
            If index > 0 AndAlso IsInline(Items(index - 1)) Then
                InsertAt(index, MarkAt(index).Copy())
                index += 1
            End If
            Return index
        End Function

        Friend Shared Function IsInline(item As Object) As Boolean
            Return TypeOf item Is Run OrElse TypeOf item Is Field OrElse TypeOf item Is InlineShape OrElse TypeOf item Is PageBreak
        End Function
    End Class

    ''' <summary>A paragraph mark: it ends the items before it and carries their paragraph's style.</summary>
    Friend Class Paragraph
        Friend Style As Style
        Friend Format As ParagraphFormat

        Friend Sub New(style As Style)
            ApplyStyle(style)
        End Sub

        Friend Sub ApplyStyle(style As Style)
            Me.Style = style
            Format = style.ParagraphFormat.Copy()
        End Sub

        Friend Function Copy() As Paragraph
            Return New Paragraph(Style) With {.Format = Format.Copy()}
        End Function
    End Class

    Friend Class Run
        Friend Text As String
        Friend ReadOnly Font As Font

        Friend Sub New(text As String, font As Font)
            Me.Text = text
            Me.Font = font
        End Sub
    End Class

    Friend Class PageBreak
    End Class

    Public Class Selection
        Private ReadOnly doc As Document
        Private _font As New Font
        Public ReadOnly Property Find As Find
        Public ReadOnly Property InlineShapes As InlineShapes

        Friend Sub New(doc As Document)
            Me.doc = doc
            Find = New Find(doc)
            InlineShapes = New InlineShapes(doc)
        End Sub

        Private ReadOnly Property Story As Story
            Get
                Return doc.Current
            End Get
        End Property

        ''' <summary>Character formatting for the text typed next; applying a style clears it.</summary>
        Public ReadOnly Property Font As Font
            Get
                Return _font
            End Get
        End Property

        Public Property Style As Object
            Get
                Return Story.Mark.Style
            End Get
            Set(value As Object)
                Story.Mark.ApplyStyle(doc.Styles.Named(value))
                _font = New Font
            End Set
        End Property

        Public ReadOnly Property ParagraphFormat As ParagraphFormat
            Get
                Return Story.Mark.Format
            End Get
        End Property

        Public ReadOnly Property Range As Word.Range
            Get
                Return New Word.Range(Story, Story.SelStart, Story.SelEnd)
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Story, Story.SelStart, Story.SelEnd)
            End Get
        End Property

        Public ReadOnly Property [End] As Integer
            Get
                Return Story.SelEnd
            End Get
        End Property

        ''' <summary>A line break (CR, LF or both) ends the paragraph; a form feed is a page break.</summary>
        Public Sub TypeText(Text As String)
            Text = Text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
            Dim start As Integer = 0
            For i As Integer = 0 To Text.Length
                If i < Text.Length AndAlso Text(i) <> ControlChars.Lf AndAlso Text(i) <> ControlChars.FormFeed Then Continue For
                If i > start Then Story.Insert(New Run(Text.Substring(start, i - start), Font.Copy()))
                If i < Text.Length Then
                    If Text(i) = ControlChars.Lf Then TypeParagraph() Else InsertBreak()
                End If
                start = i + 1
            Next
        End Sub

        ''' <summary>Ends the paragraph; the next one takes the style's NextParagraphStyle.</summary>
        Public Sub TypeParagraph()
            Dim mark As Paragraph = Story.Mark
            Story.Insert(mark.Copy())
            Dim nextStyle As Style = doc.Styles.Named(mark.Style.NextParagraphStyle)
            If nextStyle IsNot mark.Style Then mark.ApplyStyle(nextStyle)
        End Sub

        Public Sub WholeStory()
            Story.Select(0, Story.LastIndex)
        End Sub

        ''' <summary>Collapses the selection to its end, where WordDocWriter moves down from a whole
        ''' story (Unit 5, wdLine).</summary>
        Public Sub MoveDown(Optional Unit As Integer = 5, Optional Count As Integer = 1)
            Story.Select(Story.SelEnd, Story.SelEnd)
        End Sub

        ''' <summary>Collapses the selection to its start, where WordDocWriter moves left (Unit 2,
        ''' wdWord) from a found field to stand before it.</summary>
        Public Sub MoveLeft(Optional Unit As Integer = 1, Optional Count As Integer = 1)
            Story.Select(Story.SelStart, Story.SelStart)
        End Sub

        ''' <summary>Collapses the selection to its end (Unit 1, wdCharacter).</summary>
        Public Sub Move(Optional Unit As Integer = 1, Optional Count As Integer = 1)
            Story.Select(Story.SelEnd, Story.SelEnd)
        End Sub

        ''' <summary>Unit 6 (wdStory): to the story's end, extending the selection when Extend is 1.</summary>
        Public Sub EndKey(Optional Unit As Integer = 6, Optional Extend As Integer = 0)
            Story.Select(If(Extend = 1, Story.SelStart, Story.LastIndex), Story.LastIndex)
        End Sub

        ''' <summary>Type 7 (wdPageBreak).</summary>
        Public Sub InsertBreak(Optional Type As Integer = 7)
            Story.Insert(New PageBreak)
        End Sub
    End Class

    ''' <summary>Positions in a story (the Range WordDocWriter passes to Add calls).</summary>
    Public Class Range
        Friend ReadOnly Story As Story
        Friend ReadOnly Start, [End] As Integer
        Public ReadOnly Property ListFormat As New ListFormat

        Friend Sub New(story As Story, start As Integer, [end] As Integer)
            Me.Story = story
            Me.Start = start
            Me.End = [end]
        End Sub

        Public Sub InsertParagraphAfter()
            Story.InsertAt([End], Story.MarkAt([End]).Copy())
        End Sub
    End Class

    Public Class ListFormat
        ''' <summary>The stand-in keeps no list numbering: the paragraphs stay as typed.</summary>
        Public Sub ApplyListTemplate(ListTemplate As Object, Optional ContinuePreviousList As Object = Nothing, Optional ApplyTo As Object = Nothing)
        End Sub
    End Class

    ''' <summary>A piece of text of its own: a table cell's content or a field's code.</summary>
    Public Class TextRange
        Public Property Text As String = ""
        Public ReadOnly Property Font As New Font

        Public Sub InsertAfter(Text As String)
            Me.Text &= Text
        End Sub
    End Class

    ''' <summary>The fields within a selection, in story order.</summary>
    Public Class Fields
        Inherits ItemList(Of Field)

        Friend Sub New(story As Story, start As Integer, [end] As Integer)
            For i As Integer = start To [end] - 1
                If TypeOf story.Items(i) Is Field Then List.Add(DirectCast(story.Items(i), Field))
            Next
        End Sub

        ''' <summary>Type 33 (wdFieldPage), the one kind WordDocWriter adds, gives a PAGE field.</summary>
        Public Function Add(Range As Range, Optional Type As Object = Nothing, Optional Text As Object = Nothing, Optional PreserveFormatting As Object = Nothing) As Field
            If CInt(Type) <> 33 Then Throw New NotSupportedException("Only PAGE fields (33) can be added.")
            Dim field As New Field(Range.Story, " PAGE ")
            Range.Story.InsertAt(Range.Start, field)
            Return field
        End Function
    End Class

    Public Class Field
        Private ReadOnly story As Story
        Public ReadOnly Property Code As New TextRange

        Friend Sub New(story As Story, code As String)
            Me.story = story
            Me.Code.Text = code
        End Sub

        Public Sub Delete()
            story.Remove(Me)
        End Sub
    End Class

    Public Class Find
        Private ReadOnly doc As Document
        Public Property Text As String = ""
        Public ReadOnly Property Replacement As New Replacement
        Public Property Forward As Boolean = True
        Public Property Wrap As Integer
        Public Property Format As Boolean
        Public Property MatchCase As Boolean
        Public Property MatchWholeWord As Boolean
        Public Property MatchWildcards As Boolean
        Public Property MatchSoundsLike As Boolean
        Public Property MatchAllWordForms As Boolean

        Friend Sub New(doc As Document)
            Me.doc = doc
        End Sub

        ''' <summary>The stand-in searches by no formatting, so there is none to clear.</summary>
        Public Sub ClearFormatting()
        End Sub

        ''' <summary>Looks for Text from the selection's end onwards, and on from the story's start
        ''' when Wrap is 1 (wdFindContinue): in typed text, and in field codes while they are shown.
        ''' What it finds becomes the selection.</summary>
        Public Function Execute() As Boolean
            Dim story As Story = doc.Current
            Dim how As StringComparison = If(MatchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            For k As Integer = 0 To story.Items.Count - 1
                Dim i As Integer = story.SelEnd + k
                If i >= story.Items.Count Then
                    If Wrap <> 1 Then Return False
                    i -= story.Items.Count
                End If
                Dim field As Field = TryCast(story.Items(i), Field)
                Dim run As Run = TryCast(story.Items(i), Run)
                If field IsNot Nothing AndAlso doc.Window.View.ShowFieldCodes AndAlso field.Code.Text.IndexOf(Text, how) >= 0 Then
                    story.Select(i, i + 1)
                    Return True
                ElseIf run IsNot Nothing AndAlso run.Text.IndexOf(Text, how) >= 0 Then
                    ' The run is split so that what was found is a run of its own.
                    Dim at As Integer = run.Text.IndexOf(Text, how)
                    story.InsertAt(i + 1, New Run(run.Text.Substring(at + Text.Length), run.Font.Copy()))
                    story.InsertAt(i + 1, New Run(run.Text.Substring(at, Text.Length), run.Font.Copy()))
                    run.Text = run.Text.Substring(0, at)
                    story.Select(i + 1, i + 2)
                    Return True
                End If
            Next
            Return False
        End Function
    End Class

    Public Class Replacement
        Public Property Text As String = ""
    End Class

    Public Class InlineShapes
        Private ReadOnly doc As Document

        Friend Sub New(doc As Document)
            Me.doc = doc
        End Sub

        ''' <summary>The picture is read now, so its file may go before the document is saved.</summary>
        Public Function AddPicture(FileName As String, Optional LinkToFile As Object = False, Optional SaveWithDocument As Object = True) As InlineShape
            Dim shape As New InlineShape(FileName)
            doc.Current.Insert(shape)
            Return shape
        End Function
    End Class

    ''' <summary>An embedded PNG or EMF picture.</summary>
    Public Class InlineShape
        Friend ReadOnly Data As Byte()
        Friend ReadOnly Blip As String
        Friend ReadOnly Width, Height As Integer

        Friend Sub New(fileName As String)
            Data = File.ReadAllBytes(fileName)
            If Data.Length > 24 AndAlso Encoding.ASCII.GetString(Data, 1, 3) = "PNG" Then
                ' The IHDR chunk gives the size in pixels, shown at 96 dpi (15 twips a pixel).
                Dim w As Integer = CInt(Data(16)) << 24 Or CInt(Data(17)) << 16 Or CInt(Data(18)) << 8 Or Data(19)
                Dim h As Integer = CInt(Data(20)) << 24 Or CInt(Data(21)) << 16 Or CInt(Data(22)) << 8 Or Data(23)
                Blip = "\pngblip\picw" & w & "\pich" & h
                Width = w * 15
                Height = h * 15
            ElseIf Data.Length > 44 AndAlso Encoding.ASCII.GetString(Data, 40, 4) = " EMF" Then
                ' The header's frame gives the size in hundredths of a millimetre.
                Dim w As Integer = BitConverter.ToInt32(Data, 32) - BitConverter.ToInt32(Data, 24)
                Dim h As Integer = BitConverter.ToInt32(Data, 36) - BitConverter.ToInt32(Data, 28)
                Blip = "\emfblip\picw" & w & "\pich" & h
                Width = CInt(w * 1440L \ 2540)
                Height = CInt(h * 1440L \ 2540)
            Else
                Throw New IOException(fileName & " is neither a PNG nor an EMF picture.")
            End If
            ' A picture wider than the page is shrunk to the text width, as Word does.
            If Width > RtfWriter.TextWidth Then
                Height = CInt(CLng(Height) * RtfWriter.TextWidth \ Width)
                Width = RtfWriter.TextWidth
            End If
        End Sub
    End Class

    Public Class Tables
        Private ReadOnly doc As Document

        Friend Sub New(doc As Document)
            Me.doc = doc
        End Sub

        Public Function Add(Range As Range, NumRows As Integer, NumColumns As Integer) As Table
            Dim at As Integer = Range.Story.BlockAt(Range.Start)
            Dim table As New Table(doc, NumRows, NumColumns, Range.Story.MarkAt(at).Copy())
            Range.Story.InsertAt(at, table)
            Return table
        End Function
    End Class

    Public Class Table
        Private ReadOnly doc As Document
        Private _style As Style
        ''' <summary>The paragraph the table was added in: its cells' text takes this style and format.</summary>
        Friend ReadOnly CellParagraph As Paragraph
        Private ReadOnly cells(,) As Word.Cell
        Public ReadOnly Property Rows As New ItemList(Of Row)
        Public ReadOnly Property Columns As New ItemList(Of Column)

        Friend Sub New(doc As Document, rowCount As Integer, columnCount As Integer, cellParagraph As Paragraph)
            Me.doc = doc
            Me.CellParagraph = cellParagraph
            ReDim cells(rowCount - 1, columnCount - 1)
            For r As Integer = 1 To rowCount
                Rows.List.Add(New Row)
                For c As Integer = 1 To columnCount
                    cells(r - 1, c - 1) = New Word.Cell
                Next
            Next
            ' The columns share the text width evenly until SetWidth changes one.
            For c As Integer = 1 To columnCount
                Columns.List.Add(New Column With {.Width = RtfWriter.TextWidth / 20.0F / columnCount})
            Next
        End Sub

        ''' <summary>A table style; a styled table gets a border round every cell (Table Grid).</summary>
        Public Property Style As Object
            Get
                Return _style
            End Get
            Set(value As Object)
                _style = doc.Styles.Named(value)
            End Set
        End Property

        Public Function Cell(Row As Integer, Column As Integer) As Word.Cell
            Return cells(Row - 1, Column - 1)
        End Function
    End Class

    Public Class Row
        Public Property HeadingFormat As Boolean
    End Class

    Public Class Column
        Public Property Width As Single

        ''' <summary>Width in points; RulerStyle 0 (wdAdjustNone) leaves the other columns as they are.</summary>
        Public Sub SetWidth(ColumnWidth As Single, RulerStyle As Integer)
            Width = ColumnWidth
        End Sub
    End Class

    Public Class Cell
        Public ReadOnly Property Range As New TextRange
    End Class

    Public Class TablesOfContents
        Inherits ItemList(Of TableOfContents)
        Private ReadOnly doc As Document
        Public Property Format As Integer

        Friend Sub New(doc As Document)
            Me.doc = doc
        End Sub

        Public Function Add(Range As Range, Optional UseHeadingStyles As Boolean = True, Optional UpperHeadingLevel As Integer = 1,
                            Optional LowerHeadingLevel As Integer = 9, Optional RightAlignPageNumbers As Boolean = True,
                            Optional IncludePageNumbers As Boolean = True, Optional AddedStyles As String = "") As TableOfContents
            Dim toc As New TableOfContents(doc) With {.UseHeadingStyles = UseHeadingStyles, .UpperHeadingLevel = UpperHeadingLevel,
                .LowerHeadingLevel = LowerHeadingLevel, .RightAlignPageNumbers = RightAlignPageNumbers, .IncludePageNumbers = IncludePageNumbers}
            Range.Story.InsertAt(Range.Story.BlockAt(Range.Start), toc)
            List.Add(toc)
            toc.Update()
            Return toc
        End Function
    End Class

    Public Class TableOfContents
        Private ReadOnly doc As Document
        Friend UseHeadingStyles, RightAlignPageNumbers, IncludePageNumbers As Boolean
        Friend UpperHeadingLevel, LowerHeadingLevel As Integer
        ''' <summary>Level, heading text and page of each entry.</summary>
        Friend ReadOnly Entries As New List(Of Tuple(Of Integer, String, Integer))
        ''' <summary>1 (wdTabLeaderDots) puts dots before the page numbers.</summary>
        Public Property TabLeader As Integer

        Friend Sub New(doc As Document)
            Me.doc = doc
        End Sub

        ''' <summary>Collects the body's paragraphs in the styles Heading n, n from UpperHeadingLevel
        ''' to LowerHeadingLevel, each with its page counted by the page breaks before it.</summary>
        Public Sub Update()
            Entries.Clear()
            Dim page As Integer = 1
            Dim text As New StringBuilder
            For Each item As Object In doc.Main.Items
                If TypeOf item Is PageBreak Then
                    page += 1
                ElseIf TypeOf item Is Run Then
                    text.Append(DirectCast(item, Run).Text)
                ElseIf TypeOf item Is Paragraph Then
                    Dim level As Integer = DirectCast(item, Paragraph).Style.HeadingLevel
                    If UseHeadingStyles AndAlso level >= UpperHeadingLevel AndAlso level <= LowerHeadingLevel Then
                        Entries.Add(Tuple.Create(level, text.ToString(), page))
                    End If
                    text.Clear()
                End If
            Next
        End Sub
    End Class

    Public Class Styles
        Friend ReadOnly List As New List(Of Style)

        ''' <summary>The built-in styles: Normal, Heading 1-4, TOC 1-4 and the table style Table Grid.</summary>
        Friend Sub New()
            Dim normal As New Style("Normal", Font.Plain(), New ParagraphFormat) With {.BaseStyle = ""}
            List.Add(normal)
            Dim sizes As Integer() = {16, 14, 13, 12}
            For n As Integer = 1 To 4
                Dim heading As New Style("Heading " & n, normal.Font.Copy(), New ParagraphFormat)
                heading.Font.Name = "Arial"
                heading.Font.Bold = True
                heading.Font.Size = sizes(n - 1)
                List.Add(heading)
            Next
            For n As Integer = 1 To 4
                List.Add(New Style("TOC " & n, normal.Font.Copy(), New ParagraphFormat With {.LeftIndent = (n - 1) * 12}))
            Next
            List.Add(New Style("Table Grid", normal.Font.Copy(), New ParagraphFormat) With {.IsTableStyle = True})
        End Sub

        ''' <summary>Raises for a name the document does not have, as Word does.</summary>
        Default Public ReadOnly Property Item(Index As String) As Style
            Get
                Dim style As Style = Lookup(Index)
                If style Is Nothing Then Throw New ArgumentException("The style """ & Index & """ does not exist.")
                Return style
            End Get
        End Property

        Public Function Add(Name As String) As Style
            If Lookup(Name) IsNot Nothing Then Throw New ArgumentException("The style """ & Name & """ already exists.")
            Dim style As New Style(Name, List(0).Font.Copy(), List(0).ParagraphFormat.Copy()) With {.NextParagraphStyle = Name}
            List.Add(style)
            Return style
        End Function

        Friend Function Lookup(name As String) As Style
            Return List.Find(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>A style given as a Style or by name.</summary>
        Friend Function Named(value As Object) As Style
            If TypeOf value Is Style Then Return DirectCast(value, Style)
            Return Item(CStr(value))
        End Function
    End Class

    Public Class Style
        Friend ReadOnly Name As String
        Friend IsTableStyle As Boolean
        Public Property AutomaticallyUpdate As Boolean
        Public Property BaseStyle As Object = "Normal"
        Public Property NextParagraphStyle As Object = "Normal"
        Public ReadOnly Property Font As Font
        Public ReadOnly Property ParagraphFormat As ParagraphFormat

        Friend Sub New(name As String, font As Font, format As ParagraphFormat)
            Me.Name = name
            Me.Font = font
            ParagraphFormat = format
        End Sub

        ''' <summary>n for the styles Heading n, else 0.</summary>
        Friend ReadOnly Property HeadingLevel As Integer
            Get
                Dim level As Integer
                If Name.StartsWith("Heading ", StringComparison.OrdinalIgnoreCase) AndAlso Integer.TryParse(Name.Substring(8), level) Then Return level
                Return 0
            End Get
        End Property
    End Class

    ''' <summary>Character formatting. A value left Nothing is not set here: the style's applies.
    ''' Sizes are in points, Color is a BGR number (-16777216 is wdColorAutomatic).</summary>
    Public Class Font
        Public Property Name As Object
        Public Property Size As Object
        Public Property Bold As Object
        Public Property Italic As Object
        Public Property Underline As Object
        Public Property Color As Object
        Public Property Strikethrough As Object
        Public Property DoubleStrikeThrough As Object
        Public Property Outline As Object
        Public Property Emboss As Object
        Public Property Shadow As Object
        Public Property Hidden As Object
        Public Property SmallCaps As Object
        Public Property AllCaps As Object
        Public Property Engrave As Object
        Public Property Superscript As Object
        Public Property Subscript As Object
        Public Property Scaling As Object
        Public Property Kerning As Object
        Public Property Animation As Object

        Friend Function Copy() As Font
            Return DirectCast(MemberwiseClone(), Font)
        End Function

        ''' <summary>The Normal style's font.</summary>
        Friend Shared Function Plain() As Font
            Return New Font With {.Name = "Times New Roman", .Size = 12, .Bold = False, .Italic = False, .Underline = 0,
                .Color = -16777216, .Strikethrough = False, .DoubleStrikeThrough = False, .Outline = False, .Emboss = False,
                .Shadow = False, .Hidden = False, .SmallCaps = False, .AllCaps = False, .Engrave = False, .Superscript = False,
                .Subscript = False, .Scaling = 100, .Kerning = 0, .Animation = 0}
        End Function
    End Class

    ''' <summary>Alignment 0 left, 1 centre, 2 right, 3 justified; indents in points.</summary>
    Public Class ParagraphFormat
        Public Property Alignment As Integer
        Public Property LeftIndent As Single
        Public Property FirstLineIndent As Single

        Friend Function Copy() As ParagraphFormat
            Return DirectCast(MemberwiseClone(), ParagraphFormat)
        End Function
    End Class

    ''' <summary>Writes a document as RTF on a Letter page with 1-inch margins.</summary>
    Friend Class RtfWriter
        ''' <summary>The width between the margins, in twips.</summary>
        Friend Const TextWidth As Integer = 9360
        Private ReadOnly doc As Document
        Private ReadOnly paragraphStyles As List(Of Style)
        Private ReadOnly fonts As New List(Of String)
        Private ReadOnly colors As New List(Of Integer)

        Friend Sub New(doc As Document)
            Me.doc = doc
            paragraphStyles = doc.Styles.List.FindAll(Function(s) Not s.IsTableStyle)
        End Sub

        Friend Function Write() As String
            Dim body As New StringBuilder("\sectd")
            If doc.Header.Items.Count > 1 Then body.Append("{\header ").Append(StoryText(doc.Header)).Append("}")
            If doc.Footer.Items.Count > 1 Then body.Append("{\footer ").Append(StoryText(doc.Footer)).Append("}")
            body.Append(vbCrLf).Append(StoryText(doc.Main))

            Dim sheet As New StringBuilder("{\stylesheet")
            For Each style As Style In paragraphStyles
                sheet.Append("{\s" & StyleIndex(style) & Outline(style))
                Dim baseStyle As Style = doc.Styles.Lookup(CStr(style.BaseStyle))
                If baseStyle IsNot Nothing Then sheet.Append("\sbasedon" & StyleIndex(baseStyle))
                Dim nextStyle As Style = doc.Styles.Lookup(CStr(style.NextParagraphStyle))
                If nextStyle IsNot Nothing Then sheet.Append("\snext" & StyleIndex(nextStyle))
                sheet.Append(Para(style.ParagraphFormat) & Chars(style.Font, False) & " " & Escape(style.Name) & ";}" & vbCrLf)
            Next
            sheet.Append("}")

            Dim rtf As New StringBuilder("{\rtf1\ansi\ansicpg1252\deff0\uc1{\fonttbl")
            For i As Integer = 0 To fonts.Count - 1
                rtf.Append("{\f" & i & "\fnil " & Escape(fonts(i)) & ";}")
            Next
            rtf.Append("}" & vbCrLf & "{\colortbl;")
            For Each c As Integer In colors
                rtf.Append("\red" & (c And 255) & "\green" & (c >> 8 And 255) & "\blue" & (c >> 16 And 255) & ";")
            Next
            rtf.Append("}" & vbCrLf).Append(sheet)
            rtf.Append(vbCrLf & "\paperw12240\paperh15840\margl1440\margr1440\margt1440\margb1440" & vbCrLf)
            Return rtf.Append(body).Append("}").ToString()
        End Function

        Private Function StoryText(story As Story) As String
            Dim out As New StringBuilder
            Dim line As New StringBuilder
            For Each item As Object In story.Items
                If TypeOf item Is Run Then
                    Dim run As Run = DirectCast(item, Run)
                    line.Append(Group(run.Font, run.Text))
                ElseIf TypeOf item Is Field Then
                    line.Append("{\field{\*\fldinst " & Escape(DirectCast(item, Field).Code.Text) & "}{\fldrslt }}")
                ElseIf TypeOf item Is InlineShape Then
                    line.Append(Picture(DirectCast(item, InlineShape)))
                ElseIf TypeOf item Is PageBreak Then
                    line.Append("\page ")
                ElseIf TypeOf item Is Paragraph Then
                    Dim mark As Paragraph = DirectCast(item, Paragraph)
                    out.Append(ParagraphStart(mark.Style, mark.Format, "") & line.ToString() & "\par" & vbCrLf)
                    line.Clear()
                ElseIf TypeOf item Is Table Then
                    out.Append(TableText(DirectCast(item, Table)))
                ElseIf TypeOf item Is TableOfContents Then
                    out.Append(ContentsText(DirectCast(item, TableOfContents)))
                End If
            Next
            Return out.ToString()
        End Function

        Private Function TableText(table As Table) As String
            Dim out As New StringBuilder
            Dim border As String = If(table.Style Is Nothing, "", "\clbrdrt\brdrs\brdrw10\clbrdrl\brdrs\brdrw10\clbrdrb\brdrs\brdrw10\clbrdrr\brdrs\brdrw10")
            Dim cellStart As String = ParagraphStart(table.CellParagraph.Style, table.CellParagraph.Format, "\intbl")
            For r As Integer = 1 To table.Rows.Count
                out.Append("\trowd\trgaph108\trleft0" & If(table.Rows(r).HeadingFormat, "\trhdr", ""))
                Dim x As Integer = 0
                For c As Integer = 1 To table.Columns.Count
                    x += Twips(table.Columns(c).Width)
                    out.Append(border & "\cellx" & x)
                Next
                out.Append(vbCrLf)
                For c As Integer = 1 To table.Columns.Count
                    Dim range As TextRange = table.Cell(r, c).Range
                    out.Append(cellStart & Group(range.Font, range.Text) & "\cell" & vbCrLf)
                Next
                out.Append("\row" & vbCrLf)
            Next
            Return out.ToString()
        End Function

        Private Function ContentsText(toc As TableOfContents) As String
            Dim out As New StringBuilder("{\field{\*\fldinst TOC")
            If toc.UseHeadingStyles Then out.Append(" \\o """ & toc.UpperHeadingLevel & "-" & toc.LowerHeadingLevel & """")
            If Not toc.IncludePageNumbers Then out.Append(" \\n")
            out.Append("}{\fldrslt " & vbCrLf)
            Dim tabs As String = If(toc.RightAlignPageNumbers, "\tqr" & If(toc.TabLeader = 1, "\tldot", "") & "\tx" & TextWidth, "")
            For Each entry As Tuple(Of Integer, String, Integer) In toc.Entries
                Dim style As Style = If(doc.Styles.Lookup("TOC " & entry.Item1), paragraphStyles(0))
                out.Append(ParagraphStart(style, style.ParagraphFormat, tabs) & Escape(entry.Item2))
                If toc.IncludePageNumbers Then out.Append("\tab " & entry.Item3)
                out.Append("\par" & vbCrLf)
            Next
            Return out.Append("}}" & vbCrLf).ToString()
        End Function

        Private Function Picture(shape As InlineShape) As String
            Dim out As New StringBuilder("{\pict" & shape.Blip & "\picwgoal" & shape.Width & "\pichgoal" & shape.Height & vbCrLf)
            For i As Integer = 0 To shape.Data.Length - 1 Step 64
                out.Append(BitConverter.ToString(shape.Data, i, Math.Min(64, shape.Data.Length - i)).Replace("-", "") & vbCrLf)
            Next
            Return out.Append("}").ToString()
        End Function

        ''' <summary>Text with its own character formatting, as an RTF group.</summary>
        Private Function Group(font As Font, text As String) As String
            Dim formatting As String = Chars(font, True)
            Return "{" & formatting & If(formatting = "", "", " ") & Escape(text) & "}"
        End Function

        Private Function ParagraphStart(style As Style, format As ParagraphFormat, extra As String) As String
            Return "\pard\plain" & extra & "\s" & StyleIndex(style) & Outline(style) & Para(format) & Chars(style.Font, False) & " "
        End Function

        Private Function StyleIndex(style As Style) As Integer
            Return Math.Max(0, paragraphStyles.IndexOf(style))
        End Function

        Private Shared Function Outline(style As Style) As String
            Return If(style.HeadingLevel > 0, "\outlinelevel" & (style.HeadingLevel - 1), "")
        End Function

        Private Shared Function Para(format As ParagraphFormat) As String
            Dim alignments As String() = {"\ql", "\qc", "\qr", "\qj"}
            Return If(format.Alignment >= 0 AndAlso format.Alignment <= 3, alignments(format.Alignment), "\ql") &
                "\li" & Twips(format.LeftIndent) & "\fi" & Twips(format.FirstLineIndent)
        End Function

        ''' <summary>A style's font, written after \plain, needs only what it turns on; a run's own
        ''' formatting also says what it turns off.</summary>
        Private Function Chars(font As Font, direct As Boolean) As String
            Dim out As New StringBuilder
            Dim toggle = Sub(value As Object, onWord As String, offWord As String)
                             If value Is Nothing Then Return
                             If CBool(value) Then
                                 out.Append(onWord)
                             ElseIf direct Then
                                 out.Append(offWord)
                             End If
                         End Sub
            If font.Name IsNot Nothing Then out.Append("\f" & IndexIn(fonts, CStr(font.Name)))
            If font.Size IsNot Nothing Then out.Append("\fs" & CInt(CSng(font.Size) * 2))
            toggle(font.Bold, "\b", "\b0")
            toggle(font.Italic, "\i", "\i0")
            toggle(font.Underline, "\ul", "\ulnone")
            If font.Color IsNot Nothing AndAlso (direct OrElse CLng(font.Color) <> -16777216) Then
                out.Append("\cf" & If(CLng(font.Color) = -16777216, 0, IndexIn(colors, CInt(CLng(font.Color) And &HFFFFFF)) + 1))
            End If
            toggle(font.Strikethrough, "\strike", "\strike0")
            toggle(font.DoubleStrikeThrough, "\striked1", "\striked0")
            toggle(font.Outline, "\outl", "\outl0")
            toggle(font.Emboss, "\embo", "\embo0")
            toggle(font.Shadow, "\shad", "\shad0")
            toggle(font.Hidden, "\v", "\v0")
            toggle(font.SmallCaps, "\scaps", "\scaps0")
            toggle(font.AllCaps, "\caps", "\caps0")
            toggle(font.Engrave, "\impr", "\impr0")
            If font.Superscript IsNot Nothing AndAlso CBool(font.Superscript) Then
                out.Append("\super")
            ElseIf font.Subscript IsNot Nothing AndAlso CBool(font.Subscript) Then
                out.Append("\sub")
            ElseIf direct AndAlso (font.Superscript IsNot Nothing OrElse font.Subscript IsNot Nothing) Then
                out.Append("\nosupersub")
            End If
            If font.Scaling IsNot Nothing AndAlso (direct OrElse CInt(font.Scaling) <> 100) Then out.Append("\charscalex" & CInt(font.Scaling))
            If font.Kerning IsNot Nothing AndAlso (direct OrElse CSng(font.Kerning) <> 0) Then out.Append("\kerning" & CInt(CSng(font.Kerning) * 2))
            If font.Animation IsNot Nothing AndAlso (direct OrElse CInt(font.Animation) <> 0) Then out.Append("\animtext" & CInt(font.Animation))
            Return out.ToString()
        End Function

        Private Shared Function IndexIn(Of T)(list As List(Of T), value As T) As Integer
            If Not list.Contains(value) Then list.Add(value)
            Return list.IndexOf(value)
        End Function

        Private Shared Function Twips(points As Single) As Integer
            Return CInt(points * 20)
        End Function

        ''' <summary>RTF text: braces and backslashes escaped, tabs and line breaks as control words,
        ''' other characters past ASCII as \u.</summary>
        Private Shared Function Escape(text As String) As String
            Dim out As New StringBuilder
            For Each c As Char In text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
                Select Case c
                    Case "\"c, "{"c, "}"c
                        out.Append("\"c).Append(c)
                    Case ControlChars.Tab
                        out.Append("\tab ")
                    Case ControlChars.Lf
                        out.Append("\line ")
                    Case Else
                        If AscW(c) >= 128 Then
                            out.Append("\u" & If(AscW(c) > 32767, AscW(c) - 65536, AscW(c)) & "?")
                        ElseIf AscW(c) >= 32 Then
                            out.Append(c)
                        End If
                End Select
            Next
            Return out.ToString()
        End Function
    End Class

End Namespace
