' Gathers report options from two Crystal Reports sources into one read-only object. One source is
' an optional ReportDocument from the engine API, and the other is a required ReportOptions from
' the Report Application Server model. The engine side supplies the preview-picture, summary and
' dummy-data settings plus HasSavedData. The RAS side supplies the distinct-record, async query,
' group-by push-down, save-data, data-context, report-part and record-limit settings. After
' construction, the properties only return these stored copies.
#Region " Imports"

Imports System.Runtime.Remoting.Lifetime
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportAppServer.Controllers
Imports CrystalDecisions.ReportAppServer.DataDefModel
Imports CrystalDecisions.ReportAppServer.ReportDefModel
Imports CrystalDecisions.ReportAppServer.ClientDoc

#End Region

Public Class RMReportOptions

#Region "Member Variables"

    ''' <summary>
    ''' Class-level Dim fields are Private in Visual Basic, the same as the explicit Private used in
    ''' the other classes.
    ''' </summary>
    Dim _canSelectDistinctRecords As Boolean
    Dim _enableAsyncQuery As Boolean
    Dim _enablePushDownGroupBy As Boolean
    Dim _enableSaveDataWithReport As Boolean
    Dim _enableSavePreviewPicture As Boolean
    Dim _enableSaveSummariesWithReport As Boolean
    Dim _enableSelectDistinctRecords As Boolean
    Dim _enableUseDummyData As Boolean
    Dim _errorOnMaxNumOfRecords As Boolean
    ''' <summary>
    ''' Declared as a String rather than a Boolean so that it can hold the text "Unknown".
    ''' </summary>
    Dim _hasRecords As String
    Dim _hasSavedData As Boolean
    Dim _initialDataContext As String
    Dim _initialReportPartName As String
    Dim _maxNumOfRecords As Integer

#End Region

#Region "Constructor"

    ''' <summary>
    ''' rpt may be Nothing, but rptClientDocOptions is read without any check, so passing Nothing
    ''' for it throws a NullReferenceException on the first member access inside the With block.
    ''' </summary>
    Sub New(ByVal rpt As ReportDocument, ByVal rptClientDocOptions As CrystalDecisions.ReportAppServer.ReportDefModel.ReportOptions)

        ' When rpt is Nothing, the three engine option fields and _hasSavedData stay False, and
        ' _hasRecords stays Nothing.
        If rpt IsNot Nothing Then

            _enableSavePreviewPicture = rpt.ReportOptions.EnableSavePreviewPicture
            _enableSaveSummariesWithReport = rpt.ReportOptions.EnableSaveSummariesWithReport
            _enableUseDummyData = rpt.ReportOptions.EnableUseDummyData

            With rpt
                ' Set to fixed text instead of being read from the report, so HasRecords is only
                ' ever "Unknown" or Nothing.
                _hasRecords = "Unknown"
                _hasSavedData = .HasSavedData
            End With

        End If

        ' This block runs whether or not rpt was supplied, so the RAS-derived values are filled in
        ' on every construction.
        With rptClientDocOptions
            _canSelectDistinctRecords = .CanSelectDistinctRecords
            _enableAsyncQuery = .EnableAsyncQuery
            _enablePushDownGroupBy = .EnablePushDownGroupBy
            _enableSaveDataWithReport = .EnableSaveDataWithReport
            _enableSelectDistinctRecords = .EnableSelectDistinctRecords
            _errorOnMaxNumOfRecords = .ErrorOnMaxNumOfRecords
            _initialDataContext = .InitialDataContext
            _initialReportPartName = .InitialReportPartName
            _maxNumOfRecords = .MaxNumOfRecords
        End With


    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property CanSelectDistinctRecords() As Boolean
        Get
            Return _canSelectDistinctRecords
        End Get
    End Property

    Public ReadOnly Property EnableAsyncQuery() As Boolean
        Get
            Return _enableAsyncQuery
        End Get
    End Property

    Public ReadOnly Property EnablePushDownGroupBy() As Boolean
        Get
            Return _enablePushDownGroupBy
        End Get
    End Property

    Public ReadOnly Property EnableSaveDataWithReport() As Boolean
        Get
            Return _enableSaveDataWithReport
        End Get
    End Property

    Public ReadOnly Property EnableSavePreviewPicture() As Boolean
        Get
            Return _enableSavePreviewPicture
        End Get
    End Property


    Public ReadOnly Property EnableSaveSummariesWithReport() As Boolean
        Get
            Return _enableSaveSummariesWithReport
        End Get
    End Property

    Public ReadOnly Property EnableSelectDistinctRecords() As Boolean
        Get
            Return _enableSelectDistinctRecords
        End Get
    End Property

    Public ReadOnly Property EnableUseDummyData() As Boolean
        Get
            Return _enableUseDummyData
        End Get
    End Property

    Public ReadOnly Property ErrorOnMaxNumOfRecords() As Boolean
        Get
            Return _errorOnMaxNumOfRecords
        End Get
    End Property

    ''' <summary>
    ''' Returns "Unknown" when a ReportDocument was passed and Nothing otherwise.
    ''' </summary>
    Public ReadOnly Property HasRecords() As String
        Get
            Return _hasRecords
        End Get
    End Property

    Public ReadOnly Property HasSavedData() As Boolean
        Get
            Return _hasSavedData
        End Get
    End Property

    Public ReadOnly Property InitialDataContext() As String
        Get
            Return _initialDataContext
        End Get
    End Property

    Public ReadOnly Property InitialReportPartName() As String
        Get
            Return _initialReportPartName
        End Get
    End Property

    ''' <summary>
    ''' Returns the record limit exactly as the RAS options gave it; no range check is applied here.
    ''' </summary>
    Public ReadOnly Property MaxNumOfRecords() As Integer
        Get
            Return _maxNumOfRecords
        End Get
    End Property

#End Region


End Class
