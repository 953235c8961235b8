Imports CrystalDecisions.ReportAppServer.ReportDefModel

Public Class RMTextObject
    Inherits RMRptObject

    Private _fontColor As RMFontColor
    Private _name As String
    Private _containsMultipleFonts As Boolean
    Private _containsEmbeddedField As Boolean
    Private _containsMultipleTextFonts As Boolean
    Private _text As String
    Private _paragraphs As New List(Of RMParagraph)
    Private _textFormat As RMTextFormat

    ''' <summary>
    ''' Needs at least one paragraph, because the first paragraph is read unguarded below; an empty
    ''' collection throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub New(ByVal crTextObject As ISCRTextObject, ByRef rptObjCounter As Integer, ByVal parentSection As RMSection, isDemo As Integer)
        MyBase.New(crTextObject, rptObjCounter, parentSection, isDemo)

        Dim defTabStopsListString As String = Nothing

        With crTextObject
            _fontColor = New RMFontColor(.FontColor)

            Dim tmpPara As RMParagraph = Nothing
            'assign text
            'In Crystal Reports, if a text object has paragraphs:
            ' Paragraph.Text = "some text \n"
            ' the \n is an escape char in CR
            For i As Integer = 0 To .Paragraphs.Count - 1
                tmpPara = New RMParagraph(.Paragraphs.Item(i), parentSection)
                _paragraphs.Add(tmpPara)
                ' Every paragraph, the last included, is followed by vbLf. For example, paragraphs
                ' "A" and "B" give "A" & vbLf & "B" & vbLf.
                _text = _text & tmpPara.Text & vbLf
                _containsEmbeddedField = _containsEmbeddedField Or tmpPara.ContainsEmbeddedField
            Next

            'see if the font size/alignment is mixed inside of this text object
            Dim firstAlignment As String = _paragraphs(0).Alignment
            Dim firstColor As String = _paragraphs.Item(0).FontColor.Color
            Dim firstFont As RMFont = _paragraphs.Item(0).FontColor.Font
            'If the text object contains at least 4 paragraphs, then pass rule if
            'the first 3 paragraphs meets the requirements we specified
            Dim paraCount As Integer = _paragraphs.Count
            ' isDemo is an Integer, so And is bitwise here. True becomes -1, and the limit applies
            ' for any nonzero isDemo when there are more than 3 paragraphs.
            If isDemo And paraCount > 3 Then
                paraCount = 3
            End If
            For i As Integer = 0 To paraCount - 1
                Dim para As RMParagraph = _paragraphs(i)
                ' An alignment mismatch exits before the element checks, so
                ' _containsMultipleTextFonts can stay False for that object.
                If Not para.Alignment.Equals(firstAlignment) Then
                    _containsMultipleFonts = True
                    Exit For
                End If
                For Each pEl As RMParagraphElement In para.ParagraphElements
                    ' This check includes field elements; the one below looks only at elements
                    ' without a field.
                    If Not pEl.FontColor.Font.Equals(firstFont) Or Not pEl.FontColor.Color.Equals(firstColor) Then
                        _containsMultipleFonts = True
                    End If
                    If pEl.Field Is Nothing Then
                        If Not pEl.FontColor.Font.Equals(firstFont) Or Not pEl.FontColor.Color.Equals(firstColor) Then
                            _containsMultipleTextFonts = True
                        End If
                    End If
                Next
                ' Once both flags are set nothing more can change, so the scan stops.
                If _containsMultipleFonts And ContainsMultipleTextFonts Then Exit For
            Next

            _name = .Name

            'display name gets rid of linefeeds, and is used 
            'in user interface that displays names of report objects (tree viewer, property view)
            _displayName = _text.TrimEnd(vbLf).Replace(vbLf, " ")

            _textFormat = New RMTextFormat(.MaxNumberOfLines, .ReadingOrder, defTabStopsListString)


            ' Font color formulas come after the format and border formulas added by the base
            ' constructor.
            _conditionalFormulas.AddRange(_fontColor.ConditionalFormulas)
        End With
    End Sub

#Region "public interface"
    Public ReadOnly Property fontColor() As RMFontColor
        Get
            Return _fontColor
        End Get
    End Property

    Public ReadOnly Property text() As String
        Get
            Return _text
        End Get
    End Property

    ''' <summary>
    ''' array of paragraphs
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property paragraphs() As List(Of RMParagraph)
        Get
            Return _paragraphs
        End Get
    End Property

    Public Overrides ReadOnly Property name() As String
        Get
            Return _name
        End Get
    End Property


    Public ReadOnly Property textFormat() As RMTextFormat
        Get
            Return _textFormat
        End Get
    End Property
    Public ReadOnly Property ContainsMultipleFonts() As Boolean
        Get
            Return _containsMultipleFonts
        End Get
    End Property
    Public ReadOnly Property ContainsEmbeddedField() As Boolean
        Get
            Return _containsEmbeddedField
        End Get
    End Property

    Public ReadOnly Property ContainsMultipleTextFonts() As Boolean
        Get
            Return _containsMultipleTextFonts
        End Get
    End Property


#End Region


End Class
