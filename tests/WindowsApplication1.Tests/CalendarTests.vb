''' <summary>
''' Drives the calendar editor and the county map on a scheduled Resurfacing project, then checks
''' the schedule that results. Scheduled builds that project through the NewProjectTests helpers and
''' returns its ExpertSystem form. ExitTests uses it as well. Each fact opens the editor from the
''' Calendar menu, works its controls inside UI.Run, and saves and closes it. A second UI.Run then
''' checks the constraints and the workable days that the project's plan now holds. Rows and
''' SelectRow read the constraint list and select a row in it.
''' </summary>
Public Class CalendarTests
    ''' <summary>
    ''' Returns the constraint list's items as strings, in display order, so a row can be checked by
    ''' its index.
    ''' </summary>
    Private Shared Function Rows(ByVal cal As frmEditCalendar) As String()
        Return cal.lstConstraints.Items.Cast(Of String)().ToArray()
    End Function

    ''' <summary>
    ''' Sets the selected index and then raises Click. The form's click handling therefore sees the
    ''' new selection, and it fills the edit fields and the calendar from that row.
    ''' </summary>
    Private Shared Sub SelectRow(ByVal cal As frmEditCalendar, ByVal index As Integer)
        cal.lstConstraints.SelectedIndex = index
        Raise.Click(cal.lstConstraints)
    End Sub

    ''' <summary>
    ''' Letting date index 0, the Resurfacing template, and no save at OK. The ExpertSystem form is
    ''' read inside UI.Run because it lives on the UI thread.
    ''' </summary>
    Friend Shared Function Scheduled() As WindowsApplication1.ExpertSystem
        NewProjectTests.StartNewProject(0)
        NewProjectTests.ReviewAndAccept("Resurfacing")
        NewProjectTests.Schedule()
        Return UI.Run(Function() UI.Forms.ExpertSystem)
    End Function

    <Fact>
    Public Sub ConstraintsAreEditedAndSaveAndCloseMoveTheSchedule()
        Dim es = Scheduled()
        ' The finish date before any edit. It is the baseline for the later check that the closure
        ' pushes the finish out.
        Dim before = UI.Run(Function() es.SProj.FinishDate)
        UI.Run(Sub() es.CalendarToolStripMenuItem.PerformClick())
        UI.Pump()
        UI.Click("OK")
        UI.Run(Sub()
                   Dim cal = UI.Forms.frmEditCalendar
                   Dim listed = Rows(cal)
                   Assert.Equal(4, listed.Length)
                   Assert.StartsWith("Weekends-2 day", listed(0))
                   Assert.StartsWith("Holidays", listed(1))
                   Assert.StartsWith("Rain-BDE 66-2C", listed(2))
                   Assert.StartsWith("Winter Exclusion", listed(3))
                   ' A selected row fills the edit fields and shows its period on the calendar.
                   SelectRow(cal, 3)
                   Assert.Equal("Winter Exclusion", cal.cmbConstraintType.Text)
                   Assert.Equal("12/1", cal.txtFirstDay.Text)
                   Assert.Equal("4/30", cal.txtLastDay.Text)
                   Assert.True(cal.chkAllYears.Checked)
                   Assert.Equal("Delete", cal.cmdAddConstraint.Text)
                   ' December 1 through April 30 is 31 + 31 + 28 + 31 + 30 = 151 days, bolded on
                   ' every year's calendar.
                   Assert.Equal(151, cal.YearCalendar.AnnuallyBoldedDates.Length)
                   ' Add a one-time closure.
                   cal.cmbConstraintType.SelectedItem = "Permits"
                   ' Choosing another constraint type turns the button back from Delete to Add.
                   Assert.Equal("Add", cal.cmdAddConstraint.Text)
                   cal.txtConstraintName.Text = "Closure"
                   cal.chkAllYears.Checked = False
                   cal.txtFirstDay.Text = "5/3/2027"
                   cal.txtLastDay.Text = "5/21/2027"
                   cal.cmbActivity.Text = "All"
                   cal.cmdAddConstraint.PerformClick()
                   Assert.Equal(5, Rows(cal).Length)
                   ' Modify it.
                   SelectRow(cal, 4)
                   Assert.Equal("5/21/2027", cal.txtLastDay.Text)
                   ' 5/3 through 5/21 inclusive is 19 days, and they are bolded once, not
                   ' annually.
                   Assert.Equal(19, cal.YearCalendar.BoldedDates.Length)
                   cal.txtLastDay.Text = "5/28/2027"
                   ' Editing a field of a selected row turns the button into Modify.
                   Assert.Equal("Modify", cal.cmdAddConstraint.Text)
                   cal.cmdAddConstraint.PerformClick()
                   Assert.Contains("5/28/2027", Rows(cal)(4))
                   ' A second rain constraint is added with a warning, then deleted.
                   cal.cmbConstraintType.SelectedItem = "Rain-Historical"
                   cal.txtConstraintName.Text = "History"
                   cal.chkAllYears.Checked = True
                   cal.txtFirstDay.Text = "1/1"
                   cal.txtLastDay.Text = "12/31"
                   cal.cmdAddConstraint.PerformClick()
                   Assert.Equal(6, Rows(cal).Length)
                   ' Its year-less dates take one year, so the range does not end before it starts.
                   Assert.True(CDate(es.PlotConstraints(5).FirstDay) < CDate(es.PlotConstraints(5).LastDay))
                   ' Good Friday, two days before Easter Sunday (28 March 2027), is a holiday; a
                   ' year the Easter table does not hold has none.
                   Assert.True(cal.CheckHoliday(2027, 3, 26, 6))
                   ' The fourth argument follows Visual Basic's weekday numbering, with Sunday as
                   ' 1. Friday 26 March 2027 is 6, and the Saturday after it is 7.
                   Assert.False(cal.CheckHoliday(2027, 3, 27, 7))
                   Assert.False(cal.CheckHoliday(2050, 3, 31, 5))
                   ' Selecting the new row makes the button Delete, so the click below removes it
                   ' and the count drops back to 5.
                   SelectRow(cal, 5)
                   cal.cmdAddConstraint.PerformClick()
                   Assert.Equal(5, Rows(cal).Length)
                   cal.cmdSave.PerformClick()
                   cal.cmdClose.PerformClick()
               End Sub)
        UI.Run(Sub()
                   ' Nothing is left pending in UI after the save and the close.
                   Assert.Equal(0, UI.Pending())
                   Assert.Equal(5, es.SProj.ProjCalendar.numConstraints)
                   ' The closure runs 5/3 through 5/28, which is 26 days inclusive, so the finish
                   ' moves at least that far.
                   Assert.True(es.SProj.FinishDate >= before.AddDays(26))
                   ' Day index of 5/10/2027, a day inside the closure, counted from the plot
                   ' plan's start.
                   Dim closed = CInt(DateDiff(DateInterval.Day, es.PlotPlan.StartDate, #5/10/2027#))
                   For k = 0 To es.PlotPlan.numActivity - 1
                       Assert.False(es.PlotPlan.Activity(k).WorkableDay(closed))
                       ' No activity of one day or less may fall inside the 5/3 to 5/28 window.
                       Assert.False(es.PlotPlan.Activity(k).StartDate <= #5/28/2027# And es.PlotPlan.Activity(k).FinishDate >= #5/3/2027# And es.PlotPlan.Activity(k).Duration <= 1)
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub MapLocatesTheCountyAndTemperatureLimitsBlockColdDays()
        Dim es = Scheduled()
        UI.Run(Sub() es.CalendarToolStripMenuItem.PerformClick())
        UI.Pump()
        UI.Run(Sub()
                   Dim cal = UI.Forms.frmEditCalendar
                   cal.cmdToggleMap.PerformClick()
                   Assert.True(cal.picMap.Visible)
                   Assert.Equal("Calendar", cal.cmdToggleMap.Text)
                   Assert.True(es.SProj.ProjectLocated)
                   ' Set from the project's county before the map is clicked.
                   Assert.Equal(54, es.CountyNo)
                   Assert.Equal(es.CountyGeography(54).YC, CInt(es.SProj.ProjectLocation.Y))
                   Dim cal1 = es.SProj.ProjCalendar
                   Assert.True(cal1.MinTemps(10) < 32 And cal1.MinTemps(200) > 60)
                   Dim southern = cal1.MinTemps(10)
                   ' Locate, then a click further north gives a colder site.
                   cal.cmdLocate.PerformClick()
                   ' A left click at (20, 20) lands near the top of the map, above the county's
                   ' centre.
                   Raise.Invoke(cal.picMap, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 20, 20, 0))
                   Assert.True(es.SProj.ProjectLocation.Y < es.CountyGeography(54).YC)
                   Assert.True(es.SProj.ProjCalendar.MinTemps(10) < southern)
                   ' Add on the first temperature row adds its constraint to the list.
                   Dim count = cal.lstConstraints.Items.Count
                   ' The first temperature row's Add button is the visible Add button nearest the
                   ' top below the map's top edge.
                   Dim add = cal.Controls.OfType(Of Button)().Where(Function(b) b.Text = "Add" And b.Top > cal.picMap.Top And b.Visible).OrderBy(Function(b) b.Top).First()
                   add.PerformClick()
                   Assert.Equal(count + 1, cal.lstConstraints.Items.Count)
                   Assert.Equal("HMA Binder Course", es.PlotConstraints(count).Activity)
                   ' Back on the calendar, the temperature rows are released.
                   cal.cmdToggleMap.PerformClick()
                   ' Leaving the map disposes the dynamically created row controls, and not just
                   ' hides them.
                   Assert.True(add.IsDisposed)
                   cal.cmdSave.PerformClick()
                   cal.cmdClose.PerformClick()
               End Sub)
        UI.Run(Sub()
                   ' Activity 2 is HMA Binder Course, which the temperature constraint was added
                   ' for. Activity 1 is a milling activity without it.
                   Dim binder = es.PlotPlan.Activity(2), milling = es.PlotPlan.Activity(1)
                   Dim blocked = 0, open = 0
                   For d = 1 To 30
                       ' Day index of each day of November 2027 in the plot plan's day arrays.
                       Dim i = CInt(DateDiff(DateInterval.Day, es.PlotPlan.StartDate, DateSerial(2027, 11, d)))
                       If Not binder.WorkableDay(i) Then blocked += 1
                       If milling.WorkableDay(i) Then open += 1
                   Next
                   Assert.Equal(30, blocked)
                   Assert.True(open > 10)
               End Sub)
    End Sub

    <Fact>
    Public Sub AnActivityWithBothTemperatureLimitsShowsARowForEach()
        Dim est = IO.Path.Combine(IO.Path.GetTempPath(), "pcc.est")
        ' Template lines: contract, activity count, then for each activity its name and
        ' predecessor list, with "0" for none.
        IO.File.WriteAllLines(est, {"C-8", "1", "Portland Cement Concrete Pavement", "0"})
        NewProjectTests.StartNewProject(0)
        UI.Enter(est, "Open")
        NewProjectTests.ReviewAndAccept("Saved Template")
        NewProjectTests.Schedule()
        Dim es = UI.Run(Function() UI.Forms.ExpertSystem)
        UI.Run(Sub() es.CalendarToolStripMenuItem.PerformClick())
        UI.Pump()
        UI.Run(Sub()
                   Dim cal = UI.Forms.frmEditCalendar
                   cal.cmdToggleMap.PerformClick()
                   ' The limit text boxes are 30 pixels wide and right of the map's left edge.
                   ' Ordered top to bottom, they hold the low limit and then the high limit.
                   Dim limits = cal.Controls.OfType(Of TextBox)().Where(Function(b) b.Width = 30 And b.Left > cal.picMap.Left).OrderBy(Function(b) b.Top).Select(Function(b) b.Text).ToArray()
                   Assert.Equal({"40", "90"}, limits)
               End Sub)
    End Sub
End Class
