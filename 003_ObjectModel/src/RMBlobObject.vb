' Wraps a Crystal Reports blob field object in the report model. The base RMRptObject constructor
' handles the data all report objects share. This class then copies the blob's data source name,
' original size, X and Y scaling and picture cropping into its own fields. Only DataSourceName can
' be set afterwards.
Option Explicit On
Option Strict On
Imports CrystalDecisions.ReportAppServer

Public Class RMBlobObject
    Inherits RMRptObject

    Private _DataSourceName As String
    Private _OriginalHeight As Integer
    Private _OriginalWidth As Integer
    Private _PictureFormat As RMPictureFormat
    Private _XScaling As Double
    Private _YScaling As Double

    Public Sub New(ByVal crBlobObject As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRBlobFieldObject, _
                    ByRef rptObjCounter As Integer, ByVal parentSection As RMSection, ByVal isDemo As Integer)
      ' rptObjCounter is passed ByRef, so the base constructor can change the caller's counter.
      ' The base part is built before the With block reads the blob-specific values.
      MyBase.New(crBlobObject, rptObjCounter, parentSection, isDemo)

      With crBlobObject
        _DataSourceName = .DataSourceName
        _OriginalHeight = .OriginalHeight
        _OriginalWidth = .OriginalWidth
        _PictureFormat = New RMPictureFormat(.PictureFormat)
        _XScaling = .XScaling
        _YScaling = .YScaling
      End With
    End Sub

    Public Property DataSourceName() As String
      Get
        Return _DataSourceName
      End Get
      Set(ByVal Value As String)
        _DataSourceName = Value
      End Set
    End Property

    Public ReadOnly Property PictureFormat() As RMPictureFormat
      Get
        Return _PictureFormat
      End Get
    End Property

    Public ReadOnly Property XScaling() As Double
      Get
        Return _XScaling
      End Get
    End Property

    Public ReadOnly Property YScaling() As Double
      Get
        Return _YScaling
      End Get
    End Property

End Class
