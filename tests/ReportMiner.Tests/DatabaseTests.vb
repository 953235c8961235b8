Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports ReportMiner
Imports Xunit

''' <summary>
''' Process with "Generate RM Database" on, the report owners, and the cross-reference reports the
''' Reports menu shows over that database.
''' </summary>
Public Class DatabaseTests
    ''' <summary>
    ''' Each test gets its own output folder with a trailing slash, so file names such as the
    ''' database's can be appended to it directly; xUnit builds a new instance for every fact, so no
    ''' two tests share a database.
    ''' </summary>
    Private ReadOnly output As String = NewFolder() & "/"

    ''' <summary>
    ''' Because RMConfig is read by the program itself rather than handed to it, every setting a
    ''' test relies on is put back here before each fact.
    ''' </summary>
    Public Sub New()
        RMConfig.DBPath = output
        RMConfig.ConnectionString = "Provider=Microsoft.JET.OLEDB.4.0;Data Source=" & output & "RptMiner5.mdb;"
        ' The flags use VB's numeric -1 for True and 0 for False: the database is updated and the
        ' other two outputs are switched off.
        RMConfig.CreateRMDFile = 0
        RMConfig.CreateWordDoc = 0
        RMConfig.UpdateDB = -1
        ' An empty owner leaves reports unowned unless a test sets one.
        RMConfig.ReportOwner = ""
        ' The program copies its empty database from beside the running executable: here the runner.
        Dim shell = Path.Combine(Application.StartupPath, "new_db_shell.mdb")
        ' The copy overwrites any earlier one, so repeated runs in the same runner folder don't
        ' fail.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "new_db_shell.mdb"), shell, True)
    End Sub

    ''' <summary>The first column of each row the query gives, read as the program reads it.</summary>
    Private Shared Function Query(ByVal sql As String) As List(Of String)
        ' A fresh connection per call sees only what the program has already written to the .mdb.
        Dim connection As New ADODB.Connection
        connection.Open(RMConfig.ConnectionString)
        Dim records = New ADODB.Command With {.ActiveConnection = connection, .CommandText = sql}.Execute()
        Dim values As New List(Of String)
        Do Until records.EOF
            ' A null column comes back as an empty string, because DBNull's ToString gives "".
            values.Add(records.Fields(0).Value.ToString())
            records.MoveNext()
        Loop
        connection.Close()
        Return values
    End Function

    <Fact>
    Public Sub ReportWrittenAgainReplacesItsRows()
        ProcessReports("Catalog.rpt")
        ' The count is taken after the first run so the second can be compared against it.
        Dim objects = Query("select count(*) from ReportObjects")
        ProcessReports("Catalog.rpt")
        ' A second run of the same file must leave exactly one control row and one Reports row.
        Assert.Equal({"5.2.4"}, Query("select ControlValue from RMDBControl"))
        Assert.Equal({"Catalog.rpt"}, Query("select ReportName from Reports"))
        Dim report = Query("select Report_Id from Reports").Single()
        Assert.Equal({"4"}, objects)
        ' Every object row belongs to the one report, so the first run's rows were replaced rather
        ' than kept beside new ones.
        Assert.Equal({"4"}, Query("select count(*) from ReportObjects where Report_Id = " & report))
        Assert.Equal(objects, Query("select count(*) from ReportObjects"))
    End Sub

    <Fact>
    Public Sub BlobCrosstabOlapGroupAndSortRowsAreWritten()
        ProcessReports("Catalog.rpt")
        ' The join is on both Report_Id and Field_Id, so a blob is matched only to a field of its
        ' own report.
        Assert.Equal({"Picture"}, Query("select f.Name from BlobObjects b, DatabaseFields f where f.Report_Id = b.Report_Id and f.Field_Id = b.DatabaseField_Id"))
        Assert.Equal({"CrossTab1"}, Query("select Name from CrossTabObjects"))
        Assert.Equal({"OlapGrid1"}, Query("select Name from OlapGridObjects"))
        Assert.Equal({"Category"}, Query("select GroupNameFieldName from GroupNameFields"))
        ' Ordering by SortField_Id checks that the sort keys are stored in the report's own order.
        Assert.Equal({"Category Ascending", "ProductID Descending"}, Query("select f.Name || ' ' || s.SortDirection from SortFields s, Fields f where f.Report_Id = s.Report_Id and f.Field_Id = s.Field_Id order by s.SortField_Id"))
        Assert.Equal({"1"}, Query("select count(*) from GroupSortFields"))
        ' The metrics view counts the single group that GroupNameFields holds.
        Assert.Equal({"1"}, Query("select GroupCount from viewReportMetrics"))
    End Sub

    <Fact>
    Public Sub FieldObjectsPointAtTheirFieldsAndSpecialFieldsGetTheirRows()
        ProcessReports("Orders.rpt")
        Assert.Equal({"1"}, Query("select count(*) from Fields where Name = 'Tax'"))
        ' The field object must carry the same Field_Id as the Fields row it shows, not a copy of
        ' its own.
        Assert.Equal(Query("select Field_Id from Fields where Name = 'Tax'"), Query("select Field_Id from FieldObjects where Name = 'Tax'"))
        ' Contains, not Equal, because the report may hold other special fields.
        Assert.Contains("Special Field (Number)", Query("select s.Name from SpecialVarFields s, FieldObjects o where o.Report_Id = s.Report_Id and o.Field_Id = s.Field_Id"))
    End Sub

    <Fact>
    Public Sub OwnersAreAddedRenamedAndDeletedAndTheOwnerGoesOnTheReportsRow()
        Using boxes As New MessageBoxes
            Dim owners As New RptOwner
            owners.Show()
            ' The first open makes the database, and says nothing.
            Assert.Empty(boxes.Texts)
            For Each name In {"Ann", "Bob"}
                owners.btnAddNew.PerformClick()
                owners.txtRptOwnerText.Text = name
                owners.btnSave.PerformClick()
            Next
            ' Ids follow the order of adding: Ann is 1 and Bob is 2.
            Assert.Equal({"1 Ann", "2 Bob"}, Query("select ReportOwner_Id || ' ' || Name from ReportOwner"))
            Assert.Equal({"Ann", "Bob"}, owners.cboRptOwners.Items.Cast(Of String))

            ' Index 1 is Bob; modifying renames him in place, so his id stays 2.
            owners.cboRptOwners.SelectedIndex = 1
            owners.btnModify.PerformClick()
            owners.txtRptOwnerText.Text = "Robert"
            owners.btnSave.PerformClick()
            ' Saving also makes the saved name the current owner in RMConfig.
            Assert.Equal("Robert", RMConfig.ReportOwner)
            Assert.Equal({"1 Ann", "2 Robert"}, Query("select ReportOwner_Id || ' ' || Name from ReportOwner"))
            ' The owner is found without the spaces and line break around it.
            RMConfig.ReportOwner = " Robert" & vbCrLf
            ProcessReports("Catalog.rpt")
            ' Set back to the plain name so the settings dialog below sees the name as stored.
            RMConfig.ReportOwner = "Robert"
            ' Processing looks the owner up by name and stores its id, 2, on the report's row.
            Assert.Equal({"2"}, Query("select ReportOwner_Id from Reports"))

            owners.cboRptOwners.SelectedIndex = 0
            owners.btnDelete.PerformClick()
            Assert.Equal({"Robert"}, Query("select Name from ReportOwner"))
            owners.Close()
        End Using
        ' The settings dialog offers the database's owners and shows the current one.
        Using settings As New RMSettings
            settings.Show()
            Assert.Equal({"Robert"}, settings.cboReportOwner.Items.Cast(Of String))
            Assert.Equal("Robert", settings.cboReportOwner.Text)
        End Using
    End Sub

    ''' <summary>Opens a report of the Reports menu through its handler, and returns the rows shown.</summary>
    Private Shared Function Shown(ByVal handler As String) As List(Of String)
        Dim rows As List(Of String) = Nothing
        ' MainForm's constructor is skipped, so no window is built; the handlers can only rely on
        ' shared fields, which the calling test sets beforehand.
        Dim main = FormatterServices.GetUninitializedObject(GetType(MainForm))
        ' The callback takes the viewer the handler opens, reads its grid (the viewer's first
        ' control) with each row's cells joined by spaces, and closes it.
        Using boxes As New MessageBoxes(Sub(f)
                                            Dim grid = CType(CType(f, RMViewer).crViewer.Controls(0), DataGridView)
                                            rows = grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).ToList()
                                            f.Close()
                                        End Sub)
            ' The handlers are private instance methods, called here with no sender and empty
            ' event args.
            GetType(MainForm).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, {Nothing, EventArgs.Empty})
            Assert.Empty(boxes.Texts)
        End Using
        ' Stays Nothing if the handler never opened a viewer.
        Return rows
    End Function

    <Fact>
    Public Sub ReportListAndTableAndColumnCrossReferencesShowTheReportsInTheOrderAsked()
        ' Both reports go into the same database, so the cross-references span them.
        ProcessReports("Orders.rpt", "Catalog.rpt")
        Dim data = NewFolder()
        Directory.CreateDirectory(Path.Combine(data, "ReportMiner", "Reports"))
        For Each definition In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Reports"))
            File.Copy(definition, Path.Combine(data, "ReportMiner", "Reports", Path.GetFileName(definition)))
        Next
        ' The definitions are read from the data folder MainForm chose, here without PROGRAMDATA.
        MainForm.strRMPath = Path.Combine(data, "ReportMiner")
        ' Cleared so that the folder set on MainForm is the one the handlers use.
        Environment.SetEnvironmentVariable("PROGRAMDATA", Nothing)
        ' The handlers write to this logger, which a skipped constructor would leave unset.
        MainForm.log = log4net.LogManager.GetLogger("RMLog")

        Assert.Equal({"Catalog.rpt " & DataFile("Catalog.rpt") & " Catalogue Sales -1", "Orders.rpt " & DataFile("Orders.rpt") & " Orders by Country Sales -1"},
                     Shown("ReportListToolStripMenuItem_Click"))
        ' The same rows ordered by report first; the next call orders them by table first, so the
        ' Customer rows come together.
        Assert.Equal({"Catalog.rpt Customer Customer", "Catalog.rpt Products Products", "Orders.rpt Customer Customer", "Orders.rpt Orders Orders"},
                     Shown("ByReportToolStripMenuItem1_Click"))
        Assert.Equal({"Catalog.rpt Customer Customer", "Orders.rpt Customer Customer", "Orders.rpt Orders Orders", "Catalog.rpt Products Products"},
                     Shown("ByTableToolStripMenuItem_Click"))

        ' Report-Column XRef: each report's columns and what uses them (its field or group, the record
        ' selection, a formula), in the order of the sort keys; rows that differ only in their use may
        ' come in any order.
        Dim columns = {"Catalog.rpt Products.Category Products.Category String Field", "Catalog.rpt Products.ProductID Products.ProductID Int [32 bit signed] Field",
                       "Orders.rpt Customer.Country Customer.Country String Field",
                       "Orders.rpt Customer.CustomerID Customer.CustomerID Int [32 bit signed] Field", "Orders.rpt Orders.Amount Orders.Amount Currency Field",
                       "Orders.rpt Orders.Amount Orders.Amount Currency Formula", "Orders.rpt Orders.Amount Orders.Amount Currency Selection",
                       "Orders.rpt Orders.OrderDate Orders.OrderDate Date Field", "Orders.rpt Orders.OrderDate Orders.OrderDate Date Formula"}
        ' The first check compares the rows as a set; the second drops each row's last word, its
        ' use, and compares in order. For example, Orders.Amount's Field, Formula and Selection
        ' rows may come in any order, but only as one block after CustomerID.
        Dim inOrder = Sub(expected As IEnumerable(Of String), rows As List(Of String))
                          Assert.Equal(expected.OrderBy(Function(r) r), rows.OrderBy(Function(r) r))
                          Assert.Equal(expected.Select(Function(r) r.Remove(r.LastIndexOf(" "))), rows.Select(Function(r) r.Remove(r.LastIndexOf(" "))))
                      End Sub
        inOrder(columns, Shown("ByReportToolStripMenuItem2_Click"))
        ' Ordered by table, the two Catalog.rpt Products columns sort after Customer and Orders,
        ' so they move to the end.
        inOrder(columns.Skip(2).Concat(columns.Take(2)), Shown("ByColumnToolStripMenuItem_Click"))
    End Sub
End Class
