' Turns rows of activity text into schedule activities with parsed predecessor links, attaches
' critical-item temperatures and default durations, and handles clicks on the buttons and labels
' drawn for each schedule row. Click handlers work out the row from the control's Top and the
' vertical scroll value. CrewClicked goes down a level by copying a nested master plan and its
' constraints into PlotPlan and PlotConstraints and encoding the path in CurrentCalendar.
' DoMasterClicked reverses this: it writes the edited copy back, rolls its totals up into the
' parent activity, and reloads the parent. Most handlers finish with RefreshSchedule, and the
' plans view swaps the schedule controls for a bitmap.
Imports System.Math
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO
Partial Public Class ExpertSystem
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads column i of TAs: row 0 is the name, 1 the predecessor list, 3 the production, 4 the
    ''' pseudonym and 5 the pseudo unit. The predecessor list is split on commas, and each piece
    ''' goes to parsePredecessor. For example "3,5SS+2" gives an FS link to activity index 2 and an
    ''' SS link to index 4 with lag 2, so numPred ends at 2.
    ''' </summary>
    Private Sub InitializeActivity(ByRef Activity0 As TActivity, ByRef TAs(,) As String, ByRef i As Integer)
        Activity0.Name = TAs(0, i)
        Activity0.PseudoNym = TAs(4, i)
        Activity0.PredString = TAs(1, i)
        ReDim Activity0.Predecessors(0)
        Activity0.numPred = 1
        Dim StartPos As Integer = 0
        ' numPred always counts one more piece than the commas seen so far, and the array is grown
        ' to match before the next piece is parsed.
        For pos1 As Integer = 1 To Len(Activity0.PredString)
            If Mid(Activity0.PredString, pos1, 1) = "," Then
                Dim tmpPred As String = Mid(Activity0.PredString, StartPos + 1, pos1 - StartPos - 1)
                ' An empty piece, as in "3,,4", becomes "0", which parsePredecessor turns into
                ' predActivity -1.
                If tmpPred = "" Then
                    tmpPred = "0"
                End If
                parsePredecessor(tmpPred, Activity0.Predecessors(Activity0.numPred - 1))
                StartPos = pos1
                Activity0.numPred = Activity0.numPred + 1
                ReDim Preserve Activity0.Predecessors(Activity0.numPred - 1)
            End If
        Next pos1
        ' Whatever follows the last comma is the final piece, or the whole string when there is no
        ' comma.
        Dim tmpPred1 As String = Mid(Activity0.PredString, StartPos + 1, Len(Activity0.PredString) - StartPos)
        If tmpPred1 = "" Then
            tmpPred1 = "0"
        End If
        parsePredecessor(tmpPred1, Activity0.Predecessors(Activity0.numPred - 1))
        ' An empty list parses to a single -1 link, so it is treated as no predecessors. The
        ' one-element array stays, but numPred is 0.
        If Activity0.numPred = 1 And Activity0.Predecessors(0).predActivity = -1 Then
            Activity0.numPred = 0
        End If
        ' A blank production cell leaves any earlier Production value unchanged.
        If TAs(3, i) <> "" Then Activity0.Production = TAs(3, i)
        ' The loop doesn't stop at a match, so the last critical item with the same name supplies
        ' Units.
        For k As Integer = 0 To numCriticalItems - 1
            If CriticalItems(k).Name = TAs(0, i) Then
                Activity0.Units = CriticalItems(k).Unit
            End If
        Next
        Activity0.PseudoUnit = TAs(5, i)
    End Sub

    ''' <summary>
    ''' The text before "SS" or "ss" is a 1-based activity number, stored 0-based, and the text
    ''' after it is the lag. For example "5SS+2" gives activity 4 with lag 2, because CInt accepts
    ''' the "+". Text without SS is read as a whole FS number, so "0" gives -1. Lag is only written
    ''' in the SS case.
    ''' </summary>
    Private Sub parsePredecessor(ByVal predStr As String, ByRef predProps As PredType)
        predProps.predType = "FS"
        Dim pos1 As Integer = 0
        ' The loop body runs at least once, even for a one-character or empty string. Each
        ' position is tested for a two-character "SS" match.
        Do
            pos1 = pos1 + 1
            If Mid(predStr, pos1, 2) = "SS" Or Mid(predStr, pos1, 2) = "ss" Then
                predProps.predType = "SS"
                predProps.predActivity = CInt(Mid(predStr, 1, pos1 - 1)) - 1
                predProps.Lag = CInt(Mid(predStr, pos1 + 2, Len(predStr) - pos1 - 1))
            End If
        Loop Until pos1 >= Len(predStr)
        If predProps.predType = "FS" Then
            predProps.predActivity = CInt(Mid(predStr, 1, Len(predStr))) - 1
        End If
    End Sub


    ''' <summary>
    ''' Activities are matched to critical items by name. Each match copies the positive critical
    ''' and high temperatures into the activity's Temperatures slot, records the item index in CINo
    ''' and fills an empty ShortName.
    ''' </summary>
    Private Sub CritTemp(ByRef LocalPlan As ScheduleTemplate)
        'look for critical temperature for each activity
        ReDim LocalPlan.Temperatures(LocalPlan.numActivity - 1)
        ' The ReDim above resets every slot. Activities with no match, or no positive temperature,
        ' keep default entries.
        For i As Integer = 0 To LocalPlan.numActivity - 1
            For k As Integer = 0 To numCriticalItems - 1
                If LocalPlan.Activity(i).Name = CriticalItems(k).Name Then
                    If CriticalItems(k).CTemp > 0 Then
                        LocalPlan.Temperatures(i).Activity = CriticalItems(k).Name
                        LocalPlan.Temperatures(i).Type = CriticalItems(k).MinMeanMax
                        LocalPlan.Temperatures(i).Name = "Temperature"
                        LocalPlan.Temperatures(i).Temperature = CriticalItems(k).CTemp
                        LocalPlan.Temperatures(i).MinMeanMax = CriticalItems(k).MinMeanMax
                    End If
                    If CriticalItems(k).HighTemp > 0 Then
                        LocalPlan.Temperatures(i).Activity = CriticalItems(k).Name
                        LocalPlan.Temperatures(i).TypeHT = CriticalItems(k).MinMeanMaxHT
                        LocalPlan.Temperatures(i).Name = "Temperature"
                        LocalPlan.Temperatures(i).TemperatureHT = CriticalItems(k).HighTemp
                        LocalPlan.Temperatures(i).MinMeanMaxHT = CriticalItems(k).MinMeanMaxHT
                    End If
                    ' If more than one item has the same name, the last one found sets CINo.
                    LocalPlan.Activity(i).CINo = k
                    If LocalPlan.Activity(i).ShortName = "" Then LocalPlan.Activity(i).ShortName = CriticalItems(k).ShortName
                End If
            Next
            ' A new project takes its default duration from a numeric CrewType greater than 0, but
            ' only when no duration is set yet and a critical item of the activity's name was found.
            If NewProject Then
                ' When no item matched, CINo keeps its earlier value. The name comparison stops a
                ' wrong item from supplying the duration.
                If CriticalItems(LocalPlan.Activity(i).CINo).Name = LocalPlan.Activity(i).Name And Val(CriticalItems(LocalPlan.Activity(i).CINo).CrewType) > 0 And LocalPlan.Activity(i).Duration = 0 Then LocalPlan.Activity(i).Duration = Val(CriticalItems(LocalPlan.Activity(i).CINo).CrewType)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Redraws whichever view is active. The click handlers also add VScrollBar1.Value when they
    ''' work out a row, so the scroll position changes which activity a click refers to.
    ''' </summary>
    Private Sub HScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HScrollBar1.ValueChanged
        If Schedule Then RefreshSchedule()
        If ViewPlans Then
            PlotCenter.X = 2
            picPlot.Refresh()
        End If
        If ShowHierarchy Then picPlot.Refresh()
    End Sub
    Private Sub VScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        If Schedule Then
            RefreshSchedule()
        End If
        If ViewPlans Then picPlot.Refresh()
    End Sub



    ''' <summary>
    ''' Disposing a control takes it out of the parent's Controls during the pass, so some labels
    ''' can be skipped. Passes repeat until one finds no label.
    ''' </summary>
    Private Sub RemoveLabels(ByVal ctrlParent As Control)
        Dim NoLabels As Integer
        Do
            NoLabels = 0
            For Each ctrl As Control In ctrlParent.Controls
                If TypeOf ctrl Is Label Then
                    ctrl.Dispose()
                    NoLabels = NoLabels + 1
                End If
            Next
        Loop Until NoLabels <= 0
    End Sub


    ''' <summary>
    ''' Uses the same repeat-until-a-pass-finds-none approach as RemoveLabels, here for buttons.
    ''' </summary>
    Private Sub RemoveButtons(ByVal ctrlParent As Control)
        Dim NoButtons As Integer
        Do
            NoButtons = 0
            For Each ctrl As Control In ctrlParent.Controls
                If TypeOf ctrl Is Button Then
                    ctrl.Dispose()
                    NoButtons = NoButtons + 1
                End If
            Next
        Loop Until NoButtons <= 0
    End Sub
    Private Sub MasterClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DoMasterClicked()
    End Sub

    ''' <summary>
    ''' Goes up one level. CurrentCalendar holds the path: two digits such as "07" for a level-1
    ''' view, and four such as "0312" for a level-2 view, with the parent row first. Any length
    ''' other than 2 is read as four digits.
    ''' </summary>
    Private Sub DoMasterClicked()
        If Len(CurrentCalendar) = 2 Then
            'calling calendar (was Master clicked) is second level schedule
            Dim i As Integer = CInt(CurrentCalendar)
            ' First the edited copy in PlotConstraints and PlotPlan is saved back into the child
            ' master.
            Plan.Activity(i).Master.numConstraints = numPlotConstraints
            CopyConstraints(PlotConstraints, Plan.Activity(i).Master.Constraints, Plan.Activity(i).Master.numConstraints)
            CopyPlan(PlotPlan, Plan.Activity(i).Master.Plan, False, 17)

            CurrentCalendar = "SProj"
            'copy over final working days to Plan.Activity(MasterActNo).Duration
            Plan.Activity(PlotPlan.MasterActNo).Duration = PlotPlan.ProjectWorkingDays
            Plan.Activity(PlotPlan.MasterActNo).EF = PlotPlan.ProjectEF
            Plan.Activity(PlotPlan.MasterActNo).Master.FinishDate = PlotPlan.FinishDate
            Plan.Activity(PlotPlan.MasterActNo).Master.NeedsUpdate = False
            ' The top-level view takes its constraints from the project calendar in SProj.
            numPlotConstraints = SProj.ProjCalendar.numConstraints
            CopyConstraints(SProj.ProjCalendar.Constraints, PlotConstraints, SProj.ProjCalendar.numConstraints)
            CopyPlan(Plan, PlotPlan, True, 18)
            CurrentLevel = 0
        Else
            'calling calendar is third level schedule
            Dim i As Integer = CInt(Mid(CurrentCalendar, 3, 2))
            Dim j As Integer = CInt(Mid(CurrentCalendar, 1, 2))
            'call calendar is third level
            Plan.Activity(j).Master.Plan.Activity(i).Master.numConstraints = numPlotConstraints
            CopyConstraints(PlotConstraints, Plan.Activity(j).Master.Plan.Activity(i).Master.Constraints, Plan.Activity(j).Master.Plan.Activity(i).Master.numConstraints)
            CopyPlan(PlotPlan, Plan.Activity(j).Master.Plan.Activity(i).Master.Plan, False, 19)

            CurrentCalendar = Mid(CurrentCalendar, 1, 2)
            'copy over final working days to the master activity's Duration
            Plan.Activity(j).Master.Plan.Activity(PlotPlan.MasterActNo).Duration = PlotPlan.ProjectWorkingDays
            Plan.Activity(j).Master.Plan.Activity(PlotPlan.MasterActNo).EF = PlotPlan.ProjectEF
            Plan.Activity(j).Master.Plan.Activity(PlotPlan.MasterActNo).Master.FinishDate = PlotPlan.FinishDate
            Plan.Activity(j).Master.Plan.Activity(PlotPlan.MasterActNo).Master.NeedsUpdate = False
            ' The parent view's constraints are those stored on the master of activity j.
            numPlotConstraints = Plan.Activity(j).Master.numConstraints
            CopyConstraints(Plan.Activity(j).Master.Constraints, PlotConstraints, Plan.Activity(j).Master.numConstraints)
            CopyPlan(Plan.Activity(j).Master.Plan, PlotPlan, True, 20)

            CurrentLevel = 1
        End If
        RefreshSchedule()
    End Sub
    Private Sub CrewClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim barHeight As Integer = 10
        ' The row index is worked out from the button's position. For example, with TotalRowHeight
        ' 40, rowActivityHeight 20, Top 106 and scroll value 3, the result is (106 - 46) / 20 + 3
        ' = 6. CInt rounds to the nearest whole number.
        Dim i As Integer = CInt((CType(sender, Button).Top - (5 + Plan.TotalRowHeight + 1)) / Plan.rowActivityHeight + VScrollBar1.Value)
        If CType(sender, Button).Text = "Master" Then
            ' The row is written as two digits. At level 1 the parent row AboveCrewNo1 goes in
            ' front, giving the four-digit form that DoMasterClicked reads.
            If i < 10 Then
                CurrentCalendar = "0" + Trim(i)
            End If
            If i >= 10 Then
                CurrentCalendar = Trim(i)
            End If
            If CurrentLevel = 1 Then
                If AboveCrewNo1 < 10 Then
                    CurrentCalendar = "0" + Trim(AboveCrewNo1) + CurrentCalendar
                End If
                If AboveCrewNo1 >= 10 Then
                    CurrentCalendar = Trim(AboveCrewNo1) + CurrentCalendar
                End If
            End If
            'then, highlight activity, restore plot labels and buttons (and Crew M label) and display constraints and plan for calling activity's master template
            If CurrentLevel = 0 Then
                ' The child plan takes the overall duration and finish from its parent. Its start
                ' is the parent start plus the activity's ES in days, so ES 10 after a 1 March
                ' start gives 11 March.
                Plan.Activity(i).Master.Plan.Duration = Plan.Duration
                Plan.Activity(i).Master.Plan.DimDuration = Plan.DimDuration
                Plan.Activity(i).Master.Plan.StartDate = DateAdd(DateInterval.Day, Plan.Activity(i).ES, Plan.StartDate)
                Plan.Activity(i).Master.StartDate = Plan.Activity(i).Master.Plan.StartDate
                Plan.Activity(i).Master.Plan.FinishDate = Plan.FinishDate
                PlotCalendarDefined = Plan.Activity(i).Master.CalendarDefined
                numPlotConstraints = Plan.Activity(i).Master.numConstraints
                CopyConstraints(Plan.Activity(i).Master.Constraints, PlotConstraints, Plan.Activity(i).Master.numConstraints)
                CopyPlan(Plan.Activity(i).Master.Plan, PlotPlan, True, 21)
                AboveCrewNo1 = i
                CurrentLevel = 1
            Else
                Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).Master.Plan.Duration = Plan.Duration
                Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).Master.Plan.DimDuration = Plan.DimDuration
                Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).Master.Plan.StartDate = DateAdd(DateInterval.Day, Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).ES, Plan.Activity(AboveCrewNo1).Master.Plan.StartDate)
                Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).Master.StartDate = Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).Master.Plan.StartDate
                Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).Master.Plan.FinishDate = Plan.Activity(AboveCrewNo1).Master.Plan.FinishDate
                PlotCalendarDefined = Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).Master.CalendarDefined
                numPlotConstraints = Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).Master.numConstraints
                CopyConstraints(Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).Master.Constraints, PlotConstraints, Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).Master.numConstraints)
                CopyPlan(Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).Master.Plan, PlotPlan, True, 22)
                TopCrewNo = AboveCrewNo1
                AboveCrewNo2 = i
                CurrentLevel = 2
            End If
            RefreshSchedule()
        Else
            ''master calendar must detail calling schedule at IPS Level 2.0
            Dim CrewTabs As New CrewActivities
            ' Other buttons open a CrewActivities window for the critical item of the clicked row
            ' in the displayed PlotPlan. The row is marked as selected and the schedule redrawn,
            ' and then the clicked button is disabled.
            SelectedActivity = i
            RefreshSchedule()
            CType(sender, Button).Enabled = False
            CrewTabs.CrewNo = i 'this is used for Forms CrewActivities to detail Critical Item Indexed to PlotPlan.Activity(CrewNo).CINo
            CrewTabs.Text = CriticalItems(PlotPlan.Activity(i).CINo).Name
            CrewTabs.Low = CriticalItems(PlotPlan.Activity(i).CINo).Low
            CrewTabs.High = CriticalItems(PlotPlan.Activity(i).CINo).High
            CrewTabs.Unit = CriticalItems(PlotPlan.Activity(i).CINo).Unit
            CrewTabs.Show()
        End If
    End Sub

    ''' <summary>
    ''' Removes the labels that MasterDetails adds to grbMaster, then hides the box.
    ''' </summary>
    Private Sub HideDetails(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RemoveLabels(grbMaster)
        grbMaster.Visible = False
    End Sub


    ''' <summary>
    ''' Fills grbMaster with one 30-pixel row per milestone start, milestone finish and, for a
    ''' Master button, each activity of the child plan. Milestone rows appear only at level 0,
    ''' because the counts are set only there and stay 0 otherwise.
    ''' </summary>
    Private Sub MasterDetails(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim nConstraintsSt As Integer
        Dim nConstraintsFin As Integer
        Dim i As Integer
        Dim barHeight As Integer = 10
        Dim defaultWidth As Integer = 500
        i = CInt((CType(sender, Button).Top - (5 + Plan.TotalRowHeight + 1)) / Plan.rowActivityHeight + VScrollBar1.Value)
        If CurrentLevel = 0 Then
            grbMaster.Text = Plan.Activity(i).Name
            If Not Plan.Activity(i).PseudoNym = "" Then
                grbMaster.Text = Plan.Activity(i).PseudoNym
            End If
            nConstraintsSt = Plan.Activity(i).numMSStart
            nConstraintsFin = Plan.Activity(i).numMSFinish
        End If
        If CurrentLevel = 1 Then
            grbMaster.Text = Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).Name
            If Not Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).PseudoNym = "" Then
                grbMaster.Text = Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).PseudoNym
            End If
        End If
        If CurrentLevel = 2 Then
            grbMaster.Text = Plan.Activity(TopCrewNo).Master.Plan.Activity(AboveCrewNo2).Master.Plan.Activity(i).Name
            If Not Plan.Activity(TopCrewNo).Master.Plan.Activity(AboveCrewNo2).Master.Plan.Activity(i).PseudoNym = "" Then
                grbMaster.Text = Plan.Activity(TopCrewNo).Master.Plan.Activity(AboveCrewNo2).Master.Plan.Activity(i).PseudoNym
            End If
        End If

        ' The starting width is 15 pixels per title character. It grows to the widest label plus
        ' 35 pixels.
        defaultWidth = Len(grbMaster.Text) * 15
        grbMaster.Top = CType(sender, Button).Top + CType(sender, Button).Height
        grbMaster.Left = CType(sender, Button).Left + CType(sender, Button).Width
        Dim nConstraintsMst As Integer
        Dim nPlanConstraints As Integer
        ' A Master box has room for the child activities plus 60 pixels. Any other box has one
        ' spare row.
        If CType(sender, Button).Text = "Master" Then
            If CurrentLevel = 0 Then
                nPlanConstraints = Plan.Activity(i).Master.Plan.numActivity
            Else
                nPlanConstraints = Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).Master.Plan.numActivity
            End If
            grbMaster.Height = (nPlanConstraints + nConstraintsSt + nConstraintsFin) * 30 + 60
        Else
            nPlanConstraints = 0
            grbMaster.Height = (1 + nConstraintsSt + nConstraintsFin) * 30
        End If
        For k As Integer = 0 To nConstraintsSt - 1
            Dim lbConstraint As New Label
            lbConstraint.Parent = grbMaster
            lbConstraint.Height = 25
            lbConstraint.AutoSize = True
            lbConstraint.Left = 25
            lbConstraint.Top = 30 + 30 * k
            lbConstraint.Text = TMStones(TMNumber).TM(Plan.Activity(i).MSS(k)).Name + " Start by " + CStr(TMStones(TMNumber).TM(Plan.Activity(i).MSS(k)).MDate)
            lbConstraint.TextAlign = ContentAlignment.MiddleLeft
            lbConstraint.Font = New Drawing.Font(lbConstraint.Font.Name, 11, lbConstraint.Font.Style, lbConstraint.Font.Unit)

            ' The milestone date is turned into a day offset from the project start. The label is
            ' red when the activity's ES falls later: with a start on 1 March and a milestone on
            ' 11 March the offset is 10, so ES 12 shows red.
            Dim LSFactivityStart As Long = DateDiff(DateInterval.Day, SProj.StartDate, TMStones(TMNumber).TM(Plan.Activity(i).MSS(k)).MDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            If Plan.Activity(i).ES > LSFactivityStart Then
                lbConstraint.BackColor = Drawing.Color.Red
            Else
                lbConstraint.BackColor = Drawing.Color.LightGray
            End If
            ' Width is read after AutoSize has sized the label to its text and font.
            If lbConstraint.Width + 35 > defaultWidth Then
                defaultWidth = lbConstraint.Width + 35
            End If
        Next k
        For k As Integer = 0 To nConstraintsFin - 1
            Dim lbConstraint As New Label
            lbConstraint.Parent = grbMaster
            lbConstraint.Height = 25
            lbConstraint.AutoSize = True
            lbConstraint.Left = 25
            lbConstraint.Top = 30 + 30 * (nConstraintsSt + k)
            lbConstraint.Text = TMStones(TMNumber).TM(Plan.Activity(i).MSF(k)).Name + " Finish by " + CStr(TMStones(TMNumber).TM(Plan.Activity(i).MSF(k)).MDate)
            lbConstraint.TextAlign = ContentAlignment.MiddleLeft
            lbConstraint.Font = New Drawing.Font(lbConstraint.Font.Name, 11, lbConstraint.Font.Style, lbConstraint.Font.Unit)

            'determine whether or not MS not met
            Dim LSFactivityFinish As Long = DateDiff(DateInterval.Day, SProj.StartDate, TMStones(TMNumber).TM(Plan.Activity(i).MSF(k)).MDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            If Plan.Activity(i).EF > LSFactivityFinish Then
                lbConstraint.BackColor = Drawing.Color.Red
            Else
                lbConstraint.BackColor = Drawing.Color.LightGray
            End If
            If lbConstraint.Width + 35 > defaultWidth Then
                defaultWidth = lbConstraint.Width + 35
            End If
        Next k
        ' These labels list the child plan's activity names, taken from the same nesting path used
        ' for the count above.
        For k As Integer = 0 To nPlanConstraints - 1
            Dim lbConstraint As New Label
            lbConstraint.Parent = grbMaster
            lbConstraint.Height = 25
            lbConstraint.AutoSize = True
            lbConstraint.Left = 25
            lbConstraint.Top = 30 + 30 * (k + nConstraintsSt + nConstraintsFin)
            If CurrentLevel = 0 Then
                lbConstraint.Text = Plan.Activity(i).Master.Plan.Activity(k).Name
            Else
                lbConstraint.Text = Plan.Activity(AboveCrewNo1).Master.Plan.Activity(i).Master.Plan.Activity(k).Name
            End If
            lbConstraint.TextAlign = ContentAlignment.MiddleLeft
            lbConstraint.Font = New Drawing.Font(lbConstraint.Font.Name, 11, lbConstraint.Font.Style, lbConstraint.Font.Unit)
            lbConstraint.BackColor = Drawing.Color.LightGray
            If lbConstraint.Width + 35 > defaultWidth Then
                defaultWidth = lbConstraint.Width + 35
            End If
        Next k
        grbMaster.Width = defaultWidth
        grbMaster.Visible = True
    End Sub


    ''' <summary>
    ''' Flips FloatSign between positive and negative, so the next FloatUsed clicks step the other
    ''' way.
    ''' </summary>
    Private Sub FloatSense(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FloatSign = -FloatSign
    End Sub
    ''' <summary>
    ''' The row comes from the clicked label's Top, worked out as in CrewClicked. FloatUsed moves by
    ''' FloatSign and is kept between 0 and the activity's total float TF. For example, with TF 5, a
    ''' step of +1 from 5 stays at 5.
    ''' </summary>
    Private Sub FloatUsed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer = CInt((CType(sender, Label).Top - (5 + Plan.TotalRowHeight + 1)) / Plan.rowActivityHeight + VScrollBar1.Value)
        PlotPlan.Activity(i).FloatUsed = PlotPlan.Activity(i).FloatUsed + FloatSign
        If PlotPlan.Activity(i).FloatUsed < 0 Then PlotPlan.Activity(i).FloatUsed = 0
        If PlotPlan.Activity(i).FloatUsed > PlotPlan.Activity(i).TF Then PlotPlan.Activity(i).FloatUsed = PlotPlan.Activity(i).TF
        RefreshSchedule()
    End Sub


    ''' <summary>
    ''' Prompts for every SS lag, then rebuilds the predecessor text, such as "3,5SS+2", in the form
    ''' parsePredecessor reads. The text is written to the button and to PredString.
    ''' </summary>
    Private Sub PredClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim ActivityNumber As Integer = CInt((CType(sender, Button).Top - (5 + Plan.TotalRowHeight + 1)) / Plan.rowActivityHeight + VScrollBar1.Value)
        Dim k As Integer
        Dim tmpLag As String = ""
        For k = 0 To PlotPlan.Activity(ActivityNumber).numPred - 1
            If PlotPlan.Activity(ActivityNumber).Predecessors(k).predType = "SS" Then
                ' Val gives 0 for blank or cancelled input, so the prompt repeats until a lag
                ' above 0 is entered.
                Do
                    PlotPlan.Activity(ActivityNumber).Predecessors(k).Lag = Val(InputBox("Activity " + Trim(PlotPlan.Activity(ActivityNumber).Predecessors(k).predActivity + 1) + " Start-To-Start lag time = ", "Change Lag Time (must be positive)", CStr(PlotPlan.Activity(ActivityNumber).Predecessors(k).Lag)))
                Loop Until Not PlotPlan.Activity(ActivityNumber).Predecessors(k).Lag <= 0
                If PlotPlan.Activity(ActivityNumber).Predecessors(k).Lag >= 0 Then
                    tmpLag = tmpLag + CStr(PlotPlan.Activity(ActivityNumber).Predecessors(k).predActivity + 1) + "SS+" + Trim(PlotPlan.Activity(ActivityNumber).Predecessors(k).Lag)
                Else
                    tmpLag = tmpLag + CStr(PlotPlan.Activity(ActivityNumber).Predecessors(k).predActivity + 1) + "SS" + Trim(PlotPlan.Activity(ActivityNumber).Predecessors(k).Lag)
                End If
            Else
                ' FS links are written back as their 1-based activity numbers with no lag.
                tmpLag = tmpLag + CStr(PlotPlan.Activity(ActivityNumber).Predecessors(k).predActivity + 1)
            End If
            If k < PlotPlan.Activity(ActivityNumber).numPred - 1 Then tmpLag = tmpLag + ","

        Next k
        CType(sender, Button).Text = tmpLag
        PlotPlan.Activity(ActivityNumber).PredString = tmpLag
        RefreshSchedule()
    End Sub


    Private Sub ModifyTemplate(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim pos1 As Integer = 1
    End Sub


    ''' <summary>
    ''' Shows the map and coordinate controls. It then fills the picture list with the numbers 72 to
    ''' 82, eleven entries, before reading the coordinate data.
    ''' </summary>
    Private Sub PlansToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlansToolStripMenuItem.Click
        'COGOHorizOnly means that only Station, Offset and Elevation are displayed in the COGO and not Northing and Easting, plus
        'includes a TIFF file selection box as specified by cmbPictFileName
        cmbPictFileName.Visible = True
        cmdMap.Visible = True
        txtStation100.Visible = True
        txtStationDec.Visible = True
        txtOffset.Visible = True
        txtEasting.Visible = True
        txtNorthing.Visible = True

        numMaps = 11
        ReDim plotMaps(numMaps - 1)
        Dim k As Integer = 72
        cmbPictFileName.Items.Clear()
        ' Entry k is stored at plotMaps(k - 72), so the list's SelectedIndex matches the plotMaps
        ' index that OpenPictureFile uses.
        Do
            cmbPictFileName.Items.Add(k)
            plotMaps(k - 72).FileName = "C:\ExpertSystem\HCPTIFFS\073004-72068-006-595-0" + CStr(k) + "-11x17.tif"
            k = k + 1
        Loop Until k > 82
        COGOHorizOnly = True
        ReadCOGO()
    End Sub

    ''' <summary>
    ''' Loads the selected map and switches from the schedule to the plans view. Nothing happens
    ''' when no entry is selected.
    ''' </summary>
    Private Sub OpenPictureFile()
        If Not cmbPictFileName.SelectedIndex = -1 Then
            ' The previous bitmap is disposed first, which releases its image file and memory.
            If Pict1 IsNot Nothing Then Pict1.Dispose()
            Pict1 = New Bitmap(plotMaps(cmbPictFileName.SelectedIndex).FileName)
            ' The plot range is set to the image size in pixels before FitView uses it.
            PlotMinPoint.X = 0
            PlotMaxPoint.X = Pict1.Width
            PlotMinPoint.Y = 0
            PlotMaxPoint.Y = Pict1.Height
            ' These flags decide what the scroll bar handlers redraw from now on.
            ViewPlans = True
            Schedule = False
            HScrollBar1.SmallChange = 10
            HScrollBar1.LargeChange = 100
            VScrollBar1.SmallChange = 10
            VScrollBar1.LargeChange = 100
            FitView()
            ' The schedule's row labels and buttons are taken off picPlot so they don't sit over
            ' the map.
            RemoveLabels(picPlot)
            RemoveButtons(picPlot)
            picPlot.Refresh()
        End If
    End Sub
End Class
