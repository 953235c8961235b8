' Captures a Crystal line object's color, style, thickness, end section and extend-to-bottom flag,
' mapping color and style to names through helpers, and labels the line for display by its height.
Imports System.Text
Public Class RMLineObject
    Inherits RMRptObject
#Region "Class Member Declarations"
    Private _EnableExtendToBottomOfSection As Boolean
    Private _EndSectionName As String
    Private _LineColor As String
    Private _LineStyle As String
    Private _LineThickness As Integer
    Private _Right As String
    Private _Bottom As String
#End Region
#Region "Class Property Declarations"
    Public ReadOnly Property ExtendToBottomOfSection() As Boolean
        Get
            Return _EnableExtendToBottomOfSection
        End Get
    End Property
    Public ReadOnly Property EndSection() As String
        Get
            Return _EndSectionName
        End Get
    End Property
    Public ReadOnly Property LineColor() As String
        Get
            Return _LineColor
        End Get
    End Property
    Public ReadOnly Property LineStyle() As String
        Get
            Return _LineStyle
        End Get
    End Property
    Public ReadOnly Property LineThickness() As Integer
        Get
            Return _LineThickness
        End Get
    End Property
#End Region
#Region "Class Constructor"
    Public Sub New(ByVal crLineObject As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRLineObject, _
                   ByRef rptObjCounter As Integer, ByVal parentSection As RMSection, ByVal isDemo As Integer)
        MyBase.New(crLineObject, rptObjCounter, parentSection, isDemo)
        With crLineObject
            _EnableExtendToBottomOfSection = .EnableExtendToBottomOfSection
            _EndSectionName = .EndSectionName
            _LineColor = getColorName(.LineColor)
            _LineStyle = getLineStyle(.LineStyle)
            _LineThickness = .LineThickness
            _Right = .Right
            _Bottom = .Bottom
            ' Only a height of exactly 0 gives "Horizontal Line"; any other height, whatever its
            ' size, gives "Vertical Line". IIf evaluates both strings and returns Object, which is
            ' converted to String on assignment.
            _displayname = IIf(.Height = 0, "Horizontal Line", "Vertical Line")
        End With
    End Sub
#End Region
#Region "ToString method"
    ''' <summary>
    ''' Gives style, thickness and color in that order. Thickness is the raw integer, not converted
    ''' through Converter.toInches as picture sizes are, e.g. "Line Style = S, Line Thickness = 20,
    ''' Line Color = C".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        sb.Append("Line Style = ")
        sb.Append(_LineStyle)
        sb.Append(", Line Thickness = ")
        sb.Append(_LineThickness)
        sb.Append(", Line Color = ")
        sb.Append(_LineColor)
        Return sb.ToString
    End Function
#End Region
End Class
