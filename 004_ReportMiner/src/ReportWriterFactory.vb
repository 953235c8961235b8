Option Compare Text

Imports Microsoft.VisualBasic
Imports System.Collections.Generic

Public Class ReportWriterFactory

    ' getReportWriters returns a List of all of the writers configured - through the registry -
    ' to be used to create reports.
    Public Shared Function getReportWriters() As List(Of ReportWriter)
        ' Writers are added in a fixed order (Word document, RMD file, database), and a zero
        ' setting skips that writer, so the list can be empty.
        Dim writers As New List(Of ReportWriter)

        '=== Get and process the default writer first.
        If RMConfig.CreateWordDoc <> 0 Then
            writers.Add(New WordDocWriter())
        End If

        If RMConfig.CreateRMDFile <> 0 Then
            writers.Add(New RMDWriter())
        End If

        If RMConfig.UpdateDB <> 0 Then
            writers.Add(New databaseWriter())
        End If

        Return writers
    End Function
End Class
