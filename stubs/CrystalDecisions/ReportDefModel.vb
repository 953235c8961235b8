' Stand-in of the report engine (see ReportDocument.vb): the report definition of a loaded report
' definition - areas, sections, report objects and their formats, options and export settings.

Imports System.Xml.Linq
Imports CrystalDecisions.ReportAppServer.DataDefModel
Imports CrystalDecisions.ReportAppServer.Controllers
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.ReportAppServer.ReportDefModel

    ''' <summary>
    ''' Only these numbers are named in this stub. The real enum also names the report header, page
    ''' header, detail and report footer kinds. ISCRArea and ISCRSection still store those kinds as
    ''' their bare AreaKinds positions: 1, 2, 4 and 8.
    ''' </summary>
    Public Enum CrAreaSectionKindEnum
        crAreaSectionKindGroupHeader = 3
        crAreaSectionKindGroupFooter = 5
        crAreaSectionKindPageFooter = 7
        crGroupHdrAreaSection = 3
        crGroupFtrAreaSection = 5
    End Enum

    Public Enum CrReportObjectKindEnum
        crReportObjectKindInvalid = 0
        crReportObjectKindFieldObject = 1
        crReportObjectKindTextObject = 2
        crReportObjectKindLineObject = 3
        crReportObjectKindBoxObject = 4
        crReportObjectKindSubreportObject = 5
        crReportObjectKindPictureObject = 6
        crReportObjectKindChartObject = 7
        crReportObjectKindCrossTabObject = 8
        crReportObjectKindBlobFieldObject = 9
        crReportObjectKindMapObject = 10
        crReportObjectKindOlapGridObject = 11
        crReportObjectKindFieldHeadingObject = 12
    End Enum

    Public Enum CrParagraphElementKindEnum
        crParagraphElementKindNull = 0
        crParagraphElementKindText = 1
        crParagraphElementKindField = 2
        crParagraphElementKindPageNumber = 3
    End Enum

    Public Enum CrReportExportFormatEnum
        crReportExportFormatCharacterSeparatedValues = 0
        crReportExportFormatEditableRTF = 1
        crReportExportFormatMSExcel = 2
        crReportExportFormatPDF = 3
        crReportExportFormatText = 5
        crReportExportFormatXML = 7
    End Enum

    Public Class ISCRConditionFormula
        Inherits DefinitionPart
        Public ReadOnly Property Text As String
    End Class

    Public Class ConditionFormula
        Inherits ISCRConditionFormula
    End Class

    ''' <summary>A format's condition formulas by number; a number not given has an empty formula.</summary>
    Public Class ISCRConditionFormulas
        Inherits DefinitionPart

        Public Function Formula(ByVal conditionFormulaType As Integer) As ISCRConditionFormula
            Dim x = Element.Elements("Formula").FirstOrDefault(Function(f) f.@Type = CStr(conditionFormulaType))
            Return Make(GetType(ConditionFormula), If(x, New XElement("Formula")))
        End Function
    End Class

    Public Class ISCRFont
        Inherits DefinitionPart
        Public ReadOnly Property Bold As Boolean
        Public ReadOnly Property Charset As Integer
        Public ReadOnly Property ClassName As String
        Public ReadOnly Property Italic As Boolean
        Public ReadOnly Property Name As String
        Public ReadOnly Property Size As Double
        Public ReadOnly Property Strikethrough As Boolean
        Public ReadOnly Property Underline As Boolean
        Public ReadOnly Property Weight As Integer
    End Class

    Public Class ISCRFontColor
        Inherits DefinitionPart
        Public ReadOnly Property ClassName As String
        Public ReadOnly Property Color As UInteger
        Public ReadOnly Property ConditionFormulas As ISCRConditionFormulas
        Public ReadOnly Property Font As ISCRFont
    End Class

    Public Class ISCRBorder
        Inherits DefinitionPart
        Public ReadOnly Property BackgroundColor As UInteger
        Public ReadOnly Property BorderColor As UInteger
        Public ReadOnly Property BottomLineStyle As Integer
        Public ReadOnly Property ClassName As String
        Public ReadOnly Property EnableTightHorizontal As Boolean
        Public ReadOnly Property HasDropShadow As Boolean
        Public ReadOnly Property LeftLineStyle As Integer
        Public ReadOnly Property RightLineStyle As Integer
        Public ReadOnly Property TopLineStyle As Integer
        Public ReadOnly Property ConditionFormulas As ISCRConditionFormulas
    End Class

    Public Class ISCRObjectFormat
        Inherits DefinitionPart
        Public ReadOnly Property ClassName As String
        Public ReadOnly Property ConditionFormulas As ISCRConditionFormulas
        Public ReadOnly Property CssClass As String
        Public ReadOnly Property EnableCanGrow As Boolean
        Public ReadOnly Property EnableCloseAtPageBreak As Boolean
        Public ReadOnly Property EnableKeepTogether As Boolean
        Public ReadOnly Property EnableSuppress As Boolean
        Public ReadOnly Property HorizontalAlignment As Integer
        Public ReadOnly Property HyperlinkText As String
        Public ReadOnly Property HyperlinkType As Integer
        Public ReadOnly Property TextRotationAngle As Integer
        Public ReadOnly Property ToolTipText As String
    End Class

    Public Class ISCRBooleanFieldFormat
        Inherits DefinitionPart
        Public ReadOnly Property ConditionFormulas As ISCRConditionFormulas
        Public ReadOnly Property OutputFormat As Integer
    End Class

    Public Class ISCRCommonFieldFormat
        Inherits DefinitionPart
        Public ReadOnly Property ConditionFormulas As ISCRConditionFormulas
        Public ReadOnly Property EnableSuppressIfDuplicated As Boolean
        Public ReadOnly Property EnableSystemDefault As Boolean
    End Class

    Public Class ISCRDateFieldFormat
        Inherits DefinitionPart
        Public ReadOnly Property CalendarType As Integer
        Public ReadOnly Property ClassName As String
        Public ReadOnly Property ConditionFormulas As ISCRConditionFormulas
        Public ReadOnly Property DateFirstSeparator As String
        Public ReadOnly Property DateOrder As Integer
        Public ReadOnly Property DatePrefixSeparator As String
        Public ReadOnly Property DateSecondSeparator As String
        Public ReadOnly Property DateSuffixSeparator As String
        Public ReadOnly Property DayFormat As Integer
        Public ReadOnly Property DayOfWeekPosition As Integer
        Public ReadOnly Property DayOfWeekSeparator As String
        Public ReadOnly Property DayOfWeekType As Integer
        Public ReadOnly Property EraType As Integer
        Public ReadOnly Property MonthFormat As Integer
        Public ReadOnly Property SystemDefaultType As Integer
        Public ReadOnly Property YearFormat As Integer
    End Class

    Public Class ISCRDateTimeFieldFormat
        Inherits DefinitionPart
        Public ReadOnly Property ConditionFormulas As ISCRConditionFormulas
        Public ReadOnly Property DateTimeOrder As Integer
        Public ReadOnly Property DateTimeSeparator As String
    End Class

    Public Class ISCRNumericFieldFormat
        Inherits DefinitionPart
        Public ReadOnly Property ConditionFormulas As ISCRConditionFormulas
        Public ReadOnly Property CurrencyPosition As Integer
        Public ReadOnly Property CurrencySymbol As String
        Public ReadOnly Property CurrencySymbolFormat As Integer
        Public ReadOnly Property DecimalSymbol As String
        Public ReadOnly Property DisplayReverseSign As Boolean
        Public ReadOnly Property EnableSuppressIfZero As Boolean
        Public ReadOnly Property EnableUseLeadZero As Boolean
        Public ReadOnly Property NDecimalPlaces As Integer
        Public ReadOnly Property NegativeFormat As Integer
        Public ReadOnly Property OneCurrencySymbolPerPage As Boolean
        Public ReadOnly Property RoundingFormat As Integer
        Public ReadOnly Property ThousandsSeparator As Boolean
        Public ReadOnly Property ThousandSymbol As String
        Public ReadOnly Property ZeroValueString As String
    End Class

    Public Class ISCRIndentAndSpacingFormat
        Inherits DefinitionPart
        Public ReadOnly Property ClassName As String
        Public ReadOnly Property FirstLineIndent As Integer
        Public ReadOnly Property LeftIndent As Integer
        Public ReadOnly Property LineSpacing As Double
        Public ReadOnly Property LineSpacingType As Integer
        Public ReadOnly Property RightIndent As Integer
    End Class

    Public Class ISCRStringFieldFormat
        Inherits DefinitionPart
        Public ReadOnly Property CharacterSpacing As Integer
        Public ReadOnly Property EnableWordWrap As Boolean
        Public ReadOnly Property IndentAndSpacingFormat As ISCRIndentAndSpacingFormat
        Public ReadOnly Property TextFormat As Integer
        Public ReadOnly Property MaxNumberOfLines As Integer
        Public ReadOnly Property ReadingOrder As Integer
    End Class

    Public Class ISCRTimeFieldFormat
        Inherits DefinitionPart
        Public ReadOnly Property AMPMFormat As Integer
        Public ReadOnly Property AMString As String
        Public ReadOnly Property ConditionFormulas As ISCRConditionFormulas
        Public ReadOnly Property HourFormat As Integer
        Public ReadOnly Property HourMinuteSeparator As String
        Public ReadOnly Property MinuteFormat As Integer
        Public ReadOnly Property MinuteSecondSeparator As String
        Public ReadOnly Property PMString As String
        Public ReadOnly Property SecondFormat As Integer
        Public ReadOnly Property TimeBase As Integer
    End Class

    Public Class ISCRFieldFormat
        Inherits DefinitionPart
        Public ReadOnly Property BooleanFormat As ISCRBooleanFieldFormat
        Public ReadOnly Property CommonFormat As ISCRCommonFieldFormat
        Public ReadOnly Property DateFormat As ISCRDateFieldFormat
        Public ReadOnly Property DateTimeFormat As ISCRDateTimeFieldFormat
        Public ReadOnly Property NumericFormat As ISCRNumericFieldFormat
        Public ReadOnly Property StringFormat As ISCRStringFieldFormat
        Public ReadOnly Property TimeFormat As ISCRTimeFieldFormat
    End Class

    Public Class ISCRPictureFormat
        Inherits DefinitionPart
        Public ReadOnly Property BottomCropping As Integer
        Public ReadOnly Property ClassName As String
        Public ReadOnly Property LeftCropping As Integer
        Public ReadOnly Property RightCropping As Integer
        Public ReadOnly Property TopCropping As Integer
    End Class

    Public Class ISCRTabStop
        Inherits DefinitionPart
        Public ReadOnly Property Alignment As Integer
        Public ReadOnly Property ClassName As String
        Public ReadOnly Property XOffset As Integer
    End Class

    Public Class TabStops
        Inherits DefinitionList(Of ISCRTabStop)
    End Class

    ''' <summary>A piece of a paragraph, of the kind its element is named after (Text, Field, PageNumber).</summary>
    Public Class ISCRParagraphElement
        Inherits DefinitionPart
        Public ReadOnly Property ClassName As String
        Public ReadOnly Property FontColor As ISCRFontColor

        Public ReadOnly Property Kind As CrParagraphElementKindEnum
            Get
                Return [Enum].Parse(GetType(CrParagraphElementKindEnum), "crParagraphElementKind" & Element.Name.LocalName)
            End Get
        End Property
    End Class

    Public Class ISCRParagraphFieldElement
        Inherits ISCRParagraphElement
        Public ReadOnly Property DataSource As String
    End Class

    Public Class ISCRParagraphTextElement
        Inherits ISCRParagraphElement
        Public ReadOnly Property Text As String
    End Class

    Public Class ParagraphElements
        Inherits DefinitionList(Of ISCRParagraphElement)
    End Class

    Public Class ISCRParagraph
        Inherits DefinitionPart
        Public ReadOnly Property Alignment As Integer
        Public ReadOnly Property ClassName As String
        Public ReadOnly Property FontColor As ISCRFontColor
        Public ReadOnly Property IndentAndSpacingFormat As ISCRIndentAndSpacingFormat
        Public ReadOnly Property ReadingOrder As Integer
        Public ReadOnly Property ParagraphElements As New ParagraphElements
        Public ReadOnly Property TabStops As New TabStops

        Friend Sub New(ByVal e As XElement)
            Read(e)
            For Each x In e.Elements()
                Select Case x.Name.LocalName
                    Case "Text"
                        ParagraphElements.Items.Add(Make(GetType(ISCRParagraphTextElement), x))
                    Case "Field"
                        ParagraphElements.Items.Add(Make(GetType(ISCRParagraphFieldElement), x))
                    Case "PageNumber"
                        ParagraphElements.Items.Add(Make(GetType(ISCRParagraphElement), x))
                    Case "TabStop"
                        TabStops.Items.Add(Make(GetType(ISCRTabStop), x))
                End Select
            Next
        End Sub
    End Class

    Public Class Paragraphs
        Inherits DefinitionList(Of ISCRParagraph)
    End Class

    Public Class ReportPartID
        Inherits DefinitionPart
        Public ReadOnly Property DataContext As String
        Public ReadOnly Property Name As String
    End Class

    Public Class ISCRReportPartBookmark
        Inherits DefinitionPart
        Public ReadOnly Property ClassName As String
        Public ReadOnly Property ReportPartID As ReportPartID
        Public ReadOnly Property ReportURI As String
    End Class

    ''' <summary>A report object, of the kind its element is named after (FieldObject, TextObject, ...).</summary>
    Public Class ISCRReportObject
        Inherits DefinitionPart
        ''' <summary>
        ''' In this stub every property of the report model is read-only and takes its value from
        ''' the definition. In the real model these properties can also be set.
        ''' </summary>
        Public ReadOnly Property Border As ISCRBorder
        Public ReadOnly Property ClassName As String
        Public ReadOnly Property Format As ISCRObjectFormat
        Public ReadOnly Property Height As Integer
        Public ReadOnly Property Left As Integer
        Public ReadOnly Property LinkedURI As String
        Public ReadOnly Property Name As String
        Public ReadOnly Property Top As Integer
        Public ReadOnly Property Width As Integer

        Public ReadOnly Property Kind As CrReportObjectKindEnum
            Get
                Return [Enum].Parse(GetType(CrReportObjectKindEnum), "crReportObjectKind" & Element.Name.LocalName)
            End Get
        End Property

        ''' <summary>Nothing unless the object has a ReportPartBookmark.</summary>
        Public ReadOnly Property ReportPartBookmark As ISCRReportPartBookmark
            Get
                Dim x = Element.Element("ReportPartBookmark")
                Return If(x Is Nothing, Nothing, Make(GetType(ISCRReportPartBookmark), x))
            End Get
        End Property
    End Class

    Public Class ReportObjects
        Inherits DefinitionList(Of ISCRReportObject)
    End Class

    Public Class ISCRFieldObject
        Inherits ISCRReportObject
        Public ReadOnly Property DataSourceName As String
        Public ReadOnly Property FieldFormat As ISCRFieldFormat
        Public ReadOnly Property FontColor As ISCRFontColor

        ''' <summary>As the definition gives it, else the type of the field shown, else unknown.</summary>
        Public ReadOnly Property FieldValueType As CrFieldValueTypeEnum
            Get
                Dim field = Document.Find(DataSourceName)
                If Element.@FieldValueType Is Nothing AndAlso field IsNot Nothing Then Return field.Type
                Return Parse(GetType(CrFieldValueTypeEnum), If(Element.@FieldValueType, "Unknown"))
            End Get
        End Property
    End Class

    ''' <summary>A text: its paragraphs, or one paragraph of the element's own text.</summary>
    Public Class ISCRTextObject
        Inherits ISCRReportObject
        Public ReadOnly Property FontColor As ISCRFontColor
        Public ReadOnly Property MaxNumberOfLines As Integer
        Public ReadOnly Property ReadingOrder As Integer
        Public ReadOnly Property Paragraphs As New Paragraphs

        Friend Sub New(ByVal e As XElement)
            Read(e)
            If e.Element("Paragraph") Is Nothing Then e.Add(New XElement("Paragraph", New XElement("Text", New XAttribute("Text", If(Given(e, "Text", ""), "")))))
            Paragraphs.AddAll(From p In e.Elements("Paragraph") Select New ISCRParagraph(p))
        End Sub
    End Class

    Public Class ISCRFieldHeadingObject
        Inherits ISCRTextObject
        Public ReadOnly Property FieldObjectName As String

        Friend Sub New(ByVal e As XElement)
            MyBase.New(e)
        End Sub
    End Class

    Public Class ISCRSubreportObject
        Inherits ISCRReportObject
        Public ReadOnly Property SubreportName As String
    End Class

    Public Class ISCRBlobFieldObject
        Inherits ISCRReportObject
        Public ReadOnly Property DataSourceName As String
        Public ReadOnly Property OriginalHeight As Integer
        Public ReadOnly Property OriginalWidth As Integer
        Public ReadOnly Property PictureFormat As ISCRPictureFormat
        Public ReadOnly Property XScaling As Double
        Public ReadOnly Property YScaling As Double
    End Class

    Public Class ISCRPictureObject
        Inherits ISCRReportObject
        Public ReadOnly Property GraphicLocationFormula As ConditionFormula
        Public ReadOnly Property OriginalHeight As Integer
        Public ReadOnly Property OriginalWidth As Integer
        Public ReadOnly Property PictureFormat As ISCRPictureFormat
        Public ReadOnly Property XScaling As Double
        Public ReadOnly Property YScaling As Double
    End Class

    Public Class ISCRBoxObject
        Inherits ISCRReportObject
        Public ReadOnly Property Bottom As Integer
        Public ReadOnly Property CornerEllipseHeight As Integer
        Public ReadOnly Property CornerEllipseWidth As Integer
        Public ReadOnly Property EnableExtendToBottomOfSection As Boolean
        Public ReadOnly Property EndSectionName As String
        Public ReadOnly Property FillColor As UInteger
        Public ReadOnly Property LineColor As UInteger
        Public ReadOnly Property LineStyle As Integer
        Public ReadOnly Property LineThickness As Integer
        Public ReadOnly Property Right As Integer
    End Class

    Public Class ISCRLineObject
        Inherits ISCRReportObject
        Public ReadOnly Property Bottom As Integer
        Public ReadOnly Property EnableExtendToBottomOfSection As Boolean
        Public ReadOnly Property EndSectionName As String
        Public ReadOnly Property LineColor As UInteger
        Public ReadOnly Property LineStyle As Integer
        Public ReadOnly Property LineThickness As Integer
        Public ReadOnly Property Right As Integer
    End Class

    ''' <summary>A chart's type and the fields (by formula form) it is drawn on and from.</summary>
    Public Class ChartDefinition
        Inherits DefinitionPart
        Public ReadOnly Property ChartType As Integer

        Public ReadOnly Property ConditionFields As Fields
            Get
                Return New Fields().AddAll(From f In Split(Element.@ConditionFields) Select Document.Ref(f))
            End Get
        End Property

        Public ReadOnly Property DataFields As Fields
            Get
                Return New Fields().AddAll(From f In Split(Element.@DataFields) Select Document.Ref(f))
            End Get
        End Property
    End Class

    Public Class ChartTextOptions
        Inherits DefinitionPart
        Public ReadOnly Property Footnote As String
        Public ReadOnly Property FootnoteFont As ISCRFontColor
        Public ReadOnly Property Subtitle As String
        Public ReadOnly Property SubtitleFont As ISCRFontColor
        Public ReadOnly Property Title As String
        Public ReadOnly Property TitleFont As ISCRFontColor
    End Class

    Public Class ChartStyle
        Inherits DefinitionPart
        Public ReadOnly Property TextOptions As ChartTextOptions
        Public ReadOnly Property Type As Integer
    End Class

    Public Class ISCRChartObject
        Inherits ISCRReportObject
        Public ReadOnly Property ChartDefinition As ChartDefinition
        Public ReadOnly Property ChartGroupIndex As Integer
        Public ReadOnly Property ChartReportArea As CrAreaSectionKindEnum
        Public ReadOnly Property ChartStyle As ChartStyle
    End Class

    ''' <summary>
    ''' In this stub this adds nothing to ISCRReportObject. The real cross-tab object also carries
    ''' its cross-tab definition.
    ''' </summary>
    Public Class ISCRCrossTabObject
        Inherits ISCRReportObject
    End Class

    Public Class ISCRMapObject
        Inherits ISCRReportObject
    End Class

    Public Class ISCROlapGridObject
        Inherits ISCRReportObject
    End Class

    Public Class ISCRFlashObject
        Inherits ISCRReportObject
    End Class

    Public Class ISCRSectionFormat
        Inherits DefinitionPart
        Public ReadOnly Property BackgroundColor As UInteger
        Public ReadOnly Property ClassName As String
        Public ReadOnly Property ConditionFormulas As ISCRConditionFormulas
        Public ReadOnly Property CssClass As String
        Public ReadOnly Property EnableKeepTogether As Boolean
        Public ReadOnly Property EnableNewPageAfter As Boolean
        Public ReadOnly Property EnableNewPageBefore As Boolean
        Public ReadOnly Property EnablePrintAtBottomOfPage As Boolean
        Public ReadOnly Property EnableResetPageNumberAfter As Boolean
        Public ReadOnly Property EnableSuppress As Boolean
        Public ReadOnly Property EnableSuppressIfBlank As Boolean
        Public ReadOnly Property EnableUnderlaySection As Boolean
        Public ReadOnly Property PageOrientation As Integer
    End Class

    ''' <summary>A section of an area, with the area's kind and its report objects in order.</summary>
    Public Class ISCRSection
        Inherits DefinitionPart
        Public ReadOnly Property Kind As CrAreaSectionKindEnum
        Public ReadOnly Property Format As ISCRSectionFormat
        Public ReadOnly Property Height As Integer
        Public ReadOnly Property Width As Integer
        Public ReadOnly Property ReportObjects As New ReportObjects

        Friend Sub New(ByVal e As XElement, ByVal kind As CrAreaSectionKindEnum)
            Read(e)
            Me.Kind = kind
            ReportObjects.AddAll(From o In e.Elements() Where o.Name.LocalName.EndsWith("Object")
                                 Select CType(Make(GetType(ISCRReportObject).Assembly.GetType(GetType(ISCRReportObject).Namespace & ".ISCR" & o.Name.LocalName, True), o), ISCRReportObject))
        End Sub
    End Class

    Public Class Sections
        Inherits DefinitionList(Of ISCRSection)
    End Class

    Public Class ISCRAreaFormat
        Inherits DefinitionPart
        Public ReadOnly Property ConditionFormulas As ISCRConditionFormulas
        Public ReadOnly Property EnableClampPageFooter As Boolean
        Public ReadOnly Property EnableHideForDrillDown As Boolean
        Public ReadOnly Property EnableKeepTogether As Boolean
        Public ReadOnly Property EnableNewPageAfter As Boolean
        Public ReadOnly Property EnableNewPageBefore As Boolean
        Public ReadOnly Property EnablePrintAtBottomOfPage As Boolean
        Public ReadOnly Property EnableResetPageNumberAfter As Boolean
        Public ReadOnly Property EnableSuppress As Boolean
        Public ReadOnly Property VisibleRecordNumberPerPage As String
    End Class

    Public Class ISCRGroupAreaFormat
        Inherits ISCRAreaFormat
        Public ReadOnly Property EnableKeepGroupTogether As Boolean
        Public ReadOnly Property EnableRepeatGroupHeader As Boolean
        Public ReadOnly Property VisibleGroupNumberPerPage As String
    End Class

    ''' <summary>An area, of the kind its element is named after; group areas have a group area format.</summary>
    Public Class ISCRArea
        Inherits DefinitionPart
        Public ReadOnly Property Name As String
        Public ReadOnly Property Kind As CrAreaSectionKindEnum
        Public ReadOnly Property Format As ISCRAreaFormat
        Public ReadOnly Property Sections As New Sections

        Friend Sub New(ByVal e As XElement)
            Read(e)
            Kind = Array.IndexOf(ISCRSubreportClientDocument.AreaKinds, e.Name.LocalName)
            If Kind = CrAreaSectionKindEnum.crAreaSectionKindGroupHeader OrElse Kind = CrAreaSectionKindEnum.crAreaSectionKindGroupFooter Then
                Format = Make(GetType(ISCRGroupAreaFormat), e.Element("Format"))
            End If
            Sections.AddAll(From s In e.Elements("Section") Select New ISCRSection(s, Kind))
        End Sub
    End Class

    Public Class ISCRAreas
        Inherits DefinitionList(Of ISCRArea)
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property Areas As New ISCRAreas

        Friend Sub New(ByVal e As XElement)
            Areas.AddAll(From a In e.Elements() Where Array.IndexOf(ISCRSubreportClientDocument.AreaKinds, a.Name.LocalName) > 0 Select New ISCRArea(a))
        End Sub
    End Class

    Public Class ISCRSubreportLink
        Inherits DefinitionPart
        Public ReadOnly Property LinkedParameterName As String
        Public ReadOnly Property MainReportFieldName As String
        Public ReadOnly Property SubreportFieldName As String
    End Class

    Public Class SubreportLinks
        Inherits DefinitionList(Of ISCRSubreportLink)
    End Class

    Public Class ISCRReportOptions
        Inherits DefinitionPart
        Public ReadOnly Property CanSelectDistinctRecords As Boolean
        Public ReadOnly Property EnableAsyncQuery As Boolean
        Public ReadOnly Property EnablePushDownGroupBy As Boolean
        Public ReadOnly Property EnableSaveDataWithReport As Boolean
        Public ReadOnly Property EnableSelectDistinctRecords As Boolean
        Public ReadOnly Property ErrorOnMaxNumOfRecords As Boolean
        Public ReadOnly Property InitialDataContext As String
        Public ReadOnly Property InitialReportPartName As String
        Public ReadOnly Property MaxNumOfRecords As Integer
    End Class

    Public Class ReportOptions
        Inherits ISCRReportOptions
    End Class

    Public Class PageMargins
        Inherits DefinitionPart
        Public ReadOnly Property Bottom As Integer
        Public ReadOnly Property Left As Integer
        Public ReadOnly Property Right As Integer
        Public ReadOnly Property Top As Integer
        Public ReadOnly Property PageMarginConditionFormulas As ISCRConditionFormulas
    End Class

    Public Class PrintOptions
        Inherits DefinitionPart
        Public ReadOnly Property DissociatePageSizeAndPrinterPaperSize As Boolean
        Public ReadOnly Property DriverName As String
        Public ReadOnly Property PageContentHeight As Integer
        Public ReadOnly Property PageContentWidth As Integer
        Public ReadOnly Property PageMargins As PageMargins
        Public ReadOnly Property PaperOrientation As Integer
        Public ReadOnly Property PaperSize As Integer
        Public ReadOnly Property PaperSource As Integer
        Public ReadOnly Property PortName As String
        Public ReadOnly Property PrinterDuplex As Integer
        Public ReadOnly Property PrinterName As String
    End Class

    Public Class XMLExportFormat
        Inherits DefinitionPart
        Public ReadOnly Property Description As String
        Public ReadOnly Property ExportBlobField As Boolean
        Public ReadOnly Property FileExtension As String
        Public ReadOnly Property Name As String
    End Class

    Public Class XMLExportFormats
        Inherits DefinitionList(Of XMLExportFormat)
    End Class

    Public Class XMLExportFormatOptions
        Inherits DefinitionPart
        Public ReadOnly Property ExportSelection As Integer
    End Class

    Public Class CharacterSeparatedValuesExportFormatOptions
        Inherits DefinitionPart
        Public ReadOnly Property Delimiter As String
        Public ReadOnly Property ExportMode As Integer
        Public ReadOnly Property GroupSectionsOption As Integer
        Public ReadOnly Property ReportSectionsOption As Integer
        Public ReadOnly Property Separator As String
    End Class

    Public Class EditableRTFExportFormatOptions
        Inherits DefinitionPart
        Public ReadOnly Property EndPageNumber As Integer
        Public ReadOnly Property InsertPageBreaks As Boolean
        Public ReadOnly Property StartPageNumber As Integer
    End Class

    Public Class HTMLExportFormatOptions
        Inherits DefinitionPart
        Public ReadOnly Property BaseFile As String
        Public ReadOnly Property EndPageNumber As Integer
        Public ReadOnly Property PageNavigator As Boolean
        Public ReadOnly Property SeparatePages As Boolean
        Public ReadOnly Property StartPageNumber As Integer
    End Class

    Public Class ExcelExportFormatOptions
        Inherits DefinitionPart
        Public ReadOnly Property BaseAreaGroupNumber As Integer
        Public ReadOnly Property BaseAreaType As CrAreaSectionKindEnum
        Public ReadOnly Property ConstantColWidth As Integer
        Public ReadOnly Property ConvertDatesToStrings As Boolean
        Public ReadOnly Property EndPageNumber As Integer
        Public ReadOnly Property ExcelTabHasColumnHeadings As Boolean
        Public ReadOnly Property ExportPageAreaPairType As Integer
        Public ReadOnly Property ExportPageBreaks As Boolean
        Public ReadOnly Property MaintainRelativeObjectPosition As Boolean
        Public ReadOnly Property ShowGridlines As Boolean
        Public ReadOnly Property StartPageNumber As Integer
        Public ReadOnly Property UseConstantColWidth As Boolean
    End Class

    Public Class DataOnlyExcelExportFormatOptions
        Inherits DefinitionPart
        Public ReadOnly Property BaseAreaGroupNumber As Integer
        Public ReadOnly Property BaseAreaType As CrAreaSectionKindEnum
        Public ReadOnly Property ConstantColWidth As Integer
        Public ReadOnly Property ExportImages As Boolean
        Public ReadOnly Property ExportObjectFormatting As Boolean
        Public ReadOnly Property ExportPageHeaderAndFooter As Boolean
        Public ReadOnly Property MaintainColumnAlignment As Boolean
        Public ReadOnly Property MaintainRelativeObjectPosition As Boolean
        Public ReadOnly Property ShowGroupOutlines As Boolean
        Public ReadOnly Property SimplifyPageHeaders As Boolean
        Public ReadOnly Property UseConstantColWidth As Boolean
        Public ReadOnly Property UseWorksheetFunctionsForSummaries As Boolean
    End Class

    Public Class PDFExportFormatOptions
        Inherits DefinitionPart
        Public ReadOnly Property CreateBookmarksFromGroupTree As Boolean
        Public ReadOnly Property EndPageNumber As Integer
        Public ReadOnly Property StartPageNumber As Integer
    End Class

    Public Class TextExportFormatOptions
        Inherits DefinitionPart
        Public ReadOnly Property CharactersPerInch As Integer
        Public ReadOnly Property LinesPerPage As Integer
    End Class

End Namespace
