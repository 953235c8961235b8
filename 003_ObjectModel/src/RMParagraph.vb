''' <summary>
''' Converts one Crystal paragraph into its alignment, reading order, indent and spacing, tab stops
''' and elements. Each element is built as an RMParagraphElement, and their texts are joined into
''' the paragraph text. A flag records whether any element resolved to a report field, and
''' RMFieldHeadingObject combines that flag across paragraphs.
''' </summary>
Public Class RMParagraph
#Region "Class Member Declarations"
    Private _Alignment As String
    Private _ClassName As String
    Private _FontColor As RMFontColor
    Private _IndentAndSpacingFormat As RMIndentAndSpacingFormat
    Private _ParagraphElements As New List(Of RMParagraphElement)
    Private _ReadingOrder As String
    Private _TabStops As New List(Of RMTabStop)
    Private _Text As String
    ''' <summary>
    ''' True only when some element's Field is not Nothing; a field element whose lookup failed does
    ''' not count.
    ''' </summary>
    Private _containsEmbeddedField As Boolean
#End Region
#Region "Class Property Declarations"
    Public ReadOnly Property Alignment() As String
        Get
            Return _Alignment
        End Get
    End Property
    Public ReadOnly Property ClassName() As String
        Get
            Return _ClassName
        End Get
    End Property
    Public ReadOnly Property FontColor() As RMFontColor
        Get
            Return _FontColor
        End Get
    End Property
    Public ReadOnly Property IndentAndSpacingFormat() As RMIndentAndSpacingFormat
        Get
            Return _IndentAndSpacingFormat
        End Get
    End Property
    Public ReadOnly Property ParagraphElements() As List(Of RMParagraphElement)
        Get
            Return _ParagraphElements
        End Get
    End Property
    Public ReadOnly Property ReadingOrder() As String
        Get
            Return _ReadingOrder
        End Get
    End Property
    Public ReadOnly Property TabStops() As List(Of RMTabStop)
        Get
            Return _TabStops
        End Get
    End Property
    Public ReadOnly Property Text() As String
        Get
            Return _Text
        End Get
    End Property
    Public ReadOnly Property ContainsEmbeddedField() As Boolean
        Get
            Return _containsEmbeddedField
        End Get
    End Property
#End Region
#Region "Class Constructor"
    Public Sub New(ByVal crParagraph As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRParagraph, _
                   ByVal parentSection As RMSection)
        With crParagraph
            _Alignment = getAlignmentType(.Alignment)
            _ClassName = .ClassName
            _FontColor = New RMFontColor(.FontColor)
            _IndentAndSpacingFormat = New RMIndentAndSpacingFormat(.IndentAndSpacingFormat)
            Dim pe As RMParagraphElement
            For i As Integer = 0 To .ParagraphElements.Count - 1
                pe = New RMParagraphElement(.ParagraphElements(i), parentSection)
                _ParagraphElements.Add(pe)
                If pe.Field IsNot Nothing Then
                    _containsEmbeddedField = True
                End If
                ' Index i matches the element just added because exactly one is added per pass.
                ' _Text starts as Nothing and & treats it as empty, so with no elements Text stays
                ' Nothing rather than an empty string.
                _Text = _Text & _ParagraphElements(i).text
            Next

            _ReadingOrder = getReadingOrder(.ReadingOrder)
            For i As Integer = 0 To .TabStops.Count - 1
                _TabStops.Add(New RMTabStop(.TabStops(i)))
            Next
        End With
    End Sub
#End Region
#Region "ToString method"
    ''' <summary>
    ''' Example: elements "Total " and "{Amount}" give "(Total {Amount}) - Alignment = A,
    ''' ReadingOrder = R, " with the trailing separator kept.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sRetVal As String = "(" & _Text & ") - "
        sRetVal &= "Alignment = " & _Alignment
        sRetVal &= ", ReadingOrder = " & _ReadingOrder
        sRetVal &= ", "
        Return sRetVal
    End Function
#End Region
End Class
