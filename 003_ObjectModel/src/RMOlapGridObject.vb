''' <summary>
''' Wraps a Crystal OLAP grid object, keeping only what the RMRptObject base constructor records; no
''' grid-specific settings are read.
''' </summary>
Public Class RMOlapGridObject
    Inherits RMRptObject
#Region "Class Constructor"
    Public Sub New(ByVal crOlapGridObject As CrystalDecisions.ReportAppServer.ReportDefModel.ISCROlapGridObject, _
                   ByRef rptObjCounter As Integer, ByVal parentSection As RMSection, ByVal isDemo As Integer)
        MyBase.New(crOlapGridObject, rptObjCounter, parentSection, isDemo)
    End Sub
#End Region
End Class
