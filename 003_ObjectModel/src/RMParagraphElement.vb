''' <summary>
''' Reads one Crystal paragraph element, keeping its font color and kind. It derives display text by
''' kind: a field reference shown in braces, literal text, or empty text for page numbers and null
''' elements.
''' </summary>
Public Class RMParagraphElement
#Region "Class Member Declarations"
    Private _ClassName As String
    Private _FontColor As RMFontColor
    Private _Kind As String
    ''' <summary>
    ''' Stays Nothing for every kind except a field element whose data source getField resolved.
    ''' </summary>
    Private _field As RMField = Nothing
    Private _text As String
#End Region
#Region "Class Property Declarations"
    Public ReadOnly Property FontColor() As RMFontColor
        Get
            Return _FontColor
        End Get
    End Property
    Public ReadOnly Property Kind() As String
        Get
            Return _Kind
        End Get
    End Property
    Public ReadOnly Property text() As String
        Get
            Return _text
        End Get
    End Property
    Public ReadOnly Property Field As RMField
        Get
            Return _field
        End Get
    End Property
#End Region
#Region "Class Constructor"
    Public Sub New(ByVal crParagraphElement As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRParagraphElement, _
                   ByVal parentSection As RMSection)
        Dim f As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRParagraphFieldElement
        Dim t As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRParagraphTextElement
        With crParagraphElement
            _ClassName = .ClassName
            _FontColor = New RMFontColor(.FontColor)
            _Kind = getParagraphElementKind(.Kind)
            ' Branches on the raw Crystal kind, not the mapped _Kind string; a kind not listed
            ' here leaves _text as Nothing.
            Select Case .Kind
                Case CrystalDecisions.ReportAppServer.ReportDefModel.CrParagraphElementKindEnum.crParagraphElementKindField
                    ' Implicit conversion to the field-element interface, attempted only when the
                    ' kind says the element is a field.
                    f = crParagraphElement
                    _field = parentSection.Parent.Parent.getField(f.DataSource)
                    If _field IsNot Nothing Then
                        ' A field whose display name is Amount yields "{Amount}"; an unresolved
                        ' data source gives an empty string.
                        _text = "{" & Field.DisplayName & "}"
                    Else
                        _text = ""
                    End If
                Case CrystalDecisions.ReportAppServer.ReportDefModel.CrParagraphElementKindEnum.crParagraphElementKindText
                    t = crParagraphElement
                    _text = t.Text
                Case CrystalDecisions.ReportAppServer.ReportDefModel.CrParagraphElementKindEnum.crParagraphElementKindPageNumber
                    _text = ""
                Case CrystalDecisions.ReportAppServer.ReportDefModel.CrParagraphElementKindEnum.crParagraphElementKindNull
                    _text = ""
            End Select
        End With
    End Sub
#End Region
#Region "ToString method"
    Public Overrides Function ToString() As String
        ' No separator is placed between the kind and the font text, so the two run together.
        Return "Kind = " & _Kind & _
                FontColor.ToString
    End Function
#End Region
End Class
