<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RMSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RMSettings))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.cboReportOwner = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboTemplate = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.chkHiddenSections = New System.Windows.Forms.CheckBox
        Me.chkLayout = New System.Windows.Forms.CheckBox
        Me.chkTOC = New System.Windows.Forms.CheckBox
        Me.txtDBPath = New System.Windows.Forms.TextBox
        Me.txtWordFolder = New System.Windows.Forms.TextBox
        Me.txtRMDFolder = New System.Windows.Forms.TextBox
        Me.chkGenerateDB = New System.Windows.Forms.CheckBox
        Me.chkGenerateWord = New System.Windows.Forms.CheckBox
        Me.chkGenerateRMD = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.chkSQLLogon = New System.Windows.Forms.CheckBox
        Me.chkPromptforParms = New System.Windows.Forms.CheckBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.chkDetails = New System.Windows.Forms.CheckBox
        Me.chkParameters = New System.Windows.Forms.CheckBox
        Me.chkFields = New System.Windows.Forms.CheckBox
        Me.chkFormulas = New System.Windows.Forms.CheckBox
        Me.chkTables = New System.Windows.Forms.CheckBox
        Me.chkExport = New System.Windows.Forms.CheckBox
        Me.chkSort = New System.Windows.Forms.CheckBox
        Me.ChkPrinter = New System.Windows.Forms.CheckBox
        Me.chkGroups = New System.Windows.Forms.CheckBox
        Me.chkRptSummary = New System.Windows.Forms.CheckBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnReset = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.Panel1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.GroupBox4)
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.TextBox1)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(975, 586)
        Me.Panel1.TabIndex = 2
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cboReportOwner)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.cboTemplate)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.chkHiddenSections)
        Me.GroupBox4.Controls.Add(Me.chkLayout)
        Me.GroupBox4.Controls.Add(Me.chkTOC)
        Me.GroupBox4.Controls.Add(Me.txtDBPath)
        Me.GroupBox4.Controls.Add(Me.txtWordFolder)
        Me.GroupBox4.Controls.Add(Me.txtRMDFolder)
        Me.GroupBox4.Controls.Add(Me.chkGenerateDB)
        Me.GroupBox4.Controls.Add(Me.chkGenerateWord)
        Me.GroupBox4.Controls.Add(Me.chkGenerateRMD)
        Me.GroupBox4.Location = New System.Drawing.Point(21, 130)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(917, 256)
        Me.GroupBox4.TabIndex = 7
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Output Settings"
        '
        'cboReportOwner
        '
        Me.cboReportOwner.FormattingEnabled = True
        Me.cboReportOwner.Location = New System.Drawing.Point(461, 213)
        Me.cboReportOwner.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboReportOwner.Name = "cboReportOwner"
        Me.cboReportOwner.Size = New System.Drawing.Size(427, 24)
        Me.cboReportOwner.TabIndex = 16
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(327, 213)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 17)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Report Owner"
        '
        'cboTemplate
        '
        Me.cboTemplate.FormattingEnabled = True
        Me.cboTemplate.Location = New System.Drawing.Point(461, 96)
        Me.cboTemplate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboTemplate.Name = "cboTemplate"
        Me.cboTemplate.Size = New System.Drawing.Size(427, 24)
        Me.cboTemplate.TabIndex = 14
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(327, 100)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 17)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Use Template"
        '
        'chkHiddenSections
        '
        Me.chkHiddenSections.AutoSize = True
        Me.chkHiddenSections.Location = New System.Drawing.Point(109, 143)
        Me.chkHiddenSections.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkHiddenSections.Name = "chkHiddenSections"
        Me.chkHiddenSections.Size = New System.Drawing.Size(171, 21)
        Me.chkHiddenSections.TabIndex = 12
        Me.chkHiddenSections.Text = "Show Hidden Sections"
        Me.chkHiddenSections.UseVisualStyleBackColor = True
        '
        'chkLayout
        '
        Me.chkLayout.AutoSize = True
        Me.chkLayout.Location = New System.Drawing.Point(69, 114)
        Me.chkLayout.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkLayout.Name = "chkLayout"
        Me.chkLayout.Size = New System.Drawing.Size(169, 21)
        Me.chkLayout.TabIndex = 11
        Me.chkLayout.Text = "Include Report Layout"
        Me.chkLayout.UseVisualStyleBackColor = True
        '
        'chkTOC
        '
        Me.chkTOC.AutoSize = True
        Me.chkTOC.Location = New System.Drawing.Point(69, 86)
        Me.chkTOC.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkTOC.Name = "chkTOC"
        Me.chkTOC.Size = New System.Drawing.Size(191, 21)
        Me.chkTOC.TabIndex = 10
        Me.chkTOC.Text = "Include Table of Contents"
        Me.chkTOC.UseVisualStyleBackColor = True
        '
        'txtDBPath
        '
        Me.txtDBPath.Location = New System.Drawing.Point(331, 185)
        Me.txtDBPath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtDBPath.Name = "txtDBPath"
        Me.txtDBPath.Size = New System.Drawing.Size(557, 22)
        Me.txtDBPath.TabIndex = 9
        Me.txtDBPath.Text = "Double-click to add"
        '
        'txtWordFolder
        '
        Me.txtWordFolder.Location = New System.Drawing.Point(331, 64)
        Me.txtWordFolder.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtWordFolder.Name = "txtWordFolder"
        Me.txtWordFolder.Size = New System.Drawing.Size(557, 22)
        Me.txtWordFolder.TabIndex = 7
        Me.txtWordFolder.Text = "Double-click to add"
        '
        'txtRMDFolder
        '
        Me.txtRMDFolder.Location = New System.Drawing.Point(331, 21)
        Me.txtRMDFolder.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtRMDFolder.Name = "txtRMDFolder"
        Me.txtRMDFolder.Size = New System.Drawing.Size(557, 22)
        Me.txtRMDFolder.TabIndex = 5
        Me.txtRMDFolder.Text = "Double-click to add"
        '
        'chkGenerateDB
        '
        Me.chkGenerateDB.AutoSize = True
        Me.chkGenerateDB.Location = New System.Drawing.Point(32, 185)
        Me.chkGenerateDB.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkGenerateDB.Name = "chkGenerateDB"
        Me.chkGenerateDB.Size = New System.Drawing.Size(239, 21)
        Me.chkGenerateDB.TabIndex = 3
        Me.chkGenerateDB.Text = "Generate RM Database in folder:"
        Me.chkGenerateDB.UseVisualStyleBackColor = True
        '
        'chkGenerateWord
        '
        Me.chkGenerateWord.AutoSize = True
        Me.chkGenerateWord.Location = New System.Drawing.Point(32, 64)
        Me.chkGenerateWord.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkGenerateWord.Name = "chkGenerateWord"
        Me.chkGenerateWord.Size = New System.Drawing.Size(251, 21)
        Me.chkGenerateWord.TabIndex = 2
        Me.chkGenerateWord.Text = "Generate Word Document in folder"
        Me.chkGenerateWord.UseVisualStyleBackColor = True
        '
        'chkGenerateRMD
        '
        Me.chkGenerateRMD.AutoSize = True
        Me.chkGenerateRMD.Location = New System.Drawing.Point(32, 23)
        Me.chkGenerateRMD.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkGenerateRMD.Name = "chkGenerateRMD"
        Me.chkGenerateRMD.Size = New System.Drawing.Size(241, 21)
        Me.chkGenerateRMD.TabIndex = 1
        Me.chkGenerateRMD.Text = "Generate RMD Text File in folder:"
        Me.chkGenerateRMD.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkSQLLogon)
        Me.GroupBox3.Controls.Add(Me.chkPromptforParms)
        Me.GroupBox3.Location = New System.Drawing.Point(21, 73)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(917, 50)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Runtime Settings"
        '
        'chkSQLLogon
        '
        Me.chkSQLLogon.AutoSize = True
        Me.chkSQLLogon.Location = New System.Drawing.Point(420, 20)
        Me.chkSQLLogon.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkSQLLogon.Name = "chkSQLLogon"
        Me.chkSQLLogon.Size = New System.Drawing.Size(245, 21)
        Me.chkSQLLogon.TabIndex = 1
        Me.chkSQLLogon.Text = "Log onto database for SQL Query"
        Me.chkSQLLogon.UseVisualStyleBackColor = True
        '
        'chkPromptforParms
        '
        Me.chkPromptforParms.AutoSize = True
        Me.chkPromptforParms.Location = New System.Drawing.Point(32, 20)
        Me.chkPromptforParms.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkPromptforParms.Name = "chkPromptforParms"
        Me.chkPromptforParms.Size = New System.Drawing.Size(173, 21)
        Me.chkPromptforParms.TabIndex = 0
        Me.chkPromptforParms.Text = "Prompt for Parameters"
        Me.chkPromptforParms.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(21, 17)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(917, 48)
        Me.TextBox1.TabIndex = 5
        Me.TextBox1.Text = "The screen allows users to modify the General settings for Report Miner.  To modi" & _
            "fy Report Owners, please use the File menu on the main Report Miner screen."
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AllowDrop = True
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 22)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 17)
        Me.Label1.TabIndex = 4
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox2.Location = New System.Drawing.Point(21, 394)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(917, 170)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Document Settings"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.chkDetails, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.chkParameters, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.chkFields, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.chkFormulas, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.chkTables, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.chkExport, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.chkSort, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ChkPrinter, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.chkGroups, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.chkRptSummary, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(48, 32)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(819, 130)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'chkDetails
        '
        Me.chkDetails.AutoSize = True
        Me.chkDetails.Location = New System.Drawing.Point(413, 108)
        Me.chkDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkDetails.Name = "chkDetails"
        Me.chkDetails.Size = New System.Drawing.Size(174, 18)
        Me.chkDetails.TabIndex = 9
        Me.chkDetails.Text = "Include Objects Details"
        Me.chkDetails.UseVisualStyleBackColor = True
        '
        'chkParameters
        '
        Me.chkParameters.AutoSize = True
        Me.chkParameters.Location = New System.Drawing.Point(4, 108)
        Me.chkParameters.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkParameters.Name = "chkParameters"
        Me.chkParameters.Size = New System.Drawing.Size(215, 18)
        Me.chkParameters.TabIndex = 8
        Me.chkParameters.Text = "Include Parameter Definitions"
        Me.chkParameters.UseVisualStyleBackColor = True
        '
        'chkFields
        '
        Me.chkFields.AutoSize = True
        Me.chkFields.Location = New System.Drawing.Point(449, 82)
        Me.chkFields.Margin = New System.Windows.Forms.Padding(40, 4, 4, 4)
        Me.chkFields.Name = "chkFields"
        Me.chkFields.Size = New System.Drawing.Size(181, 18)
        Me.chkFields.TabIndex = 7
        Me.chkFields.Text = "Include Database Fields"
        Me.chkFields.UseVisualStyleBackColor = True
        '
        'chkFormulas
        '
        Me.chkFormulas.AutoSize = True
        Me.chkFormulas.Location = New System.Drawing.Point(4, 82)
        Me.chkFormulas.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkFormulas.Name = "chkFormulas"
        Me.chkFormulas.Size = New System.Drawing.Size(200, 18)
        Me.chkFormulas.TabIndex = 6
        Me.chkFormulas.Text = "Include Formula Definitions"
        Me.chkFormulas.UseVisualStyleBackColor = True
        '
        'chkTables
        '
        Me.chkTables.AutoSize = True
        Me.chkTables.Location = New System.Drawing.Point(413, 56)
        Me.chkTables.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkTables.Name = "chkTables"
        Me.chkTables.Size = New System.Drawing.Size(185, 18)
        Me.chkTables.TabIndex = 5
        Me.chkTables.Text = "Include Table Definitions"
        Me.chkTables.UseVisualStyleBackColor = True
        '
        'chkExport
        '
        Me.chkExport.AutoSize = True
        Me.chkExport.Location = New System.Drawing.Point(40, 56)
        Me.chkExport.Margin = New System.Windows.Forms.Padding(40, 4, 4, 4)
        Me.chkExport.Name = "chkExport"
        Me.chkExport.Size = New System.Drawing.Size(182, 18)
        Me.chkExport.TabIndex = 4
        Me.chkExport.Text = "Include Export Definition"
        Me.chkExport.UseVisualStyleBackColor = True
        '
        'chkSort
        '
        Me.chkSort.AutoSize = True
        Me.chkSort.Location = New System.Drawing.Point(413, 30)
        Me.chkSort.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkSort.Name = "chkSort"
        Me.chkSort.Size = New System.Drawing.Size(175, 18)
        Me.chkSort.TabIndex = 3
        Me.chkSort.Text = "Include Sort Definitions"
        Me.chkSort.UseVisualStyleBackColor = True
        '
        'ChkPrinter
        '
        Me.ChkPrinter.AutoSize = True
        Me.ChkPrinter.Location = New System.Drawing.Point(40, 30)
        Me.ChkPrinter.Margin = New System.Windows.Forms.Padding(40, 4, 4, 4)
        Me.ChkPrinter.Name = "ChkPrinter"
        Me.ChkPrinter.Size = New System.Drawing.Size(184, 18)
        Me.ChkPrinter.TabIndex = 2
        Me.ChkPrinter.Text = "Include Printer Definition"
        Me.ChkPrinter.UseVisualStyleBackColor = True
        '
        'chkGroups
        '
        Me.chkGroups.AutoSize = True
        Me.chkGroups.Location = New System.Drawing.Point(413, 4)
        Me.chkGroups.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkGroups.Name = "chkGroups"
        Me.chkGroups.Size = New System.Drawing.Size(189, 18)
        Me.chkGroups.TabIndex = 1
        Me.chkGroups.Text = "Include Group Definitions"
        Me.chkGroups.UseVisualStyleBackColor = True
        '
        'chkRptSummary
        '
        Me.chkRptSummary.AutoSize = True
        Me.chkRptSummary.Location = New System.Drawing.Point(4, 4)
        Me.chkRptSummary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkRptSummary.Name = "chkRptSummary"
        Me.chkRptSummary.Size = New System.Drawing.Size(259, 18)
        Me.chkRptSummary.TabIndex = 0
        Me.chkRptSummary.Text = "Include Report Summary Information"
        Me.chkRptSummary.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(297, 593)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(131, 44)
        Me.btnSave.TabIndex = 10
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnReset.Location = New System.Drawing.Point(436, 593)
        Me.btnReset.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(131, 44)
        Me.btnReset.TabIndex = 11
        Me.btnReset.Text = "Reset"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(575, 593)
        Me.btnExit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(131, 44)
        Me.btnExit.TabIndex = 12
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'RMSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(973, 645)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "RMSettings"
        Me.Text = "Report Miner Settings"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chkDetails As System.Windows.Forms.CheckBox
    Friend WithEvents chkParameters As System.Windows.Forms.CheckBox
    Friend WithEvents chkFields As System.Windows.Forms.CheckBox
    Friend WithEvents chkFormulas As System.Windows.Forms.CheckBox
    Friend WithEvents chkTables As System.Windows.Forms.CheckBox
    Friend WithEvents chkExport As System.Windows.Forms.CheckBox
    Friend WithEvents chkSort As System.Windows.Forms.CheckBox
    Friend WithEvents ChkPrinter As System.Windows.Forms.CheckBox
    Friend WithEvents chkGroups As System.Windows.Forms.CheckBox
    Friend WithEvents chkRptSummary As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSQLLogon As System.Windows.Forms.CheckBox
    Friend WithEvents chkPromptforParms As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenerateDB As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenerateWord As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenerateRMD As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtWordFolder As System.Windows.Forms.TextBox
    Friend WithEvents txtRMDFolder As System.Windows.Forms.TextBox
    Friend WithEvents txtDBPath As System.Windows.Forms.TextBox
    Friend WithEvents cboTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkHiddenSections As System.Windows.Forms.CheckBox
    Friend WithEvents chkLayout As System.Windows.Forms.CheckBox
    Friend WithEvents chkTOC As System.Windows.Forms.CheckBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents cboReportOwner As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
