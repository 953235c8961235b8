' Keeps a read-only copy of a report's summary details, either read from a RAS SummaryInfo in one
' step or built from a title alone.
Imports CrystalDecisions.ReportAppServer.DataDefModel

Public Class RMSummaryInfo

#Region "Member Variables"

    Private _title As String
    Private _author As String
    Private _keywords As String
    Private _subject As String
    Private _comments As String
    Private _isSavingWithPreview As Boolean


#End Region

#Region "Constructor"

    ''' <summary>
    ''' Reads all six values from the source at once; passing Nothing throws on the first member
    ''' access inside the With block.
    ''' </summary>
    Public Sub New(ByVal rptSummInfo As SummaryInfo)

        With rptSummInfo
            _title = .Title
            _author = .Author
            _keywords = .Keywords
            _subject = .Subject
            _comments = .Comments
            _isSavingWithPreview = .IsSavingWithPreview
        End With


    End Sub

    ''' <summary>
    ''' Only the title is set here; author, keywords, subject and comments stay Nothing, and
    ''' isSavingWithPreview stays False.
    ''' </summary>
    Public Sub New(ByVal title As String)
        _title = title
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property author() As String
        Get
            Return _author
        End Get
    End Property

    Public ReadOnly Property comments() As String
        Get
            Return _comments
        End Get
    End Property

    Public ReadOnly Property isSavingWithPreview() As Boolean
        Get
            Return _isSavingWithPreview
        End Get
    End Property

    Public ReadOnly Property keywords() As String
        Get
            Return _keywords
        End Get
    End Property

    Public ReadOnly Property subject() As String
        Get
            Return _subject
        End Get
    End Property

    Public ReadOnly Property title() As String
        Get
            Return _title
        End Get
    End Property


#End Region

End Class
