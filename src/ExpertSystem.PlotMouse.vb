' Mouse handlers on picPlot drive several modes that share form-level flags and the points P0, P1
' and P2: a zoom box, panning, two-click calibration of a map picture against station and offset,
' a two-point scale pick, hit-testing of schedule bars and placing a crew activity on a map.
' MouseDown starts and finishes the two-click actions. MouseMove shows the pointer's coordinates
' and tracks the live corner or drag. MouseUp finishes a dragged zoom box or folds the pan shift
' into PlotCenter. Calibration fills a plotMaps entry with scale, rotation and origin, then sets
' PlotCenter, PlotScale and PlotAngle from it.
Imports System
Imports System.Drawing
Imports Microsoft.VisualBasic

Partial Public Class ExpertSystem
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns the selected crew activity's stations into an outline of points on the map whose
    ''' calibrated station range holds the activity, then shows that map.
    ''' </summary>
    Private Sub picPlot_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picPlot.MouseDoubleClick
        ' Needs both an activity and one of its crew activities selected; otherwise the
        ' double-click does nothing.
        If SelectedActivity >= 0 And SelectedCrewActivity >= 0 Then
            'Assign selected activity location
            Dim Point1 As Point
            Dim Station As PointXD = Nothing
            Dim index As Integer
            ' Sta is the station used to pick a map. With A=100 and B=200, Sta is 150; adding
            ' C=300 and D=500 averages 150 with 400, giving 275.
            Dim Sta As Double
            'Find optimum station (midpoint)
            If Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationB > 0.0 Then
                Sta = (Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationA + Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationB) / 2.0
            Else
                Sta = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationA
            End If
            If Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationC <> 0.0 Then
                Sta = Sta + (Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationC + Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationD) / 2.0
                Sta = Sta / 2.0
            End If
            ' The range test is half-open, from Point1 inclusive to Point2 exclusive. The loop
            ' does not exit on a match, so if ranges overlap the last matching map wins; if none
            ' match, DrawingNo and polyPts are left as they were.
            For index = 0 To numMaps - 1
                If Sta >= plotMaps(index).Point1.Station And Sta < plotMaps(index).Point2.Station Then
                    Plan.crewActivity(SelectedActivity, SelectedCrewActivity).DrawingNo = index
                    Plan.crewActivity(SelectedActivity, SelectedCrewActivity).numPolyPts = 4
                    ' ReDim without Preserve drops any earlier outline and leaves four empty
                    ' points.
                    ReDim Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(3)
                    'convert points from station,offset to planpt.x, planpt.y
                    If Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationB > 0.0 Then
                        ' The A-B outline runs A and B at offset 50, then B and A at offset -50,
                        ' so the four points go round the rectangle in order.
                        Station.Station = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationA
                        Station.Offset = 50.0
                        StationOffsetToPlan(index, Station, Point1)
                        Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(0).X = Point1.X
                        Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(0).Y = Point1.Y

                        Station.Station = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationB
                        Station.Offset = 50.0
                        StationOffsetToPlan(index, Station, Point1)
                        Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(1).X = Point1.X
                        Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(1).Y = Point1.Y

                        Station.Station = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationB
                        Station.Offset = -50.0
                        StationOffsetToPlan(index, Station, Point1)
                        Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(2).X = Point1.X
                        Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(2).Y = Point1.Y

                        Station.Station = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationA
                        Station.Offset = -50.0
                        StationOffsetToPlan(index, Station, Point1)
                        Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(3).X = Point1.X
                        Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(3).Y = Point1.Y

                        If Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationC <> 0.0 Then
                            ' With a C station the array grows to ten points. Point 4 returns to
                            ' point 0 to close the A-B outline, points 5 to 8 trace the C-D
                            ' rectangle the same way, and point 9 returns to point 5 to close it.
                            Plan.crewActivity(SelectedActivity, SelectedCrewActivity).numPolyPts = 10
                            ReDim Preserve Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(9)
                            'add reverse 
                            Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(4).X = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(0).X
                            Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(4).Y = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(0).Y

                            Station.Station = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationC
                            Station.Offset = 50.0
                            StationOffsetToPlan(index, Station, Point1)
                            Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(5).X = Point1.X
                            Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(5).Y = Point1.Y

                            Station.Station = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationD
                            Station.Offset = 50.0
                            StationOffsetToPlan(index, Station, Point1)
                            Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(6).X = Point1.X
                            Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(6).Y = Point1.Y

                            Station.Station = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationD
                            Station.Offset = -50.0
                            StationOffsetToPlan(index, Station, Point1)
                            Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(7).X = Point1.X
                            Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(7).Y = Point1.Y

                            Station.Station = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationC
                            Station.Offset = -50.0
                            StationOffsetToPlan(index, Station, Point1)
                            Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(8).X = Point1.X
                            Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(8).Y = Point1.Y
                            'add repeat first
                            Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(9).X = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(5).X
                            Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(9).Y = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(5).Y
                        End If
                    Else
                        ' Sta becomes StationA here, so maps later in the loop are tested against
                        ' StationA rather than the station picked above.
                        Sta = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationA
                        ' A start station alone gives the A-B outline with B at A: a line across
                        ' the road at station A, from offset 50 to -50.
                        For k As Integer = 0 To 3
                            Station.Station = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).StationA
                            Station.Offset = If(k < 2, 50.0, -50.0)
                            StationOffsetToPlan(index, Station, Point1)
                            Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(k).X = Point1.X
                            Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(k).Y = Point1.Y
                        Next
                    End If
                End If
            Next
            ' Going through -1 first makes the combo register a change even when DrawingNo equals
            ' the index already selected.
            cmbPictFileName.SelectedIndex = -1
            cmbPictFileName.SelectedIndex = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).DrawingNo
        End If
    End Sub
    ''' <summary>
    ''' Handles the press of each two-click action: the zoom-box corners, the pan anchor, the two
    ''' calibration points of the selected picture and the two scale points.
    ''' </summary>
    Private Sub picPlot_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picPlot.MouseDown
        Dim index As Integer
        'sort diagnol corners
        If ZoomBoxFlag1 Then
            ' A pending second corner is closed by this click and the corners are put in order.
            P1.X = e.X
            P1.Y = e.Y
            SortCorners(P0, P1)
            ZoomBoxFlag1 = False
        End If
        'start corner of zoom box
        If ZoomBoxFlag0 Then
            ' This block comes after the ZoomBoxFlag1 block, so the click that sets ZoomBoxFlag1
            ' here is not also taken as the closing corner.
            P0.X = e.X
            P0.Y = e.Y
            ZoomBoxFlag1 = True
            ZoomBoxFlag0 = False
        End If

        ' Panning starts from a zero shift, with P0 anchored at the press point for MouseMove to
        ' measure the drag from.
        If PanOn Then
            PlotShift.X = 0.0
            PlotShift.Y = 0.0
            P1.X = 0
            P1.Y = 0

            P0.X = e.X
            P0.Y = e.Y
        End If

        ' Calibration takes two clicks. Each click ties an image pixel to the station and offset
        ' typed in the text boxes, which must hold numbers.
        If mapPlot And Not (IsNumeric(txtStation100.Text) And IsNumeric(txtStationDec.Text) And IsNumeric(txtOffset.Text)) Then
            MsgBox("Enter the station and offset as numbers, then click the point again.", , "Calibration")
        ElseIf mapPlot Then
            Dim Dist As Double
            ' Calibration writes to the picture selected in cmbPictFileName, so one must be
            ' selected.
            index = cmbPictFileName.SelectedIndex
            If MapP1 Then
                'map pt1
                ScreenToPlan(e.X, e.Y, plotMaps(index).P1)
                plotMaps(index).Point1.Station100 = CLng(txtStation100.Text)
                plotMaps(index).Point1.StationDec = CDbl(txtStationDec.Text)
                ' The station is hundreds times 100 plus the decimal part: 12 and 34.5 give
                ' 1234.5.
                plotMaps(index).Point1.Station = plotMaps(index).Point1.Station100 * 100.0 + plotMaps(index).Point1.StationDec
                plotMaps(index).Point1.Offset = CDbl(txtOffset.Text)
                ' The station and offset become easting and northing along the first alignment,
                ' COGO(0), whatever alignment is active; the distance output is not used.
                Call FromStaOffCoords(COGO(0), plotMaps(index).Point1.Station, plotMaps(index).Point1.Offset, plotMaps(index).Point1.Easting, plotMaps(index).Point1.Northing, Dist)
                ' The next calibration click goes to the second point.
                MapP1 = False
                cmdMap.Text = "Sel 2"
            Else
                'map pt2
                ScreenToPlan(e.X, e.Y, plotMaps(index).P2)
                plotMaps(index).Point2.Station100 = CLng(txtStation100.Text)
                plotMaps(index).Point2.StationDec = CDbl(txtStationDec.Text)
                plotMaps(index).Point2.Station = plotMaps(index).Point2.Station100 * 100.0 + plotMaps(index).Point2.StationDec
                plotMaps(index).Point2.Offset = CDbl(txtOffset.Text)
                Call FromStaOffCoords(COGO(0), plotMaps(index).Point2.Station, plotMaps(index).Point2.Offset, plotMaps(index).Point2.Easting, plotMaps(index).Point2.Northing, Dist)
                ' The second point ends calibration mode and derives the mapping from the two
                ' point pairs.
                mapPlot = False
                cmdMap.Text = "Map"
                'create initial screen image scale
                plotMaps(index).Width = Pict1.Width
                plotMaps(index).Height = Pict1.Height
                ' Scale is ground distance per image pixel: points 100 units apart on the ground
                ' and 200 pixels apart give 0.5. If both clicks hit the same pixel, the pixel
                ' distance is zero and the double division gives infinity or NaN rather than an
                ' error.
                plotMaps(index).Scale = CSng(Math.Sqrt((plotMaps(index).Point2.Easting - plotMaps(index).Point1.Easting) ^ 2.0 + (plotMaps(index).Point2.Northing - plotMaps(index).Point1.Northing) ^ 2.0) / Math.Sqrt((plotMaps(index).P2.X - plotMaps(index).P1.X) ^ 2.0 + (plotMaps(index).P2.Y - plotMaps(index).P1.Y) ^ 2.0))
                ' Angle is the ground bearing from point 1 to point 2 minus the image bearing. The
                ' image Y difference is reversed because image Y grows downward while northing
                ' grows upward.
                plotMaps(index).Angle = CSng(Math.Atan2(plotMaps(index).Point2.Northing - plotMaps(index).Point1.Northing, plotMaps(index).Point2.Easting - plotMaps(index).Point1.Easting) - Math.Atan2(plotMaps(index).P1.Y - plotMaps(index).P2.Y, plotMaps(index).P2.X - plotMaps(index).P1.X))
                Dim Rad As Double
                ' Rad is the ground length of the image vector from point 1 to the image point at
                ' x 0 and y Height.
                Rad = Math.Sqrt((plotMaps(index).P1.X) ^ 2.0 + (plotMaps(index).Height - plotMaps(index).P1.Y) ^ 2.0) * plotMaps(index).Scale
                ' X0 and Y0 are the ground coordinates of that image point, found by turning the
                ' vector's image bearing by Angle and adding it to point 1.
                plotMaps(index).X0 = CSng(plotMaps(index).Point1.Easting + Rad * Math.Cos(Math.Atan2(plotMaps(index).P1.Y - plotMaps(index).Height, 0 - plotMaps(index).P1.X) + plotMaps(index).Angle))
                plotMaps(index).Y0 = CSng(plotMaps(index).Point1.Northing + Rad * Math.Sin(Math.Atan2(plotMaps(index).P1.Y - plotMaps(index).Height, 0 - plotMaps(index).P1.X) + plotMaps(index).Angle))

                ' The ground point under the centre of picPlot becomes the new plot centre.
                Call ScreenToStatePlane(index, CLng(picPlot.Width / 2.0), CLng(picPlot.Height / 2.0), PlotCenter)
                PlotScale = 1.0 / (plotMaps(index).Scale * PlotScalePP / MagFac)
                PlotAngle = plotMaps(index).Angle
                SavePictureMaps()
            End If
        End If

        ' The scale pick steps through the button text: Sel 1, then Sel 2, then Dist.
        If TCM427 Then
            ' Sel 2 is tested before Sel 1, so the click that changes Sel 1 to Sel 2 is not also
            ' taken as the second point.
            If cmdScale.Text = "Sel 2" Then
                ScreenToPlan(e.X, e.Y, P2)
                cmdScale.Text = "Dist"
                cmdScale.Enabled = True
                txtDist.Visible = True
            End If
            If cmdScale.Text = "Sel 1" Then
                ScreenToPlan(e.X, e.Y, P1)
                cmdScale.Text = "Sel 2"
            End If
        End If
    End Sub
    ''' <summary>
    ''' On each move, shows the pointer's position and tracks whichever live action is on: the zoom
    ''' corner, the pan drag, the schedule bar under the pointer and the second scale point.
    ''' </summary>
    Private Sub picPlot_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picPlot.MouseMove
        Dim Station, Offset As Double
        Dim MousePt As Point3D
        Dim i As Integer
        Dim x1, x2, y1, y2 As Integer

        ' Coordinates are shown only once a plot scale exists and no calibration is running.
        If PlotScale <> 0.0 And mapPlot = False Then
            ' PlotCenter is recomputed from the selected picture on every move before the pointer
            ' is converted.
            Call ScreenToStatePlane(cmbPictFileName.SelectedIndex, CLng(picPlot.Width / 2.0), CLng(picPlot.Height / 2.0), PlotCenter)
            Call FromPlotCoords(e.X, e.Y, MousePt.X, MousePt.Y)
            Call ToStaOffCoords(COGO(activeCOGO), MousePt.X, MousePt.Y, Station, Offset)
            ' Mid on the number takes at most the first 10 characters of its text form.
            txtNorthing.Text = Mid(MousePt.Y, 1, 10)
            txtEasting.Text = Mid(MousePt.X, 1, 10)
            If COGO(activeCOGO).Units = "FEET" Then
                ' In feet the station splits into hundreds and remainder: 1234.5678 gives 12 and
                ' 34.56.
                txtStation100.Text = Math.Floor(Station / 100.0)
                txtStationDec.Text = Mid(Station - Math.Floor(Station / 100.0) * 100.0, 1, 5)
                ' A one-digit remainder is padded to two digits: 5.678 shows as 05.67.
                If Mid(txtStationDec.Text, 2, 1) = "." Then
                    txtStationDec.Text = "0" & Mid(txtStationDec.Text, 1, 4)
                End If
            End If
            If COGO(activeCOGO).Units = "METERS" Then
                ' In meters the split is by thousands, with the remainder cut to 6 characters.
                txtStation100.Text = Math.Floor(Station / 1000.0)
                txtStationDec.Text = Mid(Station - Math.Floor(Station / 1000.0) * 1000.0, 1, 6)
                ' Remainders are padded to three digits before the point: 45.123 becomes 045.1 and
                ' 5.1234 becomes 005.12. After the first pad the second character is a digit, so
                ' only one rule applies.
                If Mid(txtStationDec.Text, 3, 1) = "." Then
                    txtStationDec.Text = "0" & Mid(txtStationDec.Text, 1, 4)
                End If
                If Mid(txtStationDec.Text, 2, 1) = "." Then
                    txtStationDec.Text = "00" & Mid(txtStationDec.Text, 1, 4)
                End If
            End If
            txtOffset.Text = Mid(Offset, 1, 6)
            ' Each box is repainted at once so the values keep up with the pointer.
            txtNorthing.Refresh()
            txtEasting.Refresh()
            txtElevation.Refresh()
            txtStation100.Refresh()
            txtStationDec.Refresh()
            txtOffset.Refresh()
        End If

        'update location of second diagnal corner of zoom box
        If ZoomBoxFlag1 Then
            ' The loose corner follows the pointer and picPlot is repainted with it.
            P1.X = e.X
            P1.Y = e.Y
            picPlot.Refresh()
        End If

        'update viwe in pan mode
        If MoveViewFlag Then
            P1.X = e.X
            P1.Y = e.Y
            ' The drag in pixels is divided by PlotScale to get plot units: 50 pixels at a
            ' PlotScale of 2 is a shift of 25.
            PlotShift.X = (P1.X - P0.X) / PlotScale
            PlotShift.Y = (P1.Y - P0.Y) / PlotScale
            picPlot.Refresh()
        End If

        If Schedule Then
            P1.X = e.X
            P1.Y = e.Y
            ' Both selections are cleared on every move and set again only when the pointer is
            ' inside an activity bar.
            SelectedActivity = -1
            SelectedCrewActivity = -1
            For i = 0 To Plan.numActivity - 1
                ' A bar spans days ES to EF past the scrolled-off days, inset 1 pixel left and
                ' right. With leftCorner 100, ES 3, scroll value 1 and colDayWidth 20, x1 is 141.
                x1 = Plan.leftCorner + (Plan.Activity(i).ES - HScrollBar1.Value) * Plan.colDayWidth + 1
                x2 = Plan.leftCorner + (Plan.Activity(i).EF - HScrollBar1.Value) * Plan.colDayWidth - 1
                y1 = Plan.topCorner + i * Plan.rowActivityHeight + 2
                y2 = Plan.topCorner + (i + 1) * Plan.rowActivityHeight - 2
                ' Rows are 2 pixels inset and the bounds are strict, so at most one activity can
                ' match.
                If x1 < P1.X And P1.X < x2 And y1 < P1.Y And P1.Y < y2 Then
                    SelectedActivity = i
                    picPlot.Refresh()
                End If
            Next
        End If

        If TCM427 Then
            ' Until the second scale click, P2 follows the pointer in screen pixels; MouseDown
            ' then stores it through ScreenToPlan.
            If cmdScale.Text = "Sel 2" Then
                P2.X = e.X
                P2.Y = e.Y
                picPlot.Refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finishes a zoom box drawn by dragging and applies an ended pan to the plot centre.
    ''' </summary>
    Private Sub picPlot_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picPlot.MouseUp
        'reset screen center in pan mode
        If ZoomBoxFlag1 Then
            P1.X = e.X
            P1.Y = e.Y
            ' A release more than 5 pixels from the press, in either direction, finishes the box
            ' as a drag. A smaller move leaves ZoomBoxFlag1 set, so the next MouseDown closes the
            ' box as a second click.
            If Math.Abs(P1.X - P0.X) > 5 Or Math.Abs(P1.Y - P0.Y) > 5 Then
                SortCorners(P0, P1)
                ZoomBoxFlag1 = False
            End If
        End If

        If MoveViewFlag Then
            MoveViewFlag = False

            ' Y is added rather than subtracted because screen Y grows downward while plot Y grows
            ' upward.
            PlotCenter.X = PlotCenter.X - PlotShift.X
            PlotCenter.Y = PlotCenter.Y + PlotShift.Y

            PlotShift.X = 0.0
            PlotShift.Y = 0.0

        End If
    End Sub

End Class
