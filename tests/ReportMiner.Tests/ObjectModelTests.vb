Imports System.IO
Imports ObjectModel
Imports Xunit

''' <summary>
''' A report definition read into the object model, as Extract and Diff build it:
''' New RMReport(file, isDemo, isRegistered, showSQL, promptForParameters).
''' </summary>
Public Class ObjectModelTests

    ''' <summary>
    ''' Reads the Orders.rpt sample with registration, SQL display and parameter prompting all off;
    ''' only the demo flag varies.
    ''' </summary>
    Private Shared Function Orders(Optional ByVal isDemo As Boolean = False) As RMReport
        Return New RMReport(DataFile("Orders.rpt"), isDemo, False, False, False)
    End Function

    <Fact>
    Public Sub NameDatabaseFormulasAndParametersComeIn()
        Dim rpt = Orders()
        ' name is the file name, while the title comes from the report's summary information.
        Assert.Equal("Orders.rpt", rpt.name)
        Assert.Equal("Orders by Country", rpt.SummaryInfo.title)
        Assert.Equal("{Orders.Amount} > 0", rpt.RecordSelectionFormula)

        ' Assert.Single both checks that there is exactly one database server and returns it.
        Dim server = Assert.Single(rpt.DBServers)
        Assert.Equal("sales.mdb", server.serverName)
        Assert.Equal("Query Engine DatabaseType = Access, Database Name = sales.mdb", server.connectionString)
        Assert.Equal({"Customer", "Orders"}, server.database.tables.Select(Function(t) t.name))
        ' These are the fields of the second table, Orders, in their stored order, each written as
        ' its formula form and type name.
        Assert.Equal({"{Orders.CustomerID}:Int [32 bit signed]", "{Orders.OrderDate}:Date", "{Orders.Amount}:Currency"},
                     server.database.tables(1).fields.Select(Function(f) f.formulaForm & ":" & f.dataType))
        Dim link = Assert.Single(rpt.TableLinks)
        ' The single link joins Customer to Orders as a left outer join, shown as source fields,
        ' target fields and join type.
        Assert.Equal("Customer.CustomerID -> Orders.CustomerID, Left Outer", link.getFullyQualifiedSourceFields() & " -> " & link.getFullyQualifiedTargetFields() & ", " & link.joinType)

        ' Formula fields keep their report order, so Year is at index 2.
        Assert.Equal({"Tax", "Gross", "Year", "Late"}, rpt.FormulaFields.Select(Function(f) f.name))
        Assert.Equal("Year({Orders.OrderDate})", rpt.FormulaFields(2).text)
        Assert.Equal("Basic Syntax", rpt.FormulaFields(2).syntax)

        Dim country = Assert.Single(rpt.ParameterFields)
        Assert.Equal("Which countries?", country.description)
        ' ValuesString joins the current values with a comma and a space.
        Assert.Equal("France, Spain", country.ValuesString)
        Assert.Equal({"France", "Spain"}, country.currentValues.Select(Function(v) v.ToString()))
        ' Default values are kept apart from current values; only France is a default.
        Assert.Equal({"France"}, country.defaultValues.Select(Function(v) v.ToString()))
        Assert.Equal("A", country.minimumValue.ToString())
        Assert.Equal("Z", country.maximumValue.ToString())
        Assert.Equal("{Customer.Country}", country.ValuesDbField.formulaForm)
    End Sub

    <Fact>
    Public Sub GroupsAndRecordSortsComeIn()
        Dim rpt = Orders()
        ' A group prints as number, condition field, date interval, direction and name formula.
        ' The first group has no interval and the second no name formula, so those parts are left
        ' empty.
        Assert.Equal({"Group #1, {Customer.Country}, , Descending, ""Country: "" + {Customer.Country}",
                      "Group #2, {Orders.OrderDate}, Monthly, Ascending, "}, rpt.Groups.Select(Function(g) g.ToString()))
        Dim filter = rpt.Groups(0).groupFilter
        ' The filter refers back to the group that owns it.
        Assert.Same(rpt.Groups(0), filter.ParentGroup)
        ' Each filter is shown as its name, a dash, then its condition.
        Assert.Equal({"Europe - {Customer.Country} in [""France"", ""Spain""]", "Others - true"}, filter.filters)
        ' A group without filters has Nothing here, not an empty filter.
        Assert.Null(rpt.Groups(1).groupFilter)

        ' The groups' own sorts are not record sorts.
        Dim sort = Assert.Single(rpt.RecordSortFields)
        ' The single record sort is shown as its field and direction.
        Assert.Equal("{Orders.Amount} Descending", sort.formulaForm & " " & sort.Direction)

        ' Fields placed in group sections are named after their group.
        Dim footer = rpt.Areas.Single(Function(a) a.name = "GroupFooterArea2").Sections(0)
        Assert.Equal("Sum Orders.Amount", footer.ReportObjects(0).DisplayName)
        Dim header = rpt.Areas.Single(Function(a) a.name = "GroupHeaderArea1").Sections(0)
        ' The header object takes the group's number in its name.
        Assert.Equal("Group #1 Name", header.ReportObjects(0).DisplayName)
    End Sub

    <Fact>
    Public Sub SectionsAndObjectsComeInWithTheirFormats()
        Dim rpt = Orders()
        ' Group footers close in the reverse order of their headers, and the page footer comes
        ' last.
        Assert.Equal({"Report Header", "Page Header", "Group Header #1", "Group Header #2", "Detail", "Group Footer #2",
                      "Group Footer #1", "Report Footer", "Page Footer"}, rpt.Areas.Select(Function(a) a.Sections(0).name))
        Dim detail = rpt.Areas(4).Sections(0)
        ' Positions and widths are in twips, 1440 to the inch, so 11520 is a section 8 inches
        ' wide.
        Assert.Equal(1500, detail.Top)
        Assert.Equal(11520, detail.WidthTwips)

        Dim title = CType(rpt.Areas(0).Sections(0).ReportObjects(0), RMTextObject)
        ' A text object's DisplayName is its text with the embedded field in braces. Its first
        ' paragraph is split into a text element and a field element.
        Assert.Equal("Orders of {?Country}", title.DisplayName)
        Assert.Equal({"Text", "Field"}, title.paragraphs(0).ParagraphElements.Select(Function(e) e.Kind))
        ' Format values come through as strings.
        Assert.Equal("90", title.objectFormat.TextRotationAngle)
        Assert.Equal("Center", title.objectFormat.HorizontalAlignment)

        Dim amount = CType(detail.ReportObjects(0), RMFieldObject)
        Assert.Equal({"Field", "Amount", "{Orders.Amount}", "Currency"}, {amount.kind, amount.name, amount.Field.formulaForm, amount.FieldValueType})
        Assert.Equal(2, amount.FieldFormat.NumericFormat.NDecimalPlaces)
        ' FontColor prints the font name, size, style and colour.
        Assert.Equal("Name = Arial, Size = 9, Style = Bold, Color = Red", amount.FontColor.ToString())
        Assert.Equal("Single", amount.border.ToString())
        Dim colour = Assert.Single(amount.ConditionalFormulas)
        Assert.Equal("Color: if {Orders.Amount} < 0 then crRed", colour.prop & ": " & colour.formula)
        ' Each object gets a bookmark and a reference back to the section that holds it.
        Assert.NotNull(amount.rptPartBookmark)
        Assert.Same(detail, amount.parentSection)
        Assert.False(amount.FontColor.Font.Equals(Nothing))
        Dim heading = CType(rpt.Areas(1).Sections(0).ReportObjects(0), RMFieldHeadingObject)
        Assert.Equal("Right", heading.textFormat.alignment)

        ' The second and third detail objects are a line and a box, and a line is named by its
        ' direction.
        Assert.Equal({"Line", "Box"}, detail.ReportObjects.Skip(1).Select(Function(o) o.kind))
        Assert.Equal("Horizontal Line", detail.ReportObjects(1).DisplayName)
        Assert.Equal("None", detail.ReportObjects(1).border.ToString())
        Dim footer = rpt.Areas(7).Sections(0).ReportObjects
        Assert.Equal({"Picture", "Blob Field", "Crosstab", "Map", "Olap Grid"}, footer.Select(Function(o) o.kind))
        ' A picture's location is kept as formula text, here a quoted string literal.
        Assert.Equal("""logo.png""", CType(footer(0), RMPictureObject).GraphicLocationFormula.formula)
        ' The chart is the second object in Group Footer #1.
        Dim chart = CType(rpt.Areas(6).Sections(0).ReportObjects(1), RMChartObject)
        Assert.Equal({"Amounts", "{Customer.Country}", "Sum ({Orders.Amount}, {Customer.Country})"},
                     {chart.Title, chart.ConditionFields(0).formulaForm, chart.DataFields(0).formulaForm})
    End Sub

    <Fact>
    Public Sub SubreportComesInWithItsLinks()
        Dim rpt = Orders()
        ' The subreport object is the second object in the report header.
        Dim sub1 = CType(rpt.Areas(0).Sections(0).ReportObjects(1), RMSubrptObject)
        Dim link = Assert.Single(sub1.SubReportLinks)
        ' A link holds the main report field, the subreport field and the parameter joining them,
        ' which is named Pm- followed by the main field.
        Assert.Equal({"{Customer.CustomerID}", "{Returns.CustomerID}", "Pm-Customer.CustomerID"},
                     {link.MainReportFieldName, link.SubreportFieldName, link.LinkedParameterName})

        Dim returns = Assert.Single(rpt.SubReports)
        ' The subreport listed on the report is the same instance the subreport object refers to.
        Assert.Same(sub1.SubReport, returns)
        Assert.Equal("Returns", returns.SummaryInfo.title)
        Assert.Equal("Returns", Assert.Single(returns.DBServers(0).database.tables).name)
        ' The link parameter is also one of the subreport's own parameters.
        Assert.Equal("Pm-Customer.CustomerID", Assert.Single(returns.ParameterFields).name)
        Dim reason = returns.Areas.Single(Function(a) a.name = "DetailArea1").Sections(0).ReportObjects(0)
        Assert.Equal("{Returns.Reason}", CType(reason, RMFieldObject).Field.formulaForm)
        ' A subreport shows no page footer.
        Assert.DoesNotContain(returns.Areas, Function(a) a.name = "PageFooterArea1")
    End Sub

    <Fact>
    Public Sub EachServerListsItsOwnTablesAndTheSavedExportOptionsComeIn()
        ' SalesStock.rpt draws on two databases.
        Dim rpt = New RMReport(DataFile("SalesStock.rpt"), False, False, False, False)
        ' Each server lists only the tables that come from it.
        Assert.Equal({"sales.mdb: Orders", "stock.mdb: Products"},
                     rpt.DBServers.Select(Function(s) s.serverName & ": " & String.Join(", ", s.database.tables.Select(Function(t) t.name))))
        ' A report without XML formats still has its other saved options.
        Assert.Empty(rpt.ExportFormats.XmlExportFormats)
        Assert.Equal(",", rpt.ExportFormats.CharExportFormat.separator)
        Assert.Equal(1.3, rpt.ExportFormats.DataOnlyExcelExportFormat.ConstantColWidth)
        ' A grand total (a summary on no group) in a text.
        Dim total = CType(rpt.Areas.Single(Function(a) a.name = "ReportFooterArea1").Sections(0).ReportObjects(0), RMTextObject)
        ' The second element of the total's first paragraph is a summary field.
        Dim sum = CType(total.paragraphs(0).ParagraphElements(1).Field, RMSummaryField)
        Assert.Equal("Sum {Orders.Amount}", sum.operation & " " & sum.summarized.formulaForm)
        ' Only the XML format the default selection names is marked.
        Assert.Equal({"Orders XML", "Orders XML for Excel - (Default)"}, Orders().ExportFormats.XmlExportFormats.Select(Function(f) f.name))
    End Sub

    <Fact>
    Public Sub StatisticsHelperKeepsEveryByteAndFormatsTheEditTime()
        ' GetFileContents returns one character per byte with no text decoding, so the 8 bytes
        ' give an 8-character string and a byte above 127 stays a single character.
        Dim helper As New ExtractHelper
        Dim designerFile = Path.GetTempFileName()
        File.WriteAllBytes(designerFile, {&H31, &H2B, &H41, &H47, &H45, &H2D, &H32, &HE4})
        Try
            Assert.Equal("1+AGE-2" & ChrW(&HE4), helper.GetFileContents(designerFile))
        Finally
            File.Delete(designerFile)
        End Try
        ' 100 units of 7.158 minutes.
        Assert.Equal("11:55:49", helper.ConvertTime(New String(Chr(0), 4) & Chr(100) & New String(Chr(0), 3), "T"))
        ' An empty or short field holds no time or date.
        Assert.Equal("", helper.ConvertTime("", "T"))
        Assert.Equal("", helper.ConvertTime(Chr(0) & Chr(1), "T"))
        ' ConvertDate, unlike ConvertTime, returns a fixed date rather than empty for a short
        ' field.
        Assert.Equal(#1/1/1970#, helper.ConvertDate(Chr(0) & Chr(1), "D"))
    End Sub

    <Fact>
    Public Sub FileThatCannotBeReadGivesTheEmptyReport()
        Dim designerFile = Path.GetTempFileName()
        ' These bytes are not a readable report, and the file is deleted in Finally whatever the
        ' asserts do.
        File.WriteAllBytes(designerFile, {&HD0, &HCF, &H11, &HE0, &HA1, &HB1, &H1A, &HE1})
        Try
            ' An unreadable file and an empty path both give a report with no name or summary and
            ' empty collections, with no exception.
            For Each rpt In {New RMReport(designerFile, False, False, False, False), New RMReport("", False, False, False, False)}
                Assert.Null(rpt.name)
                Assert.Null(rpt.SummaryInfo)
                Assert.Empty(rpt.DBServers)
                Assert.Empty(rpt.FormulaFields)
                Assert.Empty(rpt.Areas)
            Next
        Finally
            File.Delete(designerFile)
        End Try
    End Sub

    <Fact>
    Public Sub EvaluationKeepsOnlyThreeFormulas()
        ' In demo mode only the first three formula fields are kept, so Late, the fourth, is
        ' dropped.
        Assert.Equal({"Tax", "Gross", "Year"}, Orders(isDemo:=True).FormulaFields.Select(Function(f) f.name))
    End Sub

End Class
