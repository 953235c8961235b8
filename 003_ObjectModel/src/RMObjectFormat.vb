' Converts the general formatting of a Crystal Reports report object into text fields. This covers
' growth, page-break and keep-together flags, suppression, alignment, hyperlink, rotation, tooltip
' and CSS class. In the constructor, LookupHelper maps the enumerated values to text and
' ConditionalFormulaHelper converts the condition formulas; everything is read-only after that.
' ToString always shows the flags and alignment and adds the optional parts only when they are
' set.
Option Explicit On
Imports CrystalDecisions.ReportAppServer


Public Class RMObjectFormat
    Inherits RMBaseObject

    Private _ClassName As String
    ''' <summary>
    ''' The New list is replaced in the constructor by the one ConditionalFormulaHelper returns.
    ''' </summary>
    Private _ConditionFormulas As New List(Of RMConditionalFormula)

    Private _CssClass As String
    Private _EnableCanGrow As Boolean
    Private _EnableCloseAtPageBreak As Boolean
    Private _EnableKeepTogether As Boolean
    Private _EnableSuppress As Boolean
    Private _HorizontalAlignment As String
    Private _HyperlinkText As String
    Private _HyperlinkType As String
    Private _TextRotationAngle As String
    Private _ToolTipText As String


    Public Sub New(ByVal crObjectFormat As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRObjectFormat)
      With crObjectFormat
        _ClassName = .ClassName
        _ConditionFormulas = ConditionalFormulaHelper.getObjectFormatConditionalFormulas(.ConditionFormulas)
        _CssClass = .CssClass
        _EnableCanGrow = .EnableCanGrow
        _EnableCloseAtPageBreak = .EnableCloseAtPageBreak
        _EnableKeepTogether = .EnableKeepTogether
        _EnableSuppress = .EnableSuppress
        _HorizontalAlignment = LookupHelper.getAlignmentType(.HorizontalAlignment)
        _HyperlinkText = .HyperlinkText
        _HyperlinkType = LookupHelper.getHyperlinkType(.HyperlinkType)
        _TextRotationAngle = LookupHelper.getTextRotationAngle(.TextRotationAngle)
        _ToolTipText = .ToolTipText
      End With
    End Sub

    ''' <summary>
    ''' Parts appear in this order: Can Grow, then the optional Css Class, then close-at-page-break,
    ''' keep-together, suppress and alignment. The optional hyperlink, rotation and tooltip parts
    ''' come last.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim returnString As String
        returnString = "Can Grow = " & _EnableCanGrow

      ' hasValue decides whether the CSS class is added. The same test guards the hyperlink and
      ' tooltip parts below.
      If hasValue(_CssClass) Then
        returnString = returnString & ", Css Class = " & _CssClass
      End If

      returnString = returnString & ", Close at Page Break = " & _EnableCloseAtPageBreak & _
        ", Keep Together = " & _EnableKeepTogether & _
        ", Suppress = " & _EnableSuppress & _
        ", Horizontal Alignment = " & _HorizontalAlignment

      ' Hyperlink type is shown only together with hyperlink text. A type that has no text is left
      ' out.
      If hasValue(_HyperlinkText) Then
        returnString = returnString & ", Hyperlink Text = " & _HyperlinkText
        returnString = returnString & ", Hyperlink Type = " & _HyperlinkType
      End If

      ' Option Strict is off in this file, so the rotation text is converted to a number for this
      ' comparison. An angle equal to 0 is left out. Text "90" adds ", Text Rotation Angle = 90".
      If _TextRotationAngle <> 0 Then returnString = returnString & ", Text Rotation Angle = " & _TextRotationAngle

      If hasValue(_ToolTipText) Then returnString = returnString & ", ToolTip Text = " & _ToolTipText

      Return returnString

    End Function

    Public ReadOnly Property ClassName() As String
        Get
            Return _ClassName
        End Get
    End Property

    Public ReadOnly Property ConditionFormulas() As List(Of RMConditionalFormula)
        Get
            Return _ConditionFormulas
        End Get
    End Property

    Public ReadOnly Property CssClass() As String
        Get
            Return _CssClass
        End Get
    End Property

    Public ReadOnly Property EnableCanGrow() As Boolean
        Get
            Return _EnableCanGrow
        End Get
    End Property


    Public ReadOnly Property EnableCloseAtPageBreak() As Boolean
        Get
            Return _EnableCloseAtPageBreak
        End Get

    End Property


    Public ReadOnly Property EnableKeepTogether() As Boolean
        Get
            Return _EnableKeepTogether
        End Get
    End Property


    Public ReadOnly Property EnableSuppress() As Boolean
        Get
            Return _EnableSuppress
        End Get
    End Property


    Public ReadOnly Property HorizontalAlignment() As String
        Get
            Return _HorizontalAlignment
        End Get
    End Property


    Public ReadOnly Property HyperlinkText() As String
        Get
            Return _HyperlinkText
        End Get
    End Property

    Public ReadOnly Property HyperlinkType() As String
        Get
            Return _HyperlinkType
        End Get
    End Property

    Public ReadOnly Property TextRotationAngle() As String
        Get
            Return _TextRotationAngle
        End Get
    End Property

    Public ReadOnly Property ToolTipText() As String
        Get
            Return _ToolTipText
        End Get
    End Property

End Class
