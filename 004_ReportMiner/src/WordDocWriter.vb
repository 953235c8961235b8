' Builds the report documentation as a Word document through late-bound COM automation of one
' shared Word instance. initialize picks the template, and initializeOutput opens it, swaps
' placeholder fields for report values, adds header and footer text for the default template, and
' writes the title page and table of contents. The write methods then type at the shared
' selection: headings, property lines, tables and preview images. saveOutput saves as .doc and
' quits Word, while abandonOutput closes without saving. Every write method relies on selection,
' actDoc and docTemplate having been set by initialize and initializeOutput.
Option Compare Text
Option Explicit On

Imports ObjectModel
Imports System.IO

''' <summary>
''' With Option Compare Text in force, every string comparison in this class ignores case. So the
''' "Default" template checks and the field-code matches in updateFieldsInSelection are
''' case-insensitive.
''' </summary>
Public Class WordDocWriter
    Inherits ReportWriter

    ''' <summary>
    ''' Shared by every instance of the writer. It is created only while Nothing, so after
    ''' saveOutput or cleanup quits and clears it, the next setWordApplication call starts a fresh
    ''' Word process.
    ''' </summary>
    Private Shared wordApplication As Object
    ''' <summary>
    ''' Word's selection for the open document, captured in initializeOutput. All typing goes
    ''' through it, so each write method continues wherever the previous one left the cursor.
    ''' </summary>
    Private selection As Object
    Private actDoc As Object
    ''' <summary>
    ''' Half an inch converted to points by Word; at 72 points per inch this is 36. It is used for
    ''' hanging indents.
    ''' </summary>
    Private halfInchIndent As Double
    Private docTemplate As DocumentTemplate
    Private isInEvalMode As Boolean
    ''' <summary>
    ''' The table built by setColumnLayout, filled by writeColumnData and released by
    ''' doneWritingColumnData.
    ''' </summary>
    Private currentTable As Object
    Private _writertype As String
    Private printDateTime As String

    Friend Overrides Sub initialize(ByVal writerConfig As WriterConfig, ByVal isInEvalMode As Boolean)
        ' Me is needed because the parameter has the same name. The field takes its value from
        ' RMConfig.isDemo.
        Me.isInEvalMode = RMConfig.isDemo

        'if we don't have an instance of word, get one
        setWordApplication()

        'figure out which template we are going to use
        If RMConfig.OutputTemplate <> Nothing Then
            docTemplate = TemplateHelper.getDocumentTemplate(RMConfig.OutputTemplate)
        Else
            docTemplate = TemplateHelper.getDefaultDocTemplate()
        End If

    End Sub

    Private Sub setWordApplication()
        'if we don't have an instance of word, get one
        If wordApplication Is Nothing Then
            ' Screen updating and the as-you-type spelling and grammar checks are switched off
            ' only when the process is created; an existing instance keeps whatever settings it
            ' already has.
            wordApplication = CreateObject("Word.Application")

            wordApplication.screenupdating = False
            wordApplication.Options.CheckSpellingAsYouType = False
            wordApplication.Options.CheckGrammarWithSpelling = False
        End If

        'do word stuff
        halfInchIndent = CDbl(wordApplication.InchesToPoints(0.5))

    End Sub


    ''' <summary>
    ''' Uses the selection field, so it must run after initializeOutput has captured it. It returns
    ''' the view to the main document at the end so that later typing lands in the body.
    ''' </summary>
    Private Sub setDefaultHeaderFooter(ByVal report As RMReport)
        'set up the print date and report file info in the header
        wordApplication.ActiveWindow.ActivePane.View.Type = 3   ' 3 = wdPrintView
        With wordApplication.Selection
            wordApplication.ActiveWindow.ActivePane.View.SeekView = 9       ' wdSeekCurrentPageHeader = 9
            selection.font.Bold = True

            .TypeText("Report File: " & report.name & ", revision number " & report.Statistics.revisionNumber)
            ' FileDateTime gives the file's last-write time in 12-hour format with AM/PM. The
            ' ReportDateTime placeholder, by contrast, uses the creation time in 24-hour format.
            .TypeText(vbCrLf & "Report File DateTime: " & Format(FileDateTime(report.FilePath), "dd-MMM-yyyy hh:mm:ss tt") & vbCrLf)

            wordApplication.ActiveWindow.ActivePane.View.SeekView = 10      ' wdSeekCurrentPageFooter = 10
            .TypeText("Report Miner, Version 5.1" & vbTab & vbTab & "Page ")
            ' The field is added at the cursor right after the "Page " label. Typing then
            ' continues after the field.
            Dim fieldRange = wordApplication.Selection.Range
            wordApplication.Selection.Fields.Add(fieldRange, 33, Nothing, Nothing)
            .TypeText(vbCrLf & "Printed " & Format(Now, "dd-MMM-yyyy hh:mm:ss tt"))
            selection.font.Bold = False
        End With

        wordApplication.ActiveWindow.ActivePane.View.SeekView = 0       ' wdSeekMainDocument = 0
    End Sub


    Protected Overrides Sub initializeOutput(ByVal report As RMReport, ByVal writerConfig As WriterConfig)

        'if we don't have an instance of word, get one
        setWordApplication()

        'open our selected template as the new document
        wordApplication.Documents.Open(docTemplate.templatePath)

        ' Both are captured right after Open, because setPropertyTitleFontStyle and every later
        ' write use them.
        selection = wordApplication.selection
        actDoc = wordApplication.activeDocument

        'set properties
        setPropertyTitleFontStyle(writerConfig)

        'should we update the date fields
        updateFieldsOnTemplate(report)

        'if its the default template, then setup the header
        If docTemplate.templateName = "Default" Then
            setDefaultHeaderFooter(report)
        End If


        'under certain condidtions we have to make sure we don't screw up our styles
        wordApplication.selection.WholeStory()
        ' Collapses the whole-story selection, so the normal style below applies at the cursor
        ' rather than restyling all the template text.
        wordApplication.selection.MoveDown(Unit:=5, Count:=1)
        selection.style = docTemplate.normalStyleName

        writeDocumentHeader(report.SummaryInfo.title, writerConfig)
    End Sub


    ''' <summary>
    ''' Replaces placeholder fields in the body, then in the current page header, then in the
    ''' footer. Field codes are shown while this runs so that Code.text can be read and matched. The
    ''' user's ShowFieldCodes setting is restored at the end.
    ''' </summary>
    Private Sub updateFieldsOnTemplate(ByVal report As RMReport)
        Dim showFieldCodes As Boolean

        'before we do  anything else we need to find any fields on the template and change
        'them to references that we want
        showFieldCodes = wordApplication.ActiveWindow.View.ShowFieldCodes

        'now do the stuff
        wordApplication.ActiveWindow.View.ShowFieldCodes = True
        wordApplication.selection.WholeStory()
        updateFieldsInSelection(report)

        wordApplication.ActiveWindow.View.Type = 3      'wdPrintView
        wordApplication.ActiveWindow.View.SeekView = 9      'wdSeekCurrentPageHeader
        wordApplication.selection.WholeStory()
        updateFieldsInSelection(report)

        wordApplication.ActiveWindow.View.SeekView = 10     'wdSeekCurrentPageFooter
        wordApplication.selection.WholeStory()
        updateFieldsInSelection(report)

        wordApplication.ActiveWindow.View.SeekView = 0       'wdSeekMainDocument
        wordApplication.selection.WholeStory()

        wordApplication.selection.MoveDown(Unit:=5, Count:=1)
        wordApplication.ActiveWindow.View.ShowFieldCodes = showFieldCodes
    End Sub

    ''' <summary>
    ''' Field codes must match exactly, including the surrounding spaces; unmatched fields are left
    ''' alone.
    ''' </summary>
    Private Sub updateFieldsInSelection(ByVal report As RMReport)
        Dim selectedField

        Dim fieldCounter As Long = 1
        ' Count is re-read on every pass because each replacement deletes a field. Example: with
        ' fields [ReportName, X], index 1 is replaced and the counter drops to 0, then rises to 1.
        ' X has now moved into index 1 and is checked next, not skipped.
        Do While fieldCounter <= wordApplication.selection.fields.Count
            selectedField = wordApplication.selection.fields(fieldCounter)

            Select Case selectedField.Code.text
                Case " ReportName "
                    replaceField(selectedField, report.name)
                    fieldCounter -= 1
                Case " ReportDateTime "
                    replaceField(selectedField, Format(My.Computer.FileSystem.GetFileInfo(report.FilePath).CreationTime(), "dd-MMM-yyyy HH:mm:ss"))
                    fieldCounter -= 1
                Case " ReportRevision "
                    replaceField(selectedField, report.Statistics.revisionNumber)
                    fieldCounter -= 1
            End Select

            ' replaceField moves the selection with Find and typing, so the whole story is
            ' re-selected. This keeps fields(fieldCounter) indexing the same collection on every
            ' pass.
            wordApplication.selection.WholeStory()
            fieldCounter += 1
        Loop
    End Sub

    ' replaces a field with a string of text
    Private Sub replaceField(ByVal [field] As Object, ByVal replacementString As String)
        ' A distinctive placeholder is written into the field code so that Find can locate this
        ' one field and land the cursor on it.
        Dim searchString As String = "RM-ReportName#!@#$"

        'make sure we are the only special search text
        [field].Code.text = searchString
        selectSearchText(searchString)
        ' Steps back from the found text so the value is typed beside the field. The field is then
        ' deleted, leaving only the typed value.
        wordApplication.selection.MoveLeft(Unit:=2, Count:=2)

        'now put in the info we want
        wordApplication.selection.TypeText(text:=replacementString)
        [field].Delete()
    End Sub


    ''' <summary>
    ''' Configures a plain, case-insensitive, non-wildcard search for the exact text. Execute
    ''' selects the match when found; otherwise the selection stays where it was.
    ''' </summary>
    Private Sub selectSearchText(ByVal searchString As String)
        Dim myFind As Object

        wordApplication.selection.Find.ClearFormatting()
        myFind = wordApplication.selection.Find
        myFind.text = searchString
        myFind.Replacement.text = ""
        myFind.Forward = True
        myFind.Wrap = 1
        myFind.Format = False
        myFind.MatchCase = False
        myFind.MatchWholeWord = False
        myFind.MatchWildcards = False
        myFind.MatchSoundsLike = False
        myFind.MatchAllWordForms = False
        myFind = Nothing
        wordApplication.selection.Find.Execute()
    End Sub


    Private Sub writeDocumentHeader(ByVal rptTitle As String, ByVal writerConfig As WriterConfig)

        ' The title page depends on the configured template name. The page break below depends on
        ' the loaded template's name, so the two can differ when the two names disagree.
        If writerConfig.outputTemplateName = "Default" Then
            wordApplication.selection.Range.ListFormat.ApplyListTemplate(wordApplication.ListGalleries(3).ListTemplates(5), True, 0)
            selection.style = docTemplate.normalStyleName
            selection.paragraphFormat.alignment = 1
            selection.font.Bold = True
            ' Nine blank lines push the centered bold title block down the first page.
            selection.typetext("" & vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine)

            selection.TypeText("Report Documentation")
            selection.TypeParagraph()
            ' A Nothing title falls back to "Main Report".
            If rptTitle IsNot Nothing Then
                selection.TypeText(rptTitle)
            Else
                selection.TypeText("Main Report")
            End If

            selection.TypeText("")
            selection.TypeParagraph()

            ' Reads RMConfig.isDemo directly, the same source as isInEvalMode.
            If RMConfig.isDemo Then
                selection.TypeText("")
                selection.TypeParagraph()
                selection.TypeText("Evaluation Copy")
                selection.TypeParagraph()
                selection.TypeText("Important - only 3 objects in each section are reported!")
                selection.TypeParagraph()
            End If

            selection.TypeText("")
            selection.TypeParagraph()

            selection.paragraphFormat.alignment = 0
            selection.font.Bold = False
        End If

        'start a new page
        If docTemplate.templateName = "Default" Then
            writeText(vbFormFeed)
        End If

        'add a table of contents
        If writerConfig.shouldShowTOC Then
            selection.style = docTemplate.tOCStyleName
            ' The table of contents is inserted as an empty range at the cursor and only draws
            ' levels 1 to 3 from heading styles. Its entries are filled when saveOutput updates
            ' it, after all headings have been written.
            actDoc.TablesOfContents.Add(actDoc.Range(selection.End, selection.End), _
                                        RightAlignPageNumbers:=True, UseHeadingStyles:=True, UpperHeadingLevel:=1, _
                                        LowerHeadingLevel:=3, IncludePageNumbers:=True, AddedStyles:="")

            ' Addresses the table of contents by index 1, which assumes it is the first one in the
            ' document.
            actDoc.TablesOfContents(1).TabLeader = 1
            actDoc.TablesOfContents.Format = 0
        End If

        writeText("")
    End Sub


    '##########################################################
    ' Purpose:
    ' this functions fixes a lot of problems that occur when a user sets the font style in the template
    ' by force setting some values on the app.
    '
    ' Specifically resolves a problem where a bold font style does not reset itself when following
    ' a bold style
    '##########################################################
    Private Sub setPropertyTitleFontStyle(ByVal writerConfig As WriterConfig)
        Dim propStyle As Object = Nothing
        Dim normalStyle As Object

        ' The name is fixed, so a template that already defines this style keeps its own
        ' formatting. Otherwise the style is created once per document.
        docTemplate.propertyTitleStyleName = "RM_Property_Title_Style"
        ' A failed lookup leaves propStyle as Nothing. That is what signals the style must be
        ' added.
        On Error Resume Next
        propStyle = wordApplication.activeDocument.styles.item(docTemplate.propertyTitleStyleName)
        On Error GoTo 0

        'if the style does not exist, add it
        If propStyle Is Nothing Then
            propStyle = actDoc.styles.Add(docTemplate.propertyTitleStyleName)
            propStyle.AutomaticallyUpdate = False
            propStyle.BaseStyle = ""
            propStyle.NextParagraphStyle = docTemplate.normalStyleName

            normalStyle = wordApplication.activeDocument.styles.item(docTemplate.normalStyleName)


            propStyle.paragraphFormat.alignment = normalStyle.paragraphFormat.alignment
            ' Gives a hanging indent: body text at one inch (72 points), first line at half an
            ' inch (72 − 36 = 36 points).
            propStyle.paragraphFormat.leftIndent = halfInchIndent * 2
            propStyle.paragraphFormat.firstLineIndent = -halfInchIndent
            normalStyle = Nothing

            ' Either copies the template's normal font attribute by attribute, or takes font name,
            ' style, size and color from the writer settings with all effects cleared.
            If writerConfig.shouldUseTemplate = True Then
                normalStyle = actDoc.styles.item(docTemplate.normalStyleName)
                propStyle.font.Name = normalStyle.font.Name
                propStyle.font.Italic = True
                propStyle.font.Bold = normalStyle.font.Bold
                propStyle.font.Size = normalStyle.font.Size
                propStyle.font.Color = normalStyle.font.Color

                propStyle.font.Underline = True     'IMPORTANT! - this string makes sure that the font.bold attribute is reset at the point where the text is printed
                propStyle.font.Strikethrough = normalStyle.font.Strikethrough
                propStyle.font.DoubleStrikeThrough = normalStyle.font.DoubleStrikeThrough
                propStyle.font.Outline = normalStyle.font.Outline
                propStyle.font.Emboss = normalStyle.font.Emboss
                propStyle.font.Shadow = normalStyle.font.Shadow
                propStyle.font.Hidden = normalStyle.font.Hidden
                propStyle.font.SmallCaps = normalStyle.font.SmallCaps
                propStyle.font.AllCaps = normalStyle.font.AllCaps
                propStyle.font.Engrave = normalStyle.font.Engrave
                propStyle.font.Superscript = normalStyle.font.Superscript
                propStyle.font.Subscript = normalStyle.font.Subscript
                propStyle.font.Scaling = normalStyle.font.Scaling
                propStyle.font.Kerning = normalStyle.font.Kerning
                propStyle.font.Animation = normalStyle.font.Animation
                normalStyle = Nothing
            Else
                propStyle.font.name = writerConfig.settingFontSettings.fontName
                propStyle.font.Italic = writerConfig.settingFontSettings.italic
                propStyle.font.Bold = writerConfig.settingFontSettings.bold
                propStyle.font.Size = writerConfig.settingFontSettings.size
                propStyle.font.Color = WordHelper.getWordColorValue(writerConfig.settingFontSettings.color)
                propStyle.font.Underline = 0            'IMPORTANT! - this string makes sure that the font.bold attribute is reset at the point where the text is printed
                propStyle.font.Strikethrough = False
                propStyle.font.DoubleStrikeThrough = False
                propStyle.font.Outline = False
                propStyle.font.Emboss = False
                propStyle.font.Shadow = False
                propStyle.font.Hidden = False
                propStyle.font.SmallCaps = False
                propStyle.font.AllCaps = False
                propStyle.font.Engrave = False
                propStyle.font.Superscript = False
                propStyle.font.Subscript = False
                propStyle.font.Scaling = 100
                propStyle.font.Kerning = 0
                propStyle.font.Animation = 0
            End If
        Else
            ' When the style already exists, the cursor is put into it.
            selection.style = docTemplate.propertyTitleStyleName
        End If
    End Sub


    Protected Overrides Sub setColumnLayout(ByVal tableName As String, ByVal numRows As Integer, ByVal headerCols() As String, Optional ByVal colWidths() As Integer = Nothing)
        Dim counter As Integer
        Dim docTable As Object

        'end the paragraph in prep for the table
        selection.style = docTemplate.tableFontStyle
        ' The style is applied both before and after the two moves, so the paragraph the table is
        ' anchored to carries the table font style.
        selection.Move(1)
        selection.Move(1)
        selection.style = docTemplate.tableFontStyle
        ' Clears indents and alignment left by hanging-indent text, so the table starts flush
        ' left.
        formatNewParagraph(0, 0, 0)

        ' Row 1 serves as the header. With numRows = 4 and three headings, the table has 4 rows by
        ' 3 columns, leaving 3 rows for data.
        currentTable = actDoc.tables.Add(actDoc.Range(selection.End, selection.End), numRows, headerCols.Count)

        currentTable.style = docTemplate.tableStyle
        docTable = currentTable

        For counter = 1 To headerCols.Count
            docTable.Cell(1, counter).Range.font.Bold = True
            docTable.Cell(1, counter).Range.InsertAfter(headerCols(counter - 1))
        Next counter

        ' Marks row 1 to repeat as the heading row when the table spans pages.
        docTable.Rows(1).HeadingFormat = True

        'set each column width
        If colWidths IsNot Nothing Then
            ' colWidths is zero-based while Word columns are one-based. More widths than columns
            ' would address a column that does not exist.
            For columnCounter As Integer = 0 To colWidths.Count - 1
                docTable.Columns(columnCounter + 1).SetWidth(ColumnWidth:=colWidths(columnCounter), RulerStyle:=0)
            Next columnCounter
        End If

        docTable = Nothing
    End Sub


    Protected Overrides Sub drawPreviewScreen(ByVal rpt As RMReport)
        Dim ImageNames As List(Of String)
        Dim x As Integer
        Try
            ' DocPath is concatenated directly, so it must end with a path separator.
            Directory.CreateDirectory(RMConfig.DocPath & "preview\")

            'create the previews
            ImageNames = PreviewGenerator.generatePreview(rpt, actDoc, RMConfig.DocPath & "preview\")

            'create the header
            writeSecondLevelHeader("Report Layout")
            selection.style = docTemplate.normalStyleName

            'add the previews
            For x = 0 To ImageNames.Count() - 1
                ' Each image is embedded rather than linked, so the preview files are no longer
                ' needed once inserted. This is why the Finally block deletes the folder.
                selection.InlineShapes.AddPicture(fileName:=ImageNames(x), LinkToFile:=False, SaveWithDocument:=True)

                'only do carriage return if not last one
                If (x + 1 < ImageNames.Count) Then
                    selection.TypeParagraph()
                End If
            Next
            selection.Move(1)
            selection.Range.InsertParagraphAfter()

            'insert a page break
            selection.InsertBreak(7)
            selection.Move(1)

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Runs whether or not previews succeeded, removing the folder and its contents
            ' recursively.
            If Directory.Exists(RMConfig.DocPath & "preview") Then
                Directory.Delete(RMConfig.DocPath & "preview", True)
            End If
        End Try
    End Sub


    Protected Overrides Sub writeColumnData(ByVal tableName As String, ByVal columnDataList() As String, ByVal rowCounter As Integer)
        For counter As Integer = 0 To columnDataList.Count - 1
            Dim colValue As String = columnDataList(counter)
            ' The row is offset by one past the header. rowCounter 0 would write into the header
            ' row, and 1 into the first row under it. InsertAfter appends to any text already in
            ' the cell.
            currentTable.Cell(rowCounter + 1, counter + 1).Range.InsertAfter(colValue)
            selection.font.Bold = False
        Next counter
    End Sub


    Protected Overrides Sub doneWritingColumnData()
        MoveToEndOfTable()
        currentTable = Nothing
    End Sub


    Private Sub formatNewParagraph(ByVal leftIndent As Long, ByVal firstLineIndent As Long, ByVal alignment As Long)

        With selection.paragraphFormat
            If .leftIndent <> leftIndent Then .leftIndent = leftIndent
            If .firstLineIndent <> firstLineIndent Then .firstLineIndent = firstLineIndent
            If .alignment <> alignment Then .alignment = alignment
        End With
    End Sub


    ''' <summary>
    ''' Moves the selection past the table and adds a paragraph. The indent is set so the body sits
    ''' at half an inch and the first line hangs back to zero.
    ''' </summary>
    Public Sub MoveToEndOfTable()
        selection.endKey(6, 1)
        selection.Move(1)
        selection.Range.InsertParagraphAfter()

        selection.paragraphFormat.leftIndent = halfInchIndent
        selection.paragraphFormat.firstLineIndent = -halfInchIndent
    End Sub

    ''' <summary>
    ''' Closes the document without saving but leaves Word running; cleanup quits the shared
    ''' instance.
    ''' </summary>
    Friend Overrides Sub abandonOutput()
        selection = Nothing

        If actDoc IsNot Nothing Then
            actDoc.close(False)
        End If

        actDoc = Nothing
    End Sub

    Friend Overrides Sub cleanup()
        If wordApplication IsNot Nothing Then
            wordApplication.quit()
            wordApplication = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The table of contents is updated only now, so it lists every heading written. Example:
    ''' "Sales.rpt" becomes DocPath &amp; "Sales.doc", and only the last dot counts, so "a.b.rpt"
    ''' gives "a.b.doc". A name with no dot makes Substring throw.
    ''' </summary>
    Protected Overrides Function saveOutput(ByVal writerConfig As WriterConfig, ByVal rptFileName As String) As String
        Dim docFileName As String

        'if we are showing the table of contents, fix it up
        If writerConfig.shouldShowTOC Then
            actDoc.TablesOfContents.item(1).Update()
        End If

        selection = Nothing
        docFileName = RMConfig.DocPath & rptFileName.Substring(0, rptFileName.LastIndexOf(".")) & ".doc"
        actDoc.SaveAs(docFileName)
        actDoc.close()
        actDoc = Nothing

        'Clean up
        If wordApplication IsNot Nothing Then
            wordApplication.quit()
            wordApplication = Nothing
        End If

        Return docFileName

    End Function

    Protected Overrides Sub writeFirstLevelHeader(ByVal text As String)
        ' Uses the same break code as the page break in drawPreviewScreen, so each first-level
        ' heading starts a new page.
        selection.insertBreak(7)
        selection.style = docTemplate.heading1StyleName
        selection.TypeText(text)
        selection.TypeParagraph()
    End Sub

    Protected Overrides Sub writeSecondLevelHeader(ByVal text As String)
        selection.style = docTemplate.heading2StyleName
        selection.TypeText(text)
        selection.TypeParagraph()
    End Sub


    Protected Overrides Sub writeThirdLevelHeader(ByVal text As String)
        selection.style = docTemplate.heading3StyleName
        selection.TypeText(text)
        selection.TypeParagraph()
    End Sub


    Protected Overrides Sub writeFourthLevelHeader(ByVal text As String)
        selection.style = docTemplate.heading4StyleName
        selection.Typetext(text)
        selection.TypeParagraph()
    End Sub


    Protected Overrides Sub writeAreaHeader()
        selection.Typetext("Area Header")
        selection.TypeParagraph()
    End Sub


    ''' <summary>
    ''' Bold is turned off only after TypeParagraph, so just the typed name is bold.
    ''' </summary>
    Protected Overrides Sub writeSubSectionName(ByVal value As String)
        selection.font.bold = True
        selection.Typetext(value)
        selection.TypeParagraph()
        selection.font.bold = False
    End Sub


    Protected Overrides Sub writeInnerSubSectionName(ByVal value As String)
        selection.font.underline = True
        selection.Typetext(value)
        selection.TypeParagraph()
        selection.font.underline = False
    End Sub

    ''' <summary>
    ''' The label is typed italic in the property-title style. Re-applying the style and clearing
    ''' italic and underline keeps the ": text" part plain on the same line. Normal style is then
    ''' restored for what follows.
    ''' </summary>
    Protected Overrides Sub writePropertySectionText(ByVal propSectionText As String, ByVal text As String)
        selection.style = docTemplate.propertyTitleStyleName
        selection.font.italic = True
        selection.TypeText(propSectionText)

        selection.style = docTemplate.propertyTitleStyleName
        selection.font.italic = False
        selection.font.underline = False
        selection.TypeText(": " & text)
        selection.TypeParagraph()
        selection.style = docTemplate.normalStyleName
    End Sub

    Protected Overrides Sub writePropertySectionText(ByVal spacerText As String, ByVal propSectionText As String, ByVal text As String)
        ' The spacer is typed before the style switch, so it keeps the style that was current.
        selection.TypeText(spacerText)
        selection.style = docTemplate.propertyTitleStyleName
        selection.font.italic = True
        selection.TypeText(propSectionText)

        selection.style = docTemplate.propertyTitleStyleName
        selection.font.italic = False
        selection.font.underline = False
        selection.TypeText(": " & text)
        selection.TypeParagraph()
        selection.style = docTemplate.normalStyleName
    End Sub

    Protected Overrides Sub writePropertySectionText(ByVal text As String)
        selection.style = docTemplate.propertyTitleStyleName
        selection.font.underline = False
        selection.font.italic = False
        selection.Typetext(text)
        selection.TypeParagraph()
        selection.style = docTemplate.normalStyleName
    End Sub


    Protected Overrides Sub writeText(ByVal value As String)
        selection.Typetext(value)
        selection.TypeParagraph()
    End Sub

    Protected Overrides Sub writeText(ByVal prop As String, ByVal value As String)
        ' No paragraph mark is added, so successive pairs build one line, for example "Width = 10,
        ' Height = 5, ". flushBuffer ends that line.
        selection.Typetext(prop & " = " & value & ", ")
    End Sub


    Protected Overrides Sub flushBuffer()
        selection.TypeParagraph()
    End Sub

    Public Overrides ReadOnly Property WriterType() As String
        Get
            WriterType = "Word Doc"
        End Get
    End Property
End Class
