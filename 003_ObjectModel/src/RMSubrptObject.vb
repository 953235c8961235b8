' Wraps a subreport object. After the base constructor copies the common properties, it fetches
' the subreport's own client document by name from the main document's SubreportController and
' builds an RMReport from it. It then collects the parameter links and registers the subreport
' with the report two levels above the parent section. If any step throws, the exception is passed
' on and the subreport is not registered.
Imports CrystalDecisions.ReportAppServer.ReportDefModel
Imports CrystalDecisions.ReportAppServer.ClientDoc
Imports CrystalDecisions.ReportAppServer.Controllers

Public Class RMSubrptObject
    Inherits RMRptObject

    Private _SubreportName As String = Nothing
    Private _subRpt As RMReport = Nothing
    Private _SubreportLinks As New List(Of RMSubRptLink)

    Public Sub New(ByVal crSubrptObject As ISCRSubreportObject, ByVal rptClientDoc As ISCDReportClientDocument, ByRef rptObjCounter As Integer, ByVal parentSection As RMSection, isDemo As Integer)
        MyBase.New(crSubrptObject, rptObjCounter, parentSection, isDemo)

        With crSubrptObject
            _SubreportName = .SubreportName
            _displayName = .SubreportName
            Dim subRptClientDoc As SubreportClientDocument = Nothing
            Try
                subRptClientDoc = rptClientDoc.SubreportController.GetSubreport(.SubreportName)
                ' The subreport takes its print options from the same report it is later added to.
                _subRpt = New RMReport(subRptClientDoc, rptClientDoc, .SubreportName, parentSection.Parent.Parent.PrintOptions)

                Dim subRptLinks As SubreportLinks = rptClientDoc.SubreportController.GetSubreportLinks(.SubreportName)
                For i As Integer = 0 To subRptLinks.Count - 1
                    _SubreportLinks.Add(New RMSubRptLink(subRptLinks.Item(i)))
                Next
                ' Registration comes last, so it happens only once the report and all of its links
                ' were built.
                parentSection.Parent.Parent.addSubReport(_subRpt)
            Catch ex As Exception
                Throw ex
            Finally
                subRptClientDoc = Nothing
            End Try
        End With

    End Sub

#Region "Public Interface"

    Public ReadOnly Property SubreportName() As String
        Get
            Return _SubreportName
        End Get
    End Property

    Public ReadOnly Property SubReport() As RMReport
        Get
            Return _subRpt
        End Get
    End Property

    Public ReadOnly Property SubReportLinks() As List(Of RMSubRptLink)
        Get
            Return _SubreportLinks

        End Get
    End Property

#End Region

End Class
