''' <summary>
''' Holds a report owner's name and, optionally, a numeric id. Both values are fixed at
''' construction, and the name-only constructor leaves ownerId at 0, which cannot be told apart from
''' an explicit id of 0.
''' </summary>
Public Class RMReportOwner

#Region "Member Variables"

    Private _id As Integer
    Private _name As String

#End Region

#Region "Constructor"

    Public Sub New(ByVal rptOwnerName As String)
        _name = rptOwnerName
    End Sub

    Public Sub New(ByVal rptOwnerName As String, ByVal rptOwnerId As Integer)
        _name = rptOwnerName
        _id = rptOwnerId
    End Sub

#End Region

#Region "Properties"
    Public ReadOnly Property ownerName() As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property ownerId() As Integer
        Get
            Return _id
        End Get
    End Property

#End Region


End Class
