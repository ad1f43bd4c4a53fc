' Saves and loads the calibration records of scanned plan maps, converts points between screen,
' plan-image and state-plane or station/offset coordinates, loads a project template and writes a
' project file. The map records live in plotMaps, which OpenPlanMapsToolStripMenuItem_Click sizes
' to numMaps and fills from a fixed data file, and SavePictureMaps writes back in the same 23-line
' order. The coordinate methods read plotMaps and the scroll bar positions, so they depend on the
' maps having been loaded first. Project saving goes through SaveProject, which writes a header
' and then hands each stage, or the single project, to writeProj.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Math

Partial Public Class ExpertSystem
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes numMaps records to the fixed maps file, replacing any earlier contents because of
    ''' FileMode.Create. Each record is 23 lines in a fixed order, and
    ''' OpenPlanMapsToolStripMenuItem_Click reads them back by position, so a field added or moved
    ''' here must be changed there too.
    ''' </summary>
    Private Sub SavePictureMaps()
        Dim FSout As FileStream
        Dim FWriter3 As StreamWriter
        FSout = New FileStream("C:\ExpertSystem\PlanMaps.dat", FileMode.Create, FileAccess.Write, FileShare.None)
        FWriter3 = New StreamWriter(FSout)
        ' With numMaps = 11, the file holds 11 × 23 = 253 lines.
        For MapNo = 0 To numMaps - 1
            FWriter3.WriteLine(plotMaps(MapNo).FileName)
            FWriter3.WriteLine(plotMaps(MapNo).Angle)
            FWriter3.WriteLine(plotMaps(MapNo).Height)
            FWriter3.WriteLine(plotMaps(MapNo).Width)
            FWriter3.WriteLine(plotMaps(MapNo).P1.X)
            FWriter3.WriteLine(plotMaps(MapNo).P1.Y)
            FWriter3.WriteLine(plotMaps(MapNo).P2.X)
            FWriter3.WriteLine(plotMaps(MapNo).P2.Y)
            FWriter3.WriteLine(plotMaps(MapNo).Point1.Easting)
            FWriter3.WriteLine(plotMaps(MapNo).Point1.Northing)
            FWriter3.WriteLine(plotMaps(MapNo).Point1.Station)
            FWriter3.WriteLine(plotMaps(MapNo).Point1.Station100)
            FWriter3.WriteLine(plotMaps(MapNo).Point1.StationDec)
            FWriter3.WriteLine(plotMaps(MapNo).Point1.Offset)
            FWriter3.WriteLine(plotMaps(MapNo).Point2.Easting)
            FWriter3.WriteLine(plotMaps(MapNo).Point2.Northing)
            FWriter3.WriteLine(plotMaps(MapNo).Point2.Station)
            FWriter3.WriteLine(plotMaps(MapNo).Point2.Station100)
            FWriter3.WriteLine(plotMaps(MapNo).Point2.StationDec)
            FWriter3.WriteLine(plotMaps(MapNo).Point2.Offset)
            FWriter3.WriteLine(plotMaps(MapNo).Scale)
            FWriter3.WriteLine(plotMaps(MapNo).X0)
            FWriter3.WriteLine(plotMaps(MapNo).Y0)
        Next
        ' Closing the writer flushes its buffer and closes the FileStream beneath it, which was
        ' opened with FileShare.None.
        FWriter3.Close()
    End Sub
    ''' <summary>
    ''' Picking another entry in the combo reloads the picture through OpenPictureFile.
    ''' </summary>
    Private Sub cmbPictFileName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPictFileName.SelectedIndexChanged
        OpenPictureFile()
    End Sub
    ''' <summary>
    ''' Sets mapPlot and MapP1 and changes the caption to "Sel 1" to prompt for the first of the
    ''' picks.
    ''' </summary>
    Private Sub cmdMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMap.Click
        mapPlot = True
        MapP1 = True
        cmdMap.Text = "Sel 1"
    End Sub

    ''' <summary>
    ''' Inverse of PlanToScreen. The expression simplifies to plan = screen × PlotScalePP / MagFac +
    ''' scroll value, so the scroll bars count in plan units. Example: PlotScalePP = 2, MagFac = 1,
    ''' HScrollBar1.Value = 100, XX = 50 gives (50 + 50) × 2 = 200. PPlan is ByRef and receives the
    ''' result.
    ''' </summary>
    Public Sub ScreenToPlan(ByVal XX As Long, ByVal YY As Long, ByRef PPlan As Point)
        PPlan.X = (XX + HScrollBar1.Value / PlotScalePP * MagFac) * PlotScalePP / MagFac
        PPlan.Y = (YY + VScrollBar1.Value / PlotScalePP * MagFac) * PlotScalePP / MagFac
    End Sub
    ''' <summary>
    ''' Computes screen = (plan − scroll value) × MagFac / PlotScalePP. Continuing the example, plan
    ''' X 200 becomes (200 − 100) × 1 / 2 = 50, which matches the ScreenToPlan input, so the two
    ''' methods round-trip.
    ''' </summary>
    Public Sub PlanToScreen(ByVal PPlan As Point, ByRef PScreen As Point)
        PScreen.X = PPlan.X / PlotScalePP * MagFac - HScrollBar1.Value / PlotScalePP * MagFac
        PScreen.Y = PPlan.Y / PlotScalePP * MagFac - VScrollBar1.Value / PlotScalePP * MagFac
    End Sub
    ''' <summary>
    ''' Converts a screen pixel to plan coordinates, then to easting and northing through the
    ''' calibration of map MapNo. Subtracting Y from Height flips the image's downward Y axis so
    ''' that the map's bottom-left corner is the origin. The polar radius is multiplied by Scale,
    ''' the polar angle is turned by Angle (in radians, as System.Math requires), and the result is
    ''' added to X0/Y0. Example: Height 1000, plan (300, 600), Scale 2, Angle 0 gives dx 300, dy
    ''' 400, radius 500 × 2 = 1000, so easting = X0 + 600 and northing = Y0 + 800.
    ''' </summary>
    Public Sub ScreenToStatePlane(ByVal MapNo As Integer, ByVal XX As Long, ByVal YY As Long, ByRef JustPoint3D As Point3D)
        Dim DistFromX0 As Double, JustPoint As Point, JustPointXD As PointXD
        ScreenToPlan(XX, YY, JustPoint)
        ' Atan2 below covers every quadrant, including a point where JustPoint.X is 0.
        DistFromX0# = Sqrt((JustPoint.X) ^ 2 + (plotMaps(MapNo).Height - JustPoint.Y) ^ 2) * plotMaps(MapNo).Scale
        JustPointXD.Easting = plotMaps(MapNo).X0 + DistFromX0# * Cos(plotMaps(MapNo).Angle + Atan2((plotMaps(MapNo).Height - JustPoint.Y), (JustPoint.X)))
        JustPointXD.Northing = plotMaps(MapNo).Y0 + DistFromX0# * Sin(plotMaps(MapNo).Angle + Atan2((plotMaps(MapNo).Height - JustPoint.Y), (JustPoint.X)))
        ' Only easting and northing go back to the caller, through JustPoint3D.
        JustPoint3D.X = JustPointXD.Easting
        JustPoint3D.Y = JustPointXD.Northing
        ' COGO(0) is the entry used for the station/offset step, here and in StationOffsetToPlan.
        ToStaOffCoords(COGO(0), JustPointXD.Easting, JustPointXD.Northing, JustPointXD.Station, JustPointXD.Offset)
    End Sub
    Public Sub StationOffsetToPlan(ByVal MapNo%, ByVal PStatePlane As PointXD, ByRef PPlan As Point)
        'This subroutine reverses the Screen to State Plane procedure. It takes state plane coordinates
        'and translates them to plan coordinates.
        Dim Ang#, DistFromX0#
        ' FromStaOffCoords runs first, with station and offset, to fill Easting and Northing. The
        ' remaining steps then undo ScreenToStatePlane: divide by Scale, subtract Angle and flip Y
        ' back against Height.
        FromStaOffCoords(COGO(0), PStatePlane.Station, PStatePlane.Offset, PStatePlane.Easting, PStatePlane.Northing, Ang)
        ' With the earlier example (X0 + 600, Y0 + 800, Scale 2), the distance is 1000 / 2 = 500
        ' plan units.
        DistFromX0# = Sqrt((PStatePlane.Easting - plotMaps(MapNo).X0) ^ 2 + (PStatePlane.Northing - plotMaps(MapNo).Y0) ^ 2) / plotMaps(MapNo).Scale
        PPlan.X = DistFromX0# * Cos(-plotMaps(MapNo).Angle + Atan2((PStatePlane.Northing - plotMaps(MapNo).Y0), (PStatePlane.Easting - plotMaps(MapNo).X0)))
        ' Continuing, with Angle 0 the polar angle is atan2(800, 600), so X = 500 × 0.6 = 300 and
        ' Y = 1000 − 500 × 0.8 = 600. This recovers the plan point the forward example started
        ' from.
        PPlan.Y = plotMaps(MapNo).Height - DistFromX0# * Sin(-plotMaps(MapNo).Angle + Atan2((PStatePlane.Northing - plotMaps(MapNo).Y0), (PStatePlane.Easting - plotMaps(MapNo).X0)))

    End Sub
    Private Sub SetupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetupToolStripMenuItem.Click

        frmProject.Show()

    End Sub
    ''' <summary>
    ''' Sets the same three flags as the end of the template load before calling RefreshSchedule, so
    ''' both paths leave SchdScroll and Schedule True and ViewPlans False.
    ''' </summary>
    Private Sub RefreshToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshToolStripMenuItem.Click

        SchdScroll = True
        Schedule = True
        ViewPlans = False
        RefreshSchedule()

    End Sub

    ''' <summary>
    ''' Reads the fixed project template line by line. The order is name, start and finish dates,
    ''' the stage count with a start/finish date pair per stage, six section counts, then the five
    ''' work-type sections and the crew section. A missing file throws from FileMode.Open, and a
    ''' line that CDate, CInt or CBool cannot parse throws an InvalidCastException partway through,
    ''' leaving SProj partly filled.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click

        Dim Fstream As FileStream
        Dim Freader1 As StreamReader
        Fstream = New FileStream("C:\ExpertSystem\ProjectTemplate.dat", FileMode.Open, FileAccess.Read, FileShare.None)
        Freader1 = New StreamReader(Fstream)

        SProj.Name = Freader1.ReadLine()
        SProj.StartDate = CDate(Freader1.ReadLine())
        SProj.FinishDate = CDate(Freader1.ReadLine())

        SProj.numStages = CInt(Freader1.ReadLine())
        ' Each count is read before its ReDim, so the arrays are sized exactly. A count of 0 gives
        ' ReDim (0 To -1), an empty array, and the loops that follow do not run.
        ReDim SProj.StageStartDate(0 To SProj.numStages - 1)
        ReDim SProj.StageFinishDate(0 To SProj.numStages - 1)
        For Stage = 0 To SProj.numStages - 1
            SProj.StageStartDate(Stage) = CDate(Freader1.ReadLine())
            SProj.StageFinishDate(Stage) = CDate(Freader1.ReadLine())
        Next

        ' All six counts come before any section's items, so the file groups them together, and
        ' the sections must then follow in this same order.
        SProj.numProjectTypes = CInt(Freader1.ReadLine())
        SProj.numMajorWorktypes = CInt(Freader1.ReadLine())
        SProj.numSubWorktypes = CInt(Freader1.ReadLine())
        SProj.numMinorWorktypes = CInt(Freader1.ReadLine())
        SProj.numFunctions = CInt(Freader1.ReadLine())
        SProj.numCrews = CInt(Freader1.ReadLine())

        ReDim SProj.ProjectTypes(0 To SProj.numProjectTypes - 1)
        ReDim SProj.MajorWorktypes(0 To SProj.numMajorWorktypes - 1)
        ReDim SProj.SubWorktypes(0 To SProj.numSubWorktypes - 1)
        ReDim SProj.MinorWorktypes(0 To SProj.numMinorWorktypes - 1)
        ReDim SProj.Functions(0 To SProj.numFunctions - 1)
        ReDim SProj.Crews(0 To SProj.numCrews - 1)

        ' The arrays must be ReDimmed before these calls, because the readers assign elements by
        ' index and do not resize the outer array.
        ReadWorkType(SProj.numProjectTypes, SProj.ProjectTypes, Freader1)
        ReadWorkType(SProj.numMajorWorktypes, SProj.MajorWorktypes, Freader1)
        ReadWorkType(SProj.numSubWorktypes, SProj.SubWorktypes, Freader1)
        ReadWorkType(SProj.numMinorWorktypes, SProj.MinorWorktypes, Freader1)
        ReadWorkType(SProj.numFunctions, SProj.Functions, Freader1)
        ' Crews use a different per-item line layout from the other sections, so they have their
        ' own reader.
        ReadCrewType(SProj.numCrews, SProj.Crews, Freader1)
        Freader1.Close()
        SchdScroll = True
        Schedule = True
        ViewPlans = False

        RefreshSchedule()

    End Sub
    ''' <summary>
    ''' Each item takes a name line, a Checked line parsed by CBool, a sub-type count, then that
    ''' many integer lines. Example: "Paving", "True", "2", "4", "7" fills one item with subTypes
    ''' {4, 7}. Reader is shared with the caller, so each call picks up where the last one stopped.
    ''' </summary>
    Private Sub ReadWorkType(ByVal numTypes As Integer, ByRef Types() As Types, ByVal Reader As StreamReader)
        For Type = 0 To numTypes - 1
            Types(Type).Name = Reader.ReadLine()
            Types(Type).Checked = CBool(Reader.ReadLine())
            Types(Type).numSubTypes = CInt(Reader.ReadLine())
            ' A sub-type count of 0 gives an empty subTypes array and reads no further lines for
            ' that item.
            ReDim Types(Type).subTypes(0 To Types(Type).numSubTypes - 1)
            For subType = 0 To Types(Type).numSubTypes - 1
                Types(Type).subTypes(subType) = CInt(Reader.ReadLine())
            Next
        Next

    End Sub
    ''' <summary>
    ''' Each crew takes exactly five lines: Name, Checked, Unit, then Low and High parsed as Single.
    ''' </summary>
    Private Sub ReadCrewType(ByVal numTypes As Integer, ByRef Types() As Types, ByVal Reader As StreamReader)
        For Type = 0 To numTypes - 1
            Types(Type).Name = Reader.ReadLine()
            Types(Type).Checked = CBool(Reader.ReadLine())
            Types(Type).Unit = Reader.ReadLine()
            Types(Type).Low = CSng(Reader.ReadLine())
            Types(Type).High = CSng(Reader.ReadLine())
        Next


    End Sub
    ''' <summary>
    ''' Shows the map-entry controls, fixes the map count at 11, calls ReadCOGO, then reads the 11
    ''' map records from the file that SavePictureMaps writes. The combo lists the numbers 72
    ''' through 82, one per record, so item k shows 72 + k.
    ''' </summary>
    Private Sub OpenPlanMapsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenPlanMapsToolStripMenuItem.Click
        Dim FSin As FileStream, FReader As StreamReader
        cmbPictFileName.Visible = True
        cmdMap.Visible = True
        txtStation100.Visible = True
        txtStationDec.Visible = True
        txtOffset.Visible = True
        txtEasting.Visible = True
        txtNorthing.Visible = True

        numMaps = 11
        ' ReDim replaces any loaded records, so the file read below must supply all eleven.
        ReDim plotMaps(0 To numMaps - 1)

        cmbPictFileName.Items.Clear()
        For MapNo = 72 To 82
            cmbPictFileName.Items.Add(MapNo)
        Next
        COGOHorizOnly = True
        ReadCOGO()

        FSin = New FileStream("C:\ExpertSystem\PlanMaps.dat", FileMode.Open, FileAccess.Read, FileShare.None)
        FReader = New StreamReader(FSin)
        ' Fields are read in the exact order SavePictureMaps writes them. Each is converted to the
        ' type of its field: CInt for pixel sizes and points, CDbl for coordinates, CLng for
        ' Station100 and CSng for Angle, Scale, X0 and Y0.
        For MapNo = 0 To numMaps - 1
            plotMaps(MapNo).FileName = FReader.ReadLine
            plotMaps(MapNo).Angle = CSng(FReader.ReadLine)
            plotMaps(MapNo).Height = CInt(FReader.ReadLine)
            plotMaps(MapNo).Width = CInt(FReader.ReadLine)
            plotMaps(MapNo).P1.X = CInt(FReader.ReadLine)
            plotMaps(MapNo).P1.Y = CInt(FReader.ReadLine)
            plotMaps(MapNo).P2.X = CInt(FReader.ReadLine)
            plotMaps(MapNo).P2.Y = CInt(FReader.ReadLine)
            plotMaps(MapNo).Point1.Easting = CDbl(FReader.ReadLine)
            plotMaps(MapNo).Point1.Northing = CDbl(FReader.ReadLine)
            plotMaps(MapNo).Point1.Station = CDbl(FReader.ReadLine)
            plotMaps(MapNo).Point1.Station100 = CLng(FReader.ReadLine)
            plotMaps(MapNo).Point1.StationDec = CDbl(FReader.ReadLine)
            plotMaps(MapNo).Point1.Offset = CDbl(FReader.ReadLine)
            plotMaps(MapNo).Point2.Easting = CDbl(FReader.ReadLine)
            plotMaps(MapNo).Point2.Northing = CDbl(FReader.ReadLine)
            plotMaps(MapNo).Point2.Station = CDbl(FReader.ReadLine)
            plotMaps(MapNo).Point2.Station100 = CLng(FReader.ReadLine)
            plotMaps(MapNo).Point2.StationDec = CDbl(FReader.ReadLine)
            plotMaps(MapNo).Point2.Offset = CDbl(FReader.ReadLine)
            plotMaps(MapNo).Scale = CSng(FReader.ReadLine)
            plotMaps(MapNo).X0 = CSng(FReader.ReadLine)
            plotMaps(MapNo).Y0 = CSng(FReader.ReadLine)
        Next
        FReader.Close()
    End Sub
    ''' <summary>
    ''' With a known ProjectFileName, that file is overwritten at once. Otherwise a save dialog
    ''' opens, suggesting ProjectName plus ".esp", and nothing is written if it is cancelled or
    ''' returns an empty name. SaveProject closes whichever writer it gets.
    ''' </summary>
    Private Sub SaveProjectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveProjectToolStripMenuItem.Click
        Dim FSout As FileStream, FWriter As StreamWriter
        Dim FSout1 As FileStream, FWriter1 As StreamWriter

        If ProjectFileName <> "" Then
            FSout = New FileStream(ProjectFileName, FileMode.Create, FileAccess.Write, FileShare.None)
            FWriter = New StreamWriter(FSout)
            SaveProject(FWriter)
        Else
            SaveFile.Filter = "Expert System Project|*.esp"
            SaveFile.Title = "Save Project Data File"
            SaveFile.FileName = ProjectName + ".esp"
            If SaveFile.ShowDialog() = DialogResult.OK AndAlso SaveFile.FileName <> "" Then
                FSout1 = New FileStream(SaveFile.FileName, FileMode.Create, FileAccess.Write, FileShare.None)
                FWriter1 = New StreamWriter(FSout1)
                SaveProject(FWriter1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the "Version 2.0" header, then the MultiStage flag, and the stage count only when
    ''' MultiStage is True, so a reader has to check the flag before expecting that line. Shared
    ''' header fields follow, then either each stage's name, template name and writeProj data, or a
    ''' single writeProj call. The writer is closed at the end, so the caller must not use it
    ''' afterwards.
    ''' </summary>
    Sub SaveProject(ByVal writerName As StreamWriter)

        writerName.WriteLine("Version 2.0")

        writerName.WriteLine(MultiStage)
        If MultiStage Then writerName.WriteLine(numStages)
        writerName.WriteLine(SProj.ContractNo)
        writerName.WriteLine(SProj.RouteNo)
        writerName.WriteLine(SProj.Section)
        writerName.WriteLine(SProj.County)
        writerName.WriteLine(SProj.Scheduler)
        writerName.WriteLine(SProj.Description)
        writerName.WriteLine(SProj.ContractType)
        writerName.WriteLine(SProj.ProjectType)
        ' In multi-stage mode, the start date comes from the first stage and the finish date from
        ' the last. With numStages = 3 these are Stages(0) and Stages(2), so numStages must be at
        ' least 1.
        If MultiStage Then writerName.WriteLine(CStr(Stages(0).SProj.StartDate)) Else writerName.WriteLine(CStr(SProj.StartDate))
        writerName.WriteLine(CStr(Plan.CompletionDateSpecified))
        If MultiStage Then writerName.WriteLine(CStr(Stages(numStages - 1).SProj.FinishDate)) Else writerName.WriteLine(CStr(SProj.FinishDate))
        writerName.WriteLine(CStr(SProj.LettingDate))
        writerName.WriteLine(CStr(SProj.DaysToAward))
        writerName.WriteLine(CStr(SProj.DaysToStart))
        writerName.WriteLine(CStr(SProj.ProjectLocated))
        writerName.WriteLine(CStr(SProj.ProjectLocation.X))
        writerName.WriteLine(CStr(SProj.ProjectLocation.Y))

        If MultiStage Then
            For Stage = 0 To numStages - 1
                writerName.WriteLine(Stages(Stage).stageName)
                writerName.WriteLine(Stages(Stage).SProj.TemplateName)
                writeProj(Stages(Stage).SProj, Stages(Stage).Plan, writerName)
            Next
        Else
            writeProj(SProj, Plan, writerName)
        End If
        ' Closing here flushes the text and releases the file opened with FileShare.None.
        writerName.Close()

    End Sub
    ''' <summary>
    ''' Writes an activity count, then each activity with its temperatures. A master activity adds
    ''' its repeat count, constraint flag, name, level, number and its own sub-plan, down to three
    ''' levels; activities at the third level are written without master data. A calendar section
    ''' for the plan comes next, then a second pass with the calendars of master activities.
    ''' </summary>
    Sub writeProj(ByVal SP As SchdProject, ByVal PL As ScheduleTemplate, ByVal wn As StreamWriter)
        Dim ActNoA, ActNoB, ActNoC As Integer
        wn.WriteLine(CStr(PL.numActivity))
        For ActNoA = 0 To PL.numActivity - 1
            SaveActivity(PL.Activity(ActNoA), wn)
            SaveTemperatures(PL.Temperatures(ActNoA), wn)
            If PL.Activity(ActNoA).MasterActivity Then
                wn.WriteLine(CStr(PL.Activity(ActNoA).Master.numRepeats))
                wn.WriteLine(CStr(PL.Activity(ActNoA).Master.ActivitySpecificConstraints))
                wn.WriteLine(PL.Activity(ActNoA).Master.Plan.MasterShortName)
                wn.WriteLine(CStr(PL.Activity(ActNoA).Master.Plan.MasterLevel))
                wn.WriteLine(CStr(PL.Activity(ActNoA).Master.Plan.MasterActNo))
                wn.WriteLine(CStr(PL.Activity(ActNoA).Master.Plan.numActivity))
                For ActNoB = 0 To PL.Activity(ActNoA).Master.Plan.numActivity - 1
                    SaveActivity(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB), wn)
                    SaveTemperatures(PL.Activity(ActNoA).Master.Plan.Temperatures(ActNoB), wn)
                    If PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).MasterActivity Then
                        wn.WriteLine(CStr(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.numRepeats))
                        wn.WriteLine(CStr(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.ActivitySpecificConstraints))
                        wn.WriteLine(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Plan.MasterShortName)
                        wn.WriteLine(CStr(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Plan.MasterLevel))
                        wn.WriteLine(CStr(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Plan.MasterActNo))
                        wn.WriteLine(CStr(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Plan.numActivity))
                        For ActNoC = 0 To PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Plan.numActivity - 1
                            SaveActivity(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Plan.Activity(ActNoC), wn)
                            SaveTemperatures(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Plan.Temperatures(ActNoC), wn)
                        Next
                    End If
                Next
            End If
        Next
        ' CalendarDefined is written even when False, and the calendar block follows only when it
        ' is True. Each constraint takes eight lines, and RandTempConstr and SaveConstraints come
        ' after the list.
        wn.WriteLine(CStr(SP.CalendarDefined))
        If SP.CalendarDefined Then
            wn.WriteLine(SP.ProjCalendar.Standard)
            wn.WriteLine(SP.ProjCalendar.numConstraints)
            For constNo = 0 To SP.ProjCalendar.numConstraints - 1
                wn.WriteLine(SP.ProjCalendar.Constraints(constNo).Type)
                wn.WriteLine(SP.ProjCalendar.Constraints(constNo).Name)
                wn.WriteLine(CStr(SP.ProjCalendar.Constraints(constNo).FirstDay))
                wn.WriteLine(CStr(SP.ProjCalendar.Constraints(constNo).LastDay))
                wn.WriteLine(SP.ProjCalendar.Constraints(constNo).Activity)
                wn.WriteLine(SP.ProjCalendar.Constraints(constNo).ActivityNo)
                wn.WriteLine(SP.ProjCalendar.Constraints(constNo).AllYears)
                wn.WriteLine(SP.ProjCalendar.Constraints(constNo).tempNo)
            Next
            wn.WriteLine(SP.ProjCalendar.RandTempConstr)
            SaveConstraints(PL, wn)
        End If

        ' The second pass writes nothing for a non-master activity. For a master, it writes the
        ' CalendarDefined flag and, when True, that master's constraints and SaveConstraints data.
        For ActNoA = 0 To PL.numActivity - 1
            If PL.Activity(ActNoA).MasterActivity Then
                wn.WriteLine(CStr(PL.Activity(ActNoA).Master.CalendarDefined))
                If PL.Activity(ActNoA).Master.CalendarDefined Then
                    wn.WriteLine(PL.Activity(ActNoA).Master.numConstraints)
                    For constNo = 0 To PL.Activity(ActNoA).Master.numConstraints - 1
                        wn.WriteLine(PL.Activity(ActNoA).Master.Constraints(constNo).Type)
                        wn.WriteLine(PL.Activity(ActNoA).Master.Constraints(constNo).Name)
                        wn.WriteLine(CStr(PL.Activity(ActNoA).Master.Constraints(constNo).FirstDay))
                        wn.WriteLine(CStr(PL.Activity(ActNoA).Master.Constraints(constNo).LastDay))
                        wn.WriteLine(PL.Activity(ActNoA).Master.Constraints(constNo).Activity)
                        wn.WriteLine(PL.Activity(ActNoA).Master.Constraints(constNo).ActivityNo)
                        wn.WriteLine(PL.Activity(ActNoA).Master.Constraints(constNo).AllYears)
                        wn.WriteLine(PL.Activity(ActNoA).Master.Constraints(constNo).tempNo)
                    Next
                    SaveConstraints(PL.Activity(ActNoA).Master.Plan, wn)
                    ' Masters nested one level down are visited only inside the True branch of
                    ' their parent, so a nested master's calendar is written only when its
                    ' parent's CalendarDefined is True.
                    For ActNoB = 0 To PL.Activity(ActNoA).Master.Plan.numActivity - 1
                        If PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).MasterActivity Then
                            wn.WriteLine(CStr(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.CalendarDefined))
                            If PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.CalendarDefined Then
                                wn.WriteLine(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.numConstraints)
                                For constNo = 0 To PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.numConstraints - 1
                                    wn.WriteLine(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Constraints(constNo).Type)
                                    wn.WriteLine(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Constraints(constNo).Name)
                                    wn.WriteLine(CStr(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Constraints(constNo).FirstDay))
                                    wn.WriteLine(CStr(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Constraints(constNo).LastDay))
                                    wn.WriteLine(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Constraints(constNo).Activity)
                                    wn.WriteLine(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Constraints(constNo).ActivityNo)
                                    wn.WriteLine(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Constraints(constNo).AllYears)
                                    wn.WriteLine(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Constraints(constNo).tempNo)
                                Next
                                SaveConstraints(PL.Activity(ActNoA).Master.Plan.Activity(ActNoB).Master.Plan, wn)
                            End If
                        End If

                    Next


                End If
            End If
        Next


    End Sub


End Class
