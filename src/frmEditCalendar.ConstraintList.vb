' Keeps the plot constraints edited on this form. AddConstraint fills the slot at
' ExpertSystem.numPlotConstraints from the type, name, date and activity fields and gives repeated
' types a "!n" suffix. For the two rain types it also refills the monthly rain-day tables, then
' adds a fixed-width row to lstConstraints. The click and selection handlers read that row back by
' cutting it at offsets built from CCW(0) to CCW(3), so the row layout and those offsets must
' change together, and row i must stay in step with PlotConstraints(i). The change handlers switch
' the command button between Add, Delete and Modify unless Updating is set, and UpdateCalendar
' bolds the selected constraint's days.
Partial Public Class frmEditCalendar
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------------------------------------
    'File name: frmEditCalendar
    'File created: 19 December 2001
    'Updated: 20 February 2004, 31 October 2004
    'Purpose: Where the user can change the schedule sequence
    '----------------------------------------------------------------------------------

    'Global variables for frmEditCalendar

    Private Sub AddConstraint()
        Dim Constraint As String
        Dim i As Integer, j As Integer
        Dim TypeToCheck As String
        Dim CheckDate As Date
        Dim MonthFraction As Double, DayFraction As Double
        Dim NumDaysInMonth As Integer, TotWorkDays As Integer, DayMonth As Integer
        Dim day As Integer, NumDaysCount As Integer, flag As Integer
        Dim NumProb As Integer


        If cmdAddConstraint.Text = "Add" Then 'resize constraint array
            ' The upper bound numPlotConstraints grows the array by one, so the index written
            ' below exists. Without "Add", no resize happens, so that index must already be in the
            ' array.
            ReDim Preserve ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints)
        End If

        ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints).Type = cmbConstraintType.Text 'for duplicate types (ie, more than one financial constraint)
        NumProb = 0
        ' Each existing type is cut at its "!" before comparing, so "Financial!1" counts as
        ' "Financial". The first of a type stays unsuffixed, the second gets "!1", and the third,
        ' after two matches, gets "!2". The bound is the list count, which relies on list rows
        ' matching array entries.
        For i = 0 To lstConstraints.Items.Count - 1
            TypeToCheck = ExpertSystem.PlotConstraints(i).Type
            For j = 1 To Len(TypeToCheck)
                If Mid(TypeToCheck, j, 1) = "!" Then TypeToCheck = Mid(TypeToCheck, 1, j - 1)
            Next j
            If TypeToCheck = cmbConstraintType.Text Then
                NumProb = NumProb + 1
                ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints).Type = TypeToCheck & "!" & Trim(NumProb)
            End If
        Next i

        ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints).Name = txtConstraintName.Text
        ' Only names beginning with "Temperature" get the current temperatureNum stored in tempNo.
        If Mid(txtConstraintName.Text, 1, 11) = "Temperature" Then
            ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints).tempNo = temperatureNum
            If Not Mid(ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints).Type, Len(ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints).Type) - 1, 2) = "TC" Then
            End If
        End If
        ' For year-less dates, FirstDay and LastDay get the start year, as Modify and Save give them.
        ' With a 2010 start, "12/1" and "4/30" become 12/1/2010 and 4/30/2010.
        If CheckAllYears(txtFirstDay.Text) Then
            ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints).FirstDay = Trim(txtFirstDay.Text) & "/" & Trim(Year(ExpertSystem.SProj.StartDate))
            ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints).LastDay = Trim(txtLastDay.Text) & "/" & Trim(Year(ExpertSystem.SProj.StartDate))
        Else
            ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints).FirstDay = txtFirstDay.Text
            ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints).LastDay = txtLastDay.Text
        End If
        ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints).Activity = cmbActivity.Text
        ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints).AllYears = chkAllYears.Checked
        ' From here on the new entry is at numPlotConstraints - 1, as the list-row code below uses
        ' it.
        ExpertSystem.numPlotConstraints = ExpertSystem.numPlotConstraints + 1

        'Create rain day shift for temporary historical rain shift
        i = ExpertSystem.numPlotConstraints
        ' Resets 16 years of months, indices 1 to 192 (year offset * 12 + month), to no shift and
        ' the average rainy days for that month.
        If cmbConstraintType.Text = "Rain-Historical" Then
            For i = 0 To 15
                For j = 1 To 12
                    RainDayShift(i * 12 + j) = 0
                    RainDaysPerMonth(i * 12 + j) = AveRainDaysPerMonth(j)
                Next
            Next
        End If

        ' Covers 10 years, indices 1 to 120. December to April take the averages, while May to
        ' November get a computed rainy-day count and shift.
        If cmbConstraintType.Text = "Rain-BDE 66-2C" Then
            For i = 0 To 9
                For j = 1 To 12
                    If j < 5 Or j > 11 Then
                        RainDayShift(i * 12 + j) = 0
                        RainDaysPerMonth(i * 12 + j) = AveRainDaysPerMonth(j)
                    Else
                        'days in the month
                        NumDaysInMonth = CalendarDaysPerMonth(j)
                        ' A 28-day month becomes 29 when the year is a multiple of 4, since
                        ' floor(y/4)*4 equals y; 2012 gives 29 days.
                        If NumDaysInMonth = 28 And (Math.Floor((Year(ExpertSystem.Plan.StartDate) + i) / 4) * 4 = Year(ExpertSystem.Plan.StartDate) + i) Then NumDaysInMonth = 29
                        'number of days with possible rain
                        TotWorkDays = NumDaysInMonth - WorkingDaysPerMonth(j) - 8
                        ' The date is built from its parts, so it does not depend on the culture's
                        ' date order.
                        CheckDate = DateSerial(Year(ExpertSystem.Plan.StartDate) + i, j, 1)
                        ' Weekday with Sunday first runs from 1 (Sunday) to 7 (Saturday). The -8
                        ' above assumes eight weekend days, and months starting late in the week
                        ' hold more. A 31-day month starting on Friday has five Saturdays and five
                        ' Sundays, so two more come off.
                        If Weekday(CheckDate, FirstDayOfWeek.Sunday) = 5 Then 'starts on Thursday
                            If NumDaysInMonth = 31 Then TotWorkDays = TotWorkDays - 1 'one extra day off
                        ElseIf Weekday(CheckDate, FirstDayOfWeek.Sunday) = 6 Then 'starts on Friday
                            If NumDaysInMonth = 30 Then TotWorkDays = TotWorkDays - 1 'one extra day off
                            If NumDaysInMonth = 31 Then TotWorkDays = TotWorkDays - 2 'two extra days off
                        ElseIf Weekday(CheckDate, FirstDayOfWeek.Sunday) = 7 Then 'starts on Saturday
                            If NumDaysInMonth = 29 Then TotWorkDays = TotWorkDays - 1 'one extra day off
                            If NumDaysInMonth > 29 Then TotWorkDays = TotWorkDays - 2 'two extras day off
                        ElseIf Weekday(CheckDate, FirstDayOfWeek.Sunday) = 1 Then 'starts on Sunday
                            If NumDaysInMonth > 28 Then TotWorkDays = TotWorkDays - 1 'one extra day off
                        End If
                        If Month(CheckDate) = 1 Then 'knock off two days for New Year's
                            TotWorkDays = TotWorkDays - 2
                        End If
                        ' Within the computed months this takes one more day off May, July,
                        ' September and November.
                        If Month(CheckDate) = 2 Or Month(CheckDate) = 5 Or Month(CheckDate) = 7 Or Month(CheckDate) = 9 Or Month(CheckDate) = 11 Or Month(CheckDate) = 12 Then TotWorkDays = TotWorkDays - 1
                        ' Starts at -1 so the first pass of the loop below raises the shift to 0.
                        RainDayShift(i * 12 + j) = -1
                        Do 'loops until all rainy days are found
                            'number of rainy days
                            NumDaysCount = TotWorkDays 'total rainy days
                            ' Each outer pass tries the next shift and restarts the count at
                            ' TotWorkDays. The inner loop then raises the count one at a time
                            ' until the marked, non-holiday weekdays reach TotWorkDays. The outer
                            ' loop only ends on an exact match; overshooting tries the next shift.
                            RainDayShift(i * 12 + j) = RainDayShift(i * 12 + j) + 1 'number of days shifted
                            Do
                                NumDaysCount = NumDaysCount + 1 'increments days
                                DayMonth = 0
                                DayFraction = NumDaysCount / NumDaysInMonth
                                For day = 1 To NumDaysInMonth
                                    CheckDate = DateSerial(Year(ExpertSystem.Plan.StartDate) + i, j, day)
                                    ' Marks NumDaysCount days spread evenly over the month. A day
                                    ' counts when the fractional part of (day + shift) *
                                    ' DayFraction lies above 0.5 and at most 0.5 + DayFraction.
                                    ' For 30 days, count 10 and shift 0, DayFraction is 1/3: day 2
                                    ' gives 0.667 and is marked, days 1 and 3 give 0.333 and 0.0
                                    ' and are not, so every third day from day 2 is marked.
                                    MonthFraction = (day + RainDayShift(i * 12 + j)) * DayFraction
                                    If (MonthFraction - Math.Floor(MonthFraction)) > 0.5 And (MonthFraction - Math.Floor(MonthFraction)) <= (0.5 + DayFraction) Then
                                        'try to move rainy days from weekends
                                        If Weekday(CheckDate, FirstDayOfWeek.Sunday) > 1 And Weekday(CheckDate, FirstDayOfWeek.Sunday) < 7 And Not CheckHoliday(Year(ExpertSystem.Plan.StartDate) + i, j, day, Weekday(CheckDate, FirstDayOfWeek.Sunday)) Then DayMonth = DayMonth + 1
                                    End If
                                Next day
                            Loop Until (DayMonth >= TotWorkDays)
                        Loop Until (DayMonth = TotWorkDays)
                        ' The count that met the target becomes that month's rainy days, and
                        ' RainDayShift keeps the shift that made it fit.
                        RainDaysPerMonth(i * 12 + j) = NumDaysCount
                    End If
                Next j
            Next i
        End If

        ' Builds the list row. Each column is padded to its CCW width plus two spaces; longer text
        ' is cut to the width and followed by two spaces. With CCW(0) = 10, "Rain" gets eight
        ' spaces (12 characters) and "Rain-Historical" becomes "Rain-Histo  ".
        If NumProb = 0 Then
            If Len(cmbConstraintType.Text) > CCW(0) Then
                Constraint = Mid(cmbConstraintType.Text, 1, CCW(0)) & "  "
            Else
                Constraint = cmbConstraintType.Text
                For i = Len(cmbConstraintType.Text) + 1 To CCW(0) + 2 'spaces
                    Constraint = Constraint & " "
                Next i
            End If
        Else
            ' A duplicate row shows the stored, suffixed type rather than the combo text.
            If Len(ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints - 1).Type) > CCW(0) Then
                Constraint = Mid(ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints - 1).Type, 1, CCW(0)) & "  "
            Else
                Constraint = ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints - 1).Type
                For i = Len(ExpertSystem.PlotConstraints(ExpertSystem.numPlotConstraints - 1).Type) + 1 To CCW(0) + 2 'spaces
                    Constraint = Constraint & " "
                Next i
            End If
            ' TypeDupl records the duplicate number under the new constraint's index.
            TypeDupl(ExpertSystem.numPlotConstraints - 1) = NumProb
        End If

        If Len(txtConstraintName.Text) > CCW(1) Then
            Constraint = Constraint & Mid(txtConstraintName.Text, 1, CCW(1)) & "  "
        Else
            Constraint = Constraint & txtConstraintName.Text
            For i = Len(txtConstraintName.Text) + 1 To CCW(1) + 2 'spaces
                Constraint = Constraint & " "
            Next i
        End If
        ' All Years rows show year-less dates. Text CheckAllYears accepts is shown as typed; other
        ' text goes through CStrTextWOYear. Both are padded to CCW(2)+2 and CCW(3)+2, without the
        ' cut used in the other branch.
        If chkAllYears.Checked Then
            If CheckAllYears(txtFirstDay.Text) Then
                Constraint = Constraint & txtFirstDay.Text
                flag = Len(txtFirstDay.Text)
            Else
                Constraint = Constraint & CStrTextWOYear(txtFirstDay.Text)
                flag = Len(CStrTextWOYear(txtFirstDay.Text))
            End If
            For i = flag + 1 To CCW(2) + 2 'spaces
                Constraint = Constraint & " "
            Next i
            If CheckAllYears(txtLastDay.Text) Then
                Constraint = Constraint & txtLastDay.Text
                flag = Len(txtLastDay.Text)
            Else
                Constraint = Constraint & CStrTextWOYear(txtLastDay.Text)
                flag = Len(CStrTextWOYear(txtLastDay.Text))
            End If
            For i = flag + 1 To CCW(3) + 2 'spaces
                Constraint = Constraint & " "
            Next i
        Else
            If Len(txtFirstDay.Text) > CCW(2) Then
                Constraint = Constraint & Mid(txtFirstDay.Text, 1, CCW(2)) & "  "
            Else
                Constraint = Constraint & txtFirstDay.Text
                For i = Len(txtFirstDay.Text) + 1 To CCW(2) + 2 'spaces
                    Constraint = Constraint & " "
                Next i
            End If
            If Len(txtLastDay.Text) > CCW(3) Then
                Constraint = Constraint & Mid(txtLastDay.Text, 1, CCW(3)) & "  "
            Else
                Constraint = Constraint & txtLastDay.Text
                For i = Len(txtLastDay.Text) + 1 To CCW(3) + 2 'spaces
                    Constraint = Constraint & " "
                Next i
            End If
        End If
        Constraint = Constraint & cmbActivity.Text
        ' Searches the last six characters for "!" and rewrites everything from there as "!" &
        ' NumProb. When the activity holds no "!", the suffix is simply appended, so "All" ends
        ' the row as "All!2".
        If NumProb > 0 Then
            i = Len(Constraint)
            For j = Len(Constraint) - 5 To Len(Constraint)
                If Mid(Constraint, j, 1) = "!" Then i = j - 1
            Next j
            Constraint = Mid(Constraint, 1, i) + "!" + Trim(NumProb)
        End If

        lstConstraints.Items.Add(Constraint)
    End Sub

    ''' <summary>
    ''' A dragged range fills both boxes at once. A single-day pick alternates between first and
    ''' last day, with StartPicked recording which box the next click fills.
    ''' </summary>
    Private Sub YearCalendar_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs)
        'display selected date in constraint textbox
        If e.Start.ToShortDateString <> e.End.ToShortDateString Then
            txtFirstDay.Text = e.Start.ToShortDateString
            txtLastDay.Text = e.End.ToShortDateString
            StartPicked = False
        Else
            If StartPicked Then
                txtLastDay.Text = e.End.ToShortDateString
                StartPicked = False
            Else
                txtFirstDay.Text = e.Start.ToShortDateString
                StartPicked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lays out the year calendar and marks the period of the constraint selected in
    ''' lstConstraints (row i is PlotConstraints(i)) in bold; All Years rows by month and day.
    ''' </summary>
    Private Sub UpdateCalendar()
        ' Four columns by calRows rows of months. Both bold lists are cleared so only the selected
        ' constraint shows.
        YearCalendar.CalendarDimensions = New Size(4, calRows)
        YearCalendar.RemoveAllBoldedDates()
        YearCalendar.RemoveAllAnnuallyBoldedDates()
        Dim i As Integer = lstConstraints.SelectedIndex
        ' The index check keeps a selection beyond the stored constraints from reading the array.
        If i >= 0 And i < ExpertSystem.numPlotConstraints Then
            Dim FirstDay As Date = ExpertSystem.PlotConstraints(i).FirstDay
            Dim LastDay As Date = ExpertSystem.PlotConstraints(i).LastDay
            If ExpertSystem.PlotConstraints(i).AllYears Then
                ' Year-less rows may run over New Year, as 12/1 to 3/31 does.
                FirstDay = DateSerial(2000, FirstDay.Month, FirstDay.Day)
                ' Both ends move to year 2000; since 2000 is a leap year, a 2/29 day keeps its
                ' date.
                LastDay = DateSerial(2000, LastDay.Month, LastDay.Day)
                ' A range such as 12/1 to 3/31 becomes 12/1/2000 to 3/31/2001 so the loop below
                ' runs over New Year.
                If LastDay < FirstDay Then LastDay = LastDay.AddYears(1)
            End If
            Do While FirstDay <= LastDay
                If ExpertSystem.PlotConstraints(i).AllYears Then
                    ' Annually bolded dates repeat by month and day, so the year 2000 used above
                    ' never shows.
                    YearCalendar.AddAnnuallyBoldedDate(FirstDay)
                Else
                    YearCalendar.AddBoldedDate(FirstDay)
                End If
                FirstDay = FirstDay.AddDays(1)
            Loop
        End If
        ' The bolded dates added above only appear after this refresh.
        YearCalendar.UpdateBoldedDates()
    End Sub

    Private Sub lstConstraints_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstConstraints.Click
        If lstConstraints.SelectedIndex < 0 Then Exit Sub
        ' Cuts the row at the offsets AddConstraint wrote, each +2 skipping the two pad spaces.
        ' With widths 10, 12, 8 and 8, the name starts at 13, the first day at 27, the last day at
        ' 37 and the activity at 47, running to the row's end.
        cmbConstraintType.Text = Trim(Mid(lstConstraints.SelectedItem, 1, CCW(0)))
        txtConstraintName.Text = Trim(Mid(lstConstraints.SelectedItem, CCW(0) + 3, CCW(1)))
        ' The All Years box follows whether the first-day column passes CheckAllYears.
        If CheckAllYears(Mid(lstConstraints.SelectedItem, CCW(0) + CCW(1) + 5, CCW(2))) Then
            chkAllYears.Checked = True
        Else
            chkAllYears.Checked = False
        End If
        txtFirstDay.Text = Trim(Mid(lstConstraints.SelectedItem, CCW(0) + CCW(1) + 5, CCW(2)))
        txtLastDay.Text = Trim(Mid(lstConstraints.SelectedItem, CCW(0) + CCW(1) + CCW(2) + 7, CCW(3)))
        cmbActivity.Text = Mid(lstConstraints.SelectedItem, CCW(0) + CCW(1) + CCW(2) + CCW(3) + 9, Len(lstConstraints.SelectedItem) - (CCW(0) + CCW(1) + CCW(2) + CCW(3) + 8))
        ' Set only after the fields are filled, so their change events still see the old button
        ' text and do not turn it into Modify.
        cmdAddConstraint.Text = "Delete"
        UpdateCalendar()
    End Sub

    ''' <summary>
    ''' Fills the same fields as a click but leaves the button text and calendar unchanged.
    ''' </summary>
    Private Sub lstConstraints_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstConstraints.SelectedIndexChanged

        If lstConstraints.SelectedIndex >= 0 Then
            cmbConstraintType.Text = Trim(Mid(lstConstraints.SelectedItem, 1, CCW(0)))
            txtConstraintName.Text = Trim(Mid(lstConstraints.SelectedItem, CCW(0) + 3, CCW(1)))
            If CheckAllYears(Mid(lstConstraints.SelectedItem, CCW(0) + CCW(1) + 5, CCW(2))) Then
                chkAllYears.Checked = True
            Else
                chkAllYears.Checked = False
            End If
            txtFirstDay.Text = Trim(Mid(lstConstraints.SelectedItem, CCW(0) + CCW(1) + 5, CCW(2)))
            txtLastDay.Text = Trim(Mid(lstConstraints.SelectedItem, CCW(0) + CCW(1) + CCW(2) + 7, CCW(3)))
            cmbActivity.Text = Mid(lstConstraints.SelectedItem, CCW(0) + CCW(1) + CCW(2) + CCW(3) + 9, Len(lstConstraints.SelectedItem) - (CCW(0) + CCW(1) + CCW(2) + CCW(3) + 8))
        End If
    End Sub

    Private Sub txtConstraintName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtConstraintName.TextChanged
        ' Only an existing selection (Delete) switches to Modify. Add and Modify stay as they are,
        ' and nothing changes while Updating is set.
        If Not Updating Then If cmdAddConstraint.Text = "Delete" Then cmdAddConstraint.Text = "Modify"
    End Sub

    Private Sub txtFirstDay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFirstDay.TextChanged
        If Not Updating Then If cmdAddConstraint.Text = "Delete" Then cmdAddConstraint.Text = "Modify"
    End Sub

    Private Sub txtLastDay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLastDay.TextChanged
        If Not Updating Then If cmdAddConstraint.Text = "Delete" Then cmdAddConstraint.Text = "Modify"
    End Sub

    Private Sub cmbConstraintType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbConstraintType.SelectedIndexChanged
        ' A new type makes the selected row's button read Add, not Modify, so the change becomes a
        ' new constraint.
        If Not Updating Then If cmdAddConstraint.Text = "Delete" Then cmdAddConstraint.Text = "Add"
        ' Winter Exclusion fills year-less preset dates. Their change events come after the button
        ' became Add, so it stays Add.
        If cmbConstraintType.SelectedItem = "Winter Exclusion" Then
            txtConstraintName.Text = "Standard"
            txtFirstDay.Text = "12/1"
            txtLastDay.Text = "4/30"
            cmbActivity.Text = "All"
            chkAllYears.Checked = True
        End If
    End Sub


    ''' <summary>
    ''' An activity change on a selected row asks for Modify, like the text boxes.
    ''' </summary>
    Private Sub cmbActivity_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbActivity.SelectedIndexChanged
        If Not Updating Then If cmdAddConstraint.Text = "Delete" Then cmdAddConstraint.Text = "Modify"
    End Sub

End Class
