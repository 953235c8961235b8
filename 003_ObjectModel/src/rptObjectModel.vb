' Wraps report metadata from the Crystal Reports client document and engine in read-only objects:
' export formats with their saved options, and report fields of several kinds. RMExportFormats
' reads the saved options for each export format from an ISCDReportClientDocument, once, in its
' constructor. It keeps an ordered list of every format it found and one typed reference per
' format. Field objects come from RMFieldFactory, which checks a FieldCache keyed by formula form
' before building anything, so a cached formula form keeps mapping to the same RMField. Parameter
' and running-total fields also need a parent RMReport to resolve the fields they point to. Every
' wrapper reads its source in its constructor and turns enum values into strings through
' LookupHelper.
Option Strict On
Option Explicit On 

Imports CrystalDecisions.ReportAppServer.ReportDefModel
Imports CrystalDecisions.ReportAppServer.DataDefModel
Imports CrystalDecisions.ReportAppServer.Controllers
Imports CrystalDecisions.ReportAppServer.ClientDoc
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

''' <summary>
''' Collects the export formats a report has saved options for. ExportFormats holds every wrapper in
''' the order it was built: XML formats first, then character-separated, editable RTF, HTML, Excel,
''' PDF, data-only Excel, text, and finally the XML options. Each typed property points at the same
''' object as the list and stays Nothing when the saved options for its format came back Nothing.
''' </summary>
Public Class RMExportFormats

#Region "Private Data"
    ''' <summary>
    ''' The combined list. Each wrapper in it is also held by one typed field or by
    ''' _xmlExportFormats, so both views share the same instances.
    ''' </summary>
    Private _exportFormats As New List(Of RMExportFormat)
    ''' <summary>
    ''' Holds only the entries built from the XML format list; the XML options object is kept
    ''' separately in _xmlExportOptions.
    ''' </summary>
    Private _xmlExportFormats As New List(Of RMXMLExportFormat)
    Private _xmlExportOptions As RMXMLExportOptions
    Private _charExportFormat As RMCharSepFormat
    Private _rtfExportFormat As RMEditRTFFormat
    Private _htmlExportFormat As RMHTMLFormat
    Private _excelExportFormat As RMExcelFormat
    Private _dataOnlyExcelExportFormat As RMDataOnlyExcelFormat
    Private _pdfExportFormat As RMPDFFormat
    Private _textExportFormat As RMTextExportFormat
#End Region

#Region "Constructors"
    ''' <summary>
    ''' rptClientDoc must not be Nothing, because the code below reads SavedExportOptions from it
    ''' whether or not the XML list exists. defaultExportSelection is compared with each zero-based
    ''' index, so a value outside 0 to Count - 1 marks no format as the default.
    ''' </summary>
    Sub New(ByVal exportFormats As XMLExportFormats, ByVal defaultExportSelection As Integer, ByVal rptClientDoc As ISCDReportClientDocument)
        ' A missing format list adds no XML format; the saved options below are read either way.
        If exportFormats IsNot Nothing Then
            'Set XML format
            For i As Integer = 0 To exportFormats.Count - 1
                ' Only the format at the default selection's index is marked as the default.
                Dim xmlFormat As New RMXMLExportFormat(exportFormats(i), defaultExportSelection = i)
                ' Added to both lists, so the XML formats appear in the combined list and can also
                ' be reached on their own through XmlExportFormats.
                Me._exportFormats.Add(xmlFormat)
                Me._xmlExportFormats.Add(xmlFormat)
            Next
        End If

        'There is no default export formats, so we need to get the SavedExportOptions.
        'Set character separated values format
        Dim characterOptions As CharacterSeparatedValuesExportFormatOptions
        ' Each block below follows the same steps: fetch the saved options for one format, cast
        ' them to that format's options type, and only when the result is not Nothing wrap it,
        ' append it to the combined list and keep it in the typed field.
        characterOptions = CType(rptClientDoc.SavedExportOptions(CrReportExportFormatEnum.crReportExportFormatCharacterSeparatedValues), CharacterSeparatedValuesExportFormatOptions)

        If characterOptions IsNot Nothing Then
            Dim charFormat As New RMCharSepFormat(characterOptions)
            Me._exportFormats.Add(charFormat)
            Me._charExportFormat = charFormat
        End If

        'Set editable rtf format
        Dim rtfOptions As EditableRTFExportFormatOptions
        rtfOptions = CType(rptClientDoc.SavedExportOptions(CrReportExportFormatEnum.crReportExportFormatEditableRTF), EditableRTFExportFormatOptions)

        If rtfOptions IsNot Nothing Then
            Dim rtfFormat As New RMEditRTFFormat(rtfOptions)
            Me._exportFormats.Add(rtfFormat)
            Me._rtfExportFormat = rtfFormat
        End If

        'Set HTML format
        Dim htmlOptions As HTMLExportFormatOptions
        ' This block and the data-only Excel block look the format up by a cast numeric value
        ' rather than a named member; the handling is otherwise the same as the other blocks.
        htmlOptions = CType(rptClientDoc.SavedExportOptions(CType(4, CrReportExportFormatEnum)), HTMLExportFormatOptions)

        If htmlOptions IsNot Nothing Then
            Dim htmlFormat As New RMHTMLFormat(htmlOptions)
            Me._exportFormats.Add(htmlFormat)
            Me._htmlExportFormat = htmlFormat
        End If

        'Set excel format
        Dim excelOptions As ExcelExportFormatOptions
        excelOptions = CType(rptClientDoc.SavedExportOptions(CrReportExportFormatEnum.crReportExportFormatMSExcel), ExcelExportFormatOptions)

        If excelOptions IsNot Nothing Then
            Dim excelFormat As New RMExcelFormat(excelOptions)
            Me._exportFormats.Add(excelFormat)
            Me._excelExportFormat = excelFormat
        End If

        'Set PDF format
        Dim pdfOptions As PDFExportFormatOptions
        pdfOptions = CType(rptClientDoc.SavedExportOptions(CrReportExportFormatEnum.crReportExportFormatPDF), PDFExportFormatOptions)

        If pdfOptions IsNot Nothing Then
            Dim pdfFormat As New RMPDFFormat(pdfOptions)
            Me._exportFormats.Add(pdfFormat)
            Me._pdfExportFormat = pdfFormat
        End If

        'Set data only excel format
        Dim dataOnlyExcelOptions As DataOnlyExcelExportFormatOptions
        dataOnlyExcelOptions = CType(rptClientDoc.SavedExportOptions(CType(6, CrReportExportFormatEnum)), DataOnlyExcelExportFormatOptions)

        If dataOnlyExcelOptions IsNot Nothing Then
            Dim dataOnlyExcelFormat As New RMDataOnlyExcelFormat(dataOnlyExcelOptions)
            Me._exportFormats.Add(dataOnlyExcelFormat)
            Me._dataOnlyExcelExportFormat = dataOnlyExcelFormat
        End If

        'Set text format
        Dim textOptions As TextExportFormatOptions
        textOptions = CType(rptClientDoc.SavedExportOptions(CrReportExportFormatEnum.crReportExportFormatText), TextExportFormatOptions)

        If textOptions IsNot Nothing Then
            Dim textFormat As New RMTextExportFormat(textOptions)
            Me._exportFormats.Add(textFormat)
            Me._textExportFormat = textFormat
        End If

        'Set XML export options
        Dim xmlOptions As XMLExportFormatOptions
        xmlOptions = CType(rptClientDoc.SavedExportOptions(CrReportExportFormatEnum.crReportExportFormatXML), XMLExportFormatOptions)

        If xmlOptions IsNot Nothing Then
            Dim xmlOpts As New RMXMLExportOptions(xmlOptions)
            ' The XML options go into the combined list after all the format entries, so when
            ' present they are the last item in ExportFormats.
            Me._exportFormats.Add(xmlOpts)
            Me._xmlExportOptions = xmlOpts
        End If


    End Sub

#End Region

#Region "Public Accessors"

    Public ReadOnly Property CharExportFormat() As RMCharSepFormat
        Get
            Return _charExportFormat
        End Get
    End Property

    Public ReadOnly Property DataOnlyExcelExportFormat() As RMDataOnlyExcelFormat
        Get
            Return _dataOnlyExcelExportFormat
        End Get
    End Property

    Public ReadOnly Property ExcelExportFormat() As RMExcelFormat
        Get
            Return _excelExportFormat
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, not a copy, so a caller that adds or removes items changes what this
    ''' object holds.
    ''' </summary>
    Public ReadOnly Property ExportFormats() As List(Of RMExportFormat)
        Get
            Return _exportFormats
        End Get
    End Property

    Public ReadOnly Property HtmlExportFormat() As RMHTMLFormat
        Get
            Return _htmlExportFormat
        End Get
    End Property

    Public ReadOnly Property PdfExportFormat() As RMPDFFormat
        Get
            Return _pdfExportFormat
        End Get
    End Property

    Public ReadOnly Property RtfExportFormat() As RMEditRTFFormat
        Get
            Return _rtfExportFormat
        End Get
    End Property

    Public ReadOnly Property TextExportFormat() As RMTextExportFormat
        Get
            Return _textExportFormat
        End Get
    End Property

    ''' <summary>
    ''' Also the live list; changes made through it show up here but not in ExportFormats, which
    ''' holds its own list of the same instances.
    ''' </summary>
    Public ReadOnly Property XmlExportFormats() As List(Of RMXMLExportFormat)
        Get
            Return _xmlExportFormats
        End Get
    End Property

    Public ReadOnly Property XmlExportOptions() As RMXMLExportOptions
        Get
            Return _xmlExportOptions
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Saved HTML export options, read once in the constructor, so later changes to the options object
''' do not show here.
''' </summary>
Public Class RMHTMLFormat
    Inherits RMExportFormat

#Region " Data Members "
    Private _baseFile As String
    Private _startPageNumber As Integer
    Private _endPageNumber As Integer
    Private _pageNavigator As Boolean
    Private _separatePages As Boolean
#End Region

#Region "Constructor"
    ''' <summary>
    ''' htmlFormat must not be Nothing, since the With block reads its members at once.
    ''' </summary>
    Public Sub New(ByVal htmlFormat As HTMLExportFormatOptions)
        With htmlFormat
            Me._baseFile = .BaseFile
            Me._endPageNumber = .EndPageNumber
            Me._pageNavigator = .PageNavigator
            Me._separatePages = .SeparatePages
            Me._startPageNumber = .StartPageNumber
        End With
    End Sub
#End Region

#Region "Default Propertys"
    Public ReadOnly Property baseFile() As String
        Get
            Return Me._baseFile
        End Get
    End Property

    Public ReadOnly Property endPageNumber() As Integer
        Get
            Return Me._endPageNumber
        End Get
    End Property

    Public ReadOnly Property pageNavigator() As Boolean
        Get
            Return Me._pageNavigator
        End Get
    End Property

    Public ReadOnly Property separatePages() As Boolean
        Get
            Return Me._separatePages
        End Get
    End Property

    Public ReadOnly Property startPageNumber() As Integer
        Get
            Return Me._startPageNumber
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Saved PDF options (the bookmark flag and the page range), read once at construction.
''' </summary>
Public Class RMPDFFormat
    Inherits RMExportFormat

#Region " Data Members "
    Private _createBookmarksFromGroupTree As Boolean
    Private _startPageNumber As Integer
    Private _endPageNumber As Integer
#End Region

#Region "Constructor"
    Public Sub New(ByVal pdfFormat As PDFExportFormatOptions)
        With pdfFormat
            Me._createBookmarksFromGroupTree = .CreateBookmarksFromGroupTree
            Me._startPageNumber = .StartPageNumber
            Me._endPageNumber = .EndPageNumber
        End With
    End Sub
#End Region

#Region "Default Propertys"
    Public ReadOnly Property createBookmarksFromGroupTree() As Boolean
        Get
            Return Me._createBookmarksFromGroupTree
        End Get
    End Property

    Public ReadOnly Property endPageNumber() As Integer
        Get
            Return Me._endPageNumber
        End Get
    End Property

    Public ReadOnly Property startPageNumber() As Integer
        Get
            Return Me._startPageNumber
        End Get
    End Property
#End Region

End Class

''' <summary>
''' Saved paginated text options, characters per inch and lines per page, read once in the
''' constructor.
''' </summary>
Public Class RMTextExportFormat
    Inherits RMExportFormat

#Region " Data Members "
    'Paginated Text Export Format Properties
    Private _charactersPerInch As Integer
    Private _linesPerPage As Integer
#End Region

#Region "Constructor"
    Public Sub New(ByVal textFormat As TextExportFormatOptions)
        With textFormat
            Me._charactersPerInch = .CharactersPerInch
            Me._linesPerPage = .LinesPerPage
        End With
    End Sub
#End Region

#Region "Public Property Accessors"
    Public ReadOnly Property CharactersPerInch() As Integer
        Get
            Return _charactersPerInch
        End Get
    End Property

    Public ReadOnly Property LinesPerPage() As Integer
        Get
            Return _linesPerPage
        End Get
    End Property
#End Region

End Class

''' <summary>
''' One XML export format. Its name gets a " - (Default)" suffix when the constructor is told this
''' is the default entry.
''' </summary>
Public Class RMXMLExportFormat
    Inherits RMExportFormat

#Region "Private Data Members"
    Private _description As String
    Private _exportBlobField As Boolean
    Private _fileExtension As String
    Private _name As String
#End Region

#Region "Constructor"
    Public Sub New(ByVal exportFormat As XMLExportFormat, ByVal isDefault As Boolean)
        With exportFormat
            Me._description = .Description
            Me._exportBlobField = .ExportBlobField
            Me._fileExtension = .FileExtension
            ' Example: a format named "Data" passed with isDefault True gets the name "Data -
            ' (Default)". The suffix is part of name, so name then no longer equals the format's
            ' own Name.
            If isDefault Then
                Me._name = .Name & " - (Default)"
            Else
                Me._name = .Name
            End If
        End With
    End Sub
#End Region

#Region "Public Property Accessors"

    Public ReadOnly Property name() As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property description() As String
        Get
            Return _description
        End Get
    End Property

    Public ReadOnly Property exportBlobField() As Boolean
        Get
            Return _exportBlobField
        End Get
    End Property

    Public ReadOnly Property fileExtension() As String
        Get
            Return _fileExtension
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Holds the XML export selection as text, turned from its enum value by
''' LookupHelper.getExportSectionsOption at construction.
''' </summary>
Public Class RMXMLExportOptions
    Inherits RMExportFormat

#Region "Private Data Members"
    Private _exportSelection As String
#End Region

#Region "Constructor"
    Public Sub New(ByVal xmlExportFormat As XMLExportFormatOptions)
        With xmlExportFormat
            Me._exportSelection = LookupHelper.getExportSectionsOption(.ExportSelection)
        End With
    End Sub
#End Region

#Region "Public Property Accessors"
    Public ReadOnly Property exportSelection() As String
        Get
            Return _exportSelection
        End Get
    End Property
#End Region

End Class


''' <summary>
''' Maps formula-form strings to RMField objects, so a field is built once and then reused.
''' RMFieldFactory reads the cache before it builds a field and writes each new field into it.
''' </summary>
Public Class FieldCache

#Region "Data Members"

	''' <summary>
	''' A Hashtable keyed by formula form. Its default comparison of string keys is case-sensitive,
	''' so two forms that differ only in letter case are separate entries.
	''' </summary>
	Private fields As New Hashtable()
	Private _dataDefController As ISCRDataDefController

    Public Property DataDefController() As ISCRDataDefController
        Get
            Return Me._dataDefController
        End Get
        Set(ByVal Value As ISCRDataDefController)
            Me._dataDefController = Value
        End Set
    End Property

#End Region

#Region "Constructor"

	Public Sub New(ByVal dataDefController As ISCRDataDefController)
		Me._dataDefController = dataDefController
	End Sub

#End Region

#Region "Data Class Factory Methods"

	''' <summary>
	''' Looks up by the field's FormulaForm. A missing key makes the Hashtable indexer return
	''' Nothing, which the cast passes through, so callers test for Nothing to detect a miss.
	''' </summary>
	Public Function getField(ByVal field As ISCRField) As RMField
		Return CType(fields(field.FormulaForm), RMField)
	End Function

	Public Function getField(ByVal formulaForm As String) As RMField
		Return CType(fields(formulaForm), RMField)
    End Function

	''' <summary>
	''' Hashtable.Add throws ArgumentException when the formula form is already present and
	''' ArgumentNullException when it is Nothing. For this reason each factory overload looks the
	''' key up before it adds.
	''' </summary>
	Public Sub addField(ByVal field As RMField)
		fields.Add(field.formulaForm, field)
	End Sub

#End Region
End Class

''' <summary>
''' A database column field. On top of the base field data it stores a data type string and the
''' Length of the ISCRDBField.
''' </summary>
Public Class RMDBField
	Inherits RMField

#Region "Data Members"

	Dim _dataType As String
	Dim _size As Integer

#End Region

#Region "Constructor"

	Public Sub New(ByVal crField As ISCRDBField)
		MyBase.New(crField)
		With crField
            Me._dataType = LookupHelper.getFieldType(CType(.Type, Integer))
			Me._size = .Length
		End With
	End Sub

#End Region

#Region "Public Accessors"

	Public ReadOnly Property dataType() As String
		Get
			Return Me._dataType
		End Get
	End Property

	Public ReadOnly Property size() As Integer
		Get
			Return Me._size
		End Get
	End Property

#End Region
End Class

''' <summary>
''' Common base for all field wrappers. Each constructor copies what its source offers and leaves
''' the rest at the default: Nothing for strings, False for the flag and 0 for the length.
''' </summary>
Public MustInherit Class RMField

#Region "Private Data Members"

	Private _description As String
	''' <summary>
	''' Protected, so subclasses can assign it. Of the constructors below, only the ISCRField one
	''' fills it.
	''' </summary>
	Protected _displayName As String
	Private _formulaForm As String
	Private _headingText As String
	Private _isRecurring As Boolean
	Private _kind As String
	Private _length As Integer
	Private _longName As String
	Private _name As String
	Private _shortName As String
	Private _type As String

#End Region

#Region "Constructor"

	''' <summary>
	''' Reads the long and short names in the user's default locale and the display name in its
	''' formula form.
	''' </summary>
	Public Sub New(ByVal crField As ISCRField)
		With crField
			Me._description = .Description
			Me._displayName = .DisplayName(CrFieldDisplayNameTypeEnum.crFieldDisplayNameFormula, CeLocale.ceLocaleUserDefault)
			Me._formulaForm = .FormulaForm
			Me._headingText = .HeadingText
			Me._isRecurring = .IsRecurring
            Me._kind = LookupHelper.getFieldKind(CType(.Kind, Integer))
			Me._length = .Length
			Me._longName = .LongName(CeLocale.ceLocaleUserDefault)
			Me._name = .Name
			Me._shortName = .ShortName(CeLocale.ceLocaleUserDefault)
            Me._type = LookupHelper.getFieldType(CType(.Type, Integer))
        End With
    End Sub

    ''' <summary>
    ''' For engine field definitions. Name supplies the description and the long and short names;
    ''' FormulaName supplies the formula form, the heading text and name. DisplayName and
    ''' isRecurring stay unset.
    ''' </summary>
    Public Sub New(ByVal crField As FieldDefinition)
        With crField
            Me._description = .Name
            Me._formulaForm = .FormulaName
            Me._headingText = .FormulaName
            Me._kind = LookupHelper.getFieldKind(CType(.Kind, Integer))
            Me._length = .NumberOfBytes
            Me._longName = .Name
            Me._name = .FormulaName
            Me._shortName = .Name
            Me._type = LookupHelper.getFieldType(CType(.ValueType, Integer))
        End With
    End Sub

    ''' <summary>
    ''' Built from a bare name: formula form, name, long name and short name all end up equal to
    ''' fieldName.
    ''' </summary>
    Public Sub New(ByVal fieldName As String, ByVal kind As String, ByVal type As String)
        Me._formulaForm = fieldName ' The most reliable value where you gather all field information 
        Me._name = fieldName
        Me._longName = fieldName
        ' Here name is the name property, which reads the _name set on the line above. This line
        ' must stay after that assignment; if the two were swapped, shortName would be Nothing.
        Me._shortName = name
        Me._kind = kind
        Me._type = type
    End Sub

    ''' <summary>
    ''' Same as the overload above, except that name and shortName come from the name parameter,
    ''' while formula form and long name keep fieldName.
    ''' </summary>
    Public Sub New(ByVal fieldName As String, ByVal name As String, ByVal kind As String, ByVal type As String)
        Me._formulaForm = fieldName ' The most reliable value where you gather all field information 
        Me._name = name
        Me._longName = fieldName
        Me._shortName = name
        Me._kind = kind
        Me._type = type
    End Sub

#End Region

#Region "Public Accessors"

    Public ReadOnly Property description() As String
        Get
            Return Me._description
        End Get
    End Property

    Public ReadOnly Property formulaForm() As String
        Get
            Return Me._formulaForm
        End Get
    End Property

    Public ReadOnly Property headingText() As String
        Get
            Return Me._headingText
        End Get
    End Property

	Public ReadOnly Property isRecurring() As Boolean
		Get
			Return Me._isRecurring
		End Get
	End Property

	Public ReadOnly Property kind() As String
		Get
			Return Me._kind
		End Get
	End Property

	Public ReadOnly Property length() As Integer
		Get
			Return Me._length
		End Get
	End Property

	Public ReadOnly Property longName() As String
		Get
			Return Me._longName
		End Get
	End Property

	Public ReadOnly Property name() As String
		Get
			Return Me._name
		End Get
	End Property

	Public ReadOnly Property shortName() As String
		Get
			Return Me._shortName
		End Get
	End Property


    Public ReadOnly Property type() As String
        Get
            Return Me._type
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            Return _displayName
        End Get
    End Property

#End Region
End Class

''' <summary>
''' Builds RMField objects or reuses cached ones. Every overload checks the FieldCache first and
''' builds only on a miss, then caches whatever it built, so the next call with the same key gets
''' the same instance.
''' </summary>
Public Class RMFieldFactory

#Region "Public Shared Methods"

	''' <summary>
	''' Picks the subclass by crField.Kind. The unknown kind, or any kind without a case, leaves
	''' field Nothing: Nothing is returned, nothing is cached, and a later call for the same field
	''' runs the Select again.
	''' </summary>
	Shared Public Function getField(ByVal crField As ISCRField, ByVal fieldCache As FieldCache, ByVal parentRpt As RMReport) As RMField
		Dim field As RMField = fieldCache.getField(crField)
		If Not field Is Nothing Then Return field

		Select Case crField.Kind
			Case CrFieldKindEnum.crFieldKindDBField
				field = New RMDBField(CType(crField, ISCRDBField))
			Case CrFieldKindEnum.crFieldKindFormulaField
				field = New RMFormulaField(CType(crField, ISCRFormulaField))
			Case CrFieldKindEnum.crFieldKindGroupNameField
				field = New RMGroupNameField(CType(crField, ISCRGroupNameField))
			Case CrFieldKindEnum.crFieldKindParameterField
				field = New RMParameterField(CType(crField, ISCRParameterField), parentRpt)
            Case CrFieldKindEnum.crFieldKindRunningTotalField
                field = New RMRunningTotalField(CType(crField, RunningTotalFieldDefinition), parentRpt)
			Case CrFieldKindEnum.crFieldKindSpecialField
				field = New RMSpecialField(CType(crField, ISCRSpecialField))
			Case CrFieldKindEnum.crFieldKindSummaryField
				field = New RMSummaryField(CType(crField, ISCRSummaryField), parentRpt)
			Case CrFieldKindEnum.crFieldKindUnknownField
		End Select

		If Not field Is Nothing Then fieldCache.addField(field)
		Return field
	End Function

    ''' <summary>
    ''' Builds only running-total definitions; any other kind returns Nothing and leaves the cache
    ''' alone. The lookup key is FormulaName, which the FieldDefinition base constructor also stores
    ''' as formulaForm, so the cached entry is found on the next call.
    ''' </summary>
    Shared Public Function getField(ByVal field As FieldDefinition, ByVal fieldCache As FieldCache, ByVal parentRpt As RMReport) As RMField
        Dim returnField As RMField = fieldCache.getField(field.FormulaName)
        If Not returnField Is Nothing Then Return returnField


        Select Case field.Kind
            Case CrystalDecisions.Shared.FieldKind.RunningTotalField
                returnField = New RMRunningTotalField(CType(field, RunningTotalFieldDefinition), parentRpt)
        End Select

        If Not returnField Is Nothing Then fieldCache.addField(returnField)
        Return returnField
    End Function

	''' <summary>
	''' Resolves a formula-form string. When the data definition knows the field, this delegates to
	''' the ISCRField overload, which caches under that field's own FormulaForm. Otherwise the
	''' fallback branch always builds, caches and returns a new field.
	''' </summary>
	Shared Public Function getField(ByVal formulaForm As String, ByVal fieldCache As FieldCache, ByVal dataDefController As DataDefController, ByVal parentRpt As RMReport) As RMField
		Dim returnField As RMField = fieldCache.getField(formulaForm)
		If Not returnField Is Nothing Then Return returnField

		Dim crField As ISCRField = dataDefController.FindFieldByFormulaForm(formulaForm)
		If Not crField Is Nothing Then
			' Use the above method because it knows how to build all the fields
			Return getField(crField, fieldCache, parentRpt)
		Else
			' Example: "Sum ({Orders.Amount})" contains "({" and becomes a summary field, while a
			' string without that pair of characters becomes a special field.
			If (formulaForm.Contains("({")) Then
				' This describes a Summary Field. Entire condition summary field
				returnField = New RMSummaryField(formulaForm, parentRpt)
			Else
				' We don't really know what this is. Intuit something useful here and create the basics
				returnField = New RMSpecialField(formulaForm, parentRpt)
			End If

			' Cached under the new field's formulaForm; the add follows the miss checked at the
			' top of this method.
			fieldCache.addField(returnField)
			Return returnField
		End If
	End Function

	''' <summary>
	''' Same flow as the overload above, keyed by the field object's DataSourceName. When the data
	''' definition has no matching field, the special field is built from the field object itself.
	''' </summary>
	Shared Public Function getField(ByVal crFieldObject As ISCRFieldObject, ByVal fieldCache As FieldCache, ByVal dataDefController As DataDefController, ByVal parentRpt As RMReport) As RMField
		Dim returnField As RMField = Nothing
		Dim crField As ISCRField

		returnField = fieldCache.getField(crFieldObject.DataSourceName)
		If Not returnField Is Nothing Then Return returnField

		crField = dataDefController.FindFieldByFormulaForm(crFieldObject.DataSourceName)
		If crField Is Nothing Then
			' We don't really know what this is. Intuit something useful here and create the basics
			returnField = New RMSpecialField(crFieldObject, parentRpt)

			fieldCache.addField(returnField)
			Return returnField
		Else
			' Use the above method because it knows how to build all the fields
			Return getField(crField, fieldCache, parentRpt)
		End If
	End Function

#End Region

End Class

''' <summary>
''' A formula field. It stores its null treatment and syntax as strings and copies the formula text.
''' </summary>
Public Class RMFormulaField
	Inherits RMField

#Region "Data Members"

	Dim _formulaNullTreatment As String
	Dim _syntax As String
	Dim _text As String

#End Region

#Region "Constructor"

	Public Sub New(ByVal formulaField As ISCRFormulaField)
		MyBase.New(formulaField)
		With formulaField
            Me._formulaNullTreatment = LookupHelper.getFormulaNullTreatmentKind(CType(.FormulaNullTreatment, Integer))
            Me._syntax = LookupHelper.getFormulaSyntaxKind(CType(.Syntax, Integer))
            Me._text = .Text
		End With
	End Sub

#End Region

#Region "Public Accessors"

	Public ReadOnly Property formulaNullTreatment() As String
		Get
			Return Me._formulaNullTreatment
		End Get
	End Property

	Public ReadOnly Property syntax() As String
		Get
			Return Me._syntax
		End Get
	End Property

	Public ReadOnly Property text() As String
		Get
			Return Me._text
		End Get
	End Property

#End Region

End Class

''' <summary>
''' Carries only the base field data taken from the group-name field.
''' </summary>
Public Class RMGroupNameField
	Inherits RMField

#Region "Constructor"

	Public Sub New(ByVal crField As ISCRGroupNameField)
		MyBase.New(crField)
		With crField

		End With
	End Sub

#End Region

End Class

''' <summary>
''' A parameter field: prompt flags, current, default and available values as RMValue lists, sort
''' settings, range bounds, the browse field, and a comma-joined string of the available values.
''' </summary>
Public Class RMParameterField
	Inherits RMField

#Region "Data Members"
	Private _allowCustomCurrentValues As Boolean
	Private _allowMultiValue As Boolean
	Private _allowNullValue As Boolean
    Private _valuesDBField As RMField
	''' <summary>
	''' This list and the other two RMValue lists are replaced in the constructor by whatever
	''' RMValueGenerator.GetRMValues returns.
	''' </summary>
	Private _currentValues As New List(Of RMValue)
	Private _defaultValues As New List(Of RMValue)
    Dim _defaultValueSortMethod As String
    Dim _defaultValueSortOrder As String
	Dim _editMask As String
	Private _isOptionalPrompt As Boolean
	Private _maximumValue As RMParamFieldDiscreteValue
	Private _minimumValue As RMParamFieldDiscreteValue
    Dim _parameterType As String
    Private _reportName As String
    Dim _valueSourceType As String
    Private _valueRangeKind As String
    Private _values As New List(Of RMValue)
    Private _valuesString As String

#End Region

#Region "Constructor"

    ''' <summary>
    ''' parentRpt must not be Nothing, because the browse field is resolved through
    ''' parentRpt.GetField while this parameter is being built.
    ''' </summary>
    Public Sub New(ByVal paramField As ISCRParameterField, ByVal parentRpt As RMReport)
        MyBase.New(paramField)
        With paramField
            Me._allowCustomCurrentValues = .AllowCustomCurrentValues
            Me._allowMultiValue = .AllowMultiValue
            Me._allowNullValue = .AllowNullValue
            Me._valuesDBField = parentRpt.GetField(.BrowseField)
            Me._currentValues = RMValueGenerator.GetRMValues(.CurrentValues)
            Me._defaultValues = RMValueGenerator.GetRMValues(.DefaultValues)
            Me._defaultValueSortMethod = LookupHelper.GetParameterSortMethodKind(CType(.DefaultValueSortMethod, Integer))
            Me._defaultValueSortOrder = LookupHelper.GetParameterSortOrderKind(CType(.DefaultValueSortOrder, Integer))
            Me._editMask = .EditMask
            Me._isOptionalPrompt = .IsOptionalPrompt
            ' Each bound is wrapped only when present; a missing bound leaves maximumValue or
            ' minimumValue Nothing. The cast treats the bound as a discrete value.
            If Not .MaximumValue Is Nothing Then
                Me._maximumValue = New RMParamFieldDiscreteValue(CType(.MaximumValue, ISCRParameterFieldDiscreteValue))
            End If
            If Not .MinimumValue Is Nothing Then
                Me._minimumValue = New RMParamFieldDiscreteValue(CType(.MinimumValue, ISCRParameterFieldDiscreteValue))
            End If
            Me._parameterType = LookupHelper.GetParameterFieldType(CType(.ParameterType, Integer))
            Me._reportName = .ReportName
            Me._valueRangeKind = LookupHelper.getParameterValueRangeKind(CType(.ValueRangeKind, Integer))
            Me._values = RMValueGenerator.GetRMValues(.Values)
            If Not .Values Is Nothing Then
                For i As Integer = 0 To .Values.Count - 1
                    ' The display text uses the US English locale, unlike the names in the base
                    ' constructor, which use the user's default locale.
                    _valuesString &= .Values(i).DisplayText(CeLocale.ceLocaleEnglishUS) & ", "
                Next

                ' Every piece ends in ", ", so the last two characters are a trailing separator.
                ' Example: values shown as "A" and "B" build "A, B, ", which is trimmed to "A, B".
                ' With no values, or with Values Nothing, ValuesString stays Nothing.
                If _valuesString IsNot Nothing AndAlso _valuesString.Length > 2 Then
                    _valuesString = _valuesString.Substring(0, _valuesString.Length - 2)
                End If
            End If
        End With

    End Sub

#End Region

#Region "Public Accessors"

    Public ReadOnly Property allowCustomCurrentValues() As Boolean
        Get
            Return Me._allowCustomCurrentValues
        End Get
    End Property

    Public ReadOnly Property allowMultiValue() As Boolean
        Get
            Return Me._allowMultiValue
        End Get
    End Property

    Public ReadOnly Property allowNullValue() As Boolean
        Get
            Return Me._allowNullValue
        End Get
    End Property

    Public ReadOnly Property currentValues() As List(Of RMValue)
        Get
            Return Me._currentValues
        End Get
    End Property

    Public ReadOnly Property defaultValues() As List(Of RMValue)
        Get
            Return Me._defaultValues
        End Get
    End Property

    Public ReadOnly Property defaultValueSortMethod() As String
        Get
            Return Me._defaultValueSortMethod
        End Get
    End Property

    Public ReadOnly Property defaultValueSortOrder() As String
        Get
            Return Me._defaultValueSortOrder
        End Get
    End Property

    Public ReadOnly Property editMask() As String
        Get
            Return Me._editMask
        End Get
    End Property

    Public ReadOnly Property isOptionalPrompt() As Boolean
        Get
            Return Me._isOptionalPrompt
        End Get
    End Property

    Public ReadOnly Property maximumValue() As RMParamFieldDiscreteValue
        Get
            Return Me._maximumValue
        End Get
    End Property

    Public ReadOnly Property minimumValue() As RMParamFieldDiscreteValue
        Get
            Return Me._minimumValue
        End Get
    End Property

    Public ReadOnly Property parameterType() As String
        Get
            Return Me._parameterType
        End Get
    End Property

    Public ReadOnly Property reportName() As String
        Get
            Return Me._reportName
        End Get
    End Property

    Public ReadOnly Property valueRangeKind() As String
        Get
            Return Me._valueRangeKind
        End Get
    End Property

    Public ReadOnly Property values() As List(Of RMValue)
        Get
            Return Me._values
        End Get
    End Property

    Public ReadOnly Property ValuesString() As String
        Get
            Return Me._valuesString
        End Get
    End Property

    Public ReadOnly Property ValuesDbField() As RMField
        Get
            Return Me._valuesDBField
        End Get
    End Property

    Public ReadOnly Property ValueSourceType() As String
        Get
            Return Me._valueSourceType
        End Get
    End Property
#End Region

End Class

''' <summary>
''' A running-total field built from an engine RunningTotalFieldDefinition. Its conditions are kept
''' as text, condition types and the operation become strings, and the summarized fields are
''' resolved through the parent report.
''' </summary>
Public Class RMRunningTotalField
	Inherits RMField

#Region "Data Members"
	Dim _EvaluateCondition As String
	Dim _EvaluateConditionType As String
	Dim _Operation As String
	Dim _OperationParameter As String
	Dim _ResetCondition As String
	Dim _ResetConditionType As String
	Dim _SummarizedField As RMField
	Dim _SecondarySummarizedField As RMField
	Dim _SummaryFieldsString As String
	Dim _OperationString As String

#End Region

#Region "Constructor"
    ''' <summary>
    ''' The base data comes from the FieldDefinition constructor, so the formula form is the
    ''' definition's FormulaName and that is the key the factory caches under.
    ''' </summary>
    Public Sub New(ByVal crField As RunningTotalFieldDefinition, ByVal parentRpt As RMReport)
        MyBase.New(crField)
        With crField
            _EvaluateCondition = CStr(.EvaluationCondition)
            _EvaluateConditionType = LookupHelper.getRunningTotalConditionType(CType(.EvaluationConditionType, Integer))
            _Operation = LookupHelper.getSummaryOperationType(CType(.Operation, Integer))
            _OperationParameter = CStr(.OperationParameter)
            ' Any exception while reading or converting the reset condition is caught and leaves
            ' ResetCondition Nothing; the remaining members are still read.
            Try
                _ResetCondition = CStr(.ResetCondition)
            Catch ex As Exception
            End Try
            _ResetConditionType = LookupHelper.getRunningTotalConditionType(CType(.ResetConditionType, Integer))
            ' SummaryFieldsString starts with the summarized field's name and, when the secondary
            ' field also resolves, adds ", " and its name, for example "Amount, Quantity".
            If Not parentRpt.GetField(.SummarizedField) Is Nothing Then
                _SummarizedField = parentRpt.GetField(.SummarizedField)
                _SummaryFieldsString = _SummarizedField.name
            End If

            If Not parentRpt.GetField(.SecondarySummarizedField) Is Nothing Then
                _SecondarySummarizedField = parentRpt.GetField(.SecondarySummarizedField)
                _SummaryFieldsString += (", " & _SecondarySummarizedField.name)
            End If

            ' Example: operation text "X" with parameter "5" gives "X(5)". When the parameter
            ' converts to Nothing, the operation text stands alone.
            If _OperationParameter Is Nothing Then
                _OperationString = _Operation
            Else
                _OperationString = _Operation & "(" & _OperationParameter & ")"
            End If

        End With
    End Sub

#End Region

#Region "Public Accessors"

    Public ReadOnly Property EvaluateCondition() As String
        Get
            Return _EvaluateCondition
        End Get
    End Property

    Public ReadOnly Property EvaluateConditionType() As String
        Get
            Return _EvaluateConditionType
        End Get
    End Property

	Public ReadOnly Property Operation() As String
		Get
			Return _Operation
		End Get
	End Property

	Public ReadOnly Property ResetCondition() As String
		Get
			Return _ResetCondition
		End Get
	End Property

	Public ReadOnly Property ResetConditionType() As String
		Get
			Return _ResetConditionType
		End Get
	End Property

    Public ReadOnly Property Summarized() As RMField
		Get
			Return _SummarizedField
		End Get
    End Property

	Public ReadOnly Property SummaryFieldsString As String
		Get
			Return _SummaryFieldsString
		End Get
    End Property

    Public ReadOnly Property OperationParameter As String
        Get
            Return _OperationParameter
        End Get
    End Property

    Public ReadOnly Property OperationString As String
        Get
            Return _OperationString
        End Get
    End Property
#End Region
End Class

''' <summary>
''' A sort entry. Its base data comes from the sort's SortField, and the direction is stored as a
''' string from LookupHelper.getSortDirection.
''' </summary>
Public Class RMSortField
	Inherits RMField

#Region "Data Members"
	Dim _direction As String
#End Region

#Region "Constructor"
	Public Sub New(ByVal crSortField As ISCRSort)
		MyBase.New(crSortField.SortField)
		With crSortField
            Me._direction = LookupHelper.getSortDirection(CType(.Direction, Integer))
		End With
	End Sub
#End Region

	Public ReadOnly Property Direction() As String
		Get
			Return Me._direction
		End Get
    End Property
End Class
