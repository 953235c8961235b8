Imports System.IO
Imports System.Windows.Forms
Imports ReportMiner
Imports Xunit

''' <summary>
''' Form1, the report-server logon and browser, on the report-server stand-in serving tests/data;
''' and the About box.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new Form1Tests for each Fact, so each test gets its own Form1, shown by the
    ''' constructor and disposed by Dispose.
    ''' </summary>
    Private ReadOnly form As New Form1

    ''' <summary>
    ''' Copies two sample reports into a fresh folder and sets CMS_REPORT_FOLDER to it before the
    ''' form is shown. The logon therefore lists exactly these two reports.
    ''' </summary>
    Public Sub New()
        Dim served = NewFolder()
        For Each name In {"Orders.rpt", "Customers.rpt"}
            File.Copy(DataFile(name), Path.Combine(served, name))
        Next
        Environment.SetEnvironmentVariable("CMS_REPORT_FOLDER", served)
        form.Show()
    End Sub

    ''' <summary>
    ''' Searches the whole control tree. Single throws if the name is missing or used twice, so a
    ''' renamed or duplicated control fails here rather than in a later assert.
    ''' </summary>
    Private Function Control(ByVal name As String) As Control
        Return form.Controls.Find(name, True).Single()
    End Function

    ''' <summary>
    ''' The user and password are fixed, so only the server name and the authentication type vary
    ''' between tests.
    ''' </summary>
    Private Sub LogOn(ByVal cms As String, ByVal authType As String)
        Control("CMS").Text = cms
        Control("userName").Text = "ann"
        Control("password").Text = "secret"
        Control("authenticationType").Text = authType
        CType(Control("logon"), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub LogonListsTheServersReportsAndLoadsOne()
        ' The server box starts out holding the machine name, which is the server this test logs
        ' on to successfully.
        Assert.Equal(Environment.MachineName, Control("CMS").Text)
        LogOn(Environment.MachineName, "secEnterprise")
        Dim reports = CType(Control("rasRpts"), ComboBox)
        ' The names are expected in name order, not in the order the files were copied.
        Assert.Equal({"Customers.rpt", "Orders.rpt"}, reports.Items.Cast(Of String)())
        ' A successful logon stores the user and the authentication type in the shared RMConfig
        ' settings.
        Assert.Equal("ann", RMConfig.CMSUser)
        Assert.Equal("secEnterprise", RMConfig.CMSLoginType)

        reports.SelectedItem = "Customers.rpt"
        CType(Control("loadRemoteReport"), Button).PerformClick()
        ' The loaded report is dumped one line per area, section and object, with one tab per
        ' level of nesting. Empty lines are dropped before comparing.
        Dim lines = Control("textBox1").Text.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal({"ReportHeaderArea1", vbTab & "ReportHeaderSection1", "PageHeaderArea1", vbTab & "PageHeaderSection1",
                      "DetailArea1", vbTab & "DetailSection1", vbTab & vbTab & "CustomerName",
                      "ReportFooterArea1", vbTab & "ReportFooterSection1", "PageFooterArea1", vbTab & "PageFooterSection1"}, lines)

        ' Another report loads on the same logon.
        Using boxes As New MessageBoxes
            ' Any box shown in this block would be recorded, so an empty Texts shows that the
            ' second load on the same logon raised no error or prompt.
            reports.SelectedItem = "Orders.rpt"
            CType(Control("loadRemoteReport"), Button).PerformClick()
            Assert.Empty(boxes.Texts)
        End Using
        ' The text box now shows the Orders layout, with Amount1 nested two levels deep.
        Assert.Contains(vbTab & vbTab & "Amount1", Control("textBox1").Text)
    End Sub

    <Fact>
    Public Sub RefusedLogonSaysSo()
        ' Each refused logon shows one box, which MessageBoxes answers so that the click returns.
        Using boxes As New MessageBoxes
            ' Logon is refused once for an unknown server and once for the right server with
            ' secLDAP, so both the server and the type are checked.
            LogOn("elsewhere", "secEnterprise")
            LogOn(Environment.MachineName, "secLDAP")
            Assert.Equal(2, boxes.Texts.Count)
            Assert.All(boxes.Texts, Sub(t) Assert.StartsWith("Sorry - you could not be logged on: ", t))
        End Using
        ' After refusals the report list stays empty.
        Assert.Empty(CType(Control("rasRpts"), ComboBox).Items)
    End Sub

    <Fact>
    Public Sub AboutBoxShowsTheVersion()
        Using about As New RMAbout
            about.Show()
            Assert.Equal("Report Miner", about.lblProduct.Text)
            Assert.Equal("Version 5.2.0.0", about.lblVersion.Text)
            Assert.StartsWith("Copyright 1999-", about.lblCopyright.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Only the form is disposed; the environment variable and the copied folder stay as they are.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub
End Class
