' Turns one in-memory report model into rows of a relational database; nothing is laid out as a
' document. generateOutput runs the steps in a fixed order: it clears any earlier reports row for
' the same file path and revision, inserts the reports row, and captures its autonumber in
' report_id. It then writes statistics, printer settings, servers with their tables and fields,
' table links, parameters, formulas, running totals, groups and sorts, and last the areas, each
' with its sections, report objects and formatting rows. Every statement runs on the shared
' command rmCmd over connection rmCon, so initializeOutput or SetDatabaseObjects must have opened
' them first. Field, table, object and formula ids come from counters in the instance, and the
' fields table acts as a name-and-kind registry that getFieldId searches and extends.
Option Compare Text

Imports ObjectModel
Imports ADODB

''' <summary>
''' Writes the analysed structure of a report as rows in an Access database through ADODB. Most
''' statements are built as SQL text: text values are quoted by formatString, and numbers and
''' booleans are concatenated bare; the blob and crosstab rows take their values as parameters.
''' Ids come from in-memory counters.
''' </summary>
Public Class databaseWriter : Inherits ReportWriter

    Private Shared wordApplication As Object
    Private selection As Object
    Private actDoc As Object
    Private halfInchIndent As Double
    Private docTemplate As DocumentTemplate
    Private isInEvalMode As Boolean
    Private currentTable As Object
    Private databaseOutputPath As String
    Private existingCon As Connection
    Private cmd As Command
    Private rmCon As Connection
    ''' <summary>
    ''' The one command that every text statement in the class goes through. Each method replaces
    ''' CommandText just before Execute, so nothing can rely on text left over from an earlier call.
    ''' </summary>
    Private rmCmd As Command
    Private dbcreate As dbCreator
    ''' <summary>
    ''' Empty until initialize or initializeOutput sets it to RMConfig.DBPath plus the fixed
    ''' database file name. After that it is kept for every later report this instance writes.
    ''' </summary>
    Private dbPath As String = ""
    Private rmSQL As String
    Private Shared log As log4net.ILog
    ''' <summary>
    ''' Set by generateOutput for each report. getFieldId reads its first server's tables, and
    ''' fillBlobObject resolves data source names through it.
    ''' </summary>
    Private currentReport As RMReport
    ''' <summary>
    ''' Each counter holds the last id its getNext function handed out. generateOutput resets
    ''' objectId, fieldId, tableId, objectSummaryId and conditionalFormulaId to 0 for each report,
    ''' so those ids are unique only together with report_id. serverId, databaseId and fontId are
    ''' not reset and keep counting for the life of the instance.
    ''' </summary>
    Private objectId, nextfieldId, fieldId, tableId, databaseId, serverId, fontId, objectSummaryId, conditionalFormulaId As Long
    ''' <summary>
    ''' Autonumber of the reports row inserted by fillreportdata. Every later insert copies it into
    ''' its report_id column, so no other row may be written before fillreportdata has succeeded.
    ''' </summary>
    Private report_id As Integer
    Private rmConnectionString As String
    Dim _adExecuteNoRecords As ADODB.CommandTypeEnum
    Private Property adExecuteNoRecords() As ADODB.CommandTypeEnum
        Get
            Return _adExecuteNoRecords
        End Get
        Set(ByVal value As ADODB.CommandTypeEnum)
            _adExecuteNoRecords = value
        End Set
    End Property
    ''' <summary>
    ''' Readies the database file before any report is written. It creates the dbCreator, fills in
    ''' dbPath and a default Jet OLE DB connection string when none is configured, and asks
    ''' dbCreator to bring the file's schema up to date.
    ''' </summary>
    Friend Overrides Sub initialize(ByVal writerConfig As WriterConfig, ByVal isInEvalMode As Boolean)
        ' The flag comes from RMConfig.isDemo rather than from the argument of the same name.
        Me.isInEvalMode = RMConfig.isDemo
        dbcreate = New dbCreator
        If dbPath = "" Then
            dbPath = RMConfig.DBPath & "RptMiner5.mdb"
        End If
        ' A connection string already set in RMConfig is kept, so only an unset one points at the
        ' default file under RMConfig.DBPath.
        If RMConfig.ConnectionString = "" Then
            RMConfig.ConnectionString = "Provider=Microsoft.JET.OLEDB.4.0;Data Source=" & RMConfig.DBPath & "RptMiner5.mdb;"
        End If
        dbcreate.UpdateRptDatabaseSchema(dbPath)
    End Sub
    ''' <summary>
    ''' Creates the shared command and connection on first use and links them. The connection is
    ''' opened only when it is created here, so one that already exists is reused as it stands.
    ''' </summary>
    Public Sub SetDatabaseObjects()
        If rmCmd Is Nothing Then
            rmCmd = New CommandClass
        End If
        If rmCon Is Nothing Then
            rmCon = New ConnectionClass
            rmCon.Open(RMConfig.ConnectionString)
        End If
        ' The link is made only when the command has no connection yet, so a command already bound
        ' elsewhere keeps its connection.
        If rmCmd.ActiveConnection Is Nothing Then
            rmCmd.ActiveConnection = rmCon
        End If
    End Sub
    ''' <summary>
    ''' Starts the writing of one report. It sets the shared logger that every fill method uses,
    ''' makes sure the creator, the path, the connection and the command exist, updates the schema,
    ''' and then hands the report to generateOutput on rmCon. report.name is passed as both the
    ''' display name and the file name argument.
    ''' </summary>
    Protected Overrides Sub initializeOutput(ByVal report As RMReport, ByVal writerConfig As WriterConfig)
        ' log is Shared and only assigned here, so this line must run before any method that logs,
        ' including generateOutput.
        log = log4net.LogManager.GetLogger("RMLog")
        If dbcreate Is Nothing Then
            dbcreate = New dbCreator
        End If
        If dbPath = "" Then
            dbPath = RMConfig.DBPath & "RptMiner5.mdb"
        End If
        If rmCon Is Nothing Then
            rmCon = New ConnectionClass
        End If
        ' An ADODB connection keeps its ConnectionString once opened, so Open runs only for a
        ' connection object that has never been opened.
        If rmCon.ConnectionString = "" Then
            rmCon.Open(RMConfig.ConnectionString)
        End If
        If rmCmd Is Nothing Then
            rmCmd = New CommandClass
        End If
        If rmCmd.ActiveConnection Is Nothing Then
            rmCmd.ActiveConnection = rmCon
        End If
        ' The schema is updated again on every report, so the tables exist even when initialize
        ' was not called before.
        dbcreate.UpdateRptDatabaseSchema(dbPath)
        ' Every row for the report is written inside this call; once it returns, the work for this
        ' report is complete.
        generateOutput(report, report.name, dbPath, report.name, rmCon)
    End Sub


    ''' <summary>
    ''' These layout members and the header, text and buffer overrides below have empty bodies,
    ''' because a database writer lays out no document; calls to them return at once and leave the
    ''' database untouched.
    ''' </summary>
    Private Sub updateFieldsOnTemplate(ByVal report As RMReport)
    End Sub
    Private Sub updateFieldsInSelection(ByVal report As RMReport)
    End Sub
    Private Sub replaceField(ByVal field As [Object], ByVal replacementString As String)
    End Sub
    Private Sub selectSearchText(ByVal searchString As String)
    End Sub
    Private Sub writeDocumentHeader(ByVal rptTitle As String, ByVal writerConfig As WriterConfig)
    End Sub
    Private Sub setPropertyTitleFontStyle(ByVal writerConfig As WriterConfig)
    End Sub
    Protected Overrides Sub setColumnLayout(ByVal tableName As String, ByVal numRows As Integer, ByVal headerCols() As String, Optional ByVal colWidths() As Integer = Nothing)
    End Sub
    Protected Overrides Sub drawPreviewScreen(ByVal rpt As RMReport)
    End Sub
    Protected Overrides Sub writeColumnData(ByVal tableName As String, ByVal columnDataList() As String, ByVal rowCounter As Integer)
    End Sub
    Protected Overrides Sub doneWritingColumnData()
    End Sub
    Private Sub formatNewParagraph(ByVal leftIndent As Long, ByVal firstLineIndent As Long, ByVal alignment As Long)
    End Sub
    Public Sub MoveToEndOfTable()
    End Sub
    Friend Overrides Sub abandonOutput()
    End Sub
    Friend Overrides Sub cleanup()
    End Sub

    ''' <summary>
    ''' Returns an empty string, because rows are committed as generateOutput runs and no output
    ''' file is produced.
    ''' </summary>
    Protected Overrides Function saveOutput(ByVal writerConfig As WriterConfig, ByVal rptFileName As String) As String
        Return ""
    End Function

    Protected Overrides Sub writeFirstLevelHeader(ByVal text As String)

    End Sub

    Protected Overrides Sub writeSecondLevelHeader(ByVal text As String)

    End Sub

    Protected Overrides Sub writeThirdLevelHeader(ByVal text As String)

    End Sub

    Protected Overrides Sub writeFourthLevelHeader(ByVal text As String)

    End Sub

    Protected Overrides Sub writeAreaHeader()

    End Sub

    Protected Overrides Sub writeSubSectionName(ByVal value As String)

    End Sub

    Protected Overrides Sub writeInnerSubSectionName(ByVal value As String)

    End Sub

    Protected Overrides Sub writePropertySectionText(ByVal propSectionText As String, ByVal text As String)

    End Sub

    Protected Overrides Sub writePropertySectionText(ByVal spacerText As String, ByVal propSectionText As String, ByVal text As String)

    End Sub

    Protected Overrides Sub writePropertySectionText(ByVal text As String)

    End Sub

    Protected Overrides Sub writeText(ByVal value As String)

    End Sub

    Protected Overrides Sub writeText(ByVal prop As String, ByVal value As String)

    End Sub

    Protected Overrides Sub flushBuffer()

    End Sub

    ''' <summary>
    ''' Fixed text that identifies this writer among the ReportWriter kinds.
    ''' </summary>
    Public Overrides ReadOnly Property WriterType() As String
        Get
            Return "Database"
        End Get
    End Property

    ''' <summary>
    ''' Writes one complete report. The order is required. The reports row comes first because
    ''' it sets report_id, which every later row carries. Servers and tables must exist before
    ''' table links are resolved by name. Parameters, formulas, running totals, group names and
    ''' sorts go into fields before areas, so field objects find them. Rows already inserted stay
    ''' when a later step fails.
    ''' </summary>
    Friend Sub generateOutput(ByVal masterReport As RMReport, ByVal rptName As String, ByVal dbOutputPath As String, ByVal reportFileName As String, Optional ByVal existingCon As Connection = Nothing)
        ' log is assigned in initializeOutput. A direct call made before that fails on this line,
        ' outside the Try.
        If log.IsDebugEnabled() Then log.Debug("Generating DB for report: " & rptName)
        Try
            ' Clears earlier reports rows for this file path and revision, so a rerun does not
            ' leave two reports rows for the same report. A failure here is only logged and the
            ' writing goes on.
            deleteReportData(masterReport)
            ' Must be set before any fill step, because getFieldId and fillBlobObject read the
            ' current report through this field.
            Me.currentReport = masterReport
            ' Resetting the counters makes field, table, object and formula ids start again at 1
            ' for each report.
            objectId = 0
            fieldId = 0
            tableId = 0
            objectSummaryId = 0
            conditionalFormulaId = 0
            ' Only fillreportdata, fillDatabaseTableLinksTable and fillAreasData can return
            ' nonzero. The other fill functions return the Integer default 0, so their failures
            ' reach the Catch only as exceptions.
            If fillreportdata(masterReport) <> 0 Then
                Throw New System.Exception("Error updating Report table in database")
            End If
            If fillReportStatsData(masterReport.Statistics) <> 0 Then
                Throw New System.Exception("Error updating Statistics table in database")
            End If
            If fillPrinterData(masterReport.PrintOptions) <> 0 Then
                Throw New System.Exception("Error updating Printer table in database")
            End If
            If fillDatabaseData(masterReport.DBServers) <> 0 Then
                Throw New System.Exception("Error updating Database table in database")
            End If
            If fillDatabaseTableLinksTable(masterReport.TableLinks) <> 0 Then
                Throw New System.Exception("Error updating TableLinktable in database")
            End If
            If fillParameterFields(masterReport.ParameterFields) <> 0 Then
                Throw New Exception("Error updating Parameters table in database")
            End If
            If fillFormulaFieldsData(masterReport.FormulaFields) <> 0 Then
                Throw New Exception("Error updating Forumlas table in database")
            End If
            If fillRunningTotalFieldsData(masterReport.RunningTotalFields) <> 0 Then
                Throw New Exception("Error updating RunningTotalFields table in database")
            End If
            If fillGroupNameFieldsData(masterReport.Groups) <> 0 Then
                Throw New Exception("Error updating GroupNameFields table in database")
            End If
            If fillSortFields(masterReport) <> 0 Then
                Throw New Exception("Error updating SortFields table in database")
            End If
            If fillAreasData(masterReport.Areas) <> 0 Then
                Throw New Exception("Error updating Areas table in database")
            End If
        Catch ex As System.Exception
            ' Any exception is shown in a message box and swallowed, so initializeOutput returns
            ' normally and its caller gets no error.
            MsgBox("Error writing to database - " & ex.ToString)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Deletes only from the reports table, matching both the file path and the revision number, so
    ''' other revisions of the same file are kept.
    ''' </summary>
    Private Sub deleteReportData(ByVal report As RMReport)
        If log.IsDebugEnabled() Then log.Debug("Deleting report Data")
        Dim sqlstr As String
        Try
            ' For example, path C:\R\a.rpt with revision 3 gives: delete from reports where
            ' reportfilename = 'C:\R\a.rpt' and revisionNumber = 3.
            sqlstr = "delete from reports where reportfilename = " & formatString(report.FilePath) & " and revisionNumber = " & report.Statistics.revisionNumber
            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)
        Catch ex As System.Exception
            If log.IsErrorEnabled Then log.Error("Error deleting report Data - " & ex.ToString)
        End Try
    End Sub
    Private Sub fillreportOwnerdata(ByVal report As RMReport)
    End Sub
    ''' <summary>
    ''' Inserts the one reports row and sets report_id from its autonumber. It returns 0 on success
    ''' and 1 when the insert or the identity read throws. The owner lookup runs outside the Try, so
    ''' an exception there goes straight to generateOutput's Catch instead.
    ''' </summary>
    Private Function fillreportdata(ByVal report As RMReport) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing report data")
        Dim returnval As Integer
        Dim retrieved As Integer
        Dim sqlstr As String
        With report

            Dim rstReportId As Recordset
            Dim reportOwner As String
            ' Line breaks are removed and outer spaces trimmed before the name is compared.
            reportOwner = Trim(Replace(RMConfig.ReportOwner, vbCrLf, ""))
            If reportOwner = " " Or reportOwner = "" Then
                retrieved = -1
            Else
                retrieved = 0
                ' A name with no reportowner row leaves retrieved at 0, and a matching row gives
                ' its id.
                rmCmd.CommandText = "Select reportOwner_id from reportowner where name = " & formatString(reportOwner)
                rstReportId = rmCmd.Execute
                If Not rstReportId.EOF Then
                    retrieved = rstReportId.Fields("ReportOwner_Id").Value
                End If
            End If
            sqlstr = "insert into reports " _
            & "(reportfilename, reportname,revisionnumber, author, comments, subject,  title,  topmargin, bottommargin, leftmargin, rightmargin, " _
            & "CanSelectDistinctRecords, EnableAsyncQuery, EnablePushDownGroupBy, EnableSaveDataWithReport, EnableSavePreviewPicture, " _
            & "enableSaveSummariesWithReport, EnableSelectDistinctRecords,EnableUseDummyData, ErrorOnMaxNumOfRecords,  HasRecords, HasSavedData, " _
            & " InitialDataContext,  InitialReportPartName, MaxNumOfRecords, recordselectionformula, SQLStatement, TotalDesignerHeight, TotalSections  "
            ' The column is added only when an owner name is configured. The matching test further
            ' down appends the value, and the two tests must stay in step or the column and value
            ' counts differ.
            If retrieved <> -1 Then
                sqlstr = sqlstr & ", reportOwner_Id"
            End If
            ' Text values go through formatString. Numbers and Booleans are concatenated bare, so
            ' a Boolean appears as the word True or False.
            sqlstr = sqlstr & ") values (" _
            & formatString(.FilePath) & ", " _
            & formatString(getReportName(.FilePath)) & ", " _
            & .Statistics.revisionNumber & ", " _
            & formatString(.SummaryInfo.author) & ", " _
            & formatString(.SummaryInfo.comments) & ", " _
            & formatString(.SummaryInfo.subject) & ", " _
            & formatString(.SummaryInfo.title) & ", " _
            & .PrintOptions.PageMargins.topMargin & ", " _
            & .PrintOptions.PageMargins.bottomMargin & ", " _
            & .PrintOptions.PageMargins.leftMargin & ", " _
            & .PrintOptions.PageMargins.rightMargin & ", " _
            & .Options.CanSelectDistinctRecords & ", " _
            & .Options.EnableAsyncQuery & ", " _
            & .Options.EnablePushDownGroupBy & ", " _
            & .Options.EnableSaveDataWithReport & ", " _
            & .Options.EnableSavePreviewPicture & ", " _
            & .Options.EnableSaveSummariesWithReport & ", " _
            & .Options.EnableSelectDistinctRecords & ", " _
            & .Options.EnableUseDummyData & ", " _
            & .Options.ErrorOnMaxNumOfRecords & ", " _
            & formatString(.Options.HasRecords) & ", " _
            & .Options.HasSavedData & ", " _
            & formatString(.Options.InitialDataContext) & ", " _
            & formatString(.Options.InitialReportPartName) & ", " _
            & .Options.MaxNumOfRecords & ", " _
            & formatString(.RecordSelectionFormula) & ", " _
            & formatString(.Sql) & ", " _
            & .totalDesignerHeight & ", " _
            & .TotalSections & " "
            ' Appends 0 for a configured owner that has no reportowner row, or the owner's id.
            If retrieved <> -1 Then
                sqlstr = sqlstr & ", " & retrieved
            End If

            sqlstr = sqlstr & ")"

        End With
        Try
            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)
            ' @@identity returns the last autonumber created on this connection, here the new
            ' reports row. It must run before any other insert on rmCon.
            rmCmd.CommandText = "select @@identity"
            Dim rs As Recordset
            rs = rmCmd.Execute()
            ' From here on, report_id keys every row this report writes.
            report_id = rs.Fields(0).Value
            returnval = 0
        Catch ex As System.Exception
            If log.IsDebugEnabled() Then log.Debug("Error writing report data - " & ex.ToString)
            returnval = 1
        End Try

        Return returnval
    End Function
    ''' <summary>
    ''' Returns the text after the last backslash or slash, e.g. "C:\Reports\Sales.rpt" gives
    ''' "Sales.rpt". With neither, InStrRev returns 0 and the whole string comes back.
    ''' </summary>
    Private Function getReportName(ByVal reportFileName As String) As String
        ' Slashes are turned into backslashes only to find the cut position, and Mid cuts the
        ' original string. So "a/b\c.rpt" gives position 4 and then "c.rpt".
        getReportName = Mid(reportFileName, InStrRev(Replace(reportFileName, "/", "\"), "\") + 1)

    End Function
    ''' <summary>
    ''' Writes one report_statistics row from the report's statistics. The dates are stored as
    ''' quoted text, not as date values.
    ''' </summary>
    Private Function fillReportStatsData(ByVal reportStats As RMStatistics) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing report_statistics data")
        Dim returnVal As Integer
        Dim sqlstr As String
        With reportStats

            sqlstr = "insert into report_statistics (Report_Id, " _
            & "created, lastPrinted, lastsaved, lastsavedby, CRVersion, revisionnumber, totaledittime) values" _
            & "( " _
            & report_id & "," _
            & formatString(CStr(.Created)) & "," _
            & formatString(CStr(.LastPrinted)) & "," _
            & formatString(CStr(.LastSaved)) & "," _
            & formatString(.LastSavedBy) & "," _
            & formatString(.CRVersion) & "," _
            & .revisionNumber & "," _
            & formatString(.TotalEditTime) & _
            ")"

        End With
        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)
    End Function
    ''' <summary>
    ''' Writes one printer row with the driver, paper and port settings as text, and the page
    ''' content size both in its own units and in twips as bare numbers.
    ''' </summary>
    Private Function fillPrinterData(ByVal printer As RMPrintOptions) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing printer data")
        log.Debug("Writing printer data")
        Dim returnVal As Integer
        Dim sqlstr As String
        With printer
            sqlstr = "insert into printer (Report_Id, driver, " _
            & "paperorientation, papersize, papersource, portname, printerduplex, " _
            & " printername , ContentHeight, ContentWidth, " _
            & "ContentHeightTwips, ContentWidthTwips) values " _
            & "(" & report_id & "," _
            & formatString(.DriverName) & "," _
            & formatString(.PaperOrientation) & "," _
            & formatString(.PaperSize) & "," _
            & formatString(.PaperSource) & "," _
            & formatString(.PortName) & "," _
            & formatString(.PrinterDuplex) & "," _
            & formatString(.PrinterName) & "," _
            & .PageContentHeight & "," _
            & .PageContentWidth & "," _
            & .PageContentHeightTwips & "," _
            & .PageContentWidthTwips & ")"


        End With
        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)
    End Function
    ''' <summary>
    ''' Writes each server in list order; an empty list writes nothing. retCode is never assigned,
    ''' so the function returns 0.
    ''' </summary>
    Private Function fillDatabaseData(ByVal servers As List(Of RMDBServer)) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing RMDBServer data")
        ' Can have mulitiple servers. Loop through databases
        Dim server As RMDBServer
        Dim retCode As Integer
        ' Each server adds a servers row, a databases row, and then rows for its tables and their
        ' fields.
        For Each server In servers
            fillDatabaseServerData(server)
        Next server
        Return retCode
    End Function
    ''' <summary>
    ''' For one server, inserts its servers row and a databases row, and then writes every table of
    ''' its database. The tables are numbered under the server id that getNextServerId has just
    ''' assigned.
    ''' </summary>
    Private Sub fillDatabaseServerData(ByVal server As RMDBServer)

        If log.IsDebugEnabled() Then log.Debug("Writing Servers data")
        Dim databaseId As Integer
        Dim dbtable As RMTable

        With server

            ' Just fill database data for now. Might not need anything else

            'insert record for server.
            getNextServerId()
            Dim sstr As String
            ' getNextServerId has just advanced serverId. That counter, not the servers row's
            ' autonumber, is what the table rows below store as server_id.
            sstr = "insert into servers (Report_Id,name, displayname, ConnectionString,kind) values " _
            & "(" & report_id _
            & ", " & formatString(server.serverName) _
            & ", " & formatString(server.DisplayName) _
            & ", " & formatString(server.connectionString) _
            & ", " & formatString(server.database.kind) _
            & " )"
            rmCmd.CommandText = sstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)

            'insert record for database
            databaseId = getNextDatabaseId()

            ' The databases row stores server_id 0 and reuses the server name as its name. Its
            ' kind comes from the server's database, like the servers row.
            sstr = "insert into databases (Report_Id,server_id,  name, kind) values " _
            & "(" & report_id _
            & ", 0, " & formatString(server.serverName) _
            & ", " & formatString(server.database.kind) _
            & " )"
            rmCmd.CommandText = sstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)

            'insert records for tables, loop through tables
            For Each dbtable In server.database.tables
                ' serverId is not reset between reports, so the first server of a second report
                ' run by the same instance passes 2.
                fillDatabaseTablesTable(serverId, dbtable)
            Next dbtable

        End With
    End Sub
    Private Sub fillDatabaseTable(ByVal database As RMDBServer)

    End Sub
    ''' <summary>
    ''' Advances tableId and writes one tables row under that id, then one DatabaseFields row per
    ''' field. table_id values therefore run 1, 2, 3 across all servers of a report. The location
    ''' column holds the table's alias.
    ''' </summary>
    Private Sub fillDatabaseTablesTable(ByVal RptServerId As Long, ByVal table As RMTable)
        If log.IsDebugEnabled() Then log.Debug("Writing DB tables data")
        Dim sqlstr As String
        With table
            ' The returned value is not kept. The insert and the field loop both read the advanced
            ' class field tableId.
            getNextTableId()

            sqlstr = "insert into tables (Report_Id, server_id, table_id, " _
            & " descriptivename,  name, location) values (" _
            & report_id & ", " _
            & RptServerId & ", " _
            & tableId & ", " _
            & formatString(.description) & ", " _
            & formatString(.name) & ", " _
            & formatString(.tableAlias) _
            & ")"
            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)

            If log.IsDebugEnabled() Then log.Debug("Writing DB DatabaseFields data for " & table.name)
            Dim dbField As RMDBField
            ' Every field of this table is written while tableId still holds this table's id.
            For Each dbField In table.fields
                fillDatabaseTableFieldsTable(tableId, dbField)
            Next dbField
        End With

    End Sub
    ''' <summary>
    ''' Writes one DatabaseFields row. Its field_id comes from the same fieldId counter that numbers
    ''' the fields rows, so within one report a database field and, for example, a formula never
    ''' share an id.
    ''' </summary>
    Private Sub fillDatabaseTableFieldsTable(ByVal Table_id As Integer, ByVal field As RMDBField)
        Dim sqlstr As String
        Dim nextfieldId As Integer
        With field
            ' The local nextfieldId hides the class field of the same name, so the class field
            ' stays unchanged.
            nextfieldId = getNextFieldId()

            ' The Table_id column is written from the class counter tableId, which equals the
            ' Table_id argument when fillDatabaseTablesTable calls this method. Columns map as:
            ' databasefieldname from name, name from shortName, tablealiasname from longName.
            sqlstr = "insert into DatabaseFields (report_id, " _
            & "field_id, Table_id, databasefielddisplayname, databasefieldname, name, numberofbytes, " _
            & "tablealiasname, valuetype) values(" _
            & report_id & ", " _
            & nextfieldId & ", " _
            & tableId & ", " _
            & formatString(field.DisplayName) & ", " _
            & formatString(field.name) & ", " _
            & formatString(field.shortName) & ", " _
            & field.length & ", " _
            & formatString(field.longName) & ", " _
            & formatString(field.type) & ")"

        End With
        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)


    End Sub
    ''' <summary>
    ''' For each link, resolves the source and target table names to table_id values, inserts a
    ''' TableLinks row, reads its autonumber, and writes the linked field pairs. returnCode adds up
    ''' the per-link results. An exception ends the loop, and the empty Catch then lets the function
    ''' return 0.
    ''' </summary>
    Private Function fillDatabaseTableLinksTable(ByVal links As List(Of RMTableLink)) As Integer

        If log.IsDebugEnabled() Then log.Debug("Writing DatabaseTableLinks data")
        Dim counter As Integer
        Dim linkId As Integer
        Dim returnval As Integer
        Dim returnCode As Integer = 0
        log.Debug("Writing DB table links data")
        Dim sqlstr As String
        With links
            Try
                Dim sourceTableId As Integer
                Dim targetTableId As Integer
                Dim link As RMTableLink
                Dim rst As Recordset
                Dim sourceLinkTableId As Integer
                ' An empty link list writes nothing and returns 0.
                For counter = 0 To links.Count - 1
                    link = links.Item(counter)
                    ' getTableId reads the first row that matches by name. A table name with no
                    ' row raises an error at EOF, which ends the loop through the Catch.
                    sourceLinkTableId = getTableId(report_id, link.sourceTable)
                    targetTableId = getTableId(report_id, link.targetTable)
                    ' lookuptype is always stored as empty text.
                    sqlstr = "insert into TableLinks (Report_Id, destinationtable_id, jointype, lookuptype, sourcetable_id) values (" _
                    & report_id & ", " _
                    & targetTableId & ", " _
                    & formatString(link.joinType) & ", " _
                    & "'', " _
                    & sourceLinkTableId & ")"

                    rmCmd.CommandText = sqlstr
                    rmCmd.Execute(, , CommandTypeEnum.adCmdText)

                    'Need to get id just filled in. Use select @@identity
                    rmCmd.CommandText = "select @@identity"
                    rst = rmCmd.Execute()

                    ' When @@identity does not come back as a number, linkId falls back to 0 and
                    ' the field pairs are stored under link 0.
                    If IsNumeric(rst.Fields(0).Value) Then
                        linkId = rst.Fields(0).Value
                    Else
                        linkId = 0
                    End If
                    ' For example, two links whose last field pair fails to insert add 1 each, so
                    ' 2 is returned.
                    returnval = fillDatabaseTableLinkFieldsTable(linkId, sourceLinkTableId, link.sourceFields, targetTableId, link.targetFields)
                    returnCode += returnval
                Next counter

                Return returnCode

            Catch ex As System.Exception

            End Try
        End With
    End Function
    ''' <summary>
    ''' Pairs sourceFields(i) with destinationFields(i) by index. destinationFields must therefore
    ''' hold at least as many items as sourceFields, and any extra destination items are ignored.
    ''' The result reflects only the last pair: 0 if its insert worked and 1 if it threw. An empty
    ''' list returns 0.
    ''' </summary>
    Private Function fillDatabaseTableLinkFieldsTable(ByVal linkId As Integer, ByVal sourceTableId As Integer, ByVal sourceFields As List(Of String), ByVal destinationTableId As Integer, ByVal destinationFields As List(Of String)) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing DB FieldLinks data")
        Dim counter As Integer
        With sourceFields
            ' Each name is resolved with the kind "FK Link", so a name found nowhere gets a new
            ' fields row of that kind.
            For counter = 0 To sourceFields.Count - 1
                Dim sqlstr As String
                Dim sourceFieldName As String
                Dim destinationFieldName As String
                sourceFieldName = sourceFields.Item(counter)
                destinationFieldName = destinationFields.Item(counter)
                Dim sourceFieldId As Integer
                Dim destinationFieldId As Integer
                'If the field does not exist, create it
                sourceFieldId = getFieldId(sourceFieldName, report_id, "FK Link")
                destinationFieldId = getFieldId(destinationFieldName, report_id, "FK Link")
                sqlstr = "insert into FieldLinks (link_id, report_id, sourceField_Id , destinationField_Id) values (" _
                & linkId & ", " _
                & report_id & ", " _
                & sourceFieldId & ", " _
                & destinationFieldId & ")"

                rmCmd.CommandText = sqlstr

                ' Only the insert is guarded here. A failing field lookup throws out to
                ' fillDatabaseTableLinksTable.
                Try
                    rmCmd.Execute(, , CommandTypeEnum.adCmdText)
                    fillDatabaseTableLinkFieldsTable = 0
                Catch ex As System.Exception
                    fillDatabaseTableLinkFieldsTable = 1
                End Try
            Next counter
        End With
    End Function
    ''' <summary>
    ''' Returns the table_id of the first tables row with this name in this report. With no match,
    ''' reading Fields(0) at EOF raises an error to the caller.
    ''' </summary>
    Private Function getTableId(ByVal reportId As Long, ByVal tableName As String) As Integer
        Dim rs As Recordset
        rmCmd.CommandText = "select table_id from tables where name = " & formatString(tableName) & " and report_id = " & reportId
        rs = rmCmd.Execute

        getTableId = rs.Fields(0).Value
    End Function
    Private Function getServerId(ByVal reportId As Long, ByVal serverName As String) As Integer
        Dim rs As Recordset
        rmCmd.CommandText = "select server_Id from servers where name = " & formatString(serverName) & " and report_id = " & reportId
        rs = rmCmd.Execute

        getServerId = rs.Fields(0).Value
    End Function
    Private Function getDatabaseId(ByVal reportId As Long, ByVal databaseName As String) As Integer
        Dim rs As Recordset
        rmCmd.CommandText = "select database_Id from Databases where name = " & formatString(databaseName) & " and report_id = " & reportId
        rs = rmCmd.Execute

        getDatabaseId = rs.Fields(0).Value
    End Function

    ''' <summary>
    ''' Unlike the other lookups, returns -1 instead of failing when no row matches. It searches the
    ''' Name column, which fillDatabaseTableFieldsTable fills from the field's shortName.
    ''' </summary>
    Private Function getDatabaseFieldId(ByVal fieldName As String, ByVal reportId As Long) As Long
        Dim rs As Recordset
        rmCmd.CommandText = "select field_id from databasefields where Name = " & formatString(fieldName) & " and report_id = " & reportId
        rs = rmCmd.Execute

        If rs.EOF Then
            getDatabaseFieldId = -1
        Else
            getDatabaseFieldId = rs.Fields(0).Value
        End If


    End Function
    ''' <summary>
    ''' Resolves a field name to a field_id in three steps. First, a fields row with the same name,
    ''' report and kind. Then, a DatabaseFields row with that name, which is copied into fields
    ''' under the same id. Last, a new fields row of the given kind, or -1 when insertIfMissing is
    ''' False. For example, "Amount" found in DatabaseFields with id 7 and not yet in fields gives a
    ''' fields row with id 7, and 7 is returned.
    ''' </summary>
    Private Function getFieldId(ByVal fieldName As String, ByVal reportId As Long, ByVal fieldkind As String, Optional ByVal insertIfMissing As Boolean = True) As Long
        Dim rs As Recordset
        ' Matching on kind means the same name with a different kind counts as a different field.
        rmCmd.CommandText = "select field_id from fields where Name = " & formatString(fieldName) & " and report_id = " & reportId & " and kind = " & formatString(fieldkind)
        rs = rmCmd.Execute()
        Dim dbTable As RMTable
        Dim tableField As RMField
        Dim databaseFieldId As Long
        Dim databaseFlag As Integer
        ' No row of the given kind exists for this name in this report.
        If rs.EOF Then
            'try to get the id from the databasefields collection.
            databaseFieldId = getDatabaseFieldId(fieldName, reportId)
            'If the databasefield exists 
            If databaseFieldId <> -1 Then
                ' This branch needs at least one server on the current report. When the name is in
                ' DatabaseFields but no table of the first server holds it, nothing is assigned
                ' and 0 is returned.
                databaseFlag = 0
                For Each dbTable In currentReport.DBServers(0).database.tables
                    For Each tableField In dbTable.fields
                        ' Option Compare Text makes this comparison case-insensitive, so "amount"
                        ' matches "Amount".
                        If tableField.name = fieldName Then
                            ' Only the first matching table field is copied, so a name found in
                            ' two tables produces one fields row.
                            If databaseFlag = 0 Then
                                ' insertField stores the table field's own kind, not fieldkind. A
                                ' later lookup with a different kind will therefore not find this
                                ' row in the first step.
                                insertField(tableField, databaseFieldId)
                                databaseFlag = -1
                                getFieldId = databaseFieldId
                            End If
                        End If
                    Next
                Next
            ElseIf insertIfMissing Then
                ' insertField2 returns 0 when its insert fails, so the caller then stores field_id
                ' 0.
                getFieldId = insertField2(fieldName, fieldkind)
            Else
                ' The caller writes the missing field itself.
                getFieldId = -1
            End If

        Else
            ' The first matching row wins, since several rows with the same name and kind would
            ' all match.
            getFieldId = rs.Fields(0).Value
        End If
    End Function
    ''' <summary>
    ''' For each parameter, registers a fields row and then writes a ParameterFields row under that
    ''' id. Only the name, display name, type, description and kind come from the model; the other
    ''' columns are fixed as 0 or empty text.
    ''' </summary>
    Private Function fillParameterFields(ByVal parameters As List(Of RMParameterField)) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing parameterfields data")
        Dim parameter As RMParameterField
        Dim sqlstr As String
        For Each parameter In parameters

            ' fieldId here is the shared class counter. insertField2 advances it, so it then
            ' holds this parameter's id; its result, 0 on a failed insert, is not assigned back.
            insertField2(parameter.name, parameter.kind)
            ' The thirty columns and thirty values below are matched by position. A new column
            ' needs its value at the same place in the values list.
            sqlstr = "insert into ParameterFields (" _
            & "report_id, " _
            & "field_id, " _
            & "name, " _
            & "ParameterFieldName," _
            & "parameterType, " _
            & "Prompt," _
            & "kind, " _
            & "DisallowEditing," _
            & "DiscreteOrRangeKind," _
            & "EditMask," _
            & "EnableExclusiveGroup," _
            & "EnableMultipleValues," _
            & "EnableNullValue," _
            & "EnableRangeLimit," _
            & "EnableShowDescriptionOnly," _
            & "EnableSortBasedOnDesc," _
            & "GroupNumber," _
            & "IsCurrentValueSet," _
            & "IsDefaultValueSet," _
            & "MaximumValue," _
            & "MinimumValue," _
            & "NeedsCurrentValue," _
            & "NumberOfBytes," _
            & "NumberOfCurrentRanges," _
            & "NumberOfCurrentValues," _
            & "NumberOfDefaultValues," _
            & "PicklistSortMethod," _
            & "PlaceInGroup," _
            & "ReportName," _
            & "ValueType) " _
            & "values ( " _
            & report_id & ", " _
            & fieldId & ", " _
            & formatString(parameter.name) & ", " _
            & formatString(parameter.DisplayName) & ", " _
            & formatString(parameter.type) & ", " _
            & formatString(parameter.description) & ", " _
            & formatString(parameter.kind) & ", " _
            & 0 & ", " _
            & "'', " _
            & "'', " _
            & 0 & ", " _
            & 0 & ", " _
            & 0 & ", " _
            & 0 & ", " _
            & 0 & ", " _
            & 0 & ", " _
            & 0 & ", " _
            & 0 & ", " _
            & 0 & ", " _
            & "'', " _
            & "'', " _
            & 0 & ", " _
            & 0 & ", " _
            & 0 & ", " _
            & 0 & ", " _
            & 0 & ", " _
            & "'', " _
            & 0 & ", " _
            & "'', " _
            & "'')"
            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)
        Next parameter
    End Function
    Private Sub fillExportOptionsData(ByVal exportOptions As List(Of RMExportFormats))

    End Sub
    ''' <summary>
    ''' Registers each formula in fields and writes a FormulaFields row under the same id. An
    ''' exception shows a message box and stops the remaining formulas. generateOutput is not told,
    ''' and the steps after it still run.
    ''' </summary>
    Private Function fillFormulaFieldsData(ByVal formulaFields As List(Of RMFormulaField)) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing formula fields data")
        Dim counter As Integer
        Dim fieldNumber As Long
        Try
            For counter = 0 To formulaFields.Count - 1
                Dim formula As RMFormulaField
                formula = formulaFields.Item(counter)
                ' insertField returns 0 on a failed insert, so the FormulaFields row is then
                ' written with field_id 0.
                fieldNumber = insertField(formula)
                Dim sqlstr As String
                sqlstr = "insert into FormulaFields (Field_id, Report_Id, Name, FieldName, Kind, NumberOfBytes, ValueType, FormulaText) values (" _
                & fieldNumber & ", " _
                & report_id & ", " _
                & formatString(formula.name) & ", " _
                & formatString(formula.shortName) & ", " _
                & formatString(formula.kind) & ", " _
                & formula.length & ", " _
                & formatString(formula.type) & ", " _
                & formatString(formula.text) & ")"

                rmCmd.CommandText = sqlstr
                rmCmd.Execute(, , CommandTypeEnum.adCmdText)
            Next counter
        Catch ex As System.Exception
            ' Showing the message instead of rethrowing lets generateOutput carry on with running
            ' totals, groups, sorts and areas.
            MsgBox("Error writing Formula " & ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' GroupNumber is the zero-based position in the list, not a value taken from the group.
    ''' field_id is the fields row of the group's field, found as field objects find it.
    ''' </summary>
    Private Function fillGroupNameFieldsData(ByVal groupNameFields As List(Of RMGroup)) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing groupNameFields data")
        log.Debug("Writing group name fields data")
        Dim sqlstr As String
        Dim counter As Integer
        Dim fieldTableId As Long
        ' An empty group list writes nothing.
        For counter = 0 To groupNameFields.Count - 1

            Dim groupNameFld As RMGroup
            groupNameFld = groupNameFields.Item(counter)
            ' insertIfMissing keeps its default, so a group field found in neither fields nor
            ' DatabaseFields gets a new fields row of the group field's kind here.
            fieldTableId = getFieldId(groupNameFld.field.name, report_id, groupNameFld.field.kind)
            sqlstr = "insert into GroupNameFields (field_id, report_id, name, " _
            & "GroupNameConditionFormula, GroupNameFieldName, GroupNumber, NumberOfBytes, " _
            & "ValueType) values (" _
            & fieldTableId & ", " _
            & report_id & ", " _
            & formatString(groupNameFld.name) & ", " _
            & formatString(groupNameFld.formula) & ", " _
            & formatString(groupNameFld.field.name) & ", " _
            & counter & ", " _
            & groupNameFld.field.length & ", " _
            & formatString(groupNameFld.field.type) & ")"

            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)

        Next counter
    End Function
    ''' <summary>
    ''' Writes one SortFields row for each group, using the group's direction, and then one for each
    ''' record sort field. Each SortFields row is followed by a link row in GroupSortFields or
    ''' RecordSortFields that holds its autonumber. Groups and record sorts thus share SortFields,
    ''' and the link table tells them apart.
    ''' </summary>
    Private Function fillSortFields(ByVal rmrpt As RMReport) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing SortFields data")
        log.Debug("Writing sort fields data")
        Dim sqlstr As String
        Dim counter As Integer
        Dim thisfield As RMField
        Dim rs As Recordset
        Dim sortfieldId As Long
        Dim sortfield As RMSortField

        'Write the group details first
        For counter = 0 To rmrpt.Groups.Count - 1

            ' The group's field must resolve through getFieldId, which may insert it into fields
            ' when it is missing.
            thisfield = rmrpt.Groups.Item(counter).field

            sqlstr = "insert into SortFields (report_id, field_id, sortDirection) values (" _
                & report_id & ", " _
                & getFieldId(thisfield.name, report_id, thisfield.kind) & ", " _
                & formatString(rmrpt.Groups.Item(counter).sortDirection) & ")"
            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)

            ' Must follow the SortFields insert directly, so that @@identity names that row and
            ' not a fields row added by getFieldId.
            rmCmd.CommandText = "select @@identity"
            rs = rmCmd.Execute()

            sortfieldId = rs.Fields(0).Value
            ' Links the sort row to the group list, so readers can tell group sorts from record
            ' sorts.
            sqlstr = "insert into GroupSortFields (report_id, sortField_Id) values (" _
            & report_id & ", " _
            & sortfieldId & ")"

            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)

        Next counter
        'Write the record sort fields
        For counter = 0 To rmrpt.RecordSortFields.Count - 1
            ' Record sort fields are written after all the groups, so their SortFields autonumbers
            ' are higher than every group's.
            sortfield = rmrpt.RecordSortFields.Item(counter)
            ' An RMSortField is used as an RMField here, so the name and kind come from the sort
            ' field itself.
            thisfield = sortfield
            sqlstr = "insert into SortFields (report_id, field_id, sortDirection) values (" _
                & report_id & ", " _
                & getFieldId(thisfield.name, report_id, thisfield.kind) & ", " _
                & formatString(sortfield.Direction) & ")"

            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)

            rmCmd.CommandText = "select @@identity"
            rs = rmCmd.Execute()

            sortfieldId = rs.Fields(0).Value
            ' Links the sort row to the record sort list.
            sqlstr = "insert into RecordSortFields (report_id, sortField_Id) values (" _
                & report_id & ", " _
                & sortfieldId & ")"

            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)

        Next counter
    End Function
    Private Function fillSQLExpressionFields(ByVal sqlExpressionFields As List(Of RMExpressionValue)) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing SQLExpression data")
        Dim counter As Integer
        Dim fieldNumber As Long
        Dim expressionvalue As RMExpressionValue
    End Function
    Private Function fillSummaryFields(ByVal summaryFields As List(Of RMSummaryField), Optional ByVal objectName As String = "") As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing SummaryFields data")
    End Function
    ''' <summary>
    ''' Only registers each running total in the fields table through insertField. No table of its
    ''' own is written, and the returned id is not used.
    ''' </summary>
    Private Function fillRunningTotalFieldsData(ByVal runningTotalFields As List(Of RMRunningTotalField)) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing RunningTotalFields data")
        log.Debug("Writing running total fields data")
        Dim rmfieldId As Long
        Dim counter As Integer
        For counter = 0 To runningTotalFields.Count - 1
            Dim runningtotal As RMRunningTotalField
            runningtotal = runningTotalFields.Item(counter)
            ' Each running total takes the next fieldId value, so the ids follow the formulas'
            ' ids.
            rmfieldId = insertField(runningtotal)
        Next counter
    End Function
    ''' <summary>
    ''' Writes special variable fields that are not yet registered. Each gets a fields row and a
    ''' specialVarFields row under the same id. fillFieldObject calls it with a one-item list when a
    ''' field object shows a special variable.
    ''' </summary>
    Private Function fillSpecialVarFieldsData(ByVal specialvarfields As List(Of RMSpecialField)) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing SQLExpression data")
        log.Debug("Writing special var fields data")
        Dim sqlstr As String
        Dim fieldNumber As Long
        Dim counter As Integer
        With specialvarfields
            For counter = 0 To specialvarfields.Count - 1
                Dim specvarfield As RMSpecialField
                Dim alreadyExists As Long
                specvarfield = specialvarfields.Item(counter)
                'Check if the specvar field is already entered.
                'If it is, then we just retrieve it. 
                alreadyExists = getFieldId(specvarfield.Name, report_id, specvarfield.kind, False)
                ' -1 from getFieldId, called with insertIfMissing False, means no fields row and
                ' no DatabaseFields row has this name.
                If alreadyExists <> -1 Then
                    ' The first field already present ends the whole loop. For [A new, B present,
                    ' C new], only A is written.
                    Exit For
                Else
                    fieldNumber = insertField(specvarfield)
                End If
                ' Values map by position: Name and SpecialVarType both take kind, and ValueType
                ' and Kind both take type.
                sqlstr = "insert into specialVarFields (Field_Id, Report_Id" _
                & ", Name, SpecialVarType, ValueType, NumberOfBytes, Kind) values (" _
                & fieldNumber & ", " _
                & report_id & ", " _
                & formatString(specvarfield.kind) & ", " _
                & formatString(specvarfield.kind) & ", " _
                & formatString(specvarfield.type) & ", " _
                & specvarfield.length & ", " _
                & formatString(specvarfield.type) & ")"

                rmCmd.CommandText = sqlstr
                rmCmd.Execute(, , CommandTypeEnum.adCmdText)

            Next counter
        End With
    End Function
    ''' <summary>
    ''' area_id is the zero-based position in the list, not an autonumber. Area ids are
    ''' therefore unique only together with report_id, and they depend on list order. An
    ''' exception on any area stops the remaining areas, is logged at debug level and makes the
    ''' function return -1.
    ''' </summary>
    Private Function fillAreasData(ByVal areas As List(Of RMArea)) As Integer

        If log.IsDebugEnabled() Then log.Debug("Writing areas data")
        Dim count As Long
        Dim sqlstr As String
        Dim areaId As Integer
        Dim area As RMArea
        Dim returnCode As Integer = 0
        Try
            ' An empty area list writes nothing and returns 0.
            For count = 0 To areas.Count - 1
                area = areas.Item(count)
                '<--Build 4267(note:At a latter time specially after PSR11, it will be unnecessary to call easGetAreaNumber 
                ' instead use the areaNumber property of an RMArea object) -->
                areaId = count
                ' The square brackets quote the Name and Kind column names in the Jet SQL text.
                sqlstr = "insert into areas (Report_Id, area_id, [Name]," _
                & " [Kind], ClampPageFooter, HideForDrillDown, KeepTogether, " _
                & " NewPageAfter, NewPageBefore , PrintAtBottomOfPage, " _
                & "ResetPageNumberAfter, Suppress,  VisibleRecordNumberPerPage" _
                & ") values (" _
                & report_id & ", " _
                & areaId & ", " _
                & formatString(area.name) & ", " _
                & formatString(area.kind) & ", " _
                & area.EnableClampPageFooter & ", " _
                & area.EnableHideForDrillDown & ", " _
                & area.EnableKeepTogether & ", " _
                & area.EnableNewPageAfter & ", " _
                & area.EnableNewPageBefore & ", " _
                & area.EnablePrintAtBottomOfPage & ", " _
                & area.EnableResetPageNumberAfter & ", " _
                & area.EnableSuppress & ", " _
                & formatString(area.VisibleRecordNumberPerPage) & " )"
                rmCmd.CommandText = sqlstr
                rmCmd.Execute(, , CommandTypeEnum.adCmdText)

                ' Sections, and through them every report object and its formatting, are written
                ' straight after their area's row.
                fillSectionsData(areaId, count, area.Sections)
            Next count
        Catch ex As System.Exception
            If log.IsDebugEnabled() Then log.Debug("Error writing ParagraphFormatting: " & ex.ToString)
            fillAreasData = -1
        End Try
    End Function

    ''' <summary>
    ''' Writes each section under its zero-based position within the area, so a section is
    ''' identified by report_id, Area_Id and Section_Id together. Then it writes the section's
    ''' condition formulas and objects. Exceptions are not caught here and reach fillAreasData's
    ''' Catch.
    ''' </summary>
    Private Function fillSectionsData(ByVal areaId As Integer, ByVal areaNumber As Integer, ByVal sections As List(Of RMSection)) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing sections data")
        Dim Section As RMSection
        Dim count As Integer
        Dim sectionId, sectionNumber As Integer
        Dim sqlstr As String

        ' SectionNumber and Section_Id get the same position. SectionFriendlyName repeats the
        ' name, and MinimumHeight is fixed at 0.
        For count = 0 To sections.Count - 1
            Section = sections.Item(count)
            sectionNumber = count
            log.Debug(vbTab & vbTab & "Writing Sections Data: " & Section.name)
            sqlstr = "insert into sections (Report_Id, Area_Id, Section_Id," _
            & " Name, SectionFriendlyName, SectionNumber, BackColor," _
            & " CssClass, Height, Width, MinimumHeight, KeepTogether," _
            & " NewPageAfter, NewPageBefore, PrintAtBottom, ResetPageNumAfter," _
            & " Suppress, SuppressIfBlank, UnderlaySection) values (" & report_id _
            & ", " & areaId _
            & ", " & sectionNumber _
            & ", " & formatString(Section.name) _
            & ", " & formatString(Section.name) _
            & ", " & sectionNumber _
            & ", " & formatString(Section.BackgroundColor) _
            & ", " & formatString(Section.CssClass) _
            & ", " & Section.height _
            & ", " & Section.width _
            & ", " & 0 _
            & ", " & Section.EnableKeepTogether _
            & ", " & Section.EnableNewPageAfter _
            & ", " & Section.EnableNewPageBefore _
            & ", " & Section.EnablePrintAtBottomOfPage _
            & ", " & Section.EnableResetPageNumberAfter _
            & ", " & Section.EnableSuppress _
            & ", " & Section.EnableSuppressIfBlank _
            & ", " & Section.EnableUnderlaySection & ")"

            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)

            ' The formulas and objects are tagged with the same area and section numbers as the
            ' row just written.
            fillConditionFormulasForSection(report_id, areaId, sectionNumber, Section.ConditionFormulas)
            fillReportObjects(areaId, sectionNumber, Section.ReportObjects)
        Next count
    End Function
    ''' <summary>
    ''' Writes one ConditionalFormulas row per formula, tied to an area and section. The report_id
    ''' column comes from the class field; the reportId argument is not used.
    ''' </summary>
    Private Function fillConditionFormulasForSection(ByVal reportId As Long, ByVal areaId As Long, ByVal sectionId As Long, ByVal conditionFormulas As List(Of RMConditionalFormula)) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing conditionalformulas data")
        Dim count As Integer
        Dim conditionFormulaId As Long
        Dim rmformula As RMConditionalFormula
        Dim sqlstr As String
        For count = 0 To conditionFormulas.Count - 1
            ' The counter is shared with object formulas, so ids are unique per report across
            ' sections and objects.
            conditionFormulaId = getNextConditionalFormulaId()
            rmformula = conditionFormulas.Item(count)
            ' name holds the property the formula controls, and formulatext holds the formula.
            sqlstr = "insert into ConditionalFormulas " _
            & "(report_id, conditionalFormula_id, area_Id," _
            & " section_Id, name, formulatext) values (" _
            & report_id & ", " _
            & conditionFormulaId & ", " _
            & areaId & ", " _
            & sectionId & ", " _
            & formatString(rmformula.prop) & ", " _
            & formatString(rmformula.formula) & ")"
            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)
        Next count
    End Function
    ''' <summary>
    ''' Same as the section version, but each row is tied to a reportObject_Id instead of an area
    ''' and section.
    ''' </summary>
    Private Function fillConditionFormulasForObj(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal conditionFormulas As List(Of RMConditionalFormula)) As Integer
        Dim count As Integer
        Dim conditionFormulaId As Long
        Dim rmformula As RMConditionalFormula
        Dim sqlstr As String
        For count = 0 To conditionFormulas.Count - 1
            conditionFormulaId = getNextConditionalFormulaId()

            rmformula = conditionFormulas.Item(count)
            ' Leaving out area_Id and section_Id lets readers tell object formulas from section
            ' formulas.
            sqlstr = "insert into ConditionalFormulas " _
            & "(report_id, conditionalFormula_id, reportObject_Id," _
            & " name, formulatext) values (" _
            & report_id & ", " _
            & conditionFormulaId & ", " _
            & reportObjectId & ", " _
            & formatString(rmformula.prop) & ", " _
            & formatString(rmformula.formula) & ")"
            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)
        Next count
    End Function
    ''' <summary>
    ''' Writes one ReportObjects row per object, under ids from the objectId counter that run from 1
    ''' across every section of the report. Each object's detail and formatting rows follow at once.
    ''' </summary>
    Private Function fillReportObjects(ByVal areaId As Integer, ByVal sectionId As Integer, ByVal rptObjects As List(Of RMRptObject)) As Integer

        If log.IsDebugEnabled() Then log.Debug("Writing reportobjects data")
        Dim objectCount As Integer
        Dim rptObject As RMRptObject
        Dim sqlstr As String

        For objectCount = 0 To rptObjects.Count - 1
            rptObject = rptObjects.Item(objectCount)
            Dim reportObjectId As Long
            ' The id is taken before the insert, and the same value is handed to every detail row
            ' of the object.
            reportObjectId = getNextObjectId()
            log.Debug(vbTab & vbTab & vbTab & "Writing Report Object: " & rptObject.name & ". kind = " & rptObject.kind)

            ' Left keeps at most the first 1996 characters of the name; shorter names pass through
            ' unchanged.
            sqlstr = "insert into ReportObjects (report_id, area_id, " _
            & "section_id, reportObject_id, kind," _
            & " LinkedURI, name) values (" _
            & report_id & ", " _
            & areaId & ", " _
            & sectionId & ", " _
            & reportObjectId & ", " _
            & formatString(rptObject.kind) & ", " _
            & formatString(rptObject.linkedURI) & ", " _
            & formatString(Left(rptObject.name, 1996)) & ")"
            rmCmd.CommandText = sqlstr
            ' The kind text stored here is the same text fillReportObjectDetails dispatches on.
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)
            'Now write all the formatting for the objects
            fillReportObjectDetails(report_id, reportObjectId, rptObject)


        Next objectCount
    End Function
    ''' <summary>
    ''' Writes one TextObjects row, then the object's position, condition formula, border, common,
    ''' font, paragraph and hyperlink rows, all keyed by reportObjectId. The text is cut to its
    ''' first 1996 characters.
    ''' </summary>
    Public Function fillTextObject(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal textObject As RMTextObject) As Integer

        If log.IsDebugEnabled() Then log.Debug("Writing Textobjects data")
        Dim returnval As Integer
        Dim sqlstr As String
        returnval = 0

        sqlstr = "insert into TextObjects (report_id, " _
        & "reportObject_Id, kind, name, ObjectText) values (" _
        & reportId & ", " _
        & reportObjectId & ", " _
        & formatString(textObject.kind) & ", " _
        & formatString(textObject.name) & ", " _
        & formatString(Left(textObject.text, 1996)) & ")"
        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)

        ' Position, formulas, border, common and font rows are written for every text object,
        ' whatever its content.
        fillObjectPosition(reportId, reportObjectId, textObject.position)
        fillConditionFormulasForObj(reportId, reportObjectId, textObject.ConditionalFormulas)
        fillBorderFormatting(reportId, reportObjectId, textObject.border)
        fillCommonFormatting(reportId, reportObjectId, textObject.objectFormat)
        fillFontFormatting(reportId, reportObjectId, textObject.fontColor)
        ' fillParagraphFormatting reads the first paragraph, so an empty paragraph list raises an
        ' error. That error ends the remaining areas through fillAreasData's Catch.
        fillParagraphFormatting(reportId, reportObjectId, textObject.paragraphs)
        fillHyperlinkFormatting(reportId, reportObjectId, textObject.linkedURI)
    End Function
    ''' <summary>
    ''' Writes one LineObjects row and a position row. The line's colour, style, thickness and
    ''' extend flag come from the model; CssClass is empty, EndSection_Id and Suppress are 0, and
    ''' Kind is the fixed text "Line".
    ''' </summary>
    Public Function fillLineObject(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal lineObject As RMLineObject) As Integer

        If log.IsDebugEnabled Then log.Debug("Writing lineobjects data")
        Dim returnval As Integer
        Dim sqlstr As String
        returnval = 0

        ' The Report_Id column here comes from the class field report_id, not from the reportId
        ' argument.
        sqlstr = "insert into lineobjects (Report_Id, ReportObject_Id" _
        & ", Name, CssClass, EndSection_Id, ExtendToBottomOfSection, Kind" _
        & ", LineColor, LineStyle, LineThickness, Suppress) values (" _
        & report_id & ", " _
        & reportObjectId & ", " _
        & formatString(lineObject.name) & ", " _
        & formatString("") & ", " _
        & 0 & ", " _
        & lineObject.ExtendToBottomOfSection & ", " _
        & formatString("Line") & ", " _
        & formatString(lineObject.LineColor) & ", " _
        & formatString(lineObject.LineStyle) & ", " _
        & lineObject.LineThickness & ", " _
        & 0 & ")"
        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)
        fillObjectPosition(reportId, reportObjectId, lineObject.position)

    End Function
    ''' <summary>
    ''' Writes one BoxObjects row and a position row. Only the corner sizes, colours, line style and
    ''' thickness, name and kind come from the model. CloseAtPageBreak, ExtendToBottomOfSection,
    ''' HasDropShadow and Suppress are 0, and CssClass is empty.
    ''' </summary>
    Public Function fillBoxObject(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal boxObject As RMBoxObject) As Integer

        If log.IsDebugEnabled Then log.Debug("Writing boxobjects data")
        Dim returnval As Integer
        Dim sqlstr As String
        returnval = 0
        sqlstr = "insert into BoxObjects (Report_Id, ReportObject_Id, " _
        & "CloseAtPageBreak, CornerEllipseHeight, CornerEllipseWidth, CssClass, " _
        & "ExtendToBottomOfSection, FillColor, HasDropShadow, LineColor, LineStyle, " _
        & "LineThickness, Name, Kind, Suppress) values (" _
        & reportId & ", " _
        & reportObjectId & ", " _
        & 0 & ", " _
        & boxObject.CornerEllipseHeight & ", " _
        & boxObject.CornerEllipseWidth & ", " _
        & "'', " _
        & 0 & ", " _
        & formatString(boxObject.FillColor) & ", " _
        & 0 & ", " _
        & formatString(boxObject.LineColor) & ", " _
        & formatString(boxObject.LineStyle) & ", " _
        & boxObject.LineThickness & ", " _
        & formatString(boxObject.name) & ", " _
        & formatString(boxObject.kind) & ", " _
        & 0 & ")"
        rmCmd.CommandText = sqlstr
        ' The SQL text is also set as CommandText on the line above; the statement runs on rmCmd
        ' like the others.
        rmCmd.Execute(sqlstr)
        fillObjectPosition(reportId, reportObjectId, boxObject.position)

    End Function
    ''' <summary>
    ''' DatabaseField_Id is the DatabaseFields row of the field shown, found by name as getFieldId
    ''' finds it. An object that shows no database field of the report gets no BlobObjects row,
    ''' since that column must name one.
    ''' </summary>
    Private Function fillBlobObject(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal blobObject As RMBlobObject) As Integer

        If log.IsDebugEnabled Then log.Debug("Writing blobobjects data")
        Dim returnval As Integer
        Dim databaseFieldId As Long

        ' DataSourceName is first resolved to a field of the current report, and that field's name
        ' is then looked up in DatabaseFields.
        databaseFieldId = getDatabaseFieldId(currentReport.getField(blobObject.DataSourceName).name, reportId)
        If databaseFieldId <> -1 Then
            executeWithParameters("insert into BlobObjects (Report_Id, ReportObject_Id, Name, " _
            & "BottomCropping, LeftCropping, TopCropping, RightCropping, XScaling, YScaling, " _
            & "Kind, DatabaseField_Id) values (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", _
            reportId, reportObjectId, blobObject.name, _
            blobObject.PictureFormat.BottomCropping, blobObject.PictureFormat.LeftCropping, _
            blobObject.PictureFormat.TopCropping, blobObject.PictureFormat.RightCropping, _
            blobObject.XScaling, blobObject.YScaling, blobObject.kind, databaseFieldId)
        End If
        ' Position, border, common formatting, formulas and hyperlink are written whether or not
        ' the BlobObjects row was.
        fillObjectPosition(reportId, reportObjectId, blobObject.position)
        fillBorderFormatting(reportId, reportObjectId, blobObject.border)
        fillCommonFormatting(reportId, reportObjectId, blobObject.objectFormat)
        fillConditionFormulasForObj(reportId, reportObjectId, blobObject.ConditionalFormulas)
        fillHyperlinkFormatting(reportId, reportObjectId, blobObject.linkedURI)
    End Function
    ''' <summary>
    ''' Resolves the object's field to a field_id, registering it first when needed, and writes one
    ''' FieldObjects row. It then writes position, border, common and font rows, plus a row for each
    ''' of the field's boolean, date, date-time, number and time formats that is present.
    ''' </summary>
    Private Function fillFieldObject(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal fieldObject As RMFieldObject) As Integer

        If log.IsDebugEnabled Then log.Debug("Writing fieldobjects data for " & fieldObject.name)
        Dim returnval As Integer
        Dim sqlstr As String
        Dim fieldId As Long
        Dim Status As Integer
        ' The lookup uses the field's own kind, as the FieldObjects row stores it. A field that no
        ' earlier step wrote gives -1.
        fieldId = getFieldId(fieldObject.Field.name, reportId, fieldObject.Field.kind, False)
        If fieldId = -1 Then
            ' Only a field object whose field is an RMSpecialField goes through
            ' fillSpecialVarFieldsData. Other kinds fall through to the second lookup, which
            ' inserts a plain fields row with the field's kind.
            If fieldObject.objKind = RMObjectKind.rmFieldObject AndAlso TypeOf fieldObject.Field Is RMSpecialField Then
                'If the field is not found in the fields table, add it.
                ' The RMField on a field object is actually a special variable.
                ' So, write that info.
                Dim s As New List(Of RMSpecialField)
                s.Add(fieldObject.Field)
                fillSpecialVarFieldsData(s)
            End If
            ' Looked up again so that the id of the row just written is used, or one is written.
            fieldId = getFieldId(fieldObject.Field.name, reportId, fieldObject.Field.kind)
        End If


        ' SuppressIfZero is always stored as 0. Name and Kind come from the field, not from the
        ' report object.
        sqlstr = "insert into FieldObjects(Report_Id, ReportObject_Id," _
        & " Field_Id, Name, Kind, SuppressIfZero) values (" _
        & reportId & ", " _
        & reportObjectId & ", " _
        & fieldId & ", " _
        & formatString(fieldObject.Field.name) & ", " _
        & formatString(fieldObject.Field.kind) & ", " _
        & 0 & ")"
        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)
        ' The format fill methods called after border return without writing when their format is
        ' Nothing, so a field of one type gets only its own format row.
        fillObjectPosition(reportId, reportObjectId, fieldObject.position)
        fillBorderFormatting(reportId, reportObjectId, fieldObject.border)
        fillBooleanFormatting(reportId, reportObjectId, fieldObject.FieldFormat.BooleanFormat)
        fillCommonFormatting(reportId, reportObjectId, fieldObject.objectFormat)
        fillConditionFormulasForObj(reportId, reportObjectId, fieldObject.ConditionalFormulas)
        fillDateFormatting(reportId, reportObjectId, fieldObject.FieldFormat.DateFormat)
        fillDateTimeFormatting(reportId, reportObjectId, fieldObject.FieldFormat.DateTimeFormat)
        fillFontFormatting(reportId, reportObjectId, fieldObject.FontColor)
        fillNumberFormatting(reportId, reportObjectId, fieldObject.FieldFormat.NumericFormat)
        fillTimeFormatting(reportId, reportObjectId, fieldObject.FieldFormat.TimeFormat)
        fillHyperlinkFormatting(reportId, reportObjectId, fieldObject.linkedURI)
    End Function
    ''' <summary>
    ''' Writes one CrossTabObjects row with only the name and kind taken from the object, bound as
    ''' parameters, followed by its position, border, common formatting and condition formula rows.
    ''' </summary>
    Private Function fillCrossTabObject(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal crossTabObject As RMCrosstabObject) As Integer

        If log.IsDebugEnabled Then log.Debug("Writing crosstabobjects data for " & crossTabObject.name)
        Dim returnval As Integer
        ' The object model keeps no crosstab settings, so the colours are empty and the flags 0.
        executeWithParameters("insert into CrossTabObjects (Report_Id, ReportObject_Id, Name, " _
        & "ColumnGrandTotalColor, EnableKeepColumnsTogether, EnableRepeatRowLabels, EnableShowCellMargins, " _
        & "EnableShowGrid, EnableSuppressColumnGrandTotals, EnableSuppressEmptyCols, EnableSuppressEmptyRows, " _
        & "EnableSuppressRowGrandTotals, Kind, RowGrandTotalColor) values (?, ?, ?, '', 0, 0, 0, 0, 0, 0, 0, 0, ?, '')", _
        reportId, reportObjectId, crossTabObject.name, crossTabObject.kind)
        ' A crosstab gets no font, hyperlink or paragraph rows.
        fillObjectPosition(reportId, reportObjectId, crossTabObject.position)
        fillBorderFormatting(reportId, reportObjectId, crossTabObject.border)
        fillCommonFormatting(reportId, reportObjectId, crossTabObject.objectFormat)
        fillConditionFormulasForObj(reportId, reportObjectId, crossTabObject.ConditionalFormulas)
    End Function
    Public Function fillCrossTabGroups(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal groupType As String, ByVal crossTabGroups As RMCrosstabObject) As Integer

        If log.IsDebugEnabled Then log.Debug("Writing CrosstabGroups data for " & crossTabGroups.name)
        Dim returnval As Integer
        Dim sqlstr As String

    End Function
    Public Sub fillObjectSummaryFields(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal objectName As String, ByVal objectSummaryFields As List(Of RMSummaryField))

        If log.IsDebugEnabled Then log.Debug("Writing ObjectSummaryFields data for " & objectName)


    End Sub
    ''' <summary>
    ''' Writes one OleObjects row whose oleSource holds the picture's className. It then adds
    ''' position, border, common, condition formula, hyperlink and picture formatting rows.
    ''' </summary>
    Public Sub fillPictureObject(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal picObject As RMPictureObject)

        If log.IsDebugEnabled Then log.Debug("Writing OleObject data for " & picObject.name)
        Dim sqlstr As String
        sqlstr = "insert into OleObjects (report_id, reportobject_id, " _
        & "name, oleSource, kind) values (" _
        & reportId & ", " _
        & reportObjectId & ", " _
        & formatString(picObject.name) & ", " _
        & formatString(picObject.className) & ", " _
        & formatString(picObject.kind) & ")"
        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)
        fillObjectPosition(reportId, reportObjectId, picObject.position)
        fillBorderFormatting(reportId, reportObjectId, picObject.border)
        fillCommonFormatting(reportId, reportObjectId, picObject.objectFormat)
        fillConditionFormulasForObj(reportId, reportObjectId, picObject.ConditionalFormulas)
        fillHyperlinkFormatting(reportId, reportObjectId, picObject.linkedURI)
        ' Picture formatting comes last, and fillPictureFormatting needs a non-Nothing
        ' PictureFormat.
        fillPictureFormatting(reportId, reportObjectId, picObject.PictureFormat)
    End Sub

    ''' <summary>
    ''' Writes one OlapGridObjects row with only the name and kind, then position, border, common
    ''' formatting and condition formulas.
    ''' </summary>
    Public Function fillOlapObject(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal olapGridObject As RMOlapGridObject) As Integer

        If log.IsDebugEnabled Then log.Debug("Writing olapobjects data")
        Dim returnval As Integer
        Dim sqlstr As String

        sqlstr = "insert into OlapGridObjects (report_id, reportobject_id, " _
        & "name, kind) values (" _
        & reportId & ", " _
        & reportObjectId & ", " _
        & formatString(olapGridObject.name) & ", " _
        & formatString(olapGridObject.kind) & ")"

        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)
        fillObjectPosition(reportId, reportObjectId, olapGridObject.position)
        fillBorderFormatting(reportId, reportObjectId, olapGridObject.border)
        fillCommonFormatting(reportId, reportObjectId, olapGridObject.objectFormat)
        fillConditionFormulasForObj(reportId, reportObjectId, olapGridObject.ConditionalFormulas)
    End Function
    'This function is not implemented
    Private Function fillObjectFieldMapping(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal fieldDefinition As RMField) As Integer

        If log.IsDebugEnabled Then log.Debug("Writing objectfieldmapping data")
        Dim returnval As Integer

    End Function
    ''' <summary>
    ''' A map gets no table of its own: only position, border, common and hyperlink rows are written
    ''' for it.
    ''' </summary>
    Private Function fillMapObject(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal mapObject As RMMapObject) As Integer

        If log.IsDebugEnabled Then log.Debug("Writing mapobjects data")

        fillObjectPosition(reportId, reportObjectId, mapObject.position)
        fillBorderFormatting(reportId, reportObjectId, mapObject.border)
        fillCommonFormatting(reportId, reportObjectId, mapObject.objectFormat)
        fillHyperlinkFormatting(reportId, reportObjectId, mapObject.linkedURI)
    End Function
    ''' <summary>
    ''' Writes only border, common formatting and condition formula rows for a subreport object. It
    ''' writes no position row and no subreport row.
    ''' </summary>
    Public Function fillSubreportObject(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal subreportObject As RMSubrptObject) As Integer

        If log.IsDebugEnabled Then log.Debug("Writing subreportobjects data")
        Dim returnval As Integer
        Dim sqlstr As String
        Dim count As Integer

        ' The SubreportName is not stored here; only the object's formatting reaches the database.
        fillBorderFormatting(reportId, reportObjectId, subreportObject.border)
        fillCommonFormatting(reportId, reportObjectId, subreportObject.objectFormat)
        fillConditionFormulasForObj(reportId, reportObjectId, subreportObject.ConditionalFormulas)
    End Function
    ''' <summary>
    ''' Option Compare Text makes these Select Case matches case-insensitive, so "text" matches
    ''' "Text". The kinds are LookupHelper.getRptObjectType's. Each call converts RMRptObject to
    ''' the concrete type at run time, so an object whose kind does not fit its class raises
    ''' InvalidCastException. Chart and unknown kinds get no detail rows.
    ''' </summary>
    Public Function fillReportObjectDetails(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal reportObject As RMRptObject) As Integer

        Select Case reportObject.kind
            Case ("Text")
                fillTextObject(reportId, reportObjectId, reportObject)
            Case ("Field")
                fillFieldObject(reportId, reportObjectId, reportObject)
            Case ("CrossTab")
                fillCrossTabObject(reportId, reportObjectId, reportObject)
            Case ("Line")
                fillLineObject(reportId, reportObjectId, reportObject)
            Case ("Box")
                fillBoxObject(reportId, reportObjectId, reportObject)
            Case ("SubReport")
                fillSubreportObject(reportId, reportObjectId, reportObject)
            Case ("Blob Field")
                fillBlobObject(reportId, reportObjectId, reportObject)
            Case ("Chart")

            Case ("Picture")
                fillPictureObject(reportId, reportObjectId, reportObject)
            Case ("Olap Grid")
                fillOlapObject(reportId, reportObjectId, reportObject)
            Case ("Map")
                fillMapObject(reportId, reportObjectId, reportObject)
            Case Else

        End Select

    End Function
    ''' <summary>
    ''' Writes one ObjectPosition row with the object's top, left, height and width as bare numbers.
    ''' </summary>
    Private Function fillObjectPosition(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal position As RMPosition) As Integer

        If log.IsDebugEnabled() Then log.Debug("Writing objectPosition data")
        Dim sqlstr As String

        ' top and left are bracketed because TOP and LEFT are SQL keywords.
        sqlstr = "insert into ObjectPosition (report_id, reportObject_id, [top], [left], height, width) values (" _
        & report_id & ", " _
        & reportObjectId & " , " _
        & position.Top & " , " _
        & position.Left & " , " _
        & position.Height & " , " _
        & position.Width & " )"
        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)
    End Function

    ''' <summary>
    ''' Writes one commonFormatting row from the object's formatting. Any error is shown in a
    ''' message box and swallowed, so the object's remaining rows are still written.
    ''' </summary>
    Private Function fillCommonFormatting(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal objectFormatting As RMObjectFormat) As Integer
        Dim sqlstr As String
        If log.IsDebugEnabled() Then log.Debug("Writing commonFormatting data")

        ' Flags and the rotation angle go in bare, and the CSS class, alignment, hyperlink values
        ' and tooltip go in as quoted text.
        Try
            sqlstr = "insert into commonFormatting (report_id, reportobject_id, canGrow, " _
            & "closeborderonpagebreak, cssclass, HorizontalAlignment, " _
            & "keeptogether, hyperlinkText, hyperlinkType, suppress, " _
            & " TextRotationAngle, tooltip) values (" _
            & report_id & ", " _
            & reportObjectId & ", " _
            & objectFormatting.EnableCanGrow & ", " _
            & objectFormatting.EnableCloseAtPageBreak & ", " _
            & formatString(objectFormatting.CssClass) & ", " _
            & formatString(objectFormatting.HorizontalAlignment) & ", " _
            & objectFormatting.EnableKeepTogether & ", " _
            & formatString(objectFormatting.HyperlinkText) & ", " _
            & formatString(objectFormatting.HyperlinkType) & ", " _
            & objectFormatting.EnableSuppress & ", " _
            & objectFormatting.TextRotationAngle & ", " _
            & formatString(objectFormatting.ToolTipText) & ")"

            sqlstr = Replace(sqlstr, ", ,", ", null,")
            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)
        Catch ex As System.Exception
            MsgBox("Error writing CommonFormatting table" & vbCrLf & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Writes a hyperlinkFormatting row only when the link text is non-empty. Every call in this
    ''' class passes only the link text, so hyperlinkType is stored as empty text.
    ''' </summary>
    Private Sub fillHyperlinkFormatting(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal linktext As String, Optional ByVal linktype As String = "")
        If log.IsDebugEnabled() Then log.Debug("Writing HyperlinkFormatting data")
        Dim sqlstr As String
        ' An object without a link gets no row at all, instead of a row with an empty link.
        If linktext <> "" Then
            sqlstr = "insert into hyperlinkFormatting (report_id, reportobject_id, hyperlinkText, hyperlinkType) values (" _
            & report_id & ", " _
            & reportObjectId & ", " _
            & formatString(linktext) & ", " _
            & formatString(linktype) & ")"

            sqlstr = Replace(sqlstr, ", ,", ", null,")
            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)
        End If
    End Sub
    ''' <summary>
    ''' Writes one BorderFormatting row. Colours and the four line styles are quoted text, the drop
    ''' shadow and tight horizontal flags go in bare, and usebgcolor is fixed at 0.
    ''' </summary>
    Private Function fillBorderFormatting(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal borderFormatting As RMBorder) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing BorderFormatting data")
        Dim sqlstr As String

        ' The report_id value here comes from the reportId argument, unlike fillObjectPosition and
        ' fillCommonFormatting, which use the class field.
        sqlstr = "insert into BorderFormatting (report_id, reportobject_id, backgroundcolor," _
        & " bordercolor, bottomstyle, dropshadow," _
        & " leftstyle, rightstyle, tighthorizontal," _
        & " topstyle, usebgcolor) values (" _
        & reportId & ", " _
        & reportObjectId & ", " _
        & formatString(borderFormatting.BackgroundColor) & ", " _
        & formatString(borderFormatting.BorderColor) & ", " _
        & formatString(borderFormatting.BottomLineStyle) & ", " _
        & borderFormatting.HasDropShadow & ", " _
        & formatString(borderFormatting.LeftLineStyle) & ", " _
        & formatString(borderFormatting.RightLineStyle) & ", " _
        & borderFormatting.EnableTightHorizontal & ", " _
        & formatString(borderFormatting.TopLineStyle) & ", " _
        & 0 & ")"

        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)


    End Function
    ''' <summary>
    ''' Writes a ParagraphFormatting row for the first paragraph only; any further paragraphs are
    ''' not stored. textformat is fixed at 0.
    ''' </summary>
    Private Sub fillParagraphFormatting(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal paragraphs As List(Of RMParagraph))
        If log.IsDebugEnabled() Then log.Debug("Writing ParagraphFormatting data")
        Dim paragraph As RMParagraph
        Dim sqlstr As String

        ' Item(0) on an empty list raises ArgumentOutOfRangeException before the test below runs.
        paragraph = paragraphs.Item(0)
        ' This test catches only a Nothing entry at position 0.
        If Not paragraph Is Nothing Then
            sqlstr = "insert into ParagraphFormatting (report_id, " _
            & "reportobject_id, FirstLineIndent, LeftIndent, LineSpacing, " _
            & "LineSpacingType, RightIndent, textformat) values (" _
            & reportId & ", " _
            & reportObjectId & ", " _
            & paragraph.IndentAndSpacingFormat.FirstLineIndent & ", " _
            & paragraph.IndentAndSpacingFormat.LeftIndent & ", " _
            & paragraph.IndentAndSpacingFormat.LineSpacing & ", " _
            & formatString(paragraph.IndentAndSpacingFormat.LineSpacingType) & ", " _
            & paragraph.IndentAndSpacingFormat.RightIndent & ", " _
            & 0 & ")"

            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)

        End If

    End Sub
    ''' <summary>
    ''' Writes one TimeFormatting row when a time format is present. Each text setting is quoted,
    ''' and UseLeadingZero and UseSystemDefaults are fixed at 0.
    ''' </summary>
    Private Function fillTimeFormatting(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal timeFormatting As RMTimeFormat) As Integer
        ' Nothing means the field has no time format, so no row is written.
        If timeFormatting Is Nothing Then
            Exit Function
        End If
        ' Columns map by position: AmPmPosition from AMPMFormat, HourType from HourFormat,
        ' MinuteType from MinuteFormat and SecondType from SecondFormat.
        Dim sqlstr As String = _
        "insert into TimeFormatting" _
        & "(Report_Id, ReportObject_Id, AmPmPosition," _
        & " AmString, HourMinuteSeparator, HourType," _
        & " MinuteSecondSeparator, MinuteType, PmString," _
        & " SecondType, TimeBase, UseLeadingZero, UseSystemDefaults) values (" _
        & reportId & ", " _
        & reportObjectId & ", " _
        & formatString(timeFormatting.AMPMFormat) & ", " _
        & formatString(timeFormatting.AMString) & ", " _
        & formatString(timeFormatting.HourMinuteSeparator) & ", " _
        & formatString(timeFormatting.HourFormat) & ", " _
        & formatString(timeFormatting.MinuteSecondSeparator) & ", " _
        & formatString(timeFormatting.MinuteFormat) & ", " _
        & formatString(timeFormatting.PMString) & ", " _
        & formatString(timeFormatting.SecondFormat) & ", " _
        & formatString(timeFormatting.TimeBase) & ", " _
        & 0 & ", " & 0 & ")"
        If log.IsDebugEnabled() Then log.Debug("Writing TimeFormatting data")
        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)
    End Function
    ''' <summary>
    ''' Writes the Font row first and then a FontFormatting row that refers to it by font_id, so the
    ''' Font row exists before anything points at it. CharacterSpacing is fixed at 0.
    ''' </summary>
    Private Sub fillFontFormatting(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal fontFormatting As RMFontColor)

        If log.IsDebugEnabled() Then log.Debug("Writing FontFormatting data")
        Dim fontId As Long
        Dim sqlstr As String
        ' Need to get the font data
        fontId = fillFont(reportId, reportObjectId, fontFormatting)
        ' fontId is never reset by generateOutput, so font ids keep growing across reports written
        ' by the same instance.
        sqlstr = "insert into FontFormatting (report_id, reportobject_id," _
        & " CharacterSpacing, Color, font_id) values (" _
        & reportId & ", " _
        & reportObjectId & ", " _
        & 0 & ", " _
        & formatString(fontFormatting.Color) & ", " _
        & fontId & ")"
        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)
    End Sub
    ''' <summary>
    ''' Inserts one Font row under the next fontId and returns that id for FontFormatting to refer
    ''' to.
    ''' </summary>
    Private Function fillFont(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal fontcolor As RMFontColor) As Long
        If log.IsDebugEnabled() Then log.Debug("Writing Font data")
        Dim fontRecId As Long
        ' The id is fixed before the insert. If the insert throws, the counter has still moved on.
        fontRecId = getNextFontId()
        Dim sqlstr As String
        ' Bold, Italic, Strikethrough and Underline go in bare, as do charset, size and weight.
        ' Only the font name is quoted.
        sqlstr = "insert into Font (report_id, reportobject_id," _
        & " font_id," _
        & " Bold, Charset, Italic," _
        & " FontName, FontSize," _
        & " Strikethrough, Underline, Weight" _
        & ") values (" _
        & reportId & ", " _
        & reportObjectId & ", " _
        & fontRecId & ", " _
        & fontcolor.Font.Bold & ", " _
        & fontcolor.Font.Charset & ", " _
        & fontcolor.Font.Italic & ", " _
        & formatString(fontcolor.Font.Name) & ", " _
        & fontcolor.Font.Size & ", " _
        & fontcolor.Font.Strikethrough & ", " _
        & fontcolor.Font.Underline & ", " _
        & fontcolor.Font.Weight & ")"

        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)
        Return fontRecId
    End Function
    ''' <summary>
    ''' Writes one booleanformatting row holding the output format as text, or nothing when no
    ''' boolean format is set.
    ''' </summary>
    Private Function fillBooleanFormatting(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal booleanFormat As RMBooleanFormat) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing BooleanFormatting data")

        ' A field that is not Boolean has no boolean format, so nothing is written for it.
        If booleanFormat Is Nothing Then
            Exit Function
        End If

        Dim sqlstr As String
        sqlstr = "insert into booleanformatting(report_id, reportObject_id, booleanOutputType) values (" _
        & reportId & ", " _
        & reportObjectId & ", " _
        & formatString(booleanFormat.OutputFormat) & ")"

        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)
    End Function
    ''' <summary>
    ''' Writes one dateformatting row, or nothing when no date format is set.
    ''' </summary>
    Private Function fillDateFormatting(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal dateFormatting As RMDateFieldFormat) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing DateFormatting data")
        If dateFormatting Is Nothing Then
            Exit Function
        End If
        Dim sqlstr As String
        ' Columns map by position. DayOfWeekPosition fills both LeadingDayPosition and
        ' LeadingDayType; DateFirstSeparator fills both LeadingDaySeparator and PrefixSeparator;
        ' FirstSeparator takes DatePrefixSeparator.
        sqlstr = "insert into dateformatting (report_id, reportobject_id," _
        & " CalendarType, DayType, EraType, FirstSeparator," _
        & " LeadingDayPosition, LeadingDaySeparator, LeadingDayType," _
        & " MonthType, DateOrder, PrefixSeparator," _
        & " SecondSeparator, SuffixSeparator, YearType) values (" _
        & reportId & ", " _
        & reportObjectId & ", " _
        & formatString(dateFormatting.CalendarType) & ", " _
        & formatString(dateFormatting.DayFormat) & ", " _
        & formatString(dateFormatting.EraType) & ", " _
        & formatString(dateFormatting.DatePrefixSeparator) & ", " _
        & formatString(dateFormatting.DayOfWeekPosition) & ", " _
        & formatString(dateFormatting.DateFirstSeparator) & ", " _
        & formatString(dateFormatting.DayOfWeekPosition) & ", " _
        & formatString(dateFormatting.MonthFormat) & ", " _
        & formatString(dateFormatting.DateOrder) & ", " _
        & formatString(dateFormatting.DateFirstSeparator) & ", " _
        & formatString(dateFormatting.DateSecondSeparator) & ", " _
        & formatString(dateFormatting.DateSuffixSeparator) & ", " _
        & formatString(dateFormatting.YearFormat) & ")"
        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)
    End Function
    ''' <summary>
    ''' When any date-time format is present, writes one DateTimeFormatting row whose
    ''' DateWindowsDefaultType is empty text. No setting of the format itself is stored.
    ''' </summary>
    Private Function fillDateTimeFormatting(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal dateTimeFormatting As RMDateTimeFormat) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing DateTimeFormatting data")

        If dateTimeFormatting Is Nothing Then
            Exit Function
        End If

        Dim sqlstr As String
        ' The row marks only that the object has a date-time format.
        sqlstr = "insert into DateTimeFormatting (report_id, reportObject_id, DateWindowsDefaultType) values (" _
        & reportId & ", " _
        & reportObjectId & ", " _
        & "'')"
        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)

    End Function
    ''' <summary>
    ''' Writes one NumberFormatting row, or nothing when no numeric format is set. The decimal
    ''' places, reverse sign flag and thousands separator flag go in bare; the symbols, negative
    ''' format, rounding and zero string are quoted.
    ''' </summary>
    Private Function fillNumberFormatting(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal numberFormatting As RMNumericFieldFormat) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing numberFormatting data")
        If numberFormatting Is Nothing Then
            Exit Function
        End If

        Dim sqlstr As String
        ' Column order and value order must match one to one.
        sqlstr = "insert into NumberFormatting (Report_Id, ReportObject_Id, " _
        & "DecimalPlaces, DecimalSymbol, DisplayReverseSign, NegativeType, RoundingType, " _
        & "ThousandsSeparators, ThousandSymbol, ZeroValueString) values (" _
        & reportId & ", " _
        & reportObjectId & ", " _
        & numberFormatting.NDecimalPlaces & ", " _
        & formatString(numberFormatting.DecimalSymbol) & ", " _
        & numberFormatting.DisplayReverseSign & ", " _
        & formatString(numberFormatting.NegativeFormat) & ", " _
        & formatString(numberFormatting.RoundingFormat) & ", " _
        & numberFormatting.ThousandsSeparator & ", " _
        & formatString(numberFormatting.ThousandSymbol) & ", " _
        & formatString(numberFormatting.ZeroValueString) & ")"
        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)
    End Function
    ''' <summary>
    ''' Writes one PictureFormatting row with the four croppings. ScaledHeight, ScaledWidth,
    ''' XScaling and YScaling are fixed at 0. Unlike the other format writers, it has no Nothing
    ''' check, so it needs a PictureFormat object.
    ''' </summary>
    Private Function fillPictureFormatting(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal pictureFormatting As RMPictureFormat) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing pictureFormatting data")
        ' The croppings are listed in the order bottom, top, left, right, matching the column
        ' list.
        Dim sqlstr As String = _
        "insert into PictureFormatting(report_id, ReportObject_Id, BottomCropping, TopCropping," _
        & " LeftCropping, RightCropping, ScaledHeight, ScaledWidth, XScaling, YScaling) values (" _
        & reportId & ", " _
        & reportObjectId & ", " _
        & pictureFormatting.BottomCropping & ", " _
        & pictureFormatting.TopCropping & ", " _
        & pictureFormatting.LeftCropping & ", " _
        & pictureFormatting.RightCropping & ", " _
        & 0 & ", " _
        & 0 & ", " _
        & 0 & ", " _
        & 0 & ")"
        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)

    End Function
    Private Function fillSubreportFormatting(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal subreportFormatting As RMSubrptObject) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing subreportFormatting data")
        Dim sqlstr As String = _
        "insert into subreportFormatting(Report_Id, ReportObject_Id, SubreportName, EnableOnDemand) values (" _
        & reportId & ", " _
        & reportObjectId & ", " _
        & formatString(subreportFormatting.SubreportName) & ", " _
        & 0 & ")"
        rmCmd.CommandText = sqlstr
        rmCmd.Execute(, , CommandTypeEnum.adCmdText)
    End Function
    Private Function fillSubreportLinks(ByVal reportId As Long, ByVal reportObjectId As Long, ByVal links As List(Of RMSubRptLink), ByVal subreportId As Long) As Integer
        If log.IsDebugEnabled() Then log.Debug("Writing Subreportlinks data")
        Dim linkCount As Long
        For linkCount = 0 To links.Count - 1
            Dim link As RMSubRptLink
            link = links.Item(linkCount)
            On Error Resume Next
            Dim mainreportfieldId As Long
            mainreportfieldId = getFieldId(link.MainReportFieldName, reportId, "Link Field")
            Dim subreportFieldId As Long
            subreportFieldId = getFieldId(link.SubreportFieldName, subreportId, "Link Field")
            Dim sqlstr As String
            sqlstr = "insert into SubreportLinks (report_Id," _
            & " ReportObject_Id, MainReportField_Id, Subreport_Report_Id," _
            & " SubreportField_Id) values (" _
            & reportId & ", " _
            & reportObjectId & ", " _
            & mainreportfieldId & ", " _
            & subreportId & ", " _
            & subreportFieldId & ")"
            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)
            On Error GoTo 0
        Next linkCount
    End Function
    Private Function getSubReportId(ByVal report As RMReport) As Long
        If report Is Nothing Then
            getSubReportId = -1
        Else
            Dim rstSubreportId As Recordset
            Dim sqlstr As String
            sqlstr = "select report_id from reports where ReportFileName = " & formatString(report.name) & " and revisionNumber = " & report.Statistics.revisionNumber & " And report_id > " & Me.report_id
            'Problem here might be the assumers the report id of the subreport is greater than the report id of the parent report
            rmCmd.CommandText = sqlstr
            rstSubreportId = rmCmd.Execute
            getSubReportId = rstSubreportId.Fields(0).Value
        End If
    End Function
    Private Function getAreaId(ByVal area As RMArea) As Integer
        If area Is Nothing Then
            getAreaId = -1
        Else
            Dim rstAreaId As Recordset
            Dim sqlstr As String
            sqlstr = "select area_id from areas where report_id = " & Me.report_id & " and name = " & formatString(area.name)
            rmCmd.CommandText = sqlstr
            rstAreaId = rmCmd.Execute
            getAreaId = rstAreaId.Fields(0).Value
        End If

    End Function
    Private Function getSectionId(ByVal reportId As Long, ByVal section As RMSection) As Long
        If section Is Nothing Then
            getSectionId = -1
        Else
            Dim rstSectionId As Recordset
            Dim sqlstr As String
            sqlstr = "select area_id from section where report_id = " & Me.report_id & " and name = " & formatString(section.name)
            rmCmd.CommandText = sqlstr
            rstSectionId = rmCmd.Execute
            getSectionId = rstSectionId.Fields(0).Value
        End If
    End Function
    ''' <summary>
    ''' Writes a fields row under the given id, or under the next counter id, and returns that id.
    ''' On any error it logs at debug level and returns 0. The counter value is then used up: with
    ''' the counter at 5, a failed insert returns 0 and the next insert gets 7.
    ''' </summary>
    Private Function insertField(ByVal field As RMField, Optional ByVal existingFieldId As Long = 0) As Long
        Try
            Dim fieldId As Long
            ' 0 means no id was given, so an existing id of 0 cannot be reused. getFieldId passes
            ' DatabaseFields ids, which start at 1 because they come from the same counter.
            If existingFieldId <> 0 Then
                fieldId = existingFieldId
            Else
                fieldId = getNextFieldId()
            End If
            Dim sqlstr As String
            sqlstr = "insert into fields (field_id, report_id, " _
            & "name, kind) values (" _
            & fieldId & ", " _
            & report_id & ", " _
            & formatString(field.name) & ", " _
            & formatString(field.kind) & ")"

            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)
            ' Assigned only after the insert succeeds, so the function returns 0 when the insert
            ' throws.
            insertField = fieldId
        Catch
            If log.IsDebugEnabled() Then log.Debug("Did not write field: " & field.name & " for report_id " & report_id)
        End Try
    End Function
    ''' <summary>
    ''' Same as insertField, but built from a bare name and kind. A failure shows a critical message
    ''' box with the current error text instead of logging, and 0 is returned.
    ''' </summary>
    Private Function insertField2(ByVal name As String, ByVal kind As String, Optional ByVal existingFieldId As Long = 0) As Long
        Try
            Dim fieldId As Long
            If existingFieldId <> 0 Then
                fieldId = existingFieldId
            Else
                fieldId = getNextFieldId()
            End If
            Dim sqlstr As String
            sqlstr = "insert into fields (field_id, report_id, " _
                & "name, kind) values (" _
                & fieldId & ", " _
                & report_id & ", " _
                & formatString(name) & ", " _
                & formatString(kind) & ")"

            rmCmd.CommandText = sqlstr
            rmCmd.Execute(, , CommandTypeEnum.adCmdText)
            insertField2 = fieldId
        Catch
            ' The message quotes the name through formatString, so a name with an apostrophe
            ' appears with it doubled.
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "InsertField." & vbCrLf & "Unable to insert field " & formatString(name) & " into database. ")
        End Try
    End Function
    ''' <summary>
    ''' Wraps text in single quotes and doubles each quote inside it, so O'Neil becomes 'O''Neil'. A
    ''' Nothing argument also gives two quotes with nothing between them, so text columns get empty
    ''' text, never NULL.
    ''' </summary>
    Private Function formatString(ByVal sqlString As String) As String
        formatString = "'" & Replace(sqlString, "'", "''") & "'"
    End Function
    ''' <summary>
    ''' Runs sql with its ? marks bound in order to values (text, doubles, whole numbers), on a
    ''' command of its own, because parameters appended to a command stay bound to it.
    ''' </summary>
    Private Sub executeWithParameters(ByVal sql As String, ByVal ParamArray values() As Object)
        ' A fresh command per call, on the shared connection, so no parameters are left over from
        ' an earlier statement.
        Dim paramCmd As Command = New CommandClass
        paramCmd.ActiveConnection = rmCon
        paramCmd.CommandText = sql
        For Each value As Object In values
            ' String binds as adVarWChar and Double as adDouble; every other type, such as the
            ' Long ids, binds as adInteger.
            Dim type As DataTypeEnum = If(TypeOf value Is String, DataTypeEnum.adVarWChar, If(TypeOf value Is Double, DataTypeEnum.adDouble, DataTypeEnum.adInteger))
            ' The size is the length of the value's text, with a minimum of 1, so "Box3" gives 4
            ' and an empty name still gets 1.
            paramCmd.Parameters.Append(paramCmd.CreateParameter(, type, ParameterDirectionEnum.adParamInput, Math.Max(Len(CStr(value)), 1), value))
        Next
        ' The values are bound in the order given, one per ? mark, so the argument list must
        ' follow the column order of the SQL.
        paramCmd.Execute(, , CommandTypeEnum.adCmdText)
    End Sub


    ''' <summary>
    ''' Each getNext function adds one to its counter and returns the new value, so the first id
    ''' after a reset is 1.
    ''' </summary>
    Private Function getNextConditionalFormulaId() As Long
        conditionalFormulaId += 1
        Return conditionalFormulaId
    End Function
    Private Function getNextObjectId() As Long
        objectId += 1
        Return objectId
    End Function
    ''' <summary>
    ''' Numbers both the fields rows and the DatabaseFields rows, so within a report the two sets of
    ''' ids never overlap.
    ''' </summary>
    Private Function getNextFieldId() As Long
        fieldId += 1
        Return fieldId
    End Function

    ''' <summary>
    ''' Read directly by fillDatabaseTablesTable and fillDatabaseTableFieldsTable after this call,
    ''' so no other table may be numbered in between.
    ''' </summary>
    Private Function getNextTableId() As Long
        tableId += 1
        Return tableId
    End Function
    Private Function getNextServerId() As Long
        serverId += 1
        Return serverId
    End Function
    Private Function getNextDatabaseId() As Long
        databaseId += 1
        Return databaseId
    End Function
    ''' <summary>
    ''' Not reset per report, unlike the field, table and object counters.
    ''' </summary>
    Private Function getNextFontId() As Long
        fontId += 1
        Return fontId
    End Function
    Private Function getNextObjectSummaryId() As Long
        objectSummaryId += 1
        Return objectSummaryId
    End Function
End Class
