' Rebuilds the schedule held in Plan from the SProj template, computes a calendar-aware critical
' path on the PlotPlan copy, and redraws the activity table on picPlot. Plan is first built from
' the template or patched for one pending template edit. It is then copied into PlotPlan, and the
' forward and backward passes, float and criticality run on that copy when a calendar is defined.
' Labels, scroll ranges and one row of controls per activity follow. PlotPlan and PlotConstraints
' are then copied back into whichever plan CurrentCalendar names. Callers signal edits through
' form-level flags such as UpdateTemplate, predecessorChanged, justQuantities and justProduction,
' which this routine clears after applying them once.
Imports System.IO
Partial Public Class ExpertSystem
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Every call rebuilds the whole display and reads the form-level flags, so callers must set
    ''' the edit flags and indices (changedAct, addedAct, TactNo) before calling.
    ''' </summary>
    Sub RefreshSchedule()

        Dim i, j, k, m, n As Integer
        Dim activityNumber As Integer
        ' keep is reused for each test of an activity name against the EVTAZO types; needsUpdate
        ' carries a parent master's stale state down to the rows drawn for its sub-plan.
        Dim keep, more, found, needsUpdate As Boolean
        Dim countLag, EF, rowTop As Integer
        Dim actNo, Actno1 As Integer

        ' In multi-stage mode the title and PlotCalendarDefined come from the current stage;
        ' PlotCalendarDefined later decides whether any scheduling is done at all.
        If MultiStage = True Then
            Me.Text = Stages(StageNo).stageName & " " & SProj.TemplateName
            PlotCalendarDefined = Stages(StageNo).SProj.CalendarDefined
        End If

        ' The start date can only be changed while the project-level calendar is shown; for a
        ' master's sub-plan the button stays disabled.
        cmdStartDate.Enabled = False

        If CurrentCalendar = "SProj" Then

            ' PlotConstraints is a working copy of the project calendar constraints; it is written
            ' back to SProj after the table is drawn. With zero constraints, the ReDim gives an
            ' empty array.
            numPlotConstraints = SProj.ProjCalendar.numConstraints
            ReDim PlotConstraints(numPlotConstraints - 1)
            CopyConstraints(SProj.ProjCalendar.Constraints, PlotConstraints, numPlotConstraints)
            cmdStartDate.Enabled = True

        End If

        'set up plan in tabular form
        Plan.Name = SProj.RouteNo & " " & SProj.Description
        Plan.StartDate = SProj.StartDate
        ' A master's sub-plan keeps the start its caller gave it.
        If CurrentCalendar = "SProj" Then PlotPlan.StartDate = Plan.StartDate
        Plan.FinishDate = SProj.FinishDate
        ' The day count includes both ends: a finish on the start day gives 1, and a finish nine
        ' days after the start gives 10.
        Plan.Duration = DateDiff(DateInterval.Day, Plan.StartDate, Plan.FinishDate) + 1
        ' DimDuration sizes the per-day arrays (WorkableDay, ConstraintType run 0 To DimDuration);
        ' it is raised to Plan.Duration when the project is longer.
        Plan.DimDuration = 3653
        If Plan.DimDuration < Plan.Duration Then Plan.DimDuration = Plan.Duration
        Plan.numResource = SProj.numTemplateResources
        PlotPlan.numResource = Plan.numResource
        ' The resource arrays are reallocated without Preserve, so names and availabilities are
        ' refilled from SProj on every call, identically in Plan and PlotPlan.
        ReDim Plan.Resource(Plan.numResource - 1)
        ReDim PlotPlan.Resource(Plan.numResource - 1)

        For i = 0 To Plan.numResource - 1
            Plan.Resource(i).Name = SProj.Resources(i).Name
            Plan.Resource(i).numAvail = SProj.Resources(i).numAvail
            PlotPlan.Resource(i).Name = SProj.Resources(i).Name
            PlotPlan.Resource(i).numAvail = SProj.Resources(i).numAvail
        Next

        'set up first stage project templates

        If MultiStage = True Then

            ' The stage plan takes its dates and resource count from the stage's own SProj rather
            ' than the current one; only its header fields are set here.
            Stages(StageNo).Plan.Name = Plan.Name
            Stages(StageNo).Plan.StartDate = Stages(StageNo).SProj.StartDate
            Stages(StageNo).Plan.FinishDate = Stages(StageNo).SProj.FinishDate
            Stages(StageNo).Plan.Duration = DateDiff(DateInterval.Day, Stages(StageNo).Plan.StartDate, Stages(StageNo).Plan.FinishDate) + 1
            Stages(StageNo).Plan.DimDuration = 3653
            If Stages(StageNo).Plan.DimDuration < Stages(StageNo).Plan.Duration Then Stages(StageNo).Plan.DimDuration = Stages(StageNo).Plan.Duration
            Stages(StageNo).Plan.numResource = Stages(StageNo).SProj.numTemplateResources
            Stages(StageNo).PlotPlan.numResource = Stages(StageNo).Plan.numResource

        End If

        'Initiate Master Activities:

        'Determine max number of activities
        'This includes all EVTAZO activities, plus master activities
        'the maximum number of activities is reached when at each level
        '10 of the top level activities is a master, 9 at first level of
        'nesting and so on.....
        'for now I will have a maximum of 100 activities, and do error trapping
        'when adding activities to the project
        Plan.maxActivity = 100
        ' A zero row count means Plan has not been built from the template yet. Once this branch
        ' sets numActivityRows, later calls go to the UpdateTemplate branch instead.
        If Plan.numActivityRows = 0 Then
            ReDim SProj.Crews(SProj.numTemplateActivities - 1)
            ' Only a new project reallocates its activities from the template; otherwise the
            ' existing activities are kept and only get day arrays, template values and master
            ' setup below.
            If NewProject = True Then


                ReDim Plan.Activity(SProj.numTemplateActivities - 1)
                ReDim Preserve Plan.Resource(SProj.numTemplateResources - 1)
                ReDim Plan.Temperatures(SProj.numTemplateActivities - 1)

                For i = 0 To SProj.numTemplateActivities - 1

                    ' Val gives 0 for a non-numeric quantity cell, which later sends the activity
                    ' to the default duration.
                    InitializeActivity(Plan.Activity(i), SProj.TemplateActivities, i)
                    Plan.Activity(i).Quantity = Val(SProj.TemplateActivities(2, i))
                    ' The milestone counts are reset so the milestone loop below appends from
                    ' index 0.
                    Plan.Activity(i).numMSStart = 0
                    Plan.Activity(i).numMSFinish = 0

                Next


                'default milestones

                For i = 0 To numTemplateMilestones - 1
                    ' Every milestone set whose name matches the project type is applied; TMNumber
                    ' keeps the index of the last match.
                    If SProj.ProjectType = TMStones(i).Name Then

                        TMNumber = i

                        For m = 0 To TMStones(i).numMilestones - 1

                            ' Each SBTList entry of milestone m appends m to the MSS array of its
                            ' activity, growing it by one; numMSStart is both the count and the
                            ' next free index.
                            For n = 0 To TMStones(i).TM(m).numSBT - 1
                                activityNumber = TMStones(i).TM(m).SBTList(n).predActivity
                                ReDim Preserve Plan.Activity(activityNumber).MSS(Plan.Activity(activityNumber).numMSStart)
                                Plan.Activity(activityNumber).MSS(Plan.Activity(activityNumber).numMSStart) = m
                                Plan.Activity(activityNumber).numMSStart += 1
                            Next

                            ' Same as above for FBTList entries, which append m to MSF using
                            ' numMSFinish.
                            For n = 0 To TMStones(i).TM(m).numFBT - 1

                                activityNumber = TMStones(i).TM(m).FBTList(n).predActivity
                                ReDim Preserve Plan.Activity(activityNumber).MSF(Plan.Activity(activityNumber).numMSFinish)
                                Plan.Activity(activityNumber).MSF(Plan.Activity(activityNumber).numMSFinish) = m
                                Plan.Activity(activityNumber).numMSFinish += 1

                            Next n

                        Next m

                    End If
                Next i

            End If

            For i = 0 To SProj.numTemplateActivities - 1

                ' When a calendar is already defined, the existing WorkableDay and ConstraintType
                ' arrays are kept so its entries survive; otherwise they are allocated fresh with
                ' all days at default values.
                If SProj.CalendarDefined = False Then
                    ReDim Plan.Activity(i).WorkableDay(0 To Plan.DimDuration)
                    ReDim Plan.Activity(i).ConstraintType(0 To Plan.DimDuration)
                End If

                'get activity information from template
                'and set information
                If NewProject = True Then
                    ' In cash-flow mode the template supplies quantity, cost, price and each
                    ' resource requirement (template rows 2, 3, 6 and 7 onward) and Duration is
                    ' not estimated here.
                    If CashFlow = True Then
                        Plan.Activity(i).Quantity = SProj.TemplateActivities(2, i)
                        Plan.Activity(i).Cost = SProj.TemplateActivities(3, i)
                        Plan.Activity(i).Price = SProj.TemplateActivities(6, i)
                        ' The array is sized by numTemplateResources while the loop uses
                        ' Plan.numResource; both were made equal when the resource arrays were set
                        ' up.
                        ReDim Plan.Activity(i).Resource(0 To SProj.numTemplateResources - 1)
                        For j = 0 To Plan.numResource - 1
                            Plan.Activity(i).Resource(j).numReqd = SProj.TemplateActivities(7 + j, i)
                        Next
                    Else
                        ' Duration is quantity divided by production, passed to RoundUp with 0
                        ' digits; for example 1000 over 150 is about 6.67 before rounding. Results
                        ' above 200 are capped with a warning; a missing quantity or production
                        ' gives 5 days.
                        If Plan.Activity(i).Quantity > 0 And Plan.Activity(i).Production > 0 Then
                            Plan.Activity(i).Duration = RoundUp(Plan.Activity(i).Quantity / Plan.Activity(i).Production, 0)
                            If Plan.Activity(i).Duration > 200 Then
                                Plan.Activity(i).Duration = 200
                                MsgBox("The duration of activity " & Plan.Activity(i).Name & " was estimated to be more than 200 days so the preliminary duration was set to 200.", , "High Preliminary Duration")
                            End If
                        Else
                            Plan.Activity(i).Duration = 5

                        End If
                    End If
                End If


                ' Activities named like an EVTAZO type are never expanded into master activities.
                ' CurrentLevel is 0 for top-level calls and 1 for nested ones.
                keep = True
                For k = 0 To numEVTAZOTypes - 1
                    If Plan.Activity(i).Name = EVTAZOActivities(k).Name Then keep = False
                Next k
                ' Only two levels are expanded: the sub-activities of a top-level master are set
                ' up with the parent index i, but sub-activities of those nested masters are not
                ' visited.
                If keep = True Then
                    CurrentLevel = 0
                    SetupMasterActivity(Plan.Activity(i), i, -1, -1)

                    ' The count is read after SetupMasterActivity has run, so it reflects the
                    ' sub-plan just built.
                    For j = 0 To Plan.Activity(i).Master.Plan.numActivity - 1

                        CurrentLevel = 1
                        keep = True
                        For k = 0 To numEVTAZOTypes - 1
                            If Plan.Activity(i).Master.Plan.Activity(j).Name = EVTAZOActivities(k).Name Then keep = False
                        Next k
                        If keep = True Then
                            SetupMasterActivity(Plan.Activity(i).Master.Plan.Activity(j), j, i, Plan.Activity(i).Master.Plan.Activity(j).RepeatNo)
                        End If
                    Next j

                End If

            Next i

            'change uncommmitted calendar constraints into working day calendar constraints
            CurrentLevel = 0
            ' Both counts become the template count, and numActivityRows being nonzero from now on
            ' keeps later calls out of this build branch.
            Plan.numActivityRows = SProj.numTemplateActivities
            Plan.numActivity = SProj.numTemplateActivities
            CritTemp(Plan)

            ' CritTemp reaches the same two levels as the setup: each master's sub-plan and the
            ' sub-plans of masters nested one level inside it.
            For i = 0 To Plan.numActivity - 1
                If Plan.Activity(i).MasterActivity = True Then
                    CritTemp(Plan.Activity(i).Master.Plan)
                    For j = 0 To Plan.Activity(i).Master.Plan.numActivity - 1
                        If Plan.Activity(i).Master.Plan.Activity(j).MasterActivity = True Then CritTemp(Plan.Activity(i).Master.Plan.Activity(j).Master.Plan)
                    Next j
                End If
            Next i

            ' PlotPlan is the copy that is scheduled and drawn; PlotCalendarDefined now follows
            ' SProj, replacing the stage value taken earlier.
            CopyPlan(Plan, PlotPlan, True, 8)
            PlotCalendarDefined = SProj.CalendarDefined

        ElseIf UpdateTemplate = True Then

            ' One template edit is applied per call: a changed predecessor list for changedAct, an
            ' inserted row at addedAct, or otherwise a removed row at TactNo.
            If predecessorChanged = True Then

                ' Only the edited activity is reparsed; parsePredStr fills its numPred and
                ' Predecessors from the new string before PlotPlan is refreshed.
                Plan.Activity(changedAct).PredString = SProj.TemplateActivities(1, changedAct)
                parsePredStr(Plan.Activity(changedAct).PredString, Plan.Activity(changedAct).numPred, Plan.Activity(changedAct).Predecessors)
                CopyPlan(Plan, PlotPlan, True, 9)
                predecessorChanged = False

            ElseIf lastChangeAdd = True Then

                ' SProj already holds the inserted row, so the arrays grow to the new template
                ' count before anything is shifted.
                ReDim Preserve Plan.Activity(SProj.numTemplateActivities - 1)
                ReDim Preserve Plan.Resource(SProj.numTemplateResources - 1)
                ReDim Preserve Plan.Temperatures(SProj.numTemplateActivities - 1)
                ' The slot added by ReDim Preserve has no day arrays yet. They are sized here,
                ' before the shift copies into it. A row added last is not reached by the shift,
                ' so it takes the days of the activity above it, as a row added in the middle
                ' keeps those of the slot it takes.
                ReDim Plan.Activity(SProj.numTemplateActivities - 1).WorkableDay(0 To Plan.DimDuration)
                ReDim Plan.Activity(SProj.numTemplateActivities - 1).ConstraintType(0 To Plan.DimDuration)
                If addedAct = SProj.numTemplateActivities - 1 Then
                    Plan.Activity(addedAct).WorkableDay = Plan.Activity(addedAct - 1).WorkableDay.Clone
                    Plan.Activity(addedAct).ConstraintType = Plan.Activity(addedAct - 1).ConstraintType.Clone
                End If

                ' Rows are shifted down from the end so no slot is overwritten before it is
                ' copied. With 5 rows and addedAct 2: row 4 takes row 3, row 3 takes row 2, then
                ' row 2 is reset. Template fields are reread at each new index because the
                ' template has already shifted.
                For i = SProj.numTemplateActivities - 1 To addedAct + 1 Step -1
                    CopyTActivity(Plan.Activity(i - 1), Plan.Activity(i), Plan.Temperatures(i - 1), Plan.Temperatures(i), Plan.Duration, Plan.DimDuration, True)
                    Plan.Activity(i).PredString = SProj.TemplateActivities(1, i)
                    parsePredStr(Plan.Activity(i).PredString, Plan.Activity(i).numPred, Plan.Activity(i).Predecessors)
                    Plan.Activity(i).Quantity = SProj.TemplateActivities(2, i)
                    Plan.Activity(i).Production = SProj.TemplateActivities(3, i)

                    Plan.Activity(i).PseudoNym = SProj.TemplateActivities(4, i)
                    Plan.Activity(i).PseudoUnit = SProj.TemplateActivities(5, i)

                Next i

                'set up newly exploded activities
                i = addedAct
                ' The inserted activity is built from its template row like a new project
                ' activity, but with no milestones and a fixed 5-day duration.
                InitializeActivity(Plan.Activity(i), SProj.TemplateActivities, i)
                Plan.Activity(i).Quantity = SProj.TemplateActivities(2, i)
                Plan.Activity(i).Production = SProj.TemplateActivities(3, i)
                Plan.Activity(i).PseudoNym = SProj.TemplateActivities(4, i)
                Plan.Activity(i).PseudoUnit = SProj.TemplateActivities(5, i)

                ' Units comes from the CriticalItems entry named like template column 0; when no
                ' name matches, Units is not set here.
                For j = 0 To numCriticalItems - 1

                    If CriticalItems(j).Name = SProj.TemplateActivities(0, i) Then
                        Plan.Activity(i).Units = CriticalItems(j).Unit

                    End If

                Next

                'no default milestones assigned to a template activity
                Plan.Activity(i).numMSStart = 0
                Plan.Activity(i).numMSFinish = 0
                Plan.Activity(i).Duration = 5
                keep = True
                For k = 0 To numEVTAZOTypes - 1
                    If Plan.Activity(i).Name = EVTAZOActivities(k).Name Then keep = False
                Next k
                If keep = True Then

                    CurrentLevel = 0
                    SetupMasterActivity(Plan.Activity(i), i, -1, -1)

                    For j = 0 To Plan.Activity(i).Master.Plan.numActivity - 1

                        CurrentLevel = 1
                        k = 0
                        keep = True
                        For k = 0 To numEVTAZOTypes - 1
                            If Plan.Activity(i).Master.Plan.Activity(j).Name = EVTAZOActivities(k).Name Then keep = False
                        Next k
                        If keep = True Then
                            SetupMasterActivity(Plan.Activity(i).Master.Plan.Activity(j), j, i, Plan.Activity(i).Master.Plan.Activity(j).RepeatNo)
                        End If
                    Next j

                End If

                CurrentLevel = 0
                Plan.numActivityRows = SProj.numTemplateActivities
                Plan.numActivity = SProj.numTemplateActivities
                ' CritTemp runs on the whole plan, then only on the inserted activity's master
                ' sub-plans, since the shifted rows keep their earlier results.
                CritTemp(Plan)

                If Plan.Activity(i).MasterActivity = True Then

                    CritTemp(Plan.Activity(i).Master.Plan)
                    For j = 0 To Plan.Activity(i).Master.Plan.numActivity - 1
                        If Plan.Activity(i).Master.Plan.Activity(j).MasterActivity = True Then CritTemp(Plan.Activity(i).Master.Plan.Activity(j).Master.Plan)
                    Next j

                End If

                CopyPlan(Plan, PlotPlan, True, 10)
                PlotCalendarDefined = SProj.CalendarDefined

            Else

                ' Removal shifts every row from TactNo up by one. The arrays still have the old
                ' size, so i + 1 reaches the old last row. With 6 rows before, TactNo 2 and 5 now:
                ' rows 2 to 4 take rows 3 to 5.
                For i = TactNo To SProj.numTemplateActivities - 1
                    CopyTActivity(Plan.Activity(i + 1), Plan.Activity(i), Plan.Temperatures(i + 1), Plan.Temperatures(i), Plan.Duration, Plan.DimDuration, True)
                    Plan.Activity(i).PredString = SProj.TemplateActivities(1, i)
                    parsePredStr(Plan.Activity(i).PredString, Plan.Activity(i).numPred, Plan.Activity(i).Predecessors)
                    Plan.Activity(i).Quantity = SProj.TemplateActivities(2, i)
                    Plan.Activity(i).Production = SProj.TemplateActivities(3, i)
                    Plan.Activity(i).PseudoNym = SProj.TemplateActivities(4, i)
                    Plan.Activity(i).PseudoUnit = SProj.TemplateActivities(5, i)
                Next i
                Plan.numActivity = SProj.numTemplateActivities
                PlotPlan.numActivity = SProj.numTemplateActivities
                Plan.numActivityRows = SProj.numTemplateActivities
                PlotPlan.numActivityRows = SProj.numTemplateActivities
                ' PlotPlan is refreshed before the arrays shrink; the counts were already set to
                ' the new size, then ReDim Preserve drops the leftover last slot.
                CopyPlan(Plan, PlotPlan, True, 11)
                ReDim Preserve Plan.Activity(SProj.numTemplateActivities - 1)
                ReDim Preserve Plan.Resource(SProj.numTemplateResources - 1)
                ReDim Preserve Plan.Temperatures(SProj.numTemplateActivities - 1)
            End If


            ' Clearing the flag keeps the same edit from being applied again on the next refresh.
            UpdateTemplate = False
        End If


        ' Quantity and production edits are patched straight into PlotPlan; they reach Plan
        ' through the copy back near the end of this routine.
        If justQuantities = True Then
            PlotPlan.Activity(TactNo).Quantity = SProj.TemplateActivities(2, TactNo)
            justQuantities = False
        End If

        If justProduction = True Then
            PlotPlan.Activity(TactNo).Production = SProj.TemplateActivities(3, TactNo)
            justProduction = False

        End If

        ' Scheduling only runs with a defined calendar of type "Calendar Day"; otherwise PlotPlan
        ' keeps whatever times it already holds.
        If PlotCalendarDefined = True Then

            If SProj.CalendarType = "Calendar Day" Then

                Dim esA() As Integer
                ' esA keeps each activity's earlier ES so a master whose start moves can be
                ' flagged for update after the passes.
                ReDim esA(PlotPlan.numActivity - 1)
                ' Dates are then computed against the full day-array range rather than the
                ' template duration.
                PlotPlan.Duration = PlotPlan.DimDuration

                For i = 0 To PlotPlan.numActivity - 1
                    esA(i) = PlotPlan.Activity(i).ES
                    PlotPlan.Activity(i).Critical = False
                    PlotPlan.Activity(i).ES = 0
                    PlotPlan.Activity(i).EF = 0
                    PlotPlan.ProjectEF = 0

                    ' Activities without predecessors start on day 0; EarlyFinish is called for an
                    ' activity after each change to its ES.
                    If PlotPlan.Activity(i).numPred = 0 Then
                        PlotPlan.Activity(i).ES = 0
                        EarlyFinish(i)
                    End If
                Next
                ' The forward pass sweeps all activities until a sweep changes nothing, so
                ' activities listed before their predecessors are still pushed correctly.
                Do

                    more = False

                    For i = 0 To PlotPlan.numActivity - 1

                        For j = 0 To PlotPlan.Activity(i).numPred - 1
                            ' EF is one past an activity's last day, so a finish-to-start
                            ' successor starts at the predecessor's EF: a predecessor with EF 8
                            ' ends on day 7 and the successor starts on day 8.
                            If PlotPlan.Activity(i).Predecessors(j).predType = "FS" Then
                                If PlotPlan.Activity(i).ES < PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).EF Then
                                    PlotPlan.Activity(i).ES = PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).EF
                                    EarlyFinish(i)
                                    more = True
                                End If

                            ElseIf PlotPlan.Activity(i).ES < PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).ES + PlotPlan.Activity(i).Predecessors(j).Lag Then

                                ' Any type other than "FS" is handled as start-to-start, with the
                                ' lag counted in the predecessor's workable days.
                                countLag = 0
                                PlotPlan.Activity(i).ES = PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).ES
                                ' Example: the predecessor has ES 10, the lag is 2, and days 10
                                ' and 11 are both workable. ES becomes 12, or later if day 12 is
                                ' not workable for this activity. A lag of 0 keeps the predecessor's ES.
                                Do Until countLag >= PlotPlan.Activity(i).Predecessors(j).Lag
                                    If PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).WorkableDay(PlotPlan.Activity(i).ES) = True Then countLag += 1
                                    PlotPlan.Activity(i).ES += 1
                                Loop

                                ' After the lag, the start moves on to this activity's own next
                                ' workable day.
                                Do Until PlotPlan.Activity(i).WorkableDay(PlotPlan.Activity(i).ES) = True
                                    PlotPlan.Activity(i).ES += 1
                                Loop

                                ' The lag in calendar days is kept for the criticality test. With
                                ' predecessor ES 10, lag 2, days 10 and 11 workable and day 12 not
                                ' workable for this activity, ES is 13 and LagCalendarDays is 3.
                                PlotPlan.Activity(i).Predecessors(j).LagCalendarDays = PlotPlan.Activity(i).ES - PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).ES
                                EarlyFinish(i)
                                more = True
                            End If
                        Next

                        ' ProjectEF ends up as the largest EF, which sets the completion date and
                        ' the day range for the working-day count.
                        If PlotPlan.Activity(i).EF > PlotPlan.ProjectEF Then PlotPlan.ProjectEF = PlotPlan.Activity(i).EF
                        PlotPlan.Activity(i).StartDate = DateAdd(DateInterval.Day, PlotPlan.Activity(i).ES, PlotPlan.StartDate)
                        ' EF minus 1 gives the last working day: ES 0 and EF 5 put the finish four
                        ' days after the plan start.
                        PlotPlan.Activity(i).FinishDate = DateAdd(DateInterval.Day, PlotPlan.Activity(i).EF - 1, PlotPlan.StartDate)
                    Next

                Loop Until more = False

                'compute late finish

                For i = 0 To PlotPlan.numActivity - 1
                    ' Every activity starts with the project finish; the next loop clears it to 0
                    ' for any activity that is some activity's predecessor, so only activities
                    ' with no successors keep ProjectEF.
                    PlotPlan.Activity(i).LF = PlotPlan.ProjectEF
                Next

                For i = 0 To PlotPlan.numActivity - 1
                    For j = 0 To PlotPlan.Activity(i).numPred - 1
                        PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).LF = 0
                    Next
                Next

                ' The backward pass repeats until nothing changes; an LF of 0 means the activity
                ' has not been reached yet and so cannot pass a value to its predecessors.
                Do

                    more = False
                    For i = 0 To PlotPlan.numActivity - 1

                        If PlotPlan.Activity(i).LF > 0 Then
                            For j = 0 To PlotPlan.Activity(i).numPred - 1
                                If PlotPlan.Activity(i).Predecessors(j).predType = "FS" Then
                                    Dim numberA As Long
                                    numberA = PlotPlan.Activity(i).LF
                                    ' numberA starts at the successor's LF and is passed to
                                    ' LateFinish for the predecessor; the result becomes the
                                    ' predecessor's LF when that LF is unset or larger.
                                    LateFinish(PlotPlan.Activity(i).Predecessors(j).predActivity, i, numberA)
                                    If PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).LF = 0 Or numberA < PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).LF Then
                                        PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).LF = numberA
                                        more = True
                                    End If
                                Else
                                    ' For non-"FS" links the value also goes through EarlyFinishA
                                    ' with the lag before the same smallest-value rule is applied.
                                    Dim numberA As Long
                                    numberA = PlotPlan.Activity(i).LF
                                    LateFinish(PlotPlan.Activity(i).Predecessors(j).predActivity, i, numberA)
                                    EarlyFinishA(PlotPlan.Activity(i).Predecessors(j).predActivity, i, numberA, PlotPlan.Activity(i).Predecessors(j).Lag)
                                    If PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).LF = 0 Or numberA < PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).LF Then
                                        PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).LF = numberA
                                        more = True
                                    End If
                                End If
                            Next
                        End If

                    Next

                Loop Until more = False

                'compute latest start and total float
                For i = 0 To PlotPlan.numActivity - 1
                    ' LS starts at LF and is lowered to the smallest value LateFinish gives across
                    ' the predecessors; an activity with none passes its own LS to LateFinish.
                    PlotPlan.Activity(i).LS = PlotPlan.Activity(i).LF

                    If PlotPlan.Activity(i).numPred = 0 Then

                        LateFinish(i, i, PlotPlan.Activity(i).LS)

                    Else
                        For j = 0 To PlotPlan.Activity(i).numPred - 1
                            Dim numberA As Long
                            numberA = PlotPlan.Activity(i).LF
                            LateFinish(PlotPlan.Activity(i).Predecessors(j).predActivity, i, numberA)
                            If numberA < PlotPlan.Activity(i).LS Then PlotPlan.Activity(i).LS = numberA
                        Next
                    End If

                Next

                For i = 0 To PlotPlan.numActivity - 1

                    ' Total float is measured in day indices: LS 12 and ES 9 give TF 3.
                    PlotPlan.Activity(i).TF = PlotPlan.Activity(i).LS - PlotPlan.Activity(i).ES

                    ' A master with its own constraints is flagged when its start moved in this
                    ' pass, which turns its row button red.
                    If PlotPlan.Activity(i).MasterActivity = True And PlotPlan.Activity(i).Master.ActivitySpecificConstraints = True Then
                        If PlotPlan.Activity(i).ES <> esA(i) Then PlotPlan.Activity(i).Master.NeedsUpdate = True
                    End If


                    ' An activity is critical by itself only when it has no float at either end
                    ' and its span matches CalendarDuration; its whole duration then counts as
                    ' critical.
                    If PlotPlan.Activity(i).ES = PlotPlan.Activity(i).LS And PlotPlan.Activity(i).EF = PlotPlan.Activity(i).LF And CalendarDuration(i) = PlotPlan.Activity(i).EF - PlotPlan.Activity(i).ES Then
                        PlotPlan.Activity(i).Critical = True
                        PlotPlan.Activity(i).CriticalDuration = PlotPlan.Activity(i).Duration

                    Else

                        ' Otherwise the predecessors that drive this activity's start are marked
                        ' critical: an "FS" predecessor whose EF equals this ES, or an "SS"
                        ' predecessor whose ES plus LagCalendarDays equals it. For "SS" only the
                        ' lag counts as critical duration.
                        For j = 0 To PlotPlan.Activity(i).numPred - 1
                            If (PlotPlan.Activity(i).Predecessors(j).predType = "FS" And PlotPlan.Activity(i).ES = PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).EF) Or (PlotPlan.Activity(i).Predecessors(j).predType = "SS" And PlotPlan.Activity(i).ES = PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).ES + PlotPlan.Activity(i).Predecessors(j).LagCalendarDays) Then

                                PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).Critical = True

                                PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).CriticalDuration = PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).Duration
                                If PlotPlan.Activity(i).Predecessors(j).predType = "SS" Then PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).CriticalDuration = PlotPlan.Activity(i).Predecessors(j).Lag
                                ' Of two critical activities with the same ES and EF, only the one
                                ' with the longer Duration stays critical; on a tie the driving
                                ' predecessor wins.
                                For k = 0 To PlotPlan.numActivity - 1

                                    ' to get rid of the noncritical parallel activities
                                    If PlotPlan.Activity(i).Predecessors(j).predActivity <> k Then

                                        If PlotPlan.Activity(k).Critical = True And PlotPlan.Activity(k).ES = PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).ES And PlotPlan.Activity(k).EF = PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).EF Then
                                            If PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).Duration < PlotPlan.Activity(k).Duration Then
                                                PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).Critical = False

                                            Else

                                                PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).Critical = True
                                                PlotPlan.Activity(k).Critical = False

                                            End If

                                        End If
                                    End If
                                Next k
                            End If

                        Next j

                    End If
                Next i


                'compute critical duration using lags

                For i = 0 To PlotPlan.numActivity - 1
                    ' A critical activity makes each of its non-critical "SS" predecessors
                    ' critical, counting only the lag as critical duration.
                    For j = 0 To PlotPlan.Activity(i).numPred - 1
                        If PlotPlan.Activity(i).Critical = True And PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).Critical = False And PlotPlan.Activity(i).Predecessors(j).predType = "SS" Then
                            PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).Critical = True
                            PlotPlan.Activity(PlotPlan.Activity(i).Predecessors(j).predActivity).CriticalDuration = PlotPlan.Activity(i).Predecessors(j).Lag
                        End If
                    Next j
                Next i

                'adjust for float

                If CashFlow = True Then
                    ' The float shift comes after float and criticality are computed, so TF and
                    ' Critical describe the unshifted schedule; StartDate and FinishDate keep the
                    ' values from the forward pass.
                    For i = 0 To PlotPlan.numActivity - 1
                        PlotPlan.Activity(i).ES += PlotPlan.Activity(i).FloatUsed
                        PlotPlan.Activity(i).EF += PlotPlan.Activity(i).FloatUsed
                    Next i
                End If

                ' Critical durations are summed, skipping a critical activity that starts on the
                ' same day as an earlier one in the list.
                PlotPlan.ProjectWorkingDays = 0
                For i = 0 To PlotPlan.numActivity - 1
                    If PlotPlan.Activity(i).Critical = True Then
                        found = False
                        For j = 0 To i - 1

                            If PlotPlan.Activity(j).Critical = True And PlotPlan.Activity(j).ES = PlotPlan.Activity(i).ES Then found = True
                        Next

                        'NOTE THIS IS IS NO LONGER REQUIRED, BUT LEAVE IT HERE JUST IN CASE
                        If found = False Then PlotPlan.ProjectWorkingDays = PlotPlan.ProjectWorkingDays + PlotPlan.Activity(i).CriticalDuration

                    End If
                Next i

                'NOTE this is important here because algorithm for ProjectworkingDays is not
                'perfect in case of two concurrent critical activities where the durations do not match

                EF = 0
                ' This recount overrides the sum above. A day counts when any activity spans it
                ' (ES up to EF, which is one past its last day) and that activity can work on it.
                ' The range is days 0 to ProjectEF minus 1.
                For i = 0 To PlotPlan.ProjectEF - 1
                    found = False
                    For j = 0 To PlotPlan.numActivity - 1
                        ' Example: ProjectEF 5, A with ES 0 and EF 3, B with ES 2 and EF 5 and day
                        ' 3 not workable for B. Days 0, 1, 2 and 4 are counted, giving 4 working
                        ' days.
                        If PlotPlan.Activity(j).ES <= i And PlotPlan.Activity(j).EF > i And PlotPlan.Activity(j).WorkableDay(i) = True Then found = True
                    Next
                    If found = True Then EF = EF + 1
                Next i
                ' Here EF is a local day counter, not an activity's early finish.
                If EF <> PlotPlan.ProjectWorkingDays Then PlotPlan.ProjectWorkingDays = EF

            End If
        End If

        ' The status labels are laid out left to right, each placed 20 pixels after the right edge
        ' of the previous one.
        lblStartDate.Text = PlotPlan.StartDate


        ' ProjectEF 20 puts the completion date 19 days after the start; with ProjectEF 0 the
        ' finish date already held is kept.
        If PlotPlan.ProjectEF <> 0 Then PlotPlan.FinishDate = DateAdd(DateInterval.Day, PlotPlan.ProjectEF - 1, PlotPlan.StartDate)
        lblComplDate.Left = lblStartDate.Left + lblStartDate.Width + 20
        lblComplDate.Text = "Completion Date: " & PlotPlan.FinishDate

        lblWorkingDays.Left = lblComplDate.Left + lblComplDate.Width + 20
        lblWorkingDays.Text = "Working Days: " & PlotPlan.ProjectWorkingDays

        ' Calendar days count both ends, like the plan duration.
        PlotPlan.ProjectCalendarDays = DateDiff(DateInterval.Day, PlotPlan.StartDate, PlotPlan.FinishDate) + 1
        lblCalendarDays.Left = lblWorkingDays.Left + lblWorkingDays.Width + 20
        lblCalendarDays.Text = "Calendar Days: " & PlotPlan.ProjectCalendarDays



        cmdStartDate.Visible = True
        lblStartDate.Visible = True
        lblComplDate.Visible = True
        lblWorkingDays.Visible = True
        lblCalendarDays.Visible = True
        cmdGenerateReport.Visible = True

        'set up columns

        Plan.TotalColumnWidth = 0
        ' The four fixed columns add up to 350 pixels; day columns are 40 pixels wide in cash-flow
        ' mode and 20 otherwise.
        Plan.numColumns = 4

        ReDim Plan.colHeading(Plan.numColumns - 1), Plan.colWidth(Plan.numColumns - 1), Plan.colHeadingLeft(Plan.numColumns - 1)

        Plan.colHeading(0) = "No."
        Plan.colWidth(0) = 40
        Plan.colHeadingLeft(0) = 5
        Plan.colHeading(1) = "Activity"
        Plan.colWidth(1) = 160
        Plan.colHeadingLeft(1) = 100
        Plan.colHeading(2) = "Duration"
        Plan.colWidth(2) = 50
        Plan.colHeadingLeft(2) = 180
        Plan.colHeading(3) = "Predecessors"
        Plan.colWidth(3) = 100
        Plan.colHeadingLeft(3) = 260

        For i = 0 To Plan.numColumns - 1
            Plan.TotalColumnWidth = Plan.TotalColumnWidth + Plan.colWidth(i)
        Next i
        If CashFlow = True Then
            Plan.colDayWidth = 40
        Else
            Plan.colDayWidth = 20
        End If

        'set up rows

        Plan.TotalRowHeight = 0
        ' Two header rows of 120 and 22 give 142, so with the 5-pixel border the table body starts
        ' at 147 and the day columns at 355.
        Plan.numRows = 2

        ReDim Plan.rowHeight(Plan.numRows - 1)
        Plan.rowHeight(0) = 120
        Plan.rowHeight(1) = 22

        For i = 0 To Plan.numRows - 1
            Plan.TotalRowHeight = Plan.TotalRowHeight + Plan.rowHeight(i)
        Next i
        Plan.rowActivityHeight = 35
        Plan.Border = 5

        Plan.topCorner = Plan.Border + Plan.TotalRowHeight
        Plan.leftCorner = Plan.Border + Plan.TotalColumnWidth

        Dim Ptemp As Long


        'number of bars that appear across the screen at any one time
        Ptemp = PlotPlan.Duration
        ' The horizontal range uses the computed calendar days when there are any, else the plot
        ' plan's duration.
        If PlotPlan.ProjectCalendarDays > 0 Then Ptemp = PlotPlan.ProjectCalendarDays
        Plan.WindowStartDate = PlotPlan.StartDate

        ' Counts how many day columns fit: a 1000-pixel picPlot at 20 pixels a day gives (1000 -
        ' 355 + 5 - 10) / 20 = 32, so LargeChange becomes 29.
        Plan.WindowDuration = Int((picPlot.Width - Plan.leftCorner + Plan.Border - 10) / Plan.colDayWidth)
        If Plan.WindowDuration > 3 Then
            HScrollBar1.LargeChange = Plan.WindowDuration - 3
        End If
        If Plan.WindowDuration > PlotPlan.Duration Then Plan.WindowDuration = PlotPlan.Duration

        If SProj.CalendarType = "Calendar Day" Then
            ' A WinForms scroll bar only reaches Maximum - LargeChange + 1, so LargeChange is
            ' added back to let the last window of days scroll into view.
            Ptemp = Ptemp - Plan.WindowDuration + HScrollBar1.LargeChange
            If Ptemp < 0 Then
                HScrollBar1.Maximum = 0
            Else
                HScrollBar1.Maximum = Ptemp
            End If
        End If

        ' For a working-day calendar the span is the working-day count between the start and
        ' finish dates instead of calendar days.
        If SProj.CalendarType = "Working Day" Then

            Ptemp = CalendarToWorkingDay(PlotPlan.FinishDate, PlotPlan.StartDate) - Plan.WindowDuration + HScrollBar1.LargeChange

            If Ptemp < 0 Then
                HScrollBar1.Maximum = 0
            Else
                HScrollBar1.Maximum = Ptemp
            End If

        End If

        Plan.WindowFinishDate = DateAdd(DateInterval.Day, Plan.WindowDuration, Plan.WindowStartDate)

        ' The controls from the previous refresh are removed first so rows are not stacked on top
        ' of old ones.
        RemoveLabels(picPlot)
        RemoveButtons(picPlot)

        'Set up the table itself

        needsUpdate = False

        rowTop = Plan.topCorner + 1

        ' When PlotPlan is a master's sub-plan, a button with the master's short name is drawn 60
        ' pixels above the first row and opens MasterClicked.
        If PlotPlan.hasMaster = True Then
            Dim bttMaster As New System.Windows.Forms.Button
            bttMaster.Parent = picPlot



            bttMaster.Height = Plan.rowActivityHeight - 1
            bttMaster.Width = Plan.colWidth(1) - 1
            bttMaster.Left = Plan.Border + Plan.colWidth(0) + 1
            bttMaster.Top = rowTop - 60

            bttMaster.Text = PlotPlan.MasterShortName
            bttMaster.TextAlign = ContentAlignment.MiddleCenter
            bttMaster.Font = New System.Drawing.Font(bttMaster.Font.Name, 11, bttMaster.Font.Style, bttMaster.Font.Unit)
            AddHandler bttMaster.MouseDown, AddressOf MasterClicked
            bttMaster.BackColor = Color.LightGray

            ' At master level 0 the parent master's stale flag is read from Plan, and it is then
            ' passed on to any "Master" rows drawn below.
            If PlotPlan.MasterLevel = 0 Then
                If Plan.Activity(PlotPlan.MasterActNo).Master.NeedsUpdate = True Then needsUpdate = True
            End If


        End If


        ' Rows start at the first visible index from the vertical scroll bar. The loop runs one
        ' past the last activity, and that extra index only draws the cash-flow sign label.
        For i = VScrollBar1.Value To PlotPlan.numActivity

            If i < PlotPlan.numActivity Then
                Dim lblNumber As New System.Windows.Forms.Label
                lblNumber.Parent = picPlot
                lblNumber.Height = Plan.rowActivityHeight - 1
                lblNumber.Width = Plan.colWidth(0) - 1
                lblNumber.Left = Plan.Border + 1
                lblNumber.Top = rowTop
                ' Row numbers are shown from 1 while activity indices start at 0.
                lblNumber.Text = i + 1
                lblNumber.TextAlign = ContentAlignment.MiddleCenter
                lblNumber.Font = New System.Drawing.Font(lblNumber.Font.Name, 11, lblNumber.Font.Style, lblNumber.Font.Unit)

                Dim bttCrew As New System.Windows.Forms.Button
                bttCrew.Parent = picPlot
                bttCrew.Height = Plan.rowActivityHeight - 1
                bttCrew.Width = Plan.colWidth(1) - 1
                bttCrew.Left = Plan.Border + Plan.colWidth(0) + 1
                bttCrew.Top = rowTop
                bttCrew.Text = PlotPlan.Activity(i).ShortName
                bttCrew.TextAlign = ContentAlignment.MiddleCenter
                bttCrew.Font = New System.Drawing.Font(bttCrew.Font.Name, 11, bttCrew.Font.Style, bttCrew.Font.Unit)
                AddHandler bttCrew.MouseDown, AddressOf CrewClicked
                AddHandler bttCrew.MouseHover, AddressOf MasterDetails
                AddHandler bttCrew.MouseLeave, AddressOf HideDetails
                bttCrew.BackColor = Color.LightGray

                ' Colours are assigned in order, so red for a stale master is overridden by orange
                ' for the selected activity or yellow for one of its predecessors.
                If PlotPlan.Activity(i).ShortName = "Master" Then
                    If needsUpdate = True Then PlotPlan.Activity(i).Master.NeedsUpdate = True
                    If PlotPlan.Activity(i).Master.NeedsUpdate = True Then bttCrew.BackColor = Color.Red

                End If

                If SelectedActivity >= 0 Then
                    If i = SelectedActivity Then bttCrew.BackColor = Color.Orange
                    For j = 0 To PlotPlan.Activity(SelectedActivity).numPred - 1
                        If i = PlotPlan.Activity(SelectedActivity).Predecessors(j).predActivity Then bttCrew.BackColor = Color.Yellow
                    Next
                End If

                Dim lblDuration As New System.Windows.Forms.Label
                lblDuration.Parent = picPlot
                lblDuration.Height = Plan.rowActivityHeight - 1
                lblDuration.Width = Plan.colWidth(2) - 1
                lblDuration.Left = Plan.Border + Plan.colWidth(0) + Plan.colWidth(1) + 1
                lblDuration.Top = rowTop
                lblDuration.Text = PlotPlan.Activity(i).Duration
                lblDuration.TextAlign = ContentAlignment.MiddleCenter
                lblDuration.Font = New System.Drawing.Font(lblDuration.Font.Name, 11, lblDuration.Font.Style, lblDuration.Font.Unit)

                ' The duration cell is green once the activity has been reviewed and red until
                ' then.
                If PlotPlan.Activity(i).Reviewed = True Then
                    lblDuration.BackColor = Color.FromArgb(83, 167, 93)
                Else
                    lblDuration.BackColor = Color.FromArgb(209, 40, 46)
                End If

                ' In cash-flow mode the predecessor cell is a label whose click goes to FloatUsed;
                ' otherwise it is a button for PredClicked.
                If CashFlow = True Then

                    Dim lblPredS As New System.Windows.Forms.Label
                    lblPredS.Parent = picPlot
                    lblPredS.Height = Plan.rowActivityHeight - 1
                    lblPredS.Width = Plan.colWidth(3) - 1
                    lblPredS.Left = Plan.Border + Plan.colWidth(0) + Plan.colWidth(1) + Plan.colWidth(2) + 1
                    lblPredS.Top = rowTop
                    lblPredS.Text = PlotPlan.Activity(i).PredString
                    lblPredS.TextAlign = ContentAlignment.MiddleCenter
                    lblPredS.Font = New System.Drawing.Font(lblPredS.Font.Name, 11, lblPredS.Font.Style, lblPredS.Font.Unit)
                    AddHandler lblPredS.MouseClick, AddressOf FloatUsed
                    lblPredS.BackColor = Color.LightGray
                    lblPredS.Enabled = False
                    lblPredS.Enabled = True

                Else

                    Dim bttPredS As New System.Windows.Forms.Button
                    bttPredS.Parent = picPlot
                    bttPredS.Height = Plan.rowActivityHeight - 1
                    bttPredS.Width = Plan.colWidth(3) - 1
                    bttPredS.Left = Plan.Border + Plan.colWidth(0) + Plan.colWidth(1) + Plan.colWidth(2) + 1
                    bttPredS.Top = rowTop
                    bttPredS.Text = PlotPlan.Activity(i).PredString
                    bttPredS.TextAlign = ContentAlignment.MiddleCenter
                    bttPredS.Font = New System.Drawing.Font(bttPredS.Font.Name, 11, bttPredS.Font.Style, bttPredS.Font.Unit)
                    AddHandler bttPredS.MouseDown, AddressOf PredClicked
                    bttPredS.BackColor = Color.LightGray
                    bttPredS.Enabled = False

                    ' The button is enabled only when "SS" appears in the predecessor string; Mid
                    ' is 1-based, so "3SS+2" matches at position 2. A string shorter than 2
                    ' characters leaves it disabled.
                    For j = 1 To Len(PlotPlan.Activity(i).PredString) - 1
                        If Mid(PlotPlan.Activity(i).PredString, j, 2) = "SS" Then bttPredS.Enabled = True
                    Next
                    'enabling this button will cause a float flag to show up in the schedule

                End If
            Else

                ' The extra row after the last activity gets a "CFSign" label wired to FloatSense,
                ' only in cash-flow mode.
                If CashFlow = True Then
                    Dim lblPredS As New System.Windows.Forms.Label
                    lblPredS.Parent = picPlot
                    lblPredS.Height = Plan.rowActivityHeight - 1
                    lblPredS.Width = Plan.colWidth(3) - 1
                    lblPredS.Left = Plan.Border + Plan.colWidth(0) + Plan.colWidth(1) + Plan.colWidth(2) + 1
                    lblPredS.Top = rowTop
                    lblPredS.Text = "CFSign"
                    lblPredS.TextAlign = ContentAlignment.MiddleCenter
                    lblPredS.Font = New System.Drawing.Font(lblPredS.Font.Name, 11, lblPredS.Font.Style, lblPredS.Font.Unit)
                    AddHandler lblPredS.MouseClick, AddressOf FloatSense
                    lblPredS.BackColor = Color.LightBlue
                    lblPredS.Enabled = False
                    lblPredS.Enabled = True
                End If

            End If

            rowTop = rowTop + Plan.rowActivityHeight

        Next i


        ' CurrentCalendar names where the results go back: "SProj" is the project plan; two
        ' characters give the index of a top-level master; otherwise characters 1-2 give the
        ' top-level index and 3-4 the nested one, so "0304" selects master 4 inside master 3.
        If CurrentCalendar = "SProj" Then
            SProj.ProjCalendar.numConstraints = numPlotConstraints
            CopyConstraints(PlotConstraints, SProj.ProjCalendar.Constraints, SProj.ProjCalendar.numConstraints)
            CopyPlan(PlotPlan, Plan, False, 12)

        ElseIf Len(CurrentCalendar) = 2 Then

            ' The two-character string converts implicitly to the index, so "07" gives 7.
            actNo = CurrentCalendar
            Plan.Activity(actNo).Master.numConstraints = numPlotConstraints
            CopyConstraints(PlotConstraints, Plan.Activity(actNo).Master.Constraints, Plan.Activity(actNo).Master.numConstraints)

            CopyPlan(PlotPlan, Plan.Activity(actNo).Master.Plan, False, 13)
        Else
            actNo = Mid(CurrentCalendar, 3, 2)
            Actno1 = Mid(CurrentCalendar, 1, 2)

            Plan.Activity(Actno1).Master.Plan.Activity(actNo).Master.numConstraints = numPlotConstraints
            CopyConstraints(PlotConstraints, Plan.Activity(Actno1).Master.Plan.Activity(actNo).Master.Constraints, Plan.Activity(Actno1).Master.Plan.Activity(actNo).Master.numConstraints)

            CopyPlan(PlotPlan, Plan.Activity(Actno1).Master.Plan.Activity(actNo).Master.Plan, False, 14)
        End If

        'Calculates the index of the last activity row displayed in the window
        'the number of rows is not necessarily the same as the number of activities as some
        'activities may span multiple rows.

        Plan.WindowTopRow = 0
        'NOTE: I don't know if the following line is ever used.  The WindowBottomRow seems
        'to be calculated in the top/side scroll sub
        Plan.WindowBottomRow = Plan.WindowTopRow + Int((picPlot.Height - Plan.TotalRowHeight) / Plan.rowActivityHeight) + 1
        Dim numberRows As Long
        ' Counts the activity rows that fit below the headers: a 600-pixel picPlot gives (600 -
        ' 142) / 35, which is 13, plus 1, making 14.
        numberRows = Int((picPlot.Height - Plan.TotalRowHeight) / Plan.rowActivityHeight) + 1
        'make sure that it does not go past the end of the table

        If Plan.WindowBottomRow > PlotPlan.numActivityRows Then Plan.WindowBottomRow = PlotPlan.numActivityRows

        ' With 20 activity rows, 3 constraints and 14 visible rows, the key needs 27 rows, so
        ' Maximum becomes 13 plus LargeChange for the same reason as the horizontal bar.
        If ShowKey = True Then
            'there are an extra lines after the number of activity rows at the bottom of the
            'screen.  As many as the number of constraints + 4, and the extra 3 are blank rows
            If PlotPlan.numActivityRows + numPlotConstraints + 4 > numberRows Then
                VScrollBar1.Maximum = PlotPlan.numActivityRows + numPlotConstraints - numberRows + 4 + VScrollBar1.LargeChange
            Else
                VScrollBar1.Maximum = 0
            End If
        Else
            If PlotPlan.numActivityRows > numberRows Then
                VScrollBar1.Maximum = PlotPlan.numActivityRows - numberRows + VScrollBar1.LargeChange
            Else
                VScrollBar1.Maximum = 0
            End If
        End If

        ' picPlot is repainted once the plan, scroll ranges and row controls are all in place.
        picPlot.Refresh()



        'Build schedule time files
        Dim ScheduleFile As FileStream
        Dim ScheduleStream As StreamWriter
        If CashFlow = True Then
            ' ScheduleTimes.dat is recreated on every call. Each activity writes ES, EF, LS, LF
            ' and TF, after the float shift, plus the first resource's name, availability and
            ' requirement when it has resources.
            ScheduleFile = New FileStream(FileDirectory & "ScheduleTimes.dat", FileMode.Create, FileAccess.Write, FileShare.None)
            ScheduleStream = New StreamWriter(ScheduleFile)
            For i = 0 To PlotPlan.numActivity - 1

                If PlotPlan.Activity(i).numResource > 0 Then ScheduleStream.WriteLine(CStr(PlotPlan.Activity(i).ES) & " " & CStr(PlotPlan.Activity(i).EF) & " " & CStr(PlotPlan.Activity(i).LS) & " " & CStr(PlotPlan.Activity(i).LF) & " " & CStr(PlotPlan.Activity(i).TF) & " " & CStr(PlotPlan.Resource(0).Name) & " " & CStr(PlotPlan.Resource(0).numAvail) & " " & CStr(PlotPlan.Activity(i).Resource(0).numReqd))
                If PlotPlan.Activity(i).numResource = 0 Then ScheduleStream.WriteLine(CStr(PlotPlan.Activity(i).ES) & " " & CStr(PlotPlan.Activity(i).EF) & " " & CStr(PlotPlan.Activity(i).LS) & " " & CStr(PlotPlan.Activity(i).LF) & " " & CStr(PlotPlan.Activity(i).TF))
            Next i
            ' Closing the writer flushes it and closes the underlying file stream.
            ScheduleStream.Close()
        End If

        ' Only the project-level plan gives the project its finish.
        If CurrentCalendar = "SProj" Then SProj.FinishDate = PlotPlan.FinishDate

        ' Without a defined calendar the calendar editor is opened through its menu item, unless
        ' it is already open; the routine then waits on flags set by the editor.
        If PlotCalendarDefined = False And CalendarOpen = False Then
            If MultiStage = True Then
                CalendarOpen = True
                ' The first stage leaves the editor to the user; later stages click its save and
                ' close buttons programmatically, using DoEvents loops to wait for the editor's
                ' flags.
                If StageNo = 0 Then
                    CalendarToolStripMenuItem.PerformClick()
                Else
                    CalendarToolStripMenuItem.PerformClick()
                    Do
                        Application.DoEvents()
                    Loop Until CalendarOpen = True
                    frmEditCalendar.cmdSave.PerformClick()
                    Do
                        Application.DoEvents()
                    Loop Until CalendarSaved = True
                    frmEditCalendar.cmdClose.PerformClick()
                End If

                Do
                    Application.DoEvents()
                Loop Until CalendarOpen = False

                ' After the editor closes, its constraints go into the project calendar, and the
                ' project, plan and plot plan are stored into the current stage.
                CopyConstraints(PlotConstraints, SProj.ProjCalendar.Constraints, numPlotConstraints)
                SProj.ProjCalendar.numConstraints = numPlotConstraints
                CopySProj(SProj, Stages(StageNo).SProj)
                CopyPlan(Plan, Stages(StageNo).Plan, True, 15)
                CopyPlan(PlotPlan, Stages(StageNo).PlotPlan, True, 16)

            Else
                CalendarToolStripMenuItem.PerformClick()

            End If

            ' The form is hidden for every stage except the last.
            If StageNo < numStages - 1 Then
                Me.Visible = False
            End If

        Else
            ' The form is shown when a calendar is defined or the editor is already open.
            Me.Visible = True
        End If


    End Sub

End Class
