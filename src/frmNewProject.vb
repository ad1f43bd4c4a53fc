''' <summary>
''' Collects a new or reopened project's basic parameters and, on OK, writes them into
''' ExpertSystem's main project and plan and into each stage's copies, then builds the schedule.
''' Load fills ExpertSystem's template library and critical items from text files when they are
''' still empty, and lists the project types and letting dates. Picking a project type copies
''' template data, can append a saved template read from an .est file, or turns on multi-stage mode,
''' where each stage gets a row holding a combo box and a Review button. The start date follows the
''' letting date plus the award days plus the start days. StillInitializing keeps the letting-date
''' handlers from acting until Load ends, and StartDate tells the shared calendar which text box to
''' fill.
''' </summary>
Public Class frmNewProject
    ''' <summary>
    ''' True while the shared MonthCalendar1 writes into txtStartDate, False while it writes into
    ''' txtComplDate. The calendar buttons and the letting-date handlers set it.
    ''' </summary>
    Dim StartDate As Boolean
    ''' <summary>
    ''' Stays True until the end of frmNewProject_Load, so the letting-date handlers do not compute
    ''' a start date while Load is filling the controls.
    ''' </summary>
    Dim StillInitializing As Boolean = True
    ''' <summary>
    ''' Form height saved before the calendar opens. Picking a date, or toggling the start calendar
    ''' off, sets the height back to it.
    ''' </summary>
    Dim oldHeight As Integer
    ''' <summary>
    ''' True only while cmbLettingDate_LostFocus is writing the start date. txtStartDate_TextChanged
    ''' tests it.
    ''' </summary>
    Dim LDChange As Boolean
    ''' <summary>
    ''' cmbLettingDate_LostFocus recomputes the start date only while this is False.
    ''' </summary>
    Dim SDSet As Boolean
    Public numStagesReviewed As Integer = 0

    ''' <summary>
    ''' Appends each activity of PL whose name is not yet a critical item. The name is checked
    ''' against every critical item, including ones appended earlier in this loop, so a name
    ''' repeated in PL is added only once.
    ''' </summary>
    Private Sub addActToCI(ByRef PL As ScheduleTemplate)
        For b = 0 To PL.numActivity - 1
            Dim IsCI As Boolean = False
            For c = 0 To ExpertSystem.numCriticalItems - 1
                If ExpertSystem.CriticalItems(c).name = PL.Activity(b).Name Then
                    IsCI = True

                End If
            Next
            If IsCI = False Then
                ' Grows the array by one slot at index numCriticalItems. The count goes up only
                ' after the slot is filled.
                ReDim Preserve ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems)
                ' Mid takes the first 12 characters. A shorter name is kept whole.
                ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).shortname = Mid(PL.Activity(b).Name, 1, 12)
                ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).name = PL.Activity(b).Name
                ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).unit = PL.Activity(b).Units
                ExpertSystem.numCriticalItems += 1
            End If

        Next
    End Sub
    ''' <summary>
    ''' Copies the form's values into a project and its plan. CDate and CInt throw when the letting
    ''' date, start date or day-count boxes hold text they cannot convert, so those boxes must be
    ''' valid before any caller runs this.
    ''' </summary>
    Private Sub assignBP(ByRef SP As SchdProject, ByRef PL As ScheduleTemplate)
        SP.ContractType = cmbContractType.Text
        SP.ProjectType = cmbProjectType.Text
        SP.StartDate = CDate(txtStartDate.Text)
        PL.StartDate = CDate(txtStartDate.Text)
        ' Latest allowed date is December 31 of the ninth year after the start year. A start in
        ' year Y gives December 31 of Y+9.
        ExpertSystem.LatestDate = CDate("12/31/" & CStr(Year(SP.StartDate) + 9))
        ' An empty completion box makes LatestDate the finish and leaves CompletionDateSpecified
        ' untouched. A filled box sets that flag.
        If txtComplDate.Text = "" Then
            SP.FinishDate = ExpertSystem.LatestDate
        Else
            SP.FinishDate = CDate(txtComplDate.Text)
            PL.CompletionDateSpecified = True
        End If

        SP.LettingDate = CDate(cmbLettingDate.Text)
        SP.DaysToAward = CInt(txtDaysToAward.Text)
        SP.DaysToStart = CInt(txtDaysToStart.Text)
    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Runs numStages+1 times. b=0 fills the main SProj and Plan, and b=1..numStages fill
        ' Stages(b-1). With 3 stages, the main project and Stages(0) through Stages(2) all get the
        ' same form values. The multi-stage loop further down later chains their start dates.
        For b = 0 To ExpertSystem.numStages

            If b = 0 Then
                assignBP(ExpertSystem.SProj, ExpertSystem.Plan)
            Else
                assignBP(ExpertSystem.Stages(b - 1).SProj, ExpertSystem.Stages(b - 1).Plan)
            End If
        Next
        ' cmdReview is visible only after a project type was picked, because the selection handler
        ' shows it, and before Review or Define Stages was clicked, because that click hides it.
        ' Only in that case are the template's activities and resources copied here.
        If cmdReview.Visible = True Then
            ExpertSystem.SProj.numTemplateActivities = ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).numActivity
            ' Rows of the first dimension: 0 is the name, 1 the predecessor string, 2 the
            ' duration, 3 the cost, 4 the price, and 5 onward the resource needs. With 2 resources
            ' the rows are 0 to 8, and resources use rows 5 and 6.
            ReDim ExpertSystem.SProj.TemplateActivities(5 + ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).numResource + 1, ExpertSystem.SProj.numTemplateActivities - 1)
            ExpertSystem.SProj.numTemplateResources = ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).numResource
            ReDim ExpertSystem.SProj.Resources(ExpertSystem.SProj.numTemplateResources - 1)
            For b = 0 To ExpertSystem.SProj.numTemplateResources - 1
                ExpertSystem.SProj.Resources(b).Name = ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).PResource(b).Name
                ExpertSystem.SProj.Resources(b).numAvail = ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).PResource(b).numAvail
            Next

            For b = 0 To ExpertSystem.SProj.numTemplateActivities - 1
                ExpertSystem.SProj.TemplateActivities(0, b) = ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).ActivityName(b)
                ExpertSystem.SProj.TemplateActivities(1, b) = ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).PredString(b)
                ' Duration, cost, price and resource needs are copied only in cash-flow mode.
                ' Otherwise rows 2 and up stay Nothing.
                If ExpertSystem.CashFlow = True Then
                    ExpertSystem.SProj.TemplateActivities(2, b) = ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).Duration(b)
                    ExpertSystem.SProj.TemplateActivities(3, b) = ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).Cost(b)
                    ExpertSystem.SProj.TemplateActivities(4, b) = ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).Price(b)
                    For c = 0 To ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).numResource - 1
                        ExpertSystem.SProj.TemplateActivities(5 + c, b) = ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).AResource(b, c).numReqd
                    Next
                End If
                Dim actName As String = ExpertSystem.SProj.TemplateActivities(0, b)
                Dim predStr As String = ExpertSystem.SProj.TemplateActivities(1, b)

            Next

        End If
        ' The rate list is built only while numEVTAZOTypes is 0, so a later OK click reuses it.
        If ExpertSystem.numEVTAZOTypes = 0 Then
            Dim filename As String
            ' Cash-flow mode reads the file from FileDirectory. The other mode opens the name
            ' relative to the working directory.
            If ExpertSystem.CashFlow = True Then
                filename = ExpertSystem.FileDirectory & "CFIDOTProdRates.txt"
            Else
                filename = "IDOTProdRates.txt"
            End If
            Dim fsRates As New System.IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
            Dim srRates As New System.IO.StreamReader(fsRates)
            ' The first line is the entry count. It is converted from text to Integer on
            ' assignment.
            ExpertSystem.numEVTAZOTypes = srRates.ReadLine()
            ' Room for the file's entries plus numNewCIs slots at the end. Those slots are filled
            ' from the newest critical items after the read.
            ReDim ExpertSystem.EVTAZOActivities(ExpertSystem.numEVTAZOTypes + ExpertSystem.numNewCIs - 1)
            Dim rateLine As String
            Dim idx As Integer = 0
            Do
                rateLine = srRates.ReadLine
                ' Each line holds Name, Unit, Low and High separated by commas. ReadStr returns
                ' the numbered field.
                ExpertSystem.EVTAZOActivities(idx).Name = ReadStr(rateLine, 1, ",")
                ExpertSystem.EVTAZOActivities(idx).Unit = ReadStr(rateLine, 2, ",")
                ExpertSystem.EVTAZOActivities(idx).Low = CSng(ReadStr(rateLine, 3, ","))
                ExpertSystem.EVTAZOActivities(idx).High = CSng(ReadStr(rateLine, 4, ","))
                idx += 1
            Loop While idx < ExpertSystem.numEVTAZOTypes
            srRates.Close()

            ' For an opened single-stage project, plan activities that are not master activities
            ' and are missing from the file are appended after the file entries, each with its
            ' name and units.
            If ExpertSystem.StartAction = "OpenProject" Then
                If ExpertSystem.numStages = 0 Then
                    For b = 0 To ExpertSystem.Plan.numActivity - 1
                        If ExpertSystem.Plan.Activity(b).MasterActivity = False Then
                            Dim HaveItem As Boolean = False
                            For c = 0 To ExpertSystem.numEVTAZOTypes - 1
                                If ExpertSystem.EVTAZOActivities(c).Name = ExpertSystem.Plan.Activity(b).Name Then
                                    HaveItem = True
                                End If

                            Next
                            If HaveItem = False Then
                                ' The numNewCIs slots reserved after the entries move up with them.
                                ReDim Preserve ExpertSystem.EVTAZOActivities(ExpertSystem.numEVTAZOTypes + ExpertSystem.numNewCIs)
                                ExpertSystem.EVTAZOActivities(ExpertSystem.numEVTAZOTypes).Name = ExpertSystem.Plan.Activity(b).Name
                                ExpertSystem.EVTAZOActivities(ExpertSystem.numEVTAZOTypes).Unit = ExpertSystem.Plan.Activity(b).Units
                                ExpertSystem.numEVTAZOTypes += 1
                            End If
                        End If
                    Next
                Else

                End If
            End If


            ' The last numNewCIs critical items fill the slots reserved after the file entries.
            ' With 10 critical items and 2 new ones, items 8 and 9 go to numEVTAZOTypes and
            ' numEVTAZOTypes + 1.
            For b = 0 To ExpertSystem.numNewCIs - 1
                ExpertSystem.EVTAZOActivities(ExpertSystem.numEVTAZOTypes + b).Name = ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems - ExpertSystem.numNewCIs + b).Name
                ExpertSystem.EVTAZOActivities(ExpertSystem.numEVTAZOTypes + b).Unit = ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems - ExpertSystem.numNewCIs + b).Unit
                ExpertSystem.EVTAZOActivities(ExpertSystem.numEVTAZOTypes + b).Low = ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems - ExpertSystem.numNewCIs + b).Low
                ExpertSystem.EVTAZOActivities(ExpertSystem.numEVTAZOTypes + b).High = ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems - ExpertSystem.numNewCIs + b).High
            Next
            ' The count now includes the reserved slots filled just above.
            ExpertSystem.numEVTAZOTypes += ExpertSystem.numNewCIs
            ' Any plan activity still missing gets an entry holding only its name, with no unit
            ' and no rates.
            For c = 0 To ExpertSystem.Plan.numActivity - 1
                Dim HaveItem As Boolean = False
                For d = 0 To ExpertSystem.numEVTAZOTypes - 1
                    If ExpertSystem.EVTAZOActivities(d).Name = ExpertSystem.Plan.Activity(c).Name Then
                        HaveItem = True
                    End If

                Next
                Dim d1 As String = ExpertSystem.Plan.Activity(c).Name
                If HaveItem = False Then
                    If Len(ExpertSystem.Plan.Activity(c).Name) > 10 Then
                        ' Names longer than 10 characters that end in "Parallel" or "Series" are
                        ' skipped. "Paving Series" (13 characters) is skipped, while "Series"
                        ' alone (6 characters) goes to the else branch and is added. The length
                        ' guard keeps Mid's start at 4 or more, since Mid throws when the start is
                        ' below 1.
                        If (Mid(ExpertSystem.Plan.Activity(c).Name, Len(ExpertSystem.Plan.Activity(c).Name) - 7, 8) <> "Parallel") And (Mid(ExpertSystem.Plan.Activity(c).Name, Len(ExpertSystem.Plan.Activity(c).Name) - 5, 6) <> "Series") Then
                            ReDim Preserve ExpertSystem.EVTAZOActivities(ExpertSystem.numEVTAZOTypes)
                            ExpertSystem.EVTAZOActivities(ExpertSystem.numEVTAZOTypes).Name = ExpertSystem.Plan.Activity(c).Name
                            ExpertSystem.numEVTAZOTypes += 1
                        End If
                    Else
                        ReDim Preserve ExpertSystem.EVTAZOActivities(ExpertSystem.numEVTAZOTypes)
                        ExpertSystem.EVTAZOActivities(ExpertSystem.numEVTAZOTypes).Name = ExpertSystem.Plan.Activity(c).Name
                        ExpertSystem.numEVTAZOTypes += 1

                    End If
                End If
            Next
        End If

        ' The Schedule flag is set before RefreshSchedule runs.
        ExpertSystem.Schedule = True
        If ExpertSystem.numStages = 0 Then
            ' After the refresh, messages are pumped with DoEvents until ExpertSystem.CalendarOpen
            ' turns False. This keeps the UI responsive while the code waits.
            ExpertSystem.RefreshSchedule()
            Do
                My.Application.DoEvents()
            Loop While ExpertSystem.CalendarOpen
        Else
            ' Each stage in turn is copied into the main SProj, Plan and PlotPlan, scheduled
            ' there, and copied back. Every stage after the first starts the day after the
            ' previous stage's finish, so a stage ending on the last day of a month is followed by
            ' one starting on the first of the next. The copy-back must come before the next pass,
            ' because that pass reads the previous stage's finish.
            For b = 0 To ExpertSystem.numStages - 1
                If b > 0 Then ExpertSystem.Stages(b).SProj.StartDate = DateAdd(DateInterval.Day, 1, ExpertSystem.Stages(b - 1).SProj.FinishDate)
                CopySProj(ExpertSystem.Stages(b).SProj, ExpertSystem.SProj)
                CopyPlan(ExpertSystem.Stages(b).Plan, ExpertSystem.Plan, True, 1)
                CopyPlan(ExpertSystem.Stages(b).PlotPlan, ExpertSystem.PlotPlan, True, 2)

                ' StageNo is set before RefreshSchedule so that the refresh works on this stage.
                ExpertSystem.StageNo = b
                ExpertSystem.RefreshSchedule()
                Do
                    My.Application.DoEvents()
                Loop While ExpertSystem.CalendarOpen
                CopySProj(ExpertSystem.SProj, ExpertSystem.Stages(b).SProj)
                CopyPlan(ExpertSystem.Plan, ExpertSystem.Stages(b).Plan, True, 3)
                CopyPlan(ExpertSystem.PlotPlan, ExpertSystem.Stages(b).PlotPlan, True, 4)
            Next
        End If
        ' A single-stage project hides the MultiStage menu. The New and Open Project items are
        ' hidden once a project is set up.
        If ExpertSystem.numStages < 1 Then ExpertSystem.MultiStageToolStripMenuItem.Visible = False
        ExpertSystem.editPIfromNew = False
        ExpertSystem.NewProjectToolStripMenuItem.Visible = False
        ExpertSystem.OpenProjectToolStripMenuItem.Visible = False
        ExpertSystem.BringToFront()

        If ExpertSystem.MultiStage = True Then
            ' The MultiStage menu lists the stages; choosing one shows it.
            For b = 0 To ExpertSystem.numStages - 1
                ' Each stage name becomes a menu item handled by MultiStageSelected.
                ExpertSystem.MultiStageToolStripMenuItem.DropDownItems.Add(ExpertSystem.Stages(b).stageName, Nothing, AddressOf ExpertSystem.MultiStageSelected)
            Next
            ExpertSystem.MSTemplate = True
            ' After the staging loop, StageNo holds numStages-1, so the first argument is
            ' numStages-2. With 3 stages it is 1.
            ExpertSystem.MSSelected(ExpertSystem.StageNo - 1, 0)
        End If
        ' Reads tab-separated Year, ContractNo, District and Description lines until a line
        ' reading "END". numCDs starts again at 0, so each OK click overwrites the entries from
        ' the start. ContractDescriptions is not resized here and must already be large enough.
        Dim fname As String = "ContractDescriptions.txt"
        Dim fs As New System.IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
        Dim sr As New System.IO.StreamReader(fs)
        numCDs = 0
        Dim nextLine As String
        nextLine = sr.ReadLine
        Do While (nextLine <> "END")
            ContractDescriptions(numCDs).Year = ReadInt(nextLine, 1, Chr(9))
            ContractDescriptions(numCDs).ContractNo = ReadStr(nextLine, 2, Chr(9))
            ContractDescriptions(numCDs).District = ReadStr(nextLine, 3, Chr(9))
            ' A one-digit district gets a leading zero, so "5" becomes "05". Two-digit districts
            ' are kept as they are.
            If Len(ContractDescriptions(numCDs).District) = 1 Then ContractDescriptions(numCDs).District = "0" & ContractDescriptions(numCDs).District
            ContractDescriptions(numCDs).Description = ReadStr(nextLine, 4, Chr(9))
            numCDs += 1
            nextLine = sr.ReadLine
        Loop
        sr.Close()
        ' Only a new project asks to be saved. If a file name is known, the project is written to
        ' it through SaveProject. Otherwise it is named "NewProject" and the Save As menu item is
        ' clicked.
        If ExpertSystem.StartAction = "NewProject" Then
            If MsgBox("Save Project?", MsgBoxStyle.YesNo, "Save") = MsgBoxResult.Yes Then
                If ExpertSystem.ProjectFileName <> "" Then
                    Dim fs1 As New System.IO.FileStream(ExpertSystem.ProjectFileName, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
                    Dim sw1 As New System.IO.StreamWriter(fs1)
                    ExpertSystem.SaveProject(sw1)

                Else
                    ExpertSystem.ProjectName = "NewProject"
                    ExpertSystem.SaveProjectAsToolStripMenuItem.PerformClick()
                End If
            End If

        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the picked date into whichever box StartDate selects, hides the calendar and restores
    ''' the height saved when it was opened.
    ''' </summary>
    Private Sub MonthCalendar1_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateSelected
        If StartDate = True Then
            txtStartDate.Text = e.Start.ToShortDateString
        Else
            txtComplDate.Text = e.Start.ToShortDateString
        End If
        MonthCalendar1.Visible = False
        Me.Height = oldHeight
    End Sub


    ''' <summary>
    ''' Handles a letting date typed by hand. Start date = letting date + award days + start days,
    ''' so 30 award days and 14 start days give a start 44 days after letting. Val turns empty or
    ''' non-numeric day boxes into 0, while CDate throws if the letting text is not a date.
    ''' </summary>
    Private Sub cmbLettingDate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLettingDate.LostFocus
        If (StillInitializing = False) And (cmbLettingDate.Text <> "") Then
            LDChange = True
            If SDSet = False Then
                txtStartDate.Text = DateAdd(DateInterval.Day, Val(txtDaysToAward.Text) + Val(txtDaysToStart.Text), CDate(cmbLettingDate.Text))
            End If
            LDChange = False
        End If
        ' After leaving the letting date, the calendar targets the start box.
        StartDate = True
    End Sub

    ''' <summary>
    ''' Same computation when a letting date is picked from the list. Load's own selection of the
    ''' first letting date comes after StillInitializing is cleared, so it does fill the start date.
    ''' </summary>
    Private Sub cmbLettingDate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLettingDate.SelectedIndexChanged
        If StillInitializing = False Then
            txtStartDate.Text = DateAdd(DateInterval.Day, Val(txtDaysToAward.Text) + Val(txtDaysToStart.Text), CDate(cmbLettingDate.Text))
        End If
        StartDate = True
    End Sub
    ''' <summary>
    ''' Recomputes the start date only while a list item is selected (SelectedIndex 0 or more). A
    ''' letting date typed by hand is not recomputed here.
    ''' </summary>
    Private Sub txtDaysToAward_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDaysToAward.TextChanged
        If cmbLettingDate.SelectedIndex >= 0 Then
            txtStartDate.Text = DateAdd(DateInterval.Day, Val(txtDaysToAward.Text) + Val(txtDaysToStart.Text), CDate(cmbLettingDate.Text))
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the award-days handler: the start date is recomputed only while a listed
    ''' letting date is selected.
    ''' </summary>
    Private Sub txtDaysToStart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDaysToStart.TextChanged
        If cmbLettingDate.SelectedIndex >= 0 Then
            txtStartDate.Text = DateAdd(DateInterval.Day, Val(txtDaysToAward.Text) + Val(txtDaysToStart.Text), CDate(cmbLettingDate.Text))
        End If
    End Sub

    ''' <summary>
    ''' Toggles the calendar under the start box. The form grows to show the calendar plus a
    ''' 60-pixel margin, and a second click shrinks it back.
    ''' </summary>
    Private Sub cmdStartCalendar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStartCalendar.Click
        If MonthCalendar1.Visible = False Then

            MonthCalendar1.Top = txtStartDate.Top + txtStartDate.Height
            MonthCalendar1.Left = Label4.Left
            oldHeight = Me.Height
            Me.Height = MonthCalendar1.Top + MonthCalendar1.Height + 60
            MonthCalendar1.BringToFront()
            ' The calendar jumps to the current start date only when it last served the start box.
            ' CDate then needs txtStartDate to hold a date.
            If StartDate = True Then
                MonthCalendar1.SetDate(CDate(txtStartDate.Text))

            End If
            StartDate = True
            MonthCalendar1.MaxSelectionCount = 1
            MonthCalendar1.Visible = True
        Else
            MonthCalendar1.Visible = False
            Me.Height = oldHeight
        End If
    End Sub
    ''' <summary>
    ''' Places the calendar under the completion box and shows it. It does not toggle and does not
    ''' change the form height.
    ''' </summary>
    Private Sub txtComplCalendar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtComplCalendar.Click
        MonthCalendar1.Top = txtComplDate.Top + txtComplDate.Height
        MonthCalendar1.Left = txtComplDate.Left
        ' Selecting a date restores this height, as it does for the start calendar.
        oldHeight = Me.Height
        StartDate = False
        MonthCalendar1.MaxSelectionCount = 1
        MonthCalendar1.Visible = True
    End Sub

    ''' <summary>
    ''' Item index equals library index, because Load adds the template names in library order and
    ''' "Saved Template" last, at index numTemplates. selJobType starts as the item text and becomes
    ''' the matching template's Abbr. "Saved Template" matches no template and keeps its text.
    ''' </summary>
    Private Sub cmbProjectType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProjectType.SelectedIndexChanged
        cmdReview.Visible = True
        cmdProjInfo.Visible = False
        ExpertSystem.TemplateNo = cmbProjectType.SelectedIndex
        ExpertSystem.selJobType = cmbProjectType.SelectedItem
        For b = 0 To ExpertSystem.numTemplates - 1
            If ExpertSystem.selJobType = ExpertSystem.TemplateLibrary(b).Name Then
                ExpertSystem.selJobType = ExpertSystem.TemplateLibrary(b).Abbr
            End If

        Next
        ' Picking "Saved Template" in a new project opens an .est file and appends it to the
        ' library.
        If (ExpertSystem.TemplateNo = ExpertSystem.numTemplates) And ExpertSystem.NewProject = True Then

            ExpertSystem.OpenFile.Filter = "Expert System Project (*.est)|*.est|All files (*.*)|*.*"
            ExpertSystem.OpenFile.Title = "Select Project File"

            If ExpertSystem.OpenFile.ShowDialog() = Windows.Forms.DialogResult.OK Then

                Dim fs As New System.IO.FileStream(ExpertSystem.OpenFile.FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                Dim sr As New System.IO.StreamReader(fs)

                ' The new template sits at index numTemplates until the count is raised at the
                ' end. Its file holds the name, the activity count, then per activity a name, a
                ' predecessor string and, in cash-flow mode, duration, cost, price, a resource
                ' count and one need per resource.
                ReDim Preserve ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates)

                'name of template
                ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).Name = sr.ReadLine
                'now get number of activities in template
                ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).numActivity = CInt(sr.ReadLine())
                ReDim ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).ActivityName(ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).numActivity - 1)
                ReDim ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).PredString(ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).numActivity - 1)
                ReDim ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).Duration(ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).numActivity - 1)
                ReDim ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).Cost(ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).numActivity - 1)
                ReDim ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).Price(ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).numActivity - 1)

                ReDim ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).AResource(ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).numActivity - 1, ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).numResource - 1)
                For b = 0 To ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).numActivity - 1
                    ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).ActivityName(b) = sr.ReadLine
                    ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).PredString(b) = sr.ReadLine
                    If ExpertSystem.CashFlow = True Then
                        'read duration, cost, price
                        ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).Duration(b) = CInt(sr.ReadLine())
                        ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).Cost(b) = CDbl(sr.ReadLine())
                        ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).Price(b) = CDbl(sr.ReadLine())
                        ' A resource count is read for every activity, and each read resizes
                        ' AResource again. ReDim Preserve may change only the last dimension,
                        ' which here is the resource one.
                        ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).numResource = CInt(sr.ReadLine())
                        ' The resource count is known only now, so the second dimension grows to it.
                        ReDim Preserve ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).AResource(ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).numActivity - 1, ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).numResource - 1)
                        For c = 0 To ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).numResource - 1
                            ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).AResource(b, c).NumReqd = CInt(sr.ReadLine())
                        Next
                    End If
                Next
                ' For a new project built from a saved template, activity names missing from
                ' CriticalItems are added with unit "each". Names missing from EVTAZOActivities
                ' are added with only their name.
                If ExpertSystem.StartAction = "NewProject" Then
                    If cmbProjectType.SelectedItem = "Saved Template" Then
                        For b = 0 To ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).numActivity - 1
                            Dim HaveItem As Boolean = False
                            For c = 0 To ExpertSystem.numCriticalItems - 1
                                If ExpertSystem.CriticalItems(c).Name = ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).ActivityName(b) Then
                                    HaveItem = True
                                End If
                            Next
                            If HaveItem = False Then
                                ReDim Preserve ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems)
                                ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).shortname = Mid(ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).ActivityName(b), 1, 12)
                                ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).name = ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).ActivityName(b)
                                ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).unit = "each"
                                ExpertSystem.numCriticalItems += 1
                            End If
                        Next
                        For b = 0 To ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).numActivity - 1
                            Dim HaveItem As Boolean = False
                            For c = 0 To ExpertSystem.numEVTAZOTypes - 1
                                If ExpertSystem.EVTAZOActivities(c).Name = ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).ActivityName(b) Then
                                    HaveItem = True
                                End If
                            Next
                            If HaveItem = False Then
                                ReDim Preserve ExpertSystem.EVTAZOActivities(ExpertSystem.numEVTAZOTypes)
                                ExpertSystem.EVTAZOActivities(ExpertSystem.numEVTAZOTypes).Name = ExpertSystem.TemplateLibrary(ExpertSystem.numTemplates).ActivityName(b)
                                ExpertSystem.numEVTAZOTypes += 1
                            End If
                        Next

                    End If
                End If
                ' The count goes up only when a file was read. A cancelled dialog adds nothing to
                ' the library.
                ExpertSystem.numTemplates += 1
            End If
        End If
        ' Multi-Stage turns the Review button into Define Stages, doubles its width and sets
        ' MultiStage.
        If cmbProjectType.SelectedItem = "Multi-Stage" Then
            cmdReview.Text = "Define Stages"
            cmdReview.Width = cmdReview.Width * 2
            ExpertSystem.MultiStage = True
        End If
        ' A reopened project may be confirmed at once.
        If ExpertSystem.StartAction = "OpenProject" Then
            cmdOK.Enabled = True
        End If

    End Sub
    Private Sub cmdReview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReview.Click
        ' Hidden so that it is used once. Review opens frmTemplate without waiting for it to
        ' close.
        cmdReview.Visible = False
        Dim frmtemplateDialog As frmTemplate
        If cmdReview.Text = "Review" Then
            frmtemplateDialog = New frmTemplate()

            frmtemplateDialog.Show()
        Else
            ' A cancelled prompt or text that is not a number defines no stages, and Define Stages
            ' stays for another try. 0 gives an empty Stages array.
            Dim stagesAnswer As String = InputBox("How many stages to define?", "Number of Stages", "1")
            If Not IsNumeric(stagesAnswer) Then
                cmdReview.Visible = True
                Exit Sub
            End If
            ExpertSystem.numStages = CInt(stagesAnswer)
            ' An answer of 0 gives ReDim with bound -1, an empty array. Stages are named "Stage
            ' 1", "Stage 2" and so on, and Trim turns the number into text without a leading
            ' space.
            ReDim ExpertSystem.Stages(ExpertSystem.numStages - 1)
            For b = 0 To ExpertSystem.numStages - 1
                ExpertSystem.Stages(b).stageName = "Stage " & Trim(b + 1)
            Next
            Dim stagelabel As Windows.Forms.Label
            ' Each stage gets a row at cmdReview.Top + b*30: a label in Label7's column, a
            ' 350-pixel combo of templates, and a 100-pixel Review button to its right. The
            ' handlers turn the row's Top back into the stage index: Stage 3 (b=2) sits 60 pixels
            ' down, and 60/30 gives 2.
            For b = 0 To ExpertSystem.numStages - 1
                stagelabel = New Windows.Forms.Label
                stagelabel.Parent = Me
                stagelabel.Height = 30
                stagelabel.Width = Label7.Width
                stagelabel.Left = Label7.Left
                stagelabel.Top = cmdReview.Top + (b) * 30
                stagelabel.Text = ExpertSystem.Stages(b).stageName
                stagelabel.Font = New Font(stagelabel.Font.Name, 11, stagelabel.Font.Style, stagelabel.Font.Unit)
                stagelabel.TextAlign = Drawing.ContentAlignment.MiddleLeft


                Dim stageType As Windows.Forms.ComboBox = New Windows.Forms.ComboBox
                stageType.Parent = Me

                stageType.Height = 30
                stageType.Width = 350
                stageType.Left = cmdReview.Left
                stageType.Top = cmdReview.Top + (b) * 30
                ' Lists templates 0 through numTemplates-2, leaving out the last library entry.
                ' With 5 templates, entries 0 to 3 are listed.
                For c = 0 To ExpertSystem.numTemplates - 2
                    stageType.Items.Add(ExpertSystem.TemplateLibrary(c).Name)
                Next
                stageType.Font = New Font(stageType.Font.Name, 11, stageType.Font.Style, stageType.Font.Unit)

                AddHandler stageType.SelectedIndexChanged, AddressOf StageTemplateSelected

                Dim reviewButton As Windows.Forms.Button = New Windows.Forms.Button
                reviewButton.Parent = Me
                reviewButton.Height = 30
                reviewButton.Width = 100
                reviewButton.Left = cmdReview.Left + 350
                reviewButton.Top = cmdReview.Top + (b) * 30
                reviewButton.Text = "Review"
                reviewButton.TextAlign = Drawing.ContentAlignment.MiddleCenter
                reviewButton.Font = New Font(reviewButton.Font.Name, 11, reviewButton.Font.Style, reviewButton.Font.Unit)
                ' The button stays disabled until a template is picked in the combo on the same
                ' row.
                reviewButton.Enabled = False

                AddHandler reviewButton.MouseDown, AddressOf ReviewStage

            Next
            ' Grows the form when the rows plus a 60-pixel margin pass its height. Example: with
            ' cmdReview.Top at 200, 4 stages and a 350-pixel form, 200+120+60=380 is too tall. The
            ' form becomes 400 pixels, Cancel moves to 310 and OK to 270.
            If ((cmdReview.Top + (ExpertSystem.numStages) * 30) + 60) > Me.Height Then
                Me.Height = cmdReview.Top + (ExpertSystem.numStages) * 30 + 80
                cmdCancel.Top = Me.Height - 90
                cmdOK.Top = cmdCancel.Top - 40

            End If

        End If

    End Sub
    ''' <summary>
    ''' Finds the stage from the combo's row and stores the picked index as that stage's template.
    ''' Combo index equals library index because the items were added from entry 0 onward. Then it
    ''' enables the Review button on the same row.
    ''' </summary>
    Private Sub StageTemplateSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        ExpertSystem.StageNo = CInt((CType(sender, ComboBox).Top - cmdReview.Top) / 30)
        Dim st As Integer = 0
        st = CType(sender, ComboBox).SelectedIndex()
        ExpertSystem.Stages(ExpertSystem.StageNo).templateNo = st
        EnableReviewButton(Me, CType(sender, ComboBox).Top)
    End Sub
    ''' <summary>
    ''' Runs on mouse-down. It loads the stage's template into TemplateNo, disables this button
    ''' until a template is picked again, and opens frmTemplate.
    ''' </summary>
    Private Sub ReviewStage(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The row of the button gives the stage, as in StageTemplateSelected.
        ExpertSystem.StageNo = CInt((CType(sender, Button).Top - cmdReview.Top) / 30)
        ExpertSystem.TemplateNo = ExpertSystem.Stages(ExpertSystem.StageNo).templateNo
        CType(sender, Button).Enabled = False
        Dim frmtemplateDialog As New frmTemplate()
        frmtemplateDialog.Show()
    End Sub
    ''' <summary>
    ''' Enables every Button whose Top equals buttonTop. Each stage button shares its row Top with
    ''' its combo, so the combo's Top finds the button.
    ''' </summary>
    Private Sub EnableReviewButton(ByVal ctrlParent As Control, ByVal buttonTop As Integer)
        Dim c As Integer = 0
        For Each ctl As Control In ctrlParent.Controls
            If TypeOf ctl Is Button And ctl.Top = buttonTop Then
                ctl.Enabled = True
                c += 1

            End If
        Next

    End Sub

    ''' <summary>
    ''' Gives newText to every label whose text equals labelText exactly, scanning again until one
    ''' matches. After the change the label reads, for example, "Project: " plus the contract
    ''' number.
    ''' </summary>
    Private Sub findLabel(ByVal ctrlParent As Control, ByVal labelText As String, ByVal newText As String)
        Dim bFound As Boolean = False
        Do
            For Each ctl As Control In ctrlParent.Controls
                If TypeOf ctl Is Label And ctl.Text = labelText Then
                    ctl.Text = newText
                    bFound = True
                End If
            Next

        Loop Until bFound = True

    End Sub
    ''' <summary>
    ''' End stops the whole application after this form closes, not just the form.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        End
    End Sub

    Public Sub New()
        InitializeComponent()
        ' Load is wired here rather than with Handles, so frmNewProject_Load runs when the form
        ' loads.
        AddHandler Load, AddressOf frmNewProject_Load
    End Sub

    ''' <summary>
    ''' Loads the template library, the critical items and the letting dates once, lists the project
    ''' types and puts back what an earlier visit stored in SProj.
    ''' </summary>
    Private Sub frmNewProject_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sr As System.IO.StreamReader
        Dim nextLine As String
        If ExpertSystem.numTemplates = 0 Then
            ' The library has the layout InitializeProject reads: a count line, then per template
            ' its name, abbreviation, activity count and a name and predecessor line per activity.
            sr = New System.IO.StreamReader("JobTemplates.txt")
            ' The first line gives the number of templates.
            Dim n As Integer = CInt(sr.ReadLine())
            ReDim ExpertSystem.TemplateLibrary(n - 1)
            For b = 0 To n - 1
                With ExpertSystem.TemplateLibrary(b)
                    .Name = sr.ReadLine()
                    .Abbr = sr.ReadLine()
                    .numActivity = CInt(sr.ReadLine())
                    ReDim .ActivityName(.numActivity - 1)
                    ReDim .PredString(.numActivity - 1)
                    For c = 0 To .numActivity - 1
                        .ActivityName(c) = sr.ReadLine()
                        .PredString(c) = sr.ReadLine()
                    Next
                End With
            Next
            sr.Close()
            ExpertSystem.numTemplates = n
        End If
        If ExpertSystem.numCriticalItems = 0 Then
            ' Name,Unit,Low,High, then optionally LRSlope,LRIntercept,PLSlope,PLIntercept,CTemp,
            ' MinMeanMax,HighTemp,MinMeanMaxHT,CrewType.
            sr = New System.IO.StreamReader("IDOTProdRates.txt")
            ' The first line gives the number of critical items. Val yields 0 for empty or
            ' non-numeric fields.
            Dim n As Integer = CInt(sr.ReadLine())
            ReDim ExpertSystem.CriticalItems(n - 1)
            For b = 0 To n - 1
                nextLine = sr.ReadLine()
                With ExpertSystem.CriticalItems(b)
                    .Name = ReadStr(nextLine, 1, ",")
                    .ShortName = Mid(.Name, 1, 12)
                    .Unit = ReadStr(nextLine, 2, ",")
                    .Low = Val(ReadStr(nextLine, 3, ","))
                    .High = Val(ReadStr(nextLine, 4, ","))
                    .LRSlope = Val(ReadStr(nextLine, 5, ","))
                    .LRIntercept = Val(ReadStr(nextLine, 6, ","))
                    .PLSlope = Val(ReadStr(nextLine, 7, ","))
                    .PLIntercept = Val(ReadStr(nextLine, 8, ","))
                    .CTemp = Val(ReadStr(nextLine, 9, ","))
                    .MinMeanMax = ReadStr(nextLine, 10, ",")
                    .HighTemp = Val(ReadStr(nextLine, 11, ","))
                    .MinMeanMaxHT = ReadStr(nextLine, 12, ",")
                    .CrewType = ReadStr(nextLine, 13, ",")
                End With
            Next
            sr.Close()
            ExpertSystem.numCriticalItems = n
        End If
        ' The list order matches library indexes, with "Saved Template" last at index
        ' numTemplates, as the selection handler expects.
        For b = 0 To ExpertSystem.numTemplates - 1
            cmbProjectType.Items.Add(ExpertSystem.TemplateLibrary(b).Name)
        Next
        cmbProjectType.Items.Add("Saved Template")
        sr = New System.IO.StreamReader("LettingDates.txt")
        ' Lines are read until an empty one. At end of file ReadLine gives Nothing, and VB
        ' compares Nothing as equal to "", so the loop also stops there.
        nextLine = sr.ReadLine()
        Do While nextLine <> ""
            cmbLettingDate.Items.Add(nextLine)
            nextLine = sr.ReadLine()
        Loop
        sr.Close()
        ' A LettingDate other than the default means SProj already holds values from an earlier
        ' visit. Setting the day boxes can run their handlers and recompute the start date, so the
        ' saved start date is written after them and wins.
        If ExpertSystem.SProj.LettingDate <> Nothing Then
            cmbLettingDate.Text = ExpertSystem.SProj.LettingDate.ToShortDateString
            txtDaysToAward.Text = ExpertSystem.SProj.DaysToAward
            txtDaysToStart.Text = ExpertSystem.SProj.DaysToStart
            txtStartDate.Text = ExpertSystem.SProj.StartDate.ToShortDateString
            findLabel(Me, "Project", "Project: " & ExpertSystem.SProj.ContractNo)
            findLabel(Me, "Route", "Route: " & ExpertSystem.SProj.RouteNo)
            findLabel(Me, "Description", "Description: " & ExpertSystem.SProj.Description)
            findLabel(Me, "Section", "Section: " & ExpertSystem.SProj.Section)
            findLabel(Me, "County", "County: " & ExpertSystem.SProj.County)
            findLabel(Me, "Scheduler", "Scheduler: " & ExpertSystem.SProj.Scheduler)
        End If
        If ExpertSystem.StartAction = "OpenProject" Then
            ' The plan read from the file stays: the type is shown without its selection handler,
            ' and only its template number is taken, as the handler takes it.
            RemoveHandler cmbProjectType.SelectedIndexChanged, AddressOf cmbProjectType_SelectedIndexChanged
            cmbProjectType.Text = ExpertSystem.SProj.ProjectType
            ExpertSystem.TemplateNo = cmbProjectType.SelectedIndex
            AddHandler cmbProjectType.SelectedIndexChanged, AddressOf cmbProjectType_SelectedIndexChanged
            cmdOK.Enabled = True
        End If
        ' From here on the letting-date handlers act. Selecting the first letting date when there
        ' is no start date fills the start date through SelectedIndexChanged.
        StillInitializing = False
        If txtStartDate.Text = "" And cmbLettingDate.Items.Count > 0 Then cmbLettingDate.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Saves the form's values into the main project, flags editing from this form, opens project
    ''' information through its menu item and closes.
    ''' </summary>
    Private Sub cmdProjInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProjInfo.Click
        ExpertSystem.NewProjectOpen = True
        assignBP(ExpertSystem.SProj, ExpertSystem.Plan)
        ExpertSystem.editPIfromNew = True
        ExpertSystem.ProjectInformationToolStripMenuItem.PerformClick()
        Me.Close()
    End Sub

    Private Sub txtStartDate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStartDate.TextChanged
        If LDChange = False Then
        End If

    End Sub


End Class
