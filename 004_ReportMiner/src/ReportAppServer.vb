Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' A logon to a report server (CMS), through which its reports are listed and opened.
''' </summary>
Public Class ReportAppServer
    Implements IDisposable

    Private session As ReportServer.Session

    ' Throws when the server refuses the logon.
    Public Sub logon(ByVal cms As String, ByVal user As String, ByVal password As String, ByVal authType As String)
        session = ReportServer.Session.Logon(cms, user, password, authType)
    End Sub

    Public Function getAllReports() As List(Of String)
        Return session.ReportNames()
    End Function

    Public Function getReport(ByVal name As String) As ReportDocument
        Dim report As New ReportDocument
        report.Load(session.ReportPath(name))
        Return report
    End Function

    ' Ends the logon; the server is not used again through this object.
    Public Sub Dispose() Implements IDisposable.Dispose
        session = Nothing
    End Sub
End Class
