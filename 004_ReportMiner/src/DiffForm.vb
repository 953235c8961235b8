' Shows two files' line-by-line comparison in DataGridViews, either side by side in the splDiff
' panels (grd1/grd2, or grd1Diff/grd2diff) or as one list in pnlCombined (grdDiff or
' grdCombinedDiff). The view buttons and ShowDiffs change which grids are visible and then call
' ResizeGrids, which is gated by formLoaded. Prev/Next jump between rows whose first cell holds
' Chr(133), compared under Option Compare Text. The report in rtbRptDiff prints through
' docRptDiff, with checkPrint carrying the character offset from one page to the next.
Option Compare Text
Imports RichTextBoxPrintCtrl
Public Class DiffForm
    ''' <summary>
    ''' Character offset where the next printed page starts. BeginPrint resets it to 0 and each
    ''' PrintPage advances it.
    ''' </summary>
    Dim checkPrint As Integer
    ''' <summary>
    ''' Gate read by ResizeGrids and splDiff_SplitterMoved. It stays False until the constructor has
    ''' defined all six grids' columns.
    ''' </summary>
    Dim formLoaded As Boolean = False

    Private Sub FullScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FullScreen.Click
        ' Combined mode is detected elsewhere by pnlCombined.Visible, so this flag decides which
        ' branch Prev and Next take.
        Me.pnlCombined.Visible = True
        Me.splDiff.Visible = False
        Me.ResizeGrids()
    End Sub

    Private Sub SplitScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplitScreen.Click
        Me.pnlCombined.Visible = False
        ' The half is taken from the form's outer Width and converted implicitly to Integer on
        ' assignment. For example, a width of 801 gives 400.5, which rounds to 400.
        Dim newpos As Double = Me.Width / 2
        Me.splDiff.SplitterDistance = newpos
        Me.splDiff.Visible = True
        Me.ResizeGrids()
    End Sub

    Public Sub New()


        InitializeComponent()
        ' Full grids start visible and the diff-only grids start hidden. ShowDiffs flips between
        ' the two sets.
        Me.grdDiff.Visible = True
        Me.grd1.Visible = True
        Me.grd2.Visible = True
        Me.grd1Diff.Visible = False
        Me.grd2diff.Visible = False
        Me.grdCombinedDiff.Visible = False
        ' Every grid gets the same four named columns, so ResizeGrids and the navigation code can
        ' use the same column names and cell index 0 on any of them.
        Me.DefineGrid(Me.grdDiff)
        Me.DefineGrid(Me.grdCombinedDiff)
        Me.DefineGrid(Me.grd1)
        Me.DefineGrid(Me.grd1Diff)
        Me.DefineGrid(Me.grd2)
        Me.DefineGrid(Me.grd2diff)
        ' The left grids hide the second file's line number and the right grids hide the first
        ' file's, so each side shows only its own file's numbering.
        Me.grd1.Columns("File2Line").Visible = False
        Me.grd1Diff.Columns("File2Line").Visible = False
        Me.grd2.Columns("File1Line").Visible = False
        Me.grd2diff.Columns("File1Line").Visible = False
        ' formLoaded must be True before ResizeGrids runs, or ResizeGrids exits without sizing
        ' anything. The grids are first sized once the form shows: Mono lays out the split panels
        ' of a form not yet shown at width 0.
        Me.formLoaded = True
    End Sub

    ''' <summary>
    ''' Adds the four columns and fixed starting widths. ResizeGrids later replaces the Details
    ''' width. Rows are fixed at 20 pixels and cannot be resized by the user.
    ''' </summary>
    Private Sub DefineGrid(ByVal grdThis As DataGridView)
        grdThis.Columns.Add("LineDiffID", "*")
        grdThis.Columns.Add("File1Line", "File1Line")
        grdThis.Columns.Add("File2Line", "File2Line")
        grdThis.Columns.Add("Details", "Details")
        grdThis.Columns("LineDiffID").Width = 20
        grdThis.Columns("File1Line").Width = 30
        grdThis.Columns("File2Line").Width = 30
        grdThis.Columns("Details").Width = 80
        grdThis.RowTemplate.Height = 20
        grdThis.RowTemplate.Resizable = DataGridViewTriState.False
        grdThis.Location = New Point(0, 0)
        grdThis.RowTemplate.Height = 20
    End Sub

    Private Sub grd1_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles grd1.Layout
    End Sub

    Private Sub grd2_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles grd2.Layout
    End Sub

    Private Sub grd1Diff_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles grd1Diff.Layout
    End Sub

    Private Sub grd2diff_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles grd2diff.Layout
    End Sub

    Private Sub grdDiff_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles grdDiff.Layout
    End Sub

    Private Sub grdCombinedDiff_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles grdCombinedDiff.Layout
    End Sub

    ''' <summary>
    ''' Each grid takes the width of its container: split grids use their splDiff panel, combined
    ''' grids use pnlCombined. Details then fills the width minus 60. For example, a 500-pixel panel
    ''' gives Details 440. The Columns.Count check skips any grid with no columns defined.
    ''' </summary>
    Public Sub ResizeGrids()
        If Not Me.formLoaded Then Exit Sub
        If Me.grd1.Columns.Count > 0 Then
            Me.grd1.Width = Me.splDiff.Panel1.Width
            Me.grd1.Columns("Details").Width = Me.grd1.Width - 60
        End If
        If Me.grd1Diff.Columns.Count > 0 Then
            Me.grd1Diff.Width = Me.splDiff.Panel1.Width
            Me.grd1Diff.Columns("Details").Width = Me.grd1Diff.Width - 60
        End If
        If Me.grd2.Columns.Count > 0 Then
            Me.grd2.Width = Me.splDiff.Panel2.Width
            Me.grd2.Columns("Details").Width = Me.grd2.Width - 60
        End If
        If Me.grd2diff.Columns.Count > 0 Then
            Me.grd2diff.Width = Me.splDiff.Panel2.Width
            Me.grd2diff.Columns("Details").Width = Me.grd2diff.Width - 60
        End If
        If Me.grdCombinedDiff.Columns.Count > 0 Then
            Me.grdCombinedDiff.Width = Me.pnlCombined.Width
            Me.grdCombinedDiff.Columns("Details").Width = Me.grdCombinedDiff.Width - 60
        End If
        If Me.grdDiff.Columns.Count > 0 Then
            Me.grdDiff.Width = Me.pnlCombined.Width
            Me.grdDiff.Columns("Details").Width = Me.grdDiff.Width - 60
        End If
    End Sub

    Private Sub DiffForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Keeps the grid and Details widths matched to the panels as the form changes size.
        Me.ResizeGrids()
    End Sub

    Private Sub grd1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grd1.CellContentClick

    End Sub

    ''' <summary>
    ''' Has no error handling of its own, unlike btnNext_Click. In split mode it searches grd1/grd2
    ''' even when the diff-only grids are the ones shown.
    ''' </summary>
    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        If Me.pnlCombined.Visible = False Then
            ' Split view scans grd1 upward from its current row, then moves grd2 to the same
            ' row index only when grd2 has that many rows, so both grids are treated as aligned by
            ' row index.
            Dim cnt1 As Integer = Me.grd1.CurrentCell.RowIndex
            Dim cnt2 As Integer = 0
            For cnt0 As Integer = cnt1 - 1 To cnt2 Step -1
                If Me.grd1.Rows(cnt0).Cells(0).Value = Chr(133) Then
                    Me.grd1.CurrentCell = Me.grd1.Rows(cnt0).Cells(0)
                    Me.grd1.FirstDisplayedCell = Me.grd1.CurrentCell
                    If cnt0 >= Me.grd2.RowCount Then
                        Exit Sub
                    Else
                        Me.grd2.CurrentCell = Me.grd2.Rows(cnt0).Cells(0)
                        Me.grd2.FirstDisplayedCell = Me.grd2.CurrentCell
                        Exit Sub
                    End If
                End If

            Next
        Else
            Dim cnt1 As Integer = Me.grdDiff.CurrentCell.RowIndex
            Dim cnt2 As Integer = 0
            ' Nothing lies above row 0, so the search is skipped.
            If cnt1 = 0 Then
                Exit Sub
            End If
            For cnt0 As Integer = cnt1 - 1 To cnt2 Step -1
                ' The current cell moves onto every scanned row. If no row above holds the marker,
                ' the current row ends at 0. For example, starting at row 5 with no marker in rows
                ' 4 to 0, row 0 becomes current.
                Me.grdDiff.CurrentCell = Me.grdDiff.Rows(cnt0).Cells(0)
                If Me.grdDiff.Rows(cnt0).Cells(0).Value = Chr(133) Then
                    Me.grdDiff.CurrentCell = Me.grdDiff.Rows(cnt0).Cells(0)
                    Me.grdDiff.FirstDisplayedCell = Me.grdDiff.CurrentCell
                    Exit Sub
                End If
            Next

        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            If Me.pnlCombined.Visible = False Then

                Dim cnt1 As Integer = Me.grd1.CurrentCell.RowIndex
                Dim cnt2 As Integer = Me.grd1.RowCount
                ' The scan runs from the row after the current row to RowCount - 2. For
                ' example, with 10 rows and row 3 current, rows 4 to 8 are checked. The current
                ' row, not the top visible one: Mono's FirstDisplayedCell stays Nothing until set.
                For cnt0 As Integer = cnt1 + 1 To cnt2 - 2
                    If Me.grd1.Rows(cnt0).Cells(0).Value = Chr(133) Then
                        Me.grd1.CurrentCell = Me.grd1.Rows(cnt0).Cells(0)
                        Me.grd1.FirstDisplayedCell = Me.grd1.CurrentCell
                        ' grd2 follows only when it has a row at that index. Otherwise grd1 moves
                        ' alone.
                        If cnt0 < Me.grd2.RowCount Then
                            Me.grd2.CurrentCell = Me.grd2.Rows(cnt0).Cells(0)
                            Me.grd2.FirstDisplayedCell = Me.grd2.CurrentCell
                        End If
                        Exit Sub
                    End If
                Next

            Else
                Dim cnt1 As Integer = Me.grdDiff.CurrentCell.RowIndex
                Dim cnt2 As Integer = Me.grdDiff.RowCount
                ' Combined view searches only grdDiff, whichever of grdDiff and grdCombinedDiff is
                ' visible. The scan starts on the row after the current row, and every scanned
                ' row is left selected.
                For cnt0 As Integer = cnt1 + 1 To cnt2 - 2
                    Me.grdDiff.Rows(cnt0).Selected = True
                    If Me.grdDiff.Rows(cnt0).Cells(0).Value = Chr(133) Then
                        Me.grdDiff.CurrentCell = Me.grdDiff.Rows(cnt0).Cells(0)
                        Me.grdDiff.FirstDisplayedCell = Me.grdDiff.CurrentCell
                        Exit Sub
                    End If
                Next
            End If
        Catch
            ' Any exception raised by either branch ends in this same message, and the grids stay
            ' where the search left them.
            MsgBox("line mismatch")
        End Try
    End Sub

    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles docRptDiff.BeginPrint
        ' Reset so each print or preview run starts from the first character, not where the
        ' previous run stopped.
        checkPrint = 0
    End Sub

    Private Sub docRptDiff_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles docRptDiff.PrintPage
        ' Prints from the saved offset to the end of the text. The returned position becomes the
        ' start of the next page.
        checkPrint = rtbRptDiff.Print(checkPrint, rtbRptDiff.TextLength, e)

        ' More pages are requested while the offset is short of the text length. For example, with
        ' 5000 characters and a first page returning 2100, a second page begins at character 2100.
        If checkPrint < rtbRptDiff.TextLength Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub

    Private Sub btnPageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPageSetup.Click
        ' Page settings chosen here apply only through whatever document the dialog is bound to in
        ' the designer.
        dlgPageSetup.ShowDialog()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Printing starts only when the print dialog returns OK. Cancelling prints nothing.
        If dlgPrint.ShowDialog() = Windows.Forms.DialogResult.OK Then
            docRptDiff.Print()
        End If
    End Sub

    Private Sub btnPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintPreview.Click
        ' The preview dialog drives the same BeginPrint and PrintPage handlers, so the offset is
        ' reset for it too.
        dlgPrintPreview.ShowDialog()
    End Sub

    Private Sub splDiff_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splDiff.SplitterMoved
        If Not Me.formLoaded Then Exit Sub
    End Sub

    ''' <summary>
    ''' Two independent toggles. The combined view switches between grdDiff and grdCombinedDiff, and
    ''' the split view switches between the full grids and the diff-only grids. Both flip on every
    ''' click, whichever view is showing.
    ''' </summary>
    Private Sub ShowDiffs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowDiffs.Click
        If Me.grdDiff.Visible = False Then
            Me.grdDiff.Visible = True
            Me.grdCombinedDiff.Visible = False
        Else
            Me.grdDiff.Visible = False
            Me.grdCombinedDiff.Visible = True
        End If
        If Me.grd1.Visible = False Then
            Me.grd1Diff.Visible = False
            Me.grd2diff.Visible = False
            Me.grd1.Visible = True
            Me.grd2.Visible = True
        Else
            Me.grd1Diff.Visible = True
            Me.grd2diff.Visible = True
            Me.grd1.Visible = False
            Me.grd2.Visible = False
        End If
        ' Newly shown grids get their widths from the current panel sizes.
        Me.ResizeGrids()
    End Sub

    Private Sub pnlCombined_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlCombined.Paint
    End Sub


    Private Sub grdCombinedDiff_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdCombinedDiff.CellContentClick

    End Sub

    Private Sub ToolStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked

    End Sub
End Class
