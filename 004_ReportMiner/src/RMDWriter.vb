' Writes a report as a plain-text .rmd file of indented lines. initializeOutput opens the file
' under RMConfig.RmdPath and writes the heading block. Each header, property, text and table
' override then appends one line through the shared StreamWriter, and the indent it uses sets the
' line's place in the outline. saveOutput closes the streams and returns the file name,
' abandonOutput closes them on the failure path, and cleanup then only drops the references.
' initializeOutput must therefore run before any write method.
Option Compare Text

Imports Microsoft.VisualBasic
Imports System.IO

Imports ObjectModel

Public Class RMDWriter
    Inherits ReportWriter

#Region " Universal Constants "

    Const SectionWidth As Integer = 20

#End Region

#Region " Private Instance Variables "
    Private OutFile As Integer
    ''' <summary>
    ''' sr wraps fs, and every line goes through sr; both are opened in initializeFile.
    ''' </summary>
    Private fs As FileStream
    Private sr As StreamWriter
    Private fullFilePath As String
#End Region



    '===== The selection object
    Private selection As Object
    '===== In Eval Copy mode?
    Private isInEvalMode As Boolean

    '===== Used while generating a table.
    Private currentTable As Object


    Friend Overrides Sub initialize(ByVal writerConfig As WriterConfig, ByVal isInEvalMode As Boolean)
        '==== Set instance variables.
        Me.isInEvalMode = CBool(RMConfig.isDemo)

    End Sub

    Protected Overrides Sub initializeOutput(ByVal report As ObjectModel.RMReport, ByVal writerConfig As WriterConfig)
        initializeFile(report.name, CStr(RMConfig.RmdPath))
        ' This must be set before writeDocumentHeader, which reads the file's timestamp from this
        ' path.
        fullFilePath = report.FilePath
        writeDocumentHeader(report.SummaryInfo.title, writerConfig)
    End Sub

    ''' <summary>
    ''' Cuts exactly four characters off rptName, so "Sales.rpt" becomes "Sales.rmd", appended
    ''' straight onto outputPath; outputPath must end with a separator, and a name shorter than four
    ''' characters makes Left throw.
    ''' </summary>
    Private Sub initializeFile(ByVal rptName As String, ByVal outputPath As String)

        ' close the current file if it is in use
        Try
            ' On the first call sr is Nothing, so Close throws, and the empty Catch swallows it.
            sr.Close()
        Catch
        End Try

        ' RMD's are OK with file names of up to 250 chars.
        '   We need to trim the extension off of the report name and add the .rmd extension.
        '   Trim 4 chars off the right (the '.rtf or .rpt') and add the rmd.
        Dim outputFileName As String = outputPath & Left(rptName, Len(rptName) - 4) & ".rmd"

        ' open the new file
        fs = System.IO.File.Open(outputFileName, FileMode.Create, FileAccess.Write)
        ' The file was opened with FileMode.Create, so an existing .rmd of the same name is
        ' overwritten.
        sr = New StreamWriter(fs)
    End Sub

    Private Sub writeDocumentHeader(ByVal rptTitle As String, ByVal writerConfig As WriterConfig)
        sr.WriteLine("Report File: " & rptTitle)
        ' FileDateTime needs fullFilePath to name an existing file. The hh pattern gives a 12-hour
        ' time, followed by its AM/PM marker.
        sr.WriteLine("Report File DateTime: " & Format(FileDateTime(fullFilePath), "dd-MMM-yyyy 'at' hh:mm:ss tt"))
        sr.WriteLine("")

        sr.WriteLine("Report Miner, Version " & Application.ProductVersion & " - Copyright 1999-" & CStr(Year(Now)) & ", The Cynedex Group (www.vendor.example)")

        If CBool(RMConfig.isDemo) Then
            sr.WriteLine("")
            sr.WriteLine("Evaluation Copy")
            sr.WriteLine("Important - only 3 objects in each section are reported!")
        End If

        sr.WriteLine("")

    End Sub

    Protected Overrides Sub setColumnLayout(ByVal tableName As String, ByVal numRows As Integer, ByVal headerCols() As String, _
                                            Optional ByVal colWidths() As Integer = Nothing)

        If tableName = "ReportObject" Then Exit Sub

        Dim strIndent As String
        ' Tables, table columns and table links get an eight-space indent; every other table gets
        ' five.
        Select Case tableName
            Case "Tables", "Table Columns", "Table Links"
                strIndent = "        "
            Case Else
                strIndent = "     "
        End Select


        Dim hdr As String = ""
        ' Joins the names with ", ", so {"Name", "Type"} becomes "Name, Type" on one line.
        For i As Integer = 0 To headerCols.Count - 1
            Dim col As String = headerCols(i)
            hdr = hdr & IIf(Len(hdr) = 0, "", ", ") & col
        Next
        sr.WriteLine(strIndent & hdr)

    End Sub

    Protected Overrides Sub writeColumnData(ByVal tableName As String, ByVal columnDataList() As String, ByVal rowCounter As Integer)
        If tableName = "ReportObject" Then Exit Sub

        Dim cData As String = ""

        ' Rows are joined the same way but always get a four-space indent, so {"1", "Orders"} is
        ' written as "    1, Orders".
        For i As Integer = 0 To columnDataList.Count() - 1
            Dim data As String = columnDataList(i)

            With currentTable
                cData = cData & IIf(Len(cData) = 0, "", ", ") & data
            End With

        Next

        sr.WriteLine("    " & cData)

    End Sub

    ''' <summary>
    ''' Rows are already written line by line, so there is nothing to finish here.
    ''' </summary>
    Protected Overrides Sub doneWritingColumnData()
    End Sub

    Friend Overrides Sub abandonOutput()
        ' Closing the StreamWriter also closes fs underneath it.
        If sr IsNot Nothing Then sr.Close()
    End Sub

    ''' <summary>
    ''' The streams are closed in saveOutput, or in abandonOutput; this only clears the references.
    ''' </summary>
    Friend Overrides Sub cleanup()
        sr = Nothing
        fs = Nothing
    End Sub

    ' Saves the document to disk.
    '   Returns the file name of the saved Document.
    Protected Overrides Function saveOutput(ByVal writerConfig As WriterConfig, ByVal rptFileName As String) As String

        Dim rmdFileName As String

        selection = Nothing

        ' "Sales.rpt" gives RmdPath & "Sales.rmd"; a name without a dot makes LastIndexOf return
        ' -1, and Substring then throws.
        rmdFileName = RMConfig.RmdPath & rptFileName.Substring(0, rptFileName.LastIndexOf(".")) & ".rmd"

        '=== Save the file.
        sr.Close()
        ' sr is closed first so that its buffered text is flushed into fs before the file closes.
        fs.Close()
        Return rmdFileName

    End Function

    ''' <summary>
    ''' First- and second-level headers share a two-space indent, and third- and fourth-level
    ''' headers use five spaces.
    ''' </summary>
    Protected Overrides Sub writeFirstLevelHeader(ByVal text As String)
        sr.WriteLine("  " & text)
    End Sub

    Protected Overrides Sub writeSecondLevelHeader(ByVal text As String)
        sr.WriteLine("  " & text)
    End Sub

    Protected Overrides Sub writeThirdLevelHeader(ByVal text As String)
        sr.WriteLine("     " & text)
    End Sub

    Protected Overrides Sub writeFourthLevelHeader(ByVal text As String)
        sr.WriteLine("     " & text)
    End Sub

    Protected Overrides Sub writeAreaHeader()
        sr.WriteLine("  Area Header")
    End Sub

    Protected Overrides Sub writeSubSectionName(ByVal value As String)
        sr.WriteLine("     " & value)
    End Sub

    Protected Overrides Sub writeInnerSubSectionName(ByVal value As String)
        sr.WriteLine("     " & value)
    End Sub

    Protected Overrides Sub writePropertySectionText(ByVal propSectionText As String, ByVal text As String)
        sr.WriteLine("     " & propSectionText & ": " & text)
    End Sub

    Protected Overrides Sub writePropertySectionText(ByVal spacerText As String, ByVal propSectionText As String, _
                                                         ByVal text As String)
        ' Unlike the other overloads, the caller supplies the indent.
        sr.WriteLine(spacerText & propSectionText & ": " & text)
    End Sub

    Protected Overrides Sub writePropertySectionText(ByVal text As String)
        sr.WriteLine("     " & text)
    End Sub

    Protected Overrides Sub writeText(ByVal value As String)
        sr.WriteLine("     " & value)
    End Sub

    Protected Overrides Sub writeText(ByVal prop As String, ByVal value As String)
        ' Each pair ends with ", ", so "Font = Arial, " is a complete line.
        sr.WriteLine("     " & prop & " = " & value & ", ")
    End Sub

    ''' <summary>
    ''' Text stays in the StreamWriter's buffer until saveOutput closes it.
    ''' </summary>
    Protected Overrides Sub flushBuffer()
    End Sub

    Public Overrides ReadOnly Property WriterType() As String
        Get
            Return "RMD"
        End Get
    End Property
End Class
