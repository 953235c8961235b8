''' <summary>
''' Wraps a Crystal Flash object, storing only what the RMRptObject base constructor records from
''' it.
''' </summary>
Public Class RMFlashObject
    Inherits RMRptObject
#Region "Class Constructor"
    Public Sub New(ByVal crFlashObject As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFlashObject, _
                   ByRef rptObjCounter As Integer, ByVal parentSection As RMSection, ByRef isDemo As Boolean)
        MyBase.New(crFlashObject, rptObjCounter, parentSection, isDemo)
    End Sub
#End Region
End Class
