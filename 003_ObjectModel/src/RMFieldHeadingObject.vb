''' <summary>
''' Turns a Crystal field heading object into paragraphs, one combined text and style flags. The
''' constructor wraps each source paragraph in RMParagraph and joins their texts with line feeds.
''' The first paragraph's alignment becomes the object's alignment. Every paragraph and element is
''' compared with the first paragraph's font and color to flag mixed formats. The joined text, with
''' line feeds turned into spaces, becomes the display name.
''' </summary>
Public Class RMFieldHeadingObject
    Inherits RMRptObject
#Region "Class Member Declarations"
    Private _FieldObjectName As String
    Private _FontColor As RMFontColor
    Private _Paragraphs As New List(Of RMParagraph)
    Private _Text As String
    Private _name As String
    Private _TextFormat As RMTextFormat
    Private _indentAndSpacing As RMIndentAndSpacingFormat
    Private _alignment As String
    ''' <summary>
    ''' Set when a paragraph's alignment differs from the first paragraph's, or when any element's
    ''' font or color differs from the first paragraph's, field elements included.
    ''' </summary>
    Private _containsMultipleFonts As Boolean
    Private _containsEmbeddedField As Boolean
    ''' <summary>
    ''' Like _containsMultipleFonts but counting only elements with no resolved field, so differing
    ''' formats on embedded fields alone leave it False.
    ''' </summary>
    Private _containsMultipleTextFonts As Boolean
#End Region
#Region "Class Property Declarations"
    Public ReadOnly Property FieldObjectName() As String
        Get
            Return _FieldObjectName
        End Get
    End Property
    Public ReadOnly Property FontColor() As RMFontColor
        Get
            Return _FontColor
        End Get
    End Property
    Public ReadOnly Property Paragraphs() As List(Of RMParagraph)
        Get
            Return _Paragraphs
        End Get
    End Property
    Public ReadOnly Property Text() As String
        Get
            Return _Text
        End Get
    End Property
    Public ReadOnly Property textFormat() As RMTextFormat
        Get
            Return _TextFormat
        End Get
    End Property
    Public ReadOnly Property indentAndSpacing() As RMIndentAndSpacingFormat
        Get
            Return _indentAndSpacing
        End Get
    End Property
    Public ReadOnly Property alignment() As String
        Get
            Return _alignment
        End Get
    End Property
    Public Overrides ReadOnly Property name() As String
        Get
            Return _name
        End Get
    End Property
    Public ReadOnly Property ContainsMultipleFonts As Boolean
        Get
            Return _containsMultipleFonts
        End Get
    End Property
    Public ReadOnly Property ContainsEmbeddedField As Boolean
        Get
            Return _containsEmbeddedField
        End Get
    End Property
    Public ReadOnly Property ContainsMultipleTextFonts As Boolean
        Get
            Return _containsMultipleTextFonts
        End Get
    End Property
#End Region
#Region "Class Constructor"
    Public Sub New(ByVal crFieldHeadingObject As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldHeadingObject, _
                   ByRef rptObjCounter As Integer, ByVal parentSection As RMSection, ByVal isDemo As Integer)
        MyBase.New(crFieldHeadingObject, rptObjCounter, parentSection, isDemo)
        With crFieldHeadingObject
            _FieldObjectName = .FieldObjectName
            _FontColor = New RMFontColor(.FontColor)
            Dim p As RMParagraph = Nothing
            For i As Integer = 0 To .Paragraphs.Count - 1
                p = New RMParagraph(.Paragraphs(i), parentSection)
                _Paragraphs.Add(p)
                _Text &= p.Text & vbLf 'need to do this for paraelement for section printing
                ' Or-accumulates, so one paragraph with an embedded field is enough to flag the
                ' whole heading.
                _containsEmbeddedField = _containsEmbeddedField Or p.ContainsEmbeddedField
            Next

            ' Indexing the first paragraph needs at least one; with no paragraphs this throws
            ' ArgumentOutOfRangeException.
            Dim _firstPalignment As String = _Paragraphs(0).Alignment
            _alignment = _firstPalignment
            Dim _firstPfontColor As String = _Paragraphs(0).FontColor.Color
            Dim _firstPfont As RMFont = _Paragraphs(0).FontColor.Font
            ' An alignment mismatch ends the whole scan before that paragraph's elements are
            ' checked, so _containsMultipleTextFonts can stay False even if later elements differ.
            For Each para As RMParagraph In _Paragraphs
                If Not para.Alignment.Equals(_firstPalignment) Then 'Check for alignment differences between paragraphs
                    _containsMultipleFonts = True
                    Exit For
                End If

                ' Font comparison goes through RMFont.Equals, which ignores the font name, so
                ' elements that differ only by face name count as the same format.
                For Each pe As RMParagraphElement In para.ParagraphElements
                    If (Not pe.FontColor.Font.Equals(_firstPfont)) Or (Not pe.FontColor.Color.Equals(_firstPfontColor)) Then 'Check for font & color differences between paragraph elements
                        _containsMultipleFonts = True
                    End If
                    If pe.Field Is Nothing AndAlso ((Not pe.FontColor.Font.Equals(_firstPfont)) Or (Not pe.FontColor.Color.Equals(_firstPfontColor))) Then
                        _containsMultipleTextFonts = True
                    End If
                Next
                ' With both flags set nothing more can change, so the scan stops early.
                If _containsMultipleFonts And _containsMultipleTextFonts Then
                    Exit For
                End If
            Next
            'remove last "\n" , it affects section generation
            _Text = _Text.TrimEnd(vbLf)
            _name = .Name
            ' Example: paragraphs "A" and "B" give "A\nB\n", trimmed to "A\nB", so the display
            ' name is "A B"; trailing empty paragraphs vanish as well, because TrimEnd strips
            ' every trailing line feed.
            _displayname = _Text.Replace(vbLf, " ")
            _TextFormat = New RMTextFormat(.MaxNumberOfLines, .ReadingOrder, alignment)
            _conditionalFormulas.AddRange(_FontColor.ConditionalFormulas)
        End With
    End Sub
#End Region
End Class
