Option Strict Off
Partial Public Class frmEditCalendar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads every row of lstConstraints into PC and sets nPC to the row count, so PC needs at
    ''' least that many entries and dummyact needs indices up to 100. It then rewrites WorkableDay
    ''' for every activity of PP and stores the constraints and plan at the level named by
    ''' CurrentCalendar.
    ''' </summary>
    Private Sub SaveCalendar(ByRef SP As SchdProject, ByRef PP As ScheduleTemplate, _
                             ByRef PL As ScheduleTemplate, ByRef PC() As Constraint, _
                             ByRef nPC As Integer)

        'This procedure sets workable days and constraint type with input from the main constraints list box
        Dim Ais(99) As Integer, nA As Integer, dgut As Integer, Buff As String, Buff2 As String, aaa As Integer, x As Integer, Anyn As Boolean, Anyr As Boolean, Temp As Integer, MatchingActivities As Integer
        Dim LookForDGUT As Integer, MatchingName As Boolean, AllYears As Boolean, srtdte As Date, srt As String, endp As String
        Dim lspslkfls As String, tlsp As Integer, bmi As Integer, i As Integer, k As Boolean, j As Integer, jndx As Integer, x1 As Double, x2 As Double, adte As Date, lymd As Integer
        Dim kndx As Integer, chvlt As Integer, nxtdy As Integer, t As Integer, y13 As Double, y12 As Double, y11 As Double, y10 As Double, tnft As Double, rnf As Double
        Dim t13 As Integer, t12 As Integer, t11 As Integer, t10 As Integer, tstyp As Double, stmp As Date, apripty As Double, randtr As Double
        Dim endtmpdt As Date, endrain As Boolean, lookfendtmp As Integer, lookfstrtmp As Integer, lookfstrrain As Integer, lookfendrain As Integer, lookmp4defr As Integer, lookmp1defr As Integer
        Dim jwte As Double, jwre As Double
        Dim MasterNo As Integer, SubMasterNo As Integer

        ' When SP is ExpertSystem.SProj, as cmdSave passes it, this reads the stored flag before
        ' the next line overwrites it from the checkbox. The seeding therefore follows the
        ' previously saved setting.
        ' Rnd(-1) just before Randomize(1) restarts the same sequence on every save.
        If My.Forms.ExpertSystem.SProj.ProjCalendar.RandTempConstr = True Then Call Rnd(-1) : Call Randomize(1)
    'can create same calendar multiple times - with random number generator with same initial seed
        SP.ProjCalendar.RandTempConstr = chkRandTempConstr.Checked
        SP.ProjCalendar.Standard = rdbCalendarDay.Text
        SP.CalendarType = "Calendar Day"
        If rdbWorkingDay.Checked = True Then
            'note chgs 9/2/03 - earlier versions of code had rdbWorkingDay as disabled option
            'now possible project calendar or master planning level calendar to have working day standard, with calendar dates (esp for rain randomizations) mapped by loose working day correspondence after SP or PP plan is developed
        End If
        nPC = lstConstraints.Items.Count
        ' Cleared here and set again below if any row names a specific activity, so the flag
        ' always reflects the current list.
        If PP.hasMaster = True Then PP.MasterActivitySpecificConstraints = False
        For i = 0 To nPC - 1
            lstConstraints.SelectedIndex = i
            Buff = lstConstraints.SelectedItem
            For j = 0 To cmbConstraintType.Items.Count - 1
                cmbConstraintType.SelectedIndex = j
                ' The type is matched on its first CCW(0) characters. The last matching combo item
                ' wins, and with no match PC(i).Type keeps its earlier value.
                If Trim(Mid(lstConstraints.SelectedItem, 1, CCW(0))) = Trim(Mid(cmbConstraintType.SelectedItem, 1, CCW(0))) Then
                    PC(i).Type = cmbConstraintType.SelectedItem
                End If
            Next j
            ' Rows are fixed-width: the type takes CCW(0) characters, then the name, first day,
            ' last day and activity follow, each after two separator characters. For example,
            ' widths 10, 12, 6 and 6 put the name at 13, the first day at 27, the last day at 35
            ' and the activity from 43 to the end.
            PC(i).Name = Trim(Mid(lstConstraints.SelectedItem, CCW(0) + 3, CCW(1)))
            PC(i).Activity = Mid(lstConstraints.SelectedItem, CCW(0) + CCW(1) + CCW(2) + CCW(3) + 9, Len(lstConstraints.SelectedItem) - (CCW(0) + CCW(1) + CCW(2) + CCW(3) + 8))
            If CheckAllYears(Mid(lstConstraints.SelectedItem, CCW(0) + CCW(1) + 5, CCW(2))) = True Then
                PC(i).AllYears = True
                ' In the loop below, all-year rows are rebuilt from CStrDateWOYear of these dates
                ' and the year of each tested day.
                PC(i).FirstDay = Trim(Mid(lstConstraints.SelectedItem, CCW(0) + CCW(1) + 5, CCW(2))) & "/" & Year(PP.StartDate)
                PC(i).LastDay = Trim(Mid(lstConstraints.SelectedItem, CCW(0) + CCW(1) + CCW(2) + 7, CCW(3))) & "/" & Year(PP.StartDate)
            Else
                PC(i).AllYears = False
                PC(i).FirstDay = Trim(Mid(lstConstraints.SelectedItem, CCW(0) + CCW(1) + 5, CCW(2)))
                PC(i).LastDay = Trim(Mid(lstConstraints.SelectedItem, CCW(0) + CCW(1) + CCW(2) + 7, CCW(3)))
            End If
           ' For seasonal constraints; make activity no - the same as the constraint index
            For j = 0 To nPC - 1
                dummyact(j) = PC(j).Activity
            Next j
            aaa = 0
            For j = 0 To PP.numActivity - 1
                If Val(Mid(PC(i).Activity, 1, 1)) = 0 Then
                    Buff = PC(i).Activity
                'aim here is to separate off the activity number from the constraint, e.g. P3LE&T1 can apply to the first term, it's an expert system thing
                    x = 0
                    Do
                        x = x + 1
                    Loop Until (Mid(Buff, x, 1) = "!") Or x >= Len(Buff)
                    ' Buff keeps the text before the first "!". With no "!", or one only in the
                    ' last place, it stays whole.
                    If x < Len(Buff) Then Buff = Mid(Buff, 1, x - 1)
                    If aaa > 0 Then
                        dummyact(99) = PC(i).Activity
                        dummyact(100) = PP.Activity(j).Name
                        ' The "!n" suffix picks the (n+1)th activity with that base name, because
                        ' aaa counts the earlier matches. For example, "Pour!2" skips the first
                        ' two activities named Pour and takes the third. A plain name takes the
                        ' first one.
                        If PC(i).Activity = PP.Activity(j).Name & "!" & Trim(Str(aaa)) Then
                            PC(i).ActivityNo = j
                        End If
                    Else
                        If PC(i).Activity = PP.Activity(j).Name Then PC(i).ActivityNo = j
                    End If
                    If Buff = PP.Activity(j).Name Then
                        aaa = aaa + 1
                    End If
                Else
                    ' A leading digit names the group. Characters 2 to 9 must match the first 8 of
                    ' the activity name, and Int(j / numCoTAs) + 1 must equal the digit; for
                    ' example, with numCoTAs = 3, activity 4 is in group 2.
                    If Mid(PC(i).Activity, 2, 8) = Mid(PP.Activity(j).Name, 1, 8) And Int(j / PP.Activity(j).numCoTAs) + 1 = Mid(PC(i).Activity, 1, 1) Then
                        PC(i).ActivityNo = j
                    End If
                End If
            Next j
            ' numActivity, one past the last activity index, marks a constraint that applies to
            ' every activity. Any row naming a specific activity flags the master as having
            ' activity-specific constraints. A row that matches no activity keeps whatever
            ' ActivityNo it already held.
            If PC(i).Activity = "All" Then PC(i).ActivityNo = PP.numActivity Else If PP.hasMaster = True Then PP.MasterActivitySpecificConstraints = True
        Next i
        nA = 0
        Anyn = False
        Anyr = False
        dgut = DateDiff(DateInterval.Day, PP.StartDate, My.Forms.ExpertSystem.LatestDate)
        lspslkfls = "slf"
        endp = 0

        'assigns workabledays to activities

        lookfendtmp = 0
        lookfstrtmp = 0
        lookfstrrain = 0
        lookfendrain = 0

        'test conditions
        rnf = 0
        randtr = 0


        'cycle through time periods in master plan (35 yrs+) for each activity
        For jndx = 0 To PP.DimDuration - 365
            adte = DateAdd(DateInterval.Day, jndx, PP.StartDate)
            LookForDGUT = 0
            For kndx = 0 To PP.numActivity - 1
                ' Every day starts workable and constraints only switch it off. ConstraintType is
                ' written only for blocked days and holds the index of the last constraint that
                ' blocked it.
                PP.Activity(kndx).WorkableDay(jndx) = True
                For bmi = 0 To nPC - 1
                    '26/3/02; following statements modified: allows for example, "All Year", "Non-Tropical Storm Season"
                    'and "Winter" etc, i.e. differentiation between "All" as name and "all" as activity name (activity name and constraint name are not case sensitive)
                    '27/3/02; modified constraint type check to allow for instances of Nov 1995 - i.e. "Winter", "Spring" which have more than 6 characters
                    If Mid(PC(bmi).Type, 1, 8) = "Weekends" Then
                        If PC(bmi).ActivityNo = kndx Or PC(bmi).ActivityNo = PP.numActivity Then
                            ' Weekday 1 is Sunday and 7 is Saturday. A "2" in the tenth character
                            ' of the type also blocks Saturday.
                            If Weekday(adte) = 1 Or (Mid(PC(bmi).Type, 10, 1) = "2" And Weekday(adte) = 7) Then
                                PP.Activity(kndx).WorkableDay(jndx) = False
                                'This section assigns constraint number to PP object in order to identify activity constraint on next run
                                PP.Activity(kndx).ConstraintType(jndx) = bmi
                            End If
                        End If
                    End If
                    If PC(bmi).Type = "Holidays" Then
                        If PC(bmi).ActivityNo = kndx Or PC(bmi).ActivityNo = PP.numActivity Then
                            If CheckHoliday(Year(adte), Month(adte), Microsoft.VisualBasic.Day(adte), Weekday(adte)) = True Then
                                PP.Activity(kndx).WorkableDay(jndx) = False
                                'This section assigns constraint number to PP object in order to identify activity constraint on next run
                                PP.Activity(kndx).ConstraintType(jndx) = bmi
                            End If
                        End If
                    End If
                    If rdbWorkingDay.Checked = True And Anyn = True And PP.Activity(kndx).WorkableDay(jndx) = True Then
                        PP.Activity(kndx).WorkableDay(jndx) = False
                        PP.Activity(kndx).ConstraintType(jndx) = 2
                        If kndx = PP.numActivity - 1 Then Anyn = False
                    End If
                    If Mid(PC(bmi).Type, 1, 4) = "Rain" Then
                        'predict following year too: if rain season flows over into start of another year then use specified, i.e. first rain day of date following year - with accumulated rain
                        If PC(bmi).ActivityNo = kndx Or PC(bmi).ActivityNo = PP.numActivity Then
                            jwte = (General.RainDaysPerMonth(Month(adte)) / General.CalendarDaysPerMonth(Month(adte)))
                            ' RainDayShift is indexed by months counted from January of PL's start
                            ' year. Index 1 is that January, and the array must reach the last
                            ' month of the horizon.
                            jwre = (Microsoft.VisualBasic.Day(adte) + RainDayShift((Year(adte) - Year(PL.StartDate)) * 12 + Month(adte))) * jwte
                            ' jwre grows by jwte each day, so its fraction falls in (0.5, 0.5 +
                            ' jwte] about once every 1/jwte days. For example, 6 rain days in a
                            ' 30-day month gives jwte = 0.2, and with no shift days 3, 8, 13, 18,
                            ' 23 and 28 are blocked.
                            If jwre - System.Math.Floor(jwre) > 0.5 And jwre - System.Math.Floor(jwre) <= 0.5 + jwte Then
                                If PP.Activity(kndx).WorkableDay(jndx) = True Then
                                    PP.Activity(kndx).WorkableDay(jndx) = False
                                    'This section assigns constraint number to PP object in order to identify activity constraint on next run
                                    PP.Activity(kndx).ConstraintType(jndx) = bmi
                                Else
                                    Anyr = True
                                End If
                            End If
                        End If
                    End If
                    If Mid(PC(bmi).Type, 1, 8) <> "Weekends" And PC(bmi).Type <> "Holidays" And Mid(PC(bmi).Type, 1, 4) <> "Rain" Then
                        ' Only temperature rows with random edges enabled take this path. Other
                        ' rows go to the fixed interval test below.
                        If PC(bmi).Name = "Temperature" And My.Forms.ExpertSystem.SProj.ProjCalendar.RandTempConstr = True Then
                            ' tstyp is the half-width, in days, of the window around each edge
                            ' where apripty is computed.
                            tstyp = 30
                            apripty = -1 'test for no temp in constraint
                            If PC(bmi).ActivityNo = kndx Or PC(bmi).ActivityNo = PP.numActivity Then
                                If PC(bmi).AllYears = True Then
                                    lymd = Year(adte)
                                    srt = CStrDateWOYear(PC(bmi).FirstDay) & "/" & lymd
                                    endp = CStrDateWOYear(PC(bmi).LastDay) & "/" & lymd
                                    ' A period whose start falls after its end in the same year
                                    ' runs over New Year. Dates up to the end use last year's
                                    ' start, and dates from the start onward use next year's end.
                                    ' For example, 1/11 to 31/3 tested on 15/2/2010 becomes
                                    ' 1/11/2009 to 31/3/2010.
                                    If CDate(srt) > CDate(endp) Then
                                        If adte <= CDate(endp) Then
                                            srt = CStrDateWOYear(PC(bmi).FirstDay) & "/" & lymd - 1
                                        ElseIf adte >= CDate(srt) Then 'attmtd fix april 09 chg to else if from if - doesn't appear to make any diff
                                            endp = CStrDateWOYear(PC(bmi).LastDay) & "/" & lymd + 1
                                        End If
                                    End If
                                    srtdte = CDate(srt)
                                    ' tlsp is the zero-based day of the year. chvlt and nxtdy wrap
                                    ' into 0 to 364 so MeanTemps can be read on both sides, which
                                    ' makes y13 the central-difference slope of mean temperature
                                    ' per day.
                                    tlsp = DateDiff(DateInterval.Day, CDate("1/1/" & Year(srtdte)), srtdte)
                                    t12 = tlsp
                                    y12 = -6.515 * 10 ^ -9 * t12 ^ 4 + 5.124 * 10 ^ -6 * t12 ^ 3 + -0.001109 * t12 ^ 2 + 0.03828 * t12 + 11.95
                                    chvlt = tlsp - 1
                                    If chvlt < 0 Then chvlt = chvlt + 365
                                    nxtdy = tlsp + 1
                                    If nxtdy > 364 Then nxtdy = nxtdy - 365
                                    y13 = (My.Forms.ExpertSystem.SProj.ProjCalendar.MeanTemps(nxtdy) - My.Forms.ExpertSystem.SProj.ProjCalendar.MeanTemps(chvlt)) / 2
                                    tnft = jndx - DateDiff(DateInterval.Day, PP.StartDate, srtdte)
                                    If Math.Abs(tnft) < tstyp Then
                                        ' tnft is negative before the edge date. Inside the window
                                        ' apripty moves away from 0.5 in proportion to the slope
                                        ' over y12 and is clamped to 0 to 1. For example, tnft =
                                        ' 10, y13 = 0.2 and y12 = 10 give 0.568.
                                        apripty = 0.5 + (tnft * y13 / y12) * 0.34
                                        If apripty < 0 Then apripty = 0
                                        If apripty > 1 Then apripty = 1
                                    End If
                                    'compare apripty of constraint value with this random value
                                    stmp = CDate(endp)
                                    tlsp = DateDiff(DateInterval.Day, CDate("1/1/" & Year(stmp)), stmp)
                                    t13 = tlsp
                                    y10 = -6.515 * 10 ^ -9 * t13 ^ 4 + 5.124 * 10 ^ -6 * t13 ^ 3 + -0.001109 * t13 ^ 2 + 0.03828 * t13 + 11.95
                                    chvlt = tlsp - 1
                                    If chvlt < 0 Then chvlt = chvlt + 365
                                    nxtdy = tlsp + 1
                                    If nxtdy > 364 Then nxtdy = nxtdy - 365
                                    y11 = (My.Forms.ExpertSystem.SProj.ProjCalendar.MeanTemps(nxtdy) - My.Forms.ExpertSystem.SProj.ProjCalendar.MeanTemps(chvlt)) / 2
                                    tnft = jndx - DateDiff(DateInterval.Day, PP.StartDate, stmp)
                                    ' When both edges are inside their windows, the end edge
                                    ' overwrites the value taken from the start edge.
                                    If Math.Abs(tnft) < tstyp Then
                                        apripty = 0.5 + (tnft * y11 / y10) * 0.34
                                        If apripty < 0 Then apripty = 0
                                        If apripty > 1 Then apripty = 1
                                    End If
                                    randtr = Rnd()
                                    ' A value still at -1 means neither edge is near, so the
                                    ' period is applied as a plain date interval. A value clamped
                                    ' to 0 is treated the same way.
                                    If apripty <= 0 Then
                                        If DateDiff(DateInterval.Day, PP.StartDate, CDate(srtdte)) <= jndx And DateDiff(DateInterval.Day, PP.StartDate, stmp) >= jndx Then 'yes constraint applies
                                            PP.Activity(kndx).WorkableDay(jndx) = False
                                            'This section assigns constraint number to PP object in order to identify activity constraint on next run
                                            PP.Activity(kndx).ConstraintType(jndx) = bmi
                                        End If
                                    Else
                                        ' Inside the edge windows this band test replaces the
                                        ' in-period test, so days up to 29 before the start or
                                        ' after the end can also be blocked.
                                        If apripty < 0.0475 Or (apripty >= 0.0525 And apripty < 0.1425) Or (apripty >= 0.1575 And apripty < 0.2375) Or _
                                        (apripty >= 0.2625 And apripty < 0.3325) Or (apripty >= 0.3675 And apripty < 0.4275) Or (apripty >= 0.4725 And apripty < 0.5225) Or _
                                        (apripty >= 0.5775 And apripty < 0.6175) Or (apripty >= 0.6825 And apripty < 0.7125) Or (apripty >= 0.7875 And apripty < 0.8075) Or _
                                        (apripty >= 0.8925 And apripty < 0.9025) Or (apripty >= 0.9975) Then
                                            PP.Activity(kndx).WorkableDay(jndx) = False
                                            'This section assigns constraint number to PP object in order to identify activity constraint on next run
                                            PP.Activity(kndx).ConstraintType(jndx) = bmi
                                        End If
                                    End If
                                Else
                                    If DateDiff(DateInterval.Day, PP.StartDate, PC(bmi).FirstDay) <= jndx And DateDiff(DateInterval.Day, PP.StartDate, PC(bmi).LastDay) >= jndx Then
                                        PP.Activity(kndx).WorkableDay(jndx) = False
                                        'This section assigns constraint number to PP object in order to identify activity constraint on next run
                                        PP.Activity(kndx).ConstraintType(jndx) = bmi
                                    End If
                                End If

                            End If
                        Else
                            If PC(bmi).ActivityNo = kndx Or PC(bmi).ActivityNo = PP.numActivity Then
                                If PC(bmi).AllYears = True Then
                                    lymd = Year(adte)
                                    srt = CStrDateWOYear(PC(bmi).FirstDay) & "/" & lymd
                                    endp = CStrDateWOYear(PC(bmi).LastDay) & "/" & lymd
                                    ' Same wrap-over rule as in the temperature branch.
                                    If CDate(srt) > CDate(endp) Then
                                        If adte <= CDate(endp) Then
                                            srt = CStrDateWOYear(PC(bmi).FirstDay) & "/" & lymd - 1
                                        End If
                                        If adte >= CDate(srt) Then endp = CStrDateWOYear(PC(bmi).LastDay) & "/" & lymd + 1
                                    End If
                                    srtdte = CDate(srt)
                                    stmp = CDate(endp)
                                    If DateDiff(DateInterval.Day, PP.StartDate, srtdte) <= jndx And DateDiff(DateInterval.Day, PP.StartDate, stmp) >= jndx Then
                                        PP.Activity(kndx).WorkableDay(jndx) = False
                                        'This section assigns constraint number to PP object in order to identify activity constraint on next run
                                        PP.Activity(kndx).ConstraintType(jndx) = bmi
                                    End If
                                Else
                                    If DateDiff(DateInterval.Day, PP.StartDate, PC(bmi).FirstDay) <= jndx And DateDiff(DateInterval.Day, PP.StartDate, PC(bmi).LastDay) >= jndx Then
                                        PP.Activity(kndx).WorkableDay(jndx) = False
                                        'This section assigns constraint number to PP object in order to identify activity constraint on next run
                                        PP.Activity(kndx).ConstraintType(jndx) = bmi
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next bmi
            Next kndx
        Next jndx
        If My.Forms.ExpertSystem.CurrentCalendar = "SProj" Then
                '2 following statements added apr 2003 - this is the project level, fill in the data
            SP.CalendarDefined = True
            My.Forms.ExpertSystem.PlotCalendarDefined = True
            SP.ProjCalendar.numConstraints = nPC
            'following two statements in this if section added 8/11/06 - for plot calendar to develop plot plan
            'needs to be written here as dummy, at this stage
            CopyConstraints(PC, SP.ProjCalendar.Constraints, SP.ProjCalendar.numConstraints)
            CopyPlan(PP, PL, False, 35)
        ElseIf My.Forms.ExpertSystem.CurrentLevel = 1 Then
            ' At level 1, CurrentCalendar is the master activity number as text.
            MasterNo = CInt(My.Forms.ExpertSystem.CurrentCalendar)
            PL.Activity(MasterNo).Master.CalendarDefined = True 'condition added 9/04 at same time that rdbCalendarDay (previously just tmrRDU) disabled
            My.Forms.ExpertSystem.PlotCalendarDefined = True
            PL.Activity(MasterNo).Master.numConstraints = nPC
            PL.Activity(MasterNo).Master.ActivitySpecificConstraints = PP.MasterActivitySpecificConstraints
            CopyConstraints(PC, PL.Activity(MasterNo).Master.Constraints, PL.Activity(MasterNo).Master.numConstraints)
            CopyPlan(PP, PL.Activity(MasterNo).Master.Plan, False, 36)
        Else
                ' Below master level, CurrentCalendar holds the master number in characters 1 to 2
                ' and the sub-master in 3 to 4. For example, "0203" is sub-master 3 of master 2.
                SubMasterNo = CInt(Mid(My.Forms.ExpertSystem.CurrentCalendar, 3, 2))
                MasterNo = CInt(Mid(My.Forms.ExpertSystem.CurrentCalendar, 1, 2))
            PL.Activity(MasterNo).Master.Plan.Activity(SubMasterNo).Master.CalendarDefined = True
            My.Forms.ExpertSystem.PlotCalendarDefined = True
            PL.Activity(MasterNo).Master.Plan.Activity(SubMasterNo).Master.numConstraints = nPC
            PL.Activity(MasterNo).Master.Plan.Activity(SubMasterNo).Master.ActivitySpecificConstraints = PP.MasterActivitySpecificConstraints
            CopyConstraints(PC, PL.Activity(MasterNo).Master.Plan.Activity(SubMasterNo).Master.Constraints, PL.Activity(MasterNo).Master.Plan.Activity(SubMasterNo).Master.numConstraints)
            CopyPlan(PP, PL.Activity(MasterNo).Master.Plan.Activity(SubMasterNo).Master.Plan, False, 37)
        End If
        ' The walk above left the last row selected; this clears it.
        lstConstraints.SelectedIndex = -1
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        'for multistage the procedure will be slightly different: since in any case a calendar redefinition
        'of stages must take place
        If My.Forms.ExpertSystem.MultiStage Then
            ' calStageNo must be a valid index into Stages. The project-level data is saved first
            ' and then copied into that stage.
            SaveCalendar(My.Forms.ExpertSystem.SProj, My.Forms.ExpertSystem.PlotPlan, My.Forms.ExpertSystem.Plan, My.Forms.ExpertSystem.PlotConstraints, My.Forms.ExpertSystem.numPlotConstraints)
            'project-level is saved to stages
            CopySProj(My.Forms.ExpertSystem.SProj, My.Forms.ExpertSystem.Stages(calStageNo).SProj)
            CopyPlan(My.Forms.ExpertSystem.Plan, My.Forms.ExpertSystem.Stages(calStageNo).Plan, True, 38)
            CopyPlan(My.Forms.ExpertSystem.PlotPlan, My.Forms.ExpertSystem.Stages(calStageNo).PlotPlan, True, 39)
        Else
            SaveCalendar(My.Forms.ExpertSystem.SProj, My.Forms.ExpertSystem.PlotPlan, My.Forms.ExpertSystem.Plan, My.Forms.ExpertSystem.PlotConstraints, My.Forms.ExpertSystem.numPlotConstraints)
        End If
        ' These flags are set only after SaveCalendar returns, so an exception inside it leaves
        ' them as they were.
        InitialSave = True
        Changed = False
        My.Forms.ExpertSystem.CalendarSaved = True
    End Sub


End Class
