' Stand-in of the report engine (see ReportDocument.vb): the data definition of a loaded report
' definition - its database, fields, groups, sorts and summary information.

Imports System.Xml.Linq
Imports CrystalDecisions.ReportAppServer.CommonObjectModel
Imports CrystalDecisions.ReportAppServer.DataDefModel
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.ReportAppServer.DataDefModel

    Public Enum CeLocale
        ceLocaleUserDefault = 1024
        ceLocaleEnglishUS = 1033
    End Enum

    Public Enum CrFieldDisplayNameTypeEnum
        crFieldDisplayNameFormula = 5
    End Enum

    Public Enum CrFieldKindEnum
        crFieldKindUnknownField = 0
        crFieldKindDBField = 1
        crFieldKindFormulaField = 2
        crFieldKindGroupNameField = 3
        crFieldKindSpecialField = 4
        crFieldKindSummaryField = 5
        crFieldKindParameterField = 6
        crFieldKindRunningTotalField = 7
    End Enum

    Public Enum CrFieldValueTypeEnum
        crInt8sFieldValueType = 0
        crInt8uFieldValueType = 1
        crInt16sFieldValueType = 2
        crInt16uFieldValueType = 3
        crInt32sFieldValueType = 4
        crInt32uFieldValueType = 5
        crNumericFieldValueType = 6
        crCurrencyFieldValueType = 7
        crBooleanFieldValueType = 8
        crDateFieldValueType = 9
        crTimeFieldValueType = 10
        crStringFieldValueType = 11
        crMemoFieldValueType = 13
        crBlobFieldValueType = 14
        crDateTimeFieldValueType = 15
        crBigNumberFieldValueType = 16
        crGraphicFieldValueType = 22
        crOLEFieldValueType = 23
        crPercentageFieldValueType = 30
        crSingleFieldValueType = 31
        crDoubleFieldValueType = 32
        crSubreportFieldValueType = 33
        crObjectFieldValueType = 34
        crRecordSetFieldValueType = 35
        crReportFieldValueType = 36
        crArrayFieldValueType = 37
        crUnknownFieldValueType = 255
    End Enum

    Public Enum CrSortDirectionEnum
        crAscendingOrder = 0
        crDescendingOrder = 1
    End Enum

    Public Interface ISCRField
        ReadOnly Property Description As String
        Function DisplayName(ByVal type As CrFieldDisplayNameTypeEnum, ByVal locale As CeLocale) As String
        ReadOnly Property FormulaForm As String
        ReadOnly Property HeadingText As String
        ReadOnly Property IsRecurring As Boolean
        ReadOnly Property Kind As CrFieldKindEnum
        ReadOnly Property Length As Integer
        Function LongName(ByVal locale As CeLocale) As String
        ReadOnly Property Name As String
        Function ShortName(ByVal locale As CeLocale) As String
        ReadOnly Property Type As CrFieldValueTypeEnum
    End Interface

    Public Interface ISCRDBField
        Inherits ISCRField
    End Interface

    Public Interface ISCRFormulaField
        Inherits ISCRField
        ReadOnly Property FormulaNullTreatment As Integer
        ReadOnly Property Syntax As Integer
        ReadOnly Property Text As String
    End Interface

    Public Interface ISCRGroupNameField
        Inherits ISCRField
    End Interface

    Public Interface ISCRParameterField
        Inherits ISCRField
        ReadOnly Property AllowCustomCurrentValues As Boolean
        ReadOnly Property AllowMultiValue As Boolean
        ReadOnly Property AllowNullValue As Boolean
        ReadOnly Property BrowseField As ISCRField
        ReadOnly Property CurrentValues As Values
        ReadOnly Property DefaultValues As Values
        ReadOnly Property DefaultValueSortMethod As Integer
        ReadOnly Property DefaultValueSortOrder As Integer
        ReadOnly Property EditMask As String
        ReadOnly Property IsOptionalPrompt As Boolean
        ReadOnly Property MaximumValue As Object
        ReadOnly Property MinimumValue As Object
        ReadOnly Property ParameterType As Integer
        ReadOnly Property ReportName As String
        ReadOnly Property ValueRangeKind As Integer
        ReadOnly Property Values As Values
    End Interface

    Public Interface ISCRSpecialField
        Inherits ISCRField
        ReadOnly Property FieldValueType As CrFieldValueTypeEnum
    End Interface

    Public Interface ISCRSummaryField
        Inherits ISCRField
        ReadOnly Property Operation As Integer
        ReadOnly Property SummarizedField As ISCRField
        ReadOnly Property Group As ISCRGroup
    End Interface

    ''' <summary>
    ''' A field of any kind the definition declares: a table's Field, a FormulaField,
    ''' ParameterField, SummaryField, SpecialField or GroupNameField. Its kind says which of the
    ''' field interfaces applies.
    ''' </summary>
    Friend Class Field
        Inherits DefinitionPart
        Implements ISCRDBField, ISCRFormulaField, ISCRGroupNameField, ISCRParameterField, ISCRSpecialField, ISCRSummaryField

        Public ReadOnly Property Description As String Implements ISCRField.Description
        Public ReadOnly Property FormulaForm As String Implements ISCRField.FormulaForm
        Public ReadOnly Property HeadingText As String Implements ISCRField.HeadingText
        Public ReadOnly Property IsRecurring As Boolean Implements ISCRField.IsRecurring
        Public ReadOnly Property Kind As CrFieldKindEnum Implements ISCRField.Kind
        Public ReadOnly Property Length As Integer Implements ISCRField.Length
        Public ReadOnly Property Name As String Implements ISCRField.Name
        Public ReadOnly Property Type As CrFieldValueTypeEnum Implements ISCRField.Type
        Public ReadOnly Property FormulaNullTreatment As Integer Implements ISCRFormulaField.FormulaNullTreatment
        Public ReadOnly Property Syntax As Integer Implements ISCRFormulaField.Syntax
        Public ReadOnly Property Text As String Implements ISCRFormulaField.Text
        Public ReadOnly Property AllowCustomCurrentValues As Boolean Implements ISCRParameterField.AllowCustomCurrentValues
        Public ReadOnly Property AllowMultiValue As Boolean Implements ISCRParameterField.AllowMultiValue
        Public ReadOnly Property AllowNullValue As Boolean Implements ISCRParameterField.AllowNullValue
        Public ReadOnly Property CurrentValues As Values Implements ISCRParameterField.CurrentValues
        Public ReadOnly Property DefaultValues As Values Implements ISCRParameterField.DefaultValues
        Public ReadOnly Property DefaultValueSortMethod As Integer Implements ISCRParameterField.DefaultValueSortMethod
        Public ReadOnly Property DefaultValueSortOrder As Integer Implements ISCRParameterField.DefaultValueSortOrder
        Public ReadOnly Property EditMask As String Implements ISCRParameterField.EditMask
        Public ReadOnly Property IsOptionalPrompt As Boolean Implements ISCRParameterField.IsOptionalPrompt
        Public ReadOnly Property MaximumValue As Object Implements ISCRParameterField.MaximumValue
        Public ReadOnly Property MinimumValue As Object Implements ISCRParameterField.MinimumValue
        Public ReadOnly Property ParameterType As Integer Implements ISCRParameterField.ParameterType
        Public ReadOnly Property ReportName As String Implements ISCRParameterField.ReportName
        Public ReadOnly Property ValueRangeKind As Integer Implements ISCRParameterField.ValueRangeKind
        Public ReadOnly Property Values As Values Implements ISCRParameterField.Values
        Public ReadOnly Property FieldValueType As CrFieldValueTypeEnum Implements ISCRSpecialField.FieldValueType
        Public ReadOnly Property Operation As Integer Implements ISCRSummaryField.Operation

        ''' <summary>Reads the field and makes it known to its report by its formula form.</summary>
        Friend Sub New(ByVal e As XElement, ByVal kind As CrFieldKindEnum)
            Read(e)
            Me.Kind = kind
            If FormulaForm = "" Then
                Select Case kind
                    Case CrFieldKindEnum.crFieldKindDBField
                        FormulaForm = "{" & If(e.Parent.@Alias, e.Parent.@Name) & "." & Name & "}"
                    Case CrFieldKindEnum.crFieldKindFormulaField
                        FormulaForm = "{@" & Name & "}"
                    Case CrFieldKindEnum.crFieldKindParameterField
                        FormulaForm = "{?" & Name & "}"
                    Case Else
                        FormulaForm = Name
                End Select
            End If
            If Name = "" Then Name = FormulaForm
            If HeadingText = "" Then HeadingText = Name
            If e.@FieldValueType Is Nothing Then FieldValueType = Type
            CurrentValues = ValuesOf("CurrentValues")
            DefaultValues = ValuesOf("DefaultValues")
            Values = ValuesOf("Values")
            MaximumValue = DiscreteValue(e.@MaximumValue)
            MinimumValue = DiscreteValue(e.@MinimumValue)
            If Not Document.Fields.ContainsKey(FormulaForm) Then Document.Fields.Add(FormulaForm, Me)
        End Sub

        Private Function ValuesOf(ByVal list As String) As Values
            Return New Values().AddAll(From v In If(Element.Element(list), New XElement(list)).Elements("Value") Select CType(Make(GetType(ISCRParameterFieldDiscreteValue), v), ISCRValue))
        End Function

        Private Shared Function DiscreteValue(ByVal value As String) As Object
            Return If(value Is Nothing, Nothing, Make(GetType(ISCRParameterFieldDiscreteValue), New XElement("Value", value)))
        End Function

        ''' <summary>
        ''' The formula form without braces, unless the definition gives one: "Orders.Amount",
        ''' "@Tax", "Sum (Orders.Amount, Customer.Country)".
        ''' </summary>
        Public Function DisplayName(ByVal type As CrFieldDisplayNameTypeEnum, ByVal locale As CeLocale) As String Implements ISCRField.DisplayName
            Return If(Element.@DisplayName, FormulaForm.Replace("{", "").Replace("}", ""))
        End Function

        Public Function LongName(ByVal locale As CeLocale) As String Implements ISCRField.LongName
            Return If(Element.@LongName, FormulaForm.Replace("{", "").Replace("}", ""))
        End Function

        Public Function ShortName(ByVal locale As CeLocale) As String Implements ISCRField.ShortName
            Return If(Element.@ShortName, Name)
        End Function

        Public ReadOnly Property BrowseField As ISCRField Implements ISCRParameterField.BrowseField
            Get
                Return Document.Ref(Element.@BrowseField)
            End Get
        End Property

        Public ReadOnly Property SummarizedField As ISCRField Implements ISCRSummaryField.SummarizedField
            Get
                Return Document.Ref(Element.@SummarizedField)
            End Get
        End Property

        ''' <summary>The group on the field the summary names as its Group, or Nothing.</summary>
        Public ReadOnly Property Group As ISCRGroup Implements ISCRSummaryField.Group
            Get
                Dim field = Document.Ref(Element.@Group)
                Return Document.DataDefController.DataDefinition.Groups.Items.FirstOrDefault(Function(g) field IsNot Nothing AndAlso g.ConditionField Is field)
            End Get
        End Property
    End Class

    Public Class ISCRFields
        Inherits DefinitionList(Of ISCRField)
    End Class

    Public Class Fields
        Inherits ISCRFields
    End Class

    Public MustInherit Class ISCRValue
        Inherits DefinitionPart
        Public MustOverride Function DisplayText(ByVal locale As CeLocale) As String
    End Class

    Public Class ISCRParameterFieldDiscreteValue
        Inherits ISCRValue
        Public ReadOnly Property Value As Object

        ''' <summary>
        ''' In this stub the locale argument is ignored and CStr formats the value by the current
        ''' culture. The report engine's DisplayText instead renders the value for the locale passed
        ''' in, which is what RMValue relies on when it asks for US English text.
        ''' </summary>
        Public Overrides Function DisplayText(ByVal locale As CeLocale) As String
            Return CStr(Value)
        End Function
    End Class

    Public Class Values
        Inherits DefinitionList(Of ISCRValue)
    End Class

    ''' <summary>A group: its condition field and its options.</summary>
    Public Class ISCRGroup
        Inherits DefinitionPart
        Private ReadOnly groupOptions As ISCRGroupOptions

        Friend Sub New(ByVal e As XElement)
            Read(e)
            Dim o = Child(e, "Options")
            groupOptions = Make(If(o.Element("Filter") IsNot Nothing, GetType(ISCRSpecifiedGroupOptions), If(o.@DateCondition Is Nothing, GetType(ISCRGroupOptions), GetType(ISCRDateGroupOptions))), o)
        End Sub

        Public ReadOnly Property ConditionField As ISCRField
            Get
                Return Document.Ref(Element.@ConditionField)
            End Get
        End Property

        ''' <summary>Date options for a group on a date, specified-order options for a group in specified order.</summary>
        Public ReadOnly Property Options As ISCRGroupOptions
            Get
                Return groupOptions
            End Get
        End Property
    End Class

    Public Class Groups
        Inherits DefinitionList(Of ISCRGroup)
    End Class

    ''' <summary>A group's options; condition formula 0 is its name formula.</summary>
    Public Class ISCRGroupOptions
        Inherits DefinitionPart
        Public ReadOnly Property ConditionFormulas As ReportDefModel.ISCRConditionFormulas
    End Class

    Public Class ISCRDateGroupOptions
        Inherits ISCRGroupOptions
        Public ReadOnly Property DateCondition As Integer
    End Class

    Public Class ISCRSpecifiedGroupOptions
        Inherits ISCRGroupOptions
        Public ReadOnly Property SpecifiedValueFilters As New Filters

        Friend Sub New(ByVal e As XElement)
            Read(e)
            SpecifiedValueFilters.AddAll(From f In e.Elements("Filter") Select CType(Make(GetType(ISCRFilter), f), ISCRFilter))
        End Sub
    End Class

    ''' <summary>A named group of a specified order, with the formula its records meet.</summary>
    Public Class ISCRFilter
        Inherits DefinitionPart
        Public ReadOnly Property Name As String
        Private ReadOnly Property Text As String

        Public Function DisplayText(ByVal type As CrFieldDisplayNameTypeEnum, ByVal locale As CeLocale) As String
            Return Text
        End Function
    End Class

    Public Class Filters
        Inherits DefinitionList(Of ISCRFilter)
    End Class

    ''' <summary>A sort: a record sort, or the sort a group brings.</summary>
    Public Class ISCRSort
        Inherits DefinitionPart
        Public ReadOnly Property Direction As CrSortDirectionEnum

        Public ReadOnly Property SortField As ISCRField
            Get
                Return Document.Ref(If(Element.@SortField, Element.@ConditionField))
            End Get
        End Property
    End Class

    Public Class Sorts
        Inherits DefinitionList(Of ISCRSort)
    End Class

    Public Class ISCRPropertyBag
        Inherits DefinitionPart

        Public ReadOnly Property Count As Integer
            Get
                Return Element.Elements("Property").Count()
            End Get
        End Property

        Public ReadOnly Property PropertyIDs As Strings
            Get
                Return New Strings().AddAll(From p In Element.Elements("Property") Select p.@ID)
            End Get
        End Property

        ''' <summary>A property's value, or the bag of its own properties.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Dim p = Element.Elements("Property").First(Function(x) x.@ID = name)
                Return If(p.HasElements, Make(GetType(PropertyBag), p), p.@Value)
            End Get
        End Property
    End Class

    Public Class PropertyBag
        Inherits ISCRPropertyBag
    End Class

    Public Class ISCRConnectionInfo
        Inherits DefinitionPart
        Public ReadOnly Property Kind As Integer
        Public ReadOnly Property Attributes As PropertyBag
        Friend ReadOnly Property ServerName As String
    End Class

    Public Class ConnectionInfo
        Inherits ISCRConnectionInfo
    End Class

    Public Class ISCRTable
        Inherits DefinitionPart
        Public ReadOnly Property Name As String
        Public ReadOnly Property [Alias] As String
        Public ReadOnly Property Description As String
        Public ReadOnly Property DataFields As New Fields
        Private ReadOnly connection As ConnectionInfo

        Friend Sub New(ByVal e As XElement, ByVal database As ISCRDatabase)
            Read(e)
            If [Alias] = "" Then [Alias] = Name
            connection = If(database.Connections.FirstOrDefault(Function(c) c.ServerName = e.@ServerName), database.Connections(0))
            DataFields.AddAll(From f In e.Elements("Field") Select CType(New Field(f, CrFieldKindEnum.crFieldKindDBField), ISCRField))
        End Sub

        ''' <summary>The connection the table names by its ServerName, by default the first.</summary>
        Public ReadOnly Property ConnectionInfo As ConnectionInfo
            Get
                Return connection
            End Get
        End Property
    End Class

    Public Class Table
        Inherits ISCRTable

        Friend Sub New(ByVal e As XElement, ByVal database As ISCRDatabase)
            MyBase.New(e, database)
        End Sub
    End Class

    Public Class CommandTable
        Inherits Table
        Public ReadOnly Property CommandText As String

        Friend Sub New(ByVal e As XElement, ByVal database As ISCRDatabase)
            MyBase.New(e, database)
        End Sub
    End Class

    Public Class Tables
        Inherits DefinitionList(Of ISCRTable)
    End Class

    Public Class ISCRTableLink
        Inherits DefinitionPart
        Public ReadOnly Property JoinType As Integer
        Public ReadOnly Property SourceTableAlias As String
        Public ReadOnly Property TargetTableAlias As String

        Public ReadOnly Property SourceFieldNames As Strings
            Get
                Return New Strings().AddAll(Split(Element.@SourceFieldNames))
            End Get
        End Property

        Public ReadOnly Property TargetFieldNames As Strings
            Get
                Return New Strings().AddAll(Split(Element.@TargetFieldNames))
            End Get
        End Property
    End Class

    Public Class TableLinks
        Inherits DefinitionList(Of ISCRTableLink)
    End Class

    ''' <summary>The database: its connections (one empty one when none is given), tables and links.</summary>
    Public Class ISCRDatabase
        Inherits DefinitionPart
        Friend ReadOnly Connections As New List(Of ConnectionInfo)
        Public ReadOnly Property Tables As New Tables
        Public ReadOnly Property TableLinks As New TableLinks

        Friend Sub New(ByVal e As XElement)
            Read(e)
            If e.Element("ConnectionInfo") Is Nothing Then e.AddFirst(New XElement("ConnectionInfo"))
            Connections.AddRange(From c In e.Elements("ConnectionInfo") Select CType(Make(GetType(ConnectionInfo), c), ConnectionInfo))
            Tables.AddAll(From t In e.Elements() Where t.Name = "Table" OrElse t.Name = "CommandTable"
                          Select If(t.Name = "Table", New Table(t, Me), CType(New CommandTable(t, Me), ISCRTable)))
            TableLinks.AddAll(From l In e.Elements("TableLink") Select CType(Make(GetType(ISCRTableLink), l), ISCRTableLink))
        End Sub
    End Class

    Public Class Database
        Inherits ISCRDatabase

        Friend Sub New(ByVal e As XElement)
            MyBase.New(e)
        End Sub
    End Class

    Public Class GroupPath
    End Class

    Public Class GroupPathClass
        Inherits GroupPath
    End Class

    Public Class SummaryInfo
        Inherits DefinitionPart
        Public ReadOnly Property Title As String
        Public ReadOnly Property Author As String
        Public ReadOnly Property Keywords As String
        Public ReadOnly Property Subject As String
        Public ReadOnly Property Comments As String
        Public ReadOnly Property IsSavingWithPreview As Boolean
    End Class

    ''' <summary>The report's fields, groups and sorts; group sorts come first, in group order.</summary>
    Public Class DataDefinition
        Inherits DefinitionPart
        Public ReadOnly Property FormulaFields As Fields
        Public ReadOnly Property ParameterFields As Fields
        Public ReadOnly Property SummaryFields As Fields
        Public ReadOnly Property Groups As New Groups
        Public ReadOnly Property Sorts As New Sorts

        Friend Sub New(ByVal e As XElement)
            Read(e)
            For Each x In e.Elements("SpecialField").Concat(e.Elements("GroupNameField"))
                Dim unlisted As New Field(x, [Enum].Parse(GetType(CrFieldKindEnum), "crFieldKind" & x.Name.LocalName))
            Next
            FormulaFields = FieldsOf("FormulaField")
            ParameterFields = FieldsOf("ParameterField")
            SummaryFields = FieldsOf("SummaryField")
            Groups.AddAll(From g In e.Elements("Group") Select New ISCRGroup(g))
            Sorts.AddAll(From s In e.Elements("Group").Concat(e.Elements("Sort")) Select CType(Make(GetType(ISCRSort), s), ISCRSort))
        End Sub

        Private Function FieldsOf(ByVal kind As String) As Fields
            Return New Fields().AddAll(From x In Element.Elements(kind) Select CType(New Field(x, [Enum].Parse(GetType(CrFieldKindEnum), "crFieldKind" & kind)), ISCRField))
        End Function

        ''' <summary>The fields the report's field objects show.</summary>
        Public ReadOnly Property ResultFields As Fields
            Get
                Return New Fields().AddAll((From a In Document.ReportDefController.ReportDefinition.Areas.Items, s In a.Sections.Items,
                                            o In s.ReportObjects.Items.OfType(Of ReportDefModel.ISCRFieldObject)()
                                            Let f = Document.Find(o.DataSourceName) Where f IsNot Nothing Select f).Distinct())
            End Get
        End Property
    End Class

End Namespace
