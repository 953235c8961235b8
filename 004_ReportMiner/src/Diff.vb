' Compares two report files and shows where they agree and differ in a DiffForm, side by side in
' several grids and as numbered, colored lines in its rich-text box. The shared diff entry loads
' both reports and prints a header block through compareText. CompareSubRptMain then runs the main
' report and each subreport pair through compareReportDetails. For each category,
' makeDiffObjectArray turns a collection into a DiffItems tree, compareDiffArrays marks the items
' same, modified, deleted or added, and writeDiffArray hands each pair to printDetails, which fans
' it out to writeToGrid and writeToRtb. The row counters and row fonts are instance fields shared
' by all these calls, so numbering continues across categories and subreports, and Option Compare
' Text makes every string =, <> and InStr here case-insensitive.
Option Compare Text

Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System.Text.RegularExpressions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Drawing.Printing
Imports log4net
Imports ObjectModel

''' <summary>
''' Each run of the shared diff entry creates a fresh instance, so the counters and fonts start
''' empty for every comparison.
''' </summary>
Public Class Diff

    ''' <summary>
    ''' Copied from the caller; when True, CompareRPTHeader adds an evaluation notice to every grid
    ''' and to the rich-text view.
    ''' </summary>
    Private isInEvalMode As Boolean
    ''' <summary>
    ''' Shared by all instances and assigned only in the shared diff entry; every other method logs
    ''' through it without a check.
    ''' </summary>
    Private Shared log As ILog
    ''' <summary>
    ''' False while CompareSubRptMain handles index 0, the main report, and True for every subreport
    ''' index; compareReportDetails reads it to decide whether to print a subreport caption row.
    ''' </summary>
    Private processingSR As Boolean
    Private No1 As Long
    Private No2 As Long
    Private iRowNo As Long

    ''' <summary>
    ''' Set to -1 by the shared diff entry; printDetails writes same-state items to the rich-text
    ''' view only while it stays -1.
    ''' </summary>
    Private gViewAll As Integer

    ' *** subroutine session vars
    Private file1RowNum As Long
    ''' <summary>
    ''' With file1RowNum, the line counters of the rich-text view. printDetails copies both into
    ''' locals, writeToRtb advances the copies by reference, and printDetails stores them back at
    ''' its end, so numbering continues from one item to the next.
    ''' </summary>
    Private file2RowNum As Long
    Private combinedRowNum As Long

    ''' <summary>
    ''' Row-number counters for grdDiff, one per file; printDetails passes them by reference to
    ''' writeToGrid, which advances them once for each row it writes.
    ''' </summary>
    Private gcf1RowNum As Long
    Private gcf2RowNum As Long
    ''' <summary>
    ''' Counters for grd1; printDetails also seeds its grd1Diff numbering from these on each call.
    ''' </summary>
    Private g1f1RowNum As Long
    Private g1f2RowNum As Long
    ''' <summary>
    ''' Counters for grd2; grd2Diff numbering is seeded from these on each printDetails call.
    ''' </summary>
    Private g2f1RowNum As Long
    Private g2f2RowNum As Long

    Private Rpt1 As String
    Private Rpt2 As String
    ''' <summary>
    ''' The two loaded reports; the compare methods take them, or their subreports, as parameters
    ''' rather than reading these fields.
    ''' </summary>
    Private RMRpt1 As RMReport
    Private RMRpt2 As RMReport

    ''' <summary>
    ''' Built by compareReportDetails from grdDiff's default cell font and read by writeToGrid;
    ''' before that first call they are Nothing, and a cell style with a Nothing font inherits the
    ''' grid's font.
    ''' </summary>
    Private fontrowregular As Font
    Private fontrowitalic As Font
    Private fontrowstrikeout As Font
    Private fontrowitalicstrikeout As Font

    Public Enum PrintMode
        FirstFile = 0
        SecondFile = 1
        BothFiles = 2
    End Enum

    ''' <summary>
    ''' Drives the styling: writeToGrid and setRtbStyle pick color and font from it, and
    ''' writeRowPrefix picks which row counters to print and advance. diffNA has no styling case in
    ''' either.
    ''' </summary>
    Public Enum diffState
        diffAdded = 0
        diffDeleted = 1
        diffSame = 2
        diffModified = 3
        diffNA = 4
    End Enum

    ''' <summary>
    ''' Match strength of one item pair. compareDiffArrays pairs on EXACT_MATCH in its first pass
    ''' and on PARTIAL_MATCH in its second; a pair that only reaches NO_MATCH stays unpaired, and
    ''' its items end up deleted or added.
    ''' </summary>
    Public Enum CompareResultsEnum
        EXACT_MATCH = 0
        PARTIAL_MATCH = 1
        NO_MATCH = 2
    End Enum

    ''' <summary>
    ''' Entry point. rpt1Row and rpt2Row index gridRows to find the two report files, and sAction is
    ''' not read. The steps run in a fixed order: load and check both reports, show the form, write
    ''' the header, compare the report bodies, then append a closing banner. A load failure ends the
    ''' method after a message box, before the form is shown.
    ''' </summary>
    Public Shared Sub diff(ByVal gridRows As List(Of ReportMinerGrid.GridRow), ByVal rpt1Row As Integer, ByVal rpt2Row As Integer, ByVal sAction As Integer, ByVal isInEvalMode As Boolean)
        Dim Rpt1, Rpt2 As String
        Dim RMRpt1, RMRpt2 As ObjectModel.RMReport

        Dim diffObj As New Diff()
        Dim frmDiff As New DiffForm()

        ' Must be set before CompareRPTHeader, which reads it to add the evaluation lines.
        diffObj.isInEvalMode = isInEvalMode

        ' Runs on every comparison, and only here is the shared log field assigned, so no method
        ' of this class can log before this entry has run once.
        log = log4net.LogManager.GetLogger("RMLog")
        log4net.Config.XmlConfigurator.Configure()

        diffObj.gViewAll = -1

        Try
            Rpt1 = gridRows(rpt1Row).rptFullPathFileName
            Rpt2 = gridRows(rpt2Row).rptFullPathFileName

            log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & "-" & Rpt1 & " - Add report")
            diffObj.RMRpt1 = New ObjectModel.RMReport(Rpt1, RMConfig.isDemo, RMConfig.isRegistered, RMConfig.ShowSQL, RMConfig.PromptForParameters)
            log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & "-" & Rpt2 & " - Add report")
            diffObj.RMRpt2 = New ObjectModel.RMReport(Rpt2, RMConfig.isDemo, RMConfig.isRegistered, RMConfig.ShowSQL, RMConfig.PromptForParameters)
            ' A report that cannot be read comes back without its file path; RMReport logs why.
            If diffObj.RMRpt1.FilePath Is Nothing Then Throw New Exception("Could not read report " & Rpt1)
            If diffObj.RMRpt2.FilePath Is Nothing Then Throw New Exception("Could not read report " & Rpt2)

        Catch er As Exception
            ' A load failure is shown in a message box, and there is nothing to compare.
            MsgBox(er.Message)
            Exit Sub
        End Try

        ' A fresh instance's fields already start at 0, so these assignments restate the starting
        ' value of the rich-text counters.
        diffObj.file1RowNum = 0
        diffObj.file2RowNum = 0

        diffObj.No2 = 0
        diffObj.iRowNo = 0

        ' The form becomes visible before any rows are added, so rows appear while the comparison
        ' runs; the Refresh calls repaint the empty grid first.
        frmDiff.pnlCombined.Visible = True
        frmDiff.Visible = True
        frmDiff.grdDiff.Visible = True
        frmDiff.grdDiff.Refresh()
        frmDiff.pnlCombined.Visible = True
        frmDiff.grdDiff.Refresh()
        frmDiff.Show()

        log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & " - compare report headers")
        ' The header must come first: it writes the banner rows and the summary, statistics and
        ' print-option lines that open every view, and the body rows follow them in each grid.
        diffObj.CompareRPTHeader(diffObj.RMRpt1, diffObj.RMRpt2, diffObj.Rpt1, diffObj.Rpt2, diffObj, frmDiff)

        ' Compares the main report and each subreport pair and writes all body rows; it returns
        ' only after every category has been written.
        diffObj.CompareSubRptMain(diffObj.RMRpt1, diffObj.RMRpt2, frmDiff)

        ' *** add blank lines
        With frmDiff.grdDiff
            ' The same three-row closing banner goes to each of the six grids and to the rich-text
            ' view, so every view ends alike; rows with only three values leave the text column
            ' empty.
            .Rows.Add("", "", "")
            .Rows.Add("", "", "", vbTab & "Comparison Complete")
            .Rows.Add("", "", "")
        End With

        With frmDiff.grd1
            .Rows.Add("", "", "")
            .Rows.Add("", "", "", vbTab & "Comparison Complete")
            .Rows.Add("", "", "")
        End With

        With frmDiff.grd2
            .Rows.Add("", "", "")
            .Rows.Add("", "", "", vbTab & "Comparison Complete")
            .Rows.Add("", "", "")
        End With

        With frmDiff.grdCombinedDiff
            .Rows.Add("", "", "")
            .Rows.Add("", "", "", vbTab & "Comparison Complete")
            .Rows.Add("", "", "")
        End With

        With frmDiff.grd1Diff
            .Rows.Add("", "", "")
            .Rows.Add("", "", "", vbTab & "Comparison Complete")
            .Rows.Add("", "", "")
        End With

        With frmDiff.grd2Diff
            .Rows.Add("", "", "")
            .Rows.Add("", "", "", vbTab & "Comparison Complete")
            .Rows.Add("", "", "")
        End With

        With frmDiff.rtbRptDiff
            .SelectedText = vbLf
            .SelectedText = "      Comparison Complete" & vbLf
            .SelectedText = vbLf
        End With

    End Sub

    Public Sub CompareReports()

    End Sub


    ''' <summary>
    ''' Builds two DiffItems from a pair of plain strings and prints them at once, without
    ''' compareDiffArrays. Equal texts mark both same and any other texts mark both modified; added
    ''' and deleted never arise, so header lines always print as a side-by-side pair.
    ''' </summary>
    Private Sub compareText(ByVal text1 As String, ByVal text2 As String, ByVal diffformI As DiffForm)

        Dim item1, item2 As DiffItem

        item1 = New DiffItem()
        item2 = New DiffItem()

        item1.rmObjectText = text1
        item2.rmObjectText = text2

        ' Option Compare Text makes this test case-insensitive: "Title = Sales" and "Title =
        ' SALES" both end as diffSame.
        If (text1 = text2) Then
            item1.state = DiffItem.diffState.diffSame
            item2.state = DiffItem.diffState.diffSame
        Else
            item1.state = DiffItem.diffState.diffModified
            item2.state = DiffItem.diffState.diffModified
        End If

        diffformI.grdDiff.Refresh()
        printDetails(item1, item2, diffformI)
        diffformI.grdDiff.Refresh()

    End Sub


    ''' <summary>
    ''' Writes the opening block: a banner with the short date, both file paths and a version line,
    ''' plus a notice in evaluation mode, once into each grid and once into the rich-text view. It
    ''' then prints the reports' summary, statistics, margins and printer settings as compareText
    ''' pairs. Caption-only pairs serve as section titles and " " pairs as spacers.
    ''' </summary>
    Private Sub CompareRPTHeader(ByVal RMRpt1 As RMReport, ByVal RMRpt2 As RMReport, ByVal Rpt1 As String, ByVal Rpt2 As String, ByVal DiffI As Diff, ByVal diffformI As DiffForm)

        Dim s1, s2 As String

        s1 = Trim$(Rpt1)
        s2 = Trim$(Rpt2)

        With diffformI.grdDiff
            ' Banner rows begin with three empty values, so the indicator and both row-number
            ' columns stay blank and no counter advances; only the text column is filled, indented
            ' by a tab.
            .Rows.Add("", "", "", vbTab & "Report Miner RptDiff    " + Format(Now(), "short date"))
            .Rows.Add("", "", "", vbTab & "File 1 = " & RMRpt1.FilePath)
            .Rows.Add("", "", "", vbTab & "File 2 = " & RMRpt2.FilePath)
            .Rows.Add("", "", "", "")
            .Rows.Add("", "", "", vbTab & "Report Miner, Version " & Application.ProductVersion & " - Copyright 1999-" & Year(Now()) & ", Example Software (www.vendor.example)")
            ' Adds three notice rows, so in evaluation mode the banner is three rows longer in
            ' every view.
            If isInEvalMode Then
                .Rows.Add("", "", "", vbTab)
                .Rows.Add("", "", "", vbTab & "Evaluation Copy")
                .Rows.Add("", "", "", vbTab & "Important - only 3 objects in each section are reported!")
            End If

            .Rows.Add("", "", "", "")

        End With

        diffformI.grdDiff.Refresh()

        With diffformI.grd1
            .Rows.Add("", "", "", vbTab & "Report Miner RptDiff    " + Format(Now(), "short date"))
            .Rows.Add("", "", "", vbTab & "File 1 = " & RMRpt1.FilePath)
            .Rows.Add("", "", "", vbTab & "File 2 = " & RMRpt2.FilePath)
            .Rows.Add("", "", "", "")
            .Rows.Add("", "", "", vbTab & "Report Miner, Version " & Application.ProductVersion & " - Copyright 1999-" & Year(Now()) & ", Example Software (www.vendor.example)")
            If isInEvalMode Then
                .Rows.Add("", "", "", vbTab)
                .Rows.Add("", "", "", vbTab & "Evaluation Copy")
                .Rows.Add("", "", "", vbTab & "Important - only 3 objects in each section are reported!")
            End If

            .Rows.Add("", "", "", "")

        End With

        With diffformI.grd2
            .Rows.Add("", "", "", vbTab & "Report Miner RptDiff    " + Format(Now(), "short date"))
            .Rows.Add("", "", "", vbTab & "File 1 = " & RMRpt1.FilePath)
            .Rows.Add("", "", "", vbTab & "File 2 = " & RMRpt2.FilePath)
            .Rows.Add("", "", "", "")
            .Rows.Add("", "", "", vbTab & "Report Miner, Version " & Application.ProductVersion & " - Copyright 1999-" & Year(Now()) & ", Example Software (www.vendor.example)")
            If isInEvalMode Then
                .Rows.Add("", "", "", vbTab)
                .Rows.Add("", "", "", vbTab & "Evaluation Copy")
                .Rows.Add("", "", "", vbTab & "Important - only 3 objects in each section are reported!")
            End If

            .Rows.Add("", "", "", "")

        End With

        With diffformI.grdCombinedDiff
            .Rows.Add("", "", "", vbTab & "Report Miner RptDiff    " + Format(Now(), "short date"))
            .Rows.Add("", "", "", vbTab & "File 1 = " & RMRpt1.FilePath)
            .Rows.Add("", "", "", vbTab & "File 2 = " & RMRpt2.FilePath)
            .Rows.Add("", "", "", "")
            .Rows.Add("", "", "", vbTab & "Report Miner, Version " & Application.ProductVersion & " - Copyright 1999-" & Year(Now()) & ", Example Software (www.vendor.example)")
            If isInEvalMode Then
                .Rows.Add("", "", "", vbTab)
                .Rows.Add("", "", "", vbTab & "Evaluation Copy")
                .Rows.Add("", "", "", vbTab & "Important - only 3 objects in each section are reported!")
            End If

            .Rows.Add("", "", "", "")

        End With

        With diffformI.grd1Diff
            .Rows.Add("", "", "", vbTab & "Report Miner RptDiff    " + Format(Now(), "short date"))
            .Rows.Add("", "", "", vbTab & "File 1 = " & RMRpt1.FilePath)
            .Rows.Add("", "", "", vbTab & "File 2 = " & RMRpt2.FilePath)
            .Rows.Add("", "", "", "")
            .Rows.Add("", "", "", vbTab & "Report Miner, Version " & Application.ProductVersion & " - Copyright 1999-" & Year(Now()) & ", Example Software (www.vendor.example)")
            If isInEvalMode Then
                .Rows.Add("", "", "", vbTab)
                .Rows.Add("", "", "", vbTab & "Evaluation Copy")
                .Rows.Add("", "", "", vbTab & "Important - only 3 objects in each section are reported!")
            End If

            .Rows.Add("", "", "", "")

        End With


        With diffformI.grd2Diff
            .Rows.Add("", "", "", vbTab & "Report Miner RptDiff    " + Format(Now(), "short date"))
            .Rows.Add("", "", "", vbTab & "File 1 = " & RMRpt1.FilePath)
            .Rows.Add("", "", "", vbTab & "File 2 = " & RMRpt2.FilePath)
            .Rows.Add("", "", "", "")
            .Rows.Add("", "", "", vbTab & "Report Miner, Version " & Application.ProductVersion & " - Copyright 1999-" & Year(Now()) & ", Example Software (www.vendor.example)")
            If isInEvalMode Then
                .Rows.Add("", "", "", vbTab)
                .Rows.Add("", "", "", vbTab & "Evaluation Copy")
                .Rows.Add("", "", "", vbTab & "Important - only 3 objects in each section are reported!")
            End If

            .Rows.Add("", "", "", "")
        End With
        ' *** for the rtf
        With diffformI.rtbRptDiff
            ' Each assignment to SelectedText inserts at the caret and leaves the caret after the
            ' inserted text, so successive assignments append lines in order.
            .SelectedText = vbLf
            .SelectedText = "      Report Miner RptDiff    " + Format(Now(), "short date") + vbLf
            .SelectedText = "       File 1 = " & RMRpt1.FilePath & vbLf
            .SelectedText = "       File 2 = " & RMRpt2.FilePath & vbLf
            .SelectedText = vbLf
            .SelectedText = "      Report Miner, Version " & Application.ProductVersion & " - Copyright 1999-" & Year(Now()) & ", Example Software (www.vendor.example)" & vbLf
            If isInEvalMode Then
                .SelectedText = vbLf
                .SelectedText = "      Evaluation Copy" & vbLf
                .SelectedText = "      Important - only 3 objects in each section are reported!" & vbLf
            End If

            .SelectedText = vbLf
        End With


        With diffformI.rtbRptDiff
            ' Column legend for the rich-text view, where writeRowPrefix prints the file 1 number
            ' first and the file 2 number second.
            .SelectedText = "File1 File2" & vbLf
        End With

        ' Both texts are identical, so this prints as a same pair and serves as a section title in
        ' every view.
        compareText("Report Summary Information", "Report Summary Information", diffformI)

        compareText("Title = " & RMRpt1.SummaryInfo.title, "Title = " & RMRpt2.SummaryInfo.title, diffformI)
        compareText("Author = " & RMRpt1.SummaryInfo.author, "Author = " & RMRpt2.SummaryInfo.author, diffformI)
        compareText("Keywords = " & RMRpt1.SummaryInfo.keywords, "Keywords = " & RMRpt2.SummaryInfo.keywords, diffformI)
        compareText("Comments = " & RMRpt1.SummaryInfo.comments, "Comments = " & RMRpt2.SummaryInfo.comments, diffformI)
        compareText("Subject = " & RMRpt1.SummaryInfo.subject, "Subject = " & RMRpt2.SummaryInfo.subject, diffformI)
        ' A " " pair is equal on both sides and prints as a same line with blank text, used as a
        ' spacer between header sections.
        compareText(" ", " ", diffformI)

        compareText("Report Statistics", "Report Statistics", diffformI)
        compareText("Last Saved By = " & RMRpt1.Statistics.LastSavedBy, "Last Saved By = " & RMRpt2.Statistics.LastSavedBy, diffformI)
        compareText("Revision Number = " & RMRpt1.Statistics.revisionNumber, "Revision Number = " & RMRpt2.Statistics.revisionNumber, diffformI)
        compareText("Total Edit Time = " & RMRpt1.Statistics.TotalEditTime, "Total Edit Time = " & RMRpt2.Statistics.TotalEditTime, diffformI)
        compareText("Last Printed = " & RMRpt1.Statistics.LastPrinted, "Last Printed = " & RMRpt2.Statistics.LastPrinted, diffformI)
        compareText("Created = " & RMRpt1.Statistics.Created, "Created = " & RMRpt2.Statistics.Created, diffformI)
        compareText("Last Saved = " & RMRpt1.Statistics.LastSaved, "Last Saved = " & RMRpt2.Statistics.LastSaved, diffformI)
        compareText(" ", " ", diffformI)

        compareText("Report Options", "Report Options", diffformI)
        compareText(" ", " ", diffformI)

        compareText("Page Setup", "Page Setup", diffformI)
        compareText("Top Margin = " & RMRpt1.PrintOptions.PageMargins.topMargin, "Top Margin = " & RMRpt2.PrintOptions.PageMargins.topMargin, diffformI)
        compareText("Bottom Margin = " & RMRpt1.PrintOptions.PageMargins.bottomMargin, "Bottom Margin = " & RMRpt2.PrintOptions.PageMargins.bottomMargin, diffformI)
        compareText("Left Margin = " & RMRpt1.PrintOptions.PageMargins.leftMargin, "Left Margin = " & RMRpt2.PrintOptions.PageMargins.leftMargin, diffformI)
        compareText("Right Margin = " & RMRpt1.PrintOptions.PageMargins.rightMargin, "Right Margin = " & RMRpt2.PrintOptions.PageMargins.rightMargin, diffformI)
        compareText(" ", " ", diffformI)

        compareText("Printer Details", "Printer Details", diffformI)

        compareText("Printer Name = " & RMRpt1.PrintOptions.PrinterName, "Printer Name = " & RMRpt2.PrintOptions.PrinterName, diffformI)
        compareText("Printer Driver = " & RMRpt1.PrintOptions.DriverName, "Printer Driver = " & RMRpt2.PrintOptions.DriverName, diffformI)
        compareText("Printer Port = " & RMRpt1.PrintOptions.PortName, "Printer Port = " & RMRpt2.PrintOptions.PortName, diffformI)
        compareText("Printer Duplex Option = " & RMRpt1.PrintOptions.PrinterDuplex, "Printer Duplex Option = " & RMRpt2.PrintOptions.PrinterDuplex, diffformI)
        compareText("Paper Orientation = " & RMRpt1.PrintOptions.PaperOrientation, "Paper Orientation = " & RMRpt2.PrintOptions.PaperOrientation, diffformI)
        compareText("Paper Size = " & RMRpt1.PrintOptions.PaperSize, "Paper Size = " & RMRpt2.PrintOptions.PaperSize, diffformI)
        compareText("Paper Source = " & RMRpt1.PrintOptions.PaperSource, "Paper Source = " & RMRpt2.PrintOptions.PaperSource, diffformI)
        compareText(" ", " ", diffformI)

        compareText("Report Definition", "Report Definition", diffformI)
        compareText(" ", " ", diffformI)

    End Sub

    ''' <summary>
    ''' Formats a row number for the two number columns. Five spaces go before the number, the last
    ''' four characters are kept and one space is added, so the result is always five characters
    ''' wide. For 7 this gives "   7 ", and for 12345 it gives "2345 ". dontIncrement is not read.
    ''' </summary>
    Private Function getRowNumber(ByVal rowNum As Long, Optional ByVal dontIncrement As Boolean = False) As String

        Dim rowNumber As String

        rowNumber = Microsoft.VisualBasic.Right("     " & rowNum, 4) & " "

        Return rowNumber
    End Function

    Private Sub setDefaultRtbStyle(ByVal rtb As RichTextBox)

        Dim lastStyle As FontStyle

        lastStyle = rtb.Font.Style
        ' Row-prefix numbers are written in black, whatever color the previous line used.
        rtb.SelectionColor = Color.Black
        lastStyle = FontStyle.Regular

    End Sub

    ''' <summary>
    ''' Sets color and font for the next text inserted into the rich-text box. Added lines are
    ''' green, deleted lines red with strikeout, same lines black and regular. Modified lines are
    ''' blue, and textFileNum matters only for them.
    ''' </summary>
    Private Sub setRtbStyle(ByVal rtb As RichTextBox, ByVal insertType As diffState, ByVal textFileNum As Long)
        ' *** 1 for original, 2 for modified
        Dim textColor As Color
        Dim lastFont As New Font(rtb.Font, FontStyle.Regular)

        Select Case insertType
            Case diffState.diffModified
                lastFont = New Font(rtb.Font, FontStyle.Regular)
                textColor = Color.Blue

                ' A modified pair prints file 1 first and then file 2, so the file 1 version shows
                ' struck out above the file 2 version.
                If textFileNum = 1 Then lastFont = New Font(rtb.Font, FontStyle.Strikeout)

            Case diffState.diffAdded
                lastFont = New Font(rtb.Font, FontStyle.Regular)
                textColor = Color.Green

            Case diffState.diffDeleted
                lastFont = New Font(rtb.Font, FontStyle.Strikeout)
                textColor = Color.Red

            Case diffState.diffSame
                lastFont = New Font(rtb.Font, FontStyle.Regular)
                textColor = Color.Black

        End Select

        rtb.SelectionFont = lastFont
        rtb.SelectionColor = textColor

    End Sub

    ''' <summary>
    ''' Writes the row-number prefix for one rich-text line. The side a line does not belong to gets
    ''' five spaces, matching the width from getRowNumber, so the text column lines up. The counters
    ''' are passed by reference, so each line advances them.
    ''' </summary>
    Private Sub writeRowPrefix(ByVal rtb As RichTextBox, ByRef rowNum1 As Long, ByRef rowNum2 As Long, ByVal diffIndicator As String, ByVal insertType As diffState, ByVal textFileNum As Long)

        setDefaultRtbStyle(rtb)

        ' Each case prints a number only in the column of the file the line belongs to and
        ' advances only that file's counter, so each file's numbering counts only its own lines.
        Select Case insertType

            Case diffState.diffAdded
                rtb.SelectedText = "     " & getRowNumber(rowNum2)
                rowNum2 += 1

            Case diffState.diffDeleted
                rtb.SelectedText = getRowNumber(rowNum1) & "     "
                rowNum1 += 1
            Case diffState.diffModified
                If textFileNum = 1 Then
                    rtb.SelectedText = getRowNumber(rowNum1) & "     "
                    rowNum1 += 1
                Else
                    rtb.SelectedText = "     " & getRowNumber(rowNum2)
                    rowNum2 += 1
                End If
            Case diffState.diffSame
                ' A same line belongs to both files, so both numbers print and both counters
                ' advance: counters 4 and 6 give the prefix "   4    6 " and become 5 and 7.
                rtb.SelectedText = getRowNumber(rowNum1) & getRowNumber(rowNum2)
                rowNum1 += 1
                rowNum2 += 1
        End Select

    End Sub



    ''' <summary>
    ''' Appends text to the rich-text view as one line per CRLF-separated part, each preceded by its
    ''' row prefix and styled by insertType. rowNum1 and rowNum2 are passed by reference down to
    ''' writeRowPrefix, so the caller's counters advance once per written line. diffIndicator and
    ''' diffFormI do not change the output.
    ''' </summary>
    Private Sub writeToRtb(ByVal rtb As RichTextBox, ByVal text As String, _
                                 ByVal insertType As diffState, _
                                 ByRef rowNum1 As Long, _
                                 ByRef rowNum2 As Long, _
                                 ByVal diffIndicator As String, _
                                 ByVal diffFormI As DiffForm, _
                                 Optional ByVal textFileNum As Long = 1)

        Dim regex As Regex
        Dim lineBreakCount As Long
        Dim i As Long
        Dim lines() As String

        If text = "1-0" Then
            text = text
        End If

        ' Counts CRLF pairs only, so text with lone LF characters still counts as one line;
        ' IgnoreCase has no effect on this pattern.
        regex = New Regex(vbCrLf, RegexOptions.IgnoreCase)
        lineBreakCount = regex.Matches(text).Count

        ' Text without line breaks is written as one line. An empty string takes the other branch,
        ' where Split returns one empty element, so it still writes one numbered, empty line.
        If text <> "" And lineBreakCount = 0 Then
            writeRowPrefix(rtb, rowNum1, rowNum2, diffIndicator, insertType, textFileNum)
            setRtbStyle(rtb, insertType, textFileNum)
            rtb.SelectedText = text & vbLf
        Else
            ' A trailing CRLF, which getRptObjectDetails always adds, yields an empty last element
            ' and so one extra blank numbered line.
            lines = Split(text, vbCrLf)

            For i = 0 To UBound(lines)

                writeRowPrefix(rtb, rowNum1, rowNum2, diffIndicator, insertType, textFileNum)
                setRtbStyle(rtb, insertType, textFileNum)
                rtb.SelectedText = lines(i) & vbLf
            Next
        End If

    End Sub

    Private Sub setLineFormat(ByVal thisline As DataGridViewRow, ByVal insertType As diffState, ByVal rowNum1 As Long, ByVal rowNum2 As Long, ByVal diffformI As DiffForm)

    End Sub


    ''' <summary>
    ''' Appends text to a grid as one row per CRLF-separated part: the indicator, both row numbers
    ''' and the tab-indented text in four cells, then it styles the text cell. Both counters advance
    ''' by one per row, whatever the state. Returns the number of rows written, after padding with
    ''' blank rows up to minLines; callers use this to keep side-by-side grids the same height.
    ''' diffFormI is not read.
    ''' </summary>
    Private Function writeToGrid(ByVal grid As DataGridView, ByVal text As String, ByVal insertType As diffState, ByRef rowNum1 As Long, ByRef rowNum2 As Long, ByVal diffIndicator As String, ByVal diffFormI As DiffForm, ByVal chgtype As Integer, Optional ByVal minLines As Long = 0) As Long

        Dim i As Long

        Dim newLine, row As DataGridViewRow
        Dim newRow, regex As Regex
        Dim prevLineRowNum1 As Long, prevLineRowNum2 As Long

        Dim lastbold, lastitalic, laststrikeout, cr As Boolean
        Dim lines() As String
        Dim lineBreakCount As Long
        Dim lineCount As Long

        ' *** return value for linecount displayed
        lineCount = 0

        ' Counts only CRLF pairs; this count decides between the single-row path and the split
        ' path.
        regex = New Regex(vbCrLf, RegexOptions.IgnoreCase)
        lineBreakCount = regex.Matches(text).Count

        ' The single-row path picks its style from insertType; the split path below picks it from
        ' chgtype.
        If text <> "" And lineBreakCount = 0 Then
            With grid
                ' getRowNumber runs before the increments, so a row shows the counter values it
                ' was written with: counters 0 and 0 print "   0 " in both number columns, and
                ' then both become 1.
                .Rows.Add(diffIndicator, getRowNumber(rowNum1), getRowNumber(rowNum2), vbTab & text)
            End With
            ' The row just added is styled through its index, RowCount - 1.
            prevLineRowNum1 = grid.RowCount - 1
            rowNum1 += 1
            rowNum2 += 1

            With grid.Rows(prevLineRowNum1)

                ' Only cell 3, the text, is styled, while the indicator and number cells keep the
                ' grid's default style. diffNA falls to Case Else and keeps the default style as
                ' well.
                Select Case insertType
                    Case diffState.diffSame

                        .Cells(3).Style.ForeColor = Color.Black
                        .Cells(3).Style.Font = fontrowregular

                    Case diffState.diffAdded

                        .Cells(3).Style.ForeColor = Color.Green
                        .Cells(3).Style.Font = fontrowitalic

                    Case diffState.diffDeleted

                        .Cells(3).Style.ForeColor = Color.Red
                        .Cells(3).Style.Font = fontrowstrikeout

                    Case diffState.diffModified

                        .Cells(3).Style.ForeColor = Color.Blue

                        ' The test runs after the increments. For file 1 text of a modified pair,
                        ' printDetails passes a literal 0 for rowNum2, which reads 1 here, so that
                        ' single-row text gets italic strikeout. File 2 text normally carries a
                        ' higher value and is only italic.
                        If rowNum2 = 1 Or Len(rowNum2) = 0 Then
                            .Cells(3).Style.Font = fontrowitalicstrikeout
                        Else
                            .Cells(3).Style.Font = fontrowitalic
                        End If

                    Case Else

                End Select
            End With

            lineCount = 1
        Else
            ' Split always returns at least one element, so this path writes at least one row,
            ' even for empty text.
            lines = Split(text, vbCrLf)

            ' *** write to grid
            For i = 0 To UBound(lines)

                With grid
                    .Rows.Add(diffIndicator, getRowNumber(rowNum1), getRowNumber(rowNum2), vbTab & lines(i))
                End With
                prevLineRowNum1 = grid.RowCount - 1
                rowNum1 += 1
                rowNum2 += 1
                lineCount = lineCount + 1

                With grid.Rows(prevLineRowNum1)
                    ' Callers pass the DiffItem's own state as chgtype, so on this path the
                    ' styling follows the item rather than insertType.
                    Select Case chgtype
                        Case diffState.diffSame

                            .Cells(3).Style.ForeColor = Color.Black
                            .Cells(3).Style.Font = fontrowregular

                        Case diffState.diffAdded

                            .Cells(3).Style.ForeColor = Color.Green
                            .Cells(3).Style.Font = fontrowitalic

                        Case diffState.diffDeleted

                            .Cells(3).Style.ForeColor = Color.Red
                            .Cells(3).Style.Font = fontrowstrikeout

                        Case diffState.diffModified

                            .Cells(3).Style.ForeColor = Color.Blue

                            If rowNum2 = 1 Or Len(rowNum2) = 0 Then
                                .Cells(3).Style.Font = fontrowitalicstrikeout
                            Else
                                .Cells(3).Style.Font = fontrowitalic
                            End If
                    End Select
                End With
            Next
        End If

        ' Padding rows hold only three values, the indicator, an empty number and a tab, so the
        ' text cell stays empty, and the counters do not advance for them. Example: "" with
        ' minLines 3 writes one split row and two padding rows, and returns 3.
        If lineCount < minLines Then
            For i = lineCount To minLines - 1
                With grid
                    .Rows.Add(diffIndicator, "", vbTab)
                    lineCount = lineCount + 1
                End With
            Next
        End If

        ' *** return value
        writeToGrid = lineCount

    End Function


    ''' <summary>
    ''' Writes one item pair to every view. An item1 means a same, deleted or modified pair; item1
    ''' Nothing with an item2 means an added item. grd1 and grd2 show the two files side by side and
    ''' grdDiff the combined listing, while grd1Diff, grd2Diff and grdCombinedDiff receive only
    ''' changed items. States not handled below write nothing.
    ''' </summary>
    Private Sub printDetails(ByVal item1 As DiffItem, ByVal item2 As DiffItem, ByVal diffFormI As DiffForm)
        Dim indicator As String
        Dim lineCount, totLineCount As Long

        ' writeToRtb prints from these copies and advances them; they are kept as the rich-text
        ' counters at the end.
        Dim fileNo1RowNum = file1RowNum
        Dim fileNo2RowNum = file2RowNum

        ' *** save these to use most current after original are printed
        Dim lastShowNo1RowNum = file1RowNum
        Dim lastShowNo2RowNum = file2RowNum

        ' The diff-only grids number their rows from copies of the main grids' counters taken at
        ' entry, so each changed row shows the same numbers as in grd1, grd2 or grdDiff; the
        ' copies are dropped at the end and never advance the shared counters.
        Dim grd1DiffRowNum1 = g1f1RowNum
        Dim grd1DiffRowNum2 = g1f2RowNum

        Dim grd2DiffRowNum1 = g2f1RowNum
        Dim grd2DiffRowNum2 = g2f2RowNum

        Dim combinedDiffRowNum1 = gcf1RowNum
        Dim combinedDiffRowNum2 = gcf2RowNum

        If Not item1 Is Nothing Then


            Select Case item1.state

                ' Same pairs go to grd1, grd2 and grdDiff with a blank indicator; grdDiff gets the
                ' text only once, since both sides read the same.
                Case DiffItem.diffState.diffSame
                    indicator = " "
                    lineCount = writeToGrid(diffFormI.grd1, item1.rmObjectText, diffState.diffSame, g1f1RowNum, g1f2RowNum, indicator, diffFormI, item1.state, 0)
                    lineCount = writeToGrid(diffFormI.grd2, item2.rmObjectText, diffState.diffSame, g2f1RowNum, g2f2RowNum, indicator, diffFormI, item1.state, 0)
                    lineCount = writeToGrid(diffFormI.grdDiff, item1.rmObjectText, diffState.diffSame, gcf1RowNum, gcf2RowNum, indicator, diffFormI, item1.state, 0)

                    ' When gViewAll is not -1 the method returns here, before the rich-text write
                    ' and before the counters are stored back.
                    If gViewAll <> -1 Then Exit Sub

                    writeToRtb(diffFormI.rtbRptDiff, item1.rmObjectText, diffState.diffSame, fileNo1RowNum, fileNo2RowNum, indicator, diffFormI, 1)

                Case DiffItem.diffState.diffDeleted
                    ' Changed rows carry this indicator character, while same rows carry a space.
                    indicator = Microsoft.VisualBasic.Chr(133)

                    lineCount = writeToGrid(diffFormI.grd1, item1.rmObjectText, diffState.diffDeleted, g1f1RowNum, g1f2RowNum, indicator, diffFormI, item1.state, 0)
                    ' Empty text with minLines set to the row count just written to grd1 gives
                    ' grd2 as many rows, so the two grids keep the same height. Example: a
                    ' three-line deleted item writes three rows to grd1, then one empty row and
                    ' two padding rows to grd2.
                    lineCount = writeToGrid(diffFormI.grd2, "", diffState.diffDeleted, g2f1RowNum, g2f2RowNum, indicator, diffFormI, item1.state, lineCount)
                    lineCount = writeToGrid(diffFormI.grdDiff, item1.rmObjectText, diffState.diffDeleted, gcf1RowNum, gcf2RowNum, indicator, diffFormI, item1.state, 0)

                    lineCount = writeToGrid(diffFormI.grd1Diff, item1.rmObjectText, diffState.diffDeleted, grd1DiffRowNum1, grd1DiffRowNum2, indicator, diffFormI, item1.state, 0)
                    ' The same padding keeps grd2Diff level with grd1Diff.
                    lineCount = writeToGrid(diffFormI.grd2diff, "", diffState.diffDeleted, grd2DiffRowNum1, grd2DiffRowNum2, indicator, diffFormI, item1.state, lineCount)
                    lineCount = writeToGrid(diffFormI.grdCombinedDiff, item1.rmObjectText, diffState.diffDeleted, combinedDiffRowNum1, combinedDiffRowNum2, indicator, diffFormI, item1.state, 0)

                    writeToRtb(diffFormI.rtbRptDiff, item1.rmObjectText, diffState.diffDeleted, fileNo1RowNum, fileNo2RowNum, indicator, diffFormI, 1)

                Case DiffItem.diffState.diffModified
                    indicator = Microsoft.VisualBasic.Chr(133)

                    ' A literal 0 passed to a ByRef counter gives writeToGrid a temporary, so only
                    ' this side's counter advances: file 1 text moves only the file 1 counters,
                    ' and file 2 text only the file 2 counters.
                    lineCount = writeToGrid(diffFormI.grd1, item1.rmObjectText, diffState.diffModified, g1f1RowNum, 0, indicator, diffFormI, item1.state, 0)
                    lineCount = writeToGrid(diffFormI.grd2, item2.rmObjectText, diffState.diffModified, 0, g2f2RowNum, indicator, diffFormI, item1.state, 0)
                    lineCount = writeToGrid(diffFormI.grdDiff, item1.rmObjectText, diffState.diffModified, gcf1RowNum, 0, indicator, diffFormI, item1.state, 0)
                    ' grdDiff and grdCombinedDiff receive both versions, file 1 text first and
                    ' file 2 text below it.
                    lineCount = writeToGrid(diffFormI.grdDiff, item2.rmObjectText, diffState.diffModified, 0, gcf2RowNum, indicator, diffFormI, item1.state, 0)

                    lineCount = writeToGrid(diffFormI.grd1Diff, item1.rmObjectText, diffState.diffModified, grd1DiffRowNum1, grd1DiffRowNum2, indicator, diffFormI, item1.state, 0)
                    lineCount = writeToGrid(diffFormI.grd2diff, item2.rmObjectText, diffState.diffModified, grd2DiffRowNum1, grd2DiffRowNum2, indicator, diffFormI, item1.state, 0)

                    lineCount = writeToGrid(diffFormI.grdCombinedDiff, item1.rmObjectText, diffState.diffModified, combinedDiffRowNum1, 0, indicator, diffFormI, item1.state, 0)
                    lineCount = writeToGrid(diffFormI.grdCombinedDiff, item2.rmObjectText, diffState.diffModified, 0, combinedDiffRowNum2, indicator, diffFormI, item1.state, 0)

                    ' Two rich-text writes, textFileNum 1 then 2, give the struck-out file 1 line
                    ' followed by the file 2 line, each numbered only in its own column.
                    writeToRtb(diffFormI.rtbRptDiff, item1.rmObjectText, diffState.diffModified, fileNo1RowNum, fileNo2RowNum, indicator, diffFormI, 1)
                    writeToRtb(diffFormI.rtbRptDiff, item2.rmObjectText, diffState.diffModified, fileNo1RowNum, fileNo2RowNum, indicator, diffFormI, 2)


                    ' *** add lines
                    If diffFormI.grd1.Rows.Count < diffFormI.grd2.Rows.Count Then
                        ' The two versions can span different numbers of lines, so the shorter
                        ' grid of each pair is padded to the other's row count. Example: grd1 at
                        ' 40 rows and grd2 at 43 give minLines 3, which writes one empty row and
                        ' two padding rows to grd1.
                        lineCount = writeToGrid(diffFormI.grd1, "", diffState.diffDeleted, g1f1RowNum, g1f2RowNum, indicator, diffFormI, item1.state, diffFormI.grd2.Rows.Count - diffFormI.grd1.Rows.Count)
                    End If

                    If diffFormI.grd1.Rows.Count > diffFormI.grd2.Rows.Count Then
                        lineCount = writeToGrid(diffFormI.grd2, "", diffState.diffAdded, g2f1RowNum, g2f2RowNum, indicator, diffFormI, item1.state, diffFormI.grd1.Rows.Count - diffFormI.grd2.Rows.Count)
                    End If

                    If diffFormI.grd1Diff.Rows.Count < diffFormI.grd2diff.Rows.Count Then
                        lineCount = writeToGrid(diffFormI.grd1Diff, "", diffState.diffDeleted, grd1DiffRowNum1, grd1DiffRowNum2, indicator, diffFormI, item1.state, diffFormI.grd2diff.Rows.Count - diffFormI.grd1Diff.Rows.Count)
                    End If

                    If diffFormI.grd1Diff.Rows.Count > diffFormI.grd2diff.Rows.Count Then
                        lineCount = writeToGrid(diffFormI.grd2diff, "", diffState.diffAdded, grd2DiffRowNum1, grd2DiffRowNum2, indicator, diffFormI, item1.state, diffFormI.grd1Diff.Rows.Count - diffFormI.grd2diff.Rows.Count)
                    End If

            End Select

        ElseIf Not item2 Is Nothing Then

            Select Case item2.state

                ' For a lone item2 only the added state is handled. Its text goes to grd2, grdDiff
                ' and the file 2 diff-only grid, and padding goes to the file 1 grids.
                Case DiffItem.diffState.diffAdded

                    indicator = Microsoft.VisualBasic.Chr(133)

                    ' These reassign the values taken at entry, since nothing has been written yet
                    ' in this call.
                    fileNo1RowNum = file1RowNum
                    fileNo2RowNum = file2RowNum

                    lastShowNo1RowNum = file1RowNum
                    lastShowNo2RowNum = file2RowNum

                    grd1DiffRowNum1 = g1f1RowNum
                    grd1DiffRowNum2 = g1f2RowNum

                    grd2DiffRowNum1 = g2f1RowNum
                    grd2DiffRowNum2 = g2f2RowNum

                    combinedDiffRowNum1 = gcf1RowNum
                    combinedDiffRowNum2 = gcf2RowNum

                    lineCount = writeToGrid(diffFormI.grd2, item2.rmObjectText, diffState.diffAdded, g2f1RowNum, g2f2RowNum, indicator, diffFormI, item2.state, 0)
                    lineCount = writeToGrid(diffFormI.grd1, "", diffState.diffAdded, g1f1RowNum, g1f2RowNum, indicator, diffFormI, item2.state, lineCount)
                    lineCount = writeToGrid(diffFormI.grdDiff, item2.rmObjectText, diffState.diffAdded, gcf1RowNum, gcf2RowNum, indicator, diffFormI, item2.state, 0)

                    lineCount = writeToGrid(diffFormI.grd2diff, item2.rmObjectText, diffState.diffAdded, grd2DiffRowNum1, grd2DiffRowNum2, indicator, diffFormI, item2.state, 0)
                    lineCount = writeToGrid(diffFormI.grd1Diff, "", diffState.diffAdded, grd1DiffRowNum1, grd1DiffRowNum2, indicator, diffFormI, item2.state, lineCount)
                    lineCount = writeToGrid(diffFormI.grdCombinedDiff, item2.rmObjectText, diffState.diffAdded, combinedDiffRowNum1, combinedDiffRowNum2, indicator, diffFormI, item2.state, 0)

                    ' textFileNum receives item2.state here; writeRowPrefix and setRtbStyle ignore
                    ' it for added lines, which always use the file 2 column and green text.
                    fileNo2RowNum = file2RowNum
                    writeToRtb(diffFormI.rtbRptDiff, item2.rmObjectText, diffState.diffAdded, fileNo1RowNum, fileNo2RowNum, indicator, diffFormI, item2.state)
            End Select
        End If

        ' Stores the advanced rich-text counters for the next item; the early return for same
        ' items skips this.
        file1RowNum = fileNo1RowNum
        file2RowNum = fileNo2RowNum
    End Sub


    ''' <summary>
    ''' Compares the main report and every subreport position. Index 0 is the main report and index
    ''' n from 1 is each file's nth subreport, so the loop runs from 0 up to the larger subreport
    ''' count, inclusive. Where only one file has a subreport at an index, it is compared against an
    ''' RMReport built from an empty path.
    ''' </summary>
    Private Sub CompareSubRptMain(ByVal RMRpt1 As RMReport, ByVal RMRpt2 As RMReport, ByVal diffformI As DiffForm)
        ' *** compare main report
        ' *** get the number of each
        Dim r1SubReportCount As Integer
        Dim r2SubReportCount As Integer

        Dim subReportMxCount As Integer

        Dim forCounter As Integer

        Dim r1SubReport As RMReport
        Dim r2SubReport As RMReport
        Dim emptySubReport As RMReport

        ' Only the counts are read here; getSubReport fetches the reports index by index.
        r1SubReportCount = RMRpt1.SubReports.Count
        r2SubReportCount = RMRpt2.SubReports.Count

        ' *** find the max count
        subReportMxCount = r1SubReportCount
        If r1SubReportCount < r2SubReportCount Then
            subReportMxCount = r2SubReportCount
        End If

        ' The bound is inclusive: with 2 subreports in file 1 and 3 in file 2 the loop visits 0 to
        ' 3, and at index 3 only file 2 has a subreport.
        For forCounter = 0 To subReportMxCount
            ' *** main report?
            If forCounter = 0 Then
                processingSR = False
            Else
                processingSR = True
            End If

            ' Index n reads SubReports(n - 1), so n <= count means the file has that position;
            ' index 0 always passes.
            If forCounter <= r1SubReportCount And forCounter <= r2SubReportCount Then
                ' *** both files have a subreport
                r1SubReport = getSubReport(RMRpt1, forCounter, diffformI)
                r2SubReport = getSubReport(RMRpt2, forCounter, diffformI)

                compareReportDetails(r1SubReport, r2SubReport, diffformI)

                ' *** file 1 has the subreport, file 2 does not
            ElseIf forCounter <= r1SubReportCount Then

                ' File 1 has this subreport and file 2 does not, so file 1's subreport is compared
                ' against a report built from an empty path.
                r1SubReport = getSubReport(RMRpt1, forCounter, diffformI)

                emptySubReport = New RMReport("", RMConfig.isDemo, RMConfig.isRegistered, RMConfig.ShowSQL, RMConfig.PromptForParameters)
                compareReportDetails(r1SubReport, emptySubReport, diffformI)

                ' *** file 2 has the subreport, file 1 does not
            Else
                ' The mirror case, for a subreport that only file 2 has.
                emptySubReport = New RMReport("", RMConfig.isDemo, RMConfig.isRegistered, RMConfig.ShowSQL, RMConfig.PromptForParameters)
                r2SubReport = getSubReport(RMRpt2, forCounter, diffformI)
                compareReportDetails(emptySubReport, r2SubReport, diffformI)

            End If
        Next

    End Sub

    ''' <summary>
    ''' 0 returns the master report itself; n from 1 returns its nth subreport, SubReports(n - 1).
    ''' </summary>
    Public Function getSubReport(ByVal masterReport As RMReport, ByVal subReportNum As Integer, ByVal diffformI As DiffForm) As RMReport

        If subReportNum = 0 Then
            getSubReport = masterReport
        Else
            getSubReport = masterReport.SubReports(subReportNum - 1)
        End If

    End Function
    Private Sub compareReportAlerts(ByVal rmSR1 As RMReport, ByVal rmSR2 As RMReport, ByVal DiffFormI As DiffForm)

    End Sub

    ' ****************************
    ' *** this is the main function which breaks the two DiffObject arrays into same, added, deleted, modified
    Private Function makeDiffObjectArray(ByVal objects As Object, ByVal collType As String, ByVal rptNum As Integer, ByVal DiffFormI As DiffForm) As DiffItems
        ' Flattens one category of a report into a DiffItems list whose items all start as diffNA,
        ' the state compareDiffArrays treats as unpaired. collType picks how objects is read and
        ' what text each item carries. Nested categories build child lists: areas hold sections,
        ' sections hold report objects, servers hold tables, and tables hold fields. rptNum
        ' records which file the items came from, and any other collType value returns an empty
        ' list.
        Dim counter As Long
        Dim aCounter As Long
        Dim sCounter As Long
        Dim gCounter As Long
        Dim fieldCounter As Long
        Dim linkCounter As Long
        Dim sortCounter As Long
        Dim value As String


        ' *** used by generic routine
        Dim diffArray As New DiffItems()
        Dim sectionDiffArray, sectionDiffObjectArray As DiffItems


        Dim secCount As Long
        Dim rptObjectCount As Long
        Dim rptObject As RMRptObject
        Dim dbServer As RMDBServer
        Dim dbServerName As String

        Dim section As RMSection
        Dim formula As RMFormulaField
        Dim dbField As RMDBField
        Dim dbTable As RMTable
        Dim linkCount As Long

        Dim dbServerConnProps As String
        Dim dbServerConnProp As String

        Dim tableLink As RMTableLink
        Dim group As RMGroup
        Dim groupName As String
        Dim groupDiffArray As DiffItems
        Dim area As RMArea
        Dim tmpDiffArray As New DiffItems()
        Dim fieldDiffArray As New DiffItems()
        Dim recordSelectionFormula As String
        Dim recordSortField As RMSortField
        Dim parameter As RMParameterField
        Dim runningTotal As RMRunningTotalField
        Dim condition1, condition2 As String
        Dim SQLQuery As String
        Dim caption As String

        ' objects is late bound, so each case relies on the shape its callers pass: a collection
        ' for most cases, a string for the record selection, SQL and caption cases, and a group
        ' filter or Nothing for group selection.
        Select Case collType
            Case "areas"
                rptObjectCount = 0
                ' For each section of an area, a blank " " item is added to the top-level list
                ' before the area item itself. Example: an area with three sections adds three
                ' blank items and then the area, whose children are those three sections.
                For counter = 0 To objects.Count - 1
                    area = objects(counter)

                    tmpDiffArray = New DiffItems()
                    For sCounter = 0 To area.Sections.Count - 1
                        ' *** add a blank row for readability
                        diffArray.Add(Nothing, rptNum, diffState.diffNA, -1, collType, " ")

                        section = area.Sections(sCounter)
                        sectionDiffObjectArray = New DiffItems()

                        log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & "- comparing section " & section.name & "")
                        For objCounter As Long = 0 To section.ReportObjects.Count - 1
                            rptObject = section.ReportObjects(objCounter)

                            log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & "- comparing rptobject " & section.ReportObjects(objCounter).DisplayName & "")
                            ' Each report object becomes a child item whose kind is rptObject.kind
                            ' and whose text is the multi-line description from
                            ' getRptObjectDetails; objCounter supplies the ordinal that
                            ' description starts with.
                            sectionDiffObjectArray.Add(rptObject, rptNum, diffState.diffNA, -1, rptObject.kind, getRptObjectDetails(rptObject, objCounter))

                            rptObjectCount += 1
                        Next
                        ' Section text is the name, a CRLF and the section's own ToString;
                        ' compareSections relies on everything before the first CRLF being the
                        ' name.
                        tmpDiffArray.Add(section, rptNum, diffState.diffNA, -1, "sections", section.name & Chr(13) & Chr(10) & "  " & section.ToString(), sectionDiffObjectArray)
                    Next

                    ' The area item carries empty text and holds its section list as children.
                    diffArray.Add(area, rptNum, diffState.diffNA, -1, collType, "", tmpDiffArray)
                Next


            Case "crFormulaField"

                ' *** build arrays
                For formulaCounter As Long = 0 To objects.Count - 1
                    formula = objects(formulaCounter)

                    ' Formula text is "name, formula text", so two formulas with the same name but
                    ' different bodies differ only after the comma.
                    diffArray.Add(formula, rptNum, diffState.diffNA, -1, collType, formula.name & ", " & formula.text)

                Next

            Case "SortField"

                ' *** build arrays
                For sortCounter = 0 To objects.Count - 1
                    recordSortField = objects(sortCounter)

                    ' One "name, direction" item per sort field, in the collection's order.
                    diffArray.Add(recordSortField, rptNum, diffState.diffNA, -1, collType, recordSortField.name & ", " & recordSortField.direction)

                Next
            Case "dbServers"

                ' *** build arrays
                For DBServerCount As Long = 0 To objects.Count - 1
                    dbServer = objects(DBServerCount)

                    ' A server with an empty DisplayName is labelled by its serverName instead.
                    If dbServer.DisplayName <> "" Then
                        dbServerName = dbServer.DisplayName
                    Else
                        dbServerName = dbServer.serverName
                    End If

                    ' Only the first connection property enters the texts; a server without any
                    ' gets an empty value in that place.
                    If dbServer.connProps.Count = 0 Then
                        dbServerConnProps = ""
                    Else
                        dbServerConnProps = dbServer.connProps(0)
                    End If


                    ' Each table becomes a child of its server, and each table's fields become its
                    ' children with "longName, type, length" texts.
                    groupDiffArray = New DiffItems()
                    ' *** include tables here...
                    For linkCount = 0 To dbServer.database.tables.Count - 1
                        dbTable = dbServer.database.tables(linkCount)

                        tmpDiffArray = New DiffItems()
                        For fieldCounter = 0 To dbTable.fields.Count - 1

                            dbField = dbTable.fields(fieldCounter)

                            tmpDiffArray.Add(dbField, rptNum, diffState.diffNA, -1, "dbFields", dbField.longName & ", " & dbField.type & ", " & dbField.length)

                        Next

                        groupName = dbTable.name

                        ' Table text also carries the database kind, the server label and the
                        ' first connection property, so a table under a differently labelled
                        ' server gets a different text.
                        groupDiffArray.Add(dbTable, rptNum, diffState.diffNA, -1, "dbTables", groupName & ", " & dbTable.tableAlias & ", " & dbServer.database.kind & ", " & dbServerName & ", " & dbServerConnProps, tmpDiffArray)

                    Next

                    dbServerName = dbServerName

                    ' The server item holds its tables as children, so once two servers are
                    ' paired, compareDiffArrays goes on to compare their tables and, below them,
                    ' the fields.
                    diffArray.Add(dbServer, rptNum, diffState.diffNA, -1, collType, dbServerName & ", " & dbServerName & ", " & dbServer.database.kind & ", " & dbServerConnProps, groupDiffArray)

                Next

            Case "dbLinks"

                For linkCounter = 0 To objects.Count - 1
                    tableLink = objects.Item(linkCounter)

                    ' Link text is "source fields, join type, target fields, target table", with
                    ' both field lists built by getLinkFields.
                    diffArray.Add(tableLink, rptNum, diffState.diffNA, -1, collType, getLinkFields(tableLink, True) & ", " & tableLink.joinType & ", " & getLinkFields(tableLink, False) & ", " & tableLink.targetTable)

                Next

            Case "groups"

                For counter = 0 To objects.Count - 1
                    group = objects(counter)

                    ' A group's text is its own ToString, so which group changes show up depends
                    ' on what that string includes.
                    diffArray.Add(group, rptNum, diffState.diffNA, -1, collType, objects(counter).ToString())

                Next

            Case "groupSelectionFormula"
                ' objects is the group's RMGroupFilter, or Nothing; its text is its specified-order
                ' filters, one line each.
                If objects IsNot Nothing Then condition1 = Join(objects.filters.ToArray(), vbCrLf)

                ' condition1 is assigned only for a non-Nothing filter, so without one the single
                ' item's text is Nothing, which printCaptions with compareType 1 treats like an
                ' empty text.
                diffArray.Add("", rptNum, diffState.diffNA, -1, collType, condition1)

            Case "recordSelectionFormula"
                ' Concatenating "" turns a Nothing formula into an empty string.
                condition2 = objects & ""

                diffArray.Add(condition2, rptNum, diffState.diffNA, -1, collType, condition2)

            Case "parameters"

                For counter = 0 To objects.Count - 1
                    parameter = objects(counter)


                    ' Parameter text is "name, display name, value source type".
                    diffArray.Add(parameter, rptNum, diffState.diffNA, -1, collType, parameter.name & ", " & parameter.DisplayName & ", " & parameter.ValueSourceType)

                Next

            Case "runningTotals"

                For counter = 0 To objects.Count - 1
                    runningTotal = objects.Item(counter)

                    condition1 = runningTotal.EvaluateCondition
                    condition2 = runningTotal.ResetCondition

                    ' Both conditions are part of the text, so a change in either one makes the
                    ' running total's text differ.
                    diffArray.Add(runningTotal, rptNum, diffState.diffNA, -1, collType, runningTotal.name & ", " & runningTotal.Summarized.name & ", " & runningTotal.type & ", " & condition1 & ", " & condition2)


                Next

            Case "sqlQuery"


                ' The SQL and caption cases always produce exactly one item, even for an empty
                ' string; printCaptions relies on this when it reads item 0 under compareType 1.
                SQLQuery = objects

                diffArray.Add(Nothing, rptNum, diffState.diffNA, -1, collType, SQLQuery)

            Case "caption"


                caption = objects

                diffArray.Add(Nothing, rptNum, diffState.diffNA, -1, collType, caption)

        End Select


        makeDiffObjectArray = diffArray

    End Function

    ' ***
    Protected Function getRptObjectDetails(ByVal rptObject As RMRptObject, ByVal ObjNo As Integer) As String
        ' Builds the multi-line text for one report object. The first line holds ObjNo + 1, the
        ' kind and the display name, plus position and size when the object has a position, or its
        ' name in place of the ordinal when it has none. Kind-specific lines follow, each on a new
        ' CRLF line, then the conditional formulas, and the text always ends with a CRLF. Kinds
        ' without a Case get only the first line.
        Dim rtf As String
        Dim ConditionalFormulas As New List(Of RMConditionalFormula)

        rtf = ""

        With rptObject
            ' compareReportObjects ignores everything before the first comma, so with a position
            ' the leading ordinal plays no part in matching; without one, the name is what gets
            ' ignored.
            If Not .position Is Nothing Then
                rtf = rtf & ObjNo + 1 & ", " & .kind & ": (" & .DisplayName & "), Position=(" & _
                .position.Left & "," & _
                .position.Top & "), Size=(" & _
                .position.Width & " x " & _
                .position.Height & ")"

            Else
                rtf = rtf & .name & ", " & .kind & ": (" & .DisplayName & ")"
            End If
        End With

        ' Each Case casts to the matching RM type, so kind must agree with the object's runtime
        ' type, or CType fails.
        Select Case rptObject.kind

            Case "Blob Field"
                With CType(rptObject, RMBlobObject)
                    rtf = rtf & vbCrLf & "Common: " & .objectFormat.ToString
                    rtf = rtf & vbCrLf & "Border: " & .border.ToString
                    rtf = rtf & vbCrLf & getConditionFormulas(.ConditionalFormulas)
                End With

            Case "Box"
                With CType(rptObject, RMBoxObject)
                    rtf = rtf & vbCrLf & "Common: " & .objectFormat.ToString
                    rtf = rtf & vbCrLf & "Border: " & .border.ToString
                    rtf = rtf & vbCrLf & "Box: " & .ToString
                    rtf = rtf & vbCrLf & getConditionFormulas(.ConditionalFormulas)
                End With


            Case "Chart"
                With CType(rptObject, RMChartObject)
                    rtf = rtf & vbCrLf & "Common: " & .objectFormat.ToString
                    rtf = rtf & vbCrLf & "Border: " & .border.ToString
                    rtf = rtf & vbCrLf & "Chart: " & .ToString
                    rtf = rtf & vbCrLf & getConditionFormulas(.ConditionalFormulas)
                End With

            Case "Crosstab"
                With CType(rptObject, RMCrosstabObject)
                    rtf = rtf & vbCrLf & "Common: " & .objectFormat.ToString
                    rtf = rtf & vbCrLf & "Border: " & .border.ToString
                    rtf = rtf & vbCrLf & getConditionFormulas(.ConditionalFormulas)
                End With

            Case "Field"
                With CType(rptObject, RMFieldObject)
                    rtf = rtf & vbCrLf & "Common: " & .objectFormat.ToString
                    rtf = rtf & vbCrLf & "Border: " & .border.ToString
                    rtf = rtf & vbCrLf & "Font: " & .FontColor.ToString

                    rtf = rtf & vbCrLf & getConditionFormulas(.ConditionalFormulas)
                End With

            Case "Field Heading"
                With CType(rptObject, RMFieldHeadingObject)
                    rtf = rtf & vbCrLf & "Common: " & .objectFormat.ToString
                    rtf = rtf & vbCrLf & "Border: " & .border.ToString
                    rtf = rtf & vbCrLf & "Font: " & .FontColor.ToString
                    rtf = rtf & vbCrLf & "Text: " & .Text.ToString
                    rtf = rtf & vbCrLf & "Text: " & .ContainsMultipleFonts.ToString
                    rtf = rtf & vbCrLf & getConditionFormulas(.ConditionalFormulas)
                End With


            Case "Flash"
                With CType(rptObject, RMFlashObject)
                    rtf = rtf & vbCrLf & "Common: " & .objectFormat.ToString
                    rtf = rtf & vbCrLf & "Border: " & .border.ToString
                    rtf = rtf & vbCrLf & getConditionFormulas(.ConditionalFormulas)
                End With

            Case "Line"
                With CType(rptObject, RMLineObject)
                    rtf = rtf & vbCrLf & "Common: " & .objectFormat.ToString
                    rtf = rtf & vbCrLf & "Line: " & .ToString()
                    rtf = rtf & vbCrLf & getConditionFormulas(.ConditionalFormulas)
                End With

            Case "Map"
                With CType(rptObject, RMMapObject)
                    rtf = rtf & vbCrLf & "Common: " & .objectFormat.ToString
                    rtf = rtf & vbCrLf & "Border: " & .border.ToString
                    rtf = rtf & vbCrLf & getConditionFormulas(.ConditionalFormulas)
                End With

            Case "Olap Grid"
                With CType(rptObject, RMOlapGridObject)
                    rtf = rtf & vbCrLf & "Common: " & .objectFormat.ToString
                    rtf = rtf & vbCrLf & "Border: " & .border.ToString
                    rtf = rtf & vbCrLf & getConditionFormulas(.ConditionalFormulas)
                End With

            Case "Picture"
                With CType(rptObject, RMPictureObject)
                    rtf = rtf & vbCrLf & "Common: " & .objectFormat.ToString
                    rtf = rtf & vbCrLf & "Border: " & .border.ToString
                    rtf = rtf & vbCrLf & "Picture: " & .ToString()
                    rtf = rtf & vbCrLf & getConditionFormulas(.ConditionalFormulas)
                End With

            Case "Subreport"
                With CType(rptObject, RMSubrptObject)
                    rtf = rtf & vbCrLf & "Common: " & .objectFormat.ToString
                    rtf = rtf & vbCrLf & "Border: " & .border.ToString
                    rtf = rtf & vbCrLf & "Subreport: " & .ToString
                    rtf = rtf & vbCrLf & getConditionFormulas(.ConditionalFormulas)
                End With

            Case "Text"
                With CType(rptObject, RMTextObject)
                    rtf = rtf & vbCrLf & "Common: " & .objectFormat.ToString
                    rtf = rtf & vbCrLf & "Border: " & .border.ToString
                    rtf = rtf & vbCrLf & "Font: " & .fontColor.ToString
                    rtf = rtf & vbCrLf & "Text: " & .text.ToString
                    If Not .paragraphs Is Nothing Then
                        rtf = rtf & vbCrLf & "Paragraph: " & .paragraphs.ToString
                    End If
                    rtf = rtf & vbCrLf & getConditionFormulas(.ConditionalFormulas)
                End With


        End Select

        ' With the empty string that getConditionFormulas returns for no formulas, a "Line" object
        ' ends with two CRLFs after its "Line:" line, and writeToGrid splits it into five rows,
        ' the last two empty.
        rtf = rtf & vbCrLf

        Return rtf
    End Function

    ''' <summary>
    ''' Returns "Conditional Formulas" followed by one "property formula" line per entry, or an
    ''' empty string for an empty list, so objects without conditional formulas add no heading.
    ''' </summary>
    Private Function getConditionFormulas(ByVal rmCondFormulas As List(Of RMConditionalFormula))

        Dim i As Integer
        Dim rtf As String

        rtf = "Conditional Formulas"

        If rmCondFormulas.Count > 0 Then

            For i = 0 To rmCondFormulas.Count - 1
                rtf = rtf & vbCrLf & rmCondFormulas(i).prop & " " & rmCondFormulas(i).formula
            Next

            rtf = rtf & ""
        End If

        If rtf = "Conditional Formulas" Then rtf = ""

        Return rtf

    End Function


    ''' <summary>
    ''' Sorts, groups, parameters, formulas, links, servers and running totals follow one pattern.
    ''' Both lists are built, and if either report has entries, a heading and a column caption are
    ''' printed, the lists are compared and written, and a " " spacer ends the block. With
    ''' compareType 0, printCaptions shows each caption only on the side whose list has items.
    ''' </summary>
    Private Sub compareSorts(ByVal rmSR1 As RMReport, ByVal rmSR2 As RMReport, ByVal DiffFormI As DiffForm)
        Dim sr1Sort As DiffItems
        Dim sr2Sort As DiffItems

        sr1Sort = makeDiffObjectArray(rmSR1.RecordSortFields, "SortField", 1, DiffFormI)

        sr2Sort = makeDiffObjectArray(rmSR2.RecordSortFields, "SortField", 2, DiffFormI)

        ' The counts are checked on the report collections, so when both reports have no sort
        ' fields the block prints nothing at all.
        If rmSR1.RecordSortFields.Count <> 0 Or rmSR2.RecordSortFields.Count <> 0 Then

            printCaptions("Sorts", sr1Sort, sr2Sort, 0, DiffFormI)
            printCaptions("Sort Field, Direction", sr1Sort, sr2Sort, 0, DiffFormI)

            ' *** compare the arrays and write the difference
            compareDiffArrays(sr1Sort, sr2Sort, DiffFormI)

            printCaptions(" ", sr1Sort, sr2Sort, 0, DiffFormI)
        End If


    End Sub


    Private Sub compareDbTables(ByVal rmSR1 As RMReport, ByVal rmSR2 As RMReport, ByVal diffformI As DiffForm)

    End Sub


    ''' <summary>
    ''' Each server item carries its tables and their fields as children, so this one block writes
    ''' servers, tables and fields in nested order.
    ''' </summary>
    Private Sub compareDbServers(ByVal rmSR1 As RMReport, ByVal rmSR2 As RMReport, ByVal diffformI As DiffForm)
        Dim rpt1Tables, rpt2Tables As DiffItems
        rpt1Tables = makeDiffObjectArray(rmSR1.DBServers, "dbServers", 1, diffformI)

        rpt2Tables = makeDiffObjectArray(rmSR2.DBServers, "dbServers", 2, diffformI)

        log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & " - compare dbServers")
        If rpt1Tables.Count > 0 Or rpt2Tables.Count > 0 Then

            printCaptions("Servers", rpt1Tables, rpt2Tables, 0, diffformI)
            printCaptions("Server, Database, ConnectionString", rpt1Tables, rpt2Tables, 0, diffformI)

            ' *** compare the arrays and write the difference
            compareDiffArrays(rpt1Tables, rpt2Tables, diffformI)

            printCaptions(" ", rpt1Tables, rpt2Tables, 0, diffformI)
        End If

    End Sub

    ''' <summary>
    ''' Links are built for both reports, and the block appears only when either report has at least
    ''' one link.
    ''' </summary>
    Private Sub compareDbLinks(ByVal rmSR1 As RMReport, ByVal rmSR2 As RMReport, ByVal diffformI As DiffForm)
        Dim sr1Links, sr2Links As DiffItems

        sr1Links = makeDiffObjectArray(rmSR1.TableLinks, "dbLinks", 1, diffformI)

        sr2Links = makeDiffObjectArray(rmSR2.TableLinks, "dbLinks", 2, diffformI)

        If sr1Links.Count > 0 Or sr2Links.Count > 0 Then

            printCaptions("Database Links", sr1Links, sr2Links, 0, diffformI)
            printCaptions("SourceTable, JoinType, Destination, LookupType", sr1Links, sr2Links, 0, diffformI)

            ' *** compare the arrays and write the difference
            compareDiffArrays(sr1Links, sr2Links, diffformI)

            printCaptions(" ", sr1Links, sr2Links, 0, diffformI)

        End If

    End Sub

    ''' <summary>
    ''' compareReportDetails calls this only when RMConfig.ShowFormulas allows; the block appears
    ''' only when either report has formula fields.
    ''' </summary>
    Private Sub compareFormulas(ByVal rmSR1 As RMReport, ByVal rmSR2 As RMReport, ByVal DiffFormI As DiffForm)
        Dim sr1Cf As DiffItems
        Dim sr2Cf As DiffItems

        sr1Cf = makeDiffObjectArray(rmSR1.FormulaFields, "crFormulaField", 1, DiffFormI)

        sr2Cf = makeDiffObjectArray(rmSR2.FormulaFields, "crFormulaField", 2, DiffFormI)


        If sr1Cf.Count > 0 Or sr2Cf.Count > 0 Then

            printCaptions("Formulas", sr1Cf, sr2Cf, 0, DiffFormI)
            printCaptions("Name, Formula", sr1Cf, sr2Cf, 0, DiffFormI)

            ' *** compare the arrays and write the difference
            compareDiffArrays(sr1Cf, sr2Cf, DiffFormI)


            printCaptions(" ", sr1Cf, sr2Cf, 0, DiffFormI)
        End If

    End Sub

    ''' <summary>
    ''' Grades two captions by their text alone. Equal text, case-insensitive, is an exact match,
    ''' one empty text against a non-empty one is no match, and any other pair is partial. Example:
    ''' "Groups" against "" gives NO_MATCH, and "Groups" against "Sorts" gives PARTIAL_MATCH.
    ''' </summary>
    Private Function compareCaption(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As Diff.CompareResultsEnum

        Dim s1 As String
        Dim s2 As String

        s1 = item1.rmObjectText
        s2 = item2.rmObjectText

        If s1 = s2 Then
            compareCaption = CompareResultsEnum.EXACT_MATCH
            Exit Function

        ElseIf (s1 = "" And s2 <> "") Or (s1 <> "" And s2 = "") Then
            compareCaption = CompareResultsEnum.NO_MATCH
            Exit Function
        Else
            compareCaption = CompareResultsEnum.PARTIAL_MATCH
            Exit Function
        End If

    End Function

    Private Function compareAlerts(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As Diff.CompareResultsEnum


    End Function


    ''' <summary>
    ''' If neither report has groups, both lists stay Nothing and nothing is printed; a report without
    ''' groups is compared as one group without a filter.
    ''' </summary>
    Private Sub compareGroupSelection(ByVal rmSR1 As RMReport, ByVal rmSR2 As RMReport, ByVal DiffFormI As DiffForm)
        Dim i As Integer
        Dim j As Integer
        Dim sr1Group As DiffItems = Nothing
        Dim sr2Group As DiffItems = Nothing

        ' *** make a DiffArray hierarch for each report
        For i = 0 To rmSR1.Groups.Count - 1
            sr1Group = makeDiffObjectArray(rmSR1.Groups(i).groupFilter, "groupSelectionFormula", 1, DiffFormI)
        Next

        For j = 0 To rmSR2.Groups.Count - 1
            sr2Group = makeDiffObjectArray(rmSR2.Groups(j).groupFilter, "groupSelectionFormula", 2, DiffFormI)
        Next

        ' *** compare the arrays and write the difference
        If sr1Group IsNot Nothing Or sr2Group IsNot Nothing Then
            ' A report that has no groups gets one item built from a Nothing filter, so both sides
            ' have an item 0 for printCaptions to read.
            If sr1Group Is Nothing Then sr1Group = makeDiffObjectArray(Nothing, "groupSelectionFormula", 1, DiffFormI)
            If sr2Group Is Nothing Then sr2Group = makeDiffObjectArray(Nothing, "groupSelectionFormula", 2, DiffFormI)

            ' compareType 1 prints the heading only on a side whose first item has non-empty text,
            ' so a side without a filter shows no heading.
            printCaptions("Group Selection Formula", sr1Group, sr2Group, 1, DiffFormI)
            compareDiffArrays(sr1Group, sr2Group, DiffFormI)
            printCaptions(" ", sr1Group, sr2Group, 1, DiffFormI)

        End If
    End Sub

    ''' <summary>
    ''' Grades two report objects. Texts that are equal from the first comma onward are an exact
    ''' match; otherwise the same top-left position or the same name is partial, and anything else
    ''' is no match. Example: "3, Text: (Title), Position=(10,20)..." and "5, Text: (Title),
    ''' Position=(10,20)..." match exactly, because the ordinals before the comma are not compared.
    ''' </summary>
    Private Function compareReportObjects(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim item1Field As RMRptObject
        Dim item2Field As RMRptObject

        item1Field = CType(item1.rmObject, RMRptObject)
        item2Field = CType(item2.rmObject, RMRptObject)

        If Mid(item1.rmObjectText, InStr(item1.rmObjectText, ",")) = Mid(item2.rmObjectText, InStr(item2.rmObjectText, ",")) Then
            compareReportObjects = CompareResultsEnum.EXACT_MATCH
            Exit Function
        ElseIf (item1Field.position.Top = item2Field.position.Top And item1Field.position.Left = item2Field.position.Left) Or item1Field.name = item2Field.name Then
            compareReportObjects = CompareResultsEnum.PARTIAL_MATCH
            Exit Function
        Else
            compareReportObjects = CompareResultsEnum.NO_MATCH
        End If
    End Function

    ''' <summary>
    ''' The record selection formula becomes one item per report and is compared as a whole text;
    ''' the block appears only if either formula is non-empty.
    ''' </summary>
    Private Sub compareRecordSelection(ByVal rmSR1 As RMReport, ByVal rmSR2 As RMReport, ByVal DiffFormI As DiffForm)
        Dim sr1Condition As DiffItems
        Dim sr2Condition As DiffItems

        sr1Condition = makeDiffObjectArray(rmSR1.RecordSelectionFormula & "", "recordSelectionFormula", 1, DiffFormI)

        sr2Condition = makeDiffObjectArray(rmSR2.RecordSelectionFormula & "", "recordSelectionFormula", 2, DiffFormI)


        If rmSR1.RecordSelectionFormula <> "" Or rmSR2.RecordSelectionFormula <> "" Then
            printCaptions("Selection Formula", sr1Condition, sr2Condition, 1, DiffFormI)

            ' *** compare the arrays and write the difference
            compareDiffArrays(sr1Condition, sr2Condition, DiffFormI)

            printCaptions(" ", sr1Condition, sr2Condition, 1, DiffFormI)
        End If

    End Sub

    ''' <summary>
    ''' Grades two sections. The same object or equal text is an exact match; otherwise the names,
    ''' the text before the first CRLF, decide. Equal names are partial, and so is a name that
    ''' contains the other name and ends in "a". Example: "Section3a" against "Section3" is partial,
    ''' while "Section3" against "Section4" is no match; under Option Compare Text a closing "A"
    ''' counts too.
    ''' </summary>
    Private Function compareSections(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim sr1Section As RMSection
        Dim sr2Section As RMSection
        Dim sr1SectionObject As RMRptObject
        Dim sr2SectionObject As RMRptObject
        Dim sectionCounter As Long
        Dim srSection1Keys, srSection2Keys As String
        Dim sectionName As String

        sr1Section = item1.rmObject
        sr2Section = item2.rmObject

        ' Equal hash codes settle an exact match before the texts are read.
        If sr1Section.GetHashCode = sr2Section.GetHashCode Then
            compareSections = CompareResultsEnum.EXACT_MATCH
            Exit Function
        End If

        If item1.rmObjectText = item2.rmObjectText Then
            compareSections = CompareResultsEnum.EXACT_MATCH
            Exit Function
        End If


        ' The text before the first CRLF, which makeDiffObjectArray always places right after the
        ' section name.
        sectionName = Microsoft.VisualBasic.Left(item1.rmObjectText, InStr(item1.rmObjectText, vbCrLf) - 1)

        If sectionName = Microsoft.VisualBasic.Left(item2.rmObjectText, InStr(item2.rmObjectText, vbCrLf) - 1) Then
            compareSections = CompareResultsEnum.PARTIAL_MATCH
            Exit Function
        End If

        ' Covers item1's name extending item2's: item1's name contains item2's and ends in "a".
        ' The next test is the mirror case.
        If InStr(sectionName, Microsoft.VisualBasic.Left(item2.rmObjectText, InStr(item2.rmObjectText, vbCrLf) - 1)) <> 0 And Microsoft.VisualBasic.Right(sectionName, 1) = "a" Then
            compareSections = CompareResultsEnum.PARTIAL_MATCH
            Exit Function
        End If

        If InStr(Microsoft.VisualBasic.Left(item2.rmObjectText, InStr(item2.rmObjectText, vbCrLf) - 1), sectionName) <> 0 And Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(item2.rmObjectText, InStr(item2.rmObjectText, vbCrLf) - 1), 1) = "a" Then
            compareSections = CompareResultsEnum.PARTIAL_MATCH
            Exit Function
        End If


        compareSections = CompareResultsEnum.NO_MATCH
        Exit Function

    End Function


    Private Function getDbTableName(ByVal dbTable As CrystalDecisions.CrystalReports.Engine.Table) As String

        If dbTable.Name <> "" Then
            getDbTableName = dbTable.Name
        Else
            getDbTableName = dbTable.Name
        End If

    End Function

    ''' <summary>
    ''' Classifies two sibling lists in four steps and, unless compareOnly is set, writes them. Step
    ''' 1 pairs exact matches, step 2 pairs partial matches among items still diffNA, step 3 marks
    ''' what is left as deleted in the first list and added in the second, and step 4 prints. Paired
    ''' items store each other's index in sameRefId, which writeDiffArray uses to find the partner.
    ''' Children are classified by recursive calls with compareOnly True, so only the top call
    ''' prints.
    ''' </summary>
    Private Sub compareDiffArrays(ByVal rpt1DiffObjects As DiffItems, ByVal rpt2DiffObjects As DiffItems, ByVal diffFormI As DiffForm, Optional ByVal compareOnly As Boolean = False)
        Dim rpt1ObjectCounter, rpt2ObjectCounter As Integer
        Dim comparer As New Comparator
        Dim matchResult As CompareResultsEnum
        Dim rpt1DiffObject, rpt2DiffObject As DiffItem

        ' Either list may be Nothing on its own; each step then skips the missing side.
        If rpt1DiffObjects Is Nothing And rpt2DiffObjects Is Nothing Then Exit Sub


        ' *** Step 1: compare exact matches
        ' *** loop through each object
        If Not (rpt1DiffObjects Is Nothing) Then

            For rpt1ObjectCounter = 0 To rpt1DiffObjects.Count - 1

                If Not (rpt2DiffObjects Is Nothing) Then
                    For rpt2ObjectCounter = 0 To rpt2DiffObjects.Count - 1
                        ' Pairs where either item is already same are skipped, so each item pairs
                        ' at most once in this pass, and Exit For ends the inner loop at the first
                        ' exact partner found.
                        rpt1DiffObject = rpt1DiffObjects(rpt1ObjectCounter)
                        rpt2DiffObject = rpt2DiffObjects(rpt2ObjectCounter)

                        ' *** skip objects already compared
                        If rpt1DiffObject.state = DiffItem.diffState.diffSame Or rpt2DiffObject.state = DiffItem.diffState.diffSame Then GoTo nextRpt2Obj

                        ' *** compare the objects
                        matchResult = comparer.compare(rpt1DiffObject, rpt2DiffObject)

                        If matchResult = CompareResultsEnum.EXACT_MATCH Then
                            ' *** mark as same
                            rpt1DiffObject.state = DiffItem.diffState.diffSame
                            rpt2DiffObject.state = DiffItem.diffState.diffSame

                            ' Each item stores its partner's index in the other list: item1 at 3
                            ' paired with item2 at 5 gives them sameRefId 5 and 3.
                            rpt1DiffObject.sameRefId = rpt2ObjectCounter
                            rpt2DiffObject.sameRefId = rpt1ObjectCounter

                            ' *** see if we have any children to compare
                            If rpt1DiffObject.Children Is Nothing And _
                                rpt2DiffObject.Children Is Nothing Then Exit For
                            ' Children of a matched pair are classified now, without printing;
                            ' writeDiffArray prints them later, beneath their parents.
                            compareDiffArrays(rpt1DiffObject.Children, _
                                rpt2DiffObject.Children, diffFormI, True)

                            Exit For
                        End If

nextRpt2Obj:
                    Next

                End If
            Next

        End If



        ' *** Step 2: compare partial matches
        If Not (rpt1DiffObjects Is Nothing) Then

            ' Only pairs where both items are still diffNA are tried, so exact pairs from step 1
            ' are never reconsidered and each item forms at most one partial pair.
            For rpt1ObjectCounter = 0 To rpt1DiffObjects.Count - 1


                If Not (rpt2DiffObjects Is Nothing) Then
                    For rpt2ObjectCounter = 0 To rpt2DiffObjects.Count - 1
                        rpt1DiffObject = rpt1DiffObjects(rpt1ObjectCounter)
                        rpt2DiffObject = rpt2DiffObjects(rpt2ObjectCounter)

                        ' *** skip objects already compared
                        If Not (rpt1DiffObject.state = DiffItem.diffState.diffNA) Or Not (rpt2DiffObject.state = DiffItem.diffState.diffNA) Then GoTo nextRpt2ObjC1

                        ' *** compare the objects
                        matchResult = comparer.compare(rpt1DiffObject, rpt2DiffObject)

                        ' A partial match marks both items modified, and the pair later prints as
                        ' two versions in the modified layout of printDetails.
                        If matchResult = CompareResultsEnum.PARTIAL_MATCH Then
                            ' *** mark as modified
                            rpt1DiffObject.state = DiffItem.diffState.diffModified
                            rpt2DiffObject.state = DiffItem.diffState.diffModified

                            rpt1DiffObject.sameRefId = rpt2ObjectCounter
                            rpt2DiffObject.sameRefId = rpt1ObjectCounter

                            ' *** see if we have any children to compare
                            If rpt1DiffObject.Children Is Nothing And rpt2DiffObject.Children Is Nothing Then Exit For
                            compareDiffArrays(rpt1DiffObject.Children, rpt2DiffObject.Children, diffFormI, True)

                            Exit For
                        End If

nextRpt2ObjC1:
                    Next

                End If
            Next

        End If

        ' *** Step 3: deleted objects
        If Not (rpt1DiffObjects Is Nothing) Then
            ' Anything in the first list that is still unpaired is deleted, and its whole subtree
            ' is then marked deleted by comparing its children against an empty list.
            For rpt1ObjectCounter = 0 To rpt1DiffObjects.Count - 1

                rpt1DiffObject = rpt1DiffObjects(rpt1ObjectCounter)


                If rpt1DiffObject.state = DiffItem.diffState.diffNA Then
                    rpt1DiffObject.state = DiffItem.diffState.diffDeleted

                    ' *** see if we have any children to compare
                    If Not rpt1DiffObject.Children Is Nothing Then
                        compareDiffArrays(rpt1DiffObject.Children, New DiffItems(), diffFormI, True)
                    End If

                End If

            Next
        End If

        If Not (rpt2DiffObjects Is Nothing) Then
            ' The mirror for the second list: unpaired items become added, and their children are
            ' compared against an empty list.
            For rpt2ObjectCounter = 0 To rpt2DiffObjects.Count - 1
                rpt2DiffObject = rpt2DiffObjects(rpt2ObjectCounter)
                If rpt2DiffObject.state = DiffItem.diffState.diffNA Then
                    rpt2DiffObject.state = DiffItem.diffState.diffAdded
                    If Not rpt2DiffObject.Children Is Nothing Then
                        compareDiffArrays(New DiffItems(), rpt2DiffObject.Children, diffFormI, True)
                    End If
                End If
            Next
        End If
        ' *** Step 4: print details
        If compareOnly Then Exit Sub
        ' Printing starts only from a top-level call, so the output follows the order of the top
        ' lists and descends into children from there.
        writeDiffArray(rpt1DiffObjects, rpt2DiffObjects, diffFormI)

    End Sub

    ''' <summary>
    ''' The longer of the two counts, with a Nothing list counting as empty; writeDiffArray walks
    ''' that many indexes.
    ''' </summary>
    Private Function getMaxLength(ByVal diffArray1 As DiffItems, ByVal diffArray2 As DiffItems) As Long

        If diffArray1 Is Nothing And diffArray2 Is Nothing Then
            getMaxLength = 0

        ElseIf Not (diffArray1 Is Nothing) And diffArray2 Is Nothing Then
            getMaxLength = diffArray1.Count
        ElseIf diffArray1 Is Nothing And Not (diffArray2 Is Nothing) Then

            getMaxLength = diffArray2.Count
        Else
            If diffArray1.Count > diffArray2.Count Then
                getMaxLength = diffArray1.Count
            Else
                getMaxLength = diffArray2.Count
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the item at Index, or Nothing when the list is Nothing or Index is past its end; the
    ''' handler sets Nothing, and Resume Next continues at Exit Function.
    ''' </summary>
    Private Function getDiffItem(ByVal diffArray As DiffItems, ByVal Index As Integer) As DiffItem
        On Error GoTo err_getDiffItem

        getDiffItem = diffArray.Item(Index)

        Exit Function

err_getDiffItem:

        getDiffItem = Nothing
        Resume Next
    End Function

    ''' <summary>
    ''' Prints two classified sibling lists in index order. At each index the first list's item
    ''' comes first: a same or modified item together with the partner found through sameRefId, a
    ''' deleted item alone. Then comes the second list's item at that index, if it is still
    ''' unwritten. wasWritten keeps a partner printed earlier from printing again when its own index
    ''' comes up, and children print recursively right after their parent.
    ''' </summary>
    Private Sub writeDiffArray(ByVal diffArray1 As DiffItems, ByVal diffArray2 As DiffItems, ByVal diffFormI As DiffForm)
        Dim maxLength As Long
        Dim currentIndex As Integer
        Dim tmpItem1, tmpItem2, currentItem As DiffItem

        maxLength = getMaxLength(diffArray1, diffArray2)

        ' From here on, a runtime error skips the failing statement and continues with the next
        ' one, so the print pass does not stop.
        On Error Resume Next

        With diffArray1
            ' Example: the first list holds [A same with 0, B deleted] and the second [A' same
            ' with 0, C added]. Index 0 prints A with A' and marks A' written; index 1 prints B as
            ' deleted and then C as added.
            For currentIndex = 0 To maxLength - 1

                ' *** get item from both array at the index
                tmpItem1 = getDiffItem(diffArray1, currentIndex)
                tmpItem2 = getDiffItem(diffArray2, currentIndex)


                ' Both sides are checked for wasWritten, since a partner may already have printed
                ' from an earlier index.
                If Not (tmpItem1 Is Nothing) And Not tmpItem1.wasWritten Then

                    ' *** tmparray.state shows it was added in ar1
                    If tmpItem1.state = DiffItem.diffState.diffAdded Then
                        printDetails(tmpItem1, Nothing, diffFormI)
                        tmpItem1.wasWritten = True
                        ' *** does it have children? - if yes, write those too
                        If Not tmpItem1.Children Is Nothing Then
                            writeDiffArray(tmpItem1.Children, Nothing, diffFormI)
                        End If
                    End If

                    If tmpItem1.state = DiffItem.diffState.diffModified Then
                        ' sameRefId is the partner's index in diffArray2, set when
                        ' compareDiffArrays paired the two.
                        currentItem = diffArray2(tmpItem1.sameRefId)

                        printDetails(tmpItem1, currentItem, diffFormI)

                        tmpItem1.wasWritten = True
                        currentItem.wasWritten = True

                        ' *** does either one have children? write them.
                        If Not (tmpItem1.Children Is Nothing) Or Not (currentItem.Children Is Nothing) Then
                            writeDiffArray(tmpItem1.Children, currentItem.Children, diffFormI)
                        End If

                    End If

                    If tmpItem1.state = DiffItem.diffState.diffSame Then
                        currentItem = diffArray2(tmpItem1.sameRefId)

                        printDetails(tmpItem1, currentItem, diffFormI)

                        tmpItem1.wasWritten = True
                        currentItem.wasWritten = True

                        ' *** does either one have children? write them.
                        If Not (tmpItem1.Children Is Nothing) Or Not (currentItem.Children Is Nothing) Then
                            writeDiffArray(tmpItem1.Children, currentItem.Children, diffFormI)
                        End If
                    End If

                    If tmpItem1.state = DiffItem.diffState.diffDeleted Then
                        printDetails(tmpItem1, Nothing, diffFormI)
                        tmpItem1.wasWritten = True
                        ' *** does it have children? - if yes, write those too
                        If Not tmpItem1.Children Is Nothing Then
                            writeDiffArray(tmpItem1.Children, Nothing, diffFormI)
                        End If
                    End If

                End If

                ' *** tmparray2.state is added
                If Not (tmpItem2 Is Nothing) And Not tmpItem2.wasWritten Then
                    ' Second-list items reach printDetails with item1 Nothing, and there only the
                    ' added state writes output.
                    If tmpItem2.state = DiffItem.diffState.diffDeleted Then
                        printDetails(Nothing, tmpItem2, diffFormI)
                        tmpItem2.wasWritten = True
                        ' *** does it have children? - if yes, write those too
                        If Not tmpItem2.Children Is Nothing Then
                            writeDiffArray(Nothing, tmpItem2.Children, diffFormI)
                        End If
                    End If

                    If tmpItem2.state = DiffItem.diffState.diffAdded Then
                        printDetails(Nothing, tmpItem2, diffFormI)
                        tmpItem2.wasWritten = True
                        ' *** does it have children? - if yes, write those too
                        If Not tmpItem2.Children Is Nothing Then
                            writeDiffArray(Nothing, tmpItem2.Children, diffFormI)
                        End If
                    End If
                End If

            Next
        End With

        ' *** are we missing something?
        With diffArray2
            ' A final check: each second-list item still unwritten is shown in its own message box
            ' with its text.
            For currentIndex = 0 To diffArray2.Count - 1
                tmpItem2 = diffArray2(currentIndex)
                If Not tmpItem2.wasWritten Then
                    MsgBox("Unmatched item: " & tmpItem2.rmObjectText)
                End If
            Next
        End With

        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' The SQL text becomes one item per report; the block appears only if either report has SQL,
    ''' and compareReportDetails calls this only when RMConfig.ShowSQL allows.
    ''' </summary>
    Private Sub compareSqlQuery(ByVal rmSR1 As RMReport, ByVal rmSR2 As RMReport, ByVal DiffFormI As DiffForm)
        Dim sr1Query As DiffItems
        Dim sr2Query As DiffItems

        sr1Query = makeDiffObjectArray(rmSR1.Sql, "sqlQuery", 1, DiffFormI)

        sr2Query = makeDiffObjectArray(rmSR2.Sql, "sqlQuery", 2, DiffFormI)

        If rmSR1.Sql <> "" Or rmSR2.Sql <> "" Then
            printCaptions("SQL Query", sr1Query, sr2Query, 1, DiffFormI)

            ' *** compare the arrays and write the difference
            compareDiffArrays(sr1Query, sr2Query, DiffFormI)


            printCaptions(" ", sr1Query, sr2Query, 1, DiffFormI)
        End If

    End Sub

    ''' <summary>
    ''' Concatenates "table.field" for each field on the link's source or target side. Example:
    ''' source table "Orders" with fields "Id" and "CustId" gives "Orders.IdOrders.CustId"; a side
    ''' without fields gives an empty string.
    ''' </summary>
    Private Function getLinkFields(ByVal tableLink As RMTableLink, ByVal isSource As Boolean) As String
        Dim j As Integer
        Dim lnkFields As String = ""

        ' *** source
        If isSource Then
            ' *** get the fields
            For j = 0 To tableLink.sourceFields.Count - 1
                lnkFields = lnkFields & tableLink.sourceTable & "." & tableLink.sourceFields(j)
            Next
        Else
            ' *** get the fields
            For j = 0 To tableLink.targetFields.Count - 1
                lnkFields = lnkFields & tableLink.targetTable & "." & tableLink.targetFields(j)
            Next
        End If
        getLinkFields = lnkFields
    End Function

    ''' <summary>
    ''' Compares one report pair, main report or subreport, category by category, in the order the
    ''' views show them. The order is an optional subreport caption, alerts, selection and group
    ''' selection formulas, formula fields, parameters, groups, sorts, SQL, servers and links,
    ''' running totals, and finally areas. The RMConfig Show flags gate most categories, while
    ''' running totals and areas are always compared.
    ''' </summary>
    Private Sub compareReportDetails(ByVal rmSR1 As RMReport, ByVal rmSR2 As RMReport, diffFormI As DiffForm)
        Dim r1Section, r2Section As Integer
        Dim sr1Sections, sr2Sections As DiffItems
        Dim sr1Name, sr2Name As String

        ' An error in any category shows a message box, and Resume Next continues with the
        ' following statement, so later categories are still written.
        On Error GoTo err_compareDetails

        ' *** compare the main report

        If rmSR1 Is Nothing Then
            sr1Name = ""
            r1Section = 0
        Else
            sr1Name = rmSR1.name
            r1Section = 7 + Int(rmSR1.Areas.Count)
        End If


        If rmSR2 Is Nothing Then
            sr2Name = ""
            r2Section = 0
        Else
            sr2Name = rmSR2.name
            r2Section = 7 + Int(rmSR2.Areas.Count)
        End If


        ' *** initialize the font
        fontrowregular = New Font(diffFormI.grdDiff.DefaultCellStyle.Font, FontStyle.Regular)
        ' The four row fonts are rebuilt for each report pair from grdDiff's default cell font,
        ' before writeToGrid writes any body row.
        fontrowitalic = New Font(diffFormI.grdDiff.DefaultCellStyle.Font, FontStyle.Italic)
        fontrowstrikeout = New Font(diffFormI.grdDiff.DefaultCellStyle.Font, FontStyle.Strikeout)
        fontrowitalicstrikeout = New Font(diffFormI.grdDiff.DefaultCellStyle.Font, FontStyle.Italic Or FontStyle.Strikeout)

        ' A subreport pair opens with a caption row "Subreport: name", and a side without a name
        ' keeps an empty caption; when both names are empty no caption is printed.
        If processingSR = True Then
            If sr1Name <> "" Then sr1Name = "Subreport: " & sr1Name
            If sr2Name <> "" Then sr2Name = "Subreport: " & sr2Name

            sr1Sections = makeDiffObjectArray(sr1Name, "caption", 1, diffFormI)


            sr2Sections = makeDiffObjectArray(sr2Name, "caption", 2, diffFormI)

            log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & " - compare reports:" & sr1Name & " versus " & sr2Name & "")
            ' Item 0 always exists here, because the caption case always yields exactly one item.
            If sr1Sections(0).rmObjectText <> "" Or sr2Sections(0).rmObjectText <> "" Then
                compareDiffArrays(sr1Sections, sr2Sections, diffFormI)
            End If
        End If

        ' *** compare report alerts
        log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & " - compare alerts")
        compareReportAlerts(rmSR1, rmSR2, diffFormI)

        If RMConfig.ShowFormulas <> False Then
            ' *** compare record selection formula
            log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & " - compare selection formula")
            compareRecordSelection(rmSR1, rmSR2, diffFormI)

            ' *** compare group selection formula
            compareGroupSelection(rmSR1, rmSR2, diffFormI)


            ' *** compare the custom formulas
            log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & " - compare formulas")
            compareFormulas(rmSR1, rmSR2, diffFormI)
        End If

        If RMConfig.ShowParameters <> False Then
            log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & " - compare parameters")
            compareParameters(rmSR1, rmSR2, diffFormI)
        End If

        If RMConfig.ShowGroups <> False Then
            log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & " - compare groups")
            compareGroups(rmSR1, rmSR2, diffFormI)

        End If
        ' *** compare sorts
        If RMConfig.ShowSort <> False Then
            log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & " - compare sorts")
            compareSorts(rmSR1, rmSR2, diffFormI)

        End If

        ' *** compare Sql query
        If RMConfig.ShowSQL <> False Then
            log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & " - compare sql query")
            compareSqlQuery(rmSR1, rmSR2, diffFormI)
        End If

        If RMConfig.ShowTables <> False Then
            compareDbServers(rmSR1, rmSR2, diffFormI)
            log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & " - compare tables")
            compareDbTables(rmSR1, rmSR2, diffFormI)
            log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & " - compare links")
            ' *** compare links in the database expert
            compareDbLinks(rmSR1, rmSR2, diffFormI)

        End If

        ' *** running totals
        log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & " - compare running totals")
        compareRunningTotals(rmSR1, rmSR2, diffFormI)


        ' *** compare the report areas/sections
        compareAreas(rmSR1, rmSR2, diffFormI)

        ' Runs after each report pair, so the grid layout is refreshed as each subreport's rows
        ' are added.
        diffFormI.ResizeGrids()

        Exit Sub

err_compareDetails:
        MsgBox(ErrorToString)
        Resume Next
    End Sub

    ''' <summary>
    ''' The groups block appears only if either report has at least one group, and each group is
    ''' matched on its ToString text.
    ''' </summary>
    Private Sub compareGroups(ByVal rmSR1 As RMReport, ByVal rmSR2 As RMReport, ByVal DiffFormI As DiffForm)
        Dim sr1Grp As DiffItems
        Dim sr2Grp As DiffItems

        sr1Grp = makeDiffObjectArray(rmSR1.Groups, "groups", 1, DiffFormI)

        sr2Grp = makeDiffObjectArray(rmSR2.Groups, "groups", 2, DiffFormI)

        If sr1Grp.Count > 0 Or sr2Grp.Count > 0 Then
            printCaptions("Groups", sr1Grp, sr2Grp, 0, DiffFormI)
            printCaptions("Group, Field, Break On, Sort Direction", sr1Grp, sr2Grp, 0, DiffFormI)
            ' *** compare the arrays and write the difference
            compareDiffArrays(sr1Grp, sr2Grp, DiffFormI)
            printCaptions(" ", sr1Grp, sr2Grp, 0, DiffFormI)
        End If

    End Sub

    Private Sub compareParameters(ByVal rmSR1 As RMReport, ByVal rmSR2 As RMReport, ByVal DiffFormI As DiffForm)
        Dim sr1Parameter As DiffItems
        Dim sr2Parameter As DiffItems

        sr1Parameter = makeDiffObjectArray(rmSR1.ParameterFields, "parameters", 1, DiffFormI)


        sr2Parameter = makeDiffObjectArray(rmSR2.ParameterFields, "parameters", 2, DiffFormI)

        ' The counts are taken from the report collections, so two reports without parameters
        ' print no parameters block.
        If rmSR1.ParameterFields.Count <> 0 Or rmSR2.ParameterFields.Count <> 0 Then

            printCaptions("Parameters", sr1Parameter, sr2Parameter, 0, DiffFormI)
            printCaptions("Name, Description, Data Type", sr1Parameter, sr2Parameter, 0, DiffFormI)

            ' *** compare the arrays and write the difference
            compareDiffArrays(sr1Parameter, sr2Parameter, DiffFormI)

            printCaptions(" ", sr1Parameter, sr2Parameter, 0, DiffFormI)
        End If

    End Sub

    ''' <summary>
    ''' Running totals are compared whatever the RMConfig flags say; the block appears only if
    ''' either report has one.
    ''' </summary>
    Private Sub compareRunningTotals(ByVal rmSR1 As RMReport, ByVal rmSR2 As RMReport, ByVal diffformI As DiffForm)
        Dim sr1Cf As DiffItems
        Dim sr2Cf As DiffItems

        sr1Cf = makeDiffObjectArray(rmSR1.RunningTotalFields, "runningTotals", 1, diffformI)

        sr2Cf = makeDiffObjectArray(rmSR2.RunningTotalFields, "runningTotals", 2, diffformI)

        ' *** only compare if we have one or the other
        If rmSR1.RunningTotalFields.Count > 0 Or rmSR2.RunningTotalFields.Count > 0 Then
            printCaptions("Running Totals", sr1Cf, sr2Cf, 0, diffformI)
            printCaptions("Name, Total Field, Total Type, Evaluation Condition, Reset Condition", sr1Cf, sr2Cf, 0, diffformI)

            ' *** compare the arrays and write the difference
            compareDiffArrays(sr1Cf, sr2Cf, diffformI)

            ' *** add a space
            printCaptions(" ", sr1Cf, sr2Cf, 0, diffformI)
        End If

    End Sub

    ''' <summary>
    ''' Prints a caption row pair by running one-item caption lists through compareDiffArrays, so
    ''' captions pair and print like any other item. With compareType 0 a side gets its caption when
    ''' its list has items, and with compareType 1 when its first item has non-empty text. A side
    ''' that fails the test gets an empty list, so the caption becomes unpaired and prints on one
    ''' side only.
    ''' </summary>
    Private Sub printCaptions(ByVal captionName As String, _
                             ByVal diffObject1 As DiffItems, _
                             ByVal diffObject2 As DiffItems, _
                             ByVal compareType As Integer, _
                             ByVal diffformI As DiffForm)

        ' *** type:
        ' ****0 only compares length
        ' ****1 uses string value

        Dim diffObjectCaption1, diffObjectCaption2 As DiffItems

        ' *** compare section
        If compareType = 0 Then

            If diffObject1.Count > 0 Then
                diffObjectCaption1 = makeDiffObjectArray(captionName, "caption", 1, diffformI)
            Else
                diffObjectCaption1 = New DiffItems
            End If

            If diffObject2.Count > 0 Then
                diffObjectCaption2 = makeDiffObjectArray(captionName, "caption", 2, diffformI)
            Else
                diffObjectCaption2 = New DiffItems
            End If

        Else
            ' compareType 1 reads item 0 directly, so both lists must hold at least one item; the
            ' record selection, group selection and SQL builders always produce one.
            If diffObject1(0).rmObjectText IsNot Nothing Then
                If diffObject1(0).rmObjectText <> "" Then
                    diffObjectCaption1 = makeDiffObjectArray(captionName, "caption", 1, diffformI)
                Else
                    diffObjectCaption1 = New DiffItems
                End If
            Else
                diffObjectCaption1 = New DiffItems
            End If


            If diffObject2(0).rmObjectText IsNot Nothing Then
                If diffObject2(0).rmObjectText <> "" Then
                    diffObjectCaption2 = makeDiffObjectArray(captionName, "caption", 2, diffformI)
                Else
                    diffObjectCaption2 = New DiffItems
                End If
            Else
                diffObjectCaption2 = New DiffItems
            End If

        End If

        ' Captions take the full compare-and-write path, so the row counters advance for caption
        ' rows as well.
        compareDiffArrays(diffObjectCaption1, diffObjectCaption2, diffformI)
    End Sub

    ''' <summary>
    ''' Areas come last, with sections and report objects nested below each area item, so layout
    ''' differences print after all other categories of the report pair.
    ''' </summary>
    Private Sub compareAreas(ByVal rmSR1 As RMReport, ByVal rmSR2 As RMReport, ByVal diffformI As DiffForm)
        Dim sr1ReportObjects As DiffItems
        Dim sr2ReportObjects As DiffItems

        sr1ReportObjects = makeDiffObjectArray(rmSR1.Areas, "areas", 1, diffformI)

        sr2ReportObjects = makeDiffObjectArray(rmSR2.Areas, "areas", 2, diffformI)

        log.Debug(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & " - compare areas")

        If sr1ReportObjects.Count > 0 Or sr2ReportObjects.Count > 0 Then

            printCaptions("Areas", sr1ReportObjects, sr2ReportObjects, 0, diffformI)

            ' *** compare the arrays and write the difference
            compareDiffArrays(sr1ReportObjects, sr2ReportObjects, diffformI)

            printCaptions(" ", sr1ReportObjects, sr2ReportObjects, 0, diffformI)
        End If

    End Sub

    ''' <summary>
    ''' Returns a WriterConfig with a fixed template name, the output folder from RMConfig.DocPath,
    ''' and both the template and the table of contents switched on.
    ''' </summary>
    Private Shared Function getWriterConfig() As WriterConfig
        Dim wdW As New WriterConfig

        wdW.outputTemplateName = "Sample Template 1"

        wdW.wordOutputFolder = RMConfig.DocPath
        wdW.shouldUseTemplate = True
        wdW.shouldShowTOC = True

        getWriterConfig = wdW
    End Function

End Class
