' A form for keeping the list of report owners in the report database, and for picking which one
' the configuration uses. On load it upgrades the database schema and fills the combo from the
' stored owners. Add and Modify share one edit panel, and Save tells them apart by the instruction
' label's text. Each completed save or delete reloads the list. Option Compare Text makes every
' string comparison here case-insensitive, including the placeholder and label checks.
Option Compare Text

Imports ObjectModel

Public Class RptOwner


    ''' <summary>
    ''' Holds the owners in the same order as the combo items, so cboRptOwners.SelectedIndex picks
    ''' the matching ownerId. It is replaced on each successful refresh.
    ''' </summary>
    Dim ReportOwners As List(Of RMReportOwner)
    Dim dbPath As String

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub RptOwner_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim dbcreate As New dbCreator

        setRptOwnerModifyControlsVisibility(False)

        dbPath = RMConfig.DBPath & "RptMiner5.mdb"

        ' The schema upgrade runs on every load, so owners are read from an up-to-date schema. On
        ' first use, when the file is missing, it creates the database from the shell file.
        dbcreate.UpdateRptDatabaseSchema(dbPath)
        refreshReportOwners()

    End Sub

    ''' <summary>
    ''' Shows or hides the edit panel. While it is shown, the select controls are disabled, so only
    ''' Save or Cancel can leave edit mode.
    ''' </summary>
    Private Sub setRptOwnerModifyControlsVisibility(ByVal visible As Boolean)
        lblRptOwnerInstructions.Visible = visible
        txtRptOwnerText.Visible = visible
        btnSave.Visible = visible
        btnCancel.Visible = visible
    End Sub

    Private Sub setRptOwnerSelectControlsEnabled(ByVal enabled As Boolean)
        lblRptOwners.Enabled = enabled
        cboRptOwners.Enabled = enabled
        btnModify.Enabled = enabled
        btnAddNew.Enabled = enabled
        btnDelete.Enabled = enabled
    End Sub

    ''' <summary>
    ''' Reads the owners, rebuilds the combo and returns the form to select mode. If getReportOwners
    ''' throws, the exception is caught, and the field and controls keep what they held before.
    ''' </summary>
    Private Sub refreshReportOwners()
        Dim intCount As Integer
        Dim ownerList As New List(Of RMReportOwner)
        Try
            ownerList = RMdbHelper.getReportOwners(dbPath)
            ReportOwners = ownerList

            Me.cboRptOwners.Items.Clear()
            Me.txtInfo.Visible = False
            Me.gbReportOwner.Enabled = True

            setRptOwnerSelectControlsEnabled(True)
            setRptOwnerModifyControlsVisibility(False)

            ' With no owners, the combo gets placeholder text and no items. Modify and Delete
            ' reject this through both the SelectedIndex of -1 and the placeholder text.
            If ownerList.Count = 0 Then
                cboRptOwners.Text = "(None Defined)"
            Else
                For intCount = 0 To ownerList.Count - 1
                    cboRptOwners.Items.Add(ownerList(intCount).ownerName)
                Next
            End If
        Catch mExcept As Exception
            ownerList = New List(Of RMReportOwner)
        End Try

    End Sub

    Private Sub gbReportOwner_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbReportOwner.Enter

    End Sub

    Private Sub btnAddNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNew.Click
        txtRptOwnerText.Text = ""

        setRptOwnerSelectControlsEnabled(False)
        setRptOwnerModifyControlsVisibility(True)

        lblRptOwnerInstructions.Text = "Please enter the new Report Owner, and click the 'Save' button to save your changes."
    End Sub

    Private Sub btnModify_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnModify.Click
        If cboRptOwners.SelectedIndex = -1 Or cboRptOwners.Text = "(None Defined)" Then
            MsgBox("Please select a valid Report Owner to modify", , "Report Miner")
        Else
            txtRptOwnerText.Text = cboRptOwners.Text

            setRptOwnerSelectControlsEnabled(False)

            lblRptOwnerInstructions.Text = "Please enter the new value for the Report Owner, and click the 'Save' button to save your changes."
            setRptOwnerModifyControlsVisibility(True)
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If cboRptOwners.SelectedIndex = -1 Or cboRptOwners.Text = "(None Defined)" Then
            MsgBox("Please select a valid Report Owner to Delete", , "Report Miner")
        ElseIf cboRptOwners.Text = RMConfig.ReportOwner Then
            MsgBox("The Report Owner currently selected as the Report Owner on the 'General' tab cannot be deleted.  " & _
                   "Please deselect the Report Owner on the 'General' tab, click 'Save', then return to this screen if you " & _
                   "wish to delete this Report Owner.", MsgBoxStyle.Exclamation, "Report Miner")
        Else

            setRptOwnerSelectControlsEnabled(False)

            ' Whether the answer is Yes or No, the controls are re-enabled and the list is
            ' reloaded afterwards.
            If MsgBox("Are you sure you would like to delete the selected Report Owner?", _
                      MsgBoxStyle.YesNo, "Report Miner") = MsgBoxResult.Yes Then
                ' The combo index maps straight into ReportOwners because refreshReportOwners
                ' added the items in list order.
                RMdbHelper.deleteReportOwner(dbPath, ReportOwners(cboRptOwners.SelectedIndex).ownerId)
            End If

            setRptOwnerSelectControlsEnabled(True)
            setRptOwnerModifyControlsVisibility(False)

            refreshReportOwners()
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim addResult As Integer
        Dim aOwner As RMReportOwner

        If txtRptOwnerText.Text = "" Then
            MsgBox("Please enter a new valid Report Owner", , "Report Miner")
        Else
            ' Add mode is recognised only by this label text, which must match the text set in
            ' btnAddNew_Click. If the two differ, an add goes down the update path instead.
            If lblRptOwnerInstructions.Text = "Please enter the new Report Owner, and click the 'Save' button to save your changes." Then

                ' add new report owner
                addResult = CInt(RMdbHelper.addReportOwner(dbPath, txtRptOwnerText.Text))

                ' Only a result of 0 shows the confirmation. Any other result gives no message,
                ' and the panel still closes and the list reloads below.
                If addResult = 0 Then

                    MsgBox("Report Owner " & txtRptOwnerText.Text & " has been added to the database")

                    ' set object to inserted value
                    aOwner = New RMReportOwner(txtRptOwnerText.Text)

                End If

            Else

                ' set object to modified value
                aOwner = New RMReportOwner(txtRptOwnerText.Text, ReportOwners(cboRptOwners.SelectedIndex).ownerId)

                ' set config to modified value
                RMConfig.ReportOwner = aOwner.ownerName

                'update database
                RMdbHelper.updateReportOwner(dbPath, aOwner)

            End If

            setRptOwnerSelectControlsEnabled(True)
            setRptOwnerModifyControlsVisibility(False)

            refreshReportOwners()
        End If
    End Sub

    ''' <summary>
    ''' Leaves the typed text in place and does not reload. The next Add clears the text, and the
    ''' next Modify overwrites it.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        setRptOwnerSelectControlsEnabled(True)
        setRptOwnerModifyControlsVisibility(False)
    End Sub

    Private Sub cboRptOwners_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboRptOwners.LostFocus
        ' Any text in the combo, picked or typed, becomes the configured owner as soon as focus
        ' leaves it, except the placeholder shown when no owners are defined.
        If cboRptOwners.Text <> "(None Defined)" Then RMConfig.ReportOwner = cboRptOwners.Text
    End Sub
End Class
