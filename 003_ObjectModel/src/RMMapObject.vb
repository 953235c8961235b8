''' <summary>
''' Wraps a Crystal map object, keeping only what the RMRptObject base constructor records; no
''' map-specific settings are read.
''' </summary>
Public Class RMMapObject
    Inherits RMRptObject
#Region "Class Constructor"
    Public Sub New(ByVal crMapObject As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRMapObject, _
                   ByRef rptObjCounter As Integer, ByVal parentSection As RMSection, ByVal isDemo As Integer)
        MyBase.New(crMapObject, rptObjCounter, parentSection, isDemo)
    End Sub
#End Region
End Class
