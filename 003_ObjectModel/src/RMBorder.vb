' Turns a Crystal Reports border into display strings when constructed. Colors go through
' Converter.getColorName and each side's line style through LookupHelper.getLineStyle. Right after
' that, a combined BorderStyle summary is derived from the four converted side styles. ToString
' builds a similar summary that adds color, tight-horizontal and drop-shadow detail. Every
' property is read-only, so values do not change after construction.
Option Explicit On
Option Strict On
Imports CrystalDecisions.ReportAppServer

Public Class RMBorder

    Private _BackgroundColor As String
    Private _BorderColor As String
    Private _BottomLineStyle As String
    Private _ClassName As String
    Private _EnableTightHorizontal As Boolean
    Private _HasDropShadow As Boolean
    Private _LeftLineStyle As String
    Private _RightLineStyle As String
    Private _TopLineStyle As String
    Private _BorderStyle As String
    ''' <summary>
    ''' The New list is replaced in the constructor by the list ConditionalFormulaHelper builds from
    ''' the border's condition formulas.
    ''' </summary>
    Dim _conditionFormulas As New List(Of RMConditionalFormula)

    Public Sub New(ByVal crBorder As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRBorder)
      With crBorder
        _BackgroundColor = Converter.getColorName(.BackgroundColor)
        _BorderColor = Converter.getColorName(.BorderColor)
        _BottomLineStyle = LookupHelper.getLineStyle(.BottomLineStyle)
        _ClassName = .ClassName
        _EnableTightHorizontal = .EnableTightHorizontal
        _HasDropShadow = .HasDropShadow
        _LeftLineStyle = LookupHelper.getLineStyle(.LeftLineStyle)
        _RightLineStyle = LookupHelper.getLineStyle(.RightLineStyle)
        _TopLineStyle = LookupHelper.getLineStyle(.TopLineStyle)
        ' This call must come after all four side styles are assigned, because it combines those
        ' converted strings rather than the raw source values.
        _BorderStyle = getBorderStyle(_LeftLineStyle, _TopLineStyle, _RightLineStyle, _BottomLineStyle)
        _conditionFormulas = ConditionalFormulaHelper.getBorderConditionalFormulas(.ConditionFormulas)
      End With
    End Sub

    ''' <summary>
    ''' Collapses four side styles into one label. All four "Single" gives "Single". All four
    ''' "None", or all four empty, gives "None". Left "Single" with the other three "None" gives
    ''' "Left=Single, Right=None, Top=None, Bottom=None".
    ''' </summary>
    Private Function getBorderStyle(ByVal LeftBorder As String, ByVal TopBorder As String, ByVal RightBorder As String, ByVal BottomBorder As String) As String

        If LeftBorder = RightBorder And LeftBorder = TopBorder And LeftBorder = BottomBorder Then
            If LeftBorder = "None" Or LeftBorder = "" Then
                getBorderStyle = "None"
            Else
                getBorderStyle = LeftBorder
            End If
        Else
            getBorderStyle = "Left=" & LeftBorder & ", Right=" & RightBorder & ", Top=" & TopBorder & ", Bottom=" & BottomBorder
        End If


    End Function

    ''' <summary>
    ''' Applies the same collapse as getBorderStyle, but the no-border test matches "No Line" or
    ''' empty. The mixed case also lists border color, EnableTightHorizontal and HasDropShadow, and
    ''' the Booleans print as True or False.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim returnString As String

        If _LeftLineStyle = _RightLineStyle And _LeftLineStyle = _TopLineStyle And _LeftLineStyle = _BottomLineStyle Then
            If _LeftLineStyle.Equals("No Line") Or _LeftLineStyle = "" Then
                returnString = "None"
            Else
                returnString = _LeftLineStyle
            End If
        Else
            returnString = "Left=" & _LeftLineStyle & ", Right=" & _RightLineStyle & ", Top=" & _TopLineStyle & ", Bottom=" & _BottomLineStyle & ", color = " & _BorderColor & ", EnableTightHorizontal = " & _EnableTightHorizontal & ", HasDropShadow = " & _HasDropShadow
        End If

        ' This runs for both branches. It is skipped only when the background color name equals
        ' "None". For example, a uniform "Single" border with a colored background becomes
        ' "Single, Background color = " followed by that color name.
        If Not _BackgroundColor.Equals("None") Then returnString = returnString & ", Background color = " & _BackgroundColor

        Return returnString

    End Function

    Public ReadOnly Property BackgroundColor() As String
        Get
            Return _BackgroundColor
        End Get
    End Property

    Public ReadOnly Property BorderColor() As String
        Get
            Return _BorderColor
        End Get
    End Property

    Public ReadOnly Property BottomLineStyle() As String
        Get
            Return _BottomLineStyle
        End Get
    End Property

    Public ReadOnly Property ClassName() As String
        Get
            Return _ClassName
        End Get
    End Property

    Public ReadOnly Property EnableTightHorizontal() As Boolean
        Get
            Return _EnableTightHorizontal
        End Get
    End Property

    Public ReadOnly Property HasDropShadow() As Boolean
        Get
            Return _HasDropShadow
        End Get
    End Property

    Public ReadOnly Property LeftLineStyle() As String
        Get
            Return _LeftLineStyle
        End Get
    End Property

    Public ReadOnly Property RightLineStyle() As String
        Get
            Return _RightLineStyle
        End Get
    End Property

    Public ReadOnly Property TopLineStyle() As String
        Get
            Return _TopLineStyle
        End Get
    End Property

    Public ReadOnly Property conditionFormulas() As List(Of RMConditionalFormula)
        Get
            Return _conditionFormulas
        End Get
    End Property

    Public ReadOnly Property BorderStyle() As String
        Get
            Return _BorderStyle
        End Get
    End Property

End Class
