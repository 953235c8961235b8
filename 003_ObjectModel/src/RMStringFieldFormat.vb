' Describes how a Crystal Reports string field is laid out. Character spacing and word wrap are
' copied, and the text format enum is mapped by LookupHelper.getTextFormat. Indent and spacing go
' into an RMIndentAndSpacingFormat, while the line limit and reading order go into an
' RMTextFormat.
Option Explicit On
Option Strict On
Imports CrystalDecisions.ReportAppServer


Public Class RMStringFieldFormat
    Private _CharacterSpacing As Integer
    Private _EnableWordWrap As Boolean
    Private _IndentAndSpacingFormat As RMIndentAndSpacingFormat
    Private _TextFormatting As String
    Private _TextFormat As RMTextFormat

    Public Sub New(ByVal crStringFieldFormat As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRStringFieldFormat)
        With crStringFieldFormat
            _CharacterSpacing = .CharacterSpacing
            _EnableWordWrap = .EnableWordWrap
            _IndentAndSpacingFormat = New RMIndentAndSpacingFormat(.IndentAndSpacingFormat)
            _TextFormatting = LookupHelper.getTextFormat(.TextFormat)
            ' ReadingOrder is turned into its integer and then into that number's text, because
            ' RMTextFormat takes the reading order as a String. Alignment is passed as Nothing, so
            ' RMTextFormat.ToString leaves it out.
            _TextFormat = New RMTextFormat(.MaxNumberOfLines, CType(CInt(.ReadingOrder), String), Nothing)
        End With
    End Sub


    Public ReadOnly Property CharacterSpacing() As Integer
        Get
            Return _CharacterSpacing
        End Get
    End Property

    Public ReadOnly Property EnableWordWrap() As Boolean
        Get
            Return _EnableWordWrap
        End Get
    End Property

    Public ReadOnly Property IndentAndSpacingFormat() As RMIndentAndSpacingFormat
        Get
            Return _IndentAndSpacingFormat
        End Get
    End Property

    Public ReadOnly Property TextFormatting() As String
        Get
            Return _TextFormatting
        End Get
    End Property

    Public ReadOnly Property TextFormat() As RMTextFormat
        Get
            Return _TextFormat
        End Get
    End Property


    ''' <summary>
    ''' The nested indent and text formats are not included in this text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "Character Spacing = " & _CharacterSpacing & ", " & _
               "Enable Word Wrap = " & _EnableWordWrap & ", " & _
               "Text Formatting = " & _TextFormatting
    End Function

End Class
