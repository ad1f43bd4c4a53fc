' Writes project pieces (activities, temperature records and per-day constraint grids) to a text
' stream with one value per line, and loads a project file back into the shared project state and
' forms. The format is positional: each value sits on its own line and counts come before the
' lists they size, so reading must follow exactly the order of writing. The open handler reads a
' header whose first line may carry a version tag. It then passes the same reader to ReadProj once
' for a single project, or once per stage, and shows the project information and template forms.
' CashFlow, SProj, Plan, Stages and the forms are form-level state that these methods read or
' fill.
Imports System.IO

Partial Public Class ExpertSystem
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one activity as a fixed sequence of lines. Each count (numPred, numResource,
    ''' numInputs, numCalculations) is written before the entries it covers, so a reader knows how
    ''' many lines to take next.
    ''' </summary>
    Private Sub SaveActivity(ByVal Act0 As TActivity, ByVal wn As StreamWriter)
        Dim a As Integer

        wn.WriteLine(Act0.ShortName)
        wn.WriteLine(Act0.Name)
        wn.WriteLine(Act0.MasterActivity)
        wn.WriteLine(Act0.PredString)
        wn.WriteLine(Act0.numPred)
        ' Four lines go out per predecessor, so numPred = 2 writes 8 lines after the count, and
        ' numPred = 0 writes only the count.
        For a = 0 To Act0.numPred - 1
            wn.WriteLine(Act0.Predecessors(a).predActivity)
            wn.WriteLine(Act0.Predecessors(a).predType)
            wn.WriteLine(Act0.Predecessors(a).Lag)
            wn.WriteLine(Act0.Predecessors(a).LagCalendarDays)
        Next a

        wn.WriteLine(Act0.Critical)
        wn.WriteLine(Act0.CINo)
        wn.WriteLine(Act0.Duration)
        ' Cost, price and the resource list are written only when CashFlow is set, so the same
        ' activity produces a different number of lines depending on that flag, and the file must
        ' be read with the same setting.
        If CashFlow Then
            wn.WriteLine(Act0.Cost)
            wn.WriteLine(Act0.Price)
            wn.WriteLine(Act0.numResource)
            For a = 0 To Act0.numResource - 1
                wn.WriteLine(Act0.Resource(a).numReqd)
            Next a
        End If

        wn.WriteLine(Act0.Quantity)
        wn.WriteLine(Act0.Production)
        wn.WriteLine(Act0.Units)
        wn.WriteLine(Act0.PseudoNym)
        wn.WriteLine(Act0.PseudoUnit)

        ' numCrews is written as a single value with no list after it, unlike numInputs and
        ' numCalculations below.
        wn.WriteLine(Act0.numCrews)
        wn.WriteLine(Act0.numInputs)
        For a = 0 To Act0.numInputs - 1
            wn.WriteLine(Act0.InputValues(a))
        Next a
        wn.WriteLine(Act0.numCalculations)
        For a = 0 To Act0.numCalculations - 1
            wn.WriteLine(Act0.CalculationValues(a))
        Next a

        wn.WriteLine(Act0.LinkSimilar)
        wn.WriteLine(Act0.RepeatNo)
        wn.WriteLine(Act0.TemplateActNo)
        wn.WriteLine(Act0.numCoTAs)
        wn.WriteLine(Act0.numCoRepeats)

        wn.WriteLine(Act0.Notes)
        wn.WriteLine(Act0.Reviewed)
        wn.WriteLine(Act0.Calculated)

    End Sub

    ''' <summary>
    ''' Writes one temperature record as 13 lines in a fixed order with no counts, so every record
    ''' has the same length.
    ''' </summary>
    Private Sub SaveTemperatures(ByVal T0 As TemperatureData, ByVal wn As StreamWriter)
        wn.WriteLine(T0.Type)
        wn.WriteLine(T0.Name)
        wn.WriteLine(T0.Temperature)
        wn.WriteLine(T0.FirstDay)
        wn.WriteLine(T0.LastDay)
        wn.WriteLine(T0.Probability)
        wn.WriteLine(T0.Activity)
        wn.WriteLine(T0.MinMeanMax)
        wn.WriteLine(T0.FirstDayHT)
        wn.WriteLine(T0.LastDayHT)
        wn.WriteLine(T0.MinMeanMaxHT)
        wn.WriteLine(T0.TemperatureHT)
        wn.WriteLine(T0.TypeHT)
    End Sub
    ''' <summary>
    ''' Writes numActivity, Duration and DimDuration. Then, for each activity, it writes days 0
    ''' through DimDuration in blocks of 100 days, each block as a work line followed by a
    ''' constraint line.
    ''' </summary>
    Private Sub SaveConstraints(ByVal Plan0 As ScheduleTemplate, ByVal wn As StreamWriter)
        Dim effDimDuration As Integer
        wn.WriteLine(Plan0.numActivity)
        wn.WriteLine(Plan0.Duration)
        wn.WriteLine(Plan0.DimDuration)

        Dim WorkString, ConstraintString As String
        Dim a, b, c As Integer
        For a = 0 To Plan0.numActivity - 1
            ' The block loop runs c = 0, 100, 200 and so on up to DimDuration; with DimDuration =
            ' 250 that gives three blocks covering days 0-99, 100-199 and 200-250, the last one 51
            ' characters long.
            effDimDuration = CInt(Plan0.DimDuration)
            For c = 0 To effDimDuration Step 100
                WorkString = ""
                ConstraintString = ""
                For b = 0 To 99
                    ' Days past DimDuration are skipped by jumping to the label just before Next
                    ' b, so the inner loop carries on without appending; DimDuration = 200 gives a
                    ' final block holding day 200 only.
                    If (c + b > Plan0.DimDuration) Then
                        GoTo NextLoop
                    End If
                    ' "1" marks a workable day and "0" a day that isn't workable, one character
                    ' per day.
                    If (Plan0.Activity(a).WorkableDay(c + b) = True) Then
                        WorkString &= "1"
                    Else
                        WorkString &= "0"
                    End If
                    ' Each day's ConstraintType is appended as one character, "0" plus the value, so
                    ' the constraint line lines up day for day with the work line.
                    ConstraintString &= ChrW(48 + Plan0.Activity(a).ConstraintType(c + b))
NextLoop:
                Next b
                ' Each block writes two lines, so for a whole-number DimDuration an activity adds
                ' 2 * (DimDuration \ 100 + 1) lines.
                wn.WriteLine(WorkString)
                wn.WriteLine(ConstraintString)
            Next c
        Next a
    End Sub

  ''' <summary>
  ''' Handles the Open Project menu. It asks for a .esp file, reads the header into SProj and the
  ''' project information form, passes the rest of the file to ReadProj, and afterwards shows the
  ''' template form.
  ''' </summary>
  Private Sub OpenProjectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenProjectToolStripMenuItem.Click
    Dim RG2 As Integer
    Dim Start As Integer

    '*** Is this new search

    NewProject = False

    '*** Set Filter

    OpenFile.Filter = "Expert System Project (*.esp)|*.esp|All files (*.*)|*.*"

    OpenFile.Title = "Select Project File"

    Dim OpenFileVar As DialogResult
    OpenFileVar = OpenFile.ShowDialog()

    If OpenFileVar = System.Windows.Forms.DialogResult.OK Then
      ' FileShare.None keeps other processes from opening the file while it is being read.
      Dim Stream As New System.IO.FileStream(OpenFile.FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
      Dim SReader As New System.IO.StreamReader(Stream)
      ' Records the positions of the last "\" and the last "." in the path, and the text between
      ' them becomes ProjectName; for example, "C:\Jobs\Bridge.esp" gives Start = 8, RG2 = 15 and
      ' Mid(path, 9, 6) = "Bridge".
      For p As Integer = 1 To Len(OpenFile.FileName)
        If Mid(OpenFile.FileName, p, 1) = "\" Then
          Start = p
        End If
        If Mid(OpenFile.FileName, p, 1) = "." Then
          RG2 = p
        End If
      Next p

      ProjectName = Mid(OpenFile.FileName, Start + 1, RG2 - Start - 1)
      ' Defaults for files without a version tag: version 1.0, a single stage, and no stage count.
      VersionNo = "1.0"
      MultiStage = False
      numStages = 0
      ' The first line is either the contract number itself or "Version x"; in the second case,
      ' the text after the first seven characters, trimmed, becomes VersionNo.
      SProj.ContractNo = SReader.ReadLine
      If Mid(SProj.ContractNo, 1, 7) = "Version" Then VersionNo = Trim(Mid(SProj.ContractNo, 8, Len(SProj.ContractNo) - 7))
      ' Only version "2.0" carries the stage flag, an optional stage count and then the real
      ' contract number. The flag line is converted to Boolean implicitly, so it must read as a
      ' value such as "True" or "False".
      If VersionNo = "2.0" Then
        MultiStage = SReader.ReadLine
        If MultiStage Then numStages = CInt(SReader.ReadLine)
        SProj.ContractNo = SReader.ReadLine
      End If
      SProj.RouteNo = SReader.ReadLine
      SProj.Section = SReader.ReadLine
      SProj.County = SReader.ReadLine
      SProj.Scheduler = SReader.ReadLine
      SProj.Description = SReader.ReadLine

      ' The form fields show the header values just read, and they are filled before the rest of
      ' the project data is parsed.
      frmProjInfo.txtProject.Text = SProj.ContractNo
      frmProjInfo.txtRoute.Text = SProj.RouteNo
      frmProjInfo.txtDescription.Text = SProj.Description
      frmProjInfo.txtSection.Text = SProj.Section
      frmProjInfo.txtCounty.Text = SProj.County
      frmProjInfo.txtScheduler.Text = SProj.Scheduler
      ' TemplateName is copied from the project type line.
      SProj.ContractType = SReader.ReadLine
      SProj.ProjectType = SReader.ReadLine
      SProj.TemplateName = SProj.ProjectType
      SProj.StartDate = SReader.ReadLine
      ' The completion-date flag goes into Plan rather than SProj, between the start and finish
      ' dates.
      Plan.CompletionDateSpecified = SReader.ReadLine
      SProj.FinishDate = SReader.ReadLine
      SProj.LettingDate = SReader.ReadLine
      SProj.DaysToAward = SReader.ReadLine
      SProj.DaysToStart = SReader.ReadLine
      SProj.ProjectLocated = SReader.ReadLine
      SProj.ProjectLocation.X = SReader.ReadLine
      SProj.ProjectLocation.Y = SReader.ReadLine
      ' ReDim Stages(numStages) sets the upper bound to numStages, so the array has numStages + 1
      ' slots, while entries 0 to numStages - 1 are read.
      If MultiStage Then
        ReDim Stages(numStages)
        For p As Integer = 0 To numStages - 1
          ' Each stage reads its name and template name, then ReadProj continues on the same
          ' reader into that stage's own SProj and Plan, so stages follow one another in file
          ' order.
          Stages(p).stageName = SReader.ReadLine
          Stages(p).SProj.TemplateName = SReader.ReadLine
          ReadProj(Stages(p).SProj, Stages(p).Plan, SReader)
        Next p
      Else
        ' Single-stage files are read straight into the main SProj and Plan.
        ReadProj(SProj, Plan, SReader)
      End If

      ' Closing the StreamReader also closes the FileStream beneath it.
      SReader.Close()

      ' ProjectFileName keeps the full path of the opened file, while ProjectName holds only the
      ' bare name.
      ProjectFileName = OpenFile.FileName
      frmProjInfo.Text = "Open Project"
      frmProjInfo.Show()
      frmProjInfo.BringToFront()
    ElseIf Plan.numActivity = 0 Then
      ' Cancelled with no project open (Open Project on the start form): the program ends.
      End
    End If

    Dim COGO As Boolean = False
    If COGO Then
      cmbPictFileName.Visible = True
      cmdMap.Visible = True
      txtStation100.Visible = True
      txtStationDec.Visible = True
      txtOffset.Visible = True
      txtEasting.Visible = True
      txtNorthing.Visible = True

      ' Eleven maps, matching the eleven character codes from "H" to "R" added to the combo below.
      numMaps = 11
      ReDim plotMaps(numMaps - 1)
      For p As Integer = Asc("H") To Asc("R")
        cmbPictFileName.Items.Add(p)
      Next p

      COGOHorizOnly = True

      ReadCOGO()

      ' PlanMaps.dat holds 23 lines per map in the order read below: file name, angle, height,
      ' width, the P1 and P2 coordinates, six values each for Point1 and Point2, then Scale, X0
      ' and Y0.
      Dim Stream1 As New System.IO.FileStream("C:\ExpertSystem\PlanMaps.dat", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
      Dim SReader1 As New System.IO.StreamReader(Stream1)

      For p As Integer = 0 To numMaps - 1
        plotMaps(p).FileName = SReader1.ReadLine
        plotMaps(p).Angle = SReader1.ReadLine
        plotMaps(p).Height = SReader1.ReadLine
        plotMaps(p).Width = SReader1.ReadLine
        plotMaps(p).P1.X = SReader1.ReadLine
        plotMaps(p).P1.Y = SReader1.ReadLine
        plotMaps(p).P2.X = SReader1.ReadLine
        plotMaps(p).P2.Y = SReader1.ReadLine
        plotMaps(p).Point1.Easting = SReader1.ReadLine
        plotMaps(p).Point1.Northing = SReader1.ReadLine
        plotMaps(p).Point1.Station = SReader1.ReadLine
        plotMaps(p).Point1.Station100 = SReader1.ReadLine
        plotMaps(p).Point1.StationDec = SReader1.ReadLine
        plotMaps(p).Point1.Offset = SReader1.ReadLine
        plotMaps(p).Point2.Easting = SReader1.ReadLine
        plotMaps(p).Point2.Northing = SReader1.ReadLine
        plotMaps(p).Point2.Station = SReader1.ReadLine
        plotMaps(p).Point2.Station100 = SReader1.ReadLine
        plotMaps(p).Point2.StationDec = SReader1.ReadLine
        plotMaps(p).Point2.Offset = SReader1.ReadLine
        plotMaps(p).Scale = SReader1.ReadLine
        plotMaps(p).X0 = SReader1.ReadLine
        plotMaps(p).Y0 = SReader1.ReadLine
      Next p

      SReader1.Close()

      '*** Post

      Dim ActSchdFileStream As New System.IO.FileStream("C:\ExpertSystem\ProjectFile.dat", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
      Dim ActSchdReader As New System.IO.StreamReader(ActSchdFileStream)

      ' ProjectFile.dat starts with the name, the start and finish dates and a stage count,
      ' followed by one start/finish pair per stage.
      SProj.Name = ActSchdReader.ReadLine()
      SProj.StartDate = ActSchdReader.ReadLine()
      SProj.FinishDate = ActSchdReader.ReadLine()
      SProj.numStages = CInt(ActSchdReader.ReadLine())
      ReDim SProj.StageStartDate(SProj.numStages - 1)
      ReDim SProj.StageFinishDate(SProj.numStages - 1)
      For p As Integer = 0 To SProj.numStages - 1
        SProj.StageStartDate(p) = ActSchdReader.ReadLine()
        SProj.StageFinishDate(p) = ActSchdReader.ReadLine()
      Next p

      ' All six category counts are read before any of the lists. Each array is sized to count -
      ' 1, and a count of 0 gives ReDim x(-1), an empty array. ReadWorkType and ReadCrewType then
      ' read the lists in this order.
      SProj.numProjectTypes = CInt(ActSchdReader.ReadLine())
      SProj.numMajorWorktypes = CInt(ActSchdReader.ReadLine())
      SProj.numSubWorktypes = CInt(ActSchdReader.ReadLine())
      SProj.numMinorWorktypes = CInt(ActSchdReader.ReadLine())
      SProj.numFunctions = CInt(ActSchdReader.ReadLine())
      SProj.numCrews = CInt(ActSchdReader.ReadLine())
      ReDim SProj.ProjectTypes(SProj.numProjectTypes - 1)
      ReDim SProj.MajorWorktypes(SProj.numMajorWorktypes - 1)
      ReDim SProj.SubWorktypes(SProj.numSubWorktypes - 1)
      ReDim SProj.MinorWorktypes(SProj.numMinorWorktypes - 1)
      ReDim SProj.Functions(SProj.numFunctions - 1)
      ReDim SProj.Crews(SProj.numCrews - 1)
      ReadWorkType(SProj.numProjectTypes, SProj.ProjectTypes, ActSchdReader)
      ReadWorkType(SProj.numMajorWorktypes, SProj.MajorWorktypes, ActSchdReader)
      ReadWorkType(SProj.numSubWorktypes, SProj.SubWorktypes, ActSchdReader)
      ReadWorkType(SProj.numMinorWorktypes, SProj.MinorWorktypes, ActSchdReader)
      ReadWorkType(SProj.numFunctions, SProj.Functions, ActSchdReader)
      ReadCrewType(SProj.numCrews, SProj.Crews, ActSchdReader)
      ' crewActivity is sized numActivity by maxActivityPerCrew, so a numCrewActivities value
      ' above maxActivityPerCrew raises an IndexOutOfRangeException when the extra records are
      ' stored.
      Plan.maxActivity = CInt(ActSchdReader.ReadLine())
      Plan.maxActivityPerCrew = CInt(ActSchdReader.ReadLine())
      Plan.numActivity = CInt(ActSchdReader.ReadLine())
      ReDim Plan.Activity(Plan.numActivity - 1)
      ReDim Plan.crewActivity(Plan.numActivity - 1, Plan.maxActivityPerCrew - 1)
      ReDim Plan.numCrewActivities(Plan.numActivity - 1)
      ' For each activity the file gives five category names, the crew type number, then the crew
      ' activity count and that many records.
      For p As Integer = 0 To Plan.numActivity - 1
        Plan.Activity(p).MajorCat = ActSchdReader.ReadLine()
        Plan.Activity(p).SubCat = ActSchdReader.ReadLine()
        Plan.Activity(p).MinorCat = ActSchdReader.ReadLine()
        Plan.Activity(p).FunctionCat = ActSchdReader.ReadLine()
        Plan.Activity(p).CrewCat = ActSchdReader.ReadLine()
        Plan.Activity(p).CrewTypeNo = CInt(ActSchdReader.ReadLine())
        Plan.numCrewActivities(p) = CInt(ActSchdReader.ReadLine())
        For c As Integer = 0 To Plan.numCrewActivities(p) - 1
          Plan.crewActivity(p, c).Stage = CInt(ActSchdReader.ReadLine())
          Plan.crewActivity(p, c).subStage = CInt(ActSchdReader.ReadLine())
          Plan.crewActivity(p, c).Description = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).numPred = CInt(ActSchdReader.ReadLine())
          ' Predecessor names appear only when numPred is positive; with 0, the next line is the
          ' duration.
          If Plan.crewActivity(p, c).numPred > 0 Then
            ReDim Plan.crewActivity(p, c).PredName(Plan.crewActivity(p, c).numPred - 1)
            For d As Integer = 0 To Plan.crewActivity(p, c).numPred - 1
              Plan.crewActivity(p, c).PredName(d) = ActSchdReader.ReadLine()
            Next d
          End If
          ' CInt, CDbl and CSng throw on lines that aren't numeric, so a short or misaligned file
          ' stops the load with an exception.
          Plan.crewActivity(p, c).Duration = CInt(ActSchdReader.ReadLine())
          Plan.crewActivity(p, c).Cost = CDbl(ActSchdReader.ReadLine())
          Plan.crewActivity(p, c).Price = CDbl(ActSchdReader.ReadLine())
          Plan.crewActivity(p, c).numResource = CInt(ActSchdReader.ReadLine())
          For d As Integer = 0 To Plan.crewActivity(p, c).numResource - 1
            Plan.crewActivity(p, c).Resource(d).numReqd = CInt(ActSchdReader.ReadLine())
          Next d

          Plan.crewActivity(p, c).TimeUnits = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).Production = CSng(ActSchdReader.ReadLine())
          Plan.crewActivity(p, c).Quantity = CSng(ActSchdReader.ReadLine())
          Plan.crewActivity(p, c).EF = CInt(ActSchdReader.ReadLine())
          Plan.crewActivity(p, c).ES = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).FF = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).LF = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).LS = CInt(ActSchdReader.ReadLine())
          Plan.crewActivity(p, c).TF = CInt(ActSchdReader.ReadLine())
          Plan.crewActivity(p, c).HPos = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).VPos = ActSchdReader.ReadLine()
          ' Stations A to D take three lines each: the value and its two parts.
          Plan.crewActivity(p, c).StationA = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).StationA100 = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).StationADec = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).StationB = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).StationB100 = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).StationBDec = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).StationC = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).StationC100 = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).StationCDec = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).StationD = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).StationD100 = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).StationDDec = ActSchdReader.ReadLine()
          Plan.crewActivity(p, c).DrawingNo = CInt(ActSchdReader.ReadLine())
          ' polyPts is sized from numPolyPts before the X,Y pairs are read, and a count of 0 gives
          ' an empty array.
          Plan.crewActivity(p, c).numPolyPts = CInt(ActSchdReader.ReadLine())
          ReDim Plan.crewActivity(p, c).polyPts(Plan.crewActivity(p, c).numPolyPts - 1)
          For d As Integer = 0 To Plan.crewActivity(p, c).numPolyPts - 1
            Plan.crewActivity(p, c).polyPts(d).X = CInt(ActSchdReader.ReadLine())
            Plan.crewActivity(p, c).polyPts(d).Y = CInt(ActSchdReader.ReadLine())
          Next d

        Next c
      Next p
      ActSchdReader.Close()
    End If

    ' Reached both after a successful open and after a cancel while activities are already loaded,
    ' so the template form is shown in either case.
    frmTemplate.Show()

  End Sub

End Class
