''' <summary>
''' Captures a Crystal Reports chart object as read-only values. The RMRptObject base constructor
''' records the common object data first. The constructor then turns the chart type, report area and
''' style type into strings through helper lookups. It copies the title, subtitle and footnote texts
''' with their fonts wrapped in RMFontColor. Each condition and data field of the chart definition
''' is resolved to an RMField through getField on the parent section's Parent.Parent. Nothing in the
''' class changes these values after construction, and ToString flattens the scalar values into one
''' descriptive line.
''' </summary>
Public Class RMChartObject
    Inherits RMRptObject
#Region "Class Member Declarations"
    Private _ChartType As String
    Private _ChartGroupIndex As Integer
    Private _ChartReportArea As String
    Private _Footnote As String
    Private _FootnoteFont As RMFontColor
    Private _Subtitle As String
    Private _SubtitleFont As RMFontColor
    Private _Title As String
    Private _TitleFont As RMFontColor
    Private _StyleType As String
    ''' <summary>
    ''' Filled in chart-definition order by the constructor; each entry is whatever getField returns
    ''' for that field, and Nothing entries are not filtered out.
    ''' </summary>
    Private _ConditionFields As New List(Of RMField)
    Private _DataFields As New List(Of RMField)
#End Region
#Region "Class Property Declarations"
    Public ReadOnly Property ChartType() As String
        Get
            Return _ChartType
        End Get
    End Property
    Public ReadOnly Property ChartGroupIndex() As Integer
        Get
            Return _ChartGroupIndex
        End Get
    End Property
    Public ReadOnly Property ChartReportArea() As String
        Get
            Return _ChartReportArea
        End Get
    End Property
    Public ReadOnly Property Footnote() As String
        Get
            Return _Footnote
        End Get
    End Property
    Public ReadOnly Property FootnoteFont() As RMFontColor
        Get
            Return _FootnoteFont
        End Get
    End Property
    Public ReadOnly Property Subtitle() As String
        Get
            Return _Subtitle
        End Get
    End Property
    Public ReadOnly Property SubtitleFont() As RMFontColor
        Get
            Return _SubtitleFont
        End Get
    End Property
    Public ReadOnly Property Title() As String
        Get
            Return _Title
        End Get
    End Property
    Public ReadOnly Property TitleFont() As RMFontColor
        Get
            Return _TitleFont
        End Get
    End Property
    Public ReadOnly Property StyleType() As String
        Get
            Return _StyleType
        End Get
    End Property
    ''' <summary>
    ''' Returns the list itself rather than a copy, so a caller that adds or removes entries changes
    ''' this chart's fields too.
    ''' </summary>
    Public ReadOnly Property ConditionFields() As List(Of RMField)
        Get
            Return _ConditionFields
        End Get
    End Property
    Public ReadOnly Property DataFields() As List(Of RMField)
        Get
            Return _DataFields
        End Get
    End Property
#End Region
#Region "Class Constructor"
    Public Sub New(ByVal crChartObject As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRChartObject, _
                   ByRef rptObjCounter As Integer, ByVal parentSection As RMSection, ByVal isDemo As Integer)
        ' The base constructor must run first and receives rptObjCounter by reference, so any
        ' change it makes to the counter reaches this constructor's caller.
        MyBase.New(crChartObject, rptObjCounter, parentSection, isDemo)
        With crChartObject
            ' Enum-valued settings (chart type here, report area and style type below) are kept
            ' only as the strings their get* helpers return, so the raw Crystal values are not
            ' available afterwards.
            _ChartType = getChartType(.ChartDefinition.ChartType)
            For i As Integer = 0 To .ChartDefinition.ConditionFields.Count - 1
                _ConditionFields.Add(parentSection.Parent.Parent.getField(.ChartDefinition.ConditionFields(i)))
            Next
            For i As Integer = 0 To .ChartDefinition.DataFields.Count - 1
                _DataFields.Add(parentSection.Parent.Parent.getField(.ChartDefinition.DataFields(i)))
            Next
            _ChartGroupIndex = .ChartGroupIndex
            _ChartReportArea = getAreaKind(.ChartReportArea)
            _Footnote = .ChartStyle.TextOptions.Footnote
            _FootnoteFont = New RMFontColor(.ChartStyle.TextOptions.FootnoteFont)
            _Subtitle = .ChartStyle.TextOptions.Subtitle
            _SubtitleFont = New RMFontColor(.ChartStyle.TextOptions.SubtitleFont)
            _Title = .ChartStyle.TextOptions.Title
            _TitleFont = New RMFontColor(.ChartStyle.TextOptions.TitleFont)
            _StyleType = getChartStyleType(.ChartStyle.Type)
        End With
    End Sub
#End Region
#Region "ToString method"
    ''' <summary>
    ''' Lists every scalar setting in a fixed order, with each font rendered by
    ''' RMFontColor.ToString; the condition and data field lists are not included.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "Chart Type = " & _ChartType & _
                ", Chart Group Index = " & _ChartGroupIndex & _
                ", Chart Report Area = " & _ChartReportArea & _
                ", Footnote = " & _Footnote & _
                ", Footnote Font = " & _FootnoteFont.ToString & _
                ", Subtitle = " & _Subtitle & _
                ", Subtitle Font = " & _SubtitleFont.ToString & _
                ", Title = " & _Title & _
                ", Title Font = " & _TitleFont.ToString & _
                ", Style Type = " & _StyleType
    End Function
#End Region
End Class
