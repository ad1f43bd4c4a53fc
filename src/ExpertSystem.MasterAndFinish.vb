' Builds master activities by expanding a template into repeated copies, converts working-day
' counts to calendar positions for scheduling, and writes schedule reports. SetupMasterActivity
' fills Act0.Master.Plan with numRepeats copies of the template's activities, one block per copy,
' and links each copy to the copy before it. EarlyFinish, EarlyFinishA, LateFinish and
' CalendarDuration step through an activity's WorkableDay calendar in PlotPlan, counting only
' workable days. The report handler reads Plan, SProj and CriticalItems and writes a CSV estimate,
' a second CSV when CashFlow is set, and a fixed-column .esr text file built line by line with
' MakeString.
Partial Public Class ExpertSystem
    Inherits System.Windows.Forms.Form

    'Master Templates sets up the starting point for a master activity.  It puts
    'in all the data in from the template.
    Sub SetupMasterActivity(ByRef Act0 As TActivity, ByVal i As Integer, ByVal Level1Act As Integer, ByVal L1RepeatNo As Integer)
        Dim j, k, L1 As Integer
        Dim OldName As String(,)

        Act0.MasterActivity = True
        Act0.ShortName = "Master"
        ' Finds the template by exact name; if several match, the last one wins, and if none
        ' match, TemplateNo keeps whatever value it already had.
        For j = 0 To numTemplates - 1
            If Act0.Name = TemplateLibrary(j).Name Then
                Act0.Master.TemplateNo = j
            End If
        Next j
        ReDim OldName(6, 0)
        ' OldName starts as 7 rows by one column; it is given to InitializeProject here and later
        ' to InitializeActivity for each template index. Every later size and index is a multiple
        ' of numTemplateActivities, so the plan only gets activities when that count is nonzero.
        Call InitializeProject(Act0.Name, Act0.Master.numTemplateActivities, OldName)

        ' Marks the sub-plan with its owning master: its name, level and index i at that level.
        Act0.Master.Plan.hasMaster = True
        Act0.Master.Plan.MasterName = Act0.Name
        Act0.Master.Plan.MasterShortName = Act0.ShortName
        Act0.Master.Plan.MasterLevel = CurrentLevel
        Act0.Master.Plan.MasterActNo = i

        ' isSeries decides how later copies are linked to earlier ones (see the predecessor step
        ' below).
        Act0.Master.isSeries = checkSeries(Act0.Name)
        ' Only a new project asks for repeats; a loaded project keeps the numRepeats it already
        ' holds.
        If NewProject Then
            Act0.Master.numRepeats = 0
            ' Names ending in "- Single" get one repeat without asking.
            If Microsoft.VisualBasic.Right(Act0.Name, 8) = "- Single" Then
                Act0.Master.numRepeats = 1
            Else
                AwaitingResponse = True
                ' The prompt repeats until Val of the answer is nonzero; Cancel returns an empty
                ' string, whose Val is 0, so the question is asked again.
                Do While Val(Act0.Master.numRepeats) = 0
                    If CurrentLevel = 0 Then
                        Act0.Master.numRepeats = InputBox("How many times should " & Act0.Name & " repeat?", "Master Activity: " & Act0.Name, "2")
                    Else
                        ' Below level 0, the prompt names the level-one parent activity and its
                        ' repeat number so the user knows which copy is meant.
                        Act0.Master.numRepeats = InputBox("Under " & Plan.Activity(Level1Act).Name & " No. " & L1RepeatNo & vbCr & vbCr & "How many times should " & Act0.Name & " repeat?", "Master Activity: " & Act0.Name, "2")
                    End If
                    If Val(Act0.Master.numRepeats) = 0 Then
                        MsgBox("Enter a number greater than zero.", , "Invalid Input")
                    End If
                Loop
                AwaitingResponse = False
            End If
        End If
        ' The plan holds one block per repeat; e.g. 3 repeats of a 4-activity template give 12
        ' activities, with copy j at indexes j*4 to j*4+3.
        Act0.Master.Plan.numActivity = Act0.Master.numRepeats * Act0.Master.numTemplateActivities
        Act0.Master.Plan.numActivityRows = Act0.Master.Plan.numActivity

        If NewProject Then
            Act0.Master.NeedsUpdate = True
            ' Resizing discards any earlier activities; each new one then gets calendar arrays
            ' sized to Plan.DimDuration and a default duration of 1.
            ReDim Act0.Master.Plan.Activity(Act0.Master.Plan.numActivity - 1)
            For j = 0 To Act0.Master.Plan.numActivity - 1
                ReDim Act0.Master.Plan.Activity(j).WorkableDay(Plan.DimDuration)
                ReDim Act0.Master.Plan.Activity(j).ConstraintType(Plan.DimDuration)
                Act0.Master.Plan.Activity(j).Duration = 1
                If CashFlow Then
                    ' The template holds one copy, so every copy reads its template activity.
                    Act0.Master.Plan.Activity(j).Quantity = TemplateLibrary(Act0.Master.TemplateNo).Duration(j Mod Act0.Master.numTemplateActivities)
                    Act0.Master.Plan.Activity(j).Units = TemplateLibrary(Act0.Master.TemplateNo).Cost(j Mod Act0.Master.numTemplateActivities)
                    Act0.Master.Plan.Activity(j).Production = TemplateLibrary(Act0.Master.TemplateNo).Price(j Mod Act0.Master.numTemplateActivities)
                End If
                ' Each activity records the grid shape, n template activities by numRepeats
                ' copies, so it can find its sibling copies.
                Act0.Master.Plan.Activity(j).LinkSimilar = True
                Act0.Master.Plan.Activity(j).numCoTAs = Act0.Master.numTemplateActivities
                Act0.Master.Plan.Activity(j).numCoRepeats = Act0.Master.numRepeats
            Next j
            ReDim Act0.Master.Plan.Temperatures(Act0.Master.Plan.numActivity - 1)
            For j = 0 To Act0.Master.numRepeats - 1
                For k = 0 To Act0.Master.numTemplateActivities - 1
                    ' Copy j, template item k sits at j*n + k. InitializeActivity gets k so every
                    ' copy of the same item starts from the same template data, and RepeatNo is
                    ' then numbered from 1.
                    Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).TemplateActNo = k
                    'Loading Heading Informations
                    Call InitializeActivity(Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k), OldName, k)
                    Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).RepeatNo = j + 1
                    ' The first copy keeps the template's own predecessors unchanged.
                    If j > 0 Then
                        ' An item with no predecessor in a later copy gets one. Series links it to
                        ' the last activity of the previous copy (j*n - 1); otherwise it is linked
                        ' to the first activity of that copy ((j-1)*n). With n = 4 and j = 2, that
                        ' is 7 or 4.
                        If Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).numPred = 0 Then
                            Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).numPred = 1
                            If Act0.Master.isSeries Then
                                Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).Predecessors(0).predActivity = j * Act0.Master.numTemplateActivities - 1
                            Else
                                Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).Predecessors(0).predActivity = (j - 1) * Act0.Master.numTemplateActivities
                            End If
                            ' PredString shows predecessors numbered from 1, so index 7 is shown
                            ' as "8".
                            Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).PredString = Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).Predecessors(0).predActivity + 1
                        Else
                            ' Template predecessor indexes are relative to one copy, so adding j*n
                            ' moves them into copy j; with n = 4, predecessor 1 in copy 2 becomes
                            ' 9.
                            For L1 = 0 To Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).numPred - 1
                                Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).Predecessors(L1).predActivity = Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).Predecessors(L1).predActivity + j * Act0.Master.numTemplateActivities
                            Next L1
                            ' When not a series, each item also waits on the same item in the
                            ' previous copy, (j-1)*n + k. The array first grows by one slot at
                            ' index numPred, and only then is the count raised.
                            If Act0.Master.isSeries = False Then
                                ReDim Preserve Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).Predecessors(Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).numPred)
                                Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).Predecessors(Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).numPred).predActivity = (j - 1) * Act0.Master.numTemplateActivities + k
                                Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).numPred = Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).numPred + 1
                            End If
                            ' Rebuilds the display list as comma-separated numbers from 1, e.g.
                            ' predecessors 9 and 7 give "10,8".
                            Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).PredString = Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).Predecessors(0).predActivity + 1
                            For L1 = 1 To Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).numPred - 1
                                Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).PredString = Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).PredString & "," & Act0.Master.Plan.Activity(j * Act0.Master.numTemplateActivities + k).Predecessors(L1).predActivity + 1
                            Next L1
                        End If
                    End If
                Next k
            Next j
            ' Takes the short name from the last EVTAZO entry whose name matches exactly. When the
            ' short name is still empty, the full name is used.
            For j = 0 To Act0.Master.Plan.numActivity - 1
                For L1 = 0 To numEVTAZOTypes - 1
                    If Act0.Master.Plan.Activity(j).Name = EVTAZOActivities(L1).Name Then
                        Act0.Master.Plan.Activity(j).ShortName = EVTAZOActivities(L1).ShortName
                    End If
                Next L1
                If Act0.Master.Plan.Activity(j).ShortName = "" Then
                    Act0.Master.Plan.Activity(j).ShortName = Act0.Master.Plan.Activity(j).Name
                End If
            Next j
        Else
            ' A loaded project keeps its activities; only their calendar arrays are recreated, and
            ' only when the master has no calendar defined.
            If Act0.Master.CalendarDefined = False Then
                For j = 0 To Act0.Master.Plan.numActivity - 1
                    ReDim Act0.Master.Plan.Activity(j).WorkableDay(Plan.DimDuration)
                    ReDim Act0.Master.Plan.Activity(j).ConstraintType(Plan.DimDuration)
                Next j
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts EF at ES and moves forward one day at a time, counting only workable days, until
    ''' Duration + FloatUsed days are counted or EF reaches the plot length. EF ends one past the
    ''' last day checked. Example: ES 10, Duration 2, day 11 not workable: day 10 counts, 11 is
    ''' skipped, 12 counts, so EF = 13. Zero duration leaves EF = ES. The result is always True.
    ''' </summary>
    Private Function EarlyFinish(ByVal ActNo As Integer) As Boolean
        Dim ptr As Integer
        EarlyFinish = True
        PlotPlan.Activity(ActNo).EF = PlotPlan.Activity(ActNo).ES
        ptr = 0
        If PlotPlan.Activity(ActNo).Duration > 0 Then
            Do
                If PlotPlan.Activity(ActNo).WorkableDay(PlotPlan.Activity(ActNo).EF) Then
                    ptr = ptr + 1
                End If
                PlotPlan.Activity(ActNo).EF = PlotPlan.Activity(ActNo).EF + 1
            Loop While ptr < PlotPlan.Activity(ActNo).Duration + PlotPlan.Activity(ActNo).FloatUsed And PlotPlan.Activity(ActNo).EF < PlotPlan.Duration
        End If
        ' Keeps the plot length at least as long as this activity's finish.
        If PlotPlan.Activity(ActNo).EF > PlotPlan.Duration Then
            PlotPlan.Duration = PlotPlan.Activity(ActNo).EF
        End If
    End Function
    ''' <summary>
    ''' When Lag &gt; 0, advances LF1 over the predecessor's calendar until it has passed Duration -
    ''' Lag workable days; e.g. Duration 5 and Lag 2 move it past 3 workable days. The loop also
    ''' ends once the predecessor's EF is no longer below the plot length. The result is always
    ''' True.
    ''' </summary>
    Private Function EarlyFinishA(ByVal Predecessor As Integer, ByVal ActNo As Integer, ByRef LF1 As Long, ByVal Lag As Integer) As Boolean
        Dim ptr As Integer
        EarlyFinishA = True
        ptr = 0
        If Lag > 0 Then
            Do
                If PlotPlan.Activity(Predecessor).WorkableDay(LF1) Then
                    ptr = ptr + 1
                End If
                LF1 = LF1 + 1
            Loop While ptr < PlotPlan.Activity(Predecessor).Duration - Lag And PlotPlan.Activity(Predecessor).EF < PlotPlan.Duration
        End If
        ' When the predecessor finishes past the plot length, LF1 is replaced with this activity's
        ' EF.
        If PlotPlan.Activity(Predecessor).EF > PlotPlan.Duration Then
            LF1 = PlotPlan.Activity(ActNo).EF
        End If
    End Function
    ''' <summary>
    ''' Moves LF1 backward over the activity's calendar, testing day LF1 - 1, until Duration
    ''' workable days are counted. Example: LF1 20, Duration 2, day 18 not workable: days 19 and 17
    ''' count, so LF1 ends at 17. The step count k caps the walk at 3660 days.
    ''' </summary>
    Private Function LateFinish(ByVal Predecessor As Integer, ByVal ActNo As Integer, ByRef LF1 As Long) As Boolean
        Dim ptr, Count As Integer
        Dim k As Long
        Dim FoundOpenDay, AlreadyMoved As Boolean
        LateFinish = True
        k = 0
        ptr = 0
        Count = PlotPlan.Activity(ActNo).Duration
        If Count > 0 Then
            Do
                ' At day 0 there is nowhere further back to go, so a message is shown on that pass
                ' and the loop then ends because LF1 is 0.
                If LF1 > 0 Then
                    If PlotPlan.Activity(ActNo).WorkableDay(LF1 - 1) Then ptr = ptr + 1
                    LF1 = LF1 - 1
                Else
                    MsgBox("Error calculating late finish.  Check activity durations and predecessors.", , "Late Finish Error")
                End If
                k = k + 1
            Loop While ptr < Count And LF1 > 0 And k < 3660
            ' Then steps LF1 back past non-workable days. This applies only when the activity is
            ' its own predecessor with RepeatNo 0, or when the predecessor finishes before LF1. It
            ' stops once the day before LF1 is workable, LF1 itself is workable, or LF1 reaches 0.
            FoundOpenDay = False
            Do
                If (Predecessor = ActNo And PlotPlan.Activity(ActNo).RepeatNo = 0 Or PlotPlan.Activity(Predecessor).EF < LF1) And LF1 > 0 Then
                    AlreadyMoved = False
                    If PlotPlan.Activity(ActNo).WorkableDay(LF1 - 1) = 0 Then
                        LF1 = LF1 - 1
                        AlreadyMoved = True
                    End If
                End If
                If LF1 > 0 And AlreadyMoved = False Then
                    If PlotPlan.Activity(ActNo).WorkableDay(LF1 - 1) Then FoundOpenDay = True
                End If
            Loop While (Predecessor = ActNo And PlotPlan.Activity(ActNo).RepeatNo = 0 Or PlotPlan.Activity(Predecessor).EF < LF1) And PlotPlan.Activity(ActNo).WorkableDay(LF1) = 0 And LF1 > 0 And FoundOpenDay = False
        End If
    End Function
    ''' <summary>
    ''' Counts calendar days from ES until Duration workable days are covered; e.g. ES 10, Duration
    ''' 2, day 11 not workable gives 3. Zero duration gives 0.
    ''' </summary>
    Private Function CalendarDuration(ByVal ActNo As Integer) As Long
        Dim ptr As Integer
        ptr = 0
        CalendarDuration = 0
        If PlotPlan.Activity(ActNo).Duration > 0 Then
            Do
                If PlotPlan.Activity(ActNo).WorkableDay(PlotPlan.Activity(ActNo).ES + CalendarDuration) Then
                    ptr = ptr + 1
                End If
                CalendarDuration = CalendarDuration + 1
            Loop While ptr < PlotPlan.Activity(ActNo).Duration
        End If
    End Function
    ''' <summary>
    ''' Scans each character, and for each "-" looks two characters later for "S". "Paving - Series"
    ''' has "-" at position 8 and "S" at 10, so it returns True. An empty name returns False.
    ''' </summary>
    Private Function checkSeries(ByVal Name As String) As Boolean
        Dim k As Integer
        checkSeries = False
        k = 0
        Do
            k = k + 1
            If Mid(Name, k, 1) = "-" Then
                If Mid(Name, k + 2, 1) = "S" Or Mid(Name, k + 2, k) = "e" Then
                    checkSeries = True
                End If
            End If
        Loop While k < Len(Name)
    End Function
    ''' <summary>
    ''' Writes up to three files in turn: the CSV estimate, the cash-flow CSV when CashFlow is set,
    ''' and the .esr report. Cancelling either save dialog clears the file name, which skips only
    ''' that file.
    ''' </summary>
    Private Sub GenerateReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerateReportToolStripMenuItem.Click
        Dim BlankLine, myString As String
        Dim ColumnLoc() As Integer
        Dim ColumnDat() As String
        Dim i, j, k, m, p, q, r As Integer
        SaveFile.Filter = "Schedule Report|*.csv"
        SaveFile.Title = "Create Schedule Report"
        SaveFile.FileName = ProjectName & ".csv"
        If SaveFile.ShowDialog() <> DialogResult.OK Then SaveFile.FileName = ""
        If SaveFile.FileName <> "" Then
            ' FileMode.Create overwrites an existing file of the same name.
            Dim myFileStream As New System.IO.FileStream(SaveFile.FileName, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
            'Create a StreamWriter since the FileStream can only accept bytes
            Dim myStreamWriter As New System.IO.StreamWriter(myFileStream)
            ' Fixed header rows; the leading commas push each text into the spreadsheet column
            ' under its heading.
            myStreamWriter.WriteLine(",Northfield Roads")
            myStreamWriter.WriteLine(",Authority")
            myStreamWriter.WriteLine("")
            myStreamWriter.WriteLine("")
            myStreamWriter.WriteLine(",,,,,Estimate,of Time,Required")
            myStreamWriter.WriteLine("")
            myStreamWriter.WriteLine("")
            myStreamWriter.WriteLine(",,,,Route," & SProj.RouteNo)
            myStreamWriter.WriteLine(",,,,Section," & SProj.Section)
            myStreamWriter.WriteLine(",,,,County," & SProj.County)
            myStreamWriter.WriteLine(",,,,Project," & SProj.ContractNo)
            myStreamWriter.WriteLine("")
            myStreamWriter.WriteLine(",,Unit,,Rate,,Days Not,Total")
            myStreamWriter.WriteLine(",Item,(Check One),Quantity,Per,Days,Affecting,Days")
            myStreamWriter.WriteLine(",,English,,Day,,Time,Required")
            myStreamWriter.WriteLine(",,Metric")
            ' For a critical activity, p starts at its duration and r at 0. If another activity
            ' depends on it with an SS link, p becomes that link's lag (the last such link found
            ' wins) and r the rest; e.g. Duration 10 with SS lag 3 gives p = 3 and r = 7. A
            ' non-critical activity puts its whole duration in r.
            For i = 0 To Plan.numActivity - 1
                If Plan.Activity(i).Critical Then
                    p = Plan.Activity(i).Duration
                    r = 0
                    For k = 0 To Plan.numActivity - 1
                        For m = 0 To Plan.Activity(k).numPred - 1
                            If Plan.Activity(k).Predecessors(m).predActivity = i And Plan.Activity(k).Predecessors(m).predType = "SS" Then
                                p = Plan.Activity(k).Predecessors(m).Lag
                                r = Plan.Activity(i).Duration - p
                            End If
                        Next m
                    Next k
                Else
                    p = 0
                    r = Plan.Activity(i).Duration
                End If
                ' r goes under "Days Not Affecting Time" and p under "Total Days Required". The
                ' unit comes from the CriticalItems entry at the activity's CINo.
                myString = "," & Plan.Activity(i).Name & "," & CriticalItems(Plan.Activity(i).CINo).Unit & "," & Plan.Activity(i).Quantity & "," & Plan.Activity(i).Production & "," & Plan.Activity(i).Duration & "," & r & "," & p
                ' q starts at 0 as an unassigned Integer and sums p over all rows.
                q = q + p
                myStreamWriter.WriteLine(myString)
            Next i
            m = q
            ' Pads with blank rows so the footer lands on the same row when there are fewer than
            ' 27 activities; with 27 or more, no padding is added.
            For j = 1 To 27 - Plan.numActivity
                myStreamWriter.WriteLine("")
            Next j
            myStreamWriter.WriteLine(",,,Total Actual Working Days Required,,,," & q)
            ' The page-one total is written as 0, so Total Days (m) equals q.
            myStreamWriter.WriteLine(",,,Total Days from page one,,,," & 0)
            myStreamWriter.WriteLine(",,,Total Days,,,," & m)
            myStreamWriter.WriteLine("")
            myStreamWriter.WriteLine("Made by," & SProj.Scheduler & ",Date," & Today() & ",Checked by,,Date")
            myStreamWriter.WriteLine(",,,,,,Regional Engineer")
            ' Closing the writer flushes it and closes the underlying file stream.
            myStreamWriter.Close()
        End If
        If CashFlow Then
            ' Written without a dialog to a fixed folder, named after the contract number, and
            ' overwritten on each run.
            Dim myFileStream As New System.IO.FileStream("C:\ExpertSystem\" & SProj.ContractNo & "MSP.csv", System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
            'Create a StreamWriter since the FileStream can only accept bytes
            Dim myStreamWriter As New System.IO.StreamWriter(myFileStream)
            For j = 0 To Plan.numActivity - 1
                ' Rows are numbered from 1, and the finish date written is one day after
                ' FinishDate.
                myString = j + 1 & "," & Plan.Activity(j).Name & "," & Plan.Activity(j).Duration & "," & Plan.Activity(j).StartDate & "," & DateAdd(DateInterval.Day, 1, Plan.Activity(j).FinishDate)
                ' A PredString of "0" means no predecessors, so the predecessor column is left off
                ' that row.
                If Plan.Activity(j).PredString <> "0" Then myString = myString & "," & Plan.Activity(j).PredString
                myStreamWriter.WriteLine(myString)
            Next j
            myStreamWriter.Close()
        End If
        'Output for Expert System Files (esr)
        SaveFile.Filter = "Expert System Report|*.esr"
        SaveFile.Title = "Expert System Report File"
        SaveFile.FileName = ProjectName & ".esr"
        If SaveFile.ShowDialog() <> DialogResult.OK Then SaveFile.FileName = ""
        If SaveFile.FileName <> "" Then
            ' BlankLine is the buffer MakeString fills; each line is written from it right after
            ' the call.
            BlankLine = "Dummy"
            ' Twenty-one slots for column starts and texts; at most 8 are used per line below.
            ReDim ColumnLoc(20)
            ReDim ColumnDat(20)
            Dim myFileStream As New System.IO.FileStream(SaveFile.FileName, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
            'Create a StreamWriter since the FileStream can only accept bytes
            Dim myStreamWriter As New System.IO.StreamWriter(myFileStream)
            ' MakeString is given the column count, the start position of each column and its
            ' text.
            ColumnLoc(0) = 0 : ColumnLoc(1) = 10
            ColumnDat(0) = "Route" : ColumnDat(1) = SProj.RouteNo
            MakeString(2, ColumnLoc, ColumnDat, BlankLine)
            myStreamWriter.WriteLine(BlankLine)

            ' Reuses the two column positions set for the Route line.
            ColumnDat(0) = "Section" : ColumnDat(1) = SProj.Section
            MakeString(2, ColumnLoc, ColumnDat, BlankLine)
            myStreamWriter.WriteLine(BlankLine)

            ColumnDat(0) = "County" : ColumnDat(1) = SProj.County
            MakeString(2, ColumnLoc, ColumnDat, BlankLine)
            myStreamWriter.WriteLine(BlankLine)

            ColumnDat(0) = "Project" : ColumnDat(1) = SProj.ContractNo
            MakeString(2, ColumnLoc, ColumnDat, BlankLine)
            myStreamWriter.WriteLine(BlankLine)
            myStreamWriter.WriteLine()
            myStreamWriter.WriteLine()
            ColumnLoc(0) = 0 : ColumnLoc(1) = 18 : ColumnLoc(2) = 36 : ColumnLoc(3) = 54
            ' Lists only project-wide constraints, those whose Activity is "All", in four columns
            ' starting at 0, 18, 36 and 54.
            For i = 0 To SProj.ProjCalendar.numConstraints - 1
                If SProj.ProjCalendar.Constraints(i).Activity = "All" Then
                    ColumnDat(0) = SProj.ProjCalendar.Constraints(i).Type : ColumnDat(1) = SProj.ProjCalendar.Constraints(i).Name : ColumnDat(2) = SProj.ProjCalendar.Constraints(i).FirstDay : ColumnDat(3) = SProj.ProjCalendar.Constraints(i).LastDay
                    MakeString(4, ColumnLoc, ColumnDat, BlankLine)
                    myStreamWriter.WriteLine(BlankLine)
                End If
            Next i

            myStreamWriter.WriteLine()
            myStreamWriter.WriteLine()
            For i = 0 To Plan.numActivity - 1
                ColumnLoc(0) = 0 : ColumnLoc(1) = 7 : ColumnDat(0) = "Item:" : ColumnDat(1) = Plan.Activity(i).Name
                MakeString(2, ColumnLoc, ColumnDat, BlankLine)
                myStreamWriter.WriteLine(BlankLine)

                ' Builds a line of the form "quantity unit @ rate unit/day = duration days" at
                ' fixed character positions.
                ColumnLoc(0) = 10 : ColumnLoc(1) = 20 : ColumnLoc(2) = 35 : ColumnLoc(3) = 38 : ColumnLoc(4) = 43 : ColumnLoc(5) = 58 : ColumnLoc(6) = 65 : ColumnLoc(7) = 70
                ColumnDat(0) = Plan.Activity(i).Quantity : ColumnDat(1) = CriticalItems(Plan.Activity(i).CINo).Unit : ColumnDat(2) = " @ " : ColumnDat(3) = Plan.Activity(i).Production : ColumnDat(4) = CriticalItems(Plan.Activity(i).CINo).Unit : ColumnDat(5) = "/day = " : ColumnDat(6) = Plan.Activity(i).Duration : ColumnDat(7) = " days"
                MakeString(8, ColumnLoc, ColumnDat, BlankLine)
                myStreamWriter.WriteLine(BlankLine)

                For j = 0 To SProj.ProjCalendar.numConstraints - 1
                    ' Lists only the constraints attached to this activity by its index.
                    If SProj.ProjCalendar.Constraints(j).ActivityNo = i Then
                        ColumnLoc(0) = 4 : ColumnLoc(1) = 22 : ColumnLoc(2) = 40 : ColumnLoc(3) = 58
                        ColumnDat(0) = SProj.ProjCalendar.Constraints(j).Type : ColumnDat(1) = SProj.ProjCalendar.Constraints(j).Name : ColumnDat(2) = SProj.ProjCalendar.Constraints(j).FirstDay : ColumnDat(3) = SProj.ProjCalendar.Constraints(j).LastDay
                        MakeString(4, ColumnLoc, ColumnDat, BlankLine)
                        myStreamWriter.WriteLine(BlankLine)
                    End If
                Next j

                myStreamWriter.WriteLine()
                If Plan.Activity(i).numInputs > 0 Then
                    myStreamWriter.WriteLine("    Inputs")
                    For j = 0 To Plan.Activity(i).numInputs - 1
                        ColumnLoc(0) = 8 : ColumnLoc(1) = 25 : ColumnLoc(2) = 37
                        ' Input names and units come from the activity's critical item and are
                        ' paired by index j with the activity's own InputValues.
                        ColumnDat(0) = CriticalItems(Plan.Activity(i).CINo).Inputs(j).Name : ColumnDat(1) = Plan.Activity(i).InputValues(j) : ColumnDat(2) = CriticalItems(Plan.Activity(i).CINo).Inputs(j).Units
                        MakeString(3, ColumnLoc, ColumnDat, BlankLine)
                        myStreamWriter.WriteLine(BlankLine)
                    Next j
                    myStreamWriter.WriteLine()
                End If

                If Plan.Activity(i).numCalculations > 0 Then
                    myStreamWriter.WriteLine("    Calculations")
                    For j = 0 To Plan.Activity(i).numCalculations - 1
                        ColumnLoc(0) = 8 : ColumnLoc(1) = 25 : ColumnLoc(2) = 37
                        ' Calculation rows are paired by index in the same way, using
                        ' CalculationValues.
                        ColumnDat(0) = CriticalItems(Plan.Activity(i).CINo).Calculations(j).Name : ColumnDat(1) = Plan.Activity(i).CalculationValues(j) : ColumnDat(2) = CriticalItems(Plan.Activity(i).CINo).Calculations(j).Units
                        MakeString(3, ColumnLoc, ColumnDat, BlankLine)
                        myStreamWriter.WriteLine(BlankLine)
                    Next j
                    myStreamWriter.WriteLine()
                End If

                ' Wraps Notes at 78 characters. j is the scan position, k the length of the
                ' current line, m the last space seen and p the start of the current line.
                j = 0
                k = 0
                m = 0
                p = 1
                BlankLine = ""
                Do
                    j = j + 1
                    k = k + 1
                    If Mid(Plan.Activity(i).Notes, j, 1) = " " Then m = j
                    ' An overlong line is written from p up to, but not including, the last space.
                    ' Scanning resumes after that space, so the space itself is dropped.
                    If k > 78 Then
                        ' A run with no space since p is cut where it stands, and loses no character.
                        If m < p Then m = j
                        myStreamWriter.WriteLine(Mid(Plan.Activity(i).Notes, p, m - p))
                        j = m + 1
                        ' When the cut was not at a space, scanning restarts at the cut character,
                        ' so the next line begins with it.
                        If Mid(Plan.Activity(i).Notes, m, 1) <> " " Then j = m
                        p = j
                        k = 0
                    End If
                Loop While j < Len(Plan.Activity(i).Notes)
                ' Writes what is left from p to the end; empty Notes give Len - p = -1, so nothing
                ' is written.
                If Len(Plan.Activity(i).Notes) - p >= 0 Then
                    myStreamWriter.WriteLine(Mid(Plan.Activity(i).Notes, p, Len(Plan.Activity(i).Notes) - p + 1))
                End If
                myStreamWriter.WriteLine()
                myStreamWriter.WriteLine()
            Next i

            myStreamWriter.Close()
        End If
    End Sub
End Class
