''' <summary>
''' Holds report statistics: who last saved the report, its revision number, the edit time, the
''' last-printed, created and last-saved dates, and a version string. Every property can be read and
''' written without validation, so an instance can be filled all at once through the seven-argument
''' constructor or field by field after the empty one. With no arguments, the strings start empty,
''' the revision starts at 0 and the three dates start at 1 January 1970. TotalEditTime is a String
''' but starts from DateSerial(1970, 1, 1), so its default is that date converted to text under the
''' current culture, for example "1/1/1970" in US English.
''' </summary>
Public Class RMStatistics

#Region "MemberVariables"

    Private _lastSavedBy As String = ""
    Private _revisionNumber As Integer = 0
    Private _totalEditTime As String = DateSerial(1970, 1, 1)
    Private _lastPrinted As Date = DateSerial(1970, 1, 1)
    Private _created As Date = DateSerial(1970, 1, 1)
    Private _lastSaved As Date = DateSerial(1970, 1, 1)
    Private _crVersion As String = ""

#End Region

#Region "Constructors"

    Public Sub New()
    End Sub
    Public Sub New(ByVal LastSavedBy As String, ByVal RevisionNumber As Integer, ByVal TotalEditTime As String, ByVal LastPrinted As Date, ByVal Created As Date, ByVal LastSaved As Date, ByVal CRVersion As String)
        _lastSavedBy = LastSavedBy
        _revisionNumber = RevisionNumber
        _totalEditTime = TotalEditTime
        _lastPrinted = LastPrinted
        _created = Created
        _lastSaved = LastSaved
        _crVersion = CRVersion
    End Sub

#End Region

#Region "Properties"

    Public Property LastSavedBy() As String
        Get
            Return _lastSavedBy
        End Get
        Set(ByVal value As String)
            _lastSavedBy = value
        End Set
    End Property
    Public Property revisionNumber() As Integer
        Get
            Return _revisionNumber
        End Get
        Set(ByVal value As Integer)
            _revisionNumber = value
        End Set
    End Property
    Public Property TotalEditTime() As String
        Get
            Return _totalEditTime
        End Get
        Set(ByVal value As String)
            _totalEditTime = value
        End Set
    End Property
    Public Property LastPrinted() As Date
        Get
            Return _lastPrinted
        End Get
        Set(ByVal value As Date)
            _lastPrinted = value
        End Set
    End Property
    Public Property Created() As Date
        Get
            Return _created
        End Get
        Set(ByVal value As Date)
            _created = value
        End Set
    End Property
    Public Property LastSaved() As Date
        Get
            Return _lastSaved
        End Get
        Set(ByVal value As Date)
            _lastSaved = value
        End Set
    End Property
    Public Property CRVersion() As String
        Get
            Return _crVersion
        End Get
        Set(ByVal value As String)
            _crVersion = value
        End Set
    End Property

#End Region

End Class
