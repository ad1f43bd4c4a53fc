<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProject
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbStageNo = New System.Windows.Forms.ComboBox()
        Me.cmdAddStage = New System.Windows.Forms.Button()
        Me.cmdAddSubStage = New System.Windows.Forms.Button()
        Me.cmbSubStageNo = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbTemplate = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.MonthCalendar1 = New System.Windows.Forms.MonthCalendar()
        Me.cmdStartCalendar = New System.Windows.Forms.Button()
        Me.txtStartDate = New System.Windows.Forms.TextBox()
        Me.txtFinishDate = New System.Windows.Forms.TextBox()
        Me.cmdFinishCalendar = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbProjectType = New System.Windows.Forms.ComboBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdSaveProject = New System.Windows.Forms.Button()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmdStageStartCalendar = New System.Windows.Forms.Button()
        Me.txtStageStartDate = New System.Windows.Forms.TextBox()
        Me.txtStageFinishDate = New System.Windows.Forms.TextBox()
        Me.cmdStageFinishCalendar = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmbCalType = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(419, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Stage"
        '
        'cmbStageNo
        '
        Me.cmbStageNo.FormattingEnabled = True
        Me.cmbStageNo.Location = New System.Drawing.Point(470, 42)
        Me.cmbStageNo.Name = "cmbStageNo"
        Me.cmbStageNo.Size = New System.Drawing.Size(65, 24)
        Me.cmbStageNo.TabIndex = 1
        '
        'cmdAddStage
        '
        Me.cmdAddStage.Location = New System.Drawing.Point(541, 43)
        Me.cmdAddStage.Name = "cmdAddStage"
        Me.cmdAddStage.Size = New System.Drawing.Size(52, 24)
        Me.cmdAddStage.TabIndex = 2
        Me.cmdAddStage.Text = "Add"
        Me.cmdAddStage.UseVisualStyleBackColor = True
        '
        'cmdAddSubStage
        '
        Me.cmdAddSubStage.Location = New System.Drawing.Point(918, 632)
        Me.cmdAddSubStage.Name = "cmdAddSubStage"
        Me.cmdAddSubStage.Size = New System.Drawing.Size(52, 24)
        Me.cmdAddSubStage.TabIndex = 5
        Me.cmdAddSubStage.Text = "Add"
        Me.cmdAddSubStage.UseVisualStyleBackColor = True
        Me.cmdAddSubStage.Visible = False
        '
        'cmbSubStageNo
        '
        Me.cmbSubStageNo.FormattingEnabled = True
        Me.cmbSubStageNo.Location = New System.Drawing.Point(847, 632)
        Me.cmbSubStageNo.Name = "cmbSubStageNo"
        Me.cmbSubStageNo.Size = New System.Drawing.Size(65, 24)
        Me.cmbSubStageNo.TabIndex = 4
        Me.cmbSubStageNo.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(773, 636)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 17)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "subStage"
        Me.Label2.Visible = False
        '
        'cmbTemplate
        '
        Me.cmbTemplate.FormattingEnabled = True
        Me.cmbTemplate.Location = New System.Drawing.Point(1064, 632)
        Me.cmbTemplate.Name = "cmbTemplate"
        Me.cmbTemplate.Size = New System.Drawing.Size(126, 24)
        Me.cmbTemplate.TabIndex = 7
        Me.cmbTemplate.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(991, 639)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 17)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Template"
        Me.Label3.Visible = False
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(706, 635)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(52, 24)
        Me.cmdSave.TabIndex = 8
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        Me.cmdSave.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 17)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Name"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 41)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 17)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Start Date"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 73)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(79, 17)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Finish Date"
        '
        'MonthCalendar1
        '
        Me.MonthCalendar1.Location = New System.Drawing.Point(18, 446)
        Me.MonthCalendar1.Name = "MonthCalendar1"
        Me.MonthCalendar1.TabIndex = 12
        Me.MonthCalendar1.Visible = False
        '
        'cmdStartCalendar
        '
        Me.cmdStartCalendar.Location = New System.Drawing.Point(200, 35)
        Me.cmdStartCalendar.Name = "cmdStartCalendar"
        Me.cmdStartCalendar.Size = New System.Drawing.Size(30, 28)
        Me.cmdStartCalendar.TabIndex = 13
        Me.cmdStartCalendar.Text = "C"
        Me.cmdStartCalendar.UseVisualStyleBackColor = True
        '
        'txtStartDate
        '
        Me.txtStartDate.Location = New System.Drawing.Point(94, 40)
        Me.txtStartDate.Name = "txtStartDate"
        Me.txtStartDate.Size = New System.Drawing.Size(94, 22)
        Me.txtStartDate.TabIndex = 14
        '
        'txtFinishDate
        '
        Me.txtFinishDate.Location = New System.Drawing.Point(94, 68)
        Me.txtFinishDate.Name = "txtFinishDate"
        Me.txtFinishDate.Size = New System.Drawing.Size(94, 22)
        Me.txtFinishDate.TabIndex = 15
        '
        'cmdFinishCalendar
        '
        Me.cmdFinishCalendar.Location = New System.Drawing.Point(200, 69)
        Me.cmdFinishCalendar.Name = "cmdFinishCalendar"
        Me.cmdFinishCalendar.Size = New System.Drawing.Size(30, 28)
        Me.cmdFinishCalendar.TabIndex = 16
        Me.cmdFinishCalendar.Text = "C"
        Me.cmdFinishCalendar.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 117)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 17)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Project Type"
        '
        'cmbProjectType
        '
        Me.cmbProjectType.FormattingEnabled = True
        Me.cmbProjectType.Location = New System.Drawing.Point(106, 117)
        Me.cmbProjectType.Name = "cmbProjectType"
        Me.cmbProjectType.Size = New System.Drawing.Size(136, 24)
        Me.cmbProjectType.TabIndex = 18
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(94, 9)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(295, 22)
        Me.txtName.TabIndex = 19
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(538, 9)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(52, 24)
        Me.cmdOK.TabIndex = 20
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdSaveProject
        '
        Me.cmdSaveProject.Enabled = False
        Me.cmdSaveProject.Location = New System.Drawing.Point(422, 9)
        Me.cmdSaveProject.Name = "cmdSaveProject"
        Me.cmdSaveProject.Size = New System.Drawing.Size(52, 24)
        Me.cmdSaveProject.TabIndex = 21
        Me.cmdSaveProject.Text = "Save"
        Me.cmdSaveProject.UseVisualStyleBackColor = True
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(480, 9)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(52, 24)
        Me.cmdApply.TabIndex = 22
        Me.cmdApply.Text = "Apply"
        Me.cmdApply.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(388, 85)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 17)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Start Date"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(388, 117)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(79, 17)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "Finish Date"
        '
        'cmdStageStartCalendar
        '
        Me.cmdStageStartCalendar.Location = New System.Drawing.Point(576, 79)
        Me.cmdStageStartCalendar.Name = "cmdStageStartCalendar"
        Me.cmdStageStartCalendar.Size = New System.Drawing.Size(30, 28)
        Me.cmdStageStartCalendar.TabIndex = 13
        Me.cmdStageStartCalendar.Text = "C"
        Me.cmdStageStartCalendar.UseVisualStyleBackColor = True
        '
        'txtStageStartDate
        '
        Me.txtStageStartDate.Location = New System.Drawing.Point(470, 84)
        Me.txtStageStartDate.Name = "txtStageStartDate"
        Me.txtStageStartDate.Size = New System.Drawing.Size(94, 22)
        Me.txtStageStartDate.TabIndex = 14
        '
        'txtStageFinishDate
        '
        Me.txtStageFinishDate.Location = New System.Drawing.Point(470, 112)
        Me.txtStageFinishDate.Name = "txtStageFinishDate"
        Me.txtStageFinishDate.Size = New System.Drawing.Size(94, 22)
        Me.txtStageFinishDate.TabIndex = 15
        '
        'cmdStageFinishCalendar
        '
        Me.cmdStageFinishCalendar.Location = New System.Drawing.Point(576, 113)
        Me.cmdStageFinishCalendar.Name = "cmdStageFinishCalendar"
        Me.cmdStageFinishCalendar.Size = New System.Drawing.Size(30, 28)
        Me.cmdStageFinishCalendar.TabIndex = 16
        Me.cmdStageFinishCalendar.Text = "C"
        Me.cmdStageFinishCalendar.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(675, 12)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(101, 17)
        Me.Label10.TabIndex = 23
        Me.Label10.Text = "Calendar Type"
        '
        'cmbCalType
        '
        Me.cmbCalType.FormattingEnabled = True
        Me.cmbCalType.Location = New System.Drawing.Point(793, 10)
        Me.cmbCalType.Name = "cmbCalType"
        Me.cmbCalType.Size = New System.Drawing.Size(136, 24)
        Me.cmbCalType.TabIndex = 24
        '
        'frmProject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1221, 692)
        Me.Controls.Add(Me.cmbCalType)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmdSaveProject)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.cmbProjectType)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cmdStageFinishCalendar)
        Me.Controls.Add(Me.cmdFinishCalendar)
        Me.Controls.Add(Me.txtStageFinishDate)
        Me.Controls.Add(Me.txtStageStartDate)
        Me.Controls.Add(Me.txtFinishDate)
        Me.Controls.Add(Me.cmdStageStartCalendar)
        Me.Controls.Add(Me.txtStartDate)
        Me.Controls.Add(Me.cmdStartCalendar)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.MonthCalendar1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmbTemplate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdAddSubStage)
        Me.Controls.Add(Me.cmbSubStageNo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdAddStage)
        Me.Controls.Add(Me.cmbStageNo)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmProject"
        Me.Text = "Expert System Schedule Setup"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbStageNo As System.Windows.Forms.ComboBox
    Friend WithEvents cmdAddStage As System.Windows.Forms.Button
    Friend WithEvents cmdAddSubStage As System.Windows.Forms.Button
    Friend WithEvents cmbSubStageNo As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents MonthCalendar1 As System.Windows.Forms.MonthCalendar
    Friend WithEvents cmdStartCalendar As System.Windows.Forms.Button
    Friend WithEvents txtStartDate As System.Windows.Forms.TextBox
    Friend WithEvents txtFinishDate As System.Windows.Forms.TextBox
    Friend WithEvents cmdFinishCalendar As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbProjectType As System.Windows.Forms.ComboBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdSaveProject As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmdStageStartCalendar As System.Windows.Forms.Button
    Friend WithEvents txtStageStartDate As System.Windows.Forms.TextBox
    Friend WithEvents txtStageFinishDate As System.Windows.Forms.TextBox
    Friend WithEvents cmdStageFinishCalendar As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbCalType As System.Windows.Forms.ComboBox
End Class
