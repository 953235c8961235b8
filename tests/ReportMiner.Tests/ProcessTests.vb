Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ReportMiner
Imports ReportMinerGrid
Imports Xunit

''' <summary>
''' Process: the selected grid rows, as MainForm hands them to Extract.extract, documented by the
''' writers the settings switch on.
''' </summary>
Public Class ProcessTests
    ''' <summary>
    ''' Each test instance gets a fresh output folder, ending in a slash because file names are
    ''' appended to it directly.
    ''' </summary>
    Private ReadOnly output As String = NewFolder() & "/"

    ''' <summary>
    ''' RMConfig is shared, so every test resets it. -1 switches a setting on and 0 switches it off,
    ''' which by default leaves only the .rmd writer on.
    ''' </summary>
    Public Sub New()
        RMConfig.DocPath = output
        RMConfig.RmdPath = output
        RMConfig.CreateRMDFile = -1
        RMConfig.CreateWordDoc = 0
        RMConfig.UpdateDB = 0
        RMConfig.OutputTemplate = "Classic"
    End Sub

    <Fact>
    Public Sub RmdFileDocumentsEachSelectedReport()
        Dim rows = ProcessReports("Orders.rpt")
        ' The row ends as Done and links only the output that was written.
        Assert.Equal("Done", rows(0).status)
        Assert.Equal("Orders.rmd", rows(0).rmdOutputLink)
        Assert.Null(rows(0).wordOutputLink)
        Dim rmd = File.ReadAllText(output & "Orders.rmd")
        Assert.Contains("Report File: Orders by Country", rmd)
        Assert.Contains("{Orders.Amount} * 0.2", rmd)
        Assert.Contains("Customer, Customer", rmd)
        Assert.Contains("Group Footer #1", rmd)
        ' The .rmd file holds the title, formula text, tables, sections and object positions.
        Assert.Contains("Field: (Orders.Amount), Position=(2.78,0)", rmd)
    End Sub

    <Fact>
    Public Sub WordDocumentHoldsHeadingsTablesContentsAndLayout()
        RMConfig.CreateRMDFile = 0
        RMConfig.CreateWordDoc = -1
        ' Only the Word writer is on here, so the row links the .doc and no .rmd.
        Dim row = ProcessReports("Orders.rpt").Single()
        Assert.Equal("Done", row.status)
        Assert.Equal("Orders.doc", row.wordOutputLink)
        Assert.Null(row.rmdOutputLink)
        Dim doc = File.ReadAllText(output & "Orders.doc")
        ' The .doc is RTF text that holds a table-of-contents field, PNG pictures and table cells.
        Assert.StartsWith("{\rtf1", doc)
        Assert.Contains("Report Summary Information", doc)
        Assert.Contains("Report Layout", doc)
        Assert.Contains("TOC \\o", doc)
        Assert.Contains("\pngblip", doc)
        Assert.Contains("\cell", doc)
        ' No preview folder is left in the output folder.
        Assert.False(Directory.Exists(output & "preview"))
    End Sub

    <Fact>
    Public Sub TwoReportsInOneRunSkippingTheUnselectedRow()
        Dim grid As New ExtractGrid
        grid.addReports({DataFile("Orders.rpt"), DataFile("Missing.rpt"), DataFile("Customers.rpt")})
        ' The unselected row is skipped entirely, even though its file does not exist.
        grid.rows(1).isSelected = False
        Using boxes As New MessageBoxes
            Extract.extract(grid.rows)
            ' No box is shown, because the missing file is never opened.
            Assert.Empty(boxes.Texts)
        End Using
        ' Each row is listed as status and .rmd link; the skipped row stays Not Processed and has
        ' no link.
        Assert.Equal({"Done:Orders.rmd", "Not Processed:", "Done:Customers.rmd"}, grid.rows.Select(Function(r) r.status & ":" & r.rmdOutputLink))
        Assert.Contains("Report File: Customer List", File.ReadAllText(output & "Customers.rmd"))
    End Sub

    <Fact>
    Public Sub ReportThatCannotBeReadGivesNoOutput()
        ' The file holds text that is not a report.
        File.WriteAllText(output & "Broken.rpt", "not a report")
        Dim grid As New ExtractGrid
        grid.addReports({output & "Broken.rpt"})
        Using boxes As New MessageBoxes
            Extract.extract(grid.rows)
            ' The writer shows why it stopped and hands back no file; the row is still closed.
            Assert.Single(boxes.Texts)
        End Using
        ' The row still ends as Done although nothing was written, and the folder holds only the
        ' input file.
        Assert.Equal("Done", grid.rows(0).status)
        Assert.Null(grid.rows(0).rmdOutputLink)
        Assert.Equal({output & "Broken.rpt"}, Directory.GetFiles(output))
    End Sub

    <Fact>
    Public Sub SettingsDialogShowsTheSettingsAndSavesThem()
        ' strRMPath is the folder the settings file is saved to, given without a trailing slash.
        MainForm.strRMPath = output.TrimEnd("/"c)
        Using boxes As New MessageBoxes, settings As New RMSettings
            settings.Show()
            ' The dialog shows the constructor's settings, with -1 as checked and 0 as unchecked.
            Assert.True(settings.chkGenerateRMD.Checked)
            Assert.False(settings.chkGenerateWord.Checked)
            Assert.Equal(output, settings.txtRMDFolder.Text)
            Assert.Equal({"Classic", "Default"}, settings.cboTemplate.Items.Cast(Of String)())
            Assert.Equal("Classic", settings.cboTemplate.Text)

            ' A database folder typed without its separator gets one.
            settings.txtDBPath.Text = output & "db"
            ' OnLostFocus is protected. Invoking it runs the box's leave handling, which appends
            ' the backslash and rebuilds the connection string.
            GetType(Control).GetMethod("OnLostFocus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(settings.txtDBPath, {EventArgs.Empty})
            Assert.Equal("Provider=Microsoft.JET.OLEDB.4.0;Data Source=" & output & "db\RptMiner5.mdb;", RMConfig.ConnectionString)

            settings.chkGenerateWord.Checked = True
            settings.cboTemplate.SelectedItem = "Default"
            ' Saving shows a single confirmation box and writes RMConfig.XML into strRMPath, with
            ' the checked Word box stored as -1.
            settings.btnSave.PerformClick()
            Assert.Equal({"Settings have been saved"}, boxes.Texts)
        End Using
        Dim saved = File.ReadAllText(output & "RMConfig.XML")
        Assert.Contains("<CreateWordDoc>-1</CreateWordDoc>", saved)
        Assert.Contains("<OutputTemplate>Default</OutputTemplate>", saved)
    End Sub
End Class
