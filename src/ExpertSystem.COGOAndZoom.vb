' Loads a road alignment from a COGO text file into the next free slot of the COGO array, and runs
' the plot view's zoom, fit, box-zoom and pan buttons. ReadCOGO reads the horizontal segments
' first. Unless COGOHorizOnly is set, it then reads the vertical segments and two point files that
' share the COGO file's base name, builds the existing and design TINs, calls CutFill and
' MassDiagram, and fits the view to the alignment. The zoom routines share PlotScaleX, PlotScaleY,
' PlotScalePP, MagFac and PlotScale with FitView. Each button handler finishes with
' picPlot.Refresh so the new scale is drawn.
Imports System.IO
Imports System.Math

Partial Public Class ExpertSystem
    Inherits System.Windows.Forms.Form

    Private Sub OpenCOGOFilesToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OpenCOGOFilesToolStripMenuItem.Click

        ReadCOGO()

    End Sub


    ''' <summary>
    ''' Fills COGO(numCOGOs) and only advances numCOGOs once the whole load has finished, so a
    ''' cancelled dialog leaves the slot free for the next attempt. Each reader relies on the exact
    ''' line order of its file: every ReadLine consumes one expected keyword line.
    ''' </summary>
    Private Sub ReadCOGO()

        Dim P2 As Point3D, Buffer As String, i As Integer
        Dim J1 As Integer
        Dim FileNameBase As String
        i = 0
        ' Both segment arrays hold 101 entries (indices 0 to 100). The last used horizontal slot
        ' also takes the end station computed after the loop.
        ReDim COGO(numCOGOs).HSegment(100)
        ReDim COGO(numCOGOs).VSegment(100)

        OpenFile.Filter = "COGO Files (*.cgo)|*.cgo|All files (*.*)|*.*"
        OpenFile.Title = "Select COGO File"

        If OpenFile.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Dim FileStream As New System.IO.FileStream(OpenFile.FileName,
                IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
            Dim StreamReader As New System.IO.StreamReader(FileStream)

            ' Drops the last four characters (the extension), so "road.cgo" becomes "road". The
            ' .ROG and .RDS files are later opened as "road.ROG" and "road.RDS".
            FileNameBase = Mid(OpenFile.FileName, 1, Len(OpenFile.FileName) - 4)


            Buffer = StreamReader.ReadLine
            COGO(numCOGOs).Units = GetString(Buffer, "UNITS", Len("UNITS") + 2)

            ' A units line that fails to parse only shows a message; loading continues.
            If Mid(COGO(numCOGOs).Units, 1, 5) = "Error" Then
                MsgBox("Units Error")
            End If

            Buffer = StreamReader.ReadLine ' Blank line
            COGO(numCOGOs).numHSegment = 0

            ' Each pass reads one horizontal segment. A value above -1.0E+38 counts as a keyword
            ' that was found. The first line of a segment is either a station equation
            ' (OLD-STATION) or the STATION line itself.
            Do
                COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).StationUpdate = False
                Buffer = StreamReader.ReadLine
                COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).OldStation = GetDouble(Buffer, "OLD-STATION", Len("OLD-STATION") + 2)
                ' Station equation: reads NEW-STATION, skips the blank line and reads the next
                ' line into Buffer, so the STATION parse below sees the correct line. When no
                ' equation is present, STATION is taken from the line already in Buffer.
                If COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).OldStation > -1.0E+38 Then
                    COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).StationUpdate = True
                    Buffer = StreamReader.ReadLine
                    COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).NewStation = GetDouble(Buffer, "NEW-STATION", Len("NEW-STATION") + 2)
                    Buffer = StreamReader.ReadLine ' Blank line
                    Buffer = StreamReader.ReadLine ' Line number
                End If
                COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).Station = GetDouble(Buffer, "STATION", Len("STATION") + 2)

                If COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).StationUpdate Then
                    ' Applies the equation offset. For example, Station 1200 with OldStation 1000
                    ' and NewStation 1050 gives UStation 1250.
                    COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).UStation = COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).Station +
                                                                                    COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).NewStation -
                                                                                    COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).OldStation
                Else
                    COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).UStation = COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).Station
                End If

                ' A line without STATION ends the list. numHSegment is not advanced, so the loop
                ' condition sees the sentinel and exits, and Buffer still holds that line for the
                ' vertical reader.
                If COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).Station > -1.0E+38 Then
                    Buffer = StreamReader.ReadLine
                    COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).Length = GetDouble(Buffer, "LENGTH", Len("LENGTH") + 2)
                    Buffer = StreamReader.ReadLine
                    COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).North = GetDouble(Buffer, "NORTH", Len("NORTH") + 2)
                    Buffer = StreamReader.ReadLine
                    COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).East = GetDouble(Buffer, "EAST", Len("EAST") + 2)
                    Buffer = StreamReader.ReadLine
                    COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).Latitude = GetString(Buffer, "LATITUDE", Len("LATITUDE") + 2)

                    If COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).Latitude = "ARC" Then
                        Buffer = StreamReader.ReadLine
                        GetAngleDMS(Buffer, "ANGLE", Len("ANGLE") + 2, COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).Angle)
                        Buffer = StreamReader.ReadLine
                        COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).ArcDirection = GetString(Buffer, "ARC-DIRECTION", Len("ARC-DIRECTION") + 2)
                        Buffer = StreamReader.ReadLine
                        COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).Radius = GetDouble(Buffer, "RADIUS", Len("RADIUS") + 2)
                        Buffer = StreamReader.ReadLine
                        COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).Tangent = GetDouble(Buffer, "TANGENT", Len("TANGENT") + 2)
                        ' The arc centre is computed from the previous segment together with this
                        ' one, so an ARC segment depends on the segment read before it.
                        GetArcCenter(COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment - 1), COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment))
                    Else
                        Buffer = StreamReader.ReadLine
                        GetAngleDMS(Buffer, "BEARING", Len("BEARING") + 2, COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).Bearing)
                        Buffer = StreamReader.ReadLine
                        COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).Departure = GetString(Buffer, "DEPARTURE", Len("DEPARTURE") + 2)
                    End If
                    ' Every segment gets its 0-360 angle, whether it is a curve or a tangent,
                    ' before the trailing separator line is skipped.
                    GetAngle360(COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment))
                    Buffer = StreamReader.ReadLine
                    COGO(numCOGOs).numHSegment += 1
                End If
            Loop While COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).Station > -1.0E+38

            ' The terminating slot stores the alignment's end station. For example, a last segment
            ' at 1500 with Length 250 gives 1750, which becomes LastStation.
            COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).Station =
                COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment - 1).Station +
                COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment - 1).Length
            COGO(numCOGOs).FirstStation = COGO(numCOGOs).HSegment(0).Station
            COGO(numCOGOs).LastStation = COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment).Station

            If Not COGOHorizOnly Then
                Dim Low As Boolean = False
                ' Starts the elevation range at opposite extremes so the first VELEVATION sets
                ' both the minimum and the maximum.
                COGO(numCOGOs).SWPoint.Z = 1.0E+38
                COGO(numCOGOs).NEPoint.Z = -1.0E+38
                COGO(numCOGOs).numVSegment = 0
                Do
                    ' The first vertical record's VSTATION sits on the line that ended the
                    ' horizontal loop, so no line is read on the first pass.
                    If COGO(numCOGOs).numVSegment > 0 Then Buffer = StreamReader.ReadLine
                    COGO(numCOGOs).VSegment(COGO(numCOGOs).numVSegment).Station = GetDouble(Buffer, "VSTATION", Len("VSTATION") + 2)
                    Buffer = StreamReader.ReadLine
                    COGO(numCOGOs).VSegment(COGO(numCOGOs).numVSegment).Length = GetDouble(Buffer, "VLENGTH", Len("VLENGTH") + 2)
                    ' A record without VLENGTH is the last one. Its VSLOPE is parsed from the same
                    ' line, and it is still stored and counted before the loop stops.
                    If COGO(numCOGOs).VSegment(COGO(numCOGOs).numVSegment).Length < -1.0E+38 Then
                        Low = True
                    Else
                        Buffer = StreamReader.ReadLine
                    End If
                    COGO(numCOGOs).VSegment(COGO(numCOGOs).numVSegment).Slope = GetDouble(Buffer, "VSLOPE", Len("VSLOPE") + 2)
                    Buffer = StreamReader.ReadLine
                    COGO(numCOGOs).VSegment(COGO(numCOGOs).numVSegment).Elevation = GetDouble(Buffer, "VELEVATION", Len("VELEVATION") + 2)
                    If COGO(numCOGOs).VSegment(COGO(numCOGOs).numVSegment).Elevation < COGO(numCOGOs).SWPoint.Z Then COGO(numCOGOs).SWPoint.Z = COGO(numCOGOs).VSegment(COGO(numCOGOs).numVSegment).Elevation
                    If COGO(numCOGOs).VSegment(COGO(numCOGOs).numVSegment).Elevation > COGO(numCOGOs).NEPoint.Z Then COGO(numCOGOs).NEPoint.Z = COGO(numCOGOs).VSegment(COGO(numCOGOs).numVSegment).Elevation
                    Buffer = StreamReader.ReadLine
                    COGO(numCOGOs).numVSegment += 1
                Loop Until Low
            End If

            FileStream.Close()
            StreamReader.Close()
            If Not COGOHorizOnly Then
                ' Each TIN point array holds up to 10001 points.
                ReDim COGO(numCOGOs).ExTIN.Point(10000), COGO(numCOGOs).DsTIN.Point(10000)
                COGO(numCOGOs).ExTIN.numPoint = 0 : COGO(numCOGOs).DsTIN.numPoint = 0
                Dim FileStream1 As New System.IO.FileStream(FileNameBase & ".ROG", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                Dim StreamReader1 As New System.IO.StreamReader(FileStream1)
                ' The first three lines of the .ROG file are skipped as a header.
                Buffer = StreamReader1.ReadLine
                Buffer = StreamReader1.ReadLine
                Buffer = StreamReader1.ReadLine
                Do
                    ' Each data line is space-separated: field 1 is the station (split by
                    ' ReadStation into its parts), field 2 the offset and field 3 the elevation. A
                    ' line of four characters or fewer ends the list.
                    ReadStation(Buffer, 1, " ", COGO(numCOGOs).ExTIN.Point(COGO(numCOGOs).ExTIN.numPoint).Station, COGO(numCOGOs).ExTIN.Point(COGO(numCOGOs).ExTIN.numPoint).Station100,
                               COGO(numCOGOs).ExTIN.Point(COGO(numCOGOs).ExTIN.numPoint).StationDec, COGO(numCOGOs).ExTIN.Point(COGO(numCOGOs).ExTIN.numPoint).StationStr)
                    COGO(numCOGOs).ExTIN.Point(COGO(numCOGOs).ExTIN.numPoint).Offset = ReadDbl(Buffer, 2, " ")
                    COGO(numCOGOs).ExTIN.Point(COGO(numCOGOs).ExTIN.numPoint).Elevation = ReadDbl(Buffer, 3, " ")
                    COGO(numCOGOs).ExTIN.numPoint += 1
                    Buffer = StreamReader1.ReadLine
                Loop Until Len(Buffer) <= 4
                FileStream1.Close()
                StreamReader1.Close()
                ' The design-surface file uses the same layout and end rule as the existing-ground
                ' file.
                Dim FileStream2 As New System.IO.FileStream(FileNameBase & ".RDS", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                Dim StreamReader2 As New System.IO.StreamReader(FileStream2)
                Buffer = StreamReader2.ReadLine
                Buffer = StreamReader2.ReadLine
                Buffer = StreamReader2.ReadLine
                Do
                    ReadStation(Buffer, 1, " ", COGO(numCOGOs).DsTIN.Point(COGO(numCOGOs).DsTIN.numPoint).Station, COGO(numCOGOs).DsTIN.Point(COGO(numCOGOs).DsTIN.numPoint).Station100,
                               COGO(numCOGOs).DsTIN.Point(COGO(numCOGOs).DsTIN.numPoint).StationDec, COGO(numCOGOs).DsTIN.Point(COGO(numCOGOs).DsTIN.numPoint).StationStr)
                    COGO(numCOGOs).DsTIN.Point(COGO(numCOGOs).DsTIN.numPoint).Offset = ReadDbl(Buffer, 2, " ")
                    COGO(numCOGOs).DsTIN.Point(COGO(numCOGOs).DsTIN.numPoint).Elevation = ReadDbl(Buffer, 3, " ")
                    COGO(numCOGOs).DsTIN.numPoint += 1
                    Buffer = StreamReader2.ReadLine
                Loop Until Len(Buffer) <= 4
                FileStream2.Close()
                StreamReader2.Close()

                ' Computes the end point of the last real segment, using the segment before it.
                ' The plan box then spans that point and the start point HSegment(0), with each
                ' axis ordered so that SWPoint holds the smaller value.
                GetEndPoint(COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment - 2), COGO(numCOGOs).HSegment(COGO(numCOGOs).numHSegment - 1), P2)
                If P2.X > COGO(numCOGOs).HSegment(0).East Then
                    COGO(numCOGOs).SWPoint.X = COGO(numCOGOs).HSegment(0).East
                    COGO(numCOGOs).NEPoint.X = P2.X
                Else
                    COGO(numCOGOs).SWPoint.X = P2.X
                    COGO(numCOGOs).NEPoint.X = COGO(numCOGOs).HSegment(0).East
                End If
                If P2.Y > COGO(numCOGOs).HSegment(0).North Then
                    COGO(numCOGOs).SWPoint.Y = COGO(numCOGOs).HSegment(0).North
                    COGO(numCOGOs).NEPoint.Y = P2.Y
                Else
                    COGO(numCOGOs).SWPoint.Y = P2.Y
                    COGO(numCOGOs).NEPoint.Y = COGO(numCOGOs).HSegment(0).North
                End If

                ' The existing and design TINs are built before CutFill, and the haul thresholds
                ' are copied onto the alignment before MassDiagram runs.
                CreateTINs(COGO(numCOGOs), "Existing")
                CreateTINs(COGO(numCOGOs), "Design")

                CutFill(COGO(numCOGOs))

                COGO(numCOGOs).SMThreshold = ShortMediumHaulThreshold
                COGO(numCOGOs).MLThreshold = MediumLongHaulThreshold

                MassDiagram(COGO(numCOGOs), False)

                ' Copying the alignment's box into the plot extents lets FitView size the view to
                ' this alignment.
                PlotMinPoint.X = COGO(numCOGOs).SWPoint.X
                PlotMinPoint.Y = COGO(numCOGOs).SWPoint.Y
                PlotMinPoint.Z = COGO(numCOGOs).SWPoint.Z

                PlotMaxPoint.X = COGO(numCOGOs).NEPoint.X
                PlotMaxPoint.Y = COGO(numCOGOs).NEPoint.Y
                PlotMaxPoint.Z = COGO(numCOGOs).NEPoint.Z
                FitView()
                picPlot.Refresh()
            Else
                ' Horizontal-only mode takes its mass-diagram data from a fixed CSV file instead
                ' of computing it from TINs.
                COGO(numCOGOs).SMThreshold = ShortMediumHaulThreshold
                COGO(numCOGOs).MLThreshold = MediumLongHaulThreshold

                Dim FileStream3 As New System.IO.FileStream("C:\ExpertSystem\HancockCountyMD.csv", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                Dim StreamReader3 As New System.IO.StreamReader(FileStream3)

                ' The first CSV line is the row count and sizes MassDiagram to exactly that many
                ' rows. Each following line holds UStation and cumulative volume, separated by a
                ' comma.
                COGO(numCOGOs).CutFillTIN.numRow = CInt(StreamReader3.ReadLine)
                ReDim COGO(numCOGOs).MassDiagram(COGO(numCOGOs).CutFillTIN.numRow - 1)

                For J1 = 0 To COGO(numCOGOs).CutFillTIN.numRow - 1
                    Buffer = StreamReader3.ReadLine
                    COGO(numCOGOs).MassDiagram(J1).UStation = ReadDbl(Buffer, 1, ",")
                    COGO(numCOGOs).MassDiagram(J1).CummVolume = ReadDbl(Buffer, 2, ",")
                Next J1
                MassDiagram(COGO(numCOGOs), True)
            End If
            numCOGOs += 1
        End If
    End Sub
    ''' <summary>
    ''' Zooms around the current view centre, then repaints.
    ''' </summary>
    Private Sub cmdZoomIn_Click(sender As System.Object, e As System.EventArgs) Handles cmdZoomIn.Click

        ZoomIn()
        picPlot.Refresh()

    End Sub
    ''' <summary>
    ''' Keeps the view centre fixed while scaling. Pict1.Width / (PlotScaleX / PlotScalePP) is the
    ''' visible width in scrollbar units, so IC is the scroll position plus half of it. For example,
    ''' Width 1000, ratio 2 and H 100 give a visible width of 500 and IC 350. With a ZoomMultiplier
    ''' of 2 the ratio becomes 4, the visible width 250, and H = 350 - 125 = 225.
    ''' </summary>
    Private Sub ZoomIn()

        Dim IC As Single, JC As Single, H As Single, V As Single

        H = HScrollBar1.Value
        V = VScrollBar1.Value

        IC = H + Pict1.Width / (PlotScaleX / PlotScalePP) / 2
        JC = V + Pict1.Height / (PlotScaleY / PlotScalePP) / 2

        PlotScaleX *= ZoomMultiplier
        PlotScaleY *= ZoomMultiplier
        MagFac *= ZoomMultiplier
        PlotScale *= ZoomMultiplier
        ' At a scale of 1 or less the whole image fits, so the scrollbar range is collapsed to 1.
        If PlotScaleX > 1 Then
            HScrollBar1.Maximum = Pict1.Width - Pict1.Width / (PlotScaleX / PlotScalePP) + HScrollBar1.LargeChange + 2
        Else
            HScrollBar1.Maximum = 1
        End If
        If PlotScaleY > 1 Then
            VScrollBar1.Maximum = Pict1.Height - Pict1.Height / (PlotScaleY / PlotScalePP) + HScrollBar1.LargeChange + 2
        Else
            VScrollBar1.Maximum = 1
        End If
        ' Re-centres on the saved centre. Negative positions are clamped to 0.
        H = IC - Pict1.Width / (PlotScaleX / PlotScalePP) / 2
        If H > 0 Then
            HScrollBar1.Value = H
        Else
            HScrollBar1.Value = 0
        End If
        V = JC - Pict1.Height / (PlotScaleY / PlotScalePP) / 2
        If V > 0 Then
            VScrollBar1.Value = V
        Else
            VScrollBar1.Value = 0
        End If

    End Sub
    Private Sub cmdZoomOut_Click(sender As System.Object, e As System.EventArgs) Handles cmdZoomOut.Click

        ZoomOut()
        picPlot.Refresh()

    End Sub
    ''' <summary>
    ''' The inverse of ZoomIn: all four scale factors are divided by ZoomMultiplier, and the same
    ''' centre-preserving arithmetic is used.
    ''' </summary>
    Private Sub ZoomOut()

        Dim IC As Single, JC As Single, H As Single, V As Single

        H = HScrollBar1.Value
        V = VScrollBar1.Value

        IC = H + Pict1.Width / (PlotScaleX / PlotScalePP) / 2
        JC = V + Pict1.Height / (PlotScaleY / PlotScalePP) / 2

        PlotScaleX /= ZoomMultiplier
        PlotScaleY /= ZoomMultiplier
        MagFac /= ZoomMultiplier
        PlotScale /= ZoomMultiplier
        ' A scrollbar range is set only when it would exceed 1. Otherwise scrolling is disabled
        ' with a maximum of 1.
        If PlotScaleX > 1 And Pict1.Width - Pict1.Width / (PlotScaleX / PlotScalePP) + HScrollBar1.LargeChange * 2 > 1 Then
            HScrollBar1.Maximum = Pict1.Width - Pict1.Width / (PlotScaleX / PlotScalePP) + HScrollBar1.LargeChange * 2
        Else
            HScrollBar1.Maximum = 1
        End If
        If PlotScaleY > 1 And Pict1.Height - Pict1.Height / (PlotScaleY / PlotScalePP) + HScrollBar1.LargeChange * 2 > 1 Then
            VScrollBar1.Maximum = Pict1.Height - Pict1.Height / (PlotScaleY / PlotScalePP) + HScrollBar1.LargeChange * 2
        Else
            VScrollBar1.Maximum = 1
        End If
        H = IC - Pict1.Width / (PlotScaleX / PlotScalePP) / 2
        ' The re-centred position is clamped to the range 0 to Maximum, since zooming out near an
        ' edge can push the centre outside that range.
        If H > 0 And H < HScrollBar1.Maximum Then
            HScrollBar1.Value = H
        Else
            If H <= 0 Then HScrollBar1.Value = 0
            If H > HScrollBar1.Maximum Then HScrollBar1.Value = HScrollBar1.Maximum
        End If
        V = JC - Pict1.Height / (PlotScaleY / PlotScalePP) / 2
        If V > 0 And V < VScrollBar1.Maximum Then
            VScrollBar1.Value = V
        Else
            If V <= 0 Then VScrollBar1.Value = 0
            If V > VScrollBar1.Maximum Then VScrollBar1.Value = VScrollBar1.Maximum
        End If

    End Sub
    ''' <summary>
    ''' Restores the fitted scale and repaints.
    ''' </summary>
    Private Sub cmdFitView_Click(sender As System.Object, e As System.EventArgs) Handles cmdFitView.Click

        FitView()
        picPlot.Refresh()

    End Sub
    ''' <summary>
    ''' Picks whichever picPlot dimension limits the fit. For example, a box of 800x600 with a
    ''' 10-pixel border and 1000x1000 extents gives 0.78 for width and 0.58 for height, so height
    ''' limits. PlotScaleX is then corrected by the aspect ratios of picPlot and Pict1.
    ''' </summary>
    Public Sub FitView()

        If PlotMaxPoint.X > PlotMinPoint.X And PlotMaxPoint.Y > PlotMinPoint.Y Then
            If (picPlot.Width - 2 * PlotBorderPixels) / (PlotMaxPoint.X - PlotMinPoint.X) > (picPlot.Height - 2 * PlotBorderPixels) / (PlotMaxPoint.Y - PlotMinPoint.Y) Then
                PlotScalePP = Pict1.Height / picPlot.Height
                PlotScaleY = Pict1.Height / picPlot.Height
                PlotScaleX = Pict1.Height / picPlot.Height * (picPlot.Height / picPlot.Width) / (Pict1.Height / Pict1.Width)
            Else
                PlotScalePP = Pict1.Width / picPlot.Width
                PlotScaleX = Pict1.Width / picPlot.Width
                PlotScaleY = Pict1.Width / picPlot.Width * (picPlot.Width / picPlot.Height) / (Pict1.Width / Pict1.Height)
            End If
        Else
            ' When the extents have no width or no height, the scales fall back to 1 and the
            ' division by zero is avoided.
            PlotScalePP = 1
            PlotScaleX = 1
            PlotScaleY = 1
        End If
        MagFac = 1
        ' When a map with a positive Scale is selected, PlotScale and PlotAngle come from that
        ' map. MagFac was just reset to 1, so PlotScale reduces to 1 / (Scale * PlotScalePP).
        If Not TCM427 Then
            If plotMaps(cmbPictFileName.SelectedIndex).Scale > 0 Then
                PlotScale = 1 / (plotMaps(cmbPictFileName.SelectedIndex).Scale * PlotScalePP / MagFac)
                PlotAngle = plotMaps(cmbPictFileName.SelectedIndex).Angle
            End If
        End If
        ' A scrollbar maximum of 1 turns scrolling off, because the fitted view shows the whole
        ' image.
        HScrollBar1.Maximum = 1
        VScrollBar1.Maximum = 1

    End Sub
    ''' <summary>
    ''' Pan mode is switched off first through its own click handler, so the mouse is free to draw
    ''' the zoom box.
    ''' </summary>
    Private Sub cmdBoxZoom_Click(sender As System.Object, e As System.EventArgs) Handles cmdZoomBox.Click

        Dim PMin As Point3D, PMax As Point3D
        If PanOn Then cmdPan.PerformClick()
        ZoomBoxFlag0 = True
        picPlot.Select()

        ' Pumps UI messages until both ZoomBoxFlag0 and ZoomBoxFlag1 are False. Only then are P0
        ' and P1 read as the box corners.
        Do
            My.Application.DoEvents()
        Loop While ZoomBoxFlag0 Or ZoomBoxFlag1

        ' Converts pixel corners to world coordinates around the current PlotCenter. Y is negated
        ' because screen Y grows downward, and the box midpoint becomes the new centre.
        PMin.X = (P0.X - picPlot.Width / 2) / PlotScale + PlotCenter.X
        PMax.X = (P1.X - picPlot.Width / 2) / PlotScale + PlotCenter.X
        PlotCenter.X = (PMin.X + PMax.X) / 2
        PMin.Y = (picPlot.Height / 2 - P0.Y) / PlotScale + PlotCenter.Y
        PMax.Y = (picPlot.Height / 2 - P1.Y) / PlotScale + PlotCenter.Y
        PlotCenter.Y = (PMin.Y + PMax.Y) / 2

        ' Fits the box's limiting side. For example, with a 800x600 box, a 10-pixel border and a
        ' 200x100-pixel selection, width gives 3.9 against 5.8 for height, so PlotScale = 780 /
        ' world width.
        If (picPlot.Width - 2 * PlotBorderPixels) / Math.Abs(P1.X - P0.X) > (picPlot.Height - 2 * PlotBorderPixels) / Math.Abs(P1.Y - P0.Y) Then
            PlotScale = (picPlot.Height - 2 * PlotBorderPixels) / Math.Abs(PMax.Y - PMin.Y)
        Else
            PlotScale = (picPlot.Width - 2 * PlotBorderPixels) / Math.Abs(PMax.X - PMin.X)
        End If
        picPlot.Refresh()

    End Sub
    ''' <summary>
    ''' Toggles pan mode and swaps the button image to show the state.
    ''' </summary>
    Private Sub cmdPan_Click(sender As System.Object, e As System.EventArgs) Handles cmdPan.Click

        PanOn = Not PanOn
        ' Disposes the previous image before replacing it, so each toggle frees the bitmap it no
        ' longer shows.
        If cmdPan.Image IsNot Nothing Then cmdPan.Image.Dispose()
        If PanOn Then
            cmdPan.Image = Image.FromFile("C:\ExpertSystem\Program\ExpertSystem\ExpertSystem\Resources\PanInverse.bmp")
        Else
            cmdPan.Image = Image.FromFile("C:\ExpertSystem\Program\ExpertSystem\ExpertSystem\Resources\Pan.bmp")
        End If

    End Sub
End Class
