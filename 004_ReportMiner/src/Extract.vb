' Runs each selected grid row's report through every writer the factory supplies, with all writers
' sharing one WriterConfig built from RMConfig settings. Writers are initialized once before any
' row, given each report in turn, and cleaned up in the outer Finally even after an error. A
' failing row is marked "Error", reported by message box and log, and the writer that was running
' is asked to abandon its output. The loop then carries on with the next row. Output files
' returned by non-Database writers are attached to their row.
Option Compare Text
Imports ObjectModel
Imports log4net

Public Class Extract
    Private Shared log As ILog
    Shared Sub extract(ByVal gridRows As System.Collections.Generic.List(Of ReportMinerGrid.GridRow))
        Dim currentWriter As ReportWriter
        Dim report As RMReport = Nothing
        Dim i, j As Integer
        Dim writers As System.Collections.Generic.List(Of ReportWriter) = ReportWriterFactory.getReportWriters
        Dim config As WriterConfig = getWriterConfig()
        currentWriter = Nothing
        Dim result As String
        ' The logger and log4net configuration are set up on every call, before the Try, so that
        ' both Catch blocks can log.
        log = log4net.LogManager.GetLogger("RMLog")
        log4net.Config.XmlConfigurator.Configure()
        Try
            For j = 0 To writers.Count - 1
                ' An exception here skips every row but still reaches the cleanup loop.
                writers(j).initialize(config, False)
            Next
            For i = 0 To gridRows.Count - 1
                If (gridRows(i).isSelected) Then
                    Try
                        gridRows(i).setProcessing()
                        report = New RMReport(gridRows(i).rptFullPathFileName, RMConfig.isDemo, RMConfig.isRegistered, RMConfig.ShowSQL, RMConfig.PromptForParameters)
                        For j = 0 To writers.Count - 1
                            currentWriter = writers(j)
                            log.Debug("Extracting " & gridRows(i).rptFileName & " to " & writers(j).WriterType)
                            result = currentWriter.writeReport(report, config, gridRows(i).rptFileName)
                            ' Database results are never attached, and an empty result from any
                            ' other writer adds nothing.
                            If Not writers(j).WriterType = "Database" Then
                                If Len(result) > 0 Then
                                    gridRows(i).addOutputFile(result)
                                End If
                            End If
                        Next
                        gridRows(i).doneProcessing("Done")
                    Catch ex As Exception
                        gridRows(i).doneProcessing("Error")
                        MsgBox("Error occurred extracting report " & gridRows(i).rptFileName & ": " & ex.Message)
                        log.Debug("Error occurred extracting report " & gridRows(i).rptFileName & ": " & ex.Message)
                        ' currentWriter is the writer that was running when the exception arose,
                        ' so only it abandons output. Writers already finished for this row keep
                        ' their files, and a failed abandon is shown without stopping the loop.
                        If Not (currentWriter Is Nothing) Then
                            Try
                                currentWriter.abandonOutput()
                            Catch abandonEx As Exception
                                MsgBox("Could not abandon output: " & abandonEx.Message)
                            End Try
                        End If
                    Finally
                        ' Marks the row "Done" only if neither doneProcessing call above left it
                        ' finished.
                        If (gridRows(i).isProcessing) Then
                            gridRows(i).doneProcessing("Done")
                        End If
                        If Not (report Is Nothing) Then
                            report = Nothing
                        End If
                    End Try
                End If
            Next i
        Catch ex As Exception
            MsgBox("An exception occurred extracting the reports.  Exception = " & ex.Message)
            log.Debug("An exception occurred extracting the reports.  Exception = " & ex.Message)
        Finally
            ' Every writer gets cleanup whatever happened above, and each call is wrapped so that
            ' one writer's failure is swallowed and the rest still run.
            For j = 0 To writers.Count - 1
                Try
                    writers(j).cleanup()
                Catch ex As Exception

                End Try
            Next
        End Try
    End Sub
    ''' <summary>
    ''' Word output goes to the configured document folder, always with a template (the one the
    ''' settings choose) and a table of contents.
    ''' </summary>
    Private Shared Function getWriterConfig() As WriterConfig
        ' A new config is built on each extract call, so RMConfig changes take effect on the next
        ' run.
        Dim config As New WriterConfig
        config.wordOutputFolder = RMConfig.DocPath
        config.outputTemplateName = RMConfig.OutputTemplate
        config.shouldUseTemplate = True
        config.shouldShowTOC = True
        Return config
    End Function
End Class
