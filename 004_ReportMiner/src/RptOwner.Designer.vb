<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RptOwner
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RptOwner))
        Me.lblRptOwnerTitle = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.gbReportOwner = New System.Windows.Forms.GroupBox
        Me.txtRptOwnerText = New System.Windows.Forms.TextBox
        Me.lblRptOwnerInstructions = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnAddNew = New System.Windows.Forms.Button
        Me.btnModify = New System.Windows.Forms.Button
        Me.cboRptOwners = New System.Windows.Forms.ComboBox
        Me.lblRptOwners = New System.Windows.Forms.Label
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.txtInfo = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.gbReportOwner.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblRptOwnerTitle
        '
        Me.lblRptOwnerTitle.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.lblRptOwnerTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRptOwnerTitle.Location = New System.Drawing.Point(26, 12)
        Me.lblRptOwnerTitle.Multiline = True
        Me.lblRptOwnerTitle.Name = "lblRptOwnerTitle"
        Me.lblRptOwnerTitle.Size = New System.Drawing.Size(562, 34)
        Me.lblRptOwnerTitle.TabIndex = 3
        Me.lblRptOwnerTitle.Text = "This screen allows users to administer the report owners that can be tied to a re" & _
            "port.  Report Owners can only be used if the following conditions are met:"
        Me.lblRptOwnerTitle.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TextBox2.Location = New System.Drawing.Point(26, 52)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(562, 40)
        Me.TextBox2.TabIndex = 4
        Me.TextBox2.Text = "1).  the ""Write To Database"" option has been selected on the General Settings scre" & _
            "en and a valid database path in                 the ""Database Output Directory"" te" & _
            "xtbox has been specified."
        '
        'TextBox3
        '
        Me.TextBox3.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TextBox3.ForeColor = System.Drawing.Color.Red
        Me.TextBox3.Location = New System.Drawing.Point(26, 117)
        Me.TextBox3.Multiline = True
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(562, 40)
        Me.TextBox3.TabIndex = 5
        Me.TextBox3.Text = "Please select the option ""Write to Database"" and enter a valid path in the ""Data" & _
            "base Output Directory"" textbox on the General Settings screen to use Report Own" & _
            "ers"
        '
        'gbReportOwner
        '
        Me.gbReportOwner.Controls.Add(Me.txtRptOwnerText)
        Me.gbReportOwner.Controls.Add(Me.lblRptOwnerInstructions)
        Me.gbReportOwner.Controls.Add(Me.btnCancel)
        Me.gbReportOwner.Controls.Add(Me.btnSave)
        Me.gbReportOwner.Controls.Add(Me.btnDelete)
        Me.gbReportOwner.Controls.Add(Me.btnAddNew)
        Me.gbReportOwner.Controls.Add(Me.btnModify)
        Me.gbReportOwner.Controls.Add(Me.cboRptOwners)
        Me.gbReportOwner.Controls.Add(Me.lblRptOwners)
        Me.gbReportOwner.Controls.Add(Me.TextBox4)
        Me.gbReportOwner.Location = New System.Drawing.Point(26, 152)
        Me.gbReportOwner.Name = "gbReportOwner"
        Me.gbReportOwner.Size = New System.Drawing.Size(562, 161)
        Me.gbReportOwner.TabIndex = 6
        Me.gbReportOwner.TabStop = False
        '
        'txtRptOwnerText
        '
        Me.txtRptOwnerText.AcceptsReturn = True
        Me.txtRptOwnerText.Location = New System.Drawing.Point(93, 134)
        Me.txtRptOwnerText.Name = "txtRptOwnerText"
        Me.txtRptOwnerText.Size = New System.Drawing.Size(189, 20)
        Me.txtRptOwnerText.TabIndex = 9
        '
        'lblRptOwnerInstructions
        '
        Me.lblRptOwnerInstructions.Location = New System.Drawing.Point(6, 115)
        Me.lblRptOwnerInstructions.Name = "lblRptOwnerInstructions"
        Me.lblRptOwnerInstructions.Size = New System.Drawing.Size(544, 13)
        Me.lblRptOwnerInstructions.TabIndex = 8
        Me.lblRptOwnerInstructions.Text = "Report Owners:"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(387, 134)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(77, 20)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(304, 134)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(77, 20)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(479, 79)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(77, 20)
        Me.btnDelete.TabIndex = 5
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnAddNew
        '
        Me.btnAddNew.Location = New System.Drawing.Point(387, 79)
        Me.btnAddNew.Name = "btnAddNew"
        Me.btnAddNew.Size = New System.Drawing.Size(77, 20)
        Me.btnAddNew.TabIndex = 4
        Me.btnAddNew.Text = "Add New"
        Me.btnAddNew.UseVisualStyleBackColor = True
        '
        'btnModify
        '
        Me.btnModify.Location = New System.Drawing.Point(304, 79)
        Me.btnModify.Name = "btnModify"
        Me.btnModify.Size = New System.Drawing.Size(77, 20)
        Me.btnModify.TabIndex = 3
        Me.btnModify.Text = "Modify"
        Me.btnModify.UseVisualStyleBackColor = True
        '
        'cboRptOwners
        '
        Me.cboRptOwners.FormattingEnabled = True
        Me.cboRptOwners.Location = New System.Drawing.Point(93, 76)
        Me.cboRptOwners.Name = "cboRptOwners"
        Me.cboRptOwners.Size = New System.Drawing.Size(189, 21)
        Me.cboRptOwners.TabIndex = 2
        '
        'lblRptOwners
        '
        Me.lblRptOwners.AutoSize = True
        Me.lblRptOwners.Location = New System.Drawing.Point(6, 79)
        Me.lblRptOwners.Name = "lblRptOwners"
        Me.lblRptOwners.Size = New System.Drawing.Size(81, 13)
        Me.lblRptOwners.TabIndex = 1
        Me.lblRptOwners.Text = "Report Owners:"
        '
        'TextBox4
        '
        Me.TextBox4.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TextBox4.Location = New System.Drawing.Point(6, 19)
        Me.TextBox4.Multiline = True
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(544, 48)
        Me.TextBox4.TabIndex = 0
        Me.TextBox4.Text = resources.GetString("TextBox4.Text")
        '
        'txtInfo
        '
        Me.txtInfo.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtInfo.Location = New System.Drawing.Point(26, 87)
        Me.txtInfo.Multiline = True
        Me.txtInfo.Name = "txtInfo"
        Me.txtInfo.Size = New System.Drawing.Size(562, 24)
        Me.txtInfo.TabIndex = 7
        Me.txtInfo.Text = "2).  a valid report owner has been selected in the ""Report Owner"" drop-down box o" & _
            "n the General Settings screen"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(346, 333)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(82, 24)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "Close"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'RptOwner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(610, 369)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.txtInfo)
        Me.Controls.Add(Me.gbReportOwner)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.lblRptOwnerTitle)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "RptOwner"
        Me.Text = "Report Owners"
        Me.gbReportOwner.ResumeLayout(False)
        Me.gbReportOwner.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblRptOwnerTitle As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents gbReportOwner As System.Windows.Forms.GroupBox
    Friend WithEvents txtInfo As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnAddNew As System.Windows.Forms.Button
    Friend WithEvents btnModify As System.Windows.Forms.Button
    Friend WithEvents cboRptOwners As System.Windows.Forms.ComboBox
    Friend WithEvents lblRptOwners As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txtRptOwnerText As System.Windows.Forms.TextBox
    Friend WithEvents lblRptOwnerInstructions As System.Windows.Forms.Label
End Class
