''' <summary>
''' Bundles a font, a color name and the color's conditional formulas read from a Crystal font
''' color; the report objects copy these formulas into their own lists.
''' </summary>
Public Class RMFontColor
#Region "Class Member Declarations"
    Private _className As String
    Private _color As String
    Private _font As RMFont
    Private _conditionalFormulas As New List(Of RMConditionalFormula)
#End Region
#Region "Class Property Declarations"
    Public ReadOnly Property ClassName() As String
        Get
            Return _className
        End Get
    End Property
    Public ReadOnly Property Color() As String
        Get
            Return _color
        End Get
    End Property
    Public ReadOnly Property Font() As RMFont
        Get
            Return _font
        End Get
    End Property
    Public ReadOnly Property ConditionalFormulas() As List(Of RMConditionalFormula)
        Get
            Return _conditionalFormulas
        End Get
    End Property
#End Region
#Region "Class Constructor"
    Public Sub New(ByVal color As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFontColor)
        With color
            _className = .ClassName
            _color = getColorName(.Color)
            ' Replaces the list created at declaration with the one getColorConditionalFormulas
            ' returns.
            _conditionalFormulas = getColorConditionalFormulas(.ConditionFormulas)
            _font = New RMFont(.Font)
        End With
    End Sub
#End Region
#Region "ToString method"
    Public Overrides Function ToString() As String
        ' Font text first, then the color, e.g. "Name = F, Size = 10, Color = " followed by the
        ' mapped color name.
        Return Font.ToString & ", Color = " & _color
    End Function
#End Region
End Class
