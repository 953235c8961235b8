Imports System.IO
Imports System.Windows.Forms
Imports ReportMiner
Imports ReportMinerGrid
Imports Xunit

''' <summary>
''' Show Differences: two report definitions in the grid, compared as MainForm does with
''' Diff.diff(rows, 0, 1, 0, False), and the Diff window's toolbar.
''' </summary>
Public Class DiffTests
    Implements IDisposable

    Private Shared ReadOnly Marker As String = Chr(133)

    ' Compares the two files with every section switched on, as the settings' defaults have it,
    ' and returns the Diff window it shows; no message box may come up on the way.
    Private Shared Function Compare(ByVal file1 As String, ByVal file2 As String) As DiffForm
        RMConfig.ShowFormulas = -1
        RMConfig.ShowParameters = -1
        RMConfig.ShowGroups = -1
        RMConfig.ShowSort = -1
        RMConfig.ShowTables = -1
        Dim grid As New ExtractGrid
        grid.addReports({file1, file2})
        Using boxes As New MessageBoxes
            Diff.diff(grid.rows, 0, 1, 0, False)
            Application.DoEvents()
            Assert.Empty(boxes.Texts)
        End Using
        Return Application.OpenForms.OfType(Of DiffForm).Single()
    End Function

    Private Shared Function Texts(ByVal grid As DataGridView, ByVal marked As Boolean) As List(Of String)
        Return grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) (CStr(r.Cells(0).Value) = Marker) = marked).Select(Function(r) (CStr(r.Cells(3).Value) & "").Trim()).ToList()
    End Function

    Private Shared Function MarkedRows(ByVal grid As DataGridView) As List(Of Integer)
        Return grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) CStr(r.Cells(0).Value) = Marker).Select(Function(r) r.Index).ToList()
    End Function

    ' The line numbers a grid shows in the given file's column, blank rows left out.
    Private Shared Function Numbers(ByVal grid As DataGridView, ByVal column As Integer) As List(Of Integer)
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) (CStr(r.Cells(column).Value) & "").Trim()).Where(Function(n) n <> "").Select(Function(n) CInt(n)).ToList()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.OfType(Of DiffForm).ToList()
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub ShowDifferencesMarksAddedDeletedAndChangedLinesOnly()
        Dim form = Compare(DataFile("Stock1.rpt"), DataFile("Stock2.rpt"))
        Dim marked = Texts(form.grdDiff, True)
        Assert.Contains("Old, {Items.Qty} - 1", marked)
        Assert.Contains("New, {Items.Qty} + 1", marked)
        Assert.Contains("Value, {Items.Qty} * 2", Texts(form.grdDiff, False))
        ' The split grids: the deleted line on the first file's side, the added one on the second's.
        Assert.Contains("Old, {Items.Qty} - 1", Texts(form.grd1, True))
        Assert.Contains("New, {Items.Qty} + 1", Texts(form.grd2, True))
        Assert.Equal(form.grd1.RowCount, form.grd2.RowCount)
        ' Each split grid numbers its own file's lines one after another.
        For Each lines In {Numbers(form.grd1, 1), Numbers(form.grd2, 2)}
            Assert.Equal(Enumerable.Range(0, lines.Count), lines)
        Next
        form.Close()

        Dim copy = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".rpt")
        File.Copy(DataFile("Stock1.rpt"), copy)
        form = Compare(DataFile("Stock1.rpt"), copy)
        Assert.Empty(MarkedRows(form.grdDiff))
        Assert.Empty(MarkedRows(form.grd1))
        Assert.Empty(MarkedRows(form.grd2))
        File.Delete(copy)
    End Sub

    <Fact>
    Public Sub MovedOrReformattedObjectsChangedGroupFiltersAndSubreportsShowAsChanged()
        Dim form = Compare(DataFile("Stock1.rpt"), DataFile("Stock2.rpt"))
        Dim marked = Texts(form.grdDiff, True)
        Dim unmarked = Texts(form.grdDiff, False)
        ' The quantity moved right; the title's alignment changed; the name field stayed.
        Assert.Contains("2, Field: (Items.Qty), Position=(2.78,0), Size=(0.69 x 0)", marked)
        Assert.Contains("2, Field: (Items.Qty), Position=(3.12,0), Size=(0.69 x 0)", marked)
        Assert.Contains(marked, Function(t) t.EndsWith("Horizontal Alignment = Center"))
        Assert.Contains("1, Field: (Items.Name), Position=(0,0), Size=(2.08 x 0)", unmarked)
        ' The group's specified-order filter.
        Assert.Contains("Tools - {Items.Category} = ""Tools""", marked)
        Assert.Contains("Tools - {Items.Category} = ""Hand tools""", marked)
        ' The subreport follows the main report under its caption, its widened field marked.
        Assert.True(unmarked.IndexOf("Subreport: Moves") > unmarked.IndexOf("Report Footer"))
        Assert.Contains("1, Field: (Moves.Reason), Position=(0,0), Size=(1.39 x 0)", marked)
        Assert.Contains("1, Field: (Moves.Reason), Position=(0,0), Size=(1.74 x 0)", marked)
    End Sub

    <Fact>
    Public Sub AReportWithAGroupComparesWithOneWithoutAndEveryGridEndsComparisonComplete()
        Compare(DataFile("Customers.rpt"), DataFile("Catalog.rpt")).Close()
        Dim form = Compare(DataFile("Catalog.rpt"), DataFile("Customers.rpt"))
        For Each grid In {form.grdDiff, form.grd1, form.grd2, form.grdCombinedDiff, form.grd1Diff, form.grd2Diff}
            Assert.Equal("Comparison Complete", Texts(grid, False).Last(Function(t) t <> ""))
        Next
    End Sub

    <Fact>
    Public Sub AReportThatCannotBeReadIsSaidAndNothingIsCompared()
        Dim grid As New ExtractGrid
        grid.addReports({DataFile("Stock1.rpt"), DataFile("Missing.rpt")})
        Using boxes As New MessageBoxes
            Diff.diff(grid.rows, 0, 1, 0, False)
            Assert.Single(boxes.Texts)
        End Using
        Assert.Empty(Application.OpenForms.OfType(Of DiffForm))
    End Sub

    <Fact>
    Public Sub NextAndPreviousMoveToTheMarkedRows()
        Dim form = Compare(DataFile("Stock1.rpt"), DataFile("Stock2.rpt"))
        Dim marked = MarkedRows(form.grdDiff)
        Using boxes As New MessageBoxes
            ' Both step from the current row; the reader starts at the top.
            form.grdDiff.CurrentCell = form.grdDiff.Rows(0).Cells(0)
            form.btnNext.PerformClick()
            Assert.Equal(marked(0), form.grdDiff.CurrentCell.RowIndex)
            form.btnNext.PerformClick()
            Dim second = form.grdDiff.CurrentCell.RowIndex
            Assert.Contains(second, marked)
            Assert.True(second > marked(0))
            form.btnPrev.PerformClick()
            Assert.Equal(marked.Last(Function(i) i < second), form.grdDiff.CurrentCell.RowIndex)

            ' Split screen: the first file's grid moves to its next marked row, the second's with it.
            form.SplitScreen.PerformClick()
            form.grd1.CurrentCell = form.grd1.Rows(0).Cells(0)
            form.btnNext.PerformClick()
            Dim row = form.grd1.CurrentCell.RowIndex
            Assert.Equal(MarkedRows(form.grd1)(0), row)
            Assert.Equal(row, form.grd2.CurrentCell.RowIndex)
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub PageSetupPrintAndPrintPreviewPrintTheTranscriptPageAfterPage()
        Dim form = Compare(DataFile("Stock1.rpt"), DataFile("Stock2.rpt"))
        Dim pages As New List(Of Integer)
        Dim ended As Boolean
        AddHandler form.docRptDiff.BeginPrint, Sub() pages.Add(0)
        AddHandler form.docRptDiff.PrintPage, Sub() pages(pages.Count - 1) += 1
        AddHandler form.docRptDiff.EndPrint, Sub() ended = True
        ' Each dialog is answered OK; the preview once its pages are made.
        Dim dialogs As New List(Of Form)
        Using boxes As New MessageBoxes(Sub(f)
                                            dialogs.Add(f)
                                            If TypeOf f IsNot PrintPreviewDialog OrElse ended Then f.DialogResult = DialogResult.OK
                                        End Sub)
            form.btnPageSetup.PerformClick()
            form.btnPrint.PerformClick()
            ended = False
            form.btnPrintPreview.PerformClick()
            Assert.Empty(boxes.Texts)
        End Using
        Assert.Equal({"DialogForm", "DialogForm", "PrintPreviewDialog"}, dialogs.Distinct().Select(Function(f) f.GetType().Name))
        ' Printed, then previewed (the preview may make its pages more than once), alike and on
        ' more than one page.
        Assert.True(pages.Count >= 2)
        Assert.True(pages(0) > 1)
        Assert.All(pages, Sub(n) Assert.Equal(pages(0), n))
    End Sub
End Class
