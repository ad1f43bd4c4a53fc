' Lays out and runs a form for editing the project's calendar and its constraints. On load it
' records font heights, then sizes and places the controls from them through adjustSizes, and
' redoes that layout with one less month row of calendar height when the form is taller than the
' screen's working area. It then places the year calendar below the constraint group and sets the
' constraint list's column widths. State is shared through ExpertSystem: the project calendar
' settings seed the radio buttons and checkbox, and CalendarOpen is set during load and cleared on
' close. Closing with Changed set offers to save through SaveCalendar, and auto-update or
' cash-flow runs save and close during load.
Partial Public Class frmEditCalendar
    Inherits System.Windows.Forms.Form

    Private Sub frmEditCalendar_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Changed = True Then
            ' With only Yes and No offered, the close cannot be cancelled here, and No closes
            ' without saving.
            If MsgBox("Save Changes", vbYesNo, "Save") = vbYes Then
                SaveCalendar(ExpertSystem.SProj, ExpertSystem.PlotPlan, ExpertSystem.Plan, ExpertSystem.PlotConstraints, ExpertSystem.numPlotConstraints)
            End If
        End If
        ' This is cleared whether or not the user chose to save.
        ExpertSystem.CalendarOpen = False
    End Sub

    Private Sub frmEditCalendar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Clears all 101 entries, indexes 0 through 100.
        For i = 0 To 100
            TypeDupl(i) = 0
        Next
        WWidth = My.Computer.Screen.WorkingArea.Size.Width
        WHeight = My.Computer.Screen.WorkingArea.Size.Height
        Dim pos As Integer
        pos = Label1.Font.Height
        Me.Width = 1125
        frmFontHeight = Me.FontHeight
        ssFont11Height = cmdAddConstraint.Font.Height
        courFont11Height = lstConstraints.Font.Height
        adjustSizes()
        ' The second pass only redoes the full layout because firstTime is set again, since
        ' adjustSizes clears it on every call.
        If Me.Height > WHeight Then
            calRows = 2
            firstTime = True
            adjustSizes()
        End If
        ' Taken after any two-row refit, so this is the fitted height.
        minHeight = Me.Height

        Me.Controls.Add(YearCalendar)
        YearCalendar.TodayDate = ExpertSystem.SProj.StartDate
        YearCalendar.ShowToday = False
        Dim p As Point
        p.X = 12
        p.Y = GroupBox1.Height + 10
        ' This location replaces the top that adjustSizes gave the calendar, so the calendar sits
        ' 10 below the group box rather than 60.
        YearCalendar.Location = p
        AddHandler YearCalendar.DateSelected, AddressOf YearCalendar_DateSelected

        'Show if Working Day or Calendar Day is Current Standard Calendar
        If ExpertSystem.SProj.ProjCalendar.Standard <> "" Then
            ' Only these two exact strings pick a button, and any other value leaves both radio
            ' buttons as they are.
            If ExpertSystem.SProj.ProjCalendar.Standard = "Working Day" Then rdbWorkingDay.Checked = True
            If ExpertSystem.SProj.ProjCalendar.Standard = "Calendar Day" Then rdbCalendarDay.Checked = True
        End If
        chkRandTempConstr.Checked = ExpertSystem.SProj.ProjCalendar.RandTempConstr
        ' Centres the button horizontally under the map.
        cmdLocate.Left = picMap.Left + picMap.Width / 2 - cmdLocate.Width / 2
        LoadDefaults()

        ' Recomputed from the calendar's final position, so this replaces the height that
        ' adjustSizes set.
        Me.Height = YearCalendar.Top + YearCalendar.Height + 30 + cmdSave.Height
        picMap.Height = Me.Height - picMap.Top - 60 - cmdLocate.Height

        ' These are column widths in characters. With a list width of 800, aaa = 1,
        ' courFont11Height = 16 and sizeAdjust = 1: blockWidth = 200, columns 0 and 1 get
        ' (200-2)/16 = 12, raised to 20 so that type names stay whole, and columns 2 and 3 get
        ' (100-2)/16 = 6, raised to 10 so that a whole date fits. aaa and sizeAdjust must be
        ' nonzero.
        blockWidth = lstConstraints.Width / 4
        newCCW(0) = Math.Max(20, (blockWidth - 2 * aaa) / (courFont11Height / sizeAdjust * aaa)) ' whole type names, as Winter Exclusion
        newCCW(1) = newCCW(0)
        newCCW(2) = Math.Max(10, (blockWidth / 2 - 2 * aaa) / (courFont11Height / sizeAdjust * aaa)) ' a whole date, as 10/15/2025
        newCCW(3) = newCCW(2)

        ' The list is only redrawn when it already holds items.
        If lstConstraints.Items.Count > 0 Then RefreshConstraints(ExpertSystem.PlotConstraints)
        If ExpertSystem.PlotCalendarDefined = True Then InitialSave = True
        calStageNo = ExpertSystem.StageNo

        ' In auto-update or cash-flow runs, the form saves and closes itself without user input.
        ' The handlers are called directly, since PerformClick does nothing before the form shows.
        ExpertSystem.CalendarOpen = True
        If ExpertSystem.AutoUpdate Or ExpertSystem.CashFlow Then
            ' Save runs before close, so the calendar is stored before cmdClose_Click does
            ' anything.
            cmdSave_Click(cmdSave, EventArgs.Empty)
            cmdClose_Click(cmdClose, EventArgs.Empty)
        End If
    End Sub

    Private Sub adjustSizes()
        Dim ht As Integer
        ' The full layout runs only while firstTime is set, and later calls skip to the three
        ' placements at the end.
        If firstTime = True Then
            ht = 9 + ssFont11Height
            chkAllYears.Height = ht
            Label1.Height = ht
            Label2.Height = ht
            Label4.Height = ht
            Label5.Height = ht
            Label6.Height = ht
            Label7.Height = ht
            cmbActivity.Height = ht
            cmbConstraintType.Height = ht
            txtConstraintName.Height = ht
            txtFirstDay.Height = ht
            txtLastDay.Height = ht
            ' The constraint list is five control heights tall.
            lstConstraints.Height = ht * 5
            ht = 9 + ssFont11Height
            cmdAddConstraint.Height = ht
            cmdClose.Height = ht
            cmdLocate.Height = ht
            cmdSave.Height = ht
            chkRandTempConstr.Height = ht
            cmdToggleMap.Height = ht
            ' Widths scale with font height, so with ssFont11Height at 16 the add button is 96
            ' wide and the checkbox 336.
            cmdAddConstraint.Width = ssFont11Height * 6
            cmdClose.Width = ssFont11Height * 4
            cmdLocate.Width = ssFont11Height * 6
            cmdSave.Width = ssFont11Height * 4
            chkRandTempConstr.Width = ssFont11Height * 21
            cmdToggleMap.Width = ssFont11Height * 6
            Label1.Top = 21 * ssFont11Height / sizeAdjust
            Label4.Top = Label1.Top
            Label5.Top = Label1.Top
            Label6.Top = Label1.Top
            Label7.Top = Label1.Top
            ' The list's 800 units match the field offsets below at 200, 400, 500 and 600, so with
            ' ssFont11Height equal to sizeAdjust the fields start at 205, 405, 505 and 605.
            lstConstraints.Width = 800 * ssFont11Height / sizeAdjust
            ' The button goes beside the widened list first, as at the end below.
            cmdToggleMap.Left = lstConstraints.Width + 21
            GroupBox1.Width = cmdToggleMap.Left + cmdToggleMap.Width + 40
            GroupBox1.Height = lstConstraints.Top + lstConstraints.Height + 10
            cmbConstraintType.Top = Label1.Top + Label1.Height + 2
            txtConstraintName.Top = cmbConstraintType.Top
            txtFirstDay.Top = cmbConstraintType.Top
            txtLastDay.Top = cmbConstraintType.Top
            cmbActivity.Top = cmbConstraintType.Top
            chkAllYears.Top = cmbConstraintType.Top
            lstConstraints.Top = cmbConstraintType.Top + cmbConstraintType.Height + 2
            ' Again, now that the list has moved.
            GroupBox1.Height = lstConstraints.Top + lstConstraints.Height + 10
            cmdAddConstraint.Top = lstConstraints.Top
            cmdToggleMap.Top = lstConstraints.Top + lstConstraints.Height - cmdToggleMap.Height
            Label5.Left = 200 * ssFont11Height / sizeAdjust + 5
            txtConstraintName.Left = Label5.Left
            Label6.Left = 400 * ssFont11Height / sizeAdjust + 5
            txtFirstDay.Left = Label6.Left
            Label7.Left = 500 * ssFont11Height / sizeAdjust + 5
            txtLastDay.Left = Label7.Left
            Label1.Left = 600 * ssFont11Height / sizeAdjust + 5
            cmbActivity.Left = Label1.Left
            Me.Width = GroupBox1.Left + GroupBox1.Width + 25
            ' Keeps the form at least 240 wider than the scaled calendar, even when the group box
            ' is narrower.
            If Me.Width < YearCalendar.Width * ssFont11Height / sizeAdjust + 240 Then Me.Width = YearCalendar.Width * ssFont11Height / sizeAdjust + 240
            'Calendar
            YearCalendar.Top = GroupBox1.Top + GroupBox1.Height + 60
            picMap.Top = YearCalendar.Top - 40
            ' Each month row below three is taken off, so with calRows at 2 and a month height of
            ' 160, the form is 160 shorter.
            Me.Height = YearCalendar.Top + YearCalendar.Height - (3 - calRows) * YearCalendar.SingleMonthSize.Height + 30 + cmdSave.Height
            picMap.Height = Me.Height - picMap.Top - 60 - cmdLocate.Height
            ' The bottom row of controls sits 50 above the form's bottom edge.
            cmdSave.Top = Me.Height - cmdSave.Height - 50
            cmdClose.Top = Me.Height - cmdClose.Height - 50
            cmdLocate.Top = Me.Height - cmdLocate.Height - 50
            chkRandTempConstr.Top = Me.Height - chkRandTempConstr.Height - 50
            ' Save starts at the horizontal centre, with Close 5 to its right and the checkbox 20
            ' to its left.
            cmdSave.Left = Me.Width / 2
            cmdClose.Left = cmdSave.Left + cmdSave.Width + 5
            chkRandTempConstr.Left = cmdSave.Left - chkRandTempConstr.Width - 20
        End If
        ' These run on every call, keeping the checkbox and both buttons 21 to the right of the
        ' list.
        chkAllYears.Left = lstConstraints.Width + 21
        cmdAddConstraint.Left = chkAllYears.Left
        cmdToggleMap.Left = chkAllYears.Left

        firstTime = False
    End Sub

End Class
