' Builds the constraint editor's starting state and decides which dates count as holidays.
' LoadDefaults replays the constraints already held in ExpertSystem through the form's input
' fields and AddConstraint, refills the type and activity lists, adds a default set when none were
' stored, refreshes the calendar, and loads three 365-day temperature coefficient tables. Choosing
' the working-day option locks the editing controls, empties the stored constraints and calls
' LoadDefaults again. CheckHoliday tests one date against fixed, weekday-dependent and
' Easter-based rules, and takes Easter from the year table in EasterDate.
Partial Public Class frmEditCalendar
    Inherits System.Windows.Forms.Form

    Private Sub LoadDefaults() 'Load default constraints
        ' ReDim without Preserve discards earlier contents and leaves 193 zeroed elements, indices
        ' 0 to 192, as many as Rain-Historical writes (16 years of 12 months).
        ReDim RainDaysPerMonth(192) 'ReDim the RainDaysPerMonth array to its default

        Dim strdummy As String
        Dim filestr As System.IO.FileStream
        Dim dummy As String
        Dim reader As System.IO.StreamReader
        ' x holds how many constraints to replay, y and y2 are loop indices, and dum ends each
        ' activity-name search after its first match.
        Dim x, y, y2 As Integer
        Dim dum As Boolean
        ' The count must be kept before it is zeroed, because the replay below re-enters every
        ' stored entry through AddConstraint starting from an empty count, and x alone bounds that
        ' loop.
        x = ExpertSystem.numPlotConstraints 'Store the current number of constraints in the variable x
        ExpertSystem.numPlotConstraints = 0 'Set the number of constraints to zero
        ' A later call, as from the working-day option, lists each entry below once again, and
        ' replays the stored constraints with empty lists as the first call does.
        cmbConstraintType.Items.Clear()
        cmbActivity.Items.Clear()
        ' The caption reads Read only while the stored constraints are replayed, and is set back
        ' to Add once the loop ends.
        Me.cmdAddConstraint.Text = "Read"
        While y < x 'Loop to read all constraints which are predefined
            ' Each stored entry is copied into the input fields, with its temperature number in
            ' temperatureNum, before AddConstraint runs, so AddConstraint reads it from the same
            ' fields a user fills in.
            cmbConstraintType.Text = ExpertSystem.PlotConstraints(y).Type
            txtConstraintName.Text = ExpertSystem.PlotConstraints(y).Name
            txtFirstDay.Text = ExpertSystem.PlotConstraints(y).FirstDay
            txtLastDay.Text = ExpertSystem.PlotConstraints(y).LastDay
            cmbActivity.Text = ExpertSystem.PlotConstraints(y).Activity
            chkAllYears.Checked = ExpertSystem.PlotConstraints(y).AllYears
            temperatureNum = ExpertSystem.PlotConstraints(y).tempNo
            AddConstraint()
            y += 1
        End While
        Me.cmdAddConstraint.Text = "Add"
        cmbConstraintType.Items.Add("Holidays")
        cmbConstraintType.Items.Add("Weekends-1 day")
        cmbConstraintType.Items.Add("Weekends-2 day")
        cmbConstraintType.Items.Add("Rain-Historical")
        cmbConstraintType.Items.Add("Rain-BDE 66-2C")
        cmbConstraintType.Items.Add("Winter Exclusion")
        cmbConstraintType.Items.Add("Indiana Bats")
        cmbConstraintType.Items.Add("Seeding")
        ' The blank entry sits between the first eight types and the remaining ones.
        cmbConstraintType.Items.Add("")
        cmbConstraintType.Items.Add("Critical Habitats")
        cmbConstraintType.Items.Add("Critical Land Use")
        cmbConstraintType.Items.Add("Farm-to-Market Route")
        cmbConstraintType.Items.Add("Load Limits")
        cmbConstraintType.Items.Add("Long-Lead Items - Other")
        cmbConstraintType.Items.Add("Long-Lead Items - Steel Fabrication")
        cmbConstraintType.Items.Add("Permits")
        cmbConstraintType.Items.Add("Public Events")
        cmbConstraintType.Items.Add("Utility Relocations")
        cmbConstraintType.Items.Add("Other")

        y = 0
        While y < ExpertSystem.PlotPlan.numActivity 'Add all activity names to the combo box
            cmbActivity.Items.Add(ExpertSystem.PlotPlan.Activity(y).Name)
            y += 1
        End While
        ' All is appended after the plan's activity names, so it is always the last activity in
        ' the list.
        cmbActivity.Items.Add("All")
        ' Defaults are added only outside cash-flow mode, and only when no constraints were stored
        ' before this call (x = 0).
        If ExpertSystem.CashFlow = False Then
            If x = 0 Then
                ' For the SProj calendar a standard set is entered: two-day weekends, holidays and
                ' BDE rain days over the whole year for all activities in all years, then a winter
                ' exclusion.
                If ExpertSystem.CurrentCalendar = "SProj" Then
                    cmbConstraintType.Text = "Weekends-2 day"
                    txtConstraintName.Text = "Standard"
                    txtFirstDay.Text = "1/1"
                    txtLastDay.Text = "12/31"
                    cmbActivity.Text = "All"
                    chkAllYears.Checked = True
                    AddConstraint()
                    cmbConstraintType.Text = "Holidays"
                    txtConstraintName.Text = "Standard"
                    txtFirstDay.Text = "1/1"
                    txtLastDay.Text = "12/31"
                    cmbActivity.Text = "All"
                    chkAllYears.Checked = True
                    AddConstraint()
                    cmbConstraintType.Text = "Rain-BDE 66-2C"
                    txtConstraintName.Text = "BDE Working Days"
                    txtFirstDay.Text = "1/1"
                    txtLastDay.Text = "12/31"
                    cmbActivity.Text = "All"
                    chkAllYears.Checked = True
                    AddConstraint()
                    ' Only the type changes here, so the winter exclusion keeps the name BDE
                    ' Working Days, the 1/1 to 12/31 range, All and all years from the entry
                    ' before it.
                    cmbConstraintType.Text = "Winter Exclusion"
                    AddConstraint()
                    dum = True
                    y2 = 0
                    ' Adds the 4/1 to 9/30 bat window for the first activity named Tree Removal;
                    ' dum turns False on a match and ends the search. The body runs before the
                    ' test, so Activity(0) is read even when numActivity is 0.
                    Do
                        If ExpertSystem.PlotPlan.Activity(y2).Name = "Tree Removal" Then
                            cmbConstraintType.Text = "Indiana Bats"
                            txtConstraintName.Text = "Standard"
                            txtFirstDay.Text = "4/1"
                            txtLastDay.Text = "9/30"
                            cmbActivity.Text = "Tree Removal"
                            chkAllYears.Checked = True
                            AddConstraint()
                            dum = False
                        End If
                        y2 += 1
                    Loop While y2 < ExpertSystem.PlotPlan.numActivity And dum = True
                    dum = True
                    y2 = 0
                    ' The same search is repeated for an activity named Seeding, which gets a
                    ' hot-weather window from 7/1 to 8/31.
                    Do
                        If ExpertSystem.PlotPlan.Activity(y2).Name = "Seeding" Then
                            cmbConstraintType.Text = "Seeding"
                            txtConstraintName.Text = "Hot Weather"
                            txtFirstDay.Text = "7/1"
                            txtLastDay.Text = "8/31"
                            cmbActivity.Text = "Seeding"
                            chkAllYears.Checked = True
                            AddConstraint()
                            dum = False
                        End If
                        y2 += 1
                    Loop While y2 < ExpertSystem.PlotPlan.numActivity And dum = True
                Else
                    ' For any other calendar the project calendar's constraints are copied, but
                    ' only those that apply to All activities; constraints for single activities
                    ' are skipped.
                    y = 0
                    While y <= ExpertSystem.SProj.ProjCalendar.numConstraints - 1
                        If ExpertSystem.SProj.ProjCalendar.Constraints(y).Activity = "All" Then
                            cmbConstraintType.Text = ExpertSystem.SProj.ProjCalendar.Constraints(y).Type
                            txtConstraintName.Text = ExpertSystem.SProj.ProjCalendar.Constraints(y).Name
                            txtFirstDay.Text = ExpertSystem.SProj.ProjCalendar.Constraints(y).FirstDay
                            txtLastDay.Text = ExpertSystem.SProj.ProjCalendar.Constraints(y).LastDay
                            cmbActivity.Text = "All"
                            chkAllYears.Checked = ExpertSystem.SProj.ProjCalendar.Constraints(y).AllYears
                            temperatureNum = ExpertSystem.SProj.ProjCalendar.Constraints(y).tempNo
                            AddConstraint()
                        End If
                        y += 1
                    End While
                End If
            End If
        End If
        ' The calendar is refreshed once, then each of the first x list entries is selected in
        ' turn with a refresh after each selection; when x is 0 only this first refresh runs.
        UpdateCalendar()
        y = 0
        While y < x
            lstConstraints.SelectedIndex = y
            UpdateCalendar()
            y += 1
        End While
        ' In cash-flow mode the CF files are read from FileDirectory; otherwise the bare file name
        ' is resolved against the process's current directory.
        If ExpertSystem.CashFlow Then
            dummy = ExpertSystem.FileDirectory & "CFMinTemp.dat"
        Else
            dummy = "MinTemp.dat"
        End If
        ' FileMode.Open throws if the file is missing, and FileShare.None refuses other openers
        ' while the file is being read.
        filestr = New System.IO.FileStream(dummy, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None) 'Open the MinTemp.dat file
        reader = New System.IO.StreamReader(filestr)
        ' The table is 10 rows by 365 columns. Each file line is one day holding 10
        ' comma-separated values, and ReadDbl is asked for fields 1 to 10, so the third value on
        ' the first line lands in (2, 0).
        ExpertSystem.SProj.ProjCalendar.MinTempCoefs = New Double(9, 364) {}
        y = 0
        While y < 365 'Read and temperature coefficients from file and store in MinTempCoefs array
            strdummy = reader.ReadLine
            y2 = 0
            While y2 < 10
                ExpertSystem.SProj.ProjCalendar.MinTempCoefs(y2, y) = ReadDbl(strdummy, y2 + 1, ",")
                y2 += 1
            End While
            y += 1
        End While
        ' Closing the reader also closes filestr, so the variable can take the next file's stream.
        reader.Close()
        If ExpertSystem.CashFlow Then
            dummy = ExpertSystem.FileDirectory & "CFAvgTemp.dat"
        Else
            dummy = "AvgTemp.dat"
        End If
        filestr = New System.IO.FileStream(dummy, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None) 'Open the AvgTemp.dat file
        reader = New System.IO.StreamReader(filestr)
        ' Same layout as the minimum table, read from the average-temperature file.
        ExpertSystem.SProj.ProjCalendar.MeanTempCoefs = New Double(9, 364) {}
        y = 0
        While y < 365 'Read and temperature coefficients from file and store in MeanTempCoefs array
            strdummy = reader.ReadLine
            y2 = 0
            While y2 < 10
                ExpertSystem.SProj.ProjCalendar.MeanTempCoefs(y2, y) = ReadDbl(strdummy, y2 + 1, ",")
                y2 += 1
            End While
            y += 1
        End While
        reader.Close()
        If ExpertSystem.CashFlow Then
            dummy = ExpertSystem.FileDirectory & "CFMaxTemp.dat"
        Else
            dummy = "MaxTemp.dat"
        End If
        filestr = New System.IO.FileStream(dummy, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None) 'Open the MaxTemp.dat file
        reader = New System.IO.StreamReader(filestr)
        ' Same layout again, read from the maximum-temperature file.
        ExpertSystem.SProj.ProjCalendar.MaxTempCoefs = New Double(9, 364) {}
        y = 0
        While y < 365 'Read and temperature coefficients from file and store in MaxTempCoefs array
            strdummy = reader.ReadLine
            y2 = 0
            While y2 < 10
                ExpertSystem.SProj.ProjCalendar.MaxTempCoefs(y2, y) = ReadDbl(strdummy, y2 + 1, ",")
                y2 += 1
            End While
            y += 1
        End While
        reader.Close()
        ' Clears the selection left behind by the refresh loop.
        lstConstraints.SelectedIndex = -1

    End Sub

    Private Sub rdbWorkingDay_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbWorkingDay.CheckedChanged
        ' Acts only when the option becomes checked; unchecking it does nothing here, and this
        ' handler does not re-enable these controls.
        If rdbWorkingDay.Checked = True Then
            cmdAddConstraint.Enabled = False
            cmdToggleMap.Enabled = False
            cmbConstraintType.Enabled = False
            txtConstraintName.Enabled = False
            txtFirstDay.Enabled = False
            txtLastDay.Enabled = False
            cmbActivity.Enabled = False
            chkAllYears.Enabled = False
            ' Zeroing the count before LoadDefaults makes its saved count 0, so nothing is
            ' replayed and, outside cash-flow mode, the default set is entered again.
            ExpertSystem.numPlotConstraints = 0
            lstConstraints.Items.Clear()
            LoadDefaults()
        End If
    End Sub

    Private Sub rdbCalendarDay_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbCalendarDay.CheckedChanged
        ' Runs whenever this option is checked or unchecked, redrawing the calendar for the new
        ' choice.
        UpdateCalendar()
    End Sub
    ''' <summary>
    ''' Returns True when the date matches any rule below. Each rule can only set the flag, so their
    ''' order does not matter. The ranges read WeekDayNo as 2 for Monday, 5 for Thursday, 6 for
    ''' Friday, 7 for Saturday and 1 for Sunday. YearNo must lie from 2000 to 2100 to stay inside
    ''' the array bounds in EasterDate.
    ''' </summary>
    Function CheckHoliday(ByVal YearNo As Integer, ByVal MonthNo As Integer, ByVal DayNo As Integer, ByVal WeekDayNo As Integer) As Boolean

        Dim holiday As Boolean
        Dim EasterMonth, EasterDay As Integer
        holiday = False
        'New Year's Day
        If MonthNo = 1 And DayNo = 4 And WeekDayNo = 1 Then
            holiday = True
        End If
        ' Besides the 1st itself, the days after it are marked only on certain weekdays, which
        ' adds a joining weekend. For example, Jan 1 on a Friday also marks Saturday the 2nd and
        ' Sunday the 3rd, and Jan 1 on a Sunday marks Monday the 2nd.
        If MonthNo = 1 And DayNo = 3 And (WeekDayNo = 7 Or WeekDayNo = 1) Then
            holiday = True
        End If
        If MonthNo = 1 And DayNo = 2 And (WeekDayNo = 7 Or WeekDayNo = 1 Or WeekDayNo = 2) Then
            holiday = True
        End If
        If MonthNo = 1 And DayNo = 1 Then
            holiday = True
        End If
        'New Year's Eve
        If MonthNo = 12 And DayNo = 31 And (WeekDayNo = 6 Or WeekDayNo = 7 Or WeekDayNo = 1) Then
            holiday = True
        End If
        ' The late-December rules mark days before a New Year's Day that falls near a weekend. For
        ' example, with Jan 1 on a Monday, Saturday Dec 30 and Sunday Dec 31 are marked.
        If MonthNo = 12 And DayNo = 30 And (WeekDayNo = 7 Or WeekDayNo = 1) Then
            holiday = True
        End If
        If MonthNo = 12 And DayNo = 29 And WeekDayNo = 7 Then
            holiday = True
        End If
        'Good Friday
        EasterDate(YearNo, EasterMonth, EasterDay)
        ' Marks the Friday two days before the returned Easter Sunday. When that is the 1st or
        ' 2nd of April, Good Friday is 30 or 31 March. A year outside the table returns month and
        ' day 0, and has none.
        If EasterDay > 2 Then
            If MonthNo = EasterMonth And DayNo = EasterDay - 2 Then
                holiday = True
            End If
        ElseIf EasterMonth > 0 Then
            If MonthNo = 3 And DayNo = 29 + EasterDay Then
                holiday = True
            End If
        End If
        'Easter
        If MonthNo = EasterMonth And DayNo = EasterDay Then
            ' When EasterDate has no entry for the year, month and day are both 0; no date has
            ' month 0, so nothing is marked here.
            holiday = True
        End If
        'Memorial Day
        If MonthNo = 5 And WeekDayNo = 7 And (DayNo > 22 And DayNo < 30) Then
            holiday = True
        End If
        ' Together these mark the last Monday of May (days 25 to 31) and the Saturday and Sunday
        ' before it. For example, Monday the 27th comes with Saturday the 25th, which lies within
        ' 23 to 29, and Sunday the 26th, which lies within 24 to 30.
        If MonthNo = 5 And WeekDayNo = 1 And (DayNo > 23 And DayNo < 31) Then
            holiday = True
        End If
        If MonthNo = 5 And WeekDayNo = 2 And DayNo > 24 Then
            holiday = True
        End If
        'Independence Day
        If MonthNo = 7 And DayNo = 3 And WeekDayNo = 6 Then
            holiday = True
        End If
        ' The 4th is always marked, and nearby days only on weekdays that join it to a weekend.
        ' For example, the 4th on a Saturday also marks Friday the 3rd and Sunday the 5th, and the
        ' 4th on a Sunday marks Saturday the 3rd and Monday the 5th.
        If MonthNo = 7 And DayNo = 4 Then
            holiday = True
        End If
        If MonthNo = 7 And DayNo = 5 And WeekDayNo = 2 Then
            holiday = True
        End If
        If MonthNo = 7 And DayNo = 7 And WeekDayNo = 1 Then
            holiday = True
        End If
        If MonthNo = 7 And DayNo = 6 And (WeekDayNo = 7 Or WeekDayNo = 1) Then
            holiday = True
        End If
        If MonthNo = 7 And DayNo = 5 And (WeekDayNo = 7 Or WeekDayNo = 1 Or WeekDayNo = 2) Then
            holiday = True
        End If
        If MonthNo = 7 And DayNo = 4 Then
            holiday = True
        End If
        If MonthNo = 7 And DayNo = 3 And (WeekDayNo = 6 Or WeekDayNo = 7 Or WeekDayNo = 1) Then
            holiday = True
        End If
        If MonthNo = 7 And DayNo = 2 And (WeekDayNo = 7 Or WeekDayNo = 1) Then
            holiday = True
        End If
        If MonthNo = 7 And DayNo = 1 And WeekDayNo = 7 Then
            holiday = True
        End If
        'Labor Day
        If ((MonthNo = 9 And DayNo < 6) Or (MonthNo = 8 And DayNo > 29)) And WeekDayNo = 7 Then
            holiday = True
        End If
        ' These mark the first Monday of September (days 1 to 7) and the Saturday and Sunday
        ' before it, which can fall in August. For example, Monday Sept 1 comes with Saturday Aug
        ' 30 and Sunday Aug 31.
        If ((MonthNo = 9 And DayNo < 7) Or (MonthNo = 8 And DayNo > 30)) And WeekDayNo = 1 Then
            holiday = True
        End If
        If MonthNo = 9 And WeekDayNo = 2 And DayNo < 8 Then
            holiday = True
        End If
        'Thanksgiving
        If MonthNo = 11 And WeekDayNo = 5 And (DayNo > 21 And DayNo < 29) Then
            holiday = True
        End If
        ' These mark the fourth Thursday of November (days 22 to 28) and the Friday, Saturday and
        ' Sunday after it. The Sunday reaches December 1 when Thanksgiving falls on the 28th.
        If MonthNo = 11 And WeekDayNo = 6 And (DayNo > 22 And DayNo < 30) Then
            holiday = True
        End If
        If MonthNo = 11 And WeekDayNo = 7 And DayNo > 23 Then
            holiday = True
        End If
        If ((MonthNo = 11 And DayNo > 24) Or (MonthNo = 12 And DayNo = 1)) And WeekDayNo = 1 Then
            holiday = True
        End If
        'Christmas
        If MonthNo = 12 And DayNo = 24 And WeekDayNo = 6 Then
            holiday = True
        End If
        ' As with July, the 25th is always marked and nearby days only on weekdays that join it to
        ' a weekend. For example, the 25th on a Saturday also marks Friday the 24th and Sunday the
        ' 26th.
        If MonthNo = 12 And DayNo = 25 Then
            holiday = True
        End If
        If MonthNo = 12 And DayNo = 26 And WeekDayNo = 2 Then
            holiday = True
        End If
        If MonthNo = 12 And DayNo = 28 And WeekDayNo = 1 Then
            holiday = True
        End If
        If MonthNo = 12 And DayNo = 27 And (WeekDayNo = 7 Or WeekDayNo = 1) Then
            holiday = True
        End If
        If MonthNo = 12 And DayNo = 26 And (WeekDayNo = 7 Or WeekDayNo = 1 Or WeekDayNo = 2) Then
            holiday = True
        End If
        If MonthNo = 12 And DayNo = 25 Then
            holiday = True
        End If
        If MonthNo = 12 And DayNo = 24 And (WeekDayNo = 6 Or WeekDayNo = 7 Or WeekDayNo = 1) Then
            holiday = True
        End If
        If MonthNo = 12 And DayNo = 23 And (WeekDayNo = 7 Or WeekDayNo = 1) Then
            holiday = True
        End If
        If MonthNo = 12 And DayNo = 22 And WeekDayNo = 7 Then
            holiday = True
        End If


        Return holiday

    End Function

    ''' <summary>
    ''' Looks up Easter Sunday in a table indexed by Year - 2000, with the month in column 0 and the
    ''' day in column 1. Only rows 11 to 41 are filled, so other years from 2000 to 2100 give 0 and
    ''' 0, and years outside that span fall outside the bounds and throw. For example, 2018 reads
    ''' row 18 and gives 4 and 1, April 1.
    ''' </summary>
    Private Sub EasterDate(ByVal Year As Integer, ByRef Month As Integer, ByRef Day As Integer) 'Returns Month and Day of Easter for a given year
        Dim dates(100, 1) As Integer

        dates(11, 0) = 4
        dates(11, 1) = 24
        dates(12, 0) = 4
        dates(12, 1) = 8
        dates(13, 0) = 3
        dates(13, 1) = 31
        dates(14, 0) = 4
        dates(14, 1) = 20
        dates(15, 0) = 4
        dates(15, 1) = 5
        dates(16, 0) = 3
        dates(16, 1) = 27
        dates(17, 0) = 4
        dates(17, 1) = 16
        dates(18, 0) = 4
        dates(18, 1) = 1
        dates(19, 0) = 4
        dates(19, 1) = 21
        dates(20, 0) = 4
        dates(20, 1) = 12
        dates(21, 0) = 4
        dates(21, 1) = 4
        dates(22, 0) = 4
        dates(22, 1) = 17
        dates(23, 0) = 4
        dates(23, 1) = 9
        dates(24, 0) = 3
        dates(24, 1) = 31
        dates(25, 0) = 4
        dates(25, 1) = 20
        dates(26, 0) = 4
        dates(26, 1) = 5
        dates(27, 0) = 3
        dates(27, 1) = 28
        dates(28, 0) = 4
        dates(28, 1) = 16
        dates(29, 0) = 4
        dates(29, 1) = 1
        dates(30, 0) = 4
        dates(30, 1) = 21
        dates(31, 0) = 4
        dates(31, 1) = 13
        dates(32, 0) = 3
        dates(32, 1) = 28
        dates(33, 0) = 4
        dates(33, 1) = 17
        dates(34, 0) = 4
        dates(34, 1) = 9
        dates(35, 0) = 3
        dates(35, 1) = 25
        dates(36, 0) = 4
        dates(36, 1) = 13
        dates(37, 0) = 4
        dates(37, 1) = 5
        dates(38, 0) = 4
        dates(38, 1) = 25
        dates(39, 0) = 4
        dates(39, 1) = 10
        dates(40, 0) = 4
        dates(40, 1) = 1
        dates(41, 0) = 4
        dates(41, 1) = 21

        ' Both ByRef outputs are overwritten from the row, so the caller's starting values are
        ' never used.
        Month = dates(Year - 2000, 0)
        Day = dates(Year - 2000, 1)
    End Sub

End Class
