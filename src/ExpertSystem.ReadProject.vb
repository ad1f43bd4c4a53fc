' Loads a saved schedule project from a line-oriented text stream, and converts calendar dates
' into working-day numbers. ReadProj drives the load. It reads the activity tree up to two master
' levels deep through ReadActivity and ReadTemperatures, copies summary columns into the project,
' then reads the project calendar and each master's calendar, passing the per-day strings to
' ReadConstraints. Every value sits on its own line and is converted implicitly under Option
' Strict Off, so the reads must follow the writer's order exactly; one missing or extra line
' shifts every later field. CalendarToWorkingDay stands apart and scales calendar days by
' per-month working-day ratios.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.IO


Partial Public Class ExpertSystem
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The stream must be positioned at the activity count. A count of zero makes ReDim x(-1)
    ''' produce an empty array, and the matching loop then never runs.
    ''' </summary>
    Private Sub ReadProj(ByRef SP As SchdProject, ByRef PL As ScheduleTemplate, ByVal rd As System.IO.StreamReader)
        PL.numActivity = rd.ReadLine
        ReDim PL.Activity(PL.numActivity - 1)
        ReDim PL.Temperatures(PL.numActivity - 1)
        For i = 0 To PL.numActivity - 1
            ReadActivity(PL.Activity(i), rd)
            ReadTemperatures(PL.Temperatures(i), rd)
            ' A master activity is followed directly by six header lines and its sub-plan's
            ' activities, before the next top-level activity begins.
            If PL.Activity(i).MasterActivity Then
                PL.Activity(i).Master.numRepeats = rd.ReadLine
                PL.Activity(i).Master.ActivitySpecificConstraints = rd.ReadLine
                PL.Activity(i).Master.Plan.MasterShortName = rd.ReadLine
                PL.Activity(i).Master.Plan.MasterLevel = rd.ReadLine
                PL.Activity(i).Master.Plan.MasterActNo = rd.ReadLine
                PL.Activity(i).Master.Plan.numActivity = rd.ReadLine
                ReDim PL.Activity(i).Master.Plan.Activity(PL.Activity(i).Master.Plan.numActivity - 1)
                ReDim PL.Activity(i).Master.Plan.Temperatures(PL.Activity(i).Master.Plan.numActivity - 1)
                For j = 0 To PL.Activity(i).Master.Plan.numActivity - 1
                    ReadActivity(PL.Activity(i).Master.Plan.Activity(j), rd)
                    ReadTemperatures(PL.Activity(i).Master.Plan.Temperatures(j), rd)
                    If PL.Activity(i).Master.Plan.Activity(j).MasterActivity Then
                        PL.Activity(i).Master.Plan.Activity(j).Master.numRepeats = rd.ReadLine
                        PL.Activity(i).Master.Plan.Activity(j).Master.ActivitySpecificConstraints = rd.ReadLine
                        PL.Activity(i).Master.Plan.Activity(j).Master.Plan.MasterShortName = rd.ReadLine
                        PL.Activity(i).Master.Plan.Activity(j).Master.Plan.MasterLevel = rd.ReadLine
                        PL.Activity(i).Master.Plan.Activity(j).Master.Plan.MasterActNo = rd.ReadLine
                        PL.Activity(i).Master.Plan.Activity(j).Master.Plan.numActivity = rd.ReadLine
                        ReDim PL.Activity(i).Master.Plan.Activity(j).Master.Plan.Activity(PL.Activity(i).Master.Plan.Activity(j).Master.Plan.numActivity - 1)
                        ReDim PL.Activity(i).Master.Plan.Activity(j).Master.Plan.Temperatures(PL.Activity(i).Master.Plan.Activity(j).Master.Plan.numActivity - 1)
                        ' Nesting is read only to this depth: no master block is read for these
                        ' activities, whatever their MasterActivity flag says.
                        For k = 0 To PL.Activity(i).Master.Plan.Activity(j).Master.Plan.numActivity - 1
                            ReadActivity(PL.Activity(i).Master.Plan.Activity(j).Master.Plan.Activity(k), rd)
                            ReadTemperatures(PL.Activity(i).Master.Plan.Activity(j).Master.Plan.Temperatures(k), rd)
                        Next
                    End If
                Next
            End If
        Next

        SP.numTemplateActivities = PL.numActivity
        ' The array has seven rows per activity, but only rows 0, 1, 4 and 5 are filled here; the
        ' other rows keep their default values.
        ReDim SP.TemplateActivities(6, PL.numActivity - 1)
        For i = 0 To PL.numActivity - 1
            SP.TemplateActivities(0, i) = PL.Activity(i).Name
            SP.TemplateActivities(1, i) = PL.Activity(i).PredString
            SP.TemplateActivities(4, i) = PL.Activity(i).PseudoNym
            SP.TemplateActivities(5, i) = PL.Activity(i).PseudoUnit
        Next
        SP.CalendarDefined = rd.ReadLine
        ' When this flag is False, none of the project calendar lines or the top-level
        ' workable-day block are present in the stream.
        If SP.CalendarDefined = True Then
            SP.ProjCalendar.Standard = rd.ReadLine
            SP.CalendarType = SP.ProjCalendar.Standard
            SP.ProjCalendar.numConstraints = rd.ReadLine
            ReDim SP.ProjCalendar.Constraints(SP.ProjCalendar.numConstraints - 1)
            For i = 0 To SP.ProjCalendar.numConstraints - 1
                SP.ProjCalendar.Constraints(i).Type = rd.ReadLine
                SP.ProjCalendar.Constraints(i).Name = rd.ReadLine
                SP.ProjCalendar.Constraints(i).FirstDay = rd.ReadLine
                SP.ProjCalendar.Constraints(i).LastDay = rd.ReadLine
                SP.ProjCalendar.Constraints(i).Activity = rd.ReadLine
                SP.ProjCalendar.Constraints(i).ActivityNo = rd.ReadLine
                SP.ProjCalendar.Constraints(i).AllYears = rd.ReadLine
                SP.ProjCalendar.Constraints(i).tempNo = rd.ReadLine
            Next
            SP.ProjCalendar.RandTempConstr = rd.ReadLine
            ' ReadConstraints reads PL.numActivity again from the stream and sizes each activity's
            ' day arrays, so PL.Activity must already be allocated by the loop above.
            ReadConstraints(PL, rd)
        End If
        ' Calendar blocks for master activities follow the whole top-level workable-day block,
        ' in activity order, whether or not the project calendar is defined. Non-master
        ' activities contribute no lines.
        For i = 0 To PL.numActivity - 1
            If PL.Activity(i).MasterActivity Then
                PL.Activity(i).Master.CalendarDefined = rd.ReadLine
                ' A master's own constraint list and its sub-plan's day block exist only when its
                ' calendar flag is set. Second-level masters are checked only inside that case.
                If PL.Activity(i).Master.CalendarDefined Then
                    PL.Activity(i).Master.numConstraints = rd.ReadLine
                    ReDim PL.Activity(i).Master.Constraints(PL.Activity(i).Master.numConstraints - 1)
                    For j = 0 To PL.Activity(i).Master.numConstraints - 1
                        PL.Activity(i).Master.Constraints(j).Type = rd.ReadLine
                        PL.Activity(i).Master.Constraints(j).Name = rd.ReadLine
                        PL.Activity(i).Master.Constraints(j).FirstDay = rd.ReadLine
                        PL.Activity(i).Master.Constraints(j).LastDay = rd.ReadLine
                        PL.Activity(i).Master.Constraints(j).Activity = rd.ReadLine
                        PL.Activity(i).Master.Constraints(j).ActivityNo = rd.ReadLine
                        PL.Activity(i).Master.Constraints(j).AllYears = rd.ReadLine
                        PL.Activity(i).Master.Constraints(j).tempNo = rd.ReadLine
                    Next
                    ReadConstraints(PL.Activity(i).Master.Plan, rd)
                    For j = 0 To PL.Activity(i).Master.Plan.numActivity - 1
                        If PL.Activity(i).Master.Plan.Activity(j).MasterActivity Then
                            PL.Activity(i).Master.Plan.Activity(j).Master.CalendarDefined = rd.ReadLine
                            If PL.Activity(i).Master.Plan.Activity(j).Master.CalendarDefined Then
                                PL.Activity(i).Master.Plan.Activity(j).Master.numConstraints = rd.ReadLine
                                ReDim PL.Activity(i).Master.Plan.Activity(j).Master.Constraints(PL.Activity(i).Master.Plan.Activity(j).Master.numConstraints - 1)
                                For k = 0 To PL.Activity(i).Master.Plan.Activity(j).Master.numConstraints - 1
                                    PL.Activity(i).Master.Plan.Activity(j).Master.Constraints(k).Type = rd.ReadLine
                                    PL.Activity(i).Master.Plan.Activity(j).Master.Constraints(k).Name = rd.ReadLine
                                    PL.Activity(i).Master.Plan.Activity(j).Master.Constraints(k).FirstDay = rd.ReadLine
                                    PL.Activity(i).Master.Plan.Activity(j).Master.Constraints(k).LastDay = rd.ReadLine
                                    PL.Activity(i).Master.Plan.Activity(j).Master.Constraints(k).Activity = rd.ReadLine
                                    PL.Activity(i).Master.Plan.Activity(j).Master.Constraints(k).ActivityNo = rd.ReadLine
                                    PL.Activity(i).Master.Plan.Activity(j).Master.Constraints(k).AllYears = rd.ReadLine
                                    PL.Activity(i).Master.Plan.Activity(j).Master.Constraints(k).tempNo = rd.ReadLine
                                Next
                                ReadConstraints(PL.Activity(i).Master.Plan.Activity(j).Master.Plan, rd)
                            End If
                        End If
                    Next
                End If

            End If
        Next
        ' Resets crewActivity to a single column per top-level activity, discarding anything held
        ' before.
        ReDim PL.crewActivity(PL.numActivity - 1, 0)
    End Sub
    ''' <summary>
    ''' Reads 24 fixed lines plus four per predecessor, one per input and one per calculation. For
    ''' example, 2 predecessors, 3 inputs and 0 calculations take 24 + 8 + 3 + 0 = 35 lines.
    ''' </summary>
    Private Sub ReadActivity(ByRef Act0 As TActivity, ByVal rd As System.IO.StreamReader)
        Act0.ShortName = rd.ReadLine
        Act0.Name = rd.ReadLine
        Act0.MasterActivity = rd.ReadLine
        Act0.PredString = rd.ReadLine
        Act0.numPred = rd.ReadLine
        ' Each predecessor takes four consecutive lines: the activity, the link type, the lag, and
        ' the lag-in-calendar-days flag.
        ReDim Act0.Predecessors(Act0.numPred - 1)
        For j = 0 To Act0.numPred - 1
            Act0.Predecessors(j).predActivity = rd.ReadLine
            Act0.Predecessors(j).predType = rd.ReadLine
            Act0.Predecessors(j).Lag = rd.ReadLine
            Act0.Predecessors(j).LagCalendarDays = rd.ReadLine
        Next
        Act0.Critical = rd.ReadLine
        Act0.CINo = rd.ReadLine
        Act0.Duration = rd.ReadLine
        Act0.Quantity = rd.ReadLine
        Act0.Production = rd.ReadLine
        Act0.Units = rd.ReadLine
        Act0.PseudoNym = rd.ReadLine
        Act0.PseudoUnit = rd.ReadLine
        Act0.numCrews = rd.ReadLine
        Act0.numInputs = rd.ReadLine
        ReDim Act0.InputValues(Act0.numInputs - 1)
        For i = 0 To Act0.numInputs - 1
            Act0.InputValues(i) = rd.ReadLine
        Next
        Act0.numCalculations = rd.ReadLine
        ReDim Act0.CalculationValues(Act0.numCalculations - 1)
        For i = 0 To Act0.numCalculations - 1
            Act0.CalculationValues(i) = rd.ReadLine
        Next
        Act0.LinkSimilar = rd.ReadLine
        Act0.RepeatNo = rd.ReadLine
        Act0.TemplateActNo = rd.ReadLine
        Act0.numCoTAs = rd.ReadLine
        Act0.numCoRepeats = rd.ReadLine
        ' Notes must fit on one line, because a stored line break would shift every following
        ' field.
        Act0.Notes = rd.ReadLine
        Act0.Reviewed = rd.ReadLine
        Act0.Calculated = rd.ReadLine
    End Sub

    ''' <summary>
    ''' Always consumes exactly 13 lines, with no counts, so the layout is fixed for every activity.
    ''' </summary>
    Private Sub ReadTemperatures(ByRef T0 As TemperatureData, ByVal rd As System.IO.StreamReader)
        T0.Type = rd.ReadLine
        T0.Name = rd.ReadLine
        T0.Temperature = rd.ReadLine
        T0.FirstDay = rd.ReadLine
        T0.LastDay = rd.ReadLine
        T0.Probability = rd.ReadLine
        T0.Activity = rd.ReadLine
        T0.MinMeanMax = rd.ReadLine
        T0.FirstDayHT = rd.ReadLine
        T0.LastDayHT = rd.ReadLine
        T0.MinMeanMaxHT = rd.ReadLine
        T0.TemperatureHT = rd.ReadLine
        T0.TypeHT = rd.ReadLine
    End Sub
    ''' <summary>
    ''' Each activity's day arrays run from 0 to DimDuration inclusive. They are read in blocks of
    ''' 100 days, each block being a workable line followed by a constraint line.
    ''' </summary>
    Private Sub ReadConstraints(ByRef Plan0 As ScheduleTemplate, ByVal rd As System.IO.StreamReader)
        Dim constrim, constrct As String
        Plan0.numActivity = rd.ReadLine
        Plan0.Duration = rd.ReadLine
        Plan0.DimDuration = rd.ReadLine
        ' Raising DimDuration to Duration ensures the arrays cover every scheduled day, even when
        ' the stored dimension is smaller.
        If Plan0.DimDuration < Plan0.Duration Then Plan0.DimDuration = Plan0.Duration
        For i = 0 To Plan0.numActivity - 1
            ReDim Plan0.Activity(i).WorkableDay(Plan0.DimDuration)
            ReDim Plan0.Activity(i).ConstraintType(Plan0.DimDuration)
            ' With DimDuration = 250, j takes 0, 100 and 200, so each activity consumes 6 lines.
            ' The last block covers days 200 to 250, and the characters past day 250 are ignored.
            For j = 0 To CInt(Plan0.DimDuration) Step 100
                constrim = rd.ReadLine
                For k = 0 To 99
                    If j + k <= Plan0.DimDuration Then
                        ' Only "1" sets a day as workable. Any other character, or a line too
                        ' short for the day, leaves the False that ReDim just gave it.
                        If Mid(constrim, k + 1, 1) = "1" Then
                            Plan0.Activity(i).WorkableDay(j + k) = True
                        End If
                    End If
                Next k
                ' Every day in range needs a character on this line, because AscW throws on the
                ' empty string that Mid returns past the end.
                constrct = rd.ReadLine
                For k = 0 To 99
                    If j + k <= Plan0.DimDuration Then
                        ' One character a day, "0" plus the constraint's index, as the writer puts it.
                        Plan0.Activity(i).ConstraintType(j + k) = AscW(Mid(constrct, k + 1, 1)) - 48
                    End If
                Next k
            Next j
        Next i
    End Sub
    ''' <summary>
    ''' Returns a 1-based working-day number for CalDate, counted from StartDate. Partial months are
    ''' prorated by WorkingDaysPerMonth over CalendarDaysPerMonth, both indexed by month number.
    ''' </summary>
    Public Function CalendarToWorkingDay(ByVal CalDate As Date, ByVal StartDate As Date) As Integer
        Dim CalDay, CalMonth, CalYear, Mon, Yr As Integer
        Dim nDays As Double
        Dim StartDay As Integer = DatePart(DateInterval.Day, StartDate)
        Dim StartMonth As Integer = DatePart(DateInterval.Month, StartDate)
        Dim StartYear As Integer = DatePart(DateInterval.Year, StartDate)
        CalDay = DatePart(DateInterval.Day, CalDate)
        CalMonth = DatePart(DateInterval.Month, CalDate)
        CalYear = DatePart(DateInterval.Year, CalDate)
        Dim WorkDay As Integer = -1
        Yr = StartYear
        incrMonth(Mon, Yr)
        If StartYear = CalYear Then
            If StartMonth = CalMonth Then
                ' The start date itself always maps to working day 1.
                If StartDay = CalDay Then
                    WorkDay = 1
                Else
                    ' Both ends are counted. For example, from the 10th to the 19th gives 10 days;
                    ' with 22 working days in a 31-day month, 10*22/31 = 7.10 rounds to 7.
                    nDays = CalDay - StartDay + 1
                    ' Math.Round rounds exact halves to the even number, so 2.5 becomes 2 and 3.5
                    ' becomes 4.
                    WorkDay = CInt(Round(nDays * General.WorkingDaysPerMonth(StartMonth) / General.CalendarDaysPerMonth(StartMonth)))
                End If
            Else
                ' Counts the days left in the start month, including the start day. A start on
                ' March 20 gives 31 + 1 - 20 = 12 days, scaled by March's ratio.
                nDays = General.CalendarDaysPerMonth(StartMonth) + 1 - StartDay
                WorkDay = CInt(Round(nDays * General.WorkingDaysPerMonth(StartMonth) / General.CalendarDaysPerMonth(StartMonth)))
                Mon = StartMonth
                ' Adds full working-day totals only for months strictly between the two dates.
                ' From March to May, Mon goes to 4 and April is added; the test 5 < 5 then ends
                ' the loop.
                Do While Mon + 1 < CalMonth
                    Mon = Mon + 1
                    WorkDay = WorkDay + General.WorkingDaysPerMonth(Mon)
                Loop
                nDays = CalDay
                ' The final month contributes CalDay days scaled by that month's ratio, so the end
                ' date counts as fully elapsed.
                WorkDay = CInt(WorkDay + Round(nDays * General.WorkingDaysPerMonth(CalMonth) / General.CalendarDaysPerMonth(CalMonth)))
            End If
        Else
            nDays = General.CalendarDaysPerMonth(StartMonth) + 1 - StartDay
            WorkDay = CInt(Round(nDays * General.WorkingDaysPerMonth(StartMonth) / General.CalendarDaysPerMonth(StartMonth)))
            Mon = StartMonth
            Yr = StartYear
            ' Compares months as Yr*12+Mon, so the loop crosses year boundaries. Each pass lets
            ' incrMonth step (Mon, Yr) and then adds that month's working days, stopping before
            ' CalDate's month.
            Do While Yr * 12 + Mon + 1 < CalYear * 12 + CalMonth
                incrMonth(Mon, Yr)
                WorkDay = WorkDay + General.WorkingDaysPerMonth(Mon)
            Loop
            ' Across a year boundary, the first day of a month adds exactly one working day
            ' instead of a prorated share.
            If CalDay = 1 Then
                WorkDay = WorkDay + 1
            Else
                nDays = CalDay
                WorkDay = CInt(WorkDay + Round(nDays * General.WorkingDaysPerMonth(CalMonth) / General.CalendarDaysPerMonth(CalMonth)))
            End If
        End If
        Return WorkDay
    End Function
End Class
