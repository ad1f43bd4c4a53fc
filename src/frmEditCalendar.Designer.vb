Partial Class frmEditCalendar
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpStandardCalendars = New System.Windows.Forms.GroupBox
        Me.rdbCalendarDay = New System.Windows.Forms.RadioButton
        Me.rdbWorkingDay = New System.Windows.Forms.RadioButton
        Me.MonthCalendar1 = New System.Windows.Forms.MonthCalendar
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbConstraintType = New System.Windows.Forms.ComboBox
        Me.txtFirstDay = New System.Windows.Forms.TextBox
        Me.txtLastDay = New System.Windows.Forms.TextBox
        Me.txtConstraintName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lstConstraints = New System.Windows.Forms.ListBox
        Me.cmdAddConstraint = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbActivity = New System.Windows.Forms.ComboBox
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdToggleMap = New System.Windows.Forms.Button
        Me.picMap = New System.Windows.Forms.PictureBox
        Me.cmdLocate = New System.Windows.Forms.Button
        Me.chkAllYears = New System.Windows.Forms.CheckBox
        Me.txtA = New System.Windows.Forms.TextBox
        Me.txtR = New System.Windows.Forms.TextBox
        Me.txtG = New System.Windows.Forms.TextBox
        Me.txtB = New System.Windows.Forms.TextBox
        Me.cmdClose = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.vsbTempCons = New System.Windows.Forms.VScrollBar
        Me.chkRandTempConstr = New System.Windows.Forms.CheckBox
        CType(Me.picMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpStandardCalendars
        '
        Me.grpStandardCalendars.Location = New System.Drawing.Point(110, 178)
        Me.grpStandardCalendars.Margin = New System.Windows.Forms.Padding(1)
        Me.grpStandardCalendars.Name = "grpStandardCalendars"
        Me.grpStandardCalendars.Padding = New System.Windows.Forms.Padding(1)
        Me.grpStandardCalendars.Size = New System.Drawing.Size(128, 32)
        Me.grpStandardCalendars.TabIndex = 2
        Me.grpStandardCalendars.TabStop = False
        Me.grpStandardCalendars.Text = "Type"
        Me.grpStandardCalendars.Visible = False
        '
        'rdbCalendarDay
        '
        Me.rdbCalendarDay.AutoSize = True
        Me.rdbCalendarDay.Checked = True
        Me.rdbCalendarDay.Location = New System.Drawing.Point(109, 143)
        Me.rdbCalendarDay.Margin = New System.Windows.Forms.Padding(1)
        Me.rdbCalendarDay.Name = "rdbCalendarDay"
        Me.rdbCalendarDay.Size = New System.Drawing.Size(115, 21)
        Me.rdbCalendarDay.TabIndex = 1
        Me.rdbCalendarDay.TabStop = True
        Me.rdbCalendarDay.Text = "Calendar Day"
        Me.rdbCalendarDay.UseVisualStyleBackColor = True
        Me.rdbCalendarDay.Visible = False
        '
        'rdbWorkingDay
        '
        Me.rdbWorkingDay.AutoSize = True
        Me.rdbWorkingDay.Location = New System.Drawing.Point(110, 166)
        Me.rdbWorkingDay.Margin = New System.Windows.Forms.Padding(1)
        Me.rdbWorkingDay.Name = "rdbWorkingDay"
        Me.rdbWorkingDay.Size = New System.Drawing.Size(142, 21)
        Me.rdbWorkingDay.TabIndex = 0
        Me.rdbWorkingDay.Text = "BDE Working Day"
        Me.rdbWorkingDay.UseVisualStyleBackColor = True
        Me.rdbWorkingDay.Visible = False
        '
        'MonthCalendar1
        '
        Me.MonthCalendar1.Location = New System.Drawing.Point(332, 167)
        Me.MonthCalendar1.Margin = New System.Windows.Forms.Padding(2)
        Me.MonthCalendar1.Name = "MonthCalendar1"
        Me.MonthCalendar1.ShowToday = False
        Me.MonthCalendar1.TabIndex = 3
        Me.MonthCalendar1.TodayDate = New Date(2011, 6, 26, 0, 0, 0, 0)
        Me.MonthCalendar1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(229, 169)
        Me.Label2.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 17)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Constraint"
        Me.Label2.Visible = False
        '
        'cmbConstraintType
        '
        Me.cmbConstraintType.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbConstraintType.FormattingEnabled = True
        Me.cmbConstraintType.Location = New System.Drawing.Point(28, 43)
        Me.cmbConstraintType.Margin = New System.Windows.Forms.Padding(1)
        Me.cmbConstraintType.Name = "cmbConstraintType"
        Me.cmbConstraintType.Size = New System.Drawing.Size(52, 30)
        Me.cmbConstraintType.TabIndex = 16
        '
        'txtFirstDay
        '
        Me.txtFirstDay.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFirstDay.Location = New System.Drawing.Point(237, 28)
        Me.txtFirstDay.Margin = New System.Windows.Forms.Padding(1)
        Me.txtFirstDay.Name = "txtFirstDay"
        Me.txtFirstDay.Size = New System.Drawing.Size(27, 28)
        Me.txtFirstDay.TabIndex = 17
        '
        'txtLastDay
        '
        Me.txtLastDay.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLastDay.Location = New System.Drawing.Point(331, 28)
        Me.txtLastDay.Margin = New System.Windows.Forms.Padding(1)
        Me.txtLastDay.Name = "txtLastDay"
        Me.txtLastDay.Size = New System.Drawing.Size(27, 28)
        Me.txtLastDay.TabIndex = 18
        '
        'txtConstraintName
        '
        Me.txtConstraintName.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConstraintName.Location = New System.Drawing.Point(142, 40)
        Me.txtConstraintName.Margin = New System.Windows.Forms.Padding(1)
        Me.txtConstraintName.Name = "txtConstraintName"
        Me.txtConstraintName.Size = New System.Drawing.Size(52, 28)
        Me.txtConstraintName.TabIndex = 20
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(32, 18)
        Me.Label4.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 24)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Type"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(140, 14)
        Me.Label5.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 24)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "Name"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(226, 9)
        Me.Label6.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(82, 24)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "First Day"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(297, 9)
        Me.Label7.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 24)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "Last Day"
        '
        'lstConstraints
        '
        Me.lstConstraints.Font = New System.Drawing.Font("Courier New", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstConstraints.FormattingEnabled = True
        Me.lstConstraints.ItemHeight = 20
        Me.lstConstraints.Location = New System.Drawing.Point(2, 73)
        Me.lstConstraints.Margin = New System.Windows.Forms.Padding(1)
        Me.lstConstraints.Name = "lstConstraints"
        Me.lstConstraints.Size = New System.Drawing.Size(456, 4)
        Me.lstConstraints.TabIndex = 25
        '
        'cmdAddConstraint
        '
        Me.cmdAddConstraint.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddConstraint.Location = New System.Drawing.Point(472, 40)
        Me.cmdAddConstraint.Margin = New System.Windows.Forms.Padding(1)
        Me.cmdAddConstraint.Name = "cmdAddConstraint"
        Me.cmdAddConstraint.Size = New System.Drawing.Size(80, 28)
        Me.cmdAddConstraint.TabIndex = 26
        Me.cmdAddConstraint.Text = "Add"
        Me.cmdAddConstraint.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(369, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 24)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Activity"
        '
        'cmbActivity
        '
        Me.cmbActivity.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbActivity.FormattingEnabled = True
        Me.cmbActivity.Location = New System.Drawing.Point(372, 28)
        Me.cmbActivity.Margin = New System.Windows.Forms.Padding(1)
        Me.cmbActivity.Name = "cmbActivity"
        Me.cmbActivity.Size = New System.Drawing.Size(52, 30)
        Me.cmbActivity.TabIndex = 28
        '
        'cmdSave
        '
        Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.Location = New System.Drawing.Point(159, 223)
        Me.cmdSave.Margin = New System.Windows.Forms.Padding(1)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(57, 28)
        Me.cmdSave.TabIndex = 29
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdToggleMap
        '
        Me.cmdToggleMap.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdToggleMap.Location = New System.Drawing.Point(458, 70)
        Me.cmdToggleMap.Margin = New System.Windows.Forms.Padding(1)
        Me.cmdToggleMap.Name = "cmdToggleMap"
        Me.cmdToggleMap.Size = New System.Drawing.Size(102, 34)
        Me.cmdToggleMap.TabIndex = 30
        Me.cmdToggleMap.Text = "Map/Temp"
        Me.cmdToggleMap.UseVisualStyleBackColor = True
        '
        'picMap
        '
        Me.picMap.BackColor = System.Drawing.Color.White
        Me.picMap.Location = New System.Drawing.Point(18, 223)
        Me.picMap.Margin = New System.Windows.Forms.Padding(1)
        Me.picMap.Name = "picMap"
        Me.picMap.Size = New System.Drawing.Size(82, 138)
        Me.picMap.TabIndex = 31
        Me.picMap.TabStop = False
        Me.picMap.Visible = False
        '
        'cmdLocate
        '
        Me.cmdLocate.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLocate.Location = New System.Drawing.Point(30, 203)
        Me.cmdLocate.Margin = New System.Windows.Forms.Padding(1)
        Me.cmdLocate.Name = "cmdLocate"
        Me.cmdLocate.Size = New System.Drawing.Size(81, 28)
        Me.cmdLocate.TabIndex = 32
        Me.cmdLocate.Text = "Locate"
        Me.cmdLocate.UseVisualStyleBackColor = True
        Me.cmdLocate.Visible = False
        '
        'chkAllYears
        '
        Me.chkAllYears.AutoSize = True
        Me.chkAllYears.Checked = True
        Me.chkAllYears.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAllYears.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllYears.Location = New System.Drawing.Point(488, 14)
        Me.chkAllYears.Margin = New System.Windows.Forms.Padding(1)
        Me.chkAllYears.Name = "chkAllYears"
        Me.chkAllYears.Size = New System.Drawing.Size(106, 28)
        Me.chkAllYears.TabIndex = 34
        Me.chkAllYears.Text = "All Years"
        Me.chkAllYears.UseVisualStyleBackColor = True
        '
        'txtA
        '
        Me.txtA.Location = New System.Drawing.Point(2, 180)
        Me.txtA.Margin = New System.Windows.Forms.Padding(1)
        Me.txtA.Name = "txtA"
        Me.txtA.Size = New System.Drawing.Size(19, 23)
        Me.txtA.TabIndex = 35
        Me.txtA.Visible = False
        '
        'txtR
        '
        Me.txtR.Location = New System.Drawing.Point(22, 180)
        Me.txtR.Margin = New System.Windows.Forms.Padding(1)
        Me.txtR.Name = "txtR"
        Me.txtR.Size = New System.Drawing.Size(19, 23)
        Me.txtR.TabIndex = 36
        Me.txtR.Visible = False
        '
        'txtG
        '
        Me.txtG.Location = New System.Drawing.Point(44, 180)
        Me.txtG.Margin = New System.Windows.Forms.Padding(1)
        Me.txtG.Name = "txtG"
        Me.txtG.Size = New System.Drawing.Size(19, 23)
        Me.txtG.TabIndex = 37
        Me.txtG.Visible = False
        '
        'txtB
        '
        Me.txtB.Location = New System.Drawing.Point(66, 179)
        Me.txtB.Margin = New System.Windows.Forms.Padding(1)
        Me.txtB.Name = "txtB"
        Me.txtB.Size = New System.Drawing.Size(19, 23)
        Me.txtB.TabIndex = 38
        Me.txtB.Visible = False
        '
        'cmdClose
        '
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.Location = New System.Drawing.Point(238, 203)
        Me.cmdClose.Margin = New System.Windows.Forms.Padding(1)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(51, 28)
        Me.cmdClose.TabIndex = 39
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdToggleMap)
        Me.GroupBox1.Controls.Add(Me.cmbActivity)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lstConstraints)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.chkAllYears)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtConstraintName)
        Me.GroupBox1.Controls.Add(Me.txtLastDay)
        Me.GroupBox1.Controls.Add(Me.cmdAddConstraint)
        Me.GroupBox1.Controls.Add(Me.txtFirstDay)
        Me.GroupBox1.Controls.Add(Me.cmbConstraintType)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(2, 1)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(1)
        Me.GroupBox1.Size = New System.Drawing.Size(644, 122)
        Me.GroupBox1.TabIndex = 40
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Constraints"
        '
        'vsbTempCons
        '
        Me.vsbTempCons.LargeChange = 1
        Me.vsbTempCons.Location = New System.Drawing.Point(616, 143)
        Me.vsbTempCons.Maximum = 10
        Me.vsbTempCons.Name = "vsbTempCons"
        Me.vsbTempCons.Size = New System.Drawing.Size(21, 31)
        Me.vsbTempCons.TabIndex = 41
        Me.vsbTempCons.Visible = False
        '
        'chkRandTempConstr
        '
        Me.chkRandTempConstr.AutoSize = True
        Me.chkRandTempConstr.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRandTempConstr.Location = New System.Drawing.Point(160, 282)
        Me.chkRandTempConstr.Margin = New System.Windows.Forms.Padding(1)
        Me.chkRandTempConstr.Name = "chkRandTempConstr"
        Me.chkRandTempConstr.Size = New System.Drawing.Size(230, 28)
        Me.chkRandTempConstr.TabIndex = 42
        Me.chkRandTempConstr.Text = """Blurred"" Temperatures"
        Me.chkRandTempConstr.UseVisualStyleBackColor = True
        Me.chkRandTempConstr.Visible = False
        '
        'frmEditCalendar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(729, 354)
        Me.Controls.Add(Me.chkRandTempConstr)
        Me.Controls.Add(Me.rdbWorkingDay)
        Me.Controls.Add(Me.rdbCalendarDay)
        Me.Controls.Add(Me.vsbTempCons)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.txtB)
        Me.Controls.Add(Me.txtG)
        Me.Controls.Add(Me.txtR)
        Me.Controls.Add(Me.txtA)
        Me.Controls.Add(Me.cmdLocate)
        Me.Controls.Add(Me.picMap)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.MonthCalendar1)
        Me.Controls.Add(Me.grpStandardCalendars)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(1)
        Me.Name = "frmEditCalendar"
        Me.Text = "Calendar"
        CType(Me.picMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpStandardCalendars As System.Windows.Forms.GroupBox
    Friend WithEvents rdbCalendarDay As System.Windows.Forms.RadioButton
    Friend WithEvents rdbWorkingDay As System.Windows.Forms.RadioButton
    Friend WithEvents MonthCalendar1 As System.Windows.Forms.MonthCalendar
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbConstraintType As System.Windows.Forms.ComboBox
    Friend WithEvents txtFirstDay As System.Windows.Forms.TextBox
End Class
