''' <summary>
''' Works the schedule view of a Reconstruction project: scrolling, master drill-down, crew details,
''' lag edits and a new start date. The shared es field is set by Reconstruction, so each fact calls
''' it before Column reads the buttons. Column finds a column's row buttons by their left edge on
''' picPlot. Queued answers through UI.Enter and UI.Click come before the action that asks for them.
''' </summary>
Public Class ScheduleViewTests
    Private Shared es As WindowsApplication1.ExpertSystem

    ''' <summary>The schedule's buttons in one column (0 number, 1 activity, 3 predecessors), top to bottom.</summary>
    Private Shared Function Column(ByVal index As Integer) As Button()
        ' The left edge is the border, plus the widths of the columns before this one, plus 1.
        ' Column 1 starts at Border + colWidth(0) + 1. Buttons at or above 60 pixels are left out.
        Dim left = es.Plan.Border + Enumerable.Range(0, index).Sum(Function(c) es.Plan.colWidth(c)) + 1
        Return es.picPlot.Controls.OfType(Of Button)().Where(Function(b) b.Left = left And b.Top > 60).OrderBy(Function(b) b.Top).ToArray()
    End Function

    Private Shared Sub Reconstruction()
        NewProjectTests.StartNewProject(0)
        NewProjectTests.ReviewAndAccept("Reconstruction")
        UI.Enter("2")
        NewProjectTests.Schedule()
        es = UI.Run(Function() UI.Forms.ExpertSystem)
    End Sub

    <Fact>
    Public Sub RefreshScrollBarsAndWheelMoveTheRowsShown()
        Reconstruction()
        UI.Run(Sub()
                   es.RefreshToolStripMenuItem.PerformClick()
                   Assert.Equal("Mobilization", Column(1)(0).Text)
                   ' A scroll value of 2 puts the third activity at the top. Its name is cut to
                   ' "Earth Excava".
                   es.VScrollBar1.Value = 2
                   Assert.Equal("Earth Excava", Column(1)(0).Text)
                   es.VScrollBar1.Value = 0
                   ' A wheel delta of -120 scrolls down one row, and +120 scrolls back.
                   Raise.Invoke(es, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 5, 5, -120))
                   Assert.Equal(1, es.VScrollBar1.Value)
                   Assert.Equal("Tree Removal", Column(1)(0).Text)
                   Raise.Invoke(es, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 5, 5, 120))
                   Assert.Equal(0, es.VScrollBar1.Value)
                   ' Working days to a date, as the Working Day calendar heads its columns: the
                   ' start month from the 20th, whole months between, the end month from the 1st.
                   Dim w = IO.File.ReadAllLines("MonthlyDays.dat").Select(Function(l) CInt(l.Split(","c)(0))).ToArray()
                   ' April 20 through 30 is 11 of April's 30 days.
                   Dim april = Math.Round(11 * w(3) / 30)
                   ' Plus May 1 through 5, which is 5 of 31 days.
                   Assert.Equal(CInt(april + Math.Round(5 * w(4) / 31)), es.CalendarToWorkingDay(#5/5/2027#, #4/20/2027#))
                   ' To 3/10/2028: the April part, all of May through December, January and
                   ' February, and 10 of March's 31 days.
                   Assert.Equal(CInt(april + w.Skip(4).Sum() + w(0) + w(1) + Math.Round(10 * w(2) / 31)), es.CalendarToWorkingDay(#3/10/2028#, #4/20/2027#))
               End Sub)
    End Sub

    <Fact>
    Public Sub MasterRowsDrillDownAndBackUp()
        Reconstruction()
        ' The project finish before drilling down. It must not change.
        Dim projectFinish = UI.Run(Function() es.SProj.FinishDate)
        ' The master's own calendar opens; Close saves it.
        UI.WhenForm(Function(f) TypeOf f Is frmEditCalendar, Sub(f) CType(f, frmEditCalendar).cmdClose.PerformClick())
        UI.Click("Yes")
        UI.Run(Sub()
                   ' Row 3 is the master's row, and its activity button reads Master.
                   Dim master = Column(1)(3)
                   Assert.Equal("Master", master.Text)
                   Raise.MouseDown(master)
               End Sub)
        ' Lets the master calendar editor open and be closed before the sub-schedule is checked.
        UI.Pump(2000)
        UI.Run(Sub()
                   ' The sub-schedule starts with its master, and the project keeps its finish.
                   Assert.Equal(0, UI.Pending())
                   ' The sub-schedule starts the master's early start in days after the plan's
                   ' start.
                   Assert.Equal(DateAdd(DateInterval.Day, es.Plan.Activity(3).ES, es.Plan.StartDate), es.PlotPlan.StartDate)
                   Assert.True(es.PlotPlan.FinishDate > es.PlotPlan.StartDate)
                   Assert.Equal(projectFinish, es.SProj.FinishDate)
                   Assert.Equal(1, es.CurrentLevel)
                   Assert.Equal(4, es.PlotPlan.numActivity)
                   Assert.Equal("Pipe Culverts", es.PlotPlan.Activity(2).Name)
                   ' In the sub-schedule, the first row is the Master button that goes back up.
                   Dim up = Column(1)(0)
                   Assert.Equal("Master", up.Text)
                   Dim subFinish = es.PlotPlan.FinishDate
                   Raise.MouseDown(up)
                   Assert.Equal(0, es.CurrentLevel)
                   Assert.Equal(8, es.PlotPlan.numActivity)
                   ' Going up copies the sub-schedule's finish to the master and to its activity.
                   Assert.Equal(subFinish, es.Plan.Activity(3).Master.FinishDate)
                   Assert.Equal(subFinish, es.Plan.Activity(3).FinishDate)
                   ' Hovering over a master shows its sub-schedule.
                   Raise.Invoke(Column(1)(3), "OnMouseHover", EventArgs.Empty)
                   Assert.True(es.grbMaster.Visible)
                   Assert.Contains("Pipe Culverts", es.grbMaster.Controls.OfType(Of Label)().Select(Function(l) l.Text))
               End Sub)
    End Sub

    <Fact>
    Public Sub CrewButtonOpensTheCrewDetails()
        Reconstruction()
        UI.Run(Sub()
                   ' Row 2 is Earth Excavation. Its crew number is 2.
                   Raise.MouseDown(Column(1)(2))
                   Dim crew = NewProjectTests.Open(Of WindowsApplication1.CrewActivities)()
                   Assert.Equal("Earth Excavation", crew.Text)
                   Assert.Equal(2, crew.CrewNo)
                   Assert.Contains("500 to 1500 cubic yard/day", crew.lblDetails.Text)
                   Assert.Contains("Duration: " & es.PlotPlan.Activity(2).Duration & " days", crew.lblDetails.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub StartToStartLagAndStartDateReschedule()
        Reconstruction()
        ' The new lag, queued for the prompt that clicking the lag button raises.
        UI.Enter("8")
        UI.Run(Sub()
                   Dim lag = Column(3)(4)
                   ' A start-to-start link to activity 3 with a lag of 5.
                   Assert.Equal("3SS5", lag.Text)
                   Assert.True(lag.Enabled)
                   Dim start = es.PlotPlan.Activity(4).ES
                   Raise.MouseDown(lag)
                   Assert.True(es.PlotPlan.Activity(4).ES > start)
                   Assert.Equal("3SS+8", es.PlotPlan.Activity(4).PredString)
                   Assert.Equal(8, es.PlotPlan.Activity(4).Predecessors(0).Lag)
               End Sub)
        Dim before = UI.Run(Function() es.SProj.FinishDate)
        ' The new start date, queued for the prompt from cmdStartDate.
        UI.Enter("4/5/2027")
        UI.Run(Sub() es.cmdStartDate.PerformClick())
        UI.Run(Sub()
                   Assert.Equal(0, UI.Pending())
                   Assert.Equal(#4/5/2027#, es.SProj.StartDate)
                   ' Rescheduling moves the master's own start to the new project start plus its
                   ' early start.
                   Assert.Equal(DateAdd(DateInterval.Day, es.Plan.Activity(3).ES, #4/5/2027#), es.Plan.Activity(3).Master.StartDate)
                   Assert.Equal("SProj", es.CurrentCalendar)
                   Assert.False(es.AutoUpdate)
                   ' Moving the start two weeks earlier does not bring the finish before the
                   ' earlier one.
                   Assert.True(es.SProj.FinishDate >= before)
               End Sub)
    End Sub
End Class
