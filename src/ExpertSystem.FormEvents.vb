' Event handlers for the main ExpertSystem form, covering startup, layout, scrolling and shutdown.
' On load it reads 102 county records from CountyData.txt, then clicks the New or Open Project
' menu item according to StartAction. Shown allocates the COGO array and hides the data-entry
' controls. SizeChanged lays out the plot area, scroll bars and bottom-row buttons, then redraws
' the schedule or refits the plan view. The mouse wheel moves VScrollBar1 while a schedule is
' shown, and closing offers to save before the process ends.
Partial Public Class ExpertSystem
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Advances a month and year pair in place. February's length is reset only when the year rolls
    ''' over, using divisible-by-4 as the leap test. For example, month 12 of year 11 becomes month
    ''' 1 of year 12, and 12 / 4 = 3 exactly, so February gets 29 days.
    ''' </summary>
    Private Sub incrMonth(ByRef cMonth As Integer, ByRef cYear As Integer)
        cMonth = cMonth + 1
        If cMonth = 13 Then
            cMonth = 1
            cYear = cYear + 1
            If Int(cYear / 4) * 4 = cYear Then
                CalendarDaysPerMonth(2) = 29
            Else
                CalendarDaysPerMonth(2) = 28
            End If
        End If
    End Sub

    Private Sub ExpertSystem_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' offer the user an opportunity to save 
        ' whatever changes are made
        If MsgBox("Save Changes", MsgBoxStyle.YesNo, "Save") = MsgBoxResult.Yes Then
            If ProjectFileName <> "" Then
                Dim file As System.IO.FileStream
                Dim outFile As System.IO.StreamWriter
                ' FileMode.Create truncates an existing project file before SaveProject writes to
                ' it.
                file = New System.IO.FileStream(ProjectFileName, IO.FileMode.Create, _
                    IO.FileAccess.Write, IO.FileShare.None)
                outFile = New System.IO.StreamWriter(file)

                Call SaveProject(outFile)
            Else
                ' With no file name yet, the handler clicks the Save As menu item so that dialog
                ' picks the target.
                ProjectName = "NewProject"
                SaveProjectAsToolStripMenuItem.PerformClick()
            End If
        End If
        End
    End Sub

    Private Sub ExpertSystem_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Upon start up, do the following.
        Width = 1366
        Height = 700

        Dim file As System.IO.FileStream
        Dim inFile As System.IO.StreamReader
        Dim pth As String = "CountyData.txt"

        ' The file must hold 102 records of four lines each: name, district, X and Y. CInt throws
        ' on a coordinate line that is not numeric, and ReadLine returns Nothing once the file
        ' runs out.
        file = New System.IO.FileStream(pth, IO.FileMode.Open, _
            IO.FileAccess.Read, IO.FileShare.None)
        inFile = New System.IO.StreamReader(file)

        Dim x As Integer
        For x = 0 To 101
            CountyGeography(x).Name = inFile.ReadLine
            CountyGeography(x).District = Trim(inFile.ReadLine)
            CountyGeography(x).XC = CInt(inFile.ReadLine)
            CountyGeography(x).YC = CInt(inFile.ReadLine)
        Next
        inFile.Close()

        ' The county table is filled before any project action starts.
        If StartAction = "NewProject" Then
            NewProjectToolStripMenuItem.PerformClick()
        End If

        If StartAction = "OpenProject" Then
            OpenProjectToolStripMenuItem.PerformClick()

        End If

    End Sub

    Private Sub ExpertSystem_MouseWheel(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel

        ' Handles scroll wheel events after the schedule is instantiated
        If Schedule Then
            ' A positive Delta means the wheel rolled up, so the view scrolls up one row. The
            ' lower limit is the activity rows plus constraints plus 5, minus the bottom row of
            ' the window.
            If e.Delta > 0 Then
                If VScrollBar1.Value > 0 Then VScrollBar1.Value -= 1
            Else
                If VScrollBar1.Value < PlotPlan.numActivityRows + numPlotConstraints + 5 - Plan.WindowBottomRow Then VScrollBar1.Value += 1
            End If
        End If
    End Sub

    Private Sub ExpertSystem_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' COGO gets maxCOGOs slots, indexed 0 to maxCOGOs - 1.
        ReDim COGO(maxCOGOs - 1)
        ' This hides the text boxes used in Default Positions and Data Collection
        txtEasting.Visible = False
        txtElevation.Visible = False
        txtNorthing.Visible = False
        txtOffset.Visible = False
        txtStation100.Visible = False
        txtStationDec.Visible = False
        cmbPictFileName.Visible = False
        cmdMap.Visible = False
        If CashFlow Or MonoChrome Then Me.Text = "Construction Scheduling Expert System"
    End Sub

    Private Sub ExpertSystem_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' In schedule-scroll mode the plot leaves a margin for both scroll bars and the date
        ' labels; otherwise it takes more of the form.
        If SchdScroll Then
            picPlot.Width = Width - 45
            picPlot.Height = Height - 145
            VScrollBar1.Height = picPlot.Height
            VScrollBar1.Top = picPlot.Top
            VScrollBar1.Left = picPlot.Left + picPlot.Width
            HScrollBar1.Width = picPlot.Width
            HScrollBar1.Left = picPlot.Left
            HScrollBar1.Top = picPlot.Top + picPlot.Height

            cmdStartDate.Top = Me.Height - 90
            cmdStartDate.Left = 20
            cmdGenerateReport.Top = Me.Height - 90
            cmdGenerateReport.Left = Me.Width - cmdGenerateReport.Width - 40

            lblStartDate.Top = Me.Height - 85
            lblStartDate.Left = 130
            lblComplDate.Top = Me.Height - 85
            lblComplDate.Left = 220
            lblWorkingDays.Top = Me.Height - 85
            lblWorkingDays.Left = 420
            lblCalendarDays.Top = Me.Height - 85
            lblCalendarDays.Left = 620
        Else
            picPlot.Width = Me.Width - 25
            picPlot.Height = Me.Height - 125
        End If

        If Schedule Then RefreshSchedule()

        ' Every bottom-row control sits 90 pixels above the form's bottom edge, so they follow
        ' each resize.
        cmdZoomIn.Top = Me.Height - 90
        cmdZoomOut.Top = Me.Height - 90
        cmdFitView.Top = Me.Height - 90
        cmdZoomBox.Top = Me.Height - 90
        cmdPan.Top = Me.Height - 90
        cmbPictFileName.Top = Me.Height - 90
        cmdMap.Top = Me.Height - 90
        txtStation100.Top = Me.Height - 90
        txtStationDec.Top = Me.Height - 90
        txtOffset.Top = Me.Height - 90
        txtNorthing.Top = Me.Height - 90
        txtEasting.Top = Me.Height - 90
        cmdScale.Top = Me.Height - 90
        txtDist.Top = Me.Height - 90

        If ViewPlans Then
            FitView()
        End If
        ' Forces a repaint so the plot matches its new size.
        picPlot.Refresh()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub EarthworkToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EarthworkToolStripMenuItem.Click
        Dim frmcust As New frmEarthwork
        frmcust.Show()
    End Sub


    Private Sub NewProjectToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewProjectToolStripMenuItem.Click

        ' The flag is set before the dialog opens, so frmNewProject can tell a new project apart
        ' from an opened one.
        NewProject = True
        frmNewProject.Text = "New Project"
        frmNewProject.Show()

    End Sub


End Class
