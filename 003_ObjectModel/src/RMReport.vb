' Loads a report file through the Crystal Reports engine and turns its design into a tree of RM
' model objects: data servers, table links, formula, parameter, summary, sort and running-total
' fields, groups, areas and file statistics. The file-based constructor opens the document and
' passes its controllers to init. It then closes the document in its Finally block, so every
' extraction step has to happen inside init. Subreport models are built through the other
' constructor from a subreport client document and can be attached with addSubReport. A single
' FieldCache built from the data definition controller is passed to every field factory call. The
' shared logger is assigned only by the file-based constructor, so that constructor must run
' before any subreport model is built.
Imports CrystalDecisions.ReportAppServer
Imports System.Text
Imports System.IO
Imports System.Reflection
Imports log4net
Imports log4net.Config

''' <summary>
''' Holds the model of one main report or subreport. Init fills every collection once, and the
''' read-only properties return the lists themselves.
''' </summary>
Public Class RMReport

    Private _summaryInfo As RMSummaryInfo
    Private _statistics As RMStatistics
    Private _options As RMReportOptions
    Private _printOptions As RMPrintOptions
    Private _exportFormats As RMExportFormats
    ''' <summary>
    ''' init replaces _dbServers and _tableLinks with factory results, so these starting empty lists
    ''' are only seen when init fails before those calls.
    ''' </summary>
    Private _dbServers As New List(Of RMDBServer)
    Private _tableLinks As New List(Of RMTableLink)
    Private _formulaFields As New List(Of RMFormulaField)
    Private _parameterFields As New List(Of RMParameterField)
    Private _runningTotalFields As New List(Of RMRunningTotalField)
    Private _summaryFields As New List(Of RMSummaryField)
    ''' <summary>
    ''' Holds only sorts whose field does not match any group's field; the filter is in init.
    ''' </summary>
    Private _recordSortFields As New List(Of RMSortField)
    Private _groups As New List(Of RMGroup)
    Private _recordSelectionFormula As String
    Private _filePath As String
    Private _sql As String
    Private _name As String
    ''' <summary>
    ''' Taken from designerTop after every area has been built in init.
    ''' </summary>
    Private _totalDesignerHeight As Integer
    Private _fieldCache As FieldCache
    Private _areas As New List(Of RMArea)
    Private _dataDefController As Controllers.DataDefController
    ''' <summary>
    ''' Overwritten for each area in init, so it holds the section count of the last area visited,
    ''' not a sum.
    ''' </summary>
    Private _totalSections As Integer
    Private _subReports As New List(Of RMReport)
    Private _CommandObject As String
    ''' <summary>
    ''' _isDemo caps several collections at three items and shortens the SQL text. Only the
    ''' file-based constructor sets these four flags, so subreport instances keep them False.
    ''' </summary>
    Private _isDemo As Boolean
    Private _isRegistered As Boolean
    Private _ShowSQL As Boolean
    Private _PromptforParameter As Boolean

    ''' <summary>
    ''' Shared by all instances and used by init, getSqlString and getStatistics; while it is still
    ''' Nothing, calls such as log.IsDebugEnabled throw.
    ''' </summary>
    Friend Shared log As ILog
    Friend Shared logLevel As String

    ''' <summary>
    ''' Builds a subreport model. init receives Nothing for the print output controller and the
    ''' engine document, with isSubRpt True. Summary info, export formats, statistics, running
    ''' totals and the page footer area are therefore skipped.
    ''' </summary>
    Public Sub New(ByVal subRptClientDoc As Controllers.ISCRSubreportClientDocument, _
                             ByVal rptClientDoc As ClientDoc.ISCDReportClientDocument, _
                             ByVal subReportName As String, ByVal printOptions As RMPrintOptions)

        With subRptClientDoc
            init(.DatabaseController, Nothing, .DataDefController, .ReportDefController, _
                             .ReportOptions, .RowsetController, rptClientDoc, Nothing, True, "")
        End With

        ' init leaves _summaryInfo unset for subreports, so setTitle creates it from the subreport
        ' name.
        setTitle(subReportName)
        _name = subReportName

        ' Only the page content width and paper orientation of the given print options go into the
        ' new instance.
        _printOptions = New RMPrintOptions(printOptions.PageContentWidthTwips, printOptions.PaperOrientation)
    End Sub

    ''' <summary>
    ''' id, ir, ss and pp set the demo, registered, show-SQL and prompt flags in that order. Load or
    ''' extraction errors are logged and swallowed, which leaves an instance holding only what init
    ''' reached.
    ''' </summary>
    Public Sub New(ByVal rptFileName As String, ByVal id As Boolean, ByVal ir As Boolean, ByVal ss As Boolean, ByVal pp As Boolean)
        Dim rpt As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
        Dim rptClientDoc As ClientDoc.ISCDReportClientDocument = Nothing

        ' Each main-report load fixes logLevel to DEBUG and fetches the shared logger named RMLog
        ' again.
        logLevel = "DEBUG"
        log = log4net.LogManager.GetLogger("RMLog")

        If log.IsDebugEnabled Then
            log.Debug("Report Extract -" + rptFileName)
        End If

        _isDemo = id
        _isRegistered = ir
        _ShowSQL = ss
        _PromptforParameter = pp
        Try
            rpt = New CrystalDecisions.CrystalReports.Engine.ReportDocument()
            rpt.Load(rptFileName)

            If log.IsDebugEnabled Then
                log.Debug("Begin Extract: " & rptFileName)
            End If

            rptClientDoc = rpt.ReportClientDocument
            ' initialize main report objects
            init(rptClientDoc.DatabaseController, rptClientDoc.PrintOutputController, rptClientDoc.DataDefController, _
                        rptClientDoc.ReportDefController, rptClientDoc.ReportOptions, rptClientDoc.RowsetController, rptClientDoc, rpt, False, rptFileName)

        Catch ex As Exception
            log.Error("Error extracting report " & rptFileName & ". (" & ex.ToString & ")")
            rptFileName = rptFileName
        Finally
            ' The client document and the engine report are closed even after a failure, and
            ' errors from closing are ignored.
            If (Not (rptClientDoc Is Nothing)) Then
                Try
                    rptClientDoc.Close()
                    rptClientDoc = Nothing
                Catch
                    rptClientDoc = rptClientDoc
                End Try
            End If
            If (Not (rpt Is Nothing)) Then
                Try
                    rpt.Close()
                    rpt.Dispose()
                    rpt = Nothing
                Catch

                End Try
            End If

        End Try

    End Sub


    ''' <summary>
    ''' Fills the collections in a fixed order. Groups must exist before record sorts are read,
    ''' because sorts that match a group field are filtered out through getGroupByField.
    ''' </summary>
    Public Sub init(ByVal databaseController As Controllers.ISCRDatabaseController, _
                                        ByVal printOutputController As Controllers.ISCRPrintOutputController, _
                                        ByVal dataDefController As Controllers.ISCRDataDefController, _
                                        ByVal reportDefController As Controllers.ISCRReportDefController, _
                                        ByVal reportOptions As ReportDefModel.ISCRReportOptions, _
                                        ByVal rowsetController As Controllers.ISCRRowsetController, _
                                        ByVal rptClientDoc As ClientDoc.ISCDReportClientDocument, _
                                        ByVal rpt As CrystalDecisions.CrystalReports.Engine.ReportDocument, _
                                        ByVal isSubRpt As Boolean, _
                                        ByVal rptFileName As String)

        ' The cache and the controller are kept for the getField overloads, which pass them on to
        ' RMFieldFactory.
        _fieldCache = New FieldCache(dataDefController)
        _dataDefController = dataDefController
        ' The record selection formula is read for main reports and subreports alike.
        _recordSelectionFormula = dataDefController.RecordFilterController.GetFormulaText()

        ' avoid load summary info and options for subreports
        If Not isSubRpt Then
            _filePath = rpt.FilePath

            If log.IsDebugEnabled Then
                log.Debug("Begin:" + _filePath)
            End If

            _name = rpt.FilePath
            ' The directory part is stripped only when a backslash or slash appears after the
            ' first character. Otherwise the whole path is used as the name.
            If _filePath.LastIndexOfAny(New Char() {"\"c, "/"c}) > 0 Then
                ' Example: C:\rpts\sales.rpt gives sales.rpt, while /sales.rpt has its only
                ' separator at index 0 and keeps the whole path.
                _name = _name.Substring(_name.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
            End If
            _summaryInfo = New RMSummaryInfo(rptClientDoc.SummaryInfo)
            ' These calls need printOutputController and rpt, and both are Nothing for subreports.
            _exportFormats = New RMExportFormats(printOutputController.GetSavedXMLExportFormats(), rpt.DefaultXmlExportSelection, rptClientDoc)
            _printOptions = New RMPrintOptions(printOutputController)

            If log.IsDebugEnabled Then
                log.Debug("Database version could not be determined and cannot be updated.")
            End If

            ' Statistics are parsed from the raw bytes of the file on disk, not from the loaded
            ' document.
            getStatistics(rptFileName)
        End If
        ' For subreports rpt is Nothing here.
        _options = New RMReportOptions(rpt, reportOptions)

        Dim i As Integer, j As Integer
        Dim rptClientDocTmp As CrystalDecisions.CrystalReports.Engine.ReportDocument
        rptClientDocTmp = New CrystalDecisions.CrystalReports.Engine.ReportDocument()

        _dbServers = RMDBFactory.getRMDBServers(databaseController, Me)

        _tableLinks = RMTableLinkFactory.getRMTableLinks(databaseController.Database)
        ' With show-SQL off the SQL is never requested, so no database logon is attempted.
        If Not _ShowSQL Then
            _sql = ""
        Else
            _sql = getSqlString(rpt)
            ' Demo shortening is applied to the fetched text, including the command-text form.
            _sql = RestrictSQLQueryForEval(_sql)
        End If

        ' build formula fields, limit to 3 if demo mode

        Dim crFormulaFields As CrystalDecisions.ReportAppServer.DataDefModel.Fields
        crFormulaFields = dataDefController.DataDefinition.FormulaFields
        Dim lastvalue As String
        Dim crFormulaField As CrystalDecisions.ReportAppServer.DataDefModel.ISCRField
        Dim crParamField As CrystalDecisions.ReportAppServer.DataDefModel.ISCRField
        Dim crParamFields As CrystalDecisions.ReportAppServer.DataDefModel.Fields
        Dim crResultFields As CrystalDecisions.ReportAppServer.DataDefModel.Fields
        Dim crSummaryFields As CrystalDecisions.ReportAppServer.DataDefModel.Fields
        Dim crSort As CrystalDecisions.ReportAppServer.DataDefModel.ISCRSort
        Dim crSummaryField As CrystalDecisions.ReportAppServer.DataDefModel.ISCRField


        ' Example: ten formula fields in demo mode give i = 3, so items 0 to 2 are taken; outside
        ' demo mode all ten are taken.
        i = crFormulaFields.Count
        If _isDemo And i > 3 Then
            i = 3
        End If

        For j = 0 To i - 1
            If log.IsDebugEnabled Then
                log.Debug("  Extract Formula " & j)
            End If

            crFormulaField = crFormulaFields.Item(j)
            _formulaFields.Add(getField(crFormulaField))
        Next j

        'get the parameter fields
        crParamFields = dataDefController.DataDefinition.ParameterFields
        ' Names are compared only with the previous parameter, so a repeated name is skipped only
        ' when it directly follows its twin.
        lastvalue = ""
        i = crParamFields.Count
        If _isDemo And i > 3 Then
            i = 3
        End If
        For j = 0 To i - 1
            crParamField = crParamFields(j)
            If lastvalue <> crParamField.Name Then
                _parameterFields.Add(getField(crParamField))
            End If
            lastvalue = crParamField.Name
        Next

        crResultFields = dataDefController.DataDefinition.ResultFields
        For j = 0 To crResultFields.Count - 1
        Next

        ' Groups are built from both the group and the sort definitions and get this report as
        ' owner.
        _groups = RMGroupFactory.getRMGroups(dataDefController.DataDefinition.Groups, dataDefController.DataDefinition.Sorts, Me)

        ' Get the Sort fields
        i = _dataDefController.DataDefinition.Sorts.Count
        If _isDemo And i > 3 Then
            i = 3
        End If
        For j = 0 To i - 1
            crSort = _dataDefController.DataDefinition.Sorts(j)
            ' A sort whose field formula form matches any group's field, whatever that group's
            ' break-on, is treated as a group sort and left out of the record sort list.
            If getGroupByField(crSort.SortField.FormulaForm) Is Nothing Then
                RecordSortFields.Add(New RMSortField(crSort))
            End If
        Next
        'get the summary fields on the report
        crSummaryFields = dataDefController.DataDefinition.SummaryFields
        i = crSummaryFields.Count
        If _isDemo And i > 3 Then
            i = 3
        End If
        For j = 0 To i - 1
            crSummaryField = crSummaryFields.Item(j)
            _summaryFields.Add(getField(crSummaryField))
        Next j
        If Not isSubRpt Then
            ' Running totals come from the engine document's data definition, which subreports do
            ' not pass in.
            Dim runningTotalFields As CrystalDecisions.CrystalReports.Engine.RunningTotalFieldDefinitions = rpt.DataDefinition.RunningTotalFields


            i = runningTotalFields.Count()
            If _isDemo And i > 3 Then
                i = 3
            End If
            Dim runningTotalField As CrystalDecisions.CrystalReports.Engine.RunningTotalFieldDefinition
            For j = 0 To i - 1
                runningTotalField = runningTotalFields.Item(j)
                Try
                    _runningTotalFields.Add(getField(runningTotalField))
                Catch tote As Exception
                    log.Error("Could not retrive Running Total " & j)
                End Try
            Next j

        End If

        Dim areaT As ReportDefModel.ISCRArea
        Dim areas As ReportDefModel.ISCRAreas = reportDefController.ReportDefinition.Areas
        Dim groupCounter As Integer = 0
        Dim designerTop As Integer = 0
        Dim rptObjCounter As Integer = 1
        Dim pageFooterArea As ReportDefModel.ISCRArea = Nothing
        ' Areas are added in document order, except that the page footer is held aside. If more
        ' than one page footer area exists, only the last one is kept.
        For i = 0 To areas.Count - 1 Step 1
            areaT = areas.Item(i)
            _totalSections = areaT.Sections.Count
            If areaT.Kind <> ReportDefModel.CrAreaSectionKindEnum.crAreaSectionKindPageFooter Then
                ' groupCounter, designerTop and rptObjCounter are passed to each RMArea in turn,
                ' and designerTop is read afterward as the total designer height.
                _areas.Add(New RMArea(areaT, Me, groupCounter, rptClientDoc, designerTop, rptObjCounter, _isDemo))
            Else
                pageFooterArea = areaT
            End If
        Next

        ' add the page footer area last for non sub-reports
        If Not isSubRpt Then
            ' For subreports the page footer area is never added.
            _areas.Add(New RMArea(pageFooterArea, Me, groupCounter, rptClientDoc, designerTop, rptObjCounter, _isDemo))
        End If

        _totalDesignerHeight = designerTop
        rptClientDocTmp.Dispose()

    End Sub

    ''' <summary>Gets the SQL statement or Command text for the given report
    ''' </summary>
    ''' <param name="rpt">the report to get the SQL from</param>
    ''' <returns>a string representation of the SQL statement or command</returns>
    ''' <remarks>The report must be connected to the database to get an SQL statement (this
    ''' function will attempt to login).  Passing an invalid rpt object will
    ''' return an empty string.</remarks>
    Private Function getSqlString(ByVal rpt As CrystalDecisions.CrystalReports.Engine.ReportDocument) As String
        Dim sqlGlobal As String = ""
        Dim sql As String = ""
        Dim strPath As String = System.AppDomain.CurrentDomain.BaseDirectory
        Dim temp As String = ""
        Dim server As String = ""
        Dim user As String = ""
        Dim pass As String = ""
        Dim intNext As Integer = 0
        Dim intStart As Integer = 0
        Dim intEnd As Integer = 0
        Dim intLooper As Integer = 0
        Dim intLout As Integer = 1
        Dim intParam As Integer = 0
        Dim ParamString As String = ""
        Dim sTemp As String = ""

        ' An optional paramsfile.dat in the application base directory supplies logon values as
        ' comma-separated lines of server, user and password. Only the first line whose server
        ' matches the first data source connection's server name, ignoring case, is used.
        If File.Exists(strPath + "\paramsfile.dat") Then
            Try
                Using objReader2 As New StreamReader(strPath + "\paramsfile.dat")

                    While objReader2.Peek() <> -1
                        ParamString = objReader2.ReadLine
                        ' The trailing comma lets the last value be cut like the others. Example:
                        ' SRV1, bob, pw becomes SRV1, bob, pw, whose commas sit at 5, 10 and 14,
                        ' giving SRV1, then bob and pw after trimming.
                        ParamString = ParamString + ","
                        intNext = InStr(intLout, ParamString, ",")
                        server = UCase(Trim(Mid(ParamString, intLout, intNext - 1)))
                        ' intLout moves only inside a match, so every line that does not match is
                        ' parsed from position 1.
                        If server = UCase(rpt.DataSourceConnections.Item(0).ServerName) Then
                            intLout = intNext
                            intNext = InStr(intLout + 1, ParamString, ",")
                            user = Trim(Mid(ParamString, intLout + 1, intNext - intLout - 1))
                            intLout = intNext
                            intNext = InStr(intLout + 1, ParamString, ",")
                            pass = Trim(Mid(ParamString, intLout + 1, intNext - intLout - 1))
                            ' Jumping out of the Using block still disposes the reader.
                            GoTo loopexit
                        End If
                    End While
                End Using
            Catch ex As Exception
                ' Read errors go to the console only, and the logon below proceeds with whatever
                ' values were parsed.
                Console.WriteLine(strPath & "\paramsfile.dat could not be read:")
                Console.WriteLine(ex.Message)
            End Try
        End If
loopexit:

        Try
            Dim ReportClientDoc As CrystalDecisions.ReportAppServer.ClientDoc.ISCDReportClientDocument
            ReportClientDoc = rpt.ReportClientDocument
            ' Logs on to the first data source connection with the parsed user and password, or
            ' with their initial values when no line matched.
            rpt.DataSourceConnections.Item(0).SetLogon(user, pass)

            Dim RowsetController As Controllers.RowsetController = ReportClientDoc.RowsetController
            Dim GroupPath As New DataDefModel.GroupPathClass()
            ' A new GroupPathClass is passed as the group path, and sTemp receives the method's
            ' second output.
            sqlGlobal = RowsetController.GetSQLStatement(GroupPath, sTemp)
        Catch seq As Exception
            MsgBox("Could not extract SQL Statement or command; Report Miner must connect to the your database to get the SQL statement. Un-check Settings Show SQL Query to stop this test or create parameter file with Login Credentials (see help file).")
            log.Error("Could not extract SQL Statement or command. Un-check Settings Show SQL Query to stop this test or create parameter file with Login Credentials (see help file).")
            Return ""
        End Try
        Try
            Dim ReportClientDoc As CrystalDecisions.ReportAppServer.ClientDoc.ISCDReportClientDocument
            ReportClientDoc = rpt.ReportClientDocument

            Dim dataTable As CrystalDecisions.ReportAppServer.DataDefModel.Table
            ' When more than one command table exists, the last one's text is kept.
            For Each dataTable In ReportClientDoc.DatabaseController.Database.Tables
                If TypeOf dataTable Is CrystalDecisions.ReportAppServer.DataDefModel.CommandTable Then
                    Dim myTable As CrystalDecisions.ReportAppServer.DataDefModel.CommandTable = CType(dataTable, CrystalDecisions.ReportAppServer.DataDefModel.CommandTable)
                    sql = myTable.CommandText
                End If
            Next dataTable
        Catch tblex As Exception
            MsgBox(tblex.ToString)
            log.Error("Command Statement not found")
        End Try
        ' Command text takes precedence over the generated statement and gets a [Database Command]
        ' prefix.
        If sql <> "" Then
            getSqlString = "[Database Command] " + sql
        Else
            getSqlString = sqlGlobal
        End If
    End Function


    ''' <summary>
    ''' Outside demo mode the input comes back unchanged. In demo mode the text is split at the
    ''' first " FROM " and at the first " WHERE " after it; if " FROM " is absent, result keeps its
    ''' starting value.
    ''' </summary>
    Private Function RestrictSQLQueryForEval(ByVal inSQL As String) As String
        Dim result As String = ""

        If _isDemo = True Then

            Dim fromStr As Integer = InStr(inSQL, " FROM ")
            If fromStr <> 0 Then
                Dim whereStr As Integer = InStr(inSQL, " WHERE ")

                Dim selStr As String
                Dim fromClausure As String
                Dim whereClausure As String

                ' selStr runs up to and including the space before FROM.
                selStr = Mid(inSQL, 1, fromStr)
                If (whereStr <> Nothing And whereStr > fromStr) Then
                    fromClausure = Mid(inSQL, fromStr, whereStr)
                    whereClausure = Mid(inSQL, whereStr, Len(inSQL))
                Else
                    fromClausure = Mid(inSQL, fromStr, Len(inSQL))
                    whereClausure = ""
                End If
                Dim selString As String
                Dim fromString As String

                Dim first As Integer = 1
                selString = ""

                ' Each pass searches for ", " after the previous hit. With five or more separators
                ' the select list is cut just after the fifth comma. Example: SELECT a, b, c, d,
                ' e, f becomes SELECT a, b, c, d, e, followed by the <...> marker.
                For d = 1 To 5
                    first = InStr(first + 1, selStr, ", ")
                    If first > 0 Then
                        selString = Mid(selStr, 1, first)
                    End If
                Next
                selString += " <...> "

                first = 1
                fromString = ""

                For d = 1 To 5
                    first = InStr(first + 1, fromClausure, ", ")
                    If first > 0 Then
                        fromString = Mid(fromClausure, 1, first)
                    End If
                Next
                ' A FROM clause with no ", " is kept whole and gets no <...> marker.
                If fromString = "" Then
                    fromString = fromClausure
                Else
                    fromString += " <...> "
                End If

                ' The three parts are joined with line breaks and followed by a fixed evaluation
                ' note.
                result = selString + vbCrLf & fromString + vbCrLf & whereClausure + vbCrLf & _
                      "NOTE: Evaluation copy shows only first three items in SELECT, FROM and WHERE clauses"
            End If
        Else
            result = inSQL
        End If
        Return result
    End Function


    ''' <summary>
    ''' Appends an already built subreport model, and nothing else in this class fills _subReports.
    ''' </summary>
    Public Sub addSubReport(ByVal subReport As RMReport)
        _subReports.Add(subReport)
    End Sub

    ''' <summary>
    ''' Resolves a field from its formula text through the shared cache and the kept data definition
    ''' controller. Unlike the other overloads, it has no Nothing check.
    ''' </summary>
    Public Overloads Function getField(ByVal formulaForm As String) As RMField
        Return RMFieldFactory.getField(formulaForm, _fieldCache, _dataDefController, Me)
    End Function

    ''' <summary>
    ''' Each object overload returns Nothing for a Nothing argument and otherwise defers to
    ''' RMFieldFactory with the shared cache and this report as owner.
    ''' </summary>
    Public Overloads Function getField(ByVal crField As CrystalDecisions.ReportAppServer.DataDefModel.ISCRField) As RMField
        If Not crField Is Nothing Then
            Return RMFieldFactory.getField(crField, _fieldCache, Me)
        End If
        Return Nothing
    End Function

    Public Overloads Function getField(ByVal crField As CrystalDecisions.CrystalReports.Engine.FieldDefinition) As RMField
        If Not crField Is Nothing Then
            Return RMFieldFactory.getField(crField, _fieldCache, Me)
        End If
        Return Nothing
    End Function

    Public Overloads Function getField(ByVal crFieldObject As ReportDefModel.ISCRFieldObject) As RMField
        If Not crFieldObject Is Nothing Then
            Return RMFieldFactory.getField(crFieldObject, _fieldCache, _dataDefController, Me)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first group whose field formula form equals formulaForm exactly, with case
    ''' counting. When breakOn is given it must also equal the group's breakOn ignoring case, and
    ''' groups without a breakOn are passed over. Omitting breakOn accepts any group.
    ''' </summary>
    Public Function getGroupByField(ByVal formulaForm As String, Optional ByVal breakOn As String = Nothing) As RMGroup
        For i As Integer = 0 To _groups.Count - 1
            If _groups.Item(i).field.formulaForm.Equals(formulaForm) Then
                If breakOn Is Nothing Then
                    Return _groups.Item(i)
                ElseIf Not (_groups.Item(i).breakOn Is Nothing) AndAlso breakOn.ToLower.Equals(_groups.Item(i).breakOn.ToLower) Then
                    Return _groups.Item(i)
                End If
            End If
        Next
        Return Nothing
    End Function

    Private Sub setTitle(ByVal title As String)
        ' Only fills an unset summary, so a summary read from the main document is never replaced
        ' by a title.
        If _summaryInfo Is Nothing Then _summaryInfo = New RMSummaryInfo(title)
    End Sub

    Public ReadOnly Property ExportFormats() As RMExportFormats
        Get
            Return _exportFormats
        End Get
    End Property
    Public ReadOnly Property FilePath() As String
        Get
            Return _filePath
        End Get
    End Property

    ''' <summary>
    ''' Callers that add to or remove from these returned lists change the model itself.
    ''' </summary>
    Public ReadOnly Property FormulaFields() As List(Of RMFormulaField)
        Get
            Return _formulaFields
        End Get
    End Property

    Public ReadOnly Property Groups() As List(Of RMGroup)
        Get
            Return _groups
        End Get
    End Property

    Public ReadOnly Property Sql() As String
        Get
            Return _sql
        End Get
    End Property

    Public ReadOnly Property SummaryInfo() As RMSummaryInfo
        Get
            Return _summaryInfo
        End Get
    End Property

    Public ReadOnly Property Options() As RMReportOptions
        Get
            Return _options
        End Get
    End Property

    Public ReadOnly Property PrintOptions() As RMPrintOptions
        Get
            Return _printOptions
        End Get
    End Property

    Public ReadOnly Property Statistics() As RMStatistics
        Get
            Return _statistics
        End Get
    End Property

    Public ReadOnly Property DBServers() As List(Of RMDBServer)
        Get
            Return _dbServers
        End Get
    End Property

    Public ReadOnly Property TableLinks() As List(Of RMTableLink)
        Get
            Return _tableLinks
        End Get
    End Property

    Public ReadOnly Property Areas() As List(Of RMArea)
        Get
            Return _areas
        End Get
    End Property

    Public ReadOnly Property name() As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property totalDesignerHeight() As Integer
        Get
            Return _totalDesignerHeight
        End Get
    End Property

    Public ReadOnly Property RecordSelectionFormula() As String
        Get
            Return _recordSelectionFormula
        End Get
    End Property

    Public ReadOnly Property ParameterFields() As List(Of RMParameterField)
        Get
            Return _parameterFields
        End Get
    End Property

    Public ReadOnly Property RecordSortFields() As List(Of RMSortField)
        Get
            Return _recordSortFields
        End Get
    End Property

    Public ReadOnly Property RunningTotalFields() As List(Of RMRunningTotalField)
        Get
            Return _runningTotalFields
        End Get
    End Property

    Public ReadOnly Property TotalSections() As Integer
        Get
            Return _totalSections
        End Get
    End Property

    Public ReadOnly Property SubReports() As List(Of RMReport)
        Get
            Return _subReports
        End Get
    End Property

    ''' <summary>
    ''' Reads the raw report file as one string and scans it for fixed marker sequences to choose a
    ''' version label and locate a block of eleven records. From that block it takes the file name,
    ''' record count, edit time and three dates. The paths that exit early leave _statistics as the
    ''' parameterless instance created at the top. Every other path, including a caught exception,
    ''' ends by building RMStatistics from whatever values were read.
    ''' </summary>
    Private Sub getStatistics(ByVal rptFileName As String)
        Dim data As Integer
        Dim dataCustom As Integer
        Dim Stats As String
        Dim modDate As New DateTime()
        Dim savedDate As New DateTime()
        Dim lastDate As New DateTime()
        Dim recCount As Integer = 0
        Dim Chk As Integer
        Dim vIsTrueCAD As Integer
        Dim crVersion As String = "3.0"
        Dim fileName As String = ""
        Dim editTime As String = ""
        Dim Seconds As Integer
        Dim recordLength As Long
        Dim lengthLowByte As String
        Dim lengthHighByte As String
        Dim DataFld As String
        Dim strBuff As String
        Dim lngOffset As Long
        Dim intCnt As Long
        Dim CounterSize As Integer
        Dim statsBlock As String = ""
        Dim eh As ExtractHelper
        Try
            eh = New ExtractHelper
            _statistics = New RMStatistics
            Dim strRECDG10 As String = Chr(&H1E) + Chr(&H0&) + Chr(&H0&) + Chr(&H0&)
            Dim strRECREPORT1CUSTOM10 As String = Chr(&H1F) + Chr(&H0&) + Chr(&H0&) + Chr(&H0&)
            CounterSize = 7
            vIsTrueCAD = 1

            Stats = eh.GetFileContents(rptFileName, "")
            ' Nothing readable means statistics stay at the instance created just above.
            If Len(Stats) = 0 Then
                Exit Sub
            End If

            Chk = InStr(Stats, "RDReportDefinition", CompareMethod.Binary)

            ' Get to the beggining of stats in each case
            data = InStr(Stats, Chr(&H2) & Chr(&H0&) & Chr(&H0&) & Chr(&H0&) & Chr(&HE4) & Chr(&H4) & Chr(&H0&) & Chr(&H0&) & strRECDG10, CompareMethod.Binary) + 12

            dataCustom = InStr(Stats, Chr(&H2) & Chr(&H0&) & Chr(&H0&) & Chr(&H0&) & Chr(&HE4) & Chr(&H4) & Chr(&H0&) & Chr(&H0&) & strRECREPORT1CUSTOM10, CompareMethod.Binary) + 12

            recCount = -1
            If Mid(Stats, 112, 2) = Chr(&HFF) & Chr(&HFF) Then
                crVersion = "8.5"
            End If

            ' The version branches are tried in order and the first match decides. The
            ' first-character-zero branch and the final Else exit without reading the record
            ' block.
            If Asc(Left(Stats, 1)) = 0 Then
                crVersion = "3.0"
                Exit Sub
            ElseIf data = 8 And String.Compare(Left(Stats, 4), System.Convert.ToChar(&HD0) & System.Convert.ToChar(&HCF) & System.Convert.ToChar(&H11) & System.Convert.ToChar(&H0)) = 0 Then
                crVersion = "9.0"
                strRECDG10 = Chr(&H1F) + Chr(&H0&) + Chr(&H0&) + Chr(&H0&)
                data = InStr(Stats, System.Convert.ToChar(&H2) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&HE4) & System.Convert.ToChar(&H4) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0) & strRECDG10, 0, CompareMethod.Binary) + 12
                data = InStr(Stats, System.Convert.ToChar(&H2) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&HE4) & System.Convert.ToChar(&H4) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H1E) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0), CompareMethod.Binary)
            ElseIf Chk = 0 And Not dataCustom = 8 And Not crVersion = "8.5" Then
                crVersion = "12.0"
                CounterSize = 0
            ElseIf Chk = 0 And Not data = 8 Then
                data = InStr(Stats, System.Convert.ToChar(&H3) & System.Convert.ToChar(&H99) & System.Convert.ToChar(&H9B) & System.Convert.ToChar(&H9B), CompareMethod.Binary)

                If data = 0 Then
                    crVersion = "9.0"
                    strRECDG10 = Chr(&H1F) + Chr(&H0&) + Chr(&H0&) + Chr(&H0&)
                    CounterSize = 0
                Else
                    crVersion = "7.0/8.0"
                End If
            ElseIf Not (data = 8) Then
                crVersion = "5.0/6.0"
            Else
                crVersion = "4.0"
                Exit Sub
            End If
            ' Whichever branch ran, data is searched again for the marker ending in &H1E and Chk
            ' for the one ending in &H1F, overwriting their earlier values.
            data = InStr(Stats, System.Convert.ToChar(&H2) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&HE4) & System.Convert.ToChar(&H4) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H1E) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0), CompareMethod.Binary)

            Chk = InStr(Stats, System.Convert.ToChar(&H2) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&HE4) & System.Convert.ToChar(&H4) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H1F) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0) & System.Convert.ToChar(&H0), CompareMethod.Binary)


            ' A found &H1F marker switches to two-position mode (vIsTrueCAD = 2). In that mode
            ' each field length is doubled and only every other character is read.
            If Chk = 0 Then
                vIsTrueCAD = 1
            Else
                vIsTrueCAD = 2
            End If

            ' The block starts at the &H1E marker when present, else at the &H1F one, and holds at
            ' most 32000 characters.
            If data <> 0 Or Chk <> 0 Then
                If data = 0 Then
                    statsBlock = Mid(Stats, Chk, 32000)
                Else
                    statsBlock = Mid(Stats, data, 32000)
                End If

                ' Records are walked from position 13 of the block, eleven in all.
                intCnt = 13
                For Looper = 0 To 10
                    lengthLowByte = Mid(statsBlock, intCnt, 1)
                    lengthHighByte = Mid(statsBlock, intCnt + 1, 1)
                    If Len(lengthLowByte) = 0 Or Len(lengthHighByte) = 0 Then
                        recordLength = 0
                    ElseIf Looper < 8 And IsNumeric(Asc(lengthLowByte)) And Asc(lengthHighByte) < 2 Then
                        recordLength = Asc(lengthLowByte) + (Asc(lengthHighByte) * 256)
                    End If
                    ' Records 8 to 10 always use a length of 4.
                    If Looper = 8 Or Looper = 9 Or Looper = 10 Then
                        recordLength = 4
                    End If
                    If Looper <= 7 Then
                        Seconds = vIsTrueCAD
                    Else
                        Seconds = 1
                    End If
                    ' A record's data starts 4 positions after its length.
                    DataFld = Mid(statsBlock, intCnt + 4, recordLength * vIsTrueCAD)
                    ' Record 6 gives the file name, with control characters (codes up to &H1F)
                    ' dropped. In two-position mode it reads positions 1, 3, 5 and so on.
                    If Looper = 6 Then
                        data = 1
                        strBuff = ""
                        If vIsTrueCAD = 2 Then
                            data = (Len(DataFld) / 2) - 1
                        Else
                            data = Len(DataFld)
                        End If

                        For Looper0 As Integer = 1 To data
                            If vIsTrueCAD = 2 Then
                                If Asc(Mid(DataFld, Looper0 * vIsTrueCAD - 1, 1)) > &H1F Then
                                    strBuff = strBuff & Mid(DataFld, Looper0 * vIsTrueCAD - 1, 1)
                                End If
                            Else
                                If Asc(Mid(DataFld, Looper0, 1)) > &H1F Then
                                    strBuff = strBuff & Mid(DataFld, Looper0, 1)
                                End If
                            End If
                        Next
                        fileName = strBuff
                    End If
                    ' Record 7 gives the record count, read at the record start, where non-numeric
                    ' text gives 0. The offset then moves 11 further, plus 4 or 8 when "@" sits
                    ' one or five positions on. Four 8-character values are then read 12 apart:
                    ' edit time, then the modification, last and saved dates.
                    If Looper = 7 Then
                        DataFld = Mid(statsBlock, intCnt + 4, 200)
                        data = InStr(DataFld, "@")

                        lngOffset = intCnt

                        If vIsTrueCAD = 2 Then
                            strBuff = eh.GetText(statsBlock, lngOffset, "RHU", 0, crVersion)
                        Else
                            strBuff = eh.GetText(statsBlock, lngOffset, "RH", 0, crVersion)
                        End If

                        If IsNumeric(strBuff) Then
                            recCount = strBuff
                        Else
                            recCount = 0
                        End If


                        lngOffset = intCnt + 11
                        If Mid(statsBlock, lngOffset + 1, 1) = "@" Then
                            lngOffset = lngOffset + 4
                        ElseIf Mid(statsBlock, lngOffset + 5, 1) = "@" Then
                            lngOffset = lngOffset + 8
                        End If

                        strBuff = eh.GetText(statsBlock, lngOffset, "F", 8, crVersion)
                        editTime = eh.ConvertTime(strBuff, "T")

                        lngOffset = lngOffset + 12

                        strBuff = eh.GetText(statsBlock, lngOffset, "F", 8, crVersion)
                        modDate = eh.ConvertDate(strBuff, "D")

                        lngOffset = lngOffset + 12

                        strBuff = eh.GetText(statsBlock, lngOffset, "F", 8, crVersion)
                        lastDate = eh.ConvertDate(strBuff, "D")

                        lngOffset = lngOffset + 12

                        strBuff = eh.GetText(statsBlock, lngOffset, "F", 8, crVersion)
                        savedDate = eh.ConvertDate(strBuff, "D")
                    End If
                    ' The next record begins after this one's data, doubled in two-position mode,
                    ' plus 8. The position is then rounded up so that intCnt - 1 is a multiple of
                    ' 4. Example: intCnt 13 with length 5 gives 26, and 25 Mod 4 = 1 adds 3 to
                    ' reach 29.
                    If vIsTrueCAD = 1 Then
                        intCnt = intCnt + recordLength + 8
                    Else
                        intCnt = intCnt + (recordLength * 2) + 8
                    End If
                    If (intCnt - 1) Mod 4 <> 0 Then
                        intCnt = intCnt + (4 - ((intCnt - 1) Mod 4))
                    End If
                Next Looper
            End If
        Catch ex As Exception
            ' Errors are only logged, and execution continues to the final constructor call with
            ' the values read so far.
            log.Error("Could not retrive all statistics")
        End Try
        ' Reached after a full walk of the block, after a caught error, and when neither marker
        ' was found.
        _statistics = New RMStatistics(fileName, recCount, editTime, modDate, savedDate, lastDate, crVersion)
    End Sub
End Class
