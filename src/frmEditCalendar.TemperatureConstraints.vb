' Lays out the calendar form and keeps a scrollable panel of per-activity temperature limits
' beside the map picture. The Resize handler repositions the fixed controls. When the toggle
' button reads "Calendar", it clears the panel and builds it again. ShowTemperatureConstraints
' creates one row of controls for each low limit and each high limit. It records in
' TemperatureToActivityMap which plot-plan bar each absolute row number came from. The Upd and Add
' click handlers get that row number back from the clicked button's Top and the scroll value, so
' the row layout and the handlers' arithmetic must stay in step, and RemoveControls must run
' before every rebuild.
Imports System.Math
Partial Public Class frmEditCalendar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns a day-of-year number into a "month/day" string using fixed non-leap month lengths, so
    ''' February always has 28 days. For DayNo 45, Daystart becomes 31; since 45 &gt; 31, it moves
    ''' to month 2 with Day 14 and Daystart 59, then stops, giving "2/14". DayNo 365 gives "12/31".
    ''' Zero or below skips the loop and returns "1/" followed by the number, and values above 365
    ''' run past the table's last index.
    ''' </summary>
    Private Function DayNoToDate(ByVal DayNo As Integer) As String
        Dim Day As Integer
        Dim Daystart As Integer
        Dim MonthNo As Integer
        Dim MonthDay As Integer()
        ' Index 0 is a zero placeholder, so MonthDay(n) is the length of month n.
        MonthDay = {0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        MonthNo = 1
        Day = DayNo
        ' Daystart is the day number of the last day of month MonthNo; it starts at 0, so after
        ' this step it is 31.
        Daystart += MonthDay(MonthNo)
        ' While DayNo lies past the current month, move to the next month; Day becomes the offset
        ' past the previous month's end, which is the day within the new month.
        While DayNo > Daystart
            MonthNo += 1
            Day = DayNo - Daystart
            Daystart += MonthDay(MonthNo)
        End While
        DayNoToDate = Trim(CStr(MonthNo)) + "/" + Trim(CStr(Day))
    End Function

    ''' <summary>
    ''' Keeps the form at least minHeight tall and repositions the fixed controls for the new size.
    ''' It then refreshes the constraint list, the map and the temperature panel.
    ''' </summary>
    Private Sub frmEditCalendar_Resize(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles Me.Resize
        'Check for minimum size
        If Me.Height < minHeight Then
            Me.Height = minHeight
        End If
        'Adjust size of objects with form size
        If courFont11Height > 0 And firstTime = False Then
            Call adjustSizes()
            ' The project point is rescaled by the ratio of picMap's height to Pict1's height, so
            ' it follows the map; for example, X 300 with picMap 200 high and Pict1 600 high gives
            ' X 100.
            If ExpertSystem.SProj.ProjectLocated And MapOpen Then
                ExpertSystem.SProj.ProjectPointLocation.X = _
                    ExpertSystem.SProj.ProjectLocation.X * picMap.Height / Pict1.Height
                ExpertSystem.SProj.ProjectPointLocation.Y = _
                    ExpertSystem.SProj.ProjectLocation.Y * picMap.Height / Pict1.Height
            End If
            ' The bottom-row buttons and check box keep their bottoms 50 pixels above the form's
            ' bottom edge.
            cmdSave.Top = Me.Height - cmdSave.Height - 50
            cmdClose.Top = Me.Height - cmdClose.Height - 50
            cmdLocate.Top = Me.Height - cmdLocate.Height - 50
            chkRandTempConstr.Top = Me.Height - chkRandTempConstr.Height - 50
            ' GroupBox1 stretches to 25 pixels from the form's right edge, and the toggle,
            ' all-years and add controls line up 40 pixels inside its right edge.
            GroupBox1.Width = Me.Width - GroupBox1.Left - 25
            cmdToggleMap.Left = GroupBox1.Width - cmdToggleMap.Width - 40
            chkAllYears.Left = cmdToggleMap.Left
            cmdAddConstraint.Left = cmdToggleMap.Left
            lstConstraints.Width = cmdToggleMap.Left - 21
            ' The entry row is split into four blocks, each a quarter of the list width: type at
            ' block 0, name at block 1, first and last day sharing block 2 as half blocks, and
            ' activity at block 3. With a list 400 wide, blockWidth is 100, giving lefts 5, 105,
            ' 205, 255 and 305, and each label is aligned to its field.
            blockWidth = lstConstraints.Width / 4
            cmbConstraintType.Left = 5
            cmbConstraintType.Width = blockWidth - 5
            Label4.Left = cmbConstraintType.Left
            txtConstraintName.Left = _
                cmbConstraintType.Left + blockWidth
            txtConstraintName.Width = blockWidth - 5
            Label5.Left = txtConstraintName.Left
            txtFirstDay.Left = _
                cmbConstraintType.Left + 2 * blockWidth
            txtFirstDay.Width = (blockWidth / 2 - 5)
            Label6.Left = txtFirstDay.Left
            txtLastDay.Left = _
                cmbConstraintType.Left + 5 * blockWidth / 2
            txtLastDay.Width = (blockWidth / 2 - 5)
            Label7.Left = txtLastDay.Left
            cmbActivity.Left = _
                cmbConstraintType.Left + 3 * blockWidth
            cmbActivity.Width = blockWidth
            Label1.Left = cmbActivity.Left
            ' The first two newCCW entries come from a full block with a floor of 20, and the two
            ' date entries from half a block with a floor of 10.
            newCCW(0) = Math.Max(20, (blockWidth - 2 * aaa) / (courFont11Height / sizeAdjust * aaa)) ' whole type names, as Winter Exclusion
            newCCW(1) = newCCW(0)
            newCCW(2) = Math.Max(10, (blockWidth / 2 - 2 * aaa) / (courFont11Height / sizeAdjust * aaa)) ' a whole date, as 10/15/2025
            newCCW(3) = newCCW(2)
        End If

        'Adjust positions of PlotPlanBars
        If lstConstraints.Items.Count > 0 Then
            ' Existing constraints are redrawn to match the new sizes; an empty list is skipped.
            RefreshConstraints(ExpertSystem.PlotConstraints)
        End If
        picMap.Refresh()
        ' cmdLocate is centred horizontally under the map.
        cmdLocate.Left = picMap.Left + picMap.Width / 2 - cmdLocate.Width / 2
        If cmdToggleMap.Text = "Calendar" Then
            ' The previous rows are disposed before rebuilding, because ShowTemperatureConstraints
            ' always creates new controls; without a located project the panel stays empty.
            RemoveControls(Me, picMap.Top - 5, picMap.Top + picMap.Height)
            If ExpertSystem.SProj.ProjectLocated Then Call ShowTemperatureConstraints()
        End If
    End Sub

    ' Temperature constraints instructions:
    ' ShowTemperatureConstraints shows all the active
    '       temperature constraints
    ' RemoveControls removes the controls created by ShowTemperatureConstraints
    ' AddTemperatureConstraint adds constraint to plot plan
    ' UpdateTemperatureConstraint changes values of plot plan 
    Private Sub ShowTemperatureConstraints()
        'This subroutine shows all the active
        ' temperature constraints
        Dim ActiveRows As Integer = 0
        Dim ScrollBarPos As Integer = 0
        Dim MaxRowsToShow As Integer
        Dim Name As String
        Dim RepeatNo As String
        Dim PlotPlanBarNum As Integer
        ' Each activity can give two rows, a low and a high limit, numbered from 1, hence indices
        ' up to twice numActivity. The array is indexed by row number, not by activity.
        ReDim TemperatureToActivityMap(2 * ExpertSystem.PlotPlan.numActivity)
        ' Column lefts start 10 pixels right of the map. They are kept in fields because the click
        ' handlers find a row's cells by matching these Left values.
        ActivityLeft = picMap.Left + picMap.Width + 10
        TemperatureLeft = ActivityLeft + 190
        FirstDayLeft = TemperatureLeft + 40
        LastDayLeft = FirstDayLeft + 80
        MMMLeft = LastDayLeft + 80
        UpdateLeft = MMMLeft + 70
        AddLeft = UpdateLeft + 60
        'Headings
        Dim lblHeading1 As New Label
        ' Headings sit on row 0 at picMap.Top, since ActiveRows is still 0; setting Parent adds
        ' each label to the form's controls.
        lblHeading1.Parent = Me
        lblHeading1.Width = 100
        lblHeading1.Height = rowHeight
        lblHeading1.Left = ActivityLeft
        lblHeading1.Top = picMap.Top + ActiveRows * (rowHeight + 5)
        lblHeading1.Text = "Activity"
        Dim lblHeading2 As New Label
        lblHeading2.Parent = Me
        lblHeading2.Width = 50
        lblHeading2.Height = rowHeight
        lblHeading2.Left = TemperatureLeft - 10
        lblHeading2.Top = picMap.Top + ActiveRows * (rowHeight + 5)
        lblHeading2.Text = "Temp"
        Dim lblHeading3 As New Label
        lblHeading3.Parent = Me
        lblHeading3.Width = 70
        lblHeading3.Height = rowHeight
        lblHeading3.Left = FirstDayLeft
        lblHeading3.Top = picMap.Top + ActiveRows * (rowHeight + 5)
        lblHeading3.Text = "First Day"
        Dim lblHeading4 As New Label
        lblHeading4.Parent = Me
        lblHeading4.Width = 70
        lblHeading4.Height = rowHeight
        lblHeading4.Left = LastDayLeft
        lblHeading4.Top = picMap.Top + ActiveRows * (rowHeight + 5)
        lblHeading4.Text = "Last Day"
        Dim lblHeading5 As New Label
        lblHeading5.Parent = Me
        lblHeading5.Width = 40
        lblHeading5.Height = rowHeight
        lblHeading5.Left = MMMLeft
        lblHeading5.Top = picMap.Top + ActiveRows * (rowHeight + 5)
        lblHeading5.Text = "Type"
        ' One row is kept for the headings: with picMap 400 high and rowHeight 20, 400 / 25 = 16
        ' rows fit, leaving 15 for data, and the division is rounded when stored.
        MaxRowsToShow = (picMap.Height / (rowHeight + 5)) - 1
        ' This first pass only counts rows to size the scroll bar, and it counts low limits
        ' (Temperature > 0) only. Outside the SProj calendar, only bars whose activity has
        ' RepeatNo 1 are listed.
        For PlotPlanBarNum = 0 To ExpertSystem.PlotPlan.numActivity - 1
            If ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).Temperature > 0 Then
                If ExpertSystem.CurrentCalendar = "SProj" Or _
                        ExpertSystem.PlotPlan.Activity(PlotPlanBarNum).RepeatNo = 1 Then
                    ActiveRows += 1
                End If
            End If
        Next PlotPlanBarNum
        ' The scroll bar is shown only when the counted rows exceed the space, with Maximum set to
        ' the rows that do not fit. Its Value is therefore how many rows are scrolled off the top.
        If ActiveRows > MaxRowsToShow Then
            vsbTempCons.Visible = True
            vsbTempCons.Maximum = ActiveRows - MaxRowsToShow
            vsbTempCons.Left = lblHeading5.Left + 200
            vsbTempCons.Top = picMap.Top + rowHeight
            vsbTempCons.Height = picMap.Height - rowHeight
            vsbTempCons.Refresh()
        End If
        ' ScrollBarPos and vsbTempCons.Value hold the same value through the loop; the first sets
        ' positions and the second the visibility test.
        ScrollBarPos = vsbTempCons.Value
        ' Row numbering restarts at 1 for the building pass, because row 0 is the heading row.
        ActiveRows = 0
        ActiveRows += 1
        ' A bar can give a low row and then a high row from the same counter, so a bar with both
        ' limits takes two consecutive row numbers.
        For PlotPlanBarNum = 0 To ExpertSystem.PlotPlan.numActivity - 1
            If ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).Temperature > 0 Then
                If ExpertSystem.CurrentCalendar = "SProj" Or _
                ExpertSystem.PlotPlan.Activity(PlotPlanBarNum).RepeatNo = 1 Then
                    ' Only rows numbered above the scroll value and at most MaxRowsToShow past it
                    ' get controls. With value 2 and rowHeight 20, row 3 is placed (3 - 2) * 25 =
                    ' 25 pixels below picMap.Top, just under the headings.
                    If ActiveRows > vsbTempCons.Value And _
                    ActiveRows <= (MaxRowsToShow + vsbTempCons.Value) Then
                        Dim txtTemperature As New Label
                        txtTemperature.Parent = Me
                        txtTemperature.Width = 180
                        txtTemperature.Height = rowHeight
                        txtTemperature.Left = ActivityLeft
                        txtTemperature.Top = _
                            picMap.Top + (ActiveRows - ScrollBarPos) * (rowHeight + 5)
                        txtTemperature.Text = ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).Activity
                        Dim txtTemperature2 As New TextBox
                        txtTemperature2.Parent = Me
                        txtTemperature2.Width = 30
                        txtTemperature2.Height = rowHeight
                        txtTemperature2.Left = TemperatureLeft
                        txtTemperature2.Top = _
                            picMap.Top + (ActiveRows - ScrollBarPos) * (rowHeight + 5)
                        txtTemperature2.TextAlign = _
                            HorizontalAlignment.Center
                        txtTemperature2.BorderStyle = BorderStyle.FixedSingle
                        txtTemperature2.Text = ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).Temperature
                        Dim txtTemp1day As New TextBox
                        txtTemp1day.Parent = Me
                        txtTemp1day.Width = 70
                        txtTemp1day.Height = rowHeight
                        txtTemp1day.Left = FirstDayLeft
                        txtTemp1day.Top = _
                            picMap.Top + (ActiveRows - ScrollBarPos) * (rowHeight + 5)
                        txtTemp1day.TextAlign = _
                            HorizontalAlignment.Center
                        txtTemp1day.BorderStyle = BorderStyle.FixedSingle
                        txtTemp1day.Text = _
                            CStrDateWOYear(ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).FirstDay)
                        ' A first day that formats as 12/31 is shown empty, as is a last day that
                        ' formats as 1/1; an empty first day later disables Add.
                        If txtTemp1day.Text = "12/31" Then txtTemp1day.Text = ""
                        Dim txtTemp2day As New TextBox
                        txtTemp2day.Parent = Me
                        txtTemp2day.Width = 70
                        txtTemp2day.Height = rowHeight
                        txtTemp2day.Left = LastDayLeft
                        txtTemp2day.Top = _
                            picMap.Top + (ActiveRows - ScrollBarPos) * (rowHeight + 5)
                        txtTemp2day.TextAlign = _
                            HorizontalAlignment.Center
                        txtTemp2day.BorderStyle = BorderStyle.FixedSingle
                        txtTemp2day.Text = _
                            CStrDateWOYear(ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).LastDay)
                        If txtTemp2day.Text = "1/1" Then txtTemp2day.Text = ""
                        Dim cboType As New ComboBox
                        cboType.Parent = Me
                        cboType.Width = 60
                        cboType.Height = rowHeight
                        cboType.Left = MMMLeft
                        cboType.Top = _
                            picMap.Top + (ActiveRows - ScrollBarPos) * (rowHeight + 5)
                        cboType.Items.Add("Max")
                        cboType.Items.Add("Mean")
                        cboType.Items.Add("Min")
                        cboType.Text = _
                            ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).MinMeanMax
                        ' The row counts as already added when a plot constraint whose name begins
                        ' with "Temperature" has tempNo equal to this row number; both its Upd and
                        ' Add buttons are then hidden.
                        Dim Found As Boolean = False
                        For i = 0 To ExpertSystem.numPlotConstraints - 1
                            Name = ExpertSystem.PlotConstraints(i).Name
                            RepeatNo = ExpertSystem.PlotConstraints(i).tempNo
                            If Mid(ExpertSystem.PlotConstraints(i).Name, 1, 11) = _
                                "Temperature" And _
                                ExpertSystem.PlotConstraints(i).tempNo = ActiveRows Then
                                Found = True
                            End If
                        Next
                        Dim cmdReplace As New Button
                        cmdReplace.Parent = Me
                        cmdReplace.Width = 50
                        cmdReplace.Height = rowHeight
                        ' On a low-resolution screen the buttons are 5 pixels taller; only Height
                        ' changes, so the Top the handlers use still matches the row.
                        If ExpertSystem.LowResScreen = True Then cmdReplace.Height += 5
                        cmdReplace.Left = UpdateLeft
                        cmdReplace.Top = _
                            picMap.Top + (ActiveRows - ScrollBarPos) * (rowHeight + 5)
                        cmdReplace.Text = "Upd"
                        ' No row data is attached to the button; the handler works out its row
                        ' from the button's Top.
                        AddHandler cmdReplace.Click, AddressOf UpdateTemperatureConstraint
                        If Found = True Then cmdReplace.Visible = False

                        Dim cmdAdd As New Button
                        cmdAdd.Parent = Me
                        cmdAdd.Width = 50
                        cmdAdd.Height = rowHeight
                        If ExpertSystem.LowResScreen = True Then cmdAdd.Height += 5
                        cmdAdd.Left = AddLeft
                        cmdAdd.Top = _
                            picMap.Top + (ActiveRows - ScrollBarPos) * (rowHeight + 5)
                        cmdAdd.Text = "Add"
                        ' Add is disabled when either date is earlier than 1/1/2000 or when the
                        ' first-day box was left empty.
                        If ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).FirstDay < _
                            CDate("1/1/2000") Or ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).LastDay < CDate("1/1/2000") Then
                            cmdAdd.Enabled = False
                        End If
                        AddHandler cmdAdd.Click, AddressOf AddTemperatureConstraint
                        If Found = True Then cmdAdd.Visible = False
                        If txtTemp1day.Text = "" Then cmdAdd.Enabled = False
                    End If
                    ' The map is filled for every counted row, shown or not. Row numbers therefore
                    ' stay absolute, and the handlers can add the scroll value back to a screen
                    ' position to reach the right bar.
                    TemperatureToActivityMap(ActiveRows) = PlotPlanBarNum
                    ActiveRows += 1
                End If
            End If
            'High temperature
            If ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).TemperatureHT > 0 Then
                If ExpertSystem.CurrentCalendar = "SProj" Or _
                ExpertSystem.PlotPlan.Activity(PlotPlanBarNum).RepeatNo = 1 Then
                    If ActiveRows > vsbTempCons.Value And _
                    ActiveRows <= (MaxRowsToShow + vsbTempCons.Value) Then
                        Dim txtTemperature As New Label
                        txtTemperature.Parent = Me
                        txtTemperature.Width = 180
                        txtTemperature.Height = rowHeight
                        txtTemperature.Left = ActivityLeft
                        txtTemperature.Top = _
                            picMap.Top + (ActiveRows - ScrollBarPos) * (rowHeight + 5)
                        txtTemperature.Text = ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).Activity
                        Dim txtTemperature2 As New TextBox
                        txtTemperature2.Parent = Me
                        txtTemperature2.Width = 30
                        txtTemperature2.Height = rowHeight
                        txtTemperature2.Left = TemperatureLeft
                        txtTemperature2.Top = _
                            picMap.Top + (ActiveRows - ScrollBarPos) * (rowHeight + 5)
                        txtTemperature2.TextAlign = _
                            HorizontalAlignment.Center
                        txtTemperature2.BorderStyle = BorderStyle.FixedSingle
                        txtTemperature2.Text = ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).TemperatureHT
                        Dim txtTemp1day As New TextBox
                        txtTemp1day.Parent = Me
                        txtTemp1day.Width = 70
                        txtTemp1day.Height = rowHeight
                        txtTemp1day.Left = FirstDayLeft
                        txtTemp1day.Top = _
                            picMap.Top + (ActiveRows - ScrollBarPos) * (rowHeight + 5)
                        txtTemp1day.TextAlign = _
                            HorizontalAlignment.Center
                        txtTemp1day.BorderStyle = BorderStyle.FixedSingle
                        txtTemp1day.Text = _
                            CStrDateWOYear(ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).FirstDayHT)
                        If txtTemp1day.Text = "12/31" Then txtTemp1day.Text = ""
                        Dim txtTemp2day As New TextBox
                        txtTemp2day.Parent = Me
                        txtTemp2day.Width = 70
                        txtTemp2day.Height = rowHeight
                        txtTemp2day.Left = LastDayLeft
                        txtTemp2day.Top = _
                            picMap.Top + (ActiveRows - ScrollBarPos) * (rowHeight + 5)
                        txtTemp2day.TextAlign = _
                            HorizontalAlignment.Center
                        txtTemp2day.BorderStyle = BorderStyle.FixedSingle
                        txtTemp2day.Text = _
                            CStrDateWOYear(ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).LastDayHT)
                        If txtTemp2day.Text = "1/1" Then txtTemp2day.Text = ""
                        Dim cboTypeHT As New ComboBox
                        cboTypeHT.Parent = Me
                        cboTypeHT.Width = 60
                        cboTypeHT.Height = rowHeight
                        cboTypeHT.Left = MMMLeft
                        cboTypeHT.Top = _
                            picMap.Top + (ActiveRows - ScrollBarPos) * (rowHeight + 5)
                        cboTypeHT.Items.Add("Max")
                        cboTypeHT.Items.Add("Mean")
                        cboTypeHT.Items.Add("Min")
                        cboTypeHT.Text = _
                            ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).MinMeanMaxHT
                        Dim Found As Boolean = False
                        For i = 0 To ExpertSystem.numPlotConstraints - 1
                            Name = ExpertSystem.PlotConstraints(i).Name
                            RepeatNo = ExpertSystem.PlotConstraints(i).tempNo
                            If Mid(ExpertSystem.PlotConstraints(i).Name, 1, 11) = _
                                "Temperature" And _
                                ExpertSystem.PlotConstraints(i).tempNo = ActiveRows Then
                                Found = True
                            End If
                        Next
                        Dim cmdReplaceHT As New Button
                        cmdReplaceHT.Parent = Me
                        cmdReplaceHT.Width = 50
                        cmdReplaceHT.Height = rowHeight
                        If ExpertSystem.LowResScreen = True Then cmdReplaceHT.Height += 5
                        cmdReplaceHT.Left = UpdateLeft
                        cmdReplaceHT.Top = _
                            picMap.Top + (ActiveRows - ScrollBarPos) * (rowHeight + 5)
                        cmdReplaceHT.Text = "Upd"
                        AddHandler cmdReplaceHT.Click, AddressOf UpdateTemperatureConstraint
                        If Found = True Then cmdReplaceHT.Visible = False

                        Dim cmdAddHT As New Button
                        cmdAddHT.Parent = Me
                        cmdAddHT.Width = 50
                        cmdAddHT.Height = rowHeight
                        If ExpertSystem.LowResScreen = True Then cmdAddHT.Height += 5
                        cmdAddHT.Left = AddLeft
                        cmdAddHT.Top = _
                            picMap.Top + (ActiveRows - ScrollBarPos) * (rowHeight + 5)
                        cmdAddHT.Text = "Add"
                        If ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).FirstDayHT < _
                            CDate("1/1/2000") Or ExpertSystem.PlotPlan.Temperatures(PlotPlanBarNum).LastDayHT < CDate("1/1/2000") Then
                            cmdAddHT.Enabled = False
                        End If
                        AddHandler cmdAddHT.Click, AddressOf AddTemperatureConstraint
                        If Found = True Then cmdAddHT.Visible = False
                        If txtTemp1day.Text = "" Then cmdAddHT.Enabled = False
                    End If
                    TemperatureToActivityMap(ActiveRows) = PlotPlanBarNum
                    ActiveRows += 1
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Disposes the Labels, TextBoxes, Buttons and ComboBoxes of ctrlParent whose Top lies strictly
    ''' between the two bounds; controls of other types are left in place.
    ''' </summary>
    Private Sub RemoveControls(ByVal ctrlParent As Control, _
                ByVal topOfRange As Integer, _
                ByVal botOfRange As Integer)
        Dim ctrl As Control
        Dim ctrlRemoved As Integer
        ' Passes repeat until one disposes nothing, so a control the enumeration skips as disposed
        ' controls leave the collection is caught on a later pass.
        Do
            ctrlRemoved = 0
            For Each ctrl In ctrlParent.Controls
                ' Any Label, TextBox, Button or ComboBox whose Top lies strictly inside the band
                ' is disposed, which removes it, including designer controls. Fixed controls must
                ' stay outside the band. Callers pass picMap.Top - 5 so the heading row at
                ' picMap.Top is inside it.
                If TypeOf ctrl Is Label Then
                    If ctrl.Top > topOfRange And _
                        ctrl.Top < botOfRange Then
                        ctrl.Dispose()
                        ctrlRemoved += 1
                    End If
                End If
                If TypeOf ctrl Is TextBox Then
                    If ctrl.Top > topOfRange And _
                        ctrl.Top < botOfRange Then
                        ctrl.Dispose()
                        ctrlRemoved += 1
                    End If
                End If
                If TypeOf ctrl Is Button Then
                    If ctrl.Top > topOfRange And _
                        ctrl.Top < botOfRange Then
                        ctrl.Dispose()
                        ctrlRemoved += 1
                    End If
                End If
                If TypeOf ctrl Is ComboBox Then
                    If ctrl.Top > topOfRange And _
                        ctrl.Top < botOfRange Then
                        ctrl.Dispose()
                        ctrlRemoved += 1
                    End If
                End If
            Next
        Loop While ctrlRemoved > 0
    End Sub

    ''' <summary>
    ''' Click handler for a row's Add button. It copies the row's activity, name and dates into the
    ''' constraint entry controls and hides the row's buttons. It then adds the constraint once in
    ''' the SProj calendar, or once per co-repeat otherwise.
    ''' </summary>
    Private Sub AddTemperatureConstraint(ByVal sender As Object, _
                ByVal e As System.EventArgs)
        ' The row number comes from reversing the layout formula: with rowHeight 20, a button 25
        ' pixels below picMap.Top and scroll value 2 gives 25 / 25 + 2 = 3, the absolute row used
        ' to index TemperatureToActivityMap.
        temperatureNum = ((DirectCast(sender, Button).Top - picMap.Top) / _
                (rowHeight + 5)) + vsbTempCons.Value
        cmdAddConstraint.Text = "Add"
        If DirectCast(sender, Button).Text = "Add" Then
            ' The string "False" is converted to the Boolean False.
            DirectCast(sender, Button).Visible = "False"
            cmbConstraintType.Text = ExpertSystem.PlotPlan.Temperatures(TemperatureToActivityMap(temperatureNum)).Activity
            txtConstraintName.Text = ExpertSystem.PlotPlan.Temperatures(TemperatureToActivityMap(temperatureNum)).Name
            ' Cells of the clicked row are matched by equal Top and by a Left equal to the column
            ' positions stored by ShowTemperatureConstraints, so those fields must not change
            ' between building and clicking.
            For Each ctl As Control In Me.Controls
                If TypeOf ctl Is TextBox Then
                    If ctl.Top = DirectCast(sender, Button).Top And _
                        ctl.Left = FirstDayLeft Then txtFirstDay.Text = ctl.Text
                    If ctl.Top = DirectCast(sender, Button).Top And _
                        ctl.Left = LastDayLeft Then txtLastDay.Text = ctl.Text
                End If
                If TypeOf ctl Is Button Then
                    If ctl.Top = DirectCast(sender, Button).Top And _
                    ctl.Left = UpdateLeft Then ctl.Visible = False
                End If
            Next ctl
            ' In the SProj calendar the activity name is used as it stands. Otherwise each repeat
            ' number from 1 to numCoRepeats is put directly before the name with no separator,
            ' with one AddConstraint call per number. All entry controls are set before each call.
            If ExpertSystem.CurrentCalendar = "SProj" Then
                cmbActivity.Text = ExpertSystem.PlotPlan.Temperatures(TemperatureToActivityMap(temperatureNum)).Activity
                Call AddConstraint()
            Else
                For i = 1 To ExpertSystem.PlotPlan.Activity(TemperatureToActivityMap(temperatureNum)).numCoRepeats
                    cmbActivity.Text = Trim(CStr(i)) & _
                            ExpertSystem.PlotPlan.Temperatures(TemperatureToActivityMap(temperatureNum)).Activity
                    Call AddConstraint()
                Next i
            End If
        End If
        ' These two resets run whatever the clicked button's caption.
        chkAllYears.Checked = True
        lstConstraints.SelectedIndex = -1
    End Sub
    ''' <summary>
    ''' Click handler for a row's Upd button. It writes the row's temperature and its Max/Mean/Min
    ''' choice back into the bar's Temperatures entry and passes them to UpdateTempConst. It then
    ''' builds the panel again.
    ''' </summary>
    Private Sub UpdateTemperatureConstraint(ByVal sender As Object, _
                    ByVal e As System.EventArgs)
        Dim LowOrHighTemperature As Boolean
        ' The row number is found the same way as in AddTemperatureConstraint.
        temperatureNum = ((DirectCast(sender, Button).Top - picMap.Top) / _
                (rowHeight + 5)) + vsbTempCons.Value
        If DirectCast(sender, Button).Text = "Upd" Then
            For Each ctl As Control In Me.Controls
                If TypeOf ctl Is TextBox Then
                    If ctl.Top = DirectCast(sender, Button).Top And _
                           ctl.Left = TemperatureLeft Then
                        ' Which limit is written depends on the value typed, not on which row was
                        ' clicked: below 68 goes to Temperature and 68 or more to TemperatureHT,
                        ' so 50 updates the low limit and 85 the high one. The text is converted
                        ' to a number for this comparison, so text that is not a number raises a
                        ' conversion error.
                        If ctl.Text < 68 Then
                            ExpertSystem.PlotPlan.Temperatures(TemperatureToActivityMap(temperatureNum)).Temperature = ctl.Text
                            LowOrHighTemperature = False
                        Else
                            ExpertSystem.PlotPlan.Temperatures(TemperatureToActivityMap(temperatureNum)).TemperatureHT = ctl.Text
                            LowOrHighTemperature = True
                        End If
                    End If
                End If
                If TypeOf ctl Is ComboBox Then
                    If ctl.Top = DirectCast(sender, Button).Top Then
                        ' The flag is set by the temperature box, which comes earlier in the
                        ' form's controls because ShowTemperatureConstraints creates it before the
                        ' combo on the same row.
                        If Not LowOrHighTemperature Then
                            ExpertSystem.PlotPlan.Temperatures(TemperatureToActivityMap(temperatureNum)).Type = ctl.Text
                            ExpertSystem.PlotPlan.Temperatures(TemperatureToActivityMap(temperatureNum)).MinMeanMax = ctl.Text
                        Else
                            ExpertSystem.PlotPlan.Temperatures(TemperatureToActivityMap(temperatureNum)).TypeHT = ctl.Text
                            ExpertSystem.PlotPlan.Temperatures(TemperatureToActivityMap(temperatureNum)).MinMeanMaxHT = ctl.Text
                        End If
                    End If
                End If
            Next ctl
            ' The rows are disposed and built again, so the new values and the recomputed Upd/Add
            ' visibility are shown.
            Call UpdateTempConst(TemperatureToActivityMap(temperatureNum), LowOrHighTemperature)
            Call RemoveControls(Me, picMap.Top - 5, picMap.Top + picMap.Height)
            Call ShowTemperatureConstraints()
        End If
    End Sub

End Class
