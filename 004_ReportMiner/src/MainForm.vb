' Builds the main window and runs its commands. The constructor works out the program's data
' folders from environment variables, loads RMConfig, sets up log4net and ends the process when
' RMConfig.ProtectMe is false. After that, each button or menu item either passes the report
' grid's rows to Extract or Diff, opens another dialog, or calls DisplayReport. DisplayReport
' loads a stored .rpt file, points its tables at RptMiner5.mdb under RMConfig.DBPath, applies up
' to three sort fields and shows the report modally. Option Compare Text makes the = and <> string
' comparisons in this file ignore case.
Option Compare Text
Imports System.Diagnostics
Imports System.IO
Imports log4net.Repository.Hierarchy
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Public Class MainForm
    Dim rows As New List(Of Object())
    Dim gUpdateDB As Integer
    Dim WordDocName As String
    Dim sRptName As String
    Dim sWidth As Long
    Dim gsExtPath As String
    Dim commandLine As Integer
    Dim gPromptForParameters As Integer
    Dim destLicFile As String
    Dim destConfigFile As String
    Dim sourceLicFile As String
    Dim sourceConfigFile As String

    ''' <summary>
    ''' The Shared path fields below are filled once by New; being Friend Shared, they can be read
    ''' anywhere in the assembly without a reference to the form.
    ''' </summary>
    Friend Shared strCommonAppData As String
    Friend Shared strRMPath As String
    Friend Shared strAppPath As String
    Friend Shared strDataPathXP As String
    Friend Shared strDataPath As String
    ''' <summary>
    ''' Assigned in New; handlers such as addRpt_Click call log.Debug without a null check, so they
    ''' depend on the constructor having run first.
    ''' </summary>
    Friend Shared log As log4net.ILog
    Friend Shared logLevel As String
    ''' <summary>
    ''' On Cancel nothing is added; on OK every file picked in the multi-select dialog is passed to
    ''' the grid in one call.
    ''' </summary>
    Private Sub addRpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addRpt.Click
        'Add reports to other list
        Dim result As DialogResult = OpenFileDialog1.ShowDialog()
        If result = DialogResult.OK Then
            ReportMinerGrid1.addReports(OpenFileDialog1.FileNames)
            ' GetCurrentMethod().DeclaringType resolves to MainForm, so this line tags the entry
            ' with the form's type name.
            log.Debug("Reports loaded-" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString)
        End If
    End Sub

    ''' <summary>
    ''' The grid's current rows are handed over as they are; the grid is not cleared afterwards.
    ''' </summary>
    Private Sub btnProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProcess.Click
        'Process extract

        Extract.extract(ReportMinerGrid1.rows)
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        'edit
        ReportMinerGrid1.updateRpt()
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        'clear exisiting reports from grid
        ReportMinerGrid1.clearRpts()
        ' Refresh forces an immediate repaint so the emptied grid shows at once.
        ReportMinerGrid1.Refresh()
    End Sub

    ''' <summary>
    ''' Application.Exit closes every open form and ends the message loop.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        'Exit the application
        Application.Exit()
    End Sub
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFileExit.Click
        Application.Exit()

    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miHelpAbout.Click
        RMAbout.ShowDialog()

    End Sub


    ''' <summary>
    ''' The order of steps matters: paths first, then configuration, then logging, then the license
    ''' check that reads that configuration.
    ''' </summary>
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        '-----
        '  set startup path
        strAppPath = AppDomain.CurrentDomain.BaseDirectory
        ' Appending "" turns a missing variable (Nothing) into an empty string, so the length test
        ' below catches an unset PROGRAMDATA.
        strDataPathXP = System.Environment.GetEnvironmentVariable("ALLUSERSPROFILE") + ""
        strDataPath = System.Environment.GetEnvironmentVariable("PROGRAMDATA") + ""
        strCommonAppData = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData).ToString + "\ReportMiner"
        ' With PROGRAMDATA unset, the data folder falls back to the all-users profile's
        ' Application Data subfolder, for example <ALLUSERSPROFILE>\Application Data.
        If strDataPath Is Nothing Or Len(strDataPath) = 0 Then
            strDataPath = strDataPathXP + "\Application Data"
        End If
        ' CreateDirectory also creates any missing parent folders, and it is skipped when the
        ' folder already exists.
        If Not Directory.Exists(strDataPath) Then
            Directory.CreateDirectory(strDataPath)
        End If
        strRMPath = strDataPath + "\ReportMiner"
        destLicFile = strRMPath + "\Reportminer.lic"
        destConfigFile = strRMPath + "\ReportMiner5.exe.config"
        If Not Directory.Exists(strRMPath) Then
            Directory.CreateDirectory(strRMPath)
        End If

        ' If BaseDirectory is empty, the source files are plain relative names; otherwise they are
        ' taken from the ReportMiner data folder.
        If strAppPath.Length = 0 Then
            sourceLicFile = strAppPath + "Reportminer.lic"
            sourceConfigFile = strAppPath + "ReportMiner5.exe.config"

        Else
            sourceLicFile = strRMPath + "\Reportminer.lic"
            sourceConfigFile = strRMPath + "\ReportMiner5.exe.config"

        End If

        ' These assignments replace the data-folder values set for destLicFile and destConfigFile
        ' above, so from here on both point at the application folder.
        destLicFile = strAppPath + "\Reportminer.lic"
        destConfigFile = strAppPath + "\ReportMiner5.exe.config"

        ' get configuration values
        Call Main.GetRMConfig()
        ' Load Log configuration file for use with log4net; it must come before the level is set,
        ' since it sets the configured level again.
        log4net.Config.XmlConfigurator.Configure()
        ' RMConfig.LogLevel is only available after Main.GetRMConfig has run above.
        ChangeLogLevel(CStr(RMConfig.LogLevel))
        ' GetLogger returns the same named logger on every call, so the shared log field refers to
        ' one "RMLog" instance.
        log = log4net.LogManager.GetLogger("RMLog")
        ' Logged at Error level so the separator and start-up line are written at any configured
        ' level up to ERROR.
        log.Error("----------------------------------------------------------------------" & vbNewLine & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & "-MainForm loaded")
        log = log4net.LogManager.GetLogger("RMLog")

        ' check for license file
        If RMConfig.ProtectMe Then
            ' okay to run
        Else
            ' invalid license file 
            End
        End If
        'start check
        If RMConfig.isDemo Then
            ' Reached only when RMConfig.ProtectMe was true, because otherwise End has already
            ' stopped the process.
            lblMode.Text = "Evaluation Mode"
        Else
            lblMode.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Looks through the startup arguments for one that starts with /log=, ignoring case because
    ''' each argument is lowered first; for "/LOG=DEBUG" the text kept is "DEBUG", and a later match
    ''' overwrites an earlier one.
    ''' </summary>
    Private Sub ParseCommandLineArgs()
        Dim args = My.Application.CommandLineArgs
        Dim prefix As String = "/log="
        Dim logarg As String = ""

        For Each arg In args
            If arg.ToLower.StartsWith(prefix) Then
                logarg = arg.Remove(0, prefix.Length)

            End If

        Next
    End Sub

    Private Sub SettngsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFileSettngs.Click
        'display RMSettings
        RMSettings.ShowDialog()

    End Sub

    ''' <summary>
    ''' Any grid with two or more rows is accepted, and the first two rows (indexes 0 and 1) are
    ''' always the pair that is compared.
    ''' </summary>
    Private Sub btnDiff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDiff.Click
        'Display differences between the first two reports in the grid
        If ReportMinerGrid1.rows.Count() < 2 Then
            MsgBox("The grid must contain either only two reports or have two reports highlighted in order to show differences.  Please use Add Reports to add reports to be compared, or highlight the desired reports.")
            Return

        End If
        Diff.diff(ReportMinerGrid1.rows, 0, 1, 0, False)

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub miHelpShowLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miHelpShowLicense.Click
        RMConfig.ShowLicViewer()

    End Sub

    ''' <summary>
    ''' Downloads a small text file holding the latest version number and compares it with the
    ''' running assembly's version.
    ''' </summary>
    Private Sub miHelpCheckForUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miHelpCheckForUpdates.Click
        'compare to version file on webserver to determine if user has current version

        Dim latestVersion As String = ""
        Dim curVersion As String
        Dim httpDownloadFileSize As Object
        curVersion = String.Format("{0}", My.Application.Info.Version.ToString)
        Dim WC As New System.Net.WebClient
        Dim address As New Uri("http://www.vendor.example/downloads/latestVersion-RM5.txt")
        Dim httpRequest As System.Net.WebRequest
        Dim response As System.Net.WebResponse


        Try
            'Open a request for this file
            httpRequest = System.Net.HttpWebRequest.Create(address)
            'Get the response of the server
            response = httpRequest.GetResponse()
            'Get the length of the httpContent
            httpDownloadFileSize = response.ContentLength
            Dim sr As System.IO.Stream = response.GetResponseStream

            Dim sread As New System.IO.StreamReader(sr, System.Text.Encoding.GetEncoding("utf-8"))
            ' VB array bounds are upper indexes, so a ContentLength of 8 makes a 9-character
            ' buffer while Read is asked for 8 characters at most.
            Dim cBlock(httpDownloadFileSize) As [Char]
            Dim iRead As Integer
            ' A single Read may return fewer characters than requested, and only the iRead
            ' characters actually read are turned into the string.
            iRead = sread.Read(cBlock, 0, httpDownloadFileSize)
            If iRead > 0 Then
                latestVersion = New [String](cBlock, 0, iRead)
            End If
            If log.IsDebugEnabled Then log.Debug("current version is: " & curVersion & " and available version is :" & latestVersion)
            sread.Close()
            sr.Close()
            response.Close()
            If New Version(latestVersion.Trim()) > New Version(curVersion) Then
                ' The overload that takes a help path adds a Help button, which opens the download
                ' page.
                MessageBox.Show("An update is available.  Please download the latest version by clicking the 'Help' button to request the download file.", "Check for Report Miner Update", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), "http://www.vendor.example/Downloads/Downloads.htm", "")
            Else
                MsgBox("No updates are available.  Your product is fully up to date.", 0, "Check For Updates")
            End If
        Catch ex As Exception
            ' ex.ToString appends the full exception text, stack included, to the message.
            MsgBox("Unable to check for update or no internet connection.  Please check for updates again later." + ex.ToString, 0, "Check for Updates")
            latestVersion = ""
        End Try

    End Sub

    Private Sub miFileReportOwners_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFileReportOwners.Click
        'display Report Owners screen 
        RptOwner.ShowDialog()

    End Sub

    Private Sub miFileTemplates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFileTemplates.Click
        MsgBox("The Templates Selection screen is curently unavailable.")

    End Sub
    ''' <summary>
    ''' Returns True once the modal viewer is closed; when an exception occurs, the message is shown
    ''' and, with no Return reached, the function yields the default False. The Finally block
    ''' disposes the viewer and all three report documents whether or not the report was shown.
    ''' </summary>
    Private Function DisplayReport(ByVal sReportName As String, Optional ByVal sSelectionFormula As String = "", Optional ByVal sSeq1 As String = "", _
                                   Optional ByVal sSeq2 As String = "", Optional ByVal sSeq3 As String = "") As Boolean

        'display pre-run report based on report name supplied
        Dim rptViewer As New RMViewer

        Dim rptProcess As New ReportDocument
        Dim rptDocument As New ReportDocument
        Dim rptSelectionProcess As New ReportDocument
        Dim rptLogonInfo As New CrystalDecisions.Shared.TableLogOnInfo
        Dim rptDiscreteValue As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim paramCount As Integer

        Try
            If log.IsDebugEnabled Then log.Debug("step1")
            ' Report files sit in the Reports folder of the program's data folder chosen in New,
            ' %PROGRAMDATA%\ReportMiner\Reports or its fallback.
            rptProcess.Load(strRMPath + "\Reports\" & sReportName)
            If log.IsDebugEnabled Then log.Debug("step2")

            ' A single parameter whose name contains a dot is counted as no parameter at all.
            paramCount = rptProcess.DataDefinition.ParameterFields.Count()
            If paramCount = 1 Then              'there is only one parameter
                If InStr(rptProcess.DataDefinition.ParameterFields(0).ParameterFieldName, ".", CompareMethod.Text) > 0 Then
                    paramCount = 0
                End If
            End If

            Dim Db As CrystalDecisions.CrystalReports.Engine.Database
            Dim table As CrystalDecisions.CrystalReports.Engine.Table

            Db = rptProcess.Database
            ' Each table gets both its location and its connection database name set to
            ' RptMiner5.mdb; each setting has its own empty Catch, so a failure on one property
            ' does not skip the other or stop the loop.
            For Each table In rptProcess.Database.Tables
                Try
                    table.Location = RMConfig.DBPath & "RptMiner5.mdb"
                Catch ex As Exception
                End Try

                Try
                    table.LogOnInfo.ConnectionInfo.DatabaseName = RMConfig.DBPath & "RptMiner5.mdb"
                Catch ex As Exception
                End Try
            Next

            Try
                ' Verification errors are ignored, so the report is still shown even if the
                ' database check fails.
                rptProcess.VerifyDatabase()
            Catch ex As Exception
            End Try

            Dim rptFldDef As CrystalDecisions.CrystalReports.Engine.FieldDefinition

            Dim seqTable As String
            Dim seqColumn As Object

            Try
                ' Each sort key is "Table.Column": "Reports.ReportName" splits into table
                ' "Reports" and column "ReportName", and Mid keeps up to 64 characters of the
                ' column. A key with no dot gives InStr 0, so Mid gets length -1 and throws; the
                ' shared Catch then silently skips that key and any keys after it.
                If sSeq1 <> "" Then
                    seqTable = Mid(sSeq1, 1, InStr(sSeq1, ".", CompareMethod.Text) - 1)
                    seqColumn = Mid(sSeq1, InStr(sSeq1, ".", CompareMethod.Text) + 1, 64)
                    If seqTable <> "" AndAlso seqColumn <> "" Then
                        rptFldDef = rptProcess.Database.Tables.Item(seqTable).Fields.Item(seqColumn)
                        ' Sort keys 1 to 3 replace the report's existing sort fields at indexes 0
                        ' to 2; if the report has fewer sort fields, the Item lookup throws and is
                        ' ignored.
                        rptProcess.DataDefinition.SortFields.Item(0).Field = rptFldDef
                    End If
                End If
                If sSeq2 <> "" Then
                    seqTable = Mid(sSeq2, 1, InStr(sSeq2, ".", CompareMethod.Text) - 1)
                    seqColumn = Mid(sSeq2, InStr(sSeq2, ".", CompareMethod.Text) + 1, 64)
                    If seqTable <> "" AndAlso seqColumn <> "" Then
                        rptFldDef = rptProcess.Database.Tables.Item(seqTable).Fields.Item(seqColumn)
                        rptProcess.DataDefinition.SortFields.Item(1).Field = rptFldDef
                    End If
                End If
                If sSeq3 <> "" Then
                    seqTable = Mid(sSeq3, 1, InStr(sSeq3, ".", CompareMethod.Text) - 1)
                    seqColumn = Mid(sSeq3, InStr(sSeq3, ".", CompareMethod.Text) + 1, 64)
                    If seqTable <> "" AndAlso seqColumn <> "" Then
                        rptFldDef = rptProcess.Database.Tables.Item(seqTable).Fields.Item(seqColumn)
                        rptProcess.DataDefinition.SortFields.Item(2).Field = rptFldDef
                    End If
                End If
            Catch ex As Exception
            End Try

            ' An empty formula leaves the record selection stored in the .rpt file unchanged.
            If sSelectionFormula.Length > 0 Then
                rptProcess.RecordSelectionFormula = sSelectionFormula
            End If

            rptViewer.crViewer.ReportSource = Nothing
            rptViewer.crViewer.ReportSource = rptProcess
            ' ShowDialog blocks until the viewer closes, so the disposal in Finally happens only
            ' after the user is done with the report.
            rptViewer.ShowDialog()
            Return True

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            rptViewer.Dispose()
            rptProcess.Close()
            rptProcess.Dispose()
            rptDocument.Dispose()
            rptSelectionProcess.Dispose()
        End Try

    End Function

    Private Sub ReportListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportListToolStripMenuItem.Click
        'Report List

        Dim sRptName As String

        sRptName = "RMReportList.rpt"
        DisplayReport(sRptName)


    End Sub

    Private Sub ByReportToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ByReportToolStripMenuItem1.Click
        'Report-Table Cross Reference (XRef)
        '   By Report
        Dim sRptName As String
        sRptName = "RMReportRTCR.rpt"

        ' The same .rpt serves both cross-reference views; "By Report" sorts by report name first
        ' and then by table name.
        DisplayReport(sRptName, "", "Reports.ReportName", "Tables.Name")


    End Sub

    Private Sub ByTableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ByTableToolStripMenuItem.Click
        'Report-Table Cross Reference (XRef)
        '   By table
        Dim sRptName As String

        sRptName = "RMReportRTCR.rpt"

        ' The same keys as "By Report" in the opposite order, so the rows group by table first.
        DisplayReport(sRptName, "", "Tables.Name", "Reports.ReportName")
    End Sub

    Private Sub ByReportToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ByReportToolStripMenuItem2.Click
        'Report-Column Cross Reference (XRef)
        '   by Report
        Dim sRptName As String

        sRptName = "RMReportRCCR.rpt"
        ' Three sort keys: report name first, then table alias, then field display name.
        DisplayReport(sRptName, "", "Reports.ReportName", "viewReportColumnCrossRef.TableAliasName", "viewReportColumnCrossRef.DatabaseFieldDisplayName")

    End Sub

    Private Sub ByColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ByColumnToolStripMenuItem.Click
        'Report-Column Cross Reference (XRef)
        '   by column
        Dim sRptName As String

        sRptName = "RMReportRCCR.rpt"
        ' The column view moves report name to the last sort key, so rows group by table alias and
        ' field first.
        DisplayReport(sRptName, "", "viewReportColumnCrossRef.TableAliasName", "viewReportColumnCrossRef.DatabaseFieldDisplayName", "Reports.ReportName")

    End Sub

    Private Sub ReportMetricsSiteSurveyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportMetricsSiteSurveyToolStripMenuItem.Click
        'Report Metrics (Site Survey)
        Dim sRptName As String
        sRptName = "RMReportMetrics.rpt"
        DisplayReport(sRptName)
    End Sub

    Private Sub ByReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ByReportToolStripMenuItem.Click
        'Report by Owner
        '   by Report
        Dim sRptName As String
        sRptName = "RMReportOwner.rpt"
        DisplayReport(sRptName, "", "Reports.ReportName", "ReportOwner.Name")

    End Sub

    Private Sub ByOwnerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ByOwnerToolStripMenuItem.Click
        'Report by Owner
        '   by Owner
        Dim sRptName As String
        sRptName = "RMReportOwner.rpt"
        ' Owner name first, then report name: the reverse of the "by Report" owner view.
        DisplayReport(sRptName, "", "ReportOwner.Name", "Reports.ReportName")

    End Sub
  
    Private Sub miHelpHowToPurchase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miHelpHowToPurchase.Click
        ' The Help button of this overload opens the purchase page; OK just closes the message.
        MessageBox.Show("CLick the 'Help' button to be taken to our purchase page on our website (www.vendor.example), or click 'OK' to return to Report Miner.", "How to purchase Report Miner", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), "http://www.vendor.example/cgi-bin/purchase.php", "")
    End Sub

    Private Sub btnAddFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFolder.Click
        'select multiple .rpt files using FolderBrowserDialog

        Dim startFolder As String
        ' Cancel is turned into an empty folder path so that the single length check below covers
        ' both cases.
        Dim result As DialogResult = FolderBrowserDialog1.ShowDialog()
        Dim rptFileList As List(Of String)

        If result = DialogResult.OK Then
            startFolder = FolderBrowserDialog1.SelectedPath
        Else
            startFolder = ""
        End If
        If Len(startFolder) = 0 Then
            MsgBox("Search folder not selected")
            Return
        End If
        ' The recursive search result is logged by count and then added to the grid in one call.
        rptFileList = RMFileHelper.GetFilesRecursive(startFolder)
        log.Debug(rptFileList.Count & " Reports loaded")
        ReportMinerGrid1.addReports(rptFileList)

    End Sub


    Private Sub ReportByOwnerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportByOwnerToolStripMenuItem.Click

    End Sub

    Private Sub miHelpHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miHelpHelp.Click
        Dim helpURL As String = "http://www.vendor.example/help/rm5"
        Dim none As MsgBoxResult
        ' The result is not used further; the message exists only to offer the Help link to the
        ' online help.
        none = MessageBox.Show("Help files are now available online. Please click link to be connected.", "Report Miner Help", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), helpURL, "")


    End Sub

    Private Sub ReportMinerGrid1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportMinerGrid1.Load

    End Sub

    ''' <summary>
    ''' Puts every repository's threshold and every existing logger at DEBUG, then sets only the
    ''' default repository's root logger to the requested level. Loggers that have no level of their
    ''' own inherit the root level, for example "WARN".
    ''' </summary>
    Private Sub ChangeLogLevel(ByVal newloglevel As String)
        Dim repositories As log4net.Repository.ILoggerRepository()
        Dim hier As log4net.Repository.Hierarchy.Hierarchy
        Dim rootLogger As log4net.Repository.Hierarchy.Logger
        repositories = log4net.LogManager.GetAllRepositories()
        For Each r As log4net.Repository.ILoggerRepository In repositories
            ' LevelMap looks a level up by name, and the threshold is lowered to DEBUG so that the
            ' logger levels, not the repository, decide what is written.
            r.Threshold = r.LevelMap("DEBUG")
            ' The assignment casts each repository to Hierarchy; a repository of any other kind
            ' would throw here.
            hier = r
            Dim loggers As log4net.Core.ILogger() = hier.GetCurrentLoggers()
            For Each logger As log4net.Repository.Hierarchy.Logger In loggers
                logger.Level = hier.LevelMap("DEBUG")
            Next
        Next
        hier = log4net.LogManager.GetRepository()
        rootLogger = hier.Root
        ' newloglevel must be a name known to the level map, such as "INFO", for the root logger
        ' to get a level.
        rootLogger.Level = hier.LevelMap(newloglevel)


    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

    End Sub
End Class
