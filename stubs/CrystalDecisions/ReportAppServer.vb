' Stand-in of the report engine (see ReportDocument.vb): the report-application client documents
' and controllers over a loaded report definition.

Imports System.Xml.Linq
Imports CrystalDecisions.ReportAppServer.CommonObjectModel
Imports CrystalDecisions.ReportAppServer.Controllers
Imports CrystalDecisions.ReportAppServer.DataDefModel
Imports CrystalDecisions.ReportAppServer.ReportDefModel
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.ReportAppServer.CommonObjectModel

    Public Class Strings
        Inherits DefinitionList(Of String)
    End Class

End Namespace

Namespace CrystalDecisions.ReportAppServer.Controllers

    ''' <summary>
    ''' One report or subreport of a definition (a Report or Subreport element) with the controllers
    ''' over it. Each field it declares is kept by its formula form, so a field named in several
    ''' places is one object.
    ''' </summary>
    Public Class ISCRSubreportClientDocument
        Inherits DefinitionPart
        Friend ReadOnly Fields As New Dictionary(Of String, ISCRField)
        Public ReadOnly Property ReportOptions As ReportOptions
        Public ReadOnly Property DatabaseController As DatabaseController
        Public ReadOnly Property DataDefController As DataDefController
        Public ReadOnly Property ReportDefController As ISCRReportDefController
        Public ReadOnly Property RowsetController As RowsetController

        ''' <summary>The areas' element names by their CrAreaSectionKindEnum numbers.</summary>
        Friend Shared ReadOnly AreaKinds As String() = {"", "ReportHeader", "PageHeader", "GroupHeader", "Detail", "GroupFooter", "", "PageFooter", "ReportFooter"}

        Friend Sub New(ByVal e As XElement)
            Read(e)
            e.AddAnnotation(Me)
            Complete(e)
            DatabaseController = New DatabaseController(Child(e, "Database"))
            DataDefController = New DataDefController(e)
            ReportDefController = New ISCRReportDefController(e)
            RowsetController = New RowsetController(e)
        End Sub

        ''' <summary>
        ''' Adds the standard areas left out, a section to each area without one, and the designer's
        ''' names to the areas, sections and report objects left unnamed.
        ''' </summary>
        Private Shared Sub Complete(ByVal e As XElement)
            Dim last = Function(kinds As String()) e.Elements().LastOrDefault(Function(x) kinds.Contains(x.Name.LocalName))
            If last({"ReportHeader"}) Is Nothing Then e.AddFirst(New XElement("ReportHeader"))
            If last({"PageHeader"}) Is Nothing Then last({"ReportHeader"}).AddAfterSelf(New XElement("PageHeader"))
            If last({"Detail"}) Is Nothing Then last({"PageHeader", "GroupHeader"}).AddAfterSelf(New XElement("Detail"))
            If last({"ReportFooter"}) Is Nothing Then last({"Detail", "GroupFooter"}).AddAfterSelf(New XElement("ReportFooter"))
            If last({"PageFooter"}) Is Nothing Then last({"ReportFooter"}).AddAfterSelf(New XElement("PageFooter"))

            Dim counts As New Dictionary(Of String, Integer)
            Dim name = Sub(x As XElement, prefix As String)
                           counts(prefix) = If(counts.ContainsKey(prefix), counts(prefix), 0) + 1
                           If x.@Name Is Nothing Then x.@Name = prefix & counts(prefix)
                       End Sub
            For Each area In e.Elements().Where(Function(x) Array.IndexOf(AreaKinds, x.Name.LocalName) > 0)
                If area.Element("Section") Is Nothing Then area.Add(New XElement("Section"))
                name(area, area.Name.LocalName & "Area")
                For Each section In area.Elements("Section")
                    name(section, area.Name.LocalName & "Section")
                    For Each o In section.Elements().Where(Function(x) x.Name.LocalName.EndsWith("Object"))
                        name(o, o.Name.LocalName.Replace("Object", ""))
                    Next
                Next
            Next
        End Sub

        Friend Shared Function DocumentOf(ByVal e As XElement) As ISCRSubreportClientDocument
            Return e.AncestorsAndSelf().Select(Function(x) x.Annotation(Of ISCRSubreportClientDocument)()).First(Function(d) d IsNot Nothing)
        End Function

        ''' <summary>The field of that formula form, or Nothing.</summary>
        Friend Function Find(ByVal formulaForm As String) As ISCRField
            Dim field As ISCRField = Nothing
            Fields.TryGetValue(If(formulaForm, ""), field)
            Return field
        End Function

        ''' <summary>The field a definition names: Nothing when it names none; a field it does not declare is an error.</summary>
        Friend Function Ref(ByVal formulaForm As String) As ISCRField
            If String.IsNullOrEmpty(formulaForm) Then Return Nothing
            If Not Fields.ContainsKey(formulaForm) Then Throw New FormatException("Field not declared: " & formulaForm)
            Return Fields(formulaForm)
        End Function
    End Class

    Public Class SubreportClientDocument
        Inherits ISCRSubreportClientDocument

        Friend Sub New(ByVal e As XElement)
            MyBase.New(e)
        End Sub
    End Class

    Public Class SubreportController
        Private ReadOnly subreports As New Dictionary(Of String, SubreportClientDocument)

        Friend Sub New(ByVal e As XElement)
            For Each x In e.Elements("Subreport")
                subreports.Add(x.@Name, New SubreportClientDocument(x))
            Next
        End Sub

        Public Function GetSubreport(ByVal subreportName As String) As SubreportClientDocument
            Return subreports(subreportName)
        End Function

        Public Function GetSubreportLinks(ByVal subreportName As String) As SubreportLinks
            Return New SubreportLinks().AddAll(From x In subreports(subreportName).Element.Elements("SubreportLink") Select CType(DefinitionPart.Make(GetType(ISCRSubreportLink), x), ISCRSubreportLink))
        End Function
    End Class

    Public Class RecordFilterController
        Private ReadOnly formula As String

        Friend Sub New(ByVal e As XElement)
            formula = If(e.Element("RecordSelectionFormula")?.Value.Trim(), "")
        End Sub

        Public Function GetFormulaText() As String
            Return formula
        End Function
    End Class

    Public Class ISCRDataDefController
        Public ReadOnly Property DataDefinition As DataDefinition
        Public ReadOnly Property RecordFilterController As RecordFilterController

        Friend Sub New(ByVal e As XElement)
            DataDefinition = New DataDefinition(e)
            RecordFilterController = New RecordFilterController(e)
        End Sub
    End Class

    Public Class DataDefController
        Inherits ISCRDataDefController

        Friend Sub New(ByVal e As XElement)
            MyBase.New(e)
        End Sub

        Public Function FindFieldByFormulaForm(ByVal formulaForm As String) As ISCRField
            Return DataDefinition.Document.Find(formulaForm)
        End Function
    End Class

    Public Class ISCRDatabaseController
        Public ReadOnly Property Database As Database

        Friend Sub New(ByVal e As XElement)
            Database = New Database(e)
        End Sub

        Public Function GetServerNames() As Strings
            Return New Strings().AddAll(Database.Connections.Select(Function(c) c.ServerName).Distinct())
        End Function

        Public Function FindConnectionInfoByDBServerName(ByVal serverName As String) As DataDefModel.ConnectionInfo
            Return Database.Connections.First(Function(c) c.ServerName = serverName)
        End Function
    End Class

    Public Class DatabaseController
        Inherits ISCRDatabaseController

        Friend Sub New(ByVal e As XElement)
            MyBase.New(e)
        End Sub
    End Class

    Public Class ISCRPrintOutputController
        Private ReadOnly report As XElement

        Friend Sub New(ByVal e As XElement)
            report = e
        End Sub

        Public Function GetSavedXMLExportFormats() As XMLExportFormats
            Return New XMLExportFormats().AddAll(From x In report.Elements("XMLExportFormat") Select CType(DefinitionPart.Make(GetType(XMLExportFormat), x), XMLExportFormat))
        End Function
    End Class

    Public Class PrintOutputController
        Inherits ISCRPrintOutputController
        Private ReadOnly options As PrintOptions

        Friend Sub New(ByVal e As XElement)
            MyBase.New(e)
            options = DefinitionPart.Make(GetType(PrintOptions), DefinitionPart.Child(e, "PrintOptions"))
        End Sub

        Public Function GetPrintOptions() As PrintOptions
            Return options
        End Function
    End Class

    Public Class ISCRReportDefController
        Public ReadOnly Property ReportDefinition As ReportDefinition

        Friend Sub New(ByVal e As XElement)
            ReportDefinition = New ReportDefinition(e)
        End Sub
    End Class

    Public Class ISCRRowsetController
    End Class

    Public Class RowsetController
        Inherits ISCRRowsetController
        Private ReadOnly sql As String

        Friend Sub New(ByVal e As XElement)
            sql = If(e.Element("SQL")?.Value.Trim(), "")
        End Sub

        ''' <summary>The report's SQL statement as its definition holds it.</summary>
        Public Function GetSQLStatement(ByVal groupPath As GroupPath, ByRef sqlStatement As String) As String
            ' In this stub groupPath is ignored, and both the ByRef argument and the return value
            ' get the statement stored in the definition. The real controller works out the
            ' statement for the group path it is given.
            sqlStatement = sql
            Return sql
        End Function
    End Class

End Namespace

Namespace CrystalDecisions.ReportAppServer.ClientDoc

    ''' <summary>The main report of a definition.</summary>
    Public Class ISCDReportClientDocument
        Inherits ISCRSubreportClientDocument
        Public ReadOnly Property SummaryInfo As SummaryInfo
        Public ReadOnly Property PrintOutputController As PrintOutputController
        Public ReadOnly Property SubreportController As SubreportController

        ''' <summary>The export formats' options by their CrReportExportFormatEnum numbers.</summary>
        Private Shared ReadOnly ExportFormats As Type() = {GetType(CharacterSeparatedValuesExportFormatOptions), GetType(EditableRTFExportFormatOptions),
            GetType(ExcelExportFormatOptions), GetType(PDFExportFormatOptions), GetType(HTMLExportFormatOptions), GetType(TextExportFormatOptions),
            GetType(DataOnlyExcelExportFormatOptions), GetType(XMLExportFormatOptions)}

        Friend Sub New(ByVal e As XElement)
            MyBase.New(e)
            PrintOutputController = New PrintOutputController(e)
            SubreportController = New SubreportController(e)
        End Sub

        ''' <summary>The options a format was saved with, or Nothing.</summary>
        Public Function SavedExportOptions(ByVal format As CrReportExportFormatEnum) As Object
            Dim type = ExportFormats(format)
            Dim x = Element.Element("SavedExportOptions")?.Element(type.Name.Replace("ExportFormatOptions", ""))
            Return If(x Is Nothing, Nothing, DefinitionPart.Make(type, x))
        End Function

        ''' <summary>Nothing is held open: the definition was read whole.</summary>
        Public Sub Close()
        End Sub
    End Class

End Namespace
