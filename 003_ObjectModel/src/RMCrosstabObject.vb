''' <summary>
''' Wraps a Crystal Reports cross-tab object, keeping only what the RMRptObject base constructor
''' records; the With block reads no cross-tab settings.
''' </summary>
Public Class RMCrosstabObject
    Inherits RMRptObject
#Region "Class Constructor"
    Public Sub New(ByVal crCrosstabObject As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRCrossTabObject, _
                   ByRef rptObjCounter As Integer, ByVal parentSection As RMSection, ByVal isDemo As Integer)
        MyBase.New(crCrosstabObject, rptObjCounter, parentSection, isDemo)
        With crCrosstabObject
        End With
    End Sub
#End Region
End Class
