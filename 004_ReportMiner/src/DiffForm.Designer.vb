<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DiffForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DiffForm))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ShowDiffs = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SplitScreen = New System.Windows.Forms.ToolStripButton()
        Me.FullScreen = New System.Windows.Forms.ToolStripButton()
        Me.btnPrev = New System.Windows.Forms.ToolStripButton()
        Me.btnNext = New System.Windows.Forms.ToolStripButton()
        Me.btnPrint = New System.Windows.Forms.ToolStripButton()
        Me.btnPrintPreview = New System.Windows.Forms.ToolStripButton()
        Me.btnPageSetup = New System.Windows.Forms.ToolStripButton()
        Me.pnlCombined = New System.Windows.Forms.Panel()
        Me.grdDiff = New System.Windows.Forms.DataGridView()
        Me.grdCombinedDiff = New System.Windows.Forms.DataGridView()
        Me.rtbRptDiff = New RichTextBoxPrintCtrl.RichTextBoxPrintCtrl.RichTextBoxPrintCtrl()
        Me.splDiff = New System.Windows.Forms.SplitContainer()
        Me.lblReport1Name = New System.Windows.Forms.Label()
        Me.grd1Diff = New System.Windows.Forms.DataGridView()
        Me.grd1 = New System.Windows.Forms.DataGridView()
        Me.lblReport2Name = New System.Windows.Forms.Label()
        Me.grd2diff = New System.Windows.Forms.DataGridView()
        Me.grd2 = New System.Windows.Forms.DataGridView()
        Me.sbStatus = New System.Windows.Forms.StatusStrip()
        Me.rtbRptDiffOrig = New System.Windows.Forms.RichTextBox()
        Me.dlgPrintPreview = New System.Windows.Forms.PrintPreviewDialog()
        Me.docRptDiff = New System.Drawing.Printing.PrintDocument()
        Me.dlgPrint = New System.Windows.Forms.PrintDialog()
        Me.dlgPageSetup = New System.Windows.Forms.PageSetupDialog()
        Me.ToolStrip1.SuspendLayout()
        Me.pnlCombined.SuspendLayout()
        CType(Me.grdDiff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdCombinedDiff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splDiff.Panel1.SuspendLayout()
        Me.splDiff.Panel2.SuspendLayout()
        Me.splDiff.SuspendLayout()
        CType(Me.grd1Diff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grd1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grd2diff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grd2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowDiffs, Me.ToolStripSeparator1, Me.SplitScreen, Me.FullScreen, Me.btnPrev, Me.btnNext, Me.btnPrint, Me.btnPrintPreview, Me.btnPageSetup})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(576, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ShowDiffs
        '
        Me.ShowDiffs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShowDiffs.Image = CType(resources.GetObject("ShowDiffs.Image"), System.Drawing.Image)
        Me.ShowDiffs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ShowDiffs.Name = "ShowDiffs"
        Me.ShowDiffs.Size = New System.Drawing.Size(23, 22)
        Me.ShowDiffs.Text = "ToolStripButton1"
        Me.ShowDiffs.ToolTipText = "Toggles all lines or only differences"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'SplitScreen
        '
        Me.SplitScreen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SplitScreen.Image = CType(resources.GetObject("SplitScreen.Image"), System.Drawing.Image)
        Me.SplitScreen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SplitScreen.Name = "SplitScreen"
        Me.SplitScreen.Size = New System.Drawing.Size(23, 22)
        Me.SplitScreen.Text = "ToolStripButton1"
        Me.SplitScreen.ToolTipText = "Compare files in separate frames"
        '
        'FullScreen
        '
        Me.FullScreen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FullScreen.Image = CType(resources.GetObject("FullScreen.Image"), System.Drawing.Image)
        Me.FullScreen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.FullScreen.Name = "FullScreen"
        Me.FullScreen.Size = New System.Drawing.Size(23, 22)
        Me.FullScreen.Text = "ToolStripButton2"
        Me.FullScreen.ToolTipText = "Compare both files in same frame"
        '
        'btnPrev
        '
        Me.btnPrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPrev.Image = CType(resources.GetObject("btnPrev.Image"), System.Drawing.Image)
        Me.btnPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(23, 22)
        Me.btnPrev.Text = "ToolStripButton1"
        Me.btnPrev.ToolTipText = "Prev Diff"
        '
        'btnNext
        '
        Me.btnNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnNext.Image = CType(resources.GetObject("btnNext.Image"), System.Drawing.Image)
        Me.btnNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(23, 22)
        Me.btnNext.Text = "ToolStripButton1"
        Me.btnNext.ToolTipText = "Next Diff"
        '
        'btnPrint
        '
        Me.btnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(23, 22)
        Me.btnPrint.Text = "ToolStripButton1"
        Me.btnPrint.ToolTipText = "Print"
        '
        'btnPrintPreview
        '
        Me.btnPrintPreview.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPrintPreview.Image = CType(resources.GetObject("btnPrintPreview.Image"), System.Drawing.Image)
        Me.btnPrintPreview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPrintPreview.Name = "btnPrintPreview"
        Me.btnPrintPreview.Size = New System.Drawing.Size(23, 22)
        Me.btnPrintPreview.Text = "Print Preview"
        '
        'btnPageSetup
        '
        Me.btnPageSetup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPageSetup.Image = CType(resources.GetObject("btnPageSetup.Image"), System.Drawing.Image)
        Me.btnPageSetup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPageSetup.Name = "btnPageSetup"
        Me.btnPageSetup.Size = New System.Drawing.Size(23, 22)
        Me.btnPageSetup.Text = "Page Setup"
        '
        'pnlCombined
        '
        Me.pnlCombined.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCombined.BackColor = System.Drawing.Color.White
        Me.pnlCombined.Controls.Add(Me.grdDiff)
        Me.pnlCombined.Controls.Add(Me.grdCombinedDiff)
        Me.pnlCombined.Controls.Add(Me.rtbRptDiff)
        Me.pnlCombined.Location = New System.Drawing.Point(0, 28)
        Me.pnlCombined.Name = "pnlCombined"
        Me.pnlCombined.Size = New System.Drawing.Size(576, 430)
        Me.pnlCombined.TabIndex = 1
        '
        'grdDiff
        '
        Me.grdDiff.AllowUserToAddRows = False
        Me.grdDiff.AllowUserToDeleteRows = False
        Me.grdDiff.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdDiff.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdDiff.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdDiff.DefaultCellStyle = DataGridViewCellStyle2
        Me.grdDiff.Location = New System.Drawing.Point(291, 100)
        Me.grdDiff.Name = "grdDiff"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdDiff.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.grdDiff.Size = New System.Drawing.Size(576, 408)
        Me.grdDiff.TabIndex = 3
        '
        'grdCombinedDiff
        '
        Me.grdCombinedDiff.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdCombinedDiff.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdCombinedDiff.DefaultCellStyle = DataGridViewCellStyle5
        Me.grdCombinedDiff.Location = New System.Drawing.Point(358, 43)
        Me.grdCombinedDiff.Name = "grdCombinedDiff"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdCombinedDiff.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.grdCombinedDiff.Size = New System.Drawing.Size(576, 408)
        Me.grdCombinedDiff.TabIndex = 4
        '
        'rtbRptDiff
        '
        Me.rtbRptDiff.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbRptDiff.Location = New System.Drawing.Point(120, 110)
        Me.rtbRptDiff.Name = "rtbRptDiff"
        Me.rtbRptDiff.Size = New System.Drawing.Size(100, 96)
        Me.rtbRptDiff.TabIndex = 5
        Me.rtbRptDiff.Text = ""
        '
        'splDiff
        '
        Me.splDiff.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splDiff.Location = New System.Drawing.Point(0, 28)
        Me.splDiff.Name = "splDiff"
        '
        'splDiff.Panel1
        '
        Me.splDiff.Panel1.BackColor = System.Drawing.Color.White
        Me.splDiff.Panel1.Controls.Add(Me.lblReport1Name)
        Me.splDiff.Panel1.Controls.Add(Me.grd1Diff)
        Me.splDiff.Panel1.Controls.Add(Me.grd1)
        Me.splDiff.Panel1.ImeMode = System.Windows.Forms.ImeMode.Off
        '
        'splDiff.Panel2
        '
        Me.splDiff.Panel2.BackColor = System.Drawing.Color.White
        Me.splDiff.Panel2.Controls.Add(Me.lblReport2Name)
        Me.splDiff.Panel2.Controls.Add(Me.grd2diff)
        Me.splDiff.Panel2.Controls.Add(Me.grd2)
        Me.splDiff.Size = New System.Drawing.Size(576, 414)
        Me.splDiff.SplitterDistance = 222
        Me.splDiff.TabIndex = 2
        '
        'lblReport1Name
        '
        Me.lblReport1Name.AutoSize = True
        Me.lblReport1Name.Location = New System.Drawing.Point(36, 0)
        Me.lblReport1Name.Name = "lblReport1Name"
        Me.lblReport1Name.Size = New System.Drawing.Size(73, 13)
        Me.lblReport1Name.TabIndex = 0
        Me.lblReport1Name.Text = "Report1Name"
        Me.lblReport1Name.Visible = False
        '
        'grd1Diff
        '
        Me.grd1Diff.AllowUserToAddRows = False
        Me.grd1Diff.AllowUserToDeleteRows = False
        Me.grd1Diff.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grd1Diff.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.grd1Diff.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grd1Diff.DefaultCellStyle = DataGridViewCellStyle8
        Me.grd1Diff.Location = New System.Drawing.Point(0, 16)
        Me.grd1Diff.Name = "grd1Diff"
        Me.grd1Diff.ReadOnly = True
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grd1Diff.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.grd1Diff.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grd1Diff.Size = New System.Drawing.Size(220, 398)
        Me.grd1Diff.TabIndex = 2
        '
        'grd1
        '
        Me.grd1.AllowUserToAddRows = False
        Me.grd1.AllowUserToDeleteRows = False
        Me.grd1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grd1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.grd1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grd1.DefaultCellStyle = DataGridViewCellStyle11
        Me.grd1.Location = New System.Drawing.Point(0, 16)
        Me.grd1.Name = "grd1"
        Me.grd1.ReadOnly = True
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.grd1.RowHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.grd1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grd1.Size = New System.Drawing.Size(220, 398)
        Me.grd1.TabIndex = 1
        '
        'lblReport2Name
        '
        Me.lblReport2Name.AutoSize = True
        Me.lblReport2Name.Location = New System.Drawing.Point(3, 0)
        Me.lblReport2Name.Name = "lblReport2Name"
        Me.lblReport2Name.Size = New System.Drawing.Size(73, 13)
        Me.lblReport2Name.TabIndex = 0
        Me.lblReport2Name.Text = "Report2Name"
        Me.lblReport2Name.Visible = False
        '
        'grd2diff
        '
        Me.grd2diff.AllowUserToAddRows = False
        Me.grd2diff.AllowUserToDeleteRows = False
        Me.grd2diff.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grd2diff.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.grd2diff.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grd2diff.DefaultCellStyle = DataGridViewCellStyle14
        Me.grd2diff.Location = New System.Drawing.Point(0, 16)
        Me.grd2diff.Name = "grd2diff"
        Me.grd2diff.ReadOnly = True
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grd2diff.RowHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.grd2diff.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grd2diff.Size = New System.Drawing.Size(350, 398)
        Me.grd2diff.TabIndex = 2
        '
        'grd2
        '
        Me.grd2.AllowUserToAddRows = False
        Me.grd2.AllowUserToDeleteRows = False
        Me.grd2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grd2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.grd2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grd2.DefaultCellStyle = DataGridViewCellStyle17
        Me.grd2.Location = New System.Drawing.Point(0, 16)
        Me.grd2.Name = "grd2"
        Me.grd2.ReadOnly = True
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grd2.RowHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.grd2.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grd2.Size = New System.Drawing.Size(341, 398)
        Me.grd2.TabIndex = 1
        '
        'sbStatus
        '
        Me.sbStatus.Location = New System.Drawing.Point(0, 436)
        Me.sbStatus.Name = "sbStatus"
        Me.sbStatus.Size = New System.Drawing.Size(576, 22)
        Me.sbStatus.TabIndex = 2
        Me.sbStatus.Text = "StatusStrip1"
        '
        'rtbRptDiffOrig
        '
        Me.rtbRptDiffOrig.Location = New System.Drawing.Point(90, 407)
        Me.rtbRptDiffOrig.Name = "rtbRptDiffOrig"
        Me.rtbRptDiffOrig.Size = New System.Drawing.Size(36, 29)
        Me.rtbRptDiffOrig.TabIndex = 3
        Me.rtbRptDiffOrig.Text = ""
        '
        'dlgPrintPreview
        '
        Me.dlgPrintPreview.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.dlgPrintPreview.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.dlgPrintPreview.ClientSize = New System.Drawing.Size(400, 300)
        Me.dlgPrintPreview.Document = Me.docRptDiff
        Me.dlgPrintPreview.Enabled = True
        Me.dlgPrintPreview.Icon = CType(resources.GetObject("dlgPrintPreview.Icon"), System.Drawing.Icon)
        Me.dlgPrintPreview.Name = "dlgPrintPreview"
        Me.dlgPrintPreview.ShowIcon = False
        Me.dlgPrintPreview.Visible = False
        '
        'docRptDiff
        '
        '
        'dlgPrint
        '
        Me.dlgPrint.Document = Me.docRptDiff
        Me.dlgPrint.UseEXDialog = True
        '
        'dlgPageSetup
        '
        Me.dlgPageSetup.Document = Me.docRptDiff
        '
        'DiffForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(576, 458)
        Me.Controls.Add(Me.sbStatus)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.pnlCombined)
        Me.Controls.Add(Me.splDiff)
        Me.Controls.Add(Me.rtbRptDiffOrig)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "DiffForm"
        Me.Text = "RptDiff"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.pnlCombined.ResumeLayout(False)
        CType(Me.grdDiff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdCombinedDiff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splDiff.Panel1.ResumeLayout(False)
        Me.splDiff.Panel1.PerformLayout()
        Me.splDiff.Panel2.ResumeLayout(False)
        Me.splDiff.Panel2.PerformLayout()
        Me.splDiff.ResumeLayout(False)
        CType(Me.grd1Diff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grd1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grd2diff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grd2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents SplitScreen As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlCombined As System.Windows.Forms.Panel
    Friend WithEvents splDiff As System.Windows.Forms.SplitContainer
    Friend WithEvents FullScreen As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShowDiffs As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents grd1 As System.Windows.Forms.DataGridView
    Friend WithEvents grd2 As System.Windows.Forms.DataGridView
    Friend WithEvents lblReport1Name As System.Windows.Forms.Label
    Friend WithEvents lblReport2Name As System.Windows.Forms.Label
    Friend WithEvents sbStatus As System.Windows.Forms.StatusStrip
    Friend WithEvents grdDiff As System.Windows.Forms.DataGridView
    Friend WithEvents rtbRptDiffOrig As System.Windows.Forms.RichTextBox
    Friend WithEvents grd1Diff As System.Windows.Forms.DataGridView
    Friend WithEvents grd2diff As System.Windows.Forms.DataGridView
    Friend WithEvents grdCombinedDiff As System.Windows.Forms.DataGridView
    Friend WithEvents btnPrev As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents dlgPrintPreview As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents dlgPrint As System.Windows.Forms.PrintDialog
    Friend WithEvents btnPrintPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents rtbRptDiff As RichTextBoxPrintCtrl.RichTextBoxPrintCtrl.RichTextBoxPrintCtrl
    Friend WithEvents docRptDiff As System.Drawing.Printing.PrintDocument
    Friend WithEvents dlgPageSetup As System.Windows.Forms.PageSetupDialog
    Friend WithEvents btnPageSetup As System.Windows.Forms.ToolStripButton

End Class
