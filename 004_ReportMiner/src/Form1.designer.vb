<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.rasRpts = New System.Windows.Forms.ComboBox()
        Me.logon = New System.Windows.Forms.Button()
        Me.label4 = New System.Windows.Forms.Label()
        Me.authenticationType = New System.Windows.Forms.ComboBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.password = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.userName = New System.Windows.Forms.TextBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.CMS = New System.Windows.Forms.TextBox()
        Me.loadRemoteReport = New System.Windows.Forms.Button()
        Me.loadLocalReport = New System.Windows.Forms.Button()
        Me.textBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.label5)
        Me.groupBox1.Controls.Add(Me.rasRpts)
        Me.groupBox1.Controls.Add(Me.logon)
        Me.groupBox1.Controls.Add(Me.label4)
        Me.groupBox1.Controls.Add(Me.authenticationType)
        Me.groupBox1.Controls.Add(Me.label3)
        Me.groupBox1.Controls.Add(Me.password)
        Me.groupBox1.Controls.Add(Me.label2)
        Me.groupBox1.Controls.Add(Me.userName)
        Me.groupBox1.Controls.Add(Me.label1)
        Me.groupBox1.Controls.Add(Me.CMS)
        Me.groupBox1.Controls.Add(Me.loadRemoteReport)
        Me.groupBox1.Location = New System.Drawing.Point(21, 107)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(311, 277)
        Me.groupBox1.TabIndex = 16
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "CR Server Login"
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(25, 192)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(49, 13)
        Me.label5.TabIndex = 25
        Me.label5.Text = "RAS Rpt"
        '
        'rasRpts
        '
        Me.rasRpts.Enabled = False
        Me.rasRpts.FormattingEnabled = True
        Me.rasRpts.Location = New System.Drawing.Point(87, 189)
        Me.rasRpts.Name = "rasRpts"
        Me.rasRpts.Size = New System.Drawing.Size(212, 21)
        Me.rasRpts.TabIndex = 24
        '
        'logon
        '
        Me.logon.Location = New System.Drawing.Point(87, 142)
        Me.logon.Name = "logon"
        Me.logon.Size = New System.Drawing.Size(85, 27)
        Me.logon.TabIndex = 16
        Me.logon.Text = "Log on"
        Me.logon.UseVisualStyleBackColor = True
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(25, 108)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(56, 13)
        Me.label4.TabIndex = 23
        Me.label4.Text = "Auth Type"
        '
        'authenticationType
        '
        Me.authenticationType.FormattingEnabled = True
        Me.authenticationType.Items.AddRange(New Object() {"secEnterprise", "secWindowsNT"})
        Me.authenticationType.Location = New System.Drawing.Point(136, 105)
        Me.authenticationType.Name = "authenticationType"
        Me.authenticationType.Size = New System.Drawing.Size(163, 21)
        Me.authenticationType.TabIndex = 22
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(25, 82)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(28, 13)
        Me.label3.TabIndex = 21
        Me.label3.Text = "Pwd"
        '
        'password
        '
        Me.password.Location = New System.Drawing.Point(136, 79)
        Me.password.Name = "password"
        Me.password.Size = New System.Drawing.Size(163, 20)
        Me.password.TabIndex = 20
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(25, 56)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(29, 13)
        Me.label2.TabIndex = 19
        Me.label2.Text = "User"
        '
        'userName
        '
        Me.userName.Location = New System.Drawing.Point(136, 53)
        Me.userName.Name = "userName"
        Me.userName.Size = New System.Drawing.Size(163, 20)
        Me.userName.TabIndex = 18
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(25, 30)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(30, 13)
        Me.label1.TabIndex = 17
        Me.label1.Text = "CMS"
        '
        'CMS
        '
        Me.CMS.Location = New System.Drawing.Point(136, 27)
        Me.CMS.Name = "CMS"
        Me.CMS.Size = New System.Drawing.Size(163, 20)
        Me.CMS.TabIndex = 16
        '
        'loadRemoteReport
        '
        Me.loadRemoteReport.Location = New System.Drawing.Point(87, 230)
        Me.loadRemoteReport.Name = "loadRemoteReport"
        Me.loadRemoteReport.Size = New System.Drawing.Size(125, 25)
        Me.loadRemoteReport.TabIndex = 15
        Me.loadRemoteReport.Text = "Load RAS Report"
        Me.loadRemoteReport.UseVisualStyleBackColor = True
        '
        'loadLocalReport
        '
        Me.loadLocalReport.Location = New System.Drawing.Point(108, 38)
        Me.loadLocalReport.Name = "loadLocalReport"
        Me.loadLocalReport.Size = New System.Drawing.Size(125, 24)
        Me.loadLocalReport.TabIndex = 18
        Me.loadLocalReport.Text = "Load Local Report"
        Me.loadLocalReport.UseVisualStyleBackColor = True
        '
        'textBox1
        '
        Me.textBox1.Location = New System.Drawing.Point(347, 22)
        Me.textBox1.Multiline = True
        Me.textBox1.Name = "textBox1"
        Me.textBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.textBox1.Size = New System.Drawing.Size(311, 372)
        Me.textBox1.TabIndex = 17
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(683, 359)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(59, 34)
        Me.Button1.TabIndex = 19
        Me.Button1.Text = "Suite"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 417)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.loadLocalReport)
        Me.Controls.Add(Me.textBox1)
        Me.Controls.Add(Me.groupBox1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents rasRpts As System.Windows.Forms.ComboBox
    Private WithEvents logon As System.Windows.Forms.Button
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents authenticationType As System.Windows.Forms.ComboBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents password As System.Windows.Forms.TextBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents userName As System.Windows.Forms.TextBox
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents CMS As System.Windows.Forms.TextBox
    Private WithEvents loadRemoteReport As System.Windows.Forms.Button
    Private WithEvents loadLocalReport As System.Windows.Forms.Button
    Private WithEvents textBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
