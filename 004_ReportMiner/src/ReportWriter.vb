' Renders a parsed report model (an RMReport with its options, database objects, formulas, groups,
' sections and report objects) as a structured document, and leaves the concrete output format to
' subclasses that implement the abstract writing primitives. writeReport drives each run: it calls
' initializeOutput, writes the report-wide summary blocks once, walks the main report and then
' each subreport through writeRptDetails, and hands off to saveOutput for the saved path. Tables
' always follow the sequence setColumnLayout, writeColumnData for rows 1 to n, then
' doneWritingColumnData. Option Compare Text makes string comparisons such as the writer type test
' and the object kind Select Case case-insensitive.
Option Compare Text

Imports CrystalDecisions.ReportAppServer.ReportDefModel
Imports CrystalDecisions.ReportAppServer.DataDefModel
Imports ObjectModel

''' <summary>
''' Base for the output formats. A subclass supplies output setup, saving and abandoning, plus the
''' header, text, property and column-table primitives, while the shared methods here decide what
''' content is written and in what order.
''' </summary>
Public MustInherit Class ReportWriter

    ''' <summary>
    ''' Overridable so a subclass can report its own kind; writeReport compares this value with
    ''' "Database" to decide whether any document content is produced.
    ''' </summary>
    Public Overridable ReadOnly Property WriterType() As String
        Get
            Return _writertype
        End Get
    End Property

    Private _writertype As String

#Region "Abstract Methods/Subs"
    Friend MustOverride Sub initialize(ByVal writerConfig As WriterConfig, ByVal isInEvalMode As Boolean)

    'Common to all writers
    Protected MustOverride Sub initializeOutput(ByVal report As RMReport, ByVal writerConfig As WriterConfig)
    ''' <summary>
    ''' Called only after all content for the main report and its subreports is written, and only
    ''' for non-Database writers; its return value becomes writeReport's result.
    ''' </summary>
    Protected MustOverride Function saveOutput(ByVal writerConfig As WriterConfig, ByVal rptFileName As String) As String
    ''' <summary>
    ''' Called from writeReport's exception handler, so partly written output is discarded instead
    ''' of being saved.
    ''' </summary>
    Friend MustOverride Sub abandonOutput()
    Friend MustOverride Sub cleanup()

    'Output Formatting
    Protected MustOverride Sub writeFirstLevelHeader(ByVal text As String)
    ''' <summary>
    ''' Heading levels follow the report hierarchy: level one for the summary block and each report
    ''' name, level two for blocks such as Parameters, Groups and Sections, and level three for
    ''' Tables, Table Columns and each individual section.
    ''' </summary>
    Protected MustOverride Sub writeSecondLevelHeader(ByVal text As String)
    Protected MustOverride Sub writeThirdLevelHeader(ByVal text As String)
    Protected MustOverride Sub writeFourthLevelHeader(ByVal text As String)

    Protected MustOverride Sub writeAreaHeader()

    ''' <summary>
    ''' Sub-section names label blocks inside a header, such as Report Options or Group Filters; the
    ''' inner variant sits one level deeper, for each export format and each parameter's options.
    ''' </summary>
    Protected MustOverride Sub writeSubSectionName(ByVal value As String)
    Protected MustOverride Sub writeInnerSubSectionName(ByVal value As String)

    'Table Like Controls
    Protected MustOverride Sub setColumnLayout(ByVal tableName As String, ByVal numRows As Integer, ByVal headerCols() As String, Optional ByVal colWidths() As Integer = Nothing)
    ''' <summary>
    ''' Callers pass numRows to setColumnLayout as the item count plus one for the header row, then
    ''' number their data rows from 1 through rowCounter; every caller here passes the same
    ''' tableName to the layout call and to its rows.
    ''' </summary>
    Protected MustOverride Sub writeColumnData(ByVal tableName As String, ByVal colData() As String, ByVal rowCounter As Integer)
    ''' <summary>
    ''' Closes the table opened by setColumnLayout; every caller invokes it after its row loop, even
    ''' when the loop wrote no rows.
    ''' </summary>
    Protected MustOverride Sub doneWritingColumnData()
    ''' <summary>
    ''' The two-argument overload writes a name/value pair, and the single-argument one writes a
    ''' plain line; writeText("") is used throughout as a block separator.
    ''' </summary>
    Protected MustOverride Sub writeText(ByVal prop As String, ByVal value As String)
    Protected MustOverride Sub writeText(ByVal value As String)

    ''' <summary>
    ''' The (label, text) form writes a labelled property line, and the single-text form writes an
    ''' unlabelled one, which writeParagraphs prefixes with a tab to show nesting.
    ''' </summary>
    Protected MustOverride Sub writePropertySectionText(ByVal propSectionText As String, ByVal text As String)
    Protected MustOverride Sub writePropertySectionText(ByVal text As String)
    Protected MustOverride Sub writePropertySectionText(ByVal spacerText As String, ByVal propSectionText As String, ByVal text As String)

    ''' <summary>
    ''' Called at the end of writeArea and writeSection, which gives buffering subclasses a point to
    ''' emit each section's output.
    ''' </summary>
    Protected MustOverride Sub flushBuffer()

#End Region

#Region "Write Functions"

    ''' <summary>
    ''' Returns the path from saveOutput, an empty string for a writer whose type is Database (which
    ''' only runs initializeOutput), or Nothing when any step throws.
    ''' </summary>
    Friend Function writeReport(ByVal rmRpt As RMReport, ByVal writerConfig As WriterConfig, ByVal rptFileName As String) As String
        Dim rptSavePath As String = ""
        Try
            ' Compared under Option Compare Text, so any casing of Database takes the short path.
            If Me.WriterType <> "Database" Then

                ' Output setup precedes every header and text call on this path.
                initializeOutput(rmRpt, writerConfig)
                'Writing Report Summary Information
                writeFirstLevelHeader("Report Summary Information")
                ' Summary, statistics, options, print settings and export formats describe the
                ' top-level report only; the subreports below get their detail blocks but not
                ' these.
                writeRptSummaryInfo(rmRpt.SummaryInfo)
                writeRptStats(rmRpt.Statistics)
                writeRptOptionInfo(rmRpt.Options)
                writeRptPrintOptions(rmRpt.PrintOptions)
                writeExportFormats(rmRpt.ExportFormats)

                'Writing Report Details
                writeRptDetails(rmRpt)

                'subreports
                Dim subrpt As RMReport
                ' Subreports are written in collection order after the main report's sections and
                ' objects, each through the same detail sequence as the main report.
                For Each subrpt In rmRpt.SubReports
                    writeRptDetails(subrpt)
                Next

                ' Saving happens only after every report and subreport has been written; an
                ' exception before this point skips it.
                rptSavePath = saveOutput(writerConfig, rptFileName)

            Else
                ' A Database writer's work ends here, nothing is saved, and the function returns
                ' the initial empty path.
                initializeOutput(rmRpt, writerConfig)
            End If

        Catch ex As Exception
            ' The error is shown in a message box rather than rethrown, so callers learn of the
            ' failure only through the Nothing return.
            MsgBox(ex.Message)
            abandonOutput()
            ' Nothing distinguishes a failed write from the Database writer's empty-string result.
            rptSavePath = Nothing
        End Try

        Return rptSavePath
    End Function

    ''' <summary>
    ''' Writes one report's detail blocks in a fixed order: name, preview hook, record selection,
    ''' user formulas, parameters, groups, record sort, SQL, each database server with its tables
    ''' and columns, table links, running totals, then every section with its objects.
    ''' </summary>
    Private Sub writeRptDetails(ByVal rmRpt As RMReport)
        Dim sectionCount, thisAreaCounter, i, j, k As Integer
        Dim thisArea As RMArea
        Dim rmAreas As List(Of RMArea) = Nothing

        ' The heading falls back to the file path when the report has no title; see
        ' writeReportName.
        writeReportName(rmRpt.SummaryInfo.title, rmRpt.FilePath)

        ' Overridable hook. The base version writes nothing, so output appears at this point only
        ' in a subclass that overrides it.
        drawPreviewScreen(rmRpt)

        writeRecordSelectionFormula(rmRpt)
        writeFormulaFields(rmRpt.FormulaFields)
        writeParameterFields(rmRpt.ParameterFields)
        writeGroups(rmRpt.Groups)
        writeRecordSortFields(rmRpt.RecordSortFields)
        writeSQLQuery(rmRpt.Sql)

        'Writing Database objects
        For i = 0 To rmRpt.DBServers.Count - 1
            ' Each server block is followed directly by its tables and their columns, so several
            ' data sources stay grouped with their own tables.
            writeDatabase(rmRpt.DBServers(i))
            writeTables(rmRpt.DBServers(i).database)
            writeTableColumns(rmRpt.DBServers(i).database)
        Next

        writeTableLinks(rmRpt.TableLinks)

        writeRunningTotals(rmRpt.RunningTotalFields)

        'Sections
        rmAreas = rmRpt.Areas
        ' The Sections heading is written even for a report with no areas.
        writeSecondLevelHeader("Sections")

        ' Areas are walked in list order and then their sections; each section's summary table
        ' comes before the detailed block of each of its objects.
        For thisAreaCounter = 0 To rmAreas.Count - 1
            thisArea = rmAreas(thisAreaCounter)
            Dim thisSection As RMSection
            For j = 0 To thisArea.Sections.Count - 1
                thisSection = thisArea.Sections.Item(j)
                Me.writeSection(thisSection)
                sectionCount = thisSection.ReportObjects.Count
                For k = 0 To sectionCount - 1
                    Dim rptObject As RMRptObject = thisSection.ReportObjects(k)
                    ' k is the zero-based position within the section, the same value writeSection
                    ' puts in the ID column, so each detail header matches its table row.
                    writeRptObject(rptObject, k)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Values are concatenated directly onto labels, so a Nothing string member yields just the
    ''' label, and Booleans render as True or False.
    ''' </summary>
    Protected Sub writeRptSummaryInfo(ByVal rptSummInfo As RMSummaryInfo)
        'Writing Report Summary Information
        With rptSummInfo
            writeText("Title = " & .title)
            writeText("Author = " & .author)
            writeText("Keywords = " & .keywords)
            writeText("Subject = " & .subject)
            writeText("Comments = " & .comments)
            writeText("Save Preview Picture = " & .isSavingWithPreview)
            writeText("")
        End With
    End Sub

    ''' <summary>
    ''' Writes the saved-by, revision, edit-time, printed, created and saved values as their string
    ''' conversion gives them, followed by a blank separator line.
    ''' </summary>
    Protected Sub writeRptStats(ByVal rptStats As RMStatistics)
        With rptStats
            writeText("Last Saved By = " & .LastSavedBy)
            writeText("Revision Number = " & .revisionNumber)
            writeText("Total Edit Time = " & .TotalEditTime)
            writeText("Last Printed = " & .LastPrinted)
            writeText("Created  = " & .Created)
            writeText("Last Saved = " & .LastSaved)
            writeText("")
        End With
    End Sub

    ''' <summary>
    ''' Writes the report option flags and limits as Name = value lines under a Report Options
    ''' sub-section, closed by a blank line.
    ''' </summary>
    Protected Sub writeRptOptionInfo(ByVal rptOptions As RMReportOptions)
        writeSubSectionName("Report Options")
        With rptOptions
            writeText("EnableSaveDataWithReport = " & .EnableSaveDataWithReport)
            writeText("EnableSavePreviewPicture = " & .EnableSavePreviewPicture)
            writeText("EnableSaveSummariesWithReport = " & .EnableSaveSummariesWithReport)
            writeText("EnableUseDummyData = " & .EnableUseDummyData)
            writeText("InitialDataContext = " & .InitialDataContext)
            writeText("InitialReportPartName = " & .InitialReportPartName)
            writeText("HasSavedData = " & .HasSavedData)
            writeText("HasRecords = " & .HasRecords)
            writeText("CanSelectDistinctRecords = " & .CanSelectDistinctRecords)
            writeText("EnableAsyncQuery = " & .EnableAsyncQuery)
            writeText("EnablePushDownGroupBy = " & .EnablePushDownGroupBy)
            writeText("EnableSelectDistinctRecords = " & .EnableSelectDistinctRecords)
            writeText("ErrorOnMaxNumOfRecords = " & .ErrorOnMaxNumOfRecords)
            writeText("InitialDataContext = " & .InitialDataContext)
            writeText("InitialReportPartName = " & .InitialReportPartName)
            writeText("MaxNumOfRecords = " & .MaxNumOfRecords)
            writeText("")
        End With
    End Sub

    ''' <summary>
    ''' Page Setup lists the four margins plus any margin conditional formulas; Printer Setup lists
    ''' driver, port, paper and printer settings. Each block is closed by a blank line.
    ''' </summary>
    Protected Sub writeRptPrintOptions(ByVal printOptions As RMPrintOptions)

        With printOptions
            writeSubSectionName("Page Setup")
            writeText("Top Margin = " & .PageMargins.topMargin)
            writeText("Bottom Margin = " & .PageMargins.bottomMargin)
            writeText("Left Margin = " & .PageMargins.leftMargin)
            writeText("Right Margin = " & .PageMargins.rightMargin)

            'Conditional Formulas for Margins
            writeConditionFormulas(.PageMargins.ConditionalFormulas)

            writeText("")

            writeSubSectionName("Printer Setup")
            writeText("DriverName = " & .DriverName)
            writeText("PortName = " & .PortName)
            writeText("PaperOrientation = " & .PaperOrientation)
            writeText("PaperSize = " & .PaperSize)
            writeText("PaperSource = " & .PaperSource)
            writeText("PrinterDuplex = " & .PrinterDuplex)
            writeText("PrinterName = " & .PrinterName)
            writeText("PageContentHeight = " & .PageContentHeight)
            writeText("PageContentWidth = " & .PageContentWidth)
            writeText("DissociatePageSizeAndPrinterPaperSize = " & .DissociatePageSizeAndPrinterPaperSize)
            writeText("")
        End With
    End Sub

    ''' <summary>
    ''' Writes a Conditional Formulas label and then one property line per formula, labelled with
    ''' the formula's property name. An empty list writes nothing, not even the trailing blank line.
    ''' </summary>
    Private Sub writeConditionFormulas(ByVal rmCondFormulas As List(Of RMConditionalFormula))
        Dim i As Integer

        If rmCondFormulas.Count > 0 Then
            writeText("Conditional Formulas")

            For i = 0 To rmCondFormulas.Count - 1
                writePropertySectionText(rmCondFormulas(i).prop, rmCondFormulas(i).formula)
            Next
            writeText("")
        End If
    End Sub

    ''' <summary>
    ''' Each export format block appears only when its object is present (for XML formats, when the
    ''' list is non-empty), so the output lists just the formats the report carries.
    ''' </summary>
    Protected Sub writeExportFormats(ByVal exportFormats As RMExportFormats)
        Dim i As Integer

        ' When the ExportFormats list is empty, nothing is written, not even the Export Formats
        ' heading.
        If exportFormats Is Nothing Or exportFormats.ExportFormats.Count = 0 Then Exit Sub
        writeSubSectionName("Export Formats")

        'XML Formats
        If exportFormats.XmlExportFormats.Count > 0 Then
            writeInnerSubSectionName("XML Format")
            ' Several XML formats can exist, so each gets its own name, description, blob and
            ' extension group, separated by a blank line.
            For i = 0 To exportFormats.XmlExportFormats.Count - 1
                With exportFormats.XmlExportFormats(i)
                    writeText("Name = " & .name)
                    writeText("Description = " & .description)
                    writeText("Export Blob Field = " & .exportBlobField)
                    writeText("File Extension = " & .fileExtension)
                    writeText("")
                End With
            Next
        End If


        'Character Separated Format
        If Not exportFormats.CharExportFormat Is Nothing Then
            writeInnerSubSectionName("Character Separated Format")
            With exportFormats.CharExportFormat
                writeText("Delimeter = " & .delimiter)
                writeText("Export Mode = " & .exportMode)
                writeText("Group Sections Option = " & .groupSectionsOption)
                writeText("Report Sections Option = " & .reportSectionsOption)
                writeText("Separator = " & .separator)
                writeText("")
            End With
        End If

        'Editable RTF Format
        If Not exportFormats.RtfExportFormat Is Nothing Then
            writeInnerSubSectionName("Editable RTF Format")
            With exportFormats.RtfExportFormat
                writeText("Start Page Number = " & .startPageNum)
                writeText("End Page Number = " & .endPageNum)
                writeText("Insert Page Breaks = " & .insertPageBreaks)
                writeText("")
            End With
        End If


        'HTML Format
        If Not exportFormats.HtmlExportFormat Is Nothing Then
            writeInnerSubSectionName("HTML Format")
            With exportFormats.HtmlExportFormat
                writeText("Base File = " & .baseFile)
                writeText("Start Page Number = " & .startPageNumber)
                writeText("End Page Number = " & .endPageNumber)
                writeText("Page Navigator = " & .pageNavigator)
                writeText("Separate Pages = " & .separatePages)
                writeText("")
            End With
        End If

        'Excel Format
        If Not exportFormats.ExcelExportFormat Is Nothing Then
            writeInnerSubSectionName("Excel Format")
            With exportFormats.ExcelExportFormat
                writeText("Base Area Group Number = " & .BaseAreaGroupNumber)
                writeText("Base Area Type = " & .BaseAreaType)
                writeText("Constant Col Width = " & .ConstantColWidth)
                writeText("Convert Dates to Strings = " & .ConvertDatesToStrings)
                writeText("Start Page Number = " & .StartPageNumber)
                writeText("End Page Number = " & .EndPageNumber)
                writeText("Excel Tab Has Column Headings = " & .ExcelTabHasColumnHeadings)
                writeText("Export Page Area Pair Type = " & .ExportPageAreaPairType)
                writeText("Export Page Breaks = " & .ExportPageBreaks)
                writeText("Maintain Relative Object Position = " & .MaintainRelativeObjectPosition)
                writeText("Show Gridlines = " & .ShowGridlines)
                writeText("Use Constant Col Width = " & .UseConstantColWidth)
                writeText("")
            End With
        End If

        'PDF Format
        If Not exportFormats.PdfExportFormat Is Nothing Then
            writeInnerSubSectionName("PDF Format")
            With exportFormats.PdfExportFormat
                writeText("Create Bookmarks From Group Tree = " & .createBookmarksFromGroupTree)
                writeText("Start Page Number = " & .startPageNumber)
                writeText("End Page Number = " & .endPageNumber)
                writeText("")
            End With
        End If

        'Data-Only Format
        If Not exportFormats.DataOnlyExcelExportFormat Is Nothing Then
            ' Shares several labels with the Excel block above but reads every value from
            ' DataOnlyExcelExportFormat.
            writeInnerSubSectionName("Excel Data Only Format")
            With exportFormats.DataOnlyExcelExportFormat
                writeText("Base Area Group Number = " & .BaseAreaGroupNumber)
                writeText("Base Area Type = " & .BaseAreaType)
                writeText("Constant Col Width = " & .ConstantColWidth)
                writeText("Export Images = " & .ExportImages)
                writeText("Export Object Formatting = " & .ExportObjectFormatting)
                writeText("Export Page Header And Footer = " & .ExportPageHeaderAndFooter)
                writeText("Maintain Column Alignment = " & .MaintainColumnAlignment)
                writeText("Maintain Relative Object Position = " & .MaintainRelativeObjectPosition)
                writeText("Show Group Outlines = " & .ShowGroupOutlines)
                writeText("Simplify Page Headers = " & .SimplifyPageHeaders)
                writeText("Use Constant Col Width = " & .UseConstantColWidth)
                writeText("Use Worksheet Functions For Summaries = " & .UseWorksheetFunctionsForSummaries)
                writeText("")
            End With
        End If

        'Text Export
        If Not exportFormats.TextExportFormat Is Nothing Then
            writeInnerSubSectionName("Text Export Format")
            With exportFormats.TextExportFormat
                writeText("Characters Per Inch = " & .CharactersPerInch)
                writeText("Lines Per Page = " & .LinesPerPage)
                writeText("")
            End With
        End If

        'XML Export Options
        If Not exportFormats.XmlExportOptions Is Nothing Then
            writeInnerSubSectionName("XML Export Options")
            With exportFormats.XmlExportOptions
                writeText("Export Selection = " & .exportSelection)
                writeText("")
            End With
        End If

    End Sub

    ''' <summary>
    ''' Writes the heading and formula only when a formula is present; unlike most blocks, no blank
    ''' line follows.
    ''' </summary>
    Protected Sub writeRecordSelectionFormula(ByVal report As RMReport)
        If Not report.RecordSelectionFormula Is Nothing Then
            writeSecondLevelHeader("Record Selection Formula")
            writeText(report.RecordSelectionFormula)
        End If

    End Sub

    ''' <summary>
    ''' Writes a Parameter/Prompt/Data Type table, then for each parameter an options line and an
    ''' optional values line. The table and the per-parameter blocks follow the same list order.
    ''' </summary>
    Protected Sub writeParameterFields(ByVal parameterFields As List(Of RMParameterField))
        If parameterFields Is Nothing Or parameterFields.Count = 0 Then Exit Sub

        writeSecondLevelHeader("Parameters")
        ' Count + 1 rows: for three parameters numRows is 4, which is the header plus data rows 1
        ' to 3 written below.
        setColumnLayout("Parameters", parameterFields.Count + 1, New String() {"Parameter", "Prompt", "Data Type"})

        Dim thisParameterFieldCounter As Integer
        Dim thisParmValue As String = Nothing
        For thisParameterFieldCounter = 0 To parameterFields.Count - 1
            With parameterFields.Item(thisParameterFieldCounter)
                ' The description fills the Prompt column, and the row counter is one-based to
                ' leave the first of the Count + 1 rows for the header.
                writeColumnData("Parameters", New String() {.name, .description, .type}, thisParameterFieldCounter + 1)
            End With
        Next

        doneWritingColumnData()

        'Parameter Options
        Dim p As Integer
        ' A second pass over the same list. Options go after the closed table, each block opened
        ' by a blank line and the parameter name followed by a colon.
        For p = 0 To parameterFields.Count - 1
            Dim paramField As RMParameterField
            paramField = parameterFields(p)
            writeText("")
            writeInnerSubSectionName(paramField.name & ":")
            With paramField
                ' Edit mask, heading text, max and min go through getNonEmptyString, so a Nothing
                ' value drops the whole ", Label = value" fragment; the other attributes always
                ' appear in the line.
                writePropertySectionText("Options", "Prompt = '" & .description & "', Allow Custom Current Values = " & .allowCustomCurrentValues & ", Allow Multi Value = " & .allowMultiValue & ", Allow Null Value = " & .allowNullValue & ", Default Value Sort Method = " & .defaultValueSortMethod & ", Default Value Sort Order = " & .defaultValueSortOrder & getNonEmptyString(", Edit Mask = ", .editMask) & getNonEmptyString(", Heading Text = ", .headingText) & ", Is Optional Prompt = " & .isOptionalPrompt & getNonEmptyString(", Max Value = ", .maximumValue) & getNonEmptyString(", Min Value = ", .minimumValue))

                ' The Values line is written only when ValuesString is not Nothing.
                If Not .ValuesString Is Nothing Then _
                    writePropertySectionText("Values", .ValuesString)

            End With
        Next
    End Sub

    ''' <summary>
    ''' Returns prop followed by value's text, or an empty string when value is Nothing; for example
    ''' (", Max Value = ", 100) gives ", Max Value = 100". Only Nothing suppresses the pair.
    ''' </summary>
    Private Function getNonEmptyString(ByVal prop As String, ByVal value As Object) As String
        If value Is Nothing Then Return ""
        Return prop & value.ToString()
    End Function

    ''' <summary>
    ''' Writes a two-column User Formulas table with one row per formula; nothing at all is written
    ''' when the list is empty.
    ''' </summary>
    Protected Sub writeFormulaFields(ByVal formulaFields As List(Of RMFormulaField))
        Dim j As Integer

        If formulaFields Is Nothing Or formulaFields.Count = 0 Then Exit Sub

        writeSecondLevelHeader("User Formulas")
        setColumnLayout("User Formulas", formulaFields.Count + 1, New String() {"Name", "Definition"})

        Dim thisField As RMFormulaField
        For j = 0 To formulaFields.Count - 1
            thisField = formulaFields.Item(j)
            ' The first column joins form and type: form @Total with type Number becomes "@Total
            ' (Number)"; the second column holds the formula text.
            writeColumnData("User Formulas", New String() {thisField.formulaForm & " (" & thisField.type & ")", thisField.text}, j + 1)
        Next

        doneWritingColumnData()
    End Sub

    ''' <summary>
    ''' Writes one row per group, then lists the collected group filters after the table instead of
    ''' inside the rows.
    ''' </summary>
    Protected Sub writeGroups(ByVal rptGroups As List(Of RMGroup))
        If rptGroups Is Nothing Or rptGroups.Count = 0 Then Exit Sub

        Dim i, j As Integer
        ' Filters are gathered during the table pass so the table can be closed before any filter
        ' text is written.
        Dim groupFilters As New List(Of RMGroupFilter)

        writeSecondLevelHeader("Groups")
        setColumnLayout("Groups", rptGroups.Count + 1, New String() {"Group", "Field", "Break-on", "Direction", "Formula"})

        Dim thisGroup As RMGroup
        For i = 0 To rptGroups.Count - 1
            thisGroup = rptGroups.Item(i)
            ' Group numbers are one-based for display (i + 1), matching the row counter, so the
            ' first group reads "Group #1".
            writeColumnData("Groups", New String() {"Group #" & CStr(i + 1), thisGroup.field.formulaForm, thisGroup.breakOn, thisGroup.sortDirection, thisGroup.formula}, i + 1)

            If Not thisGroup.groupFilter Is Nothing Then groupFilters.Add(thisGroup.groupFilter)

        Next

        doneWritingColumnData()

        If groupFilters.Count > 0 Then
            Dim gf As RMGroupFilter
            Dim filter As String

            writeText("")
            writeSubSectionName("Group Filters")

            For i = 0 To groupFilters.Count - 1
                gf = groupFilters(i)
                ' Each filter group is introduced by its parent group's name and its own name,
                ' followed by one line per filter string.
                writeText(gf.ParentGroup.name & " - " & gf.name)
                For j = 0 To gf.filters.Count - 1
                    filter = gf.filters(j)
                    writeText(filter)
                Next
            Next

        End If

        ' A blank line closes the Groups block whether or not any filters were written.
        writeText("")
    End Sub

    ''' <summary>
    ''' Same table pattern as groups: one row per record sort field with its name and direction, and
    ''' nothing written for an empty list.
    ''' </summary>
    Protected Sub writeRecordSortFields(ByVal recordSortFields As List(Of RMSortField))
        If recordSortFields Is Nothing Or recordSortFields.Count = 0 Then Exit Sub

        Dim i As Integer

        writeSecondLevelHeader("Record Sort Field")
        setColumnLayout("Record Sort Field", recordSortFields.Count + 1, New String() {"Sort Field", "Direction"})

        Dim thisSortField As RMSortField
        For i = 0 To recordSortFields.Count - 1
            thisSortField = recordSortFields.Item(i)
            writeColumnData("Record Sort Field", New String() {thisSortField.name, thisSortField.Direction}, i + 1)
        Next

        doneWritingColumnData()
    End Sub

    Private Function getGroupSortDirection(ByVal groupConditionField As ISCRField, ByVal rptSortFields As Sorts, ByVal numGrpConditionFields As Integer) As String
        If rptSortFields Is Nothing Or rptSortFields.Count = 0 Then Return "Original"
        Dim thisSortFieldCounter As Integer
        Dim counter As Integer = 1
        Dim rptSortField As CrystalDecisions.ReportAppServer.DataDefModel.ISCRSort = Nothing
        For thisSortFieldCounter = 0 To rptSortFields.Count - 1
            rptSortField = rptSortFields.Item(thisSortFieldCounter)
            'just test if it is same qualified name
            If rptSortField.SortField.Equals(groupConditionField) Then
                If counter = numGrpConditionFields Then
                    Dim sortDir As CrSortDirectionEnum
                    sortDir = rptSortField.Direction
                    Return LookupHelper.getSortDirection(CInt(sortDir))
                End If
                counter = counter + 1
            End If
        Next

        Return "Original"
    End Function

    ''' <summary>
    ''' The heading is always written; a Nothing query shows a fixed message instead of leaving the
    ''' block empty.
    ''' </summary>
    Private Sub writeSQLQuery(ByVal sql As String)
        writeSecondLevelHeader("SQL Query")
        If sql Is Nothing Then
            writeText("Could not retrieve SQL statement")
        Else
            writeText(sql)
        End If
        writeText("")
    End Sub

    ''' <summary>
    ''' Writes the server heading with its display name, the server name and database kind, then
    ''' each connection property string on its own line.
    ''' </summary>
    Protected Sub writeDatabase(ByVal dbServer As RMDBServer)
        Dim i As Integer

        writeSecondLevelHeader("Database " & dbServer.DisplayName)
        writeText("Server Name = " & dbServer.serverName)
        writeText("Kind = " & dbServer.database.kind)
        For i = 0 To dbServer.connProps.Count - 1
            writeText(dbServer.connProps(i))
        Next
        writeText("")

    End Sub

    ''' <summary>
    ''' Lists each table's name and alias in a two-column table; nothing is written when the
    ''' database has no tables.
    ''' </summary>
    Protected Sub writeTables(ByVal database As RMDatabase)
        If database Is Nothing Or database.tables.Count = 0 Then Exit Sub

        Dim rmTableJ As RMTable
        Dim j As Integer

        writeThirdLevelHeader("Tables")
        setColumnLayout("Tables", database.tables.Count + 1, New String() {"Table", "Alias"})
        For j = 0 To database.tables.Count - 1
            rmTableJ = database.tables.Item(j)
            writeColumnData("Tables", New String() {rmTableJ.name, rmTableJ.tableAlias}, j + 1)
        Next

        doneWritingColumnData()
        writeText("")
    End Sub

    ''' <summary>
    ''' Writes one Table Columns heading, then for each table an alias line and its own column
    ''' table. The table name is reused, and each layout is closed before the next one opens.
    ''' </summary>
    Protected Sub writeTableColumns(ByVal database As RMDatabase)
        Dim i As Integer
        Dim thisTable As RMTable
        Dim rmField As RMDBField

        If database Is Nothing Or database.tables.Count = 0 Then Exit Sub

        writeThirdLevelHeader("Table Columns")
        For i = 0 To database.tables.Count - 1
            thisTable = database.tables.Item(i)
            Dim k As Integer
            writeText("Table: " & thisTable.tableAlias)

            ' The row count is per table: a table with 5 fields is laid out with 6 rows.
            setColumnLayout("Table Columns", thisTable.fields.Count + 1, New String() {"Column", "DataType", "Size"})
            For k = 0 To thisTable.fields.Count - 1
                rmField = thisTable.fields.Item(k)
                ' Field length is converted with CStr so the Size column holds its numeric text.
                writeColumnData("Table Columns", New String() {rmField.name, rmField.type, CStr(rmField.length)}, k + 1)
            Next

            doneWritingColumnData()
            writeText("")
        Next
    End Sub

    ''' <summary>
    ''' Writes one row per link: the source and destination columns hold comma-separated table.field
    ''' lists, and the middle column holds the join type.
    ''' </summary>
    Protected Sub writeTableLinks(ByVal tableLinks As List(Of RMTableLink))
        If tableLinks Is Nothing Or tableLinks.Count = 0 Then Exit Sub

        Dim i, k As Integer

        writeSecondLevelHeader("Table Links")

        setColumnLayout("Table Links", tableLinks.Count + 1, New String() {"Source", "Join Type", "Destination"})
        Dim source As String
        Dim target As String
        Dim thisTableLink As RMTableLink
        For k = 0 To tableLinks.Count - 1
            ' Reset for each link so fields from the previous link do not carry over.
            source = ""
            target = ""
            thisTableLink = tableLinks.Item(k)
            For i = 0 To thisTableLink.sourceFields.Count - 1
                source += thisTableLink.sourceTable & "." & thisTableLink.sourceFields.Item(i) & ", "
            Next
            ' Every field appends a trailing ", ", so cutting at the last comma removes it: fields
            ' ID and Cust on table Orders build "Orders.ID, Orders.Cust, " and become "Orders.ID,
            ' Orders.Cust".
            source = source.Substring(0, source.LastIndexOf(","))

            For i = 0 To thisTableLink.targetFields.Count - 1
                target += thisTableLink.targetTable & "." & thisTableLink.targetFields.Item(i) & ", "
            Next
            ' The destination list is trimmed the same way.
            target = target.Substring(0, target.LastIndexOf(","))
            writeColumnData("Table Links", New String() {source, thisTableLink.joinType, target}, k + 1)
        Next

        doneWritingColumnData()
        writeText("")
    End Sub

    ''' <summary>
    ''' Writes one row per running total with its name, operation, summarized fields, and evaluate
    ''' and reset conditions, taken from strings each field already formats.
    ''' </summary>
    Private Sub writeRunningTotals(ByVal runningTotalFields As List(Of RMRunningTotalField))
        If runningTotalFields Is Nothing Or runningTotalFields.Count = 0 Then Exit Sub
        writeSecondLevelHeader("Running Totals")
        setColumnLayout("Running Totals", runningTotalFields.Count + 1, New String() {"Name", "Operation", "Summarized Field(s)", "Evaluate Condition", "Reset Condition"})

        Dim j As Integer
        For j = 0 To runningTotalFields.Count - 1
            With runningTotalFields(j)
                writeColumnData("Running Totals", _
                    New String() {.name, .OperationString, .SummaryFieldsString, _
                        .EvaluateCondition, .ResetCondition}, j + 1)
            End With
        Next

        doneWritingColumnData()
        writeText("")
    End Sub

    ''' <summary>
    ''' Called once per report and subreport from writeRptDetails, right after the report name
    ''' heading; the base body is empty.
    ''' </summary>
    Protected Overridable Sub drawPreviewScreen(ByVal rmRpt As RMReport)

    End Sub

#End Region

#Region "Output Formatting"

    ''' <summary>
    ''' Uses the report title, and uses the file path instead when the title is Nothing.
    ''' </summary>
    Protected Sub writeReportName(ByVal rptName As String, ByVal rptFileName As String)
        If Not rptName Is Nothing Then
            writeFirstLevelHeader(rptName)
        Else
            writeFirstLevelHeader(rptFileName)
        End If
    End Sub

    ''' <summary>
    ''' Writes an area's name, its format flags as name/value pairs, group-only flags for group
    ''' header and footer areas, and the area's conditional formulas, then flushes.
    ''' </summary>
    Protected Sub writeArea(ByVal rptArea As ISCRArea)
        writeText(rptArea.Name)

        With rptArea.Format
            ' Boolean and numeric values are converted implicitly to String for the two-argument
            ' writeText.
            writeText("EnableClampPageFooter", .EnableClampPageFooter)
            writeText("EnableHideForDrillDown", .EnableHideForDrillDown)
            writeText("EnableKeepTogether", .EnableKeepTogether)
            writeText("EnableNewPageAfter", .EnableNewPageAfter)
            writeText("EnableNewPageBefore", .EnableNewPageBefore)
            writeText("EnablePrintAtBottomOfPage", .EnablePrintAtBottomOfPage)
            writeText("EnableResetPageNumberAfter", .EnableResetPageNumberAfter)
            writeText("EnableSuppress", .EnableSuppress)
            writeText("VisibleRecordNumberPerPage", .VisibleRecordNumberPerPage)
        End With

        ' Only group header and footer areas get the group formatting cast below, so other area
        ' kinds write just the common flags.
        If rptArea.Kind = CrAreaSectionKindEnum.crAreaSectionKindGroupHeader Or rptArea.Kind = CrAreaSectionKindEnum.crAreaSectionKindGroupFooter Then
            With CType(rptArea.Format, ISCRGroupAreaFormat)
                writeText("EnableKeepGroupTogether", .EnableKeepGroupTogether)
                writeText("EnableRepeatGroupHeader", .EnableRepeatGroupHeader)
                writeText("VisibleGroupNumberPerPage", .VisibleGroupNumberPerPage)
            End With
        End If

        ' Area conditional formulas come from the library's condition formula collection through
        ' ConditionalFormulaHelper, in the list form that writeConditionFormulas takes.
        writeConditionFormulas(ConditionalFormulaHelper.getSectionAreaConditionalFormulas(rptArea.Format.ConditionFormulas))
        flushBuffer()
    End Sub

    ''' <summary>
    ''' Writes a section's heading, its summary text and conditional formulas, then a table listing
    ''' every report object in it, and flushes the buffer.
    ''' </summary>
    Protected Sub writeSection(ByVal rptSection As RMSection)

        With rptSection
            writeThirdLevelHeader(.name)
            writeText(.ToString())
            writeText("")
            writeConditionFormulas(.ConditionFormulas)
        End With

        If rptSection.ReportObjects.Count <> 0 Then
            ' The ID column shows the zero-based index i while the row counter is i + 1; colWidths
            ' holds a single entry.
            setColumnLayout("ReportObject", rptSection.ReportObjects.Count + 1, _
                       New String() {"ID", "Text/Field", "Position", "Size (w x h)", "Type"}, _
                       New Integer() {26})

            Dim i As Integer
            For i = 0 To rptSection.ReportObjects.Count - 1
                With rptSection.ReportObjects(i)
                    ' Position renders as "Left,Top" and size as "Width x Height"; Left 120, Top
                    ' 0, Width 1440, Height 221 give "120,0" and "1440 x 221".
                    writeColumnData("ReportObject", New String() _
                                    {CStr(i), .DisplayName, .position.Left & "," & .position.Top, _
                                    .position.Width & " x " & .position.Height, .kind}, i + 1)
                End With
            Next

            doneWritingColumnData()
            writeText("")
        End If
        ' The flush happens even for a section with no objects.
        flushBuffer()
    End Sub

    ''' <summary>
    ''' Writes a header line and then the blocks that fit the object's kind. Each kind uses its own
    ''' mix of common, border, font, text, paragraph and kind-specific output, and all listed kinds
    ''' except Invalid end with conditional formulas.
    ''' </summary>
    Protected Sub writeRptObject(ByVal rptObject As RMRptObject, ByVal thisCounter As Integer)
        writeRptObjectHeader(CStr(thisCounter), rptObject.kind, rptObject.DisplayName, rptObject.position)

        Dim objectConditionFormulas As New List(Of RMConditionalFormula)
        Dim rptBlob As RMBlobObject
        Dim rptBox As RMBoxObject
        Dim rptChart As RMChartObject
        Dim rptCrosstab As RMCrosstabObject
        Dim rptField As RMFieldObject
        Dim rptFieldHeading As RMFieldHeadingObject
        Dim rptLine As RMLineObject
        Dim rptMap As RMMapObject
        Dim rptOlapGrid As RMOlapGridObject
        Dim rptPicture As RMPictureObject
        Dim rptSubrpt As RMSubrptObject
        Dim rptText As RMTextObject

        ' Matched as text under Option Compare Text; a kind not listed gets only the header line
        ' and the trailing blank line.
        Select Case rptObject.kind
            Case "Blob Field"
                rptBlob = CType(rptObject, RMBlobObject)
                writeCommonFormat(rptBlob.objectFormat)
                writeBorderFormat(rptBlob.border)
                writeConditionFormulas(rptBlob.ConditionalFormulas)
            Case "Box"
                rptBox = CType(rptObject, RMBoxObject)
                writeCommonFormat(rptBox.objectFormat)
                writeBorderFormat(rptBox.border)
                writeBoxProperties(rptBox)
                writeConditionFormulas(rptBox.ConditionalFormulas)
            Case "Chart"
                rptChart = CType(rptObject, RMChartObject)
                writeCommonFormat(rptChart.objectFormat)
                writeBorderFormat(rptChart.border)
                writeChartProperties(rptChart)
                writeConditionFormulas(rptChart.ConditionalFormulas)
            Case "Crosstab"
                rptCrosstab = CType(rptObject, RMCrosstabObject)
                writeCommonFormat(rptCrosstab.objectFormat)
                writeBorderFormat(rptCrosstab.border)
                writeConditionFormulas(rptCrosstab.ConditionalFormulas)
            Case "Field"
                rptField = CType(rptObject, RMFieldObject)
                writeCommonFormat(rptField.objectFormat)
                writeBorderFormat(rptField.border)
                writeFontFormat(rptField.FontColor)
                ' Field objects also pass the value type and the library value type so
                ' writeFieldFormat can choose which type-specific format to write.
                writeFieldFormat(rptField.FieldFormat, rptField.DisplayName, rptField.FieldValueType, rptField.Field.kind, rptField.CRFieldValueType)
                writeConditionFormulas(rptField.ConditionalFormulas)
            Case "Field Heading"
                rptFieldHeading = CType(rptObject, RMFieldHeadingObject)
                writeCommonFormat(rptFieldHeading.objectFormat)
                writeBorderFormat(rptFieldHeading.border)
                writeFontFormat(rptFieldHeading.FontColor)
                writeTextFormat(rptFieldHeading.textFormat)
                ' Field headings and text objects share the paragraph output and pass objectNumber
                ' so embedded parts are numbered under their object.
                writeParagraphs(rptFieldHeading.Paragraphs, rptFieldHeading.ContainsMultipleFonts, rptFieldHeading.ContainsEmbeddedField, rptFieldHeading.ContainsMultipleTextFonts, rptObject.objectNumber)
                writeConditionFormulas(rptFieldHeading.ConditionalFormulas)
            ' Lines get no border block; writeLineFormat writes the line's own description
            ' instead.
            Case "Line"
                rptLine = CType(rptObject, RMLineObject)
                writeCommonFormat(rptLine.objectFormat)
                writeLineFormat(rptLine)
                writeConditionFormulas(rptLine.ConditionalFormulas)
            Case "Map"
                rptMap = CType(rptObject, RMMapObject)
                writeCommonFormat(rptMap.objectFormat)
                writeBorderFormat(rptMap.border)
                writeConditionFormulas(rptMap.ConditionalFormulas)
            Case "Olap Grid"
                rptOlapGrid = CType(rptObject, RMOlapGridObject)
                writeCommonFormat(rptOlapGrid.objectFormat)
                writeBorderFormat(rptOlapGrid.border)
                writeConditionFormulas(rptOlapGrid.ConditionalFormulas)
            Case "Picture"
                rptPicture = CType(rptObject, RMPictureObject)
                writeCommonFormat(rptPicture.objectFormat)
                writeBorderFormat(rptPicture.border)
                writePictureProperties(rptPicture)
                writeConditionFormulas(rptPicture.ConditionalFormulas)
            Case "Subreport"
                rptSubrpt = CType(rptObject, RMSubrptObject)
                writeCommonFormat(rptSubrpt.objectFormat)
                writeBorderFormat(rptSubrpt.border)
                writeSubreportProperties(rptSubrpt)
                writeConditionFormulas(rptSubrpt.ConditionalFormulas)
            Case "Text"
                rptText = CType(rptObject, RMTextObject)
                writeCommonFormat(rptObject.objectFormat)
                writeBorderFormat(rptObject.border)
                writeFontFormat(rptText.fontColor)
                writeTextFormat(rptText.textFormat)
                writeParagraphs(rptText.paragraphs, rptText.ContainsMultipleFonts, rptText.ContainsEmbeddedField, rptText.ContainsMultipleTextFonts, rptObject.objectNumber)
                writeConditionFormulas(rptText.ConditionalFormulas)
            Case "Invalid"
                'Don't write anything for the invalid object
        End Select

        ' A blank line separates one object's block from the next.
        writeText("")
    End Sub

    ''' <summary>
    ''' The header reads like "3, Field: (Amount), Position=(120,0), Size=(1440 x 221)"; without a
    ''' position, as for embedded parts, it reads like "3.1, Embedded Field: (Amount)".
    ''' </summary>
    Private Sub writeRptObjectHeader(ByVal objectNumber As String, ByVal kind As String, ByVal displayName As String, ByVal position As RMPosition)
        If Not position Is Nothing Then
            writeText(objectNumber & ", " & kind & ": (" & displayName & "), Position=(" & position.Left & "," & position.Top & "), Size=(" & position.Width & " x " & position.Height & ")")
        Else
            writeText(objectNumber & ", " & kind & ": (" & displayName & ")")
        End If
    End Sub

    ''' <summary>
    ''' Chart block: the chart's own description plus its condition fields and data fields as
    ''' comma-separated display names.
    ''' </summary>
    Private Sub writeChartProperties(ByVal chartObject As RMChartObject)
        writePropertySectionText("Chart", chartObject.ToString())
        writePropertySectionText("Condition Fields", ToString(chartObject.ConditionFields))
        writePropertySectionText("Data Fields", ToString(chartObject.DataFields))
    End Sub

    ''' <summary>
    ''' Declared with a List parameter, so calls with a field list bind here. Each name is prefixed
    ''' with ", " and the first two characters are dropped, so A and B give ", A, B" and then "A,
    ''' B"; an empty list returns an empty string.
    ''' </summary>
    Private Function ToString(ByVal fields As List(Of RMField)) As Object
        Dim field As RMField
        Dim text As String = ""

        For Each field In fields
            text += ", " & field.DisplayName
        Next

        If Len(text) > 2 Then
            Return text.Substring(2)
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Writes the subreport name, then a Links table of linked parameter, main report field and
    ''' subreport field for each link; with no links the table has only its header row.
    ''' </summary>
    Private Sub writeSubreportProperties(ByVal subRptObject As RMSubrptObject)
        writePropertySectionText("Subreport", subRptObject.SubreportName)
        writeSubSectionName("Links")
        setColumnLayout("Links", subRptObject.SubReportLinks.Count + 1, New String() {"Linked Param Name", "Main Rpt Field", "SubRpt Field"})

        Dim linkCounter As Integer
        Dim thisSubRptLink As RMSubRptLink

        For linkCounter = 0 To subRptObject.SubReportLinks.Count - 1
            thisSubRptLink = subRptObject.SubReportLinks(linkCounter)
            With thisSubRptLink
                writeColumnData("Links", New String() {.LinkedParameterName, .MainReportFieldName, .SubreportFieldName}, linkCounter + 1)
            End With
        Next

        doneWritingColumnData()
    End Sub

    ''' <summary>
    ''' Builds one Field line from the name, field kind and data type, writes the common format when
    ''' present, then the one type-specific format selected by crFieldType.
    ''' </summary>
    Private Sub writeFieldFormat(ByVal fieldFormat As RMFieldFormat, ByVal fieldName As String, ByVal dataType As String, ByVal fieldType As String, ByVal crFieldType As String)
        Dim header As String = ""
        Dim objectInfo As String = ""
        If Not fieldName Is Nothing Then _
            header = "Name = " & fieldName

        ' The separator is added only when a name came first: Amount, Formula and Number yield
        ' "Name = Amount, Type = Formula, Data Type = Number", and with no name just "Type =
        ' Formula, Data Type = Number".
        If Not fieldType Is Nothing Then
            If header.Length > 0 Then objectInfo = ", "
            objectInfo = objectInfo & "Type = " & fieldType & ", Data Type = " & dataType
        End If

        writePropertySectionText("Field", header & objectInfo)

        With fieldFormat
            ' The common format and its conditional formulas do not depend on the value type, so
            ' they come before the type switch.
            If Not .CommonFormat Is Nothing Then
                writePropertySectionText("Common Field Format", .CommonFormat.ToString())
                writeConditionFormulas(.CommonFormat.ConditionFormulas)
            End If

            ' crFieldType is matched against CrFieldValueTypeEnum members, and each branch writes
            ' its format only when that format object exists.
            Select Case crFieldType
                Case CrFieldValueTypeEnum.crBooleanFieldValueType
                    If Not .BooleanFormat Is Nothing Then
                        writePropertySectionText("Boolean Field Format", .BooleanFormat.ToString())
                    End If
                Case CrFieldValueTypeEnum.crDateFieldValueType
                    If Not .DateFormat Is Nothing Then
                        writePropertySectionText("Date Field Format", .DateFormat.ToString())
                    End If
                Case CrFieldValueTypeEnum.crDateTimeFieldValueType
                    If Not .DateTimeFormat Is Nothing Then
                        writePropertySectionText("DateTime Field Format", .DateTimeFormat.ToString())
                    End If
                Case CrFieldValueTypeEnum.crBigNumberFieldValueType, _
                    CrFieldValueTypeEnum.crCurrencyFieldValueType, _
                    CrFieldValueTypeEnum.crNumericFieldValueType, _
                    CrFieldValueTypeEnum.crPercentageFieldValueType, _
                    CrFieldValueTypeEnum.crSingleFieldValueType, _
                    CrFieldValueTypeEnum.crDoubleFieldValueType, _
                    CrFieldValueTypeEnum.crInt8sFieldValueType, _
                    CrFieldValueTypeEnum.crInt8uFieldValueType, _
                    CrFieldValueTypeEnum.crInt16sFieldValueType, _
                    CrFieldValueTypeEnum.crInt16uFieldValueType, _
                    CrFieldValueTypeEnum.crInt32sFieldValueType, _
                    CrFieldValueTypeEnum.crInt32uFieldValueType
                    ' All integer, floating, currency, percentage and big-number value types share
                    ' the numeric format.
                    If Not .NumericFormat Is Nothing Then
                        writePropertySectionText("Numeric Field Format", .NumericFormat.ToString())
                    End If
                Case CrFieldValueTypeEnum.crMemoFieldValueType, _
                    CrFieldValueTypeEnum.crStringFieldValueType, _
                    CrFieldValueTypeEnum.crUnknownFieldValueType
                    ' String-like types write three lines: the string format and its
                    ' indent/spacing and text sub-formats.
                    If Not .StringFormat Is Nothing Then
                        writePropertySectionText("String Field Format", .StringFormat.ToString())
                        writePropertySectionText("Indent Field Format", .StringFormat.IndentAndSpacingFormat.ToString())
                        writePropertySectionText("Text Field Format", .StringFormat.TextFormat.ToString())
                    End If
                Case CrFieldValueTypeEnum.crTimeFieldValueType
                    If Not .TimeFormat Is Nothing Then
                        ' Time is the only type-specific branch that also writes its own
                        ' conditional formulas.
                        writePropertySectionText("Time Field Format", .TimeFormat.ToString())
                        writeConditionFormulas(.TimeFormat.ConditionFormulas)
                    End If
                Case CrFieldValueTypeEnum.crBlobFieldValueType, _
                    CrFieldValueTypeEnum.crGraphicFieldValueType, _
                    CrFieldValueTypeEnum.crSubreportFieldValueType, _
                    CrFieldValueTypeEnum.crObjectFieldValueType, _
                    CrFieldValueTypeEnum.crOLEFieldValueType, _
                    CrFieldValueTypeEnum.crRecordSetFieldValueType, _
                    CrFieldValueTypeEnum.crReportFieldValueType
                    'No formats associated with these field types
                Case CrFieldValueTypeEnum.crArrayFieldValueType
                    'No documentation for this one yet
                Case CrFieldValueTypeEnum.crUnknownFieldValueType
                    'Nothing can be done here
            End Select
        End With
    End Sub

    Private Sub writePictureProperties(ByVal picObject As RMPictureObject)
        writePropertySectionText("Picture", picObject.ToString)
    End Sub

    Private Sub writeBoxProperties(ByVal boxObject As RMBoxObject)
        writePropertySectionText("Box", boxObject.ToString)
    End Sub

    ''' <summary>
    ''' Writes nothing when no indent and spacing format is set.
    ''' </summary>
    Private Sub writeIndentAndSpacingFormat(ByVal indentAndSpacing As RMIndentAndSpacingFormat)
        If Not indentAndSpacing Is Nothing Then _
            writePropertySectionText("Indent and Spacing", indentAndSpacing.ToString)
    End Sub

    ''' <summary>
    ''' Writes paragraph formatting, then, when the object mixes fonts or embeds fields, a numbered
    ''' sub-entry for each embedded field and, if text fonts vary, for each text run.
    ''' </summary>
    Private Sub writeParagraphs(ByVal paragraphs As List(Of RMParagraph), ByVal containsMultipleFonts As Boolean, ByVal containsEmbeddedField As Boolean, ByVal containsMultipleTextFonts As Boolean, ByVal objNumber As String)
        Dim j, i As Integer
        Dim paragraph As RMParagraph
        Dim tabPrefix As String = vbTab

        ' A single paragraph is written as indent/spacing and tab-stop lines with no Paragraph
        ' label; two or more are each labelled and numbered from 1, and zero paragraphs write
        ' nothing here.
        If paragraphs.Count = 1 Then
            'Text Format
            paragraph = paragraphs(0)

            writeIndentAndSpacingFormat(paragraph.IndentAndSpacingFormat)

            ' Tab stop labels are zero-based: Tab 0, Tab 1 and so on.
            For i = 0 To paragraph.TabStops.Count - 1
                writePropertySectionText("Tab " & i, paragraph.TabStops(i).ToString)
            Next
        Else
            For j = 0 To paragraphs.Count - 1
                paragraph = paragraphs(j)
                ' Paragraph labels are one-based, while the tab-stop labels nested under them stay
                ' zero-based.
                writePropertySectionText("Paragraph " & CStr(j + 1), paragraph.ToString & ", " & paragraph.FontColor.ToString)
                ' The single-argument overload with a leading tab makes these lines read as nested
                ' under the paragraph line above.
                writePropertySectionText(tabPrefix & "Indent and Spacing: " & paragraph.IndentAndSpacingFormat.ToString)
                For i = 0 To paragraph.TabStops.Count - 1
                    writePropertySectionText(tabPrefix & "Tab " & CStr(i) & ": " & paragraph.TabStops(i).ToString)
                Next
            Next
        End If

        ' Sub-entries are written only when fonts vary or a field is embedded;
        ' containsMultipleTextFonts on its own does not reach this block.
        If containsMultipleFonts = True Or containsEmbeddedField = True Then
            ' The counter spans all paragraphs, so the sub-entries of object 3 run 3.1, 3.2, 3.3
            ' even across paragraph boundaries.
            Dim embeddedObjCount As Integer = 1

            For j = 0 To paragraphs.Count - 1
                paragraph = paragraphs(j)
                ' A paragraph is skipped only when it has exactly one element and reports an
                ' embedded field; every other paragraph has its elements examined.
                If Not (paragraph.ParagraphElements.Count = 1 And paragraph.ContainsEmbeddedField = True) Then
                    'Not the case where the paragraph is just a Embedded field
                    For k As Integer = 0 To paragraph.ParagraphElements.Count - 1
                        Dim paraElement As RMParagraphElement

                        paraElement = paragraph.ParagraphElements(k)
                        ' Elements whose text is Nothing or only whitespace are passed over, and
                        ' because they do not advance the counter they leave no gap in the
                        ' numbering.
                        If Not paraElement.text Is Nothing AndAlso paraElement.text.Trim().Length > 0 Then
                            ' Field elements are always written and numbered; text elements only
                            ' when containsMultipleTextFonts is set.
                            If paraElement.Kind.Equals("Field") Then
                                'write a header
                                writeText("")
                                ' Passing Nothing as the position makes the header omit position
                                ' and size.
                                writeRptObjectHeader(objNumber & "." & CStr(embeddedObjCount), "Embedded Field", paraElement.text, Nothing)
                                writePropertySectionText("Type", paraElement.Field.kind)
                                writePropertySectionText("Font", paraElement.FontColor.ToString())
                                embeddedObjCount = embeddedObjCount + 1
                            Else
                                If containsMultipleTextFonts Then
                                    writeText("")
                                    writeRptObjectHeader(objNumber & "." & CStr(embeddedObjCount), "Embedded Text", paraElement.text, Nothing)
                                    writePropertySectionText("Font", paraElement.FontColor.ToString())
                                    embeddedObjCount = embeddedObjCount + 1
                                End If
                                'Throw away text elements
                            End If
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' This writer and the text, line, border and common ones below each emit one labelled property
    ''' line built from the object's ToString result.
    ''' </summary>
    Private Sub writeFontFormat(ByVal font As RMFontColor)
        With font
            writePropertySectionText("Font", .ToString)
        End With
    End Sub

    Private Sub writeTextFormat(ByVal textFormat As RMTextFormat)
        writePropertySectionText("Text", textFormat.ToString)
    End Sub

    Private Sub writeLineFormat(ByVal lineObject As RMLineObject)
        writePropertySectionText("Line", lineObject.ToString)
    End Sub

    Private Sub writeBorderFormat(ByVal border As RMBorder)
        With border
            writePropertySectionText("Border", .ToString)
        End With
    End Sub

    Private Sub writeCommonFormat(ByVal common As RMObjectFormat)
        With common
            writePropertySectionText("Common", .ToString)
        End With
    End Sub

    Private Sub writeNonEmptyText(ByVal prop As String, ByVal value As String)
        If value Is Nothing Then Exit Sub
        writeText(prop, value)
    End Sub


#End Region

End Class
