' Shows the shared RMConfig settings on a form and writes each edit straight back to RMConfig, so
' the form holds no settings of its own. On load every control is set from a nonzero-means-on
' flag, and each CheckedChanged, LostFocus or SelectedIndexChanged handler then copies its
' control's value back as soon as it changes. Some checkboxes govern others: Word output enables
' layout, hidden sections, the Word folder, TOC and template; layout enables hidden sections;
' tables enables fields; report summary enables printer and export. Only Save writes RMConfig to
' RMConfig.XML. Option Compare Text makes this file's VB string operators, such as <> on text,
' case-insensitive.
Option Compare Text
Imports ADODB.Recordset
Imports System.Data.OleDb
Imports System.IO

Public Class RMSettings

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Closing here does not call SaveXMLSettings, but edits already copied into RMConfig by
        ' the handlers stay in memory for the rest of the run.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Setting Checked fires the matching CheckedChanged handler only when the value actually
    ''' changes, so loading can also write the same values back into RMConfig and reapply the
    ''' enabling rules between checkboxes.
    ''' </summary>
    Private Sub RMSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'set Output Section of form
        If RMConfig.CreateWordDoc <> 0 Then
            chkGenerateWord.Checked = True
            chkLayout.Enabled = True
            chkHiddenSections.Enabled = True
            txtWordFolder.Enabled = True
            txtWordFolder.Text = RMConfig.DocPath
        Else
            chkGenerateWord.Checked = False
            chkLayout.Enabled = False
            chkHiddenSections.Enabled = False
            txtWordFolder.Enabled = False
        End If

        If RMConfig.CreateRMDFile <> 0 Then
            chkGenerateRMD.Checked = True
            txtRMDFolder.Enabled = True
            txtRMDFolder.Text = RMConfig.RmdPath
        Else
            chkGenerateRMD.Checked = False
            txtRMDFolder.Enabled = False
        End If

        If RMConfig.UpdateDB <> 0 Then
            chkGenerateDB.Checked = True
            txtDBPath.Enabled = True
            txtDBPath.Text = RMConfig.DBPath
        Else
            chkGenerateDB.Checked = False
            txtDBPath.Enabled = False
            ' Unlike the Word and RMD folders, the database path is shown even when database
            ' output is off; the owner list below reads its file from this same path either way.
            txtDBPath.Text = RMConfig.DBPath

        End If

        'set Document Settings Section of screen
        If RMConfig.SummaryOnly = 0 Then
            chkDetails.Checked = True
        Else
            chkDetails.Checked = False
        End If
        If RMConfig.ShowFormulas <> 0 Then
            chkFormulas.Checked = True
        Else
            chkFormulas.Checked = False
        End If
        If RMConfig.ShowTables <> 0 Then
            chkTables.Checked = True
            chkFields.Enabled = True
        Else
            chkTables.Checked = False
            chkFields.Enabled = False
            chkHiddenSections.Checked = False
        End If
        If RMConfig.ShowDBCols = 0 Then
            chkFields.Checked = False
        Else
            chkFields.Checked = True
        End If

        If RMConfig.ShowLayout = 0 Then
            chkLayout.Checked = False
            chkHiddenSections.Enabled = False
        Else
            chkLayout.Checked = True
            chkHiddenSections.Enabled = True
            If RMConfig.ShowHiddenSections = 0 Then
                chkHiddenSections.Checked = False
            Else
                chkHiddenSections.Checked = True
            End If
        End If

        If RMConfig.ShowParameters = 0 Then
            chkParameters.Checked = False
        Else
            chkParameters.Checked = True
        End If
        If RMConfig.ShowGroups = 0 Then
            chkGroups.Checked = False
        Else
            chkGroups.Checked = True
        End If

        If RMConfig.ShowTOC = 0 Then
            chkTOC.Checked = False
        Else
            chkTOC.Checked = True
        End If

        ' Printer and export are only enabled when the report summary is on; their checked state
        ' is still loaded further down from ShowPrinter and ShowExport.
        If RMConfig.ShowRptSummary = 0 Then
            chkRptSummary.Checked = False
            ChkPrinter.Enabled = False
            chkExport.Enabled = False
        Else
            chkRptSummary.Checked = True
            ChkPrinter.Enabled = True
            chkExport.Enabled = True
        End If

        'Set Runtime options
        If RMConfig.ShowSQL = 0 Then
            chkSQLLogon.Checked = False
        Else
            chkSQLLogon.Checked = True
        End If
        If RMConfig.ShowSort = 0 Then
            chkSort.Checked = False
        Else
            chkSort.Checked = True
        End If
        If RMConfig.ShowPrinter = 0 Then
            ChkPrinter.Checked = False
        Else
            ChkPrinter.Checked = True
        End If
        If RMConfig.ShowExport = 0 Then
            chkExport.Checked = False
        Else
            chkExport.Checked = True
        End If

        ' The stored value is converted straight to Boolean, so any nonzero value checks the box.
        chkPromptforParms.Checked = RMConfig.PromptForParameters

        'Fill Report Owners to combo from the database, once it has been made (Nothing if unreadable)
        If Dir(RMConfig.DBPath & "RptMiner5.mdb") <> "" Then
            ' If() swaps a Nothing result for an empty list, so an unreadable database simply adds
            ' no owners instead of failing the loop.
            For Each owner As ObjectModel.RMReportOwner In If(RMdbHelper.getReportOwners(RMConfig.DBPath & "RptMiner5.mdb"), New List(Of ObjectModel.RMReportOwner))
                cboReportOwner.Items.Add(owner.ownerName)
            Next
        End If
        ' The saved owner is shown as text whether or not it appears among the loaded items.
        cboReportOwner.Text = RMConfig.ReportOwner

        'Fill Available Templates to combo
        fillTemplateCombo()
        cboTemplate.Text = RMConfig.OutputTemplate

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' Writes the in-memory RMConfig to RMConfig.XML in the program folder; on failure the
            ' form stays open, so the user can try again.
            Main.SaveXMLSettings(MainForm.strRMPath & "\RMConfig.XML")
            MsgBox("Settings have been saved")
            Me.Close()

        Catch
            ' Inside Catch, VB fills the Err object, so Err.Description holds the message of the
            ' exception just caught.
            MsgBox("Error saving Settings " & Err.Description)
        End Try
    End Sub
    Private Sub chkRptSummary_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRptSummary.CheckedChanged
        RMConfig.ShowRptSummary = chkRptSummary.Checked
        ' Clearing ChkPrinter and chkExport fires their handlers, so ShowPrinter and ShowExport
        ' become False as well; checking the summary again re-enables them but leaves them
        ' unchecked.
        If chkRptSummary.Checked = False Then
            ChkPrinter.Checked = False
            ChkPrinter.Enabled = False
            chkExport.Checked = False
            chkExport.Enabled = False
        Else
            ChkPrinter.Enabled = True
            chkExport.Enabled = True
        End If
    End Sub

    Private Sub chkGenerateDB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGenerateDB.CheckedChanged
        ' Only the box is enabled or disabled here; DBPath and the connection string are left as
        ' they are.
        RMConfig.UpdateDB = chkGenerateDB.Checked
        If chkGenerateDB.Checked = True Then
            txtDBPath.Enabled = True
        Else
            txtDBPath.Enabled = False
        End If
    End Sub

    Private Sub chkGenerateRMD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGenerateRMD.CheckedChanged
        RMConfig.CreateRMDFile = chkGenerateRMD.Checked
        If chkGenerateRMD.Checked = True Then
            txtRMDFolder.Enabled = True
        Else
            txtRMDFolder.Enabled = False
        End If
    End Sub

    Private Sub txtRMDFolder_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRMDFolder.DoubleClick
        Dim strPath As String
        Dim dr As String

        If txtRMDFolder.Text <> "" Then
            strPath = txtRMDFolder.Text
        End If
        FolderBrowserDialog1.Description = "Enter the output path for the generated text(.rmd) files"
        FolderBrowserDialog1.SelectedPath = txtRMDFolder.Text
        ' The dialog result is not examined; whatever SelectedPath holds afterwards is used.
        dr = FolderBrowserDialog1.ShowDialog
        strPath = FolderBrowserDialog1.SelectedPath
        ' Len of a non-empty path converts to True, so an empty selection leaves the folder
        ' unchanged; a pick of C:\Out is stored as C:\Out\.
        If Len(strPath) Then
            If strPath.EndsWith("\") = False Then
                strPath = strPath & "\"
            End If
            txtRMDFolder.Text = strPath
            RMConfig.RmdPath = strPath
        End If
    End Sub

    ''' <summary>
    ''' Typed folders get the same trailing backslash as dialog picks, so an empty box gives a path
    ''' of a single backslash.
    ''' </summary>
    Private Sub txtRMDFolder_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRMDFolder.LostFocus
        RMConfig.RmdPath = txtRMDFolder.Text
        If Not RMConfig.RmdPath.EndsWith("\") Then RMConfig.RmdPath = RMConfig.RmdPath & "\"
    End Sub

    ''' <summary>
    ''' Rebuilds the template list on every call, so repeated loads do not add duplicate names.
    ''' </summary>
    Private Sub fillTemplateCombo()

        Dim myHelper As New TemplateHelper()

        Dim tmpTemplateList As Collection

        Dim l As Long

        Dim tmpTemplate As DocumentTemplate

        cboTemplate.Items.Clear()

        tmpTemplateList = myHelper.getAvailableTemplates

        ' VB Collection items are numbered from 1, so the loop runs from 1 to Count and does
        ' nothing for an empty collection.
        For l = 1 To tmpTemplateList.Count

            tmpTemplate = tmpTemplateList(l)

            ' Appending "" turns a Nothing template name into an empty string before it is added.
            cboTemplate.Items.Add(tmpTemplate.templateName & "")

        Next

    End Sub

    Private Sub chkPromptforParms_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPromptforParms.CheckedChanged
        RMConfig.PromptForParameters = chkPromptforParms.Checked
    End Sub

    Private Sub chkSQLLogon_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSQLLogon.CheckedChanged
        RMConfig.ShowSQL = chkSQLLogon.Checked
    End Sub

    ''' <summary>
    ''' These controls only matter for Word output, so they are disabled together with it; TOC and
    ''' template are enabled or disabled only here, not on load.
    ''' </summary>
    Private Sub chkGenerateWord_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGenerateWord.CheckedChanged
        RMConfig.CreateWordDoc = chkGenerateWord.Checked
        If chkGenerateWord.Checked = True Then
            txtWordFolder.Enabled = True
            chkLayout.Enabled = True
            ' Hidden sections comes back only when layout is still checked, which keeps the rule
            ' that hidden sections depends on layout.
            If chkLayout.Checked Then chkHiddenSections.Enabled = True
            chkTOC.Enabled = True
            cboTemplate.Enabled = True
        Else
            txtWordFolder.Enabled = False
            chkLayout.Enabled = False
            chkHiddenSections.Enabled = False
            chkTOC.Enabled = False
            cboTemplate.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Works like the RMD folder picker, but stores the result in DocPath.
    ''' </summary>
    Private Sub txtWordFolder_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWordFolder.DoubleClick
        Dim strPath As String
        Dim dr As String

        If txtWordFolder.Text <> "" Then
            strPath = txtWordFolder.Text
        End If
        FolderBrowserDialog1.Description = "Enter the output path for the generated Word files"

        FolderBrowserDialog1.SelectedPath = txtWordFolder.Text

        dr = FolderBrowserDialog1.ShowDialog

        strPath = FolderBrowserDialog1.SelectedPath

        If Len(strPath) Then
            If strPath.EndsWith("\") = False Then
                strPath = strPath & "\"
            End If
            txtWordFolder.Text = strPath
            RMConfig.DocPath = strPath
        End If

    End Sub

    Private Sub txtWordFolder_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWordFolder.LostFocus
        RMConfig.DocPath = txtWordFolder.Text
        If Not RMConfig.DocPath.EndsWith("\") Then RMConfig.DocPath = RMConfig.DocPath & "\"
    End Sub

    Private Sub txtWordFolder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWordFolder.TextChanged

    End Sub

    Private Sub chkTOC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTOC.CheckedChanged
        RMConfig.ShowTOC = chkTOC.Checked
    End Sub

    ''' <summary>
    ''' Clearing hidden sections fires its handler, so ShowHiddenSections is set to False too.
    ''' </summary>
    Private Sub chkLayout_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLayout.CheckedChanged

        RMConfig.ShowLayout = chkLayout.Checked
        If chkLayout.Checked = False Then
            chkHiddenSections.Enabled = False
            chkHiddenSections.Checked = False
        Else
            chkHiddenSections.Enabled = True
        End If
    End Sub

    Private Sub chkHiddenSections_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHiddenSections.CheckedChanged
        RMConfig.ShowHiddenSections = chkHiddenSections.Checked
    End Sub

    ''' <summary>
    ''' Unlike txtDBPath_LostFocus, this picker does not rebuild RMConfig.ConnectionString; it only
    ''' sets DBPath.
    ''' </summary>
    Private Sub txtDBPath_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDBPath.DoubleClick

        Dim strPath As String
        Dim dr As String

        If txtDBPath.Text <> "" Then
            strPath = txtDBPath.Text
        End If
        FolderBrowserDialog1.Description = "Enter the output path for the generated database (.mdb) files"

        FolderBrowserDialog1.SelectedPath = txtDBPath.Text

        dr = FolderBrowserDialog1.ShowDialog

        strPath = FolderBrowserDialog1.SelectedPath

        If Len(strPath) Then
            If strPath.EndsWith("\") = False Then
                strPath = strPath & "\"
            End If
            txtDBPath.Text = strPath
            RMConfig.DBPath = strPath
        End If
    End Sub

    ''' <summary>
    ''' Fires only when a list item is picked, so text typed into the box is not copied to
    ''' ReportOwner.
    ''' </summary>
    Private Sub cboReportOwner_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboReportOwner.SelectedIndexChanged
        RMConfig.ReportOwner = cboReportOwner.Text
    End Sub
    Private Sub ChkPrinter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkPrinter.CheckedChanged

        RMConfig.ShowPrinter = ChkPrinter.Checked
    End Sub

    Private Sub chkExport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExport.CheckedChanged
        RMConfig.ShowExport = chkExport.Checked
    End Sub

    Private Sub chkFormulas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFormulas.CheckedChanged
        RMConfig.ShowFormulas = chkFormulas.Checked
    End Sub

    Private Sub chkParameters_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkParameters.CheckedChanged
        RMConfig.ShowParameters = chkParameters.Checked
    End Sub

    Private Sub chkGroups_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGroups.CheckedChanged
        RMConfig.ShowGroups = chkGroups.Checked
    End Sub

    Private Sub chkSort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSort.CheckedChanged
        RMConfig.ShowSort = chkSort.Checked
    End Sub

    Private Sub chkTables_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTables.CheckedChanged
        ' Clearing chkFields fires its handler, so ShowDBCols is set to False along with the
        ' tables option.
        RMConfig.ShowTables = chkTables.Checked
        If chkTables.Checked = False Then
            chkFields.Checked = False
            chkFields.Enabled = False


        Else
            chkFields.Enabled = True
        End If
    End Sub

    Private Sub chkFields_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFields.CheckedChanged
        RMConfig.ShowDBCols = chkFields.Checked
    End Sub

    ''' <summary>
    ''' SummaryOnly is the inverse of the Details box: checked means full details, so SummaryOnly is
    ''' False.
    ''' </summary>
    Private Sub chkDetails_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDetails.CheckedChanged
        If chkDetails.Checked = True Then
            RMConfig.SummaryOnly = False
        Else
            RMConfig.SummaryOnly = True
        End If

    End Sub

    Private Sub GroupBox3_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox3.Enter

    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub

    ''' <summary>
    ''' Like the owner combo, only a picked item reaches OutputTemplate, not typed text.
    ''' </summary>
    Private Sub cboTemplate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTemplate.SelectedIndexChanged

        RMConfig.OutputTemplate = cboTemplate.Text

    End Sub

    Private Sub txtDBPath_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDBPath.LostFocus
        RMConfig.DBPath = txtDBPath.Text

        ' The first 45 characters are exactly the length of the JET provider prefix, so text that
        ' already starts with a full connection string is kept as DBPath and not wrapped again.
        ' String.Compare is case-sensitive here, so a prefix typed in other casing is treated as a
        ' folder.
        If String.Compare(Strings.Left(RMConfig.DBPath, 45), "Provider=Microsoft.JET.OLEDB.4.0;Data Source=") <> 0 Then
            ' The path is joined directly to the file name, so a typed folder gets the trailing
            ' backslash of dialog picks: "C:\Data" gives "...Data Source=C:\Data\RptMiner5.mdb;".
            If Not RMConfig.DBPath.EndsWith("\") Then RMConfig.DBPath = RMConfig.DBPath & "\"
            RMConfig.ConnectionString = "Provider=Microsoft.JET.OLEDB.4.0;Data Source=" & RMConfig.DBPath & "RptMiner5.mdb;"
        End If
    End Sub
End Class
