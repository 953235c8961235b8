''' <summary>
''' Describes a Crystal field object. The constructor copies its data source name, formats and value
''' type, and resolves the matching RMField through getField on the parent section's Parent.Parent.
''' It takes the name and display name from that field. It gathers every conditional formula from
''' the font color and each format part into the base object's list.
''' </summary>
Public Class RMFieldObject
    Inherits RMRptObject
#Region "Class Member Declarations"
    Private _Name As String
    Private _DataSourceName As String
    Private _FieldFormat As RMFieldFormat
    Private _FieldValueType As String
    Private _CRFieldValueType As Integer
    Private _FontColor As RMFontColor
    Private _field As RMField
#End Region
#Region "Class Property Declarations"
    Public ReadOnly Property DataSourceName() As String
        Get
            Return _DataSourceName
        End Get
    End Property
    Public ReadOnly Property FieldFormat() As RMFieldFormat
        Get
            Return _FieldFormat
        End Get
    End Property
    Public ReadOnly Property FieldValueType() As String
        Get
            Return _FieldValueType
        End Get
    End Property
    Public ReadOnly Property FontColor() As RMFontColor
        Get
            Return _FontColor
        End Get
    End Property
    ''' <summary>
    ''' The only writable property; setting it does not update FieldValueType, which keeps the
    ''' string mapped at construction.
    ''' </summary>
    Public Property CRFieldValueType() As Integer
        Get
            Return _CRFieldValueType
        End Get
        Set(ByVal value As Integer)
            _CRFieldValueType = value
        End Set
    End Property
    Public ReadOnly Property Field As RMField
        Get
            Return _field
        End Get
    End Property
    Public Overrides ReadOnly Property name() As String
        Get
            Return _Name
        End Get
    End Property
#End Region
#Region "Class Constructor"
    Public Sub New(ByVal crFieldObject As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldObject, _
                   ByRef rptObjCounter As Integer, ByVal parentSection As RMSection, ByVal isDemo As Integer)
        MyBase.New(crFieldObject, rptObjCounter, parentSection, isDemo)
        With crFieldObject
            _DataSourceName = .DataSourceName
            _FieldFormat = New RMFieldFormat(.FieldFormat)
            _CRFieldValueType = .FieldValueType
            _FieldValueType = getFieldType(.FieldValueType)
            _FontColor = New RMFontColor(.FontColor)
            ' Name and display name come from the resolved field rather than from the Crystal
            ' object; if getField returns Nothing the next line throws NullReferenceException.
            _field = parentSection.Parent.Parent.getField(crFieldObject)
            _displayname = _field.DisplayName
            _Name = _field.name
            ' Formulas are appended in a fixed order: font color, then the boolean, common, date,
            ' date-time, numeric and time formats.
            _conditionalFormulas.AddRange(_FontColor.ConditionalFormulas)
            _conditionalFormulas.AddRange(_FieldFormat.BooleanFormat.conditionalFormulas)
            _conditionalFormulas.AddRange(_FieldFormat.CommonFormat.ConditionFormulas)
            _conditionalFormulas.AddRange(_FieldFormat.DateFormat.ConditionFormulas)
            _conditionalFormulas.AddRange(_FieldFormat.DateTimeFormat.ConditionFormulas)
            _conditionalFormulas.AddRange(_FieldFormat.NumericFormat.ConditionFormulas)
            _conditionalFormulas.AddRange(_FieldFormat.TimeFormat.ConditionFormulas)
        End With
    End Sub
#End Region
End Class
