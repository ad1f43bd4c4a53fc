Partial Class ExpertSystem
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenCOGOFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenDrawingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveProjectAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalendarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScheduleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GenerateReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlansToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenPlanMapsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlanViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EarthworkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TCM427ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DigitizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MultiStageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.txtStation100 = New System.Windows.Forms.TextBox()
        Me.txtStationDec = New System.Windows.Forms.TextBox()
        Me.txtOffset = New System.Windows.Forms.TextBox()
        Me.txtEasting = New System.Windows.Forms.TextBox()
        Me.txtNorthing = New System.Windows.Forms.TextBox()
        Me.txtElevation = New System.Windows.Forms.TextBox()
        Me.SaveFile = New System.Windows.Forms.SaveFileDialog()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.cmbPictFileName = New System.Windows.Forms.ComboBox()
        Me.cmdMap = New System.Windows.Forms.Button()
        Me.cmdScale = New System.Windows.Forms.Button()
        Me.txtDist = New System.Windows.Forms.TextBox()
        Me.cmdPan = New System.Windows.Forms.Button()
        Me.cmdZoomBox = New System.Windows.Forms.Button()
        Me.cmdFitView = New System.Windows.Forms.Button()
        Me.cmdZoomOut = New System.Windows.Forms.Button()
        Me.cmdZoomIn = New System.Windows.Forms.Button()
        Me.picPlot = New System.Windows.Forms.PictureBox()
        Me.lblComplDate = New System.Windows.Forms.Label()
        Me.lblWorkingDays = New System.Windows.Forms.Label()
        Me.lblCalendarDays = New System.Windows.Forms.Label()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.lblStartDate = New System.Windows.Forms.Label()
        Me.cmdStartDate = New System.Windows.Forms.Button()
        Me.grbMaster = New System.Windows.Forms.GroupBox()
        Me.cmdGenerateReport = New System.Windows.Forms.Button()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.picPlot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.ScheduleToolStripMenuItem, Me.DataToolStripMenuItem, Me.ViewToolStripMenuItem, Me.WindowToolStripMenuItem, Me.TCM427ToolStripMenuItem, Me.MultiStageToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1111, 26)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenCOGOFilesToolStripMenuItem, Me.OpenDrawingToolStripMenuItem, Me.NewProjectToolStripMenuItem, Me.OpenProjectToolStripMenuItem, Me.SaveProjectToolStripMenuItem, Me.SaveProjectAsToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(40, 22)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'OpenCOGOFilesToolStripMenuItem
        '
        Me.OpenCOGOFilesToolStripMenuItem.Name = "OpenCOGOFilesToolStripMenuItem"
        Me.OpenCOGOFilesToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.OpenCOGOFilesToolStripMenuItem.Text = "OpenCOGOFiles"
        Me.OpenCOGOFilesToolStripMenuItem.Visible = False
        '
        'OpenDrawingToolStripMenuItem
        '
        Me.OpenDrawingToolStripMenuItem.Name = "OpenDrawingToolStripMenuItem"
        Me.OpenDrawingToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.OpenDrawingToolStripMenuItem.Text = "OpenDrawing"
        Me.OpenDrawingToolStripMenuItem.Visible = False
        '
        'NewProjectToolStripMenuItem
        '
        Me.NewProjectToolStripMenuItem.Name = "NewProjectToolStripMenuItem"
        Me.NewProjectToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.NewProjectToolStripMenuItem.Text = "New Project"
        '
        'OpenProjectToolStripMenuItem
        '
        Me.OpenProjectToolStripMenuItem.Name = "OpenProjectToolStripMenuItem"
        Me.OpenProjectToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.OpenProjectToolStripMenuItem.Text = "Open Project"
        '
        'SaveProjectToolStripMenuItem
        '
        Me.SaveProjectToolStripMenuItem.Name = "SaveProjectToolStripMenuItem"
        Me.SaveProjectToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.SaveProjectToolStripMenuItem.Text = "Save Project"
        '
        'SaveProjectAsToolStripMenuItem
        '
        Me.SaveProjectAsToolStripMenuItem.Name = "SaveProjectAsToolStripMenuItem"
        Me.SaveProjectAsToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.SaveProjectAsToolStripMenuItem.Text = "Save Project As"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CalendarToolStripMenuItem, Me.ProjectInformationToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(43, 22)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'CalendarToolStripMenuItem
        '
        Me.CalendarToolStripMenuItem.Name = "CalendarToolStripMenuItem"
        Me.CalendarToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.CalendarToolStripMenuItem.Text = "Calendar"
        '
        'ProjectInformationToolStripMenuItem
        '
        Me.ProjectInformationToolStripMenuItem.Name = "ProjectInformationToolStripMenuItem"
        Me.ProjectInformationToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.ProjectInformationToolStripMenuItem.Text = "Project Information"
        '
        'ScheduleToolStripMenuItem
        '
        Me.ScheduleToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetupToolStripMenuItem, Me.RefreshToolStripMenuItem, Me.OpenToolStripMenuItem, Me.GenerateReportToolStripMenuItem})
        Me.ScheduleToolStripMenuItem.Name = "ScheduleToolStripMenuItem"
        Me.ScheduleToolStripMenuItem.Size = New System.Drawing.Size(77, 22)
        Me.ScheduleToolStripMenuItem.Text = "Schedule"
        '
        'SetupToolStripMenuItem
        '
        Me.SetupToolStripMenuItem.Name = "SetupToolStripMenuItem"
        Me.SetupToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.SetupToolStripMenuItem.Text = "Setup"
        Me.SetupToolStripMenuItem.Visible = False
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
        Me.RefreshToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.RefreshToolStripMenuItem.Text = "Refresh"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        Me.OpenToolStripMenuItem.Visible = False
        '
        'GenerateReportToolStripMenuItem
        '
        Me.GenerateReportToolStripMenuItem.Name = "GenerateReportToolStripMenuItem"
        Me.GenerateReportToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.GenerateReportToolStripMenuItem.Text = "Generate Report"
        Me.GenerateReportToolStripMenuItem.Visible = False
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlansToolStripMenuItem, Me.OpenPlanMapsToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(49, 22)
        Me.ViewToolStripMenuItem.Text = "View"
        Me.ViewToolStripMenuItem.Visible = False
        '
        'PlansToolStripMenuItem
        '
        Me.PlansToolStripMenuItem.Name = "PlansToolStripMenuItem"
        Me.PlansToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.PlansToolStripMenuItem.Text = "Plans"
        '
        'OpenPlanMapsToolStripMenuItem
        '
        Me.OpenPlanMapsToolStripMenuItem.Name = "OpenPlanMapsToolStripMenuItem"
        Me.OpenPlanMapsToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.OpenPlanMapsToolStripMenuItem.Text = "OpenPlanMaps"
        '
        'WindowToolStripMenuItem
        '
        Me.WindowToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlanViewToolStripMenuItem, Me.EarthworkToolStripMenuItem})
        Me.WindowToolStripMenuItem.Name = "WindowToolStripMenuItem"
        Me.WindowToolStripMenuItem.Size = New System.Drawing.Size(70, 22)
        Me.WindowToolStripMenuItem.Text = "Window"
        Me.WindowToolStripMenuItem.Visible = False
        '
        'PlanViewToolStripMenuItem
        '
        Me.PlanViewToolStripMenuItem.Name = "PlanViewToolStripMenuItem"
        Me.PlanViewToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.PlanViewToolStripMenuItem.Text = "PlanView"
        '
        'EarthworkToolStripMenuItem
        '
        Me.EarthworkToolStripMenuItem.Name = "EarthworkToolStripMenuItem"
        Me.EarthworkToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.EarthworkToolStripMenuItem.Text = "Earthwork"
        '
        'DataToolStripMenuItem
        '
        Me.DataToolStripMenuItem.Name = "DataToolStripMenuItem"
        Me.DataToolStripMenuItem.Size = New System.Drawing.Size(51, 22)
        Me.DataToolStripMenuItem.Text = "Data"
        Me.DataToolStripMenuItem.Visible = False
        '
        'TCM427ToolStripMenuItem
        '
        Me.TCM427ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DigitizeToolStripMenuItem})
        Me.TCM427ToolStripMenuItem.Name = "TCM427ToolStripMenuItem"
        Me.TCM427ToolStripMenuItem.Size = New System.Drawing.Size(75, 22)
        Me.TCM427ToolStripMenuItem.Text = "TCM427"
        Me.TCM427ToolStripMenuItem.Visible = False
        '
        'DigitizeToolStripMenuItem
        '
        Me.DigitizeToolStripMenuItem.Name = "DigitizeToolStripMenuItem"
        Me.DigitizeToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.DigitizeToolStripMenuItem.Text = "Digitize"
        '
        'MultiStageToolStripMenuItem
        '
        Me.MultiStageToolStripMenuItem.Name = "MultiStageToolStripMenuItem"
        Me.MultiStageToolStripMenuItem.Size = New System.Drawing.Size(86, 22)
        Me.MultiStageToolStripMenuItem.Text = "MultiStage"
        '
        'OpenFile
        '
        Me.OpenFile.FileName = "OpenFile"
        '
        'txtStation100
        '
        Me.txtStation100.Location = New System.Drawing.Point(417, 482)
        Me.txtStation100.Margin = New System.Windows.Forms.Padding(4)
        Me.txtStation100.Name = "txtStation100"
        Me.txtStation100.Size = New System.Drawing.Size(56, 22)
        Me.txtStation100.TabIndex = 7
        Me.txtStation100.Text = "0"
        Me.txtStation100.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtStationDec
        '
        Me.txtStationDec.Location = New System.Drawing.Point(481, 482)
        Me.txtStationDec.Margin = New System.Windows.Forms.Padding(4)
        Me.txtStationDec.Name = "txtStationDec"
        Me.txtStationDec.Size = New System.Drawing.Size(56, 22)
        Me.txtStationDec.TabIndex = 8
        Me.txtStationDec.Text = "0"
        Me.txtStationDec.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtOffset
        '
        Me.txtOffset.Location = New System.Drawing.Point(545, 482)
        Me.txtOffset.Margin = New System.Windows.Forms.Padding(4)
        Me.txtOffset.Name = "txtOffset"
        Me.txtOffset.Size = New System.Drawing.Size(56, 22)
        Me.txtOffset.TabIndex = 9
        Me.txtOffset.Text = "0"
        Me.txtOffset.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtEasting
        '
        Me.txtEasting.Location = New System.Drawing.Point(916, 482)
        Me.txtEasting.Margin = New System.Windows.Forms.Padding(4)
        Me.txtEasting.Name = "txtEasting"
        Me.txtEasting.Size = New System.Drawing.Size(81, 22)
        Me.txtEasting.TabIndex = 10
        Me.txtEasting.Text = "0"
        Me.txtEasting.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNorthing
        '
        Me.txtNorthing.Location = New System.Drawing.Point(824, 484)
        Me.txtNorthing.Margin = New System.Windows.Forms.Padding(4)
        Me.txtNorthing.Name = "txtNorthing"
        Me.txtNorthing.Size = New System.Drawing.Size(84, 22)
        Me.txtNorthing.TabIndex = 10
        Me.txtNorthing.Text = "0"
        Me.txtNorthing.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtElevation
        '
        Me.txtElevation.Location = New System.Drawing.Point(1031, 482)
        Me.txtElevation.Margin = New System.Windows.Forms.Padding(4)
        Me.txtElevation.Name = "txtElevation"
        Me.txtElevation.Size = New System.Drawing.Size(56, 22)
        Me.txtElevation.TabIndex = 11
        Me.txtElevation.Text = "0"
        Me.txtElevation.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Location = New System.Drawing.Point(3, 440)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(1084, 20)
        Me.HScrollBar1.TabIndex = 12
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Location = New System.Drawing.Point(1086, 34)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(20, 408)
        Me.VScrollBar1.TabIndex = 13
        '
        'cmbPictFileName
        '
        Me.cmbPictFileName.FormattingEnabled = True
        Me.cmbPictFileName.Location = New System.Drawing.Point(273, 482)
        Me.cmbPictFileName.Name = "cmbPictFileName"
        Me.cmbPictFileName.Size = New System.Drawing.Size(58, 24)
        Me.cmbPictFileName.TabIndex = 14
        '
        'cmdMap
        '
        Me.cmdMap.Location = New System.Drawing.Point(356, 475)
        Me.cmdMap.Name = "cmdMap"
        Me.cmdMap.Size = New System.Drawing.Size(54, 31)
        Me.cmdMap.TabIndex = 15
        Me.cmdMap.Text = "Map"
        Me.cmdMap.UseVisualStyleBackColor = True
        '
        'cmdScale
        '
        Me.cmdScale.Location = New System.Drawing.Point(630, 475)
        Me.cmdScale.Name = "cmdScale"
        Me.cmdScale.Size = New System.Drawing.Size(54, 31)
        Me.cmdScale.TabIndex = 16
        Me.cmdScale.Text = "Scale"
        Me.cmdScale.UseVisualStyleBackColor = True
        Me.cmdScale.Visible = False
        '
        'txtDist
        '
        Me.txtDist.Location = New System.Drawing.Point(691, 482)
        Me.txtDist.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDist.Name = "txtDist"
        Me.txtDist.Size = New System.Drawing.Size(84, 22)
        Me.txtDist.TabIndex = 17
        Me.txtDist.Text = "0"
        Me.txtDist.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtDist.Visible = False
        '
        'cmdPan
        '
        Me.cmdPan.Image = My.Resources.Resource1.Pan
        Me.cmdPan.Location = New System.Drawing.Point(195, 469)
        Me.cmdPan.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdPan.Name = "cmdPan"
        Me.cmdPan.Size = New System.Drawing.Size(40, 37)
        Me.cmdPan.TabIndex = 6
        Me.cmdPan.UseVisualStyleBackColor = True
        Me.cmdPan.Visible = False
        '
        'cmdZoomBox
        '
        Me.cmdZoomBox.Image = My.Resources.Resource1.BoxZoom
        Me.cmdZoomBox.Location = New System.Drawing.Point(147, 469)
        Me.cmdZoomBox.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdZoomBox.Name = "cmdZoomBox"
        Me.cmdZoomBox.Size = New System.Drawing.Size(40, 37)
        Me.cmdZoomBox.TabIndex = 5
        Me.cmdZoomBox.UseVisualStyleBackColor = True
        Me.cmdZoomBox.Visible = False
        '
        'cmdFitView
        '
        Me.cmdFitView.Image = My.Resources.Resource1.FitView
        Me.cmdFitView.Location = New System.Drawing.Point(99, 469)
        Me.cmdFitView.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdFitView.Name = "cmdFitView"
        Me.cmdFitView.Size = New System.Drawing.Size(40, 37)
        Me.cmdFitView.TabIndex = 4
        Me.cmdFitView.UseVisualStyleBackColor = True
        Me.cmdFitView.Visible = False
        '
        'cmdZoomOut
        '
        Me.cmdZoomOut.Image = My.Resources.Resource1.ZoomOutA
        Me.cmdZoomOut.Location = New System.Drawing.Point(51, 469)
        Me.cmdZoomOut.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdZoomOut.Name = "cmdZoomOut"
        Me.cmdZoomOut.Size = New System.Drawing.Size(40, 37)
        Me.cmdZoomOut.TabIndex = 3
        Me.cmdZoomOut.UseVisualStyleBackColor = True
        Me.cmdZoomOut.Visible = False
        '
        'cmdZoomIn
        '
        Me.cmdZoomIn.Image = My.Resources.Resource1.ZoomInA
        Me.cmdZoomIn.Location = New System.Drawing.Point(3, 469)
        Me.cmdZoomIn.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdZoomIn.Name = "cmdZoomIn"
        Me.cmdZoomIn.Size = New System.Drawing.Size(40, 37)
        Me.cmdZoomIn.TabIndex = 2
        Me.cmdZoomIn.UseVisualStyleBackColor = True
        Me.cmdZoomIn.Visible = False
        '
        'picPlot
        '
        Me.picPlot.BackColor = System.Drawing.Color.White
        Me.picPlot.Location = New System.Drawing.Point(3, 33)
        Me.picPlot.Margin = New System.Windows.Forms.Padding(4)
        Me.picPlot.Name = "picPlot"
        Me.picPlot.Size = New System.Drawing.Size(1084, 408)
        Me.picPlot.TabIndex = 0
        Me.picPlot.TabStop = False
        '
        'lblComplDate
        '
        Me.lblComplDate.AutoSize = True
        Me.lblComplDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComplDate.Location = New System.Drawing.Point(216, 520)
        Me.lblComplDate.Name = "lblComplDate"
        Me.lblComplDate.Size = New System.Drawing.Size(149, 24)
        Me.lblComplDate.TabIndex = 20
        Me.lblComplDate.Text = "Completion Date"
        Me.lblComplDate.Visible = False
        '
        'lblWorkingDays
        '
        Me.lblWorkingDays.AutoSize = True
        Me.lblWorkingDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWorkingDays.Location = New System.Drawing.Point(429, 520)
        Me.lblWorkingDays.Name = "lblWorkingDays"
        Me.lblWorkingDays.Size = New System.Drawing.Size(126, 24)
        Me.lblWorkingDays.TabIndex = 22
        Me.lblWorkingDays.Text = "Working Days"
        Me.lblWorkingDays.Visible = False
        '
        'lblCalendarDays
        '
        Me.lblCalendarDays.AutoSize = True
        Me.lblCalendarDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalendarDays.Location = New System.Drawing.Point(670, 520)
        Me.lblCalendarDays.Name = "lblCalendarDays"
        Me.lblCalendarDays.Size = New System.Drawing.Size(132, 24)
        Me.lblCalendarDays.TabIndex = 23
        Me.lblCalendarDays.Text = "Calendar Days"
        Me.lblCalendarDays.Visible = False
        '
        'lblStartDate
        '
        Me.lblStartDate.AutoSize = True
        Me.lblStartDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartDate.Location = New System.Drawing.Point(121, 520)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.Size = New System.Drawing.Size(89, 24)
        Me.lblStartDate.TabIndex = 18
        Me.lblStartDate.Text = "Start Date"
        Me.lblStartDate.Visible = False
        '
        'cmdStartDate
        '
        Me.cmdStartDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStartDate.Location = New System.Drawing.Point(12, 513)
        Me.cmdStartDate.Name = "cmdStartDate"
        Me.cmdStartDate.Size = New System.Drawing.Size(103, 31)
        Me.cmdStartDate.TabIndex = 24
        Me.cmdStartDate.Text = "Start Date"
        Me.cmdStartDate.UseVisualStyleBackColor = True
        Me.cmdStartDate.Visible = False
        '
        'grbMaster
        '
        Me.grbMaster.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grbMaster.Location = New System.Drawing.Point(877, 512)
        Me.grbMaster.Name = "grbMaster"
        Me.grbMaster.Size = New System.Drawing.Size(97, 31)
        Me.grbMaster.TabIndex = 25
        Me.grbMaster.TabStop = False
        Me.grbMaster.Text = "Master"
        Me.grbMaster.Visible = False
        '
        'cmdGenerateReport
        '
        Me.cmdGenerateReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGenerateReport.Location = New System.Drawing.Point(996, 516)
        Me.cmdGenerateReport.Name = "cmdGenerateReport"
        Me.cmdGenerateReport.Size = New System.Drawing.Size(103, 31)
        Me.cmdGenerateReport.TabIndex = 26
        Me.cmdGenerateReport.Text = "Report"
        Me.cmdGenerateReport.UseVisualStyleBackColor = True
        '
        'ExpertSystem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1111, 556)
        Me.Controls.Add(Me.cmdGenerateReport)
        Me.Controls.Add(Me.grbMaster)
        Me.Controls.Add(Me.cmdStartDate)
        Me.Controls.Add(Me.lblCalendarDays)
        Me.Controls.Add(Me.lblWorkingDays)
        Me.Controls.Add(Me.lblComplDate)
        Me.Controls.Add(Me.lblStartDate)
        Me.Controls.Add(Me.txtDist)
        Me.Controls.Add(Me.cmdScale)
        Me.Controls.Add(Me.cmdMap)
        Me.Controls.Add(Me.cmbPictFileName)
        Me.Controls.Add(Me.VScrollBar1)
        Me.Controls.Add(Me.HScrollBar1)
        Me.Controls.Add(Me.txtElevation)
        Me.Controls.Add(Me.txtNorthing)
        Me.Controls.Add(Me.txtEasting)
        Me.Controls.Add(Me.txtOffset)
        Me.Controls.Add(Me.txtStationDec)
        Me.Controls.Add(Me.txtStation100)
        Me.Controls.Add(Me.cmdPan)
        Me.Controls.Add(Me.cmdZoomBox)
        Me.Controls.Add(Me.cmdFitView)
        Me.Controls.Add(Me.cmdZoomOut)
        Me.Controls.Add(Me.cmdZoomIn)
        Me.Controls.Add(Me.picPlot)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "ExpertSystem"
        Me.Text = " Illinois Construction Scheduling Expert System"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.picPlot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
