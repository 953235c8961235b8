' A plain stand-in of the report engine (the report-application object model, the engine, Shared
' and the viewer control), holding only the members the program calls. It reads no designer file:
' ReportDocument.Load reads a report definition in the stand-in's own plain XML, described below,
' and every value the program reads comes from that file.
'
' REPORT DEFINITION FORMAT
' One <Report> element. Scalars are attributes named exactly as the engine's properties; an object
' is the child element named as the property that holds it. Anything left out takes a default (0,
' False, "", field type String, background and fill colour None, font Arial 10, section height
' 300, page content 11520 x 15120), so <Report/> alone is a valid, empty report. Enumerated
' values are the engine's numeric codes (ObjectModel's LookupHelper shows what each means); field
' value types may also be named (Type="String", "Numeric", "Date", ...) and sort directions
' ("Ascending", "Descending").
' Colours are numbers as the engine keeps them (&HBBGGRR), "#RRGGBB" or "None". Positions and
' sizes are in twips. Lists in one attribute are separated by ";". Long text (formulas, SQL,
' command text, values) may be the element's own text, trimmed, instead of an attribute.
'
' <Report HasSavedData DefaultXmlExportSelection>
'   <SummaryInfo Title Author Keywords Subject Comments IsSavingWithPreview/>
'   <ReportOptions EnableSavePreviewPicture EnableSaveSummariesWithReport EnableUseDummyData
'     CanSelectDistinctRecords EnableAsyncQuery EnablePushDownGroupBy EnableSaveDataWithReport
'     EnableSelectDistinctRecords ErrorOnMaxNumOfRecords InitialDataContext InitialReportPartName
'     MaxNumOfRecords/>
'   <PrintOptions DriverName PrinterName PortName PaperOrientation PaperSize PaperSource
'     PrinterDuplex PageContentWidth PageContentHeight DissociatePageSizeAndPrinterPaperSize>
'     <PageMargins Top Bottom Left Right><PageMarginConditionFormulas/></PageMargins></PrintOptions>
'   <XMLExportFormat Name Description FileExtension ExportBlobField/>   one per saved XML format
'   <SavedExportOptions>   one child per format saved with its options:
'     <CharacterSeparatedValues Delimiter Separator ExportMode GroupSectionsOption ReportSectionsOption/>
'     <EditableRTF StartPageNumber EndPageNumber InsertPageBreaks/>
'     <HTML BaseFile StartPageNumber EndPageNumber PageNavigator SeparatePages/>
'     <Excel BaseAreaType BaseAreaGroupNumber ConstantColWidth UseConstantColWidth StartPageNumber
'       EndPageNumber ConvertDatesToStrings ExcelTabHasColumnHeadings ExportPageAreaPairType
'       ExportPageBreaks MaintainRelativeObjectPosition ShowGridlines/>
'     <DataOnlyExcel BaseAreaType BaseAreaGroupNumber ConstantColWidth UseConstantColWidth
'       ExportImages ExportObjectFormatting ExportPageHeaderAndFooter MaintainColumnAlignment
'       MaintainRelativeObjectPosition ShowGroupOutlines SimplifyPageHeaders
'       UseWorksheetFunctionsForSummaries/>
'     <PDF CreateBookmarksFromGroupTree StartPageNumber EndPageNumber/>
'     <Text CharactersPerInch LinesPerPage/>  <XML ExportSelection/></SavedExportOptions>
'   <Database>
'     <ConnectionInfo ServerName Kind>            a database server (one empty one if none is given)
'       <Attributes><Property ID Value/> <Property ID>nested properties</Property></Attributes>
'     </ConnectionInfo>
'     <Table Name Alias Description ServerName>   ServerName: its connection, by default the first
'       <Field Name Type Length/></Table>          a column; formula form {Alias.Name}
'     <CommandTable Name Alias ServerName>command text<Field .../></CommandTable>
'     <TableLink SourceTableAlias SourceFieldNames TargetTableAlias TargetFieldNames JoinType/>
'   </Database>
'   Fields (all take Name FormulaForm Type Length Description HeadingText IsRecurring DisplayName
'   LongName ShortName). Elsewhere a field is named by its formula form and must be declared;
'   only a field object's DataSourceName may also name a special field (PageNumber, PrintDate,
'   ...) or a GroupName ({Table.Field}) that is not declared.
'   <FormulaField Name Syntax FormulaNullTreatment>formula</FormulaField>         {@Name}
'   <ParameterField Name ParameterType ValueRangeKind EditMask ReportName AllowCustomCurrentValues
'     AllowMultiValue AllowNullValue IsOptionalPrompt DefaultValueSortMethod DefaultValueSortOrder
'     BrowseField MinimumValue MaximumValue>                                      {?Name}
'     <CurrentValues><Value>value</Value>...</CurrentValues> <DefaultValues/> <Values/>
'   </ParameterField>
'   <SummaryField FormulaForm Operation SummarizedField Group/>    Group: the group's field
'   <SpecialField FormulaForm FieldValueType/>  <GroupNameField FormulaForm/>
'   <RunningTotalField Name ValueType NumberOfBytes Operation OperationParameter SummarizedField
'     SecondarySummarizedField EvaluationConditionType EvaluationCondition ResetConditionType
'     ResetCondition/>                                                            {#Name}
'   <Group ConditionField Direction>   a group, and its sort (group sorts come before the others)
'     <Options DateCondition>          DateCondition for a group on a date; a group in specified
'       <ConditionFormulas/>           order has <Filter Name>formula</Filter> children instead;
'     </Options></Group>               condition formula 0 is the group's name formula
'   <Sort SortField Direction/>        a record sort
'   <RecordSelectionFormula>formula</RecordSelectionFormula>   <SQL>statement</SQL>
'   Areas in report order: <ReportHeader> <PageHeader> <GroupHeader> <Detail> <GroupFooter>
'   <ReportFooter> <PageFooter>, each with Name, <Format/> and its sections. A standard area left
'   out is added empty (headers first, Detail after the group headers, footers last); an area
'   without sections gets one. Areas, sections and objects left unnamed are named in the
'   designer's way (DetailArea1, DetailSection1, Field1, ...).
'     <Section Name Height Width><Format/> report objects </Section>
'   Report objects; all take Name Top Left Width Height ClassName LinkedURI <Format/> <Border/>
'   and <ReportPartBookmark ClassName ReportURI><ReportPartID Name DataContext/></ReportPartBookmark>:
'     <TextObject MaxNumberOfLines ReadingOrder><FontColor/>
'       <Paragraph Alignment ReadingOrder><FontColor/><IndentAndSpacingFormat/>
'         <Text Text>text</Text> <Field DataSource/> <PageNumber/> (each with <FontColor/>)
'         <TabStop Alignment XOffset/></Paragraph>...</TextObject>
'       A text without <Paragraph> is one paragraph of the element's own text.
'     <FieldHeadingObject FieldObjectName ...> as a text object
'     <FieldObject DataSourceName FieldValueType><FontColor/><FieldFormat><CommonFormat/>
'       <BooleanFormat/><NumericFormat/><DateFormat/><TimeFormat/><DateTimeFormat/>
'       <StringFormat><IndentAndSpacingFormat/></StringFormat></FieldFormat></FieldObject>
'       FieldValueType defaults to the type of the field shown.
'     <LineObject LineStyle LineThickness LineColor Right Bottom EndSectionName
'       EnableExtendToBottomOfSection/>      <BoxObject ... as a line, FillColor
'       CornerEllipseWidth CornerEllipseHeight/>
'     <PictureObject OriginalWidth OriginalHeight XScaling YScaling><PictureFormat/>
'       <GraphicLocationFormula>formula</GraphicLocationFormula></PictureObject>
'     <BlobFieldObject DataSourceName ... as a picture/>
'     <ChartObject ChartGroupIndex ChartReportArea><ChartDefinition ChartType ConditionFields
'       DataFields/><ChartStyle Type><TextOptions Title Subtitle Footnote><TitleFont/>
'       <SubtitleFont/><FootnoteFont/></TextOptions></ChartStyle></ChartObject>
'     <CrossTabObject/> <MapObject/> <OlapGridObject/> <SubreportObject SubreportName/>
'   Formats: object <Format EnableSuppress EnableCanGrow EnableKeepTogether EnableCloseAtPageBreak
'   HorizontalAlignment TextRotationAngle HyperlinkType HyperlinkText ToolTipText CssClass
'   ClassName>; <Border LeftLineStyle RightLineStyle TopLineStyle BottomLineStyle BorderColor
'   BackgroundColor HasDropShadow EnableTightHorizontal>; <FontColor Color><Font Name Size Bold
'   Italic Underline Strikethrough Weight Charset/></FontColor>; section <Format> and area
'   <Format> take the engine's names likewise. A format may hold its condition formulas:
'   <ConditionFormulas><Formula Type>formula</Formula></ConditionFormulas>, Type being the
'   formula's number in that format, as the object model asks for it.
'   The engine's view: a table is named by its alias, located at its Name, and its database is
'   its connection's ServerName. The viewer control reads a table's records from the database
'   file the program sets as its Location.
'   <Subreport Name>   a subreport: the children of a <Report>, and its links
'     <SubreportLink MainReportFieldName SubreportFieldName LinkedParameterName/></Subreport>
' </Report>

Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq
Imports CrystalDecisions.ReportAppServer.ClientDoc
Imports CrystalDecisions.ReportAppServer.Controllers
Imports CrystalDecisions.ReportAppServer.DataDefModel
Imports CrystalDecisions.ReportAppServer.ReportDefModel
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.Shared

    ''' <summary>
    ''' One object of a report definition, read from its element. Each read-only property without
    ''' code of its own is filled: a scalar from the attribute of that name (Text, CommandText and
    ''' Value also from the element's own text), an object of the definition from the child element
    ''' of that name, added empty when left out.
    ''' </summary>
    Public MustInherit Class DefinitionPart
        Friend Element As XElement

        Private Shared ReadOnly Defaults As New Dictionary(Of String, String) From {
            {"ISCRFont.Name", "Arial"}, {"ISCRFont.Size", "10"}, {"ISCRFont.Weight", "400"},
            {"BackgroundColor", "None"}, {"FillColor", "None"}, {"XScaling", "1"}, {"YScaling", "1"},
            {"Field.Type", "String"}, {"ISCRSection.Height", "300"},
            {"PrintOptions.PageContentWidth", "11520"}, {"PrintOptions.PageContentHeight", "15120"}}

        Friend Sub Read(ByVal e As XElement)
            Element = e
            Dim t As Type = Me.GetType()
            Do Until t Is GetType(DefinitionPart)
                For Each p In t.GetProperties(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                    Dim backing = t.GetField("_" & p.Name, BindingFlags.NonPublic Or BindingFlags.Instance)
                    If backing Is Nothing Then Continue For
                    If GetType(DefinitionPart).IsAssignableFrom(p.PropertyType) Then
                        backing.SetValue(Me, Make(p.PropertyType, Child(e, p.Name)))
                    ElseIf p.PropertyType.IsPrimitive OrElse p.PropertyType.IsEnum OrElse p.PropertyType Is GetType(String) OrElse p.PropertyType Is GetType(Object) Then
                        backing.SetValue(Me, Parse(p.PropertyType, Given(e, p.Name, t.Name)))
                    End If
                Next
                t = t.BaseType
            Loop
        End Sub

        ''' <summary>The part of the given type read from e, through its own constructor if it has one.</summary>
        Friend Shared Function Make(ByVal type As Type, ByVal e As XElement) As Object
            Dim constructor = type.GetConstructor(BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {GetType(XElement)}, Nothing)
            If constructor IsNot Nothing Then Return constructor.Invoke({e})
            Dim part As DefinitionPart = Activator.CreateInstance(type)
            part.Read(e)
            Return part
        End Function

        ''' <summary>The child element of that name, added empty when left out.</summary>
        Friend Shared Function Child(ByVal e As XElement, ByVal name As String) As XElement
            If e.Element(name) Is Nothing Then e.Add(New XElement(name))
            Return e.Element(name)
        End Function

        Friend Shared Function Given(ByVal e As XElement, ByVal name As String, ByVal owner As String) As String
            If e.Attribute(name) IsNot Nothing Then Return e.Attribute(name).Value
            Dim own = String.Concat(e.Nodes.OfType(Of XText).Select(Function(x) x.Value)).Trim()
            If own <> "" AndAlso (name = "Text" OrElse name = "CommandText" OrElse name = "Value") Then Return own
            Dim v As String = Nothing
            If Defaults.TryGetValue(owner & "." & name, v) OrElse Defaults.TryGetValue(name, v) Then Return v
            Return Nothing
        End Function

        Friend Shared Function Parse(ByVal type As Type, ByVal v As String) As Object
            If type Is GetType(String) OrElse type Is GetType(Object) Then Return If(v, "")
            If v Is Nothing Then Return Activator.CreateInstance(type)
            If type Is GetType(Boolean) Then Return v = "1" OrElse v.Equals("true", StringComparison.OrdinalIgnoreCase)
            If type Is GetType(UInteger) Then Return Color(v)
            If type.IsEnum Then Return ParseEnum(type, v)
            Return Convert.ChangeType(v, type, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function ParseEnum(ByVal type As Type, ByVal v As String) As Object
            For Each name In {v, "cr" & v & "FieldValueType", "cr" & v & "Order"}
                Try
                    Return [Enum].Parse(type, name, True)
                Catch ex As ArgumentException
                End Try
            Next
            Throw New FormatException("'" & v & "' is not a " & type.Name)
        End Function

        ''' <summary>"None", "#RRGGBB" or the number as the engine keeps it (&amp;HBBGGRR).</summary>
        Private Shared Function Color(ByVal v As String) As UInteger
            If v = "None" Then Return UInteger.MaxValue
            If Not v.StartsWith("#") Then Return UInteger.Parse(v, CultureInfo.InvariantCulture)
            Dim rgb = Convert.ToUInt32(v.Substring(1), 16)
            Return (rgb >> 16) Or (rgb And &HFF00UI) Or ((rgb And &HFFUI) << 16)
        End Function

        Friend Shared Function Split(ByVal list As String) As IEnumerable(Of String)
            Return If(list, "").Split(";"c).Select(Function(s) s.Trim()).Where(Function(s) s <> "")
        End Function

        ''' <summary>The report or subreport this part belongs to.</summary>
        Friend ReadOnly Property Document As ISCRSubreportClientDocument
            Get
                Return ISCRSubreportClientDocument.DocumentOf(Element)
            End Get
        End Property
    End Class

    ''' <summary>The engine's collections: a count, items by position and For Each.</summary>
    Public Class DefinitionList(Of T)
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                Return Items(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Friend Function AddAll(ByVal list As IEnumerable(Of T)) As DefinitionList(Of T)
            Items.AddRange(list)
            Return Me
        End Function
    End Class

    Public Enum FieldKind
        RunningTotalField = 7
    End Enum

    Public Class ConnectionInfo
        Public Property DatabaseName As String
    End Class

    Public Class TableLogOnInfo
        Public ReadOnly Property ConnectionInfo As New ConnectionInfo
    End Class

    Public Class ParameterDiscreteValue
    End Class

    ''' <summary>A database server of the report; logging on only keeps the user and password.</summary>
    Public Class IConnectionInfo
        Inherits DefinitionPart
        Public ReadOnly Property ServerName As String
        Friend UserName, Password As String

        Public Sub SetLogon(ByVal user As String, ByVal password As String)
            UserName = user
            Me.Password = password
        End Sub
    End Class

End Namespace

Namespace CrystalDecisions.CrystalReports.Engine

    ''' <summary>A report definition file (see the top of this file), as the engine shows it.</summary>
    Public Class ReportDocument
        Private document As ISCDReportClientDocument
        Private loadedFrom As String
        Private options As ReportOptions
        Private definition As DataDefinition
        Private tables As Database
        Private layout As ReportDefinition
        Private connections As DataSourceConnections

        Public Property RecordSelectionFormula As String

        ''' <summary>Reads the whole definition; a file that is missing or not a definition throws.</summary>
        Public Sub Load(ByVal filename As String)
            Dim root As XElement
            Using s As Stream = File.OpenRead(filename)
                root = XDocument.Load(s).Root
            End Using
            If root.Name <> "Report" Then Throw New FormatException(filename & " is not a report definition.")
            document = New ISCDReportClientDocument(root)
            loadedFrom = filename
            options = DefinitionPart.Make(GetType(ReportOptions), root.Element("ReportOptions"))
            definition = New DataDefinition(document)
            tables = New Database(document)
            layout = New ReportDefinition(document)
            connections = New DataSourceConnections().AddAll(From c In document.DatabaseController.Database.Connections Select CType(DefinitionPart.Make(GetType(IConnectionInfo), c.Element), IConnectionInfo))
            RecordSelectionFormula = document.DataDefController.RecordFilterController.GetFormulaText()
        End Sub

        ''' <summary>Nothing is held open: the definition was read whole.</summary>
        Public Sub Close()
            document = Nothing
        End Sub

        Public Sub Dispose()
            Close()
        End Sub

        ''' <summary>
        ''' The stand-in keeps no connection: it checks that the database each table points at is a
        ''' file that is there.
        ''' </summary>
        Public Sub VerifyDatabase()
            For Each t As Table In tables.Tables
                If Not File.Exists(t.LogOnInfo.ConnectionInfo.DatabaseName) Then Throw New IOException("Database not found: " & t.LogOnInfo.ConnectionInfo.DatabaseName)
            Next
        End Sub

        Public ReadOnly Property ReportClientDocument As ISCDReportClientDocument
            Get
                Return document
            End Get
        End Property

        Public ReadOnly Property FilePath As String
            Get
                Return loadedFrom
            End Get
        End Property

        Public ReadOnly Property DefaultXmlExportSelection As Integer
            Get
                Return DefinitionPart.Parse(GetType(Integer), document.Element.@DefaultXmlExportSelection)
            End Get
        End Property

        Public ReadOnly Property HasSavedData As Boolean
            Get
                Return DefinitionPart.Parse(GetType(Boolean), document.Element.@HasSavedData)
            End Get
        End Property

        Public ReadOnly Property ReportOptions As ReportOptions
            Get
                Return options
            End Get
        End Property

        Public ReadOnly Property DataDefinition As DataDefinition
            Get
                Return definition
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return tables
            End Get
        End Property

        Public ReadOnly Property ReportDefinition As ReportDefinition
            Get
                Return layout
            End Get
        End Property

        Public ReadOnly Property DataSourceConnections As DataSourceConnections
            Get
                Return connections
            End Get
        End Property
    End Class

    Public Class ReportOptions
        Inherits DefinitionPart
        Public ReadOnly Property EnableSavePreviewPicture As Boolean
        Public ReadOnly Property EnableSaveSummariesWithReport As Boolean
        Public ReadOnly Property EnableUseDummyData As Boolean
    End Class

    Public Class DataSourceConnections
        Inherits DefinitionList(Of IConnectionInfo)
    End Class

    Public Class FieldDefinition
        Inherits DefinitionPart
        Public ReadOnly Property Name As String
        Public ReadOnly Property FormulaName As String
        Public ReadOnly Property Kind As FieldKind
        Public ReadOnly Property NumberOfBytes As Integer
        Public ReadOnly Property ValueType As Integer

        Friend Sub New(ByVal field As ISCRField)
            Name = field.Name
            FormulaName = field.FormulaForm
            Kind = field.Kind
            NumberOfBytes = field.Length
            ValueType = field.Type
        End Sub

        Friend Sub New(ByVal e As XElement, ByVal formulaName As String, ByVal kind As FieldKind)
            Read(e)
            Me.FormulaName = formulaName
            Me.Kind = kind
        End Sub
    End Class

    Public Class RunningTotalFieldDefinition
        Inherits FieldDefinition
        Public ReadOnly Property EvaluationCondition As Object
        Public ReadOnly Property EvaluationConditionType As Integer
        Public ReadOnly Property Operation As Integer
        Public ReadOnly Property OperationParameter As Integer
        Public ReadOnly Property ResetCondition As Object
        Public ReadOnly Property ResetConditionType As Integer

        Friend Sub New(ByVal e As XElement)
            MyBase.New(e, "{#" & e.@Name & "}", FieldKind.RunningTotalField)
        End Sub

        Public ReadOnly Property SummarizedField As FieldDefinition
            Get
                Return Definition(Element.@SummarizedField)
            End Get
        End Property

        Public ReadOnly Property SecondarySummarizedField As FieldDefinition
            Get
                Return Definition(Element.@SecondarySummarizedField)
            End Get
        End Property

        Private Function Definition(ByVal formulaForm As String) As FieldDefinition
            Dim field = Document.Ref(formulaForm)
            Return If(field Is Nothing, Nothing, New FieldDefinition(field))
        End Function
    End Class

    Public Class RunningTotalFieldDefinitions
        Inherits DefinitionList(Of RunningTotalFieldDefinition)
    End Class

    Public Class ParameterFieldDefinition
        Inherits FieldDefinition
        Public ReadOnly Property ParameterFieldName As String

        Friend Sub New(ByVal field As ISCRField)
            MyBase.New(field)
            ParameterFieldName = field.Name
        End Sub
    End Class

    Public Class ParameterFieldDefinitions
        Inherits DefinitionList(Of ParameterFieldDefinition)
    End Class

    Public Class SortField
        Public Property Field As FieldDefinition
        Friend Descending As Boolean
    End Class

    Public Class SortFields
        Inherits DefinitionList(Of SortField)
    End Class

    Public Class DataDefinition
        Public ReadOnly Property RunningTotalFields As RunningTotalFieldDefinitions
        Public ReadOnly Property ParameterFields As ParameterFieldDefinitions
        Public ReadOnly Property SortFields As SortFields

        Friend Sub New(ByVal document As ISCDReportClientDocument)
            Dim fields = document.DataDefController.DataDefinition
            RunningTotalFields = New RunningTotalFieldDefinitions().AddAll(From e In document.Element.Elements("RunningTotalField") Select New RunningTotalFieldDefinition(e))
            ParameterFields = New ParameterFieldDefinitions().AddAll(From f In fields.ParameterFields.Items Select New ParameterFieldDefinition(f))
            SortFields = New SortFields().AddAll(From s In fields.Sorts.Items Select New SortField With {.Field = New FieldDefinition(s.SortField), .Descending = s.Direction = CrSortDirectionEnum.crDescendingOrder})
        End Sub
    End Class

    Public Class DatabaseFieldDefinitions
        Inherits DefinitionList(Of FieldDefinition)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As FieldDefinition
            Get
                Return Items.First(Function(f) f.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A table as the engine shows it: named by its alias, located at its database table until the
    ''' program points its Location at a database file, which the viewer then reads it from.
    ''' </summary>
    Public Class Table
        Public ReadOnly Property Name As String
        Public Property Location As String
        Public ReadOnly Property LogOnInfo As New TableLogOnInfo
        Public ReadOnly Property Fields As DatabaseFieldDefinitions
        Friend ReadOnly DatabaseTable As String

        Friend Sub New(ByVal table As ReportAppServer.DataDefModel.Table)
            Name = table.Alias
            Location = table.Name
            DatabaseTable = table.Name
            LogOnInfo.ConnectionInfo.DatabaseName = table.ConnectionInfo.ServerName
            Fields = New DatabaseFieldDefinitions().AddAll(From f In table.DataFields.Items Select New FieldDefinition(f))
        End Sub
    End Class

    Public Class Tables
        Inherits DefinitionList(Of Table)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As Table
            Get
                Return Items.First(Function(t) t.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables

        Friend Sub New(ByVal document As ISCDReportClientDocument)
            Tables.AddAll(From t In document.DatabaseController.Database.Tables.Items Select New Table(t))
        End Sub
    End Class

    Public Class ReportObject
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal reportObject As ISCRReportObject)
            Name = reportObject.Name
        End Sub
    End Class

    Public Class ReportObjects
        Inherits DefinitionList(Of ReportObject)
    End Class

    Public Class Section
        Public ReadOnly Property Name As String
        Public ReadOnly Property ReportObjects As New ReportObjects

        Friend Sub New(ByVal section As ISCRSection)
            Name = section.Element.@Name
            ReportObjects.AddAll(From o In section.ReportObjects.Items Select New ReportObject(o))
        End Sub
    End Class

    Public Class Sections
        Inherits DefinitionList(Of Section)
    End Class

    Public Class Area
        Public ReadOnly Property Name As String
        Public ReadOnly Property Sections As New Sections

        Friend Sub New(ByVal area As ISCRArea)
            Name = area.Name
            Sections.AddAll(From s In area.Sections.Items Select New Section(s))
        End Sub
    End Class

    Public Class Areas
        Inherits DefinitionList(Of Area)
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property Areas As New Areas

        Friend Sub New(ByVal document As ISCDReportClientDocument)
            Areas.AddAll(From a In document.ReportDefController.ReportDefinition.Areas.Items Select New Area(a))
        End Sub
    End Class

End Namespace

Namespace CrystalDecisions.Windows.Forms

    ''' <summary>
    ''' The report viewer control. It shows the report set as its source in a grid that fills it: a
    ''' column for each database field the report's field objects show, and a row for each record
    ''' its tables give from the database at the first table's Location (read through the ADODB
    ''' stand-in), the tables joined in link order from the first (JoinType 1 left outer, else
    ''' inner) and the records ordered by its sort fields. A record selection formula is not
    ''' applied.
    ''' </summary>
    Public Class CrystalReportViewer
        Inherits Global.System.Windows.Forms.Control
        Private ReadOnly grid As New Global.System.Windows.Forms.DataGridView With {.Dock = Global.System.Windows.Forms.DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        Private shown As Object

        Public Sub New()
            Controls.Add(grid)
        End Sub

        Public Property ReportSource As Object
            Get
                Return shown
            End Get
            Set(ByVal value As Object)
                shown = value
                grid.Columns.Clear()
                If TypeOf value Is CrystalReports.Engine.ReportDocument Then ShowRecords(value)
            End Set
        End Property

        Private Sub ShowRecords(ByVal report As CrystalReports.Engine.ReportDocument)
            Dim tables = report.Database.Tables
            Dim fields = report.ReportClientDocument.DataDefController.DataDefinition.ResultFields.Items.Where(Function(f) f.Kind = CrFieldKindEnum.crFieldKindDBField).ToList()
            Dim sql = "SELECT " & String.Join(", ", fields.Select(Function(f) Column(f.FormulaForm))) & " FROM " & Source(tables(0))
            For Each link As ISCRTableLink In report.ReportClientDocument.DatabaseController.Database.TableLinks
                sql &= If(link.JoinType = 1, " LEFT JOIN ", " JOIN ") & Source(tables.Item(link.TargetTableAlias)) & " ON " &
                    String.Join(" AND ", link.SourceFieldNames.Items.Select(Function(f, i) Quote(link.SourceTableAlias) & "." & Quote(f) & " = " & Quote(link.TargetTableAlias) & "." & Quote(link.TargetFieldNames(i))))
            Next
            If report.DataDefinition.SortFields.Count > 0 Then
                sql &= " ORDER BY " & String.Join(", ", From s As CrystalReports.Engine.SortField In report.DataDefinition.SortFields Select Column(s.Field.FormulaName) & If(s.Descending, " DESC", ""))
            End If

            Dim connection As New ADODB.Connection
            connection.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & tables(0).Location)
            Try
                Dim records = New ADODB.Command With {.ActiveConnection = connection, .CommandText = sql}.Execute()
                For Each f In fields
                    grid.Columns.Add(f.FormulaForm, f.HeadingText)
                Next
                Do Until records.EOF
                    grid.Rows.Add(Enumerable.Range(0, fields.Count).Select(Function(i) records.Fields(i).Value).ToArray())
                    records.MoveNext()
                Loop
            Finally
                connection.Close()
            End Try
        End Sub

        Private Shared Function Source(ByVal table As CrystalReports.Engine.Table) As String
            Return Quote(table.DatabaseTable) & " AS " & Quote(table.Name)
        End Function

        ''' <summary>A database field's column, from its formula form {Alias.Name}.</summary>
        Private Shared Function Column(ByVal formulaForm As String) As String
            Dim name = formulaForm.Trim("{"c, "}"c)
            Return Quote(name.Substring(0, name.IndexOf("."))) & "." & Quote(name.Substring(name.IndexOf(".") + 1))
        End Function

        Private Shared Function Quote(ByVal name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function
    End Class

End Namespace
