<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewProject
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewProject))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmbContractType = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.cmbProjectType = New System.Windows.Forms.ComboBox
        Me.MonthCalendar1 = New System.Windows.Forms.MonthCalendar
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.cmbLettingDate = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtDaysToAward = New System.Windows.Forms.TextBox
        Me.txtDaysToStart = New System.Windows.Forms.TextBox
        Me.txtStartDate = New System.Windows.Forms.TextBox
        Me.txtComplDate = New System.Windows.Forms.TextBox
        Me.txtComplCalendar = New System.Windows.Forms.Button
        Me.cmdReview = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.cmdStartCalendar = New System.Windows.Forms.Button
        Me.cmdProjInfo = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Project"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(25, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Route"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(26, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 17)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Description"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(459, 139)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 17)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Start Date"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(26, 359)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 17)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Completion Date"
        Me.Label5.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(26, 314)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(97, 17)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Contract Type"
        Me.Label6.Visible = False
        '
        'cmbContractType
        '
        Me.cmbContractType.FormattingEnabled = True
        Me.cmbContractType.Location = New System.Drawing.Point(147, 311)
        Me.cmbContractType.Name = "cmbContractType"
        Me.cmbContractType.Size = New System.Drawing.Size(148, 24)
        Me.cmbContractType.TabIndex = 13
        Me.cmbContractType.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(25, 178)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 17)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Project Type"
        Me.Label7.Visible = False
        '
        'cmbProjectType
        '
        Me.cmbProjectType.FormattingEnabled = True
        Me.cmbProjectType.Location = New System.Drawing.Point(147, 171)
        Me.cmbProjectType.Name = "cmbProjectType"
        Me.cmbProjectType.Size = New System.Drawing.Size(287, 24)
        Me.cmbProjectType.TabIndex = 11
        Me.cmbProjectType.Visible = False
        '
        'MonthCalendar1
        '
        Me.MonthCalendar1.Location = New System.Drawing.Point(6, 252)
        Me.MonthCalendar1.Name = "MonthCalendar1"
        Me.MonthCalendar1.ShowToday = False
        Me.MonthCalendar1.ShowTodayCircle = False
        Me.MonthCalendar1.TabIndex = 16
        Me.MonthCalendar1.Visible = False
        '
        'cmdOK
        '
        Me.cmdOK.Enabled = False
        Me.cmdOK.Location = New System.Drawing.Point(676, 208)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(74, 32)
        Me.cmdOK.TabIndex = 13
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(676, 248)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 32)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(221, 409)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(74, 32)
        Me.cmdHelp.TabIndex = 19
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        Me.cmdHelp.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(26, 139)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(85, 17)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "Letting Date"
        '
        'cmbLettingDate
        '
        Me.cmbLettingDate.FormattingEnabled = True
        Me.cmbLettingDate.Location = New System.Drawing.Point(147, 136)
        Me.cmbLettingDate.Name = "cmbLettingDate"
        Me.cmbLettingDate.Size = New System.Drawing.Size(173, 24)
        Me.cmbLettingDate.TabIndex = 7
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(459, 178)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(99, 17)
        Me.Label9.TabIndex = 22
        Me.Label9.Text = "Days to Award"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(624, 178)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(90, 17)
        Me.Label10.TabIndex = 23
        Me.Label10.Text = "Days to Start"
        '
        'txtDaysToAward
        '
        Me.txtDaysToAward.Location = New System.Drawing.Point(580, 175)
        Me.txtDaysToAward.Name = "txtDaysToAward"
        Me.txtDaysToAward.Size = New System.Drawing.Size(33, 22)
        Me.txtDaysToAward.TabIndex = 8
        Me.txtDaysToAward.Text = "30"
        '
        'txtDaysToStart
        '
        Me.txtDaysToStart.Location = New System.Drawing.Point(720, 175)
        Me.txtDaysToStart.Name = "txtDaysToStart"
        Me.txtDaysToStart.Size = New System.Drawing.Size(33, 22)
        Me.txtDaysToStart.TabIndex = 9
        Me.txtDaysToStart.Text = "15"
        '
        'txtStartDate
        '
        Me.txtStartDate.Location = New System.Drawing.Point(580, 134)
        Me.txtStartDate.Name = "txtStartDate"
        Me.txtStartDate.Size = New System.Drawing.Size(134, 22)
        Me.txtStartDate.TabIndex = 10
        '
        'txtComplDate
        '
        Me.txtComplDate.Location = New System.Drawing.Point(147, 354)
        Me.txtComplDate.Name = "txtComplDate"
        Me.txtComplDate.Size = New System.Drawing.Size(134, 22)
        Me.txtComplDate.TabIndex = 7
        Me.txtComplDate.Visible = False
        '
        'txtComplCalendar
        '
        Me.txtComplCalendar.Location = New System.Drawing.Point(287, 350)
        Me.txtComplCalendar.Name = "txtComplCalendar"
        Me.txtComplCalendar.Size = New System.Drawing.Size(36, 24)
        Me.txtComplCalendar.TabIndex = 29
        Me.txtComplCalendar.Text = "C"
        Me.txtComplCalendar.UseVisualStyleBackColor = True
        Me.txtComplCalendar.Visible = False
        '
        'cmdReview
        '
        Me.cmdReview.Location = New System.Drawing.Point(147, 208)
        Me.cmdReview.Name = "cmdReview"
        Me.cmdReview.Size = New System.Drawing.Size(74, 32)
        Me.cmdReview.TabIndex = 12
        Me.cmdReview.Text = "Review"
        Me.cmdReview.UseVisualStyleBackColor = True
        Me.cmdReview.Visible = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(459, 17)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(55, 17)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Section"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(459, 47)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(52, 17)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "County"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(459, 80)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(72, 17)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Scheduler"
        '
        'cmdStartCalendar
        '
        Me.cmdStartCalendar.Image = CType(resources.GetObject("cmdStartCalendar.Image"), System.Drawing.Image)
        Me.cmdStartCalendar.Location = New System.Drawing.Point(720, 125)
        Me.cmdStartCalendar.Name = "cmdStartCalendar"
        Me.cmdStartCalendar.Size = New System.Drawing.Size(46, 35)
        Me.cmdStartCalendar.TabIndex = 28
        Me.cmdStartCalendar.UseVisualStyleBackColor = True
        '
        'cmdProjInfo
        '
        Me.cmdProjInfo.Location = New System.Drawing.Point(241, 208)
        Me.cmdProjInfo.Name = "cmdProjInfo"
        Me.cmdProjInfo.Size = New System.Drawing.Size(193, 32)
        Me.cmdProjInfo.TabIndex = 30
        Me.cmdProjInfo.Text = "Enter Project Information"
        Me.cmdProjInfo.UseVisualStyleBackColor = True
        '
        'frmNewProject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(821, 293)
        Me.Controls.Add(Me.cmdProjInfo)
        Me.Controls.Add(Me.cmdReview)
        Me.Controls.Add(Me.txtComplCalendar)
        Me.Controls.Add(Me.cmdStartCalendar)
        Me.Controls.Add(Me.txtComplDate)
        Me.Controls.Add(Me.txtStartDate)
        Me.Controls.Add(Me.MonthCalendar1)
        Me.Controls.Add(Me.txtDaysToStart)
        Me.Controls.Add(Me.txtDaysToAward)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.cmbLettingDate)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmbProjectType)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cmbContractType)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmNewProject"
        Me.Text = "New Project"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbContractType As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbProjectType As System.Windows.Forms.ComboBox
    Friend WithEvents MonthCalendar1 As System.Windows.Forms.MonthCalendar
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbLettingDate As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtDaysToAward As System.Windows.Forms.TextBox
    Friend WithEvents txtDaysToStart As System.Windows.Forms.TextBox
    Friend WithEvents txtStartDate As System.Windows.Forms.TextBox
    Friend WithEvents txtComplDate As System.Windows.Forms.TextBox
    Friend WithEvents cmdStartCalendar As System.Windows.Forms.Button
    Friend WithEvents txtComplCalendar As System.Windows.Forms.Button
    Friend WithEvents cmdReview As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cmdProjInfo As System.Windows.Forms.Button
End Class
