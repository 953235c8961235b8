Imports System.Reflection
Imports System.Windows.Forms
Imports ReportMinerGrid
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' RMConfig is shared across tests, and the assembly attribute above stops test classes from
''' running in parallel. Each Fact gets a fresh ExtractGrid through the field.
''' </summary>
Public Class GridTests
    Private ReadOnly grid As New ExtractGrid

    <Fact>
    Public Sub AddedReportsAreRowsNotProcessedWithTheirFileNames()
        ' Windows and Unix paths both reduce to the bare file name, and addReports accepts any
        ' sequence of paths, whether an array or a List.
        grid.addReports({"C:\rpts\a.rpt", "/home/u/b.rpt"})
        grid.addReports(New List(Of String) From {"c.rpt"})
        ' Rows keep the order in which they were added.
        Assert.Equal({"a.rpt", "b.rpt", "c.rpt"}, grid.rows.Select(Function(r) r.rptFileName))
        ' New rows start as not processed and selected, so a plain run would process every one of
        ' them.
        Assert.All(grid.rows, Sub(r) Assert.Equal("Not Processed", r.status))
        Assert.All(grid.rows, Sub(r) Assert.True(r.isSelected))
        ' The full path is kept unchanged beside the short name.
        Assert.Equal("/home/u/b.rpt", grid.rows(1).rptFullPathFileName)
        ' clearRpts empties the rows, and addReport can add a single path afterwards.
        grid.clearRpts()
        Assert.Empty(grid.rows)
        grid.addReport("/home/u/b.rpt")
        Assert.Single(grid.rows)
    End Sub

    <Fact>
    Public Sub ClickInSelectColumnTogglesTheRow()
        grid.addReports({"/r/a.rpt", "/r/b.rpt"})
        ' The inner DataGridView is a private field reached by reflection as _DataGridView1, so
        ' renaming that field breaks this test.
        Dim view = CType(GetType(ExtractGrid).GetField("_DataGridView1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(grid), DataGridView)
        ' OnCellContentClick is protected. Invoking it raises CellContentClick as a real click
        ' would, with no window shown.
        Dim click = GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Column 0 is the select column. Clicking row 1 clears that row's selection and leaves row
        ' 0 alone.
        click.Invoke(view, {New DataGridViewCellEventArgs(0, 1)})
        Assert.True(grid.rows(0).isSelected)
        Assert.False(grid.rows(1).isSelected)
        ' A second click on the same cell selects the row again.
        click.Invoke(view, {New DataGridViewCellEventArgs(0, 1)})
        Assert.True(grid.rows(1).isSelected)
        ' A report added a second time is a row of its own, and its click reaches it.
        grid.addReport("/r/b.rpt")
        ' Clicking row 2, the duplicate, deselects only that row while row 1 with the same path
        ' stays selected, so clicks go by row index, not by path.
        click.Invoke(view, {New DataGridViewCellEventArgs(0, 2)})
        Assert.Equal({True, True, False}, grid.rows.Select(Function(r) r.isSelected))
    End Sub

    <Fact>
    Public Sub OutputFilesGiveWordAndRmdLinks()
        grid.addReports({"/r/a.rpt"})
        Dim row = grid.rows(0)
        ' The links keep the file name of the output with the matching extension. A .txt output
        ' sets neither link.
        row.addOutputFile("/out/a.doc")
        row.addOutputFile("C:\out\a.rmd")
        row.addOutputFile("/out/a.txt")
        Assert.Equal("a.doc", row.wordOutputLink)
        Assert.Equal("a.rmd", row.rmdOutputLink)
    End Sub

    <Fact>
    Public Sub RowIsProcessingUntilDoneAndKeepsItsFinalStatus()
        grid.addReports({"/r/a.rpt"})
        Dim row = grid.rows(0)
        ' setProcessing marks the row busy and animates its status text on another thread, so
        ' after 100 ms the status starts with Processing.
        Assert.False(row.isProcessing)
        row.setProcessing()
        Assert.True(row.isProcessing)
        Threading.Thread.Sleep(100)
        Assert.StartsWith("Processing", row.status)
        ' doneProcessing clears the flag at once. The 600 ms wait lets any late animation step
        ' run, and the final status must still be the one passed in.
        row.doneProcessing("Error")
        Assert.False(row.isProcessing)
        Threading.Thread.Sleep(600)
        Assert.Equal("Error", row.status)

        ' On a shown grid the processing thread refreshes it through the grid's own thread, so
        ' the status steps on even where a call from another thread is refused.
        Using form As New Form
            form.Controls.Add(grid)
            form.Show()
            ' With the check on, a status refresh from the animating thread that bypasses the
            ' grid's own thread would throw.
            Control.CheckForIllegalCrossThreadCalls = True
            Try
                row.setProcessing()
                Dim seen As New HashSet(Of String)
                ' For 1.2 seconds the loop pumps the message queue so that marshalled refreshes
                ' run, and it collects every status it sees.
                Dim until = Now.AddSeconds(1.2)
                Do While Now < until
                    Application.DoEvents()
                    seen.Add(row.status)
                    Threading.Thread.Sleep(20)
                Loop
                row.doneProcessing("Done")
                ' At least one animation step, Processing with one dot, must have reached the
                ' grid.
                Assert.Contains("Processing.", seen)
            Finally
                ' The flag is process-wide, so it is restored in Finally whatever the asserts do.
                Control.CheckForIllegalCrossThreadCalls = False
            End Try
        End Using
    End Sub
End Class
