Imports CrystalDecisions.CrystalReports.Engine

Public Class Form1

    ''' <summary>
    ''' Both fields are shared between handlers; each load handler releases report in its Finally
    ''' and sets it back to Nothing.
    ''' </summary>
    Dim rptAppServer As ReportAppServer = Nothing
    Dim report As ReportDocument = Nothing

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Defaults the server box to this machine's name; the user may overwrite it before logging
        ' on.
        CMS.Text = System.Environment.MachineName
    End Sub

    '***********************************************************************
    'Description : User has clicked the logon button
    'Parameters  : btn and e are provided automatically through the onclick method
    '               and are not required here
    'Date Created: 08/04/08
    'Edit By/Date:
    '***********************************************************************
    Private Sub logon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles logon.Click

        ' logonToRAS rethrows on failure and its message is shown here, so the steps below,
        ' including saving the login settings, run only after a successful logon.
        Try
            logonToRAS()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        ' Must follow logonToRAS, since it reads the rptAppServer that call creates.
        populateRASRptList()

        rasRpts.Enabled = True

        'save off these properties
        RMConfig.CMSServer = CMS.Text
        RMConfig.CMSUser = userName.Text
        RMConfig.CMSPassword = password.Text
        RMConfig.CMSLoginType = authenticationType.Text


    End Sub
    '***********************************************************************
    'Description : Logon to RAS
    'Date Created: 08/04/08
    'Edit By/Date:
    '***********************************************************************
    Private Sub logonToRAS()

        If rptAppServer IsNot Nothing Then rptAppServer.Dispose()
        rptAppServer = New ReportAppServer

        Try
            rptAppServer.logon(CMS.Text, userName.Text, password.Text, authenticationType.Text)
        Catch ex As Exception
            Throw New Exception("Sorry - you could not be logged on: " + ex.Message)
        End Try

    End Sub
    '***********************************************************************
    'Description : Get the list of reports from the CMS and add them
    '              to the report combobox
    'Edit By/Date:
    '***********************************************************************
    Private Sub populateRASRptList()

        Dim i As Integer

        Try
            'get the list of rpts from CMS
            Dim rptList As List(Of String) = rptAppServer.getAllReports()

            'add to combobox:
            rasRpts.Items.Clear()
            For i = 0 To rptList.Count - 1
                rasRpts.Items.Add(rptList.Item(i))
            Next

        Catch ex As Exception
            ' Errors are shown, not rethrown, so logon_Click still enables the list and saves the
            ' settings even when the list stays empty.
            MessageBox.Show("Exception: " + ex.Message + If(ex.InnerException IsNot Nothing, " - " + ex.InnerException.Message, ""))
        End Try
        
    End Sub

    Private Sub loadRemoteReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles loadRemoteReport.Click
        Try

            report = rptAppServer.getReport(rasRpts.Text)

            displayReportInfo()

        Catch ex As Exception
            MessageBox.Show("Exception: " + ex.Message + If(ex.InnerException IsNot Nothing, " - " + ex.InnerException.Message, ""))

        Finally
            ' Runs on success and failure alike, so displayReportInfo must finish reading the
            ' report inside the Try.
            If report IsNot Nothing Then
                report.Close()
                report.Dispose()
                report = Nothing
            End If
        End Try
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The logon serves every remote load until the form closes.
        If rptAppServer IsNot Nothing Then
            rptAppServer.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Requires report to be loaded. Output is appended, so text from earlier loads stays.
    ''' Character 9 is a tab, giving an area line, then its sections with one tab, then their
    ''' objects with two.
    ''' </summary>
    Private Sub displayReportInfo()

        Dim rptArea As CrystalDecisions.CrystalReports.Engine.Area
        Dim objs As CrystalDecisions.CrystalReports.Engine.ReportObject
        Dim sec As CrystalDecisions.CrystalReports.Engine.Section
        Dim i, j, k As Integer

        Dim areas As CrystalDecisions.CrystalReports.Engine.Areas = report.ReportDefinition.Areas

        For i = 0 To areas.Count - 1

            rptArea = areas(i)

            textBox1.Text = textBox1.Text + rptArea.Name + Environment.NewLine

            'for each section in the area
            For j = 0 To rptArea.Sections.Count - 1

                sec = rptArea.Sections(j)

                textBox1.Text = textBox1.Text + System.Char.ConvertFromUtf32(9) + sec.Name + Environment.NewLine

                For k = 0 To sec.ReportObjects.Count - 1

                    objs = sec.ReportObjects(k)

                    textBox1.Text = textBox1.Text + System.Char.ConvertFromUtf32(9) + System.Char.ConvertFromUtf32(9) + objs.Name + Environment.NewLine

                Next k

            Next

        Next
    End Sub

    Private Sub loadLocalReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles loadLocalReport.Click
        report = New ReportDocument

        Try


            ' The path is fixed; if no file is there, Load fails and only the message box reports
            ' it.
            report.Load("C:\Temp\FY Periods.rpt")

            displayReportInfo()

        Catch ex As Exception
            MessageBox.Show("Exception: " + ex.Message + If(ex.InnerException IsNot Nothing, " - " + ex.InnerException.Message, ""))

        Finally
            If report IsNot Nothing Then
                report.Close()
                report.Dispose()
                report = Nothing
            End If

        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        MainForm.Show()
    End Sub

End Class
