Imports System.IO

''' <summary>
''' A plain stand-in of the report server (CMS) that Form1 logs on to. It runs on this machine and
''' serves the report definitions (*.rpt) in one folder, named by the environment variable
''' CMS_REPORT_FOLDER. A logon succeeds when the server named is this machine (its name or
''' "localhost"), the authentication type is one the server knows and a user name is given; any
''' password is taken.
''' </summary>
Public Class Session
    Private ReadOnly folder As String

    Private Sub New(ByVal folder As String)
        Me.folder = folder
    End Sub

    Public Shared Function Logon(ByVal cms As String, ByVal user As String, ByVal password As String, ByVal authType As String) As Session
        If Not cms.Equals(Environment.MachineName, StringComparison.OrdinalIgnoreCase) AndAlso Not cms.Equals("localhost", StringComparison.OrdinalIgnoreCase) Then
            Throw New Exception("No report server answers at " & cms & ".")
        End If
        If authType <> "secEnterprise" AndAlso authType <> "secWindowsNT" Then
            Throw New Exception("The authentication type " & authType & " is not known.")
        End If
        If user = "" Then
            Throw New Exception("A user name is needed.")
        End If
        Return New Session(Environment.GetEnvironmentVariable("CMS_REPORT_FOLDER"))
    End Function

    ' The names of the reports the server holds.
    Public Function ReportNames() As List(Of String)
        Return Directory.GetFiles(folder, "*.rpt").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n).ToList()
    End Function

    ' Where the server keeps the named report.
    Public Function ReportPath(ByVal name As String) As String
        Return Path.Combine(folder, name)
    End Function
End Class
