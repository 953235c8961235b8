<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.addRpt = New System.Windows.Forms.Button()
        Me.btnProcess = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnDiff = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFileSettngs = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFileTemplates = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFileReportOwners = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.miFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ByReportToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ByTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReprtColumnCrossReferenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ByReportToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ByColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportMetricsSiteSurveyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportByOwnerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ByReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ByOwnerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.miHelpHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.miHelpHowToPurchase = New System.Windows.Forms.ToolStripMenuItem()
        Me.miHelpCheckForUpdates = New System.Windows.Forms.ToolStripMenuItem()
        Me.miHelpShowLicense = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.miHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyGridToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.miWindowCascade = New System.Windows.Forms.ToolStripMenuItem()
        Me.miWindowTileHorizontally = New System.Windows.Forms.ToolStripMenuItem()
        Me.miWindowTileVetrically = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportMinerGrid1 = New ReportMinerGrid.ExtractGrid()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.btnAddFolder = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnClear = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'addRpt
        '
        Me.addRpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.addRpt.Location = New System.Drawing.Point(11, 348)
        Me.addRpt.Name = "addRpt"
        Me.addRpt.Size = New System.Drawing.Size(98, 36)
        Me.addRpt.TabIndex = 1
        Me.addRpt.Text = "Add Report"
        Me.addRpt.UseVisualStyleBackColor = True
        '
        'btnProcess
        '
        Me.btnProcess.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnProcess.Location = New System.Drawing.Point(220, 348)
        Me.btnProcess.Name = "btnProcess"
        Me.btnProcess.Size = New System.Drawing.Size(98, 36)
        Me.btnProcess.TabIndex = 3
        Me.btnProcess.Text = "Process"
        Me.btnProcess.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.Location = New System.Drawing.Point(427, 348)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(98, 36)
        Me.btnEdit.TabIndex = 5
        Me.btnEdit.Text = "Edit"
        Me.btnEdit.UseVisualStyleBackColor = True
        Me.btnEdit.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 24)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(743, 77)
        Me.PictureBox1.TabIndex = 8
        Me.PictureBox1.TabStop = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Crystal Report FIles|*.rpt"
        Me.OpenFileDialog1.Multiselect = True
        Me.OpenFileDialog1.Title = "Select reports to be Processed"
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(633, 348)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(98, 36)
        Me.btnExit.TabIndex = 7
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnDiff
        '
        Me.btnDiff.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDiff.Location = New System.Drawing.Point(531, 348)
        Me.btnDiff.Name = "btnDiff"
        Me.btnDiff.Size = New System.Drawing.Size(98, 36)
        Me.btnDiff.TabIndex = 6
        Me.btnDiff.Text = "Show Differences"
        Me.btnDiff.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.ReportsToolStripMenuItem, Me.WindowToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(743, 24)
        Me.MenuStrip1.TabIndex = 11
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miFileSettngs, Me.miFileTemplates, Me.miFileReportOwners, Me.ToolStripMenuItem1, Me.miFileExit})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'miFileSettngs
        '
        Me.miFileSettngs.Name = "miFileSettngs"
        Me.miFileSettngs.Size = New System.Drawing.Size(152, 22)
        Me.miFileSettngs.Text = "Settngs"
        '
        'miFileTemplates
        '
        Me.miFileTemplates.Name = "miFileTemplates"
        Me.miFileTemplates.Size = New System.Drawing.Size(152, 22)
        Me.miFileTemplates.Text = "Templates"
        Me.miFileTemplates.Visible = False
        '
        'miFileReportOwners
        '
        Me.miFileReportOwners.Name = "miFileReportOwners"
        Me.miFileReportOwners.Size = New System.Drawing.Size(152, 22)
        Me.miFileReportOwners.Text = "Report Owners"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(149, 6)
        '
        'miFileExit
        '
        Me.miFileExit.Name = "miFileExit"
        Me.miFileExit.Size = New System.Drawing.Size(152, 22)
        Me.miFileExit.Text = "Exit"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(12, 20)
        '
        'ReportsToolStripMenuItem
        '
        Me.ReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReportListToolStripMenuItem, Me.DToolStripMenuItem, Me.ReprtColumnCrossReferenceToolStripMenuItem, Me.ReportMetricsSiteSurveyToolStripMenuItem, Me.ReportByOwnerToolStripMenuItem})
        Me.ReportsToolStripMenuItem.Name = "ReportsToolStripMenuItem"
        Me.ReportsToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.ReportsToolStripMenuItem.Text = "Reports"
        '
        'ReportListToolStripMenuItem
        '
        Me.ReportListToolStripMenuItem.Name = "ReportListToolStripMenuItem"
        Me.ReportListToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.ReportListToolStripMenuItem.Text = "Report List"
        '
        'DToolStripMenuItem
        '
        Me.DToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ByReportToolStripMenuItem1, Me.ByTableToolStripMenuItem})
        Me.DToolStripMenuItem.Name = "DToolStripMenuItem"
        Me.DToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.DToolStripMenuItem.Text = "Report-Table Cross Reference (XRef)"
        '
        'ByReportToolStripMenuItem1
        '
        Me.ByReportToolStripMenuItem1.Name = "ByReportToolStripMenuItem1"
        Me.ByReportToolStripMenuItem1.Size = New System.Drawing.Size(125, 22)
        Me.ByReportToolStripMenuItem1.Text = "By Report"
        '
        'ByTableToolStripMenuItem
        '
        Me.ByTableToolStripMenuItem.Name = "ByTableToolStripMenuItem"
        Me.ByTableToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.ByTableToolStripMenuItem.Text = "By Table"
        '
        'ReprtColumnCrossReferenceToolStripMenuItem
        '
        Me.ReprtColumnCrossReferenceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ByReportToolStripMenuItem2, Me.ByColumnToolStripMenuItem})
        Me.ReprtColumnCrossReferenceToolStripMenuItem.Name = "ReprtColumnCrossReferenceToolStripMenuItem"
        Me.ReprtColumnCrossReferenceToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.ReprtColumnCrossReferenceToolStripMenuItem.Text = "Reprt-Column Cross Reference"
        '
        'ByReportToolStripMenuItem2
        '
        Me.ByReportToolStripMenuItem2.Name = "ByReportToolStripMenuItem2"
        Me.ByReportToolStripMenuItem2.Size = New System.Drawing.Size(133, 22)
        Me.ByReportToolStripMenuItem2.Text = "By Report"
        '
        'ByColumnToolStripMenuItem
        '
        Me.ByColumnToolStripMenuItem.Name = "ByColumnToolStripMenuItem"
        Me.ByColumnToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.ByColumnToolStripMenuItem.Text = "By Column"
        '
        'ReportMetricsSiteSurveyToolStripMenuItem
        '
        Me.ReportMetricsSiteSurveyToolStripMenuItem.Name = "ReportMetricsSiteSurveyToolStripMenuItem"
        Me.ReportMetricsSiteSurveyToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.ReportMetricsSiteSurveyToolStripMenuItem.Text = "Report Metrics (Site Survey)"
        '
        'ReportByOwnerToolStripMenuItem
        '
        Me.ReportByOwnerToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ByReportToolStripMenuItem, Me.ByOwnerToolStripMenuItem})
        Me.ReportByOwnerToolStripMenuItem.Name = "ReportByOwnerToolStripMenuItem"
        Me.ReportByOwnerToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.ReportByOwnerToolStripMenuItem.Text = "Report by Owner"
        '
        'ByReportToolStripMenuItem
        '
        Me.ByReportToolStripMenuItem.Name = "ByReportToolStripMenuItem"
        Me.ByReportToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.ByReportToolStripMenuItem.Text = "By Report"
        '
        'ByOwnerToolStripMenuItem
        '
        Me.ByOwnerToolStripMenuItem.Name = "ByOwnerToolStripMenuItem"
        Me.ByOwnerToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.ByOwnerToolStripMenuItem.Text = "By Owner"
        '
        'WindowToolStripMenuItem
        '
        Me.WindowToolStripMenuItem.Name = "WindowToolStripMenuItem"
        Me.WindowToolStripMenuItem.Size = New System.Drawing.Size(12, 20)
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miHelpHelp, Me.ToolStripMenuItem2, Me.miHelpHowToPurchase, Me.miHelpCheckForUpdates, Me.miHelpShowLicense, Me.ToolStripMenuItem3, Me.miHelpAbout})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'miHelpHelp
        '
        Me.miHelpHelp.Name = "miHelpHelp"
        Me.miHelpHelp.Size = New System.Drawing.Size(211, 22)
        Me.miHelpHelp.Text = "Help"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(208, 6)
        '
        'miHelpHowToPurchase
        '
        Me.miHelpHowToPurchase.Name = "miHelpHowToPurchase"
        Me.miHelpHowToPurchase.Size = New System.Drawing.Size(211, 22)
        Me.miHelpHowToPurchase.Text = "How to Purchase"
        '
        'miHelpCheckForUpdates
        '
        Me.miHelpCheckForUpdates.Name = "miHelpCheckForUpdates"
        Me.miHelpCheckForUpdates.Size = New System.Drawing.Size(211, 22)
        Me.miHelpCheckForUpdates.Text = "Check for Updates"
        '
        'miHelpShowLicense
        '
        Me.miHelpShowLicense.Name = "miHelpShowLicense"
        Me.miHelpShowLicense.Size = New System.Drawing.Size(211, 22)
        Me.miHelpShowLicense.Text = "Show License Information"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(208, 6)
        '
        'miHelpAbout
        '
        Me.miHelpAbout.Name = "miHelpAbout"
        Me.miHelpAbout.Size = New System.Drawing.Size(211, 22)
        Me.miHelpAbout.Text = "About"
        '
        'CopyGridToClipboardToolStripMenuItem
        '
        Me.CopyGridToClipboardToolStripMenuItem.Name = "CopyGridToClipboardToolStripMenuItem"
        Me.CopyGridToClipboardToolStripMenuItem.Size = New System.Drawing.Size(32, 19)
        '
        'miWindowCascade
        '
        Me.miWindowCascade.Name = "miWindowCascade"
        Me.miWindowCascade.Size = New System.Drawing.Size(32, 19)
        '
        'miWindowTileHorizontally
        '
        Me.miWindowTileHorizontally.Name = "miWindowTileHorizontally"
        Me.miWindowTileHorizontally.Size = New System.Drawing.Size(32, 19)
        '
        'miWindowTileVetrically
        '
        Me.miWindowTileVetrically.Name = "miWindowTileVetrically"
        Me.miWindowTileVetrically.Size = New System.Drawing.Size(32, 19)
        '
        'ReportMinerGrid1
        '
        Me.ReportMinerGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReportMinerGrid1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ReportMinerGrid1.Location = New System.Drawing.Point(2, 101)
        Me.ReportMinerGrid1.Name = "ReportMinerGrid1"
        Me.ReportMinerGrid1.Size = New System.Drawing.Size(738, 241)
        Me.ReportMinerGrid1.TabIndex = 4
        '
        'lblMode
        '
        Me.lblMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMode.AutoSize = True
        Me.lblMode.BackColor = System.Drawing.Color.Transparent
        Me.lblMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMode.ForeColor = System.Drawing.Color.Red
        Me.lblMode.Location = New System.Drawing.Point(599, 52)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(0, 20)
        Me.lblMode.TabIndex = 12
        Me.lblMode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnAddFolder
        '
        Me.btnAddFolder.AccessibleRole = System.Windows.Forms.AccessibleRole.TitleBar
        Me.btnAddFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddFolder.Location = New System.Drawing.Point(115, 348)
        Me.btnAddFolder.Name = "btnAddFolder"
        Me.btnAddFolder.Size = New System.Drawing.Size(98, 36)
        Me.btnAddFolder.TabIndex = 2
        Me.btnAddFolder.Text = "Add Folder"
        Me.btnAddFolder.UseVisualStyleBackColor = True
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.Description = "Enter top level folder to search. All reports within this folder (and all subfold" & _
            "ers) will be selected"
        Me.FolderBrowserDialog1.ShowNewFolderButton = False
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(323, 348)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(98, 36)
        Me.btnClear.TabIndex = 4
        Me.btnClear.Text = "Clear Reports"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(743, 396)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnAddFolder)
        Me.Controls.Add(Me.lblMode)
        Me.Controls.Add(Me.btnDiff)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.ReportMinerGrid1)
        Me.Controls.Add(Me.btnProcess)
        Me.Controls.Add(Me.addRpt)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "MainForm"
        Me.Text = "Report Miner Utilities"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents addRpt As System.Windows.Forms.Button
    Friend WithEvents btnProcess As System.Windows.Forms.Button
    Friend WithEvents ReportMinerGrid1 As ReportMinerGrid.ExtractGrid
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnDiff As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miFileSettngs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miFileTemplates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miFileReportOwners As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyGridToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miWindowCascade As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miWindowTileHorizontally As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miWindowTileVetrically As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miHelpHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miHelpHowToPurchase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miHelpCheckForUpdates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miHelpShowLicense As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ByReportToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ByTableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReprtColumnCrossReferenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ByReportToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ByColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportMetricsSiteSurveyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportByOwnerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ByReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ByOwnerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents btnAddFolder As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnClear As System.Windows.Forms.Button

End Class
