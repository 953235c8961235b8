' Holds a text line limit, a reading order mapped by LookupHelper.getReadingOrder and an optional
' alignment string. All three are set once by the constructor.
Option Explicit On
Imports CrystalDecisions.ReportAppServer


Public Class RMTextFormat
    Private _maxNumberOfLines As Integer
    Private _readingOrder As String

    Private _alignment As String

    Public Sub New(ByVal maxNumOfLines As Integer, ByVal readingOrder As String, ByVal alignment As String)

        _maxNumberOfLines = maxNumOfLines
        _readingOrder = LookupHelper.getReadingOrder(readingOrder)
        _alignment = alignment
    End Sub

    Public ReadOnly Property maxNumberOfLines() As Integer
        Get
            Return _maxNumberOfLines
        End Get
    End Property

    Public ReadOnly Property readingOrder() As String
        Get
            Return _readingOrder
        End Get
    End Property

    Public ReadOnly Property alignment() As String
        Get

            Return _alignment
        End Get
    End Property

    Public Overrides Function ToString() As String

        Dim returnString As String
        returnString = "Max # lines = " & _maxNumberOfLines
        returnString = returnString & ", Reading Order = " & _readingOrder
        ' Alignment is appended as is, right after the reading order, and only when it is not
        ' Nothing. For example, 3 lines and no alignment give "Max # lines = 3, Reading Order = "
        ' followed by the mapped order.
        If Not _alignment Is Nothing Then returnString = returnString & _alignment.ToString

        Return returnString

    End Function

End Class
