' Lets the calendar-editing form switch between its year calendar and a county map, where the user
' places the project, and turns that place into daily temperature curves and per-activity
' temperature windows. Clicking cmdLocate sets LocateProject. The next map click then stores the
' point both in picture-box pixels (ProjectPointLocation) and in bitmap pixels (ProjectLocation),
' with the picture-box-to-bitmap height ratio converting between the two. ExtractLocationData then
' fills 365-day min, mean and max arrays, either from a file in cash-flow mode or from per-day
' polynomials. It then calls UpdateTempConst for each active constraint, numbering them through
' the shared counter temperatureNum. Pict1 must hold the map bitmap before picMap paints, because
' the paint handler sizes and draws from it.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class frmEditCalendar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The button caption doubles as the mode flag: "Map/Temp" means the calendar is showing and
    ''' the map should open, and any other caption closes the map again.
    ''' </summary>
    Private Sub cmdToggleMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleMap.Click
        Dim i, j As Integer

        ' In cash-flow mode every click takes this branch, whatever the caption says; no map is
        ' loaded and the temperatures come from the fixed file read in ExtractLocationData.
        If ExpertSystem.CashFlow Then
            YearCalendar.Visible = False
            ExtractLocationData(ExpertSystem.SProj.ProjectLocation)
            cmdLocate.Visible = False
            chkRandTempConstr.Visible = False
            cmdToggleMap.Text = "Calendar"
            ' Numbering restarts at 1 and rises once per active constraint, so an activity with
            ' both a normal and an HT threshold takes two consecutive numbers.
            temperatureNum = 1
            For i = 0 To ExpertSystem.PlotPlan.numActivity - 1
                If ExpertSystem.PlotPlan.Temperatures(i).Temperature > 0 Then
                    UpdateTempConst(i, 0)
                    temperatureNum = temperatureNum + 1
                End If
                If ExpertSystem.PlotPlan.Temperatures(i).TemperatureHT > 0 Then
                    UpdateTempConst(i, 1)
                    temperatureNum = temperatureNum + 1
                End If
            Next
            If ExpertSystem.SProj.ProjectLocated Then ShowTemperatureConstraints()
        Else
            If cmdToggleMap.Text = "Map/Temp" Then
                YearCalendar.Visible = False
                picMap.Visible = True
                If Pict1 IsNot Nothing Then Pict1.Dispose()
                ' Loaded by relative path, so it resolves against the process's current directory;
                ' the previous bitmap is disposed first so repeated toggles do not keep old images
                ' alive.
                Pict1 = New Bitmap("illinois county map.bmp")
                MapOpen = True
                If ExpertSystem.SProj.ProjectLocated Then
                    ExpertSystem.SProj.ProjectPointLocation.X = ExpertSystem.SProj.ProjectLocation.X * picMap.Height / Pict1.Height
                    ExpertSystem.SProj.ProjectPointLocation.Y = ExpertSystem.SProj.ProjectLocation.Y * picMap.Height / Pict1.Height
                    ExtractLocationData(ExpertSystem.SProj.ProjectLocation)
                    cmdLocate.Visible = False
                Else
                    ' With no stored location but a known county, the project is placed at that
                    ' county's XC and YC point and counted as located; cmdLocate stays visible so
                    ' the user can refine it by clicking.
                    If ExpertSystem.CountyNo > -1 Then
                        ExpertSystem.SProj.ProjectLocation.X = ExpertSystem.CountyGeography(ExpertSystem.CountyNo).XC
                        ExpertSystem.SProj.ProjectLocation.Y = ExpertSystem.CountyGeography(ExpertSystem.CountyNo).YC
                        ExpertSystem.SProj.ProjectPointLocation.X = ExpertSystem.SProj.ProjectLocation.X * picMap.Height / Pict1.Height
                        ExpertSystem.SProj.ProjectPointLocation.Y = ExpertSystem.SProj.ProjectLocation.Y * picMap.Height / Pict1.Height
                        ExtractLocationData(ExpertSystem.SProj.ProjectLocation)
                        ExpertSystem.SProj.ProjectLocated = True
                        cmdLocate.Visible = True
                        ' Every stage receives the same location and a copy of the main project
                        ' calendar, just filled by ExtractLocationData, so stage temperatures
                        ' match the main project.
                        If ExpertSystem.MultiStage Then
                            For i = 0 To ExpertSystem.numStages - 1
                                ExpertSystem.Stages(i).SProj.ProjectPointLocation.X = ExpertSystem.SProj.ProjectPointLocation.X
                                ExpertSystem.Stages(i).SProj.ProjectPointLocation.Y = ExpertSystem.SProj.ProjectPointLocation.Y
                                ExpertSystem.Stages(i).SProj.ProjectLocation.X = ExpertSystem.SProj.ProjectLocation.X
                                ExpertSystem.Stages(i).SProj.ProjectLocation.Y = ExpertSystem.SProj.ProjectLocation.Y
                                ExpertSystem.Stages(i).SProj.ProjectLocated = True
                                CopyCalendar(ExpertSystem.SProj.ProjCalendar, ExpertSystem.Stages(i).SProj.ProjCalendar, True)
                            Next
                        End If
                    End If
                End If

                picMap.Left = 10
                ' Width follows height times the bitmap's aspect ratio, for example a
                ' 500-pixel-high box over a 400×800 bitmap becomes 250 wide.
                picMap.Width = (picMap.Height * Pict1.Width) / Pict1.Height
                ' Centres cmdLocate horizontally over the map.
                cmdLocate.Left = picMap.Left + picMap.Width / 2 - cmdLocate.Width / 2
                ' The locate button is offered only for the main project calendar, and only while
                ' no location is set.
                If Not ExpertSystem.SProj.ProjectLocated And ExpertSystem.CurrentCalendar = "SProj" Then cmdLocate.Visible = True
                cmdToggleMap.Text = "Calendar"
                If ExpertSystem.SProj.ProjectLocated Then
                    temperatureNum = 1
                    For i = 0 To ExpertSystem.PlotPlan.numActivity - 1
                        If ExpertSystem.PlotPlan.Temperatures(i).Temperature > 0 Then
                            UpdateTempConst(i, 0)
                            temperatureNum = temperatureNum + 1
                        End If
                        If ExpertSystem.PlotPlan.Temperatures(i).TemperatureHT > 0 Then
                            UpdateTempConst(i, 1)
                            temperatureNum = temperatureNum + 1
                        End If
                    Next
                End If
                If ExpertSystem.SProj.ProjectLocated Then ShowTemperatureConstraints()
            Else
                ' Returning to the calendar clears the band of dynamically placed controls that
                ' sits over the map area, from 5 pixels above it to its bottom edge.
                YearCalendar.Visible = True
                picMap.Visible = False
                vsbTempCons.Visible = False
                cmdToggleMap.Text = "Map/Temp"
                RemoveControls(Me, picMap.Top - 5, picMap.Top + picMap.Height)
                cmdLocate.Visible = False
                chkRandTempConstr.Visible = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Acts only after cmdLocate_Click has set LocateProject, and clearing the flag makes each
    ''' press of cmdLocate worth exactly one placement click.
    ''' </summary>
    Private Sub picMap_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMap.MouseClick
        Dim i As Integer
        Dim ColorPoint As System.Drawing.Color

        If LocateProject = True Then
            ExpertSystem.SProj.ProjectPointLocation.X = e.X
            ExpertSystem.SProj.ProjectPointLocation.Y = e.Y
            ' Inverse of the scaling in cmdToggleMap_Click: with a 500-high box over a 1000-high
            ' bitmap, a click at (100, 200) is stored as bitmap point (200, 400).
            ExpertSystem.SProj.ProjectLocation.X = (ExpertSystem.SProj.ProjectPointLocation.X * Pict1.Height / picMap.Height)
            ExpertSystem.SProj.ProjectLocation.Y = (ExpertSystem.SProj.ProjectPointLocation.Y * Pict1.Height / picMap.Height)
            LocateProject = False
            ExpertSystem.SProj.ProjectLocated = True
            ' Must come after ProjectLocation is set, since ExtractLocationData reads that field
            ' to compute the temperature arrays.
            ExtractLocationData(ExpertSystem.SProj.ProjectLocation)
            If ExpertSystem.MultiStage Then
                For i = 0 To ExpertSystem.numStages - 1
                    ExpertSystem.Stages(i).SProj.ProjectPointLocation.X = ExpertSystem.SProj.ProjectPointLocation.X
                    ExpertSystem.Stages(i).SProj.ProjectPointLocation.Y = ExpertSystem.SProj.ProjectPointLocation.Y
                    ExpertSystem.Stages(i).SProj.ProjectLocation.X = ExpertSystem.SProj.ProjectLocation.X
                    ExpertSystem.Stages(i).SProj.ProjectLocation.Y = ExpertSystem.SProj.ProjectLocation.Y
                    ExpertSystem.Stages(i).SProj.ProjectLocated = True
                    CopyCalendar(ExpertSystem.SProj.ProjCalendar, ExpertSystem.Stages(i).SProj.ProjCalendar, True)
                Next
            End If
            ShowTemperatureConstraints()

            ' Samples the bitmap, not the scaled display, at the stored bitmap coordinates and
            ' shows its ARGB parts in the four text boxes.
            ColorPoint = Pict1.GetPixel(ExpertSystem.SProj.ProjectLocation.X, ExpertSystem.SProj.ProjectLocation.Y)
            txtA.Text = ColorPoint.A
            txtR.Text = ColorPoint.R
            txtG.Text = ColorPoint.G
            txtB.Text = ColorPoint.B

            ' Forces a repaint so the red cross moves to the new point.
            picMap.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Draws the map scaled to the box height and then overlays a 10-pixel red cross at the project
    ''' point in picture-box coordinates.
    ''' </summary>
    Private Sub picMap_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picMap.Paint
        ' Re-applied on every paint so the box keeps the bitmap's aspect ratio even if its height
        ' changed.
        picMap.Width = (picMap.Height * Pict1.Width) / Pict1.Height
        cmdLocate.Left = picMap.Left + picMap.Width / 2 - cmdLocate.Width / 2
        ' Both the destination and source rectangles come from Pict1's size, so when Map2 is set,
        ' Pict2 is drawn as if it had Pict1's dimensions.
        If Map2 Then
            e.Graphics.DrawImage(Pict2, New Rectangle(0, 0, (picMap.Height * Pict1.Width) / Pict1.Height, picMap.Height), New Rectangle(0, 0, Pict1.Width, Pict1.Height), GraphicsUnit.Pixel)
        Else
            e.Graphics.DrawImage(Pict1, New Rectangle(0, 0, (picMap.Height * Pict1.Width) / Pict1.Height, picMap.Height), New Rectangle(0, 0, Pict1.Width, Pict1.Height), GraphicsUnit.Pixel)
        End If
        If ExpertSystem.SProj.ProjectLocated Then
            e.Graphics.DrawLine(Pens.Red, ExpertSystem.SProj.ProjectPointLocation.X - 5, ExpertSystem.SProj.ProjectPointLocation.Y, ExpertSystem.SProj.ProjectPointLocation.X + 5, ExpertSystem.SProj.ProjectPointLocation.Y)
            e.Graphics.DrawLine(Pens.Red, ExpertSystem.SProj.ProjectPointLocation.X, ExpertSystem.SProj.ProjectPointLocation.Y - 5, ExpertSystem.SProj.ProjectPointLocation.X, ExpertSystem.SProj.ProjectPointLocation.Y + 5)
        End If
    End Sub

    ''' <summary>
    ''' Sets LocateProject so that the next map click places the project.
    ''' </summary>
    Private Sub cmdLocate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLocate.Click
        LocateProject = True
    End Sub

    ''' <summary>
    ''' Reads SProj.ProjectLocation directly rather than the Coord argument, overwrites the three
    ''' temperature arrays, then recomputes every activity's temperature window.
    ''' </summary>
    Private Sub ExtractLocationData(ByVal Coord As Point3D)
        Dim i As Integer
        Dim str As String
        ' Shift runs linearly from -91.2 at X = 0 to -89.65 at X = 388, and LN from 42.5 at Y = 0
        ' to 37 at Y = 697; for example X = 194, Y = 348.5 gives Shift = -90.425, LN = 39.75.
        Dim Shift, LN As Double

        'Convert coordinates to longitude and latitude
        Shift = CDbl(-91.2) + ((-89.65 + 91.2) * ExpertSystem.SProj.ProjectLocation.X / 388)
        LN = CDbl(42.5) + ((37 - 42.5) * ExpertSystem.SProj.ProjectLocation.Y / 697)

        ' ReDim without Preserve discards earlier values and gives 365 slots, indices 0 to 364,
        ' one per day.
        ReDim ExpertSystem.SProj.ProjCalendar.MinTemps(364)
        ReDim ExpertSystem.SProj.ProjCalendar.MeanTemps(364)
        ReDim ExpertSystem.SProj.ProjCalendar.MaxTemps(364)

        If ExpertSystem.CashFlow Then
            ' Opened with FileShare.None, so the open fails while another handle holds the file;
            ' the project location has no effect on temperatures in this mode.
            Dim fstream = New FileStream(ExpertSystem.FileDirectory & "CFLocalTemps.dat", FileMode.Open, FileAccess.Read, FileShare.None)
            Dim sreader = New StreamReader(fstream)
            i = 0
            ' Reads exactly the first 365 lines, taking fields 1, 2 and 3 of each comma-separated
            ' line as min, mean and max for that day.
            Do
                str = sreader.ReadLine()
                ExpertSystem.SProj.ProjCalendar.MinTemps(i) = ReadDbl(str, 1, ",")
                ExpertSystem.SProj.ProjCalendar.MeanTemps(i) = ReadDbl(str, 2, ",")
                ExpertSystem.SProj.ProjCalendar.MaxTemps(i) = ReadDbl(str, 3, ",")
                i = i + 1
            Loop Until i = 365
            sreader.Close()
        Else
            ' Each day's value is a full cubic in Shift and LN, and the ten coefficients for day i
            ' sit at (0..9, i), ordered cubic, quadratic, linear, then constant.
            For i = 0 To 364
                ExpertSystem.SProj.ProjCalendar.MinTemps(i) = _
                       ExpertSystem.SProj.ProjCalendar.MinTempCoefs(0, i) * Shift ^ 3 +
                       ExpertSystem.SProj.ProjCalendar.MinTempCoefs(1, i) * Shift ^ 2 * LN +
                       ExpertSystem.SProj.ProjCalendar.MinTempCoefs(2, i) * Shift * LN ^ 2 +
                       ExpertSystem.SProj.ProjCalendar.MinTempCoefs(3, i) * LN ^ 3 +
                       ExpertSystem.SProj.ProjCalendar.MinTempCoefs(4, i) * Shift ^ 2 +
                       ExpertSystem.SProj.ProjCalendar.MinTempCoefs(5, i) * Shift * LN +
                       ExpertSystem.SProj.ProjCalendar.MinTempCoefs(6, i) * LN ^ 2 +
                       ExpertSystem.SProj.ProjCalendar.MinTempCoefs(7, i) * Shift +
                       ExpertSystem.SProj.ProjCalendar.MinTempCoefs(8, i) * LN +
                       ExpertSystem.SProj.ProjCalendar.MinTempCoefs(9, i)
                ExpertSystem.SProj.ProjCalendar.MeanTemps(i) =
                            ExpertSystem.SProj.ProjCalendar.MeanTempCoefs(0, i) * Shift ^ 3 +
                            ExpertSystem.SProj.ProjCalendar.MeanTempCoefs(1, i) * Shift ^ 2 * LN +
                            ExpertSystem.SProj.ProjCalendar.MeanTempCoefs(2, i) * Shift * LN ^ 2 +
                            ExpertSystem.SProj.ProjCalendar.MeanTempCoefs(3, i) * LN ^ 3 +
                            ExpertSystem.SProj.ProjCalendar.MeanTempCoefs(4, i) * Shift ^ 2 +
                            ExpertSystem.SProj.ProjCalendar.MeanTempCoefs(5, i) * Shift * LN +
                            ExpertSystem.SProj.ProjCalendar.MeanTempCoefs(6, i) * LN ^ 2 +
                            ExpertSystem.SProj.ProjCalendar.MeanTempCoefs(7, i) * Shift +
                            ExpertSystem.SProj.ProjCalendar.MeanTempCoefs(8, i) * LN +
                            ExpertSystem.SProj.ProjCalendar.MeanTempCoefs(9, i)
                ExpertSystem.SProj.ProjCalendar.MaxTemps(i) =
                            ExpertSystem.SProj.ProjCalendar.MaxTempCoefs(0, i) * Shift ^ 3 +
                            ExpertSystem.SProj.ProjCalendar.MaxTempCoefs(1, i) * Shift ^ 2 * LN +
                            ExpertSystem.SProj.ProjCalendar.MaxTempCoefs(2, i) * Shift * LN ^ 2 +
                            ExpertSystem.SProj.ProjCalendar.MaxTempCoefs(3, i) * LN ^ 3 +
                            ExpertSystem.SProj.ProjCalendar.MaxTempCoefs(4, i) * Shift ^ 2 +
                            ExpertSystem.SProj.ProjCalendar.MaxTempCoefs(5, i) * Shift * LN +
                            ExpertSystem.SProj.ProjCalendar.MaxTempCoefs(6, i) * LN ^ 2 +
                            ExpertSystem.SProj.ProjCalendar.MaxTempCoefs(7, i) * Shift +
                            ExpertSystem.SProj.ProjCalendar.MaxTempCoefs(8, i) * LN +
                            ExpertSystem.SProj.ProjCalendar.MaxTempCoefs(9, i)
            Next i
        End If

        ' Same numbering pass as in cmdToggleMap_Click; a threshold of zero or below counts as no
        ' constraint and consumes no number.
        temperatureNum = 1
        For i = 0 To ExpertSystem.PlotPlan.numActivity - 1
            If ExpertSystem.PlotPlan.Temperatures(i).Temperature > 0 Then
                UpdateTempConst(i, 0)
                temperatureNum = temperatureNum + 1
            End If
            If ExpertSystem.PlotPlan.Temperatures(i).TemperatureHT > 0 Then
                UpdateTempConst(i, 1)
                temperatureNum = temperatureNum + 1
            End If
        Next
        ' Clears dynamically placed controls in the map's vertical band so that a later display
        ' can rebuild them from the new windows.
        RemoveControls(Me, picMap.Top - 5, picMap.Top + picMap.Height)
    End Sub

    ''' <summary>
    ''' HT arrives as 0 or 1 from the callers and becomes False or True under Option Strict Off,
    ''' selecting the normal or the HT fields of the activity's record.
    ''' </summary>
    Private Sub UpdateTempConst(ByVal actNo As Integer, ByVal HT As Boolean)
        Dim DayNo As Integer
        Dim TempBefore, TempAfter As Double
        Dim ActTempType As String

        ' Defaults span the whole winter, from 31 December of the start year to 1 January of the
        ' next, so they stand when the curve never crosses the threshold.
        If Not HT Then
            ExpertSystem.PlotPlan.Temperatures(actNo).LastDay = CDate("1/1/" & Trim(Year(ExpertSystem.SProj.StartDate) + 1))
            ExpertSystem.PlotPlan.Temperatures(actNo).FirstDay = CDate("12/31/" & Trim(Year(ExpertSystem.SProj.StartDate)))
        Else
            ExpertSystem.PlotPlan.Temperatures(actNo).LastDayHT = CDate("1/1/" & Trim(Year(ExpertSystem.SProj.StartDate) + 1))
            ExpertSystem.PlotPlan.Temperatures(actNo).FirstDayHT = CDate("12/31/" & Trim(Year(ExpertSystem.SProj.StartDate)))
        End If
        ' Stamps this constraint with the current value of the caller-maintained counter.
        ExpertSystem.PlotPlan.Temperatures(actNo).tempNo = temperatureNum
        ' Days 2 to 362 keep DayNo - 2 and DayNo + 2 inside 0 to 364; a crossing counts when the
        ' temperatures two days before and two days after lie on opposite sides of the threshold.
        For DayNo = 2 To 362
            If Not HT Then
                ActTempType = ExpertSystem.PlotPlan.Temperatures(actNo).Type
                If ActTempType = "Min" Then
                    TempBefore = ExpertSystem.SProj.ProjCalendar.MinTemps(DayNo - 2)
                    TempAfter = ExpertSystem.SProj.ProjCalendar.MinTemps(DayNo + 2)
                ElseIf ActTempType = "Mean" Then
                    TempBefore = ExpertSystem.SProj.ProjCalendar.MeanTemps(DayNo - 2)
                    TempAfter = ExpertSystem.SProj.ProjCalendar.MeanTemps(DayNo + 2)
                ElseIf ActTempType = "Max" Then
                    TempBefore = ExpertSystem.SProj.ProjCalendar.MaxTemps(DayNo - 2)
                    TempAfter = ExpertSystem.SProj.ProjCalendar.MaxTemps(DayNo + 2)
                End If
                ' A rising crossing ends the normal window, for example threshold 40 with day 58
                ' at 38 and day 62 at 42 sets LastDay from day 60; the scan runs forward, so the
                ' latest qualifying day wins.
                If TempBefore < ExpertSystem.PlotPlan.Temperatures(actNo).Temperature And TempAfter > ExpertSystem.PlotPlan.Temperatures(actNo).Temperature Then
                    ' DayNoToDate's result is joined with "/" and the following year, then
                    ' converted implicitly into the date field, so LastDay falls in the year after
                    ' the start.
                    ExpertSystem.PlotPlan.Temperatures(actNo).LastDay = DayNoToDate(DayNo) & "/" & Trim(Year(ExpertSystem.SProj.StartDate) + 1)
                End If
                ' A falling crossing starts the normal window, placed in the start year.
                If TempBefore > ExpertSystem.PlotPlan.Temperatures(actNo).Temperature And TempAfter < ExpertSystem.PlotPlan.Temperatures(actNo).Temperature Then
                    ExpertSystem.PlotPlan.Temperatures(actNo).FirstDay = DayNoToDate(DayNo) & "/" & Trim(Year(ExpertSystem.SProj.StartDate))
                End If
            Else
                ActTempType = ExpertSystem.PlotPlan.Temperatures(actNo).TypeHT
                If ActTempType = "Min" Then
                    TempBefore = ExpertSystem.SProj.ProjCalendar.MinTemps(DayNo - 2)
                    TempAfter = ExpertSystem.SProj.ProjCalendar.MinTemps(DayNo + 2)
                ElseIf ActTempType = "Mean" Then
                    TempBefore = ExpertSystem.SProj.ProjCalendar.MeanTemps(DayNo - 2)
                    TempAfter = ExpertSystem.SProj.ProjCalendar.MeanTemps(DayNo + 2)
                ElseIf ActTempType = "Max" Then
                    TempBefore = ExpertSystem.SProj.ProjCalendar.MaxTemps(DayNo - 2)
                    TempAfter = ExpertSystem.SProj.ProjCalendar.MaxTemps(DayNo + 2)
                End If
                ' For HT constraints the roles swap: a falling crossing sets the last day in the
                ' following year and a rising crossing sets the first day in the start year.
                If TempBefore > ExpertSystem.PlotPlan.Temperatures(actNo).TemperatureHT And TempAfter < ExpertSystem.PlotPlan.Temperatures(actNo).TemperatureHT Then
                    ExpertSystem.PlotPlan.Temperatures(actNo).LastDayHT = DayNoToDate(DayNo) & "/" & Trim(Year(ExpertSystem.SProj.StartDate) + 1)
                End If
                If TempBefore < ExpertSystem.PlotPlan.Temperatures(actNo).TemperatureHT And TempAfter > ExpertSystem.PlotPlan.Temperatures(actNo).TemperatureHT Then
                    ExpertSystem.PlotPlan.Temperatures(actNo).FirstDayHT = DayNoToDate(DayNo) & "/" & Trim(Year(ExpertSystem.SProj.StartDate))
                End If
            End If
        Next DayNo
    End Sub
End Class
