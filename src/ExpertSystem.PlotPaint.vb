' Paints the picPlot surface, choosing what to draw from form-level flags: a rubber-band zoom box,
' a reference plot of alignments, TIN surfaces and mass sections that runs only when showReference
' is set, a day-by-day schedule chart, a scaled plan image, and a tiered work-type hierarchy.
' World geometry goes through ToPlotCoords. The schedule and hierarchy place cells from Plan
' layout fields offset by HScrollBar1 and VScrollBar1. The paint also writes shared state: with
' CashFlow it rebuilds PlotPlan.DailyResource and clears ShowKey, and it defaults
' SProj.CalendarType when that is blank. The pen, font, format and brushes built at the top are
' disposed at the end.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Printing
Imports System.Drawing.Drawing2D 'Allows Constraint Hatch Style

Partial Public Class ExpertSystem
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Each block below draws onto the same e.Graphics in turn, so a later block paints over an
    ''' earlier one wherever their areas overlap.
    ''' </summary>
    Private Sub picPlot_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picPlot.Paint
        ' These are pixel scratch coordinates shared by every block. Several steps deliberately
        ' read a pair left by an earlier step, so reordering assignments can silently move lines.
        Dim x1, x2, x3, x4, y1, y2, y3, y4 As Integer
        Dim brushIdx, constraintIdx As Integer
        Dim labelFormat As System.Drawing.StringFormat
        Dim redBrush, greenBrush, yellowBrush, orangeBrush, greyBrush, blueBrush, blackBrush, beigeBrush, goldBrush As System.Drawing.Drawing2D.HatchBrush
        Dim navyBrush, ochreBrush, mauveBrush, lavenderBrush, rustBrush, maroonBrush, taupeBrush, crimsonBrush As System.Drawing.Drawing2D.HatchBrush
        Dim zoomRect As System.Drawing.Rectangle
        Dim endPoint As Point3D
        Dim bearing As Double
        Dim basePoint, leftPoint, rightPoint As Point3D
        ' idx is also passed to DrawString as idx + 1, which Option Strict Off turns into text.
        Dim idx, subIdx As Long
        ' An upper bound of 16 gives 17 slots, matching numBrushes and the disposal loop at the
        ' end.
        Dim patternBrush(16), constraintBrush(16) As System.Drawing.Drawing2D.HatchBrush
        Dim labelFont As Font
        Dim linePen(16) As Pen
        Dim redPen As Pen
        Dim numBrushes As Integer
        ' The reference block is drawn only when this local is set to True here; nothing else in
        ' the method changes it.
        Dim showReference As Boolean = False

        redPen = New Pen(Color.Red, 2)
        labelFont = New Font("Microsoft Sans Serif", 16.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        labelFormat = New System.Drawing.StringFormat(System.Drawing.StringFormatFlags.NoClip)
        ' This is the modulus used to turn a constraint index into a constraintBrush slot. It must
        ' equal the number of slots in constraintBrush.
        numBrushes = 17

        ' These are shared stock pens, not new objects, which is why the disposal loop at the end
        ' leaves them alone.
        linePen(0) = Pens.Black : linePen(1) = Pens.Green : linePen(2) = Pens.Blue : linePen(3) = Pens.Cyan : linePen(4) = Pens.Red : linePen(5) = Pens.Magenta : linePen(6) = Pens.Purple
        linePen(7) = Pens.DarkGray : linePen(8) = Pens.Gray : linePen(9) = Pens.LightBlue : linePen(10) = Pens.LightGreen : linePen(11) = Pens.LightCyan : linePen(12) = Pens.Pink
        linePen(13) = Pens.LightSalmon : linePen(14) = Pens.LightYellow : linePen(15) = Pens.DarkGreen : linePen(16) = Pens.Cornsilk

        ' In colour mode each pattern brush is a Percent90 hatch whose fore and back colours are
        ' equal, so it fills solid. In monochrome the brushes are red-on-white hatches told apart
        ' by pattern. Every slot must be filled in both branches, because the end of the method
        ' disposes all 17.
        If MonoChrome = False Then
            patternBrush(0) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.Black, Color.Black)
            patternBrush(1) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.Green, Color.Green)
            patternBrush(2) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.Blue, Color.Blue)
            patternBrush(3) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.Cyan, Color.Cyan)
            patternBrush(4) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.Red, Color.Red)
            patternBrush(5) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.Magenta, Color.Magenta)
            patternBrush(6) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.Purple, Color.Purple)
            patternBrush(7) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.DarkGray, Color.DarkGray)
            patternBrush(8) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.Gray, Color.Gray)
            patternBrush(9) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.LightBlue, Color.LightBlue)
            patternBrush(10) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.LightGreen, Color.LightGreen)
            patternBrush(11) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.LightCyan, Color.LightCyan)
            patternBrush(12) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.Pink, Color.Pink)
            patternBrush(13) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.LightSalmon, Color.LightSalmon)
            patternBrush(14) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.LightYellow, Color.LightYellow)
            patternBrush(15) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.DarkGreen, Color.DarkGreen)
            patternBrush(16) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.Cornsilk, Color.Cornsilk)
        Else
            patternBrush(0) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.BackwardDiagonal, Color.Red, Color.White)
            patternBrush(1) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Cross, Color.Red, Color.White)
            patternBrush(2) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.DarkDownwardDiagonal, Color.Red, Color.White)
            patternBrush(3) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.DarkUpwardDiagonal, Color.Red, Color.White)
            patternBrush(4) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.DarkVertical, Color.Red, Color.White)
            patternBrush(5) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.DashedDownwardDiagonal, Color.Red, Color.White)
            patternBrush(6) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent25, Color.Red, Color.White)
            patternBrush(7) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.LargeCheckerBoard, Color.Red, Color.White)
            patternBrush(8) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Plaid, Color.Red, Color.White)
            patternBrush(9) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.DarkDownwardDiagonal, Color.Red, Color.White)
            patternBrush(10) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Cross, Color.Red, Color.White)
            patternBrush(11) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Trellis, Color.Red, Color.White)
            patternBrush(12) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Horizontal, Color.Red, Color.White)
            patternBrush(13) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Horizontal, Color.Red, Color.White)
            patternBrush(14) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Horizontal, Color.Red, Color.White)
            patternBrush(15) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Horizontal, Color.Red, Color.White)
            patternBrush(16) = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Horizontal, Color.Red, Color.White)
        End If
        ' The constraintBrush table is built the same way in both modes. Cells pick slot
        ' (ConstraintType + 3) mod 17, and slot 2 (yellow) is the colour-mode working-day fill.
        ' For example, ConstraintType 0 gives 3, the orange brush, and ConstraintType 14 gives 17
        ' mod 17 = 0, the red brush.
        redBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(209, 40, 46), Color.FromArgb(209, 40, 46))
        ' Each named brush is the same object as its array slot, so disposing the array at the end
        ' also releases the named variable.
        constraintBrush(0) = redBrush
        greenBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(83, 167, 93), Color.FromArgb(83, 167, 93))
        constraintBrush(1) = greenBrush
        yellowBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(245, 194, 1), Color.FromArgb(245, 194, 1))
        constraintBrush(2) = yellowBrush
        orangeBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(220, 89, 36), Color.FromArgb(229, 89, 36))
        constraintBrush(3) = orangeBrush
        greyBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(122, 122, 122), Color.FromArgb(122, 122, 122))
        constraintBrush(4) = greyBrush
        blueBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(82, 109, 176), Color.FromArgb(82, 109, 176))
        constraintBrush(5) = blueBrush
        blackBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(0, 0, 0), Color.FromArgb(0, 0, 0))
        constraintBrush(6) = blackBrush
        beigeBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(200, 200, 177), Color.FromArgb(200, 200, 177))
        constraintBrush(7) = beigeBrush
        goldBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(204, 153, 0), Color.FromArgb(204, 153, 0))
        constraintBrush(8) = goldBrush

        navyBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(0, 51, 102), Color.FromArgb(0, 51, 102))
        constraintBrush(9) = navyBrush
        ochreBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(153, 114, 0), Color.FromArgb(153, 114, 0))
        constraintBrush(10) = ochreBrush
        mauveBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(137, 109, 122), Color.FromArgb(137, 109, 122))
        constraintBrush(11) = mauveBrush
        lavenderBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(151, 167, 207), Color.FromArgb(151, 167, 207))
        constraintBrush(12) = lavenderBrush
        rustBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(165, 66, 26), Color.FromArgb(165, 66, 26))
        constraintBrush(13) = rustBrush
        maroonBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(104, 19, 23), Color.FromArgb(104, 19, 23))
        constraintBrush(14) = maroonBrush
        taupeBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(140, 123, 112), Color.FromArgb(140, 123, 112))
        constraintBrush(15) = taupeBrush
        ' The last slot uses the same colour values as slot 0.
        crimsonBrush = New System.Drawing.Drawing2D.HatchBrush(HatchStyle.Percent90, Color.FromArgb(209, 40, 46), Color.FromArgb(209, 40, 46))
        constraintBrush(16) = crimsonBrush

        ' P0 and P1 are the drag corners in either order, so each axis is normalised to a left/top
        ' origin with a positive size. For example, P0 = (50, 80) and P1 = (20, 100) give X = 20,
        ' Width = 30, Y = 80, Height = 20.
        If ZoomBoxFlag1 Then
            If P0.X < P1.X Then
                zoomRect.X = P0.X : zoomRect.Width = P1.X - P0.X
            Else
                zoomRect.X = P1.X : zoomRect.Width = P0.X - P1.X
            End If
            If P0.Y < P1.Y Then
                zoomRect.Y = P0.Y : zoomRect.Height = P1.Y - P0.Y
            Else
                zoomRect.Y = P1.Y : zoomRect.Height = P0.Y - P1.Y
            End If
            e.Graphics.DrawRectangle(redPen, zoomRect)
        End If

        ' Reference drawing in world coordinates: each alignment's horizontal segments, its two
        ' TIN surfaces, and its mass-section markers, all mapped to pixels by ToPlotCoords.
        If showReference Then
            'DESIGN BY SPAN: DRAW Reference Test Spans
            Dim arcPoints As Integer
            Dim cogoIdx As Integer
            Dim arcPts() As Point3D
            ' An arc is drawn as a polyline through arcPoints + 1 points, indices 0 to 100.
            arcPoints = 100

            For cogoIdx = 0 To numCOGOs - 1
                For idx = 0 To COGO(cogoIdx).numHSegment - 1
                    ' A non-ARC segment is one straight line, from its stored East/North start to
                    ' the end point that GetEndPoint computes from the same segment.
                    If COGO(cogoIdx).HSegment(idx).Latitude <> "ARC" Then
                        Call GetEndPoint(COGO(cogoIdx).HSegment(idx), COGO(cogoIdx).HSegment(idx), endPoint)
                        Call ToPlotCoords(COGO(cogoIdx).HSegment(idx).East, COGO(cogoIdx).HSegment(idx).North, x2, y2)
                        Call ToPlotCoords(endPoint.X, endPoint.Y, x3, y3)
                        e.Graphics.DrawLine(linePen(0), x2, y2, x3, y3)
                    Else
                        ' GetArcPoints is given the previous segment as well as this one, so an
                        ' ARC entry needs idx of 1 or more.
                        ReDim arcPts(arcPoints)
                        Call GetArcPoints(COGO(cogoIdx).HSegment(idx - 1), COGO(cogoIdx).HSegment(idx), arcPoints, arcPts)

                        ' The first point seeds x2,y2. Each later point is joined to the one
                        ' before it, and that end then becomes the next start.
                        Call ToPlotCoords(arcPts(0).X, arcPts(0).Y, x2, y2)
                        For subIdx = 1 To arcPoints
                            Call ToPlotCoords(arcPts(subIdx).X, arcPts(subIdx).Y, x3, y3)
                            e.Graphics.DrawLine(linePen(0), x2, y2, x3, y3)
                            x2 = x3 : y2 = y3
                        Next
                    End If
                Next

                ' TIN vertices are marked with 2-pixel circles centred on the point: ExTIN in
                ' black, DsTIN in red.
                For idx = 0 To COGO(cogoIdx).ExTIN.numPoint - 1
                    Call ToPlotCoords(COGO(cogoIdx).ExTIN.Point(idx).Easting, COGO(cogoIdx).ExTIN.Point(idx).Northing, x2, y2)
                    e.Graphics.DrawEllipse(linePen(0), x2 - 1, y2 - 1, 2, 2)
                Next
                For idx = 0 To COGO(cogoIdx).DsTIN.numPoint - 1
                    Call ToPlotCoords(COGO(cogoIdx).DsTIN.Point(idx).Easting, COGO(cogoIdx).DsTIN.Point(idx).Northing, x2, y2)
                    e.Graphics.DrawEllipse(linePen(4), x2 - 1, y2 - 1, 2, 2)
                Next

                ' Tri(k, idx) holds the point index of vertex k of triangle idx. Each triangle is
                ' outlined edge by edge: ExTIN in cyan, DsTIN in magenta below.
                For idx = 0 To COGO(cogoIdx).ExTIN.numTri - 1
                    Call ToPlotCoords(COGO(cogoIdx).ExTIN.Point(COGO(cogoIdx).ExTIN.Tri(0, idx)).Easting, COGO(cogoIdx).ExTIN.Point(COGO(cogoIdx).ExTIN.Tri(0, idx)).Northing, x1, y1)
                    Call ToPlotCoords(COGO(cogoIdx).ExTIN.Point(COGO(cogoIdx).ExTIN.Tri(1, idx)).Easting, COGO(cogoIdx).ExTIN.Point(COGO(cogoIdx).ExTIN.Tri(1, idx)).Northing, x2, y2)
                    Call ToPlotCoords(COGO(cogoIdx).ExTIN.Point(COGO(cogoIdx).ExTIN.Tri(2, idx)).Easting, COGO(cogoIdx).ExTIN.Point(COGO(cogoIdx).ExTIN.Tri(2, idx)).Northing, x3, y3)
                    e.Graphics.DrawLine(linePen(3), x1, y1, x2, y2)
                    e.Graphics.DrawLine(linePen(3), x2, y2, x3, y3)
                    e.Graphics.DrawLine(linePen(3), x3, y3, x1, y1)
                Next
                For idx = 0 To COGO(cogoIdx).DsTIN.numTri - 1
                    Call ToPlotCoords(COGO(cogoIdx).DsTIN.Point(COGO(cogoIdx).DsTIN.Tri(0, idx)).Easting, COGO(cogoIdx).DsTIN.Point(COGO(cogoIdx).DsTIN.Tri(0, idx)).Northing, x1, y1)
                    Call ToPlotCoords(COGO(cogoIdx).DsTIN.Point(COGO(cogoIdx).DsTIN.Tri(1, idx)).Easting, COGO(cogoIdx).DsTIN.Point(COGO(cogoIdx).DsTIN.Tri(1, idx)).Northing, x2, y2)
                    Call ToPlotCoords(COGO(cogoIdx).DsTIN.Point(COGO(cogoIdx).DsTIN.Tri(2, idx)).Easting, COGO(cogoIdx).DsTIN.Point(COGO(cogoIdx).DsTIN.Tri(2, idx)).Northing, x3, y3)
                    e.Graphics.DrawLine(linePen(5), x1, y1, x2, y2)
                    e.Graphics.DrawLine(linePen(5), x2, y2, x3, y3)
                    e.Graphics.DrawLine(linePen(5), x3, y3, x1, y1)
                Next

                ' Mass sections are drawn as station ticks plus wedge shapes whose apex carries
                ' the 1-based section number. Other Type values draw nothing.
                For idx = 0 To COGO(cogoIdx).numMassSection - 1
                    Select Case COGO(cogoIdx).MassSection(idx).Type
                        Case "Peak", "Borrow", "Waste"
                            ' FromStaOffCoords returns the alignment point at the station, at zero
                            ' offset, together with a bearing. The tick runs 400 world units each
                            ' way along (cos bearing, sin bearing). The left end is kept in x1,y1
                            ' for the wedge below.
                            Call FromStaOffCoords(COGO(cogoIdx), COGO(cogoIdx).MassSection(idx).Sta1, 0, basePoint.X, basePoint.Y, bearing)
                            leftPoint.X = basePoint.X - (400 * Math.Cos(bearing))
                            leftPoint.Y = basePoint.Y - (400 * Math.Sin(bearing))
                            rightPoint.X = basePoint.X + (400 * Math.Cos(bearing))
                            rightPoint.Y = basePoint.Y + (400 * Math.Sin(bearing))
                            Call ToPlotCoords(leftPoint.X, leftPoint.Y, x1, y1)
                            Call ToPlotCoords(rightPoint.X, rightPoint.Y, x2, y2)
                            e.Graphics.DrawLine(linePen(0), x1, y1, x2, y2)

                            Call FromStaOffCoords(COGO(cogoIdx), COGO(cogoIdx).MassSection(idx).Sta2, 0, basePoint.X, basePoint.Y, bearing)
                            leftPoint.X = basePoint.X - (400 * Math.Cos(bearing))
                            leftPoint.Y = basePoint.Y - (400 * Math.Sin(bearing))
                            rightPoint.X = basePoint.X + (400 * Math.Cos(bearing))
                            rightPoint.Y = basePoint.Y + (400 * Math.Sin(bearing))
                            ' Here the left end goes to x4,y4 and the right end to x3,y3, so the
                            ' Sta1 left end in x1,y1 survives until the apex lines.
                            Call ToPlotCoords(leftPoint.X, leftPoint.Y, x4, y4)
                            Call ToPlotCoords(rightPoint.X, rightPoint.Y, x3, y3)
                            e.Graphics.DrawLine(linePen(0), x4, y4, x3, y3)

                            ' The apex sits 800 units to the left at the midpoint station. Lines
                            ' from both left tick ends (x1,y1 and x4,y4) meet there. Far/Far
                            ' alignment puts the label's bottom-right corner on the apex.
                            Call FromStaOffCoords(COGO(cogoIdx), 0.5 * (COGO(cogoIdx).MassSection(idx).Sta1 + COGO(cogoIdx).MassSection(idx).Sta2), 0, basePoint.X, basePoint.Y, bearing)
                            leftPoint.X = basePoint.X - (800 * Math.Cos(bearing))
                            leftPoint.Y = basePoint.Y - (800 * Math.Sin(bearing))
                            Call ToPlotCoords(leftPoint.X, leftPoint.Y, x2, y2)
                            e.Graphics.DrawLine(linePen(0), x1, y1, x2, y2)
                            e.Graphics.DrawLine(linePen(0), x4, y4, x2, y2)
                            labelFormat.LineAlignment = StringAlignment.Far
                            labelFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(idx + 1, labelFont, System.Drawing.Brushes.Black, x2, y2, labelFormat)

                        ' A Broken section is two wedges pointing right, Sta1–Sta2 and Sta3–Sta4,
                        ' joined by a larger wedge whose apex sits 1200 units right at the mean of
                        ' all four stations. The register shuffle below tracks which end point
                        ' each pair holds at each step.
                        Case "Broken"
                            Call FromStaOffCoords(COGO(cogoIdx), COGO(cogoIdx).MassSection(idx).Sta1, 0, basePoint.X, basePoint.Y, bearing)
                            leftPoint.X = basePoint.X - (400 * Math.Cos(bearing))
                            leftPoint.Y = basePoint.Y - (400 * Math.Sin(bearing))
                            rightPoint.X = basePoint.X + (400 * Math.Cos(bearing))
                            rightPoint.Y = basePoint.Y + (400 * Math.Sin(bearing))
                            Call ToPlotCoords(leftPoint.X, leftPoint.Y, x1, y1)
                            Call ToPlotCoords(rightPoint.X, rightPoint.Y, x2, y2)
                            e.Graphics.DrawLine(linePen(0), x1, y1, x2, y2)

                            Call FromStaOffCoords(COGO(cogoIdx), COGO(cogoIdx).MassSection(idx).Sta2, 0, basePoint.X, basePoint.Y, bearing)
                            leftPoint.X = basePoint.X - (400 * Math.Cos(bearing))
                            leftPoint.Y = basePoint.Y - (400 * Math.Sin(bearing))
                            rightPoint.X = basePoint.X + (400 * Math.Cos(bearing))
                            rightPoint.Y = basePoint.Y + (400 * Math.Sin(bearing))
                            Call ToPlotCoords(leftPoint.X, leftPoint.Y, x4, y4)
                            Call ToPlotCoords(rightPoint.X, rightPoint.Y, x3, y3)
                            e.Graphics.DrawLine(linePen(0), x4, y4, x3, y3)

                            ' The first apex goes into x1,y1. That overwrites the Sta1 left end,
                            ' which this case no longer needs. The right ends of Sta1 (x2,y2) and
                            ' Sta2 (x3,y3) are then joined to it.
                            Call FromStaOffCoords(COGO(cogoIdx), 0.5 * (COGO(cogoIdx).MassSection(idx).Sta1 + COGO(cogoIdx).MassSection(idx).Sta2), 0, basePoint.X, basePoint.Y, bearing)
                            rightPoint.X = basePoint.X + (800 * Math.Cos(bearing))
                            rightPoint.Y = basePoint.Y + (800 * Math.Sin(bearing))
                            Call ToPlotCoords(rightPoint.X, rightPoint.Y, x1, y1)
                            e.Graphics.DrawLine(linePen(0), x2, y2, x1, y1)
                            e.Graphics.DrawLine(linePen(0), x3, y3, x1, y1)

                            Call FromStaOffCoords(COGO(cogoIdx), COGO(cogoIdx).MassSection(idx).Sta3, 0, basePoint.X, basePoint.Y, bearing)
                            leftPoint.X = basePoint.X - (400 * Math.Cos(bearing))
                            leftPoint.Y = basePoint.Y - (400 * Math.Sin(bearing))
                            rightPoint.X = basePoint.X + (400 * Math.Cos(bearing))
                            rightPoint.Y = basePoint.Y + (400 * Math.Sin(bearing))
                            ' The Sta3 right end is kept in x2,y2 and the Sta4 right end in x3,y3.
                            ' x4,y4 is only a scratch left end until the second apex overwrites
                            ' it.
                            Call ToPlotCoords(leftPoint.X, leftPoint.Y, x4, y4)
                            Call ToPlotCoords(rightPoint.X, rightPoint.Y, x2, y2)
                            e.Graphics.DrawLine(linePen(0), x4, y4, x2, y2)

                            Call FromStaOffCoords(COGO(cogoIdx), COGO(cogoIdx).MassSection(idx).Sta4, 0, basePoint.X, basePoint.Y, bearing)
                            leftPoint.X = basePoint.X - (400 * Math.Cos(bearing))
                            leftPoint.Y = basePoint.Y - (400 * Math.Sin(bearing))
                            rightPoint.X = basePoint.X + (400 * Math.Cos(bearing))
                            rightPoint.Y = basePoint.Y + (400 * Math.Sin(bearing))
                            Call ToPlotCoords(leftPoint.X, leftPoint.Y, x4, y4)
                            Call ToPlotCoords(rightPoint.X, rightPoint.Y, x3, y3)
                            e.Graphics.DrawLine(linePen(0), x4, y4, x3, y3)

                            ' The second apex goes into x4,y4 and is joined to the Sta3 and Sta4
                            ' right ends.
                            Call FromStaOffCoords(COGO(cogoIdx), 0.5 * (COGO(cogoIdx).MassSection(idx).Sta3 + COGO(cogoIdx).MassSection(idx).Sta4), 0, basePoint.X, basePoint.Y, bearing)
                            rightPoint.X = basePoint.X + (800 * Math.Cos(bearing))
                            rightPoint.Y = basePoint.Y + (800 * Math.Sin(bearing))
                            Call ToPlotCoords(rightPoint.X, rightPoint.Y, x4, y4)
                            e.Graphics.DrawLine(linePen(0), x2, y2, x4, y4)
                            e.Graphics.DrawLine(linePen(0), x3, y3, x4, y4)

                            ' The final apex goes into x2,y2 and is joined to both earlier apexes
                            ' (x1,y1 and x4,y4). Near/Near alignment puts the label's top-left
                            ' corner on it.
                            Call FromStaOffCoords(COGO(cogoIdx), 0.25 * (COGO(cogoIdx).MassSection(idx).Sta1 + COGO(cogoIdx).MassSection(idx).Sta2 + COGO(cogoIdx).MassSection(idx).Sta3 + COGO(cogoIdx).MassSection(idx).Sta4), 0, basePoint.X, basePoint.Y, bearing)
                            rightPoint.X = basePoint.X + (1200 * Math.Cos(bearing))
                            rightPoint.Y = basePoint.Y + (1200 * Math.Sin(bearing))
                            Call ToPlotCoords(rightPoint.X, rightPoint.Y, x2, y2)
                            e.Graphics.DrawLine(linePen(0), x1, y1, x2, y2)
                            e.Graphics.DrawLine(linePen(0), x4, y4, x2, y2)
                            labelFormat.LineAlignment = StringAlignment.Near
                            labelFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(idx + 1, labelFont, System.Drawing.Brushes.Black, x2, y2, labelFormat)

                    End Select
                Next
            Next

        End If

        ' The schedule chart is drawn only when neither the plan image nor a pending response is
        ' active. It has a grid, a calendar header, bars for each activity, link arrows, column
        ' headings and an optional key.
        If Schedule And ViewPlans = False And AwaitingResponse = False Then

            'DRAWS PLAN
            'DRAWS CALENDAR
            ' The markers below take 2 entries, and 4 more for each stage.
            Dim lastMarker As Integer = Math.Max(Plan.WindowDuration, 1 + 4 * Plan.numStages)
            Dim DayDate(lastMarker) As Integer
            Dim DayMonth(lastMarker) As String
            Dim DayJulian(lastMarker) As Date
            Dim DayCount As Integer = 0
            Dim rowCount As Integer
            Dim lineCount As Long
            Dim x_period As Long
            Dim p_ActiveDaysOut As Long
            Dim p_ActiveDaysOutNum As Integer
            Dim x_pivot As Integer
            Dim p_Start, p_Finish As Long
            Dim x_textpos, y_textpos As Single
            Dim p_Text As String
            Dim keyRowOffset As Integer

            'Draw heading grid.
            x1 = Plan.Border : x2 = x1
            y1 = Plan.topCorner

            rowCount = PlotPlan.numActivityRows
            If ShowKey Then rowCount += numPlotConstraints

            ' If rows run below the visible window, the vertical grid lines go to the form's
            ' height. Otherwise they stop at the last row, still capped at the form height. For
            ' example, topCorner 100, 10 rows, scroll 4 and row height 20 give y2 = 100 + 6 * 20 =
            ' 220.
            If Plan.WindowBottomRow + VScrollBar1.Value < PlotPlan.numActivityRows Then
                y2 = Me.Height
            Else
                y2 = y1 + (PlotPlan.numActivityRows - VScrollBar1.Value) * Plan.rowActivityHeight
                If y2 > Me.Height Then y2 = Me.Height
            End If


            ' Vertical lines are drawn only when at least one row is visible. First come the
            ' separators between the fixed text columns at cumulative colWidth steps, then one
            ' line per day until the right margin or WindowDuration lines.
            If y2 > y1 Then
                For idx = 0 To Plan.numColumns - 1
                    e.Graphics.DrawLine(Pens.Black, x1, y1, x2, y2) : x1 += Plan.colWidth(idx) : x2 = x1
                Next
                e.Graphics.DrawLine(Pens.Black, x1, y1, x2, y2)
                lineCount = 0
                Do
                    x1 += Plan.colDayWidth : x2 = x1 : e.Graphics.DrawLine(Pens.Black, x1, y1, x2, y2) : lineCount += 1
                Loop While x1 <= picPlot.Width - Plan.Border - Plan.colDayWidth And lineCount < Plan.WindowDuration
            End If

            ' Horizontal lines run to the form's width when the window ends before FinishDate.
            ' Otherwise they stop after the last day column.
            x1 = Plan.Border
            If DateAdd(DateInterval.Day, HScrollBar1.Value + Plan.WindowDuration, PlotPlan.StartDate) < PlotPlan.FinishDate Then
                x2 = Me.Width
            Else
                x2 = Plan.leftCorner + Plan.WindowDuration * Plan.colDayWidth
            End If

            ' Row lines are drawn one row height apart until the bottom margin or the last
            ' activity row.
            If PlotPlan.numActivityRows > VScrollBar1.Value Then
                y1 = Plan.topCorner : y2 = y1
                e.Graphics.DrawLine(Pens.Black, x1, y1, x2, y2)

                lineCount = 0
                Do
                    y1 += Plan.rowActivityHeight : y2 = y1 : e.Graphics.DrawLine(Pens.Black, x1, y1, x2, y2) : lineCount += 1
                Loop While y1 <= Me.Height - Plan.Border And lineCount + VScrollBar1.Value < PlotPlan.numActivityRows
            End If


            ' Header text is drawn vertically, centred on the column's middle x.
            Dim f1 As New System.Drawing.Font("Arial", 11)
            Dim brush As New System.Drawing.SolidBrush(Color.Black)
            Dim format As New System.Drawing.StringFormat()
            format.FormatFlags = System.Drawing.StringFormatFlags.DirectionVertical
            format.LineAlignment = StringAlignment.Center

            ' Marker table: DayMonth holds the text (dates become strings under Option Strict
            ' Off), DayJulian the date, and DayDate a column shift. With shift 0 the label sits on
            ' the date's own column, +1 puts a stage's Start label one column later, and −1 puts
            ' its Finish label one column earlier.
            DayDate(DayCount) = 0 : DayMonth(DayCount) = PlotPlan.StartDate : DayJulian(DayCount) = PlotPlan.StartDate : DayCount += 1
            DayDate(DayCount) = 0 : DayMonth(DayCount) = PlotPlan.FinishDate : DayJulian(DayCount) = PlotPlan.FinishDate : DayCount += 1

            For idx = 0 To Plan.numStages - 1
                DayDate(DayCount) = 0 : DayMonth(DayCount) = Plan.StageStartDate(idx) : DayJulian(DayCount) = Plan.StageStartDate(idx) : DayCount += 1
                DayDate(DayCount) = 1 : DayMonth(DayCount) = Stages(idx).stageName & " Start" : DayJulian(DayCount) = Plan.StageStartDate(idx) : DayCount += 1
                DayDate(DayCount) = 0 : DayMonth(DayCount) = Plan.StageFinishDate(idx) : DayJulian(DayCount) = Plan.StageFinishDate(idx) : DayCount += 1
                DayDate(DayCount) = -1 : DayMonth(DayCount) = Stages(idx).stageName & " Finish" : DayJulian(DayCount) = Plan.StageFinishDate(idx) : DayCount += 1
            Next

            Dim CalDay As Integer = 0
            ' This writes the default back into SProj, so it persists after the paint.
            If SProj.CalendarType = "" Then SProj.CalendarType = "Working Day"

            Dim p_iDay As Integer = DatePart(DateInterval.Day, PlotPlan.StartDate)
            Dim p_iMth As Integer = DatePart(DateInterval.Month, PlotPlan.StartDate)
            Dim p_iYr As Integer = DatePart(DateInterval.Year, PlotPlan.StartDate)

            ' One header cell per column, WindowDuration + 1 in all. The cell's date comes from
            ' CalDay rather than idx, because in Working Day mode CalDay jumps over the
            ' non-working days at each month's end.
            For idx = HScrollBar1.Value To HScrollBar1.Value + Plan.WindowDuration
                Dim p_Skip As Boolean = False
                Dim cellDate As Date = DateAdd(DateInterval.Day, HScrollBar1.Value + CalDay, PlotPlan.StartDate)
                Dim p_DiDay As Integer = DatePart(DateInterval.Day, cellDate)
                Dim p_DiMth As Integer = DatePart(DateInterval.Month, cellDate)
                Dim p_DiYr As Integer = DatePart(DateInterval.Year, cellDate)

                ' February's length is set from the cell's year: a year divisible by 4 gets 29
                ' days.
                If Int(p_DiYr / 4) * 4 = p_DiYr Then
                    CalendarDaysPerMonth(2) = 29 'Leap Year
                Else
                    CalendarDaysPerMonth(2) = 28
                End If

                ' x1 is the horizontal centre of the day column, where the vertical text is
                ' centred.
                x1 = Plan.leftCorner + (idx - HScrollBar1.Value) * Plan.colDayWidth : x1 += Plan.colDayWidth / 2
                For Idx2 As Integer = 0 To DayCount - 1
                    ' In VB, And binds tighter than Or, so the test reads (Calendar Day and the
                    ' dates match) Or (Working Day and the working-day numbers match). Both sides
                    ' are always evaluated, so CalendarToWorkingDay runs even in Calendar Day
                    ' mode.
                    If SProj.CalendarType = "Calendar Day" And DayJulian(Idx2) = DateAdd(DateInterval.Day, -DayDate(Idx2), cellDate) Or _
                       SProj.CalendarType = "Working Day" And CalendarToWorkingDay(DayJulian(Idx2), Plan.StartDate) = idx - DayDate(Idx2) + 1 Then
                        ' A matched marker sets p_Skip, which suppresses this column's month name
                        ' and day number so they don't overprint the marker text. The year text is
                        ' not suppressed.
                        p_Skip = True : y1 = Plan.Border
                        e.Graphics.DrawString(DayMonth(Idx2), f1, brush, x1, y1, format)
                    End If
                Next

                y1 = Plan.Border

                Select Case SProj.CalendarType
                    Case "Calendar Day"
                        ' Calendar Day: the month name goes on day 1 and the day number 95 pixels
                        ' lower. The year goes on day 15 of February or day 16 of other months.
                        ' Every column advances CalDay by one.
                        If p_DiDay = 1 Then
                            If p_Skip = False Then
                                e.Graphics.DrawString(MonthName(p_DiMth, 0), f1, brush, x1, y1, format)
                            End If
                        End If

                        If p_Skip = False Then e.Graphics.DrawString(p_DiDay, f1, brush, x1, y1 + 95, format)
                        If (p_DiMth = 2 And p_DiDay = 15) Or (p_DiMth <> 2 And p_DiDay = 16) Then
                            e.Graphics.DrawString(p_DiYr, f1, brush, x1, y1, format)
                        End If
                        CalDay += 1

                    Case "Working Day"
                        ' Working Day: only days numbered within the month's working-day count are
                        ' labelled or advance CalDay.
                        If p_DiDay <= WorkingDaysPerMonth(p_DiMth) Then
                            If p_DiDay = 1 Then
                                If p_Skip = False Then
                                    e.Graphics.DrawString(MonthName(p_DiMth, 0), f1, brush, x1, y1, format)
                                End If
                            End If
                            If p_Skip = False Then e.Graphics.DrawString(p_DiDay, f1, brush, x1, y1 + 80, format)
                            ' The year is printed on day 9 of any month that has working days.
                            If WorkingDaysPerMonth(p_DiMth) > 0 And p_DiDay = 9 Then
                                e.Graphics.DrawString(p_DiYr, f1, brush, x1, y1, format)
                            End If

                            CalDay += 1
                            ' On the month's last working day, CalDay also jumps the leftover
                            ' calendar days, so the next cell lands on the 1st of the next month.
                            ' For example, in a 31-day month with 22 working days, day 22 adds 1 +
                            ' 9, and day 22 + 10 is the 1st. Months with zero working days are
                            ' then skipped whole. That loop ends only once incrMonth has moved
                            ' p_DiMth to a month with working days.
                            If p_DiDay = WorkingDaysPerMonth(p_DiMth) Then
                                CalDay = CalDay + CalendarDaysPerMonth(p_DiMth) - WorkingDaysPerMonth(p_DiMth)
                                incrMonth(p_DiMth, p_DiYr)

                                Do While WorkingDaysPerMonth(p_DiMth) = 0
                                    CalDay += CalendarDaysPerMonth(p_DiMth)
                                    incrMonth(p_DiMth, p_DiYr)
                                Loop

                            End If
                        End If
                    ' In Workable Day mode the header cell is left blank and CalDay does not
                    ' advance.
                    Case "Workable Day"
                End Select
            Next

            'DRAWS ACTIVITIES
            format.FormatFlags = System.Drawing.StringFormatFlags.DirectionRightToLeft
            format.LineAlignment = StringAlignment.Center

            ' p_numActivities is the last row index. With CashFlow one extra row is added at the
            ' end to show daily resource totals.
            Dim p_numActivities As Long = PlotPlan.numActivity - 1
            If CashFlow = True Then
                ' ReDim without Preserve clears the totals on every paint. The activity rows
                ' earlier in this same loop refill them, so the totals row must stay last.
                ReDim PlotPlan.DailyResource(PlotPlan.Duration, PlotPlan.numResource - 1)
                p_numActivities += 1
            End If
            For idx = 0 To p_numActivities 'GRAPHS THE SCHEDULED ACTIVITIES AS CONTINUOUS BUT NOT SELECTABLE
                p_ActiveDaysOut = 0 : p_ActiveDaysOutNum = 0
                ' x_pivot starts at the right edge of the plot and drops to the leftmost visible
                ' cell of this row. The row's name label is later kept from starting left of it.
                x_pivot = Plan.leftCorner + Plan.WindowDuration * Plan.colDayWidth 'IDENTIFIES THE END OF THE PLOT REGION
                If CashFlow = True And idx = p_numActivities Then
                    ' The totals row spans the visible window only, with both ends clamped to day
                    ' 0 or later, and the finish to the last day DailyResource holds.
                    p_Start = HScrollBar1.Value : p_Finish = p_Start + Plan.WindowDuration - 1
                    If p_Start < 0 Then p_Start = 0
                    If p_Finish < 0 Then p_Finish = 0
                    If p_Finish > UBound(PlotPlan.DailyResource, 1) Then p_Finish = UBound(PlotPlan.DailyResource, 1)
                Else
                    ' An activity's bar runs from ES through EF − 1 − FloatUsed. For example, ES
                    ' 10, EF 15 and FloatUsed 2 give days 10 to 12.
                    p_Start = PlotPlan.Activity(idx).ES : p_Finish = PlotPlan.Activity(idx).EF - 1 - PlotPlan.Activity(idx).FloatUsed
                End If
                For x_period = p_Start To p_Finish
                    ' Each bar day adds every resource's required count into that day's total.
                    ' x_period is used as the first index, so bar days must lie within 0 to
                    ' PlotPlan.Duration.
                    If CashFlow = True And idx < p_numActivities Then
                        For i As Integer = 0 To PlotPlan.numResource - 1
                            PlotPlan.DailyResource(x_period, i) += PlotPlan.Activity(idx).Resource(i).numReqd
                        Next
                    End If
                    ' Cell rectangle, inset 1 pixel left and right and 2 pixels top and bottom.
                    ' For example, leftCorner 200, day width 20, scroll 5 and day 8 give x1 = 200
                    ' + 60 + 1 = 261 and x2 = 200 + 80 − 1 = 279.
                    x1 = Plan.leftCorner + (x_period - HScrollBar1.Value) * Plan.colDayWidth + 1
                    x2 = Plan.leftCorner + (x_period + 1 - HScrollBar1.Value) * Plan.colDayWidth - 1
                    y1 = Plan.topCorner + (idx - VScrollBar1.Value) * Plan.rowActivityHeight + 2
                    y2 = Plan.topCorner + (idx - VScrollBar1.Value + 1) * Plan.rowActivityHeight - 2
                    ' A cell is drawn only if it lies fully inside the day area and below the top
                    ' corner.
                    If x1 >= Plan.leftCorner And x2 <= Plan.leftCorner + Plan.WindowDuration * Plan.colDayWidth And y1 >= Plan.topCorner And y2 <= Me.Height Then
                        If x1 < x_pivot Then x_pivot = x1
                        ' This is true for every activity row. The Else branch is reached only by
                        ' the CashFlow totals row.
                        If (CashFlow = True And idx < p_numActivities) Or (CashFlow = False And idx <= p_numActivities) Then
                            ' A workable day is filled yellow (or patternBrush(0) in monochrome),
                            ' and its x is summed so the label can be centred over the visible
                            ' workable days. A non-workable day shows its constraint colour.
                            If PlotPlan.Activity(idx).WorkableDay(x_period) = True Then
                                p_ActiveDaysOut += x1 : p_ActiveDaysOutNum += 1
                                If MonoChrome = False Then
                                    e.Graphics.FillRectangle(constraintBrush(2), x1, y1, x2 - x1, y2 - y1)
                                Else
                                    e.Graphics.FillRectangle(patternBrush(0), x1, y1, x2 - x1, y2 - y1)
                                End If
                                If CashFlow = True Then
                                    If PlotPlan.Activity(idx).numResource > 0 Then
                                        x_textpos = x1 + 10 : y_textpos = y1 + 5
                                        ' Two-digit counts are shifted 4 pixels left to stay
                                        ' roughly centred in the cell. VB.Trim turns the number
                                        ' into text.
                                        If PlotPlan.Activity(idx).Resource(0).numReqd >= 10 Then x_textpos -= 4
                                        e.Graphics.DrawString(VB.Trim(PlotPlan.Activity(idx).Resource(0).numReqd), f1, brush, x_textpos, y_textpos)
                                    End If
                                End If
                            Else
                                ' DivRem puts the remainder in brushIdx, wrapping the index into 0
                                ' to 16. For example, ConstraintType 15 gives 18, then 18 mod 17 =
                                ' 1, the green brush.
                                constraintIdx = PlotPlan.Activity(idx).ConstraintType(x_period) + 3
                                Math.DivRem(constraintIdx, numBrushes, brushIdx)
                                e.Graphics.FillRectangle(constraintBrush(brushIdx), x1, y1, x2 - x1, y2 - y1)
                            End If

                        Else
                            ' The totals row shows only resource 0's daily total, and only on days
                            ' where it is above zero.
                            If PlotPlan.numResource > 0 Then
                                x_textpos = x1 + 10 : y_textpos = y1 + 5
                                If PlotPlan.DailyResource(x_period, 0) >= 10 Then x_textpos -= 4
                                If PlotPlan.DailyResource(x_period, 0) > 0 Then
                                    e.Graphics.DrawString(VB.Trim(PlotPlan.DailyResource(x_period, 0)), f1, brush, x_textpos, y_textpos)
                                End If
                            End If
                        End If

                    End If

                Next

                ' CashFlow rows also paint the float around the bar: the FloatUsed days just
                ' before ES in light green, and the days from EF − FloatUsed up to LF − 1 in light
                ' blue. Non-workable days in these ranges use the constraint colour.
                If CashFlow = True And idx < p_numActivities Then
                    For x_period = PlotPlan.Activity(idx).ES - PlotPlan.Activity(idx).FloatUsed To PlotPlan.Activity(idx).ES - 1
                        x1 = Plan.leftCorner + (x_period - HScrollBar1.Value) * Plan.colDayWidth + 1
                        x2 = Plan.leftCorner + (x_period + 1 - HScrollBar1.Value) * Plan.colDayWidth - 1
                        y1 = Plan.topCorner + (idx - VScrollBar1.Value) * Plan.rowActivityHeight + 2
                        y2 = Plan.topCorner + (idx - VScrollBar1.Value + 1) * Plan.rowActivityHeight - 2
                        If x1 >= Plan.leftCorner And x2 <= Plan.leftCorner + Plan.WindowDuration * Plan.colDayWidth And y1 >= Plan.topCorner And y2 <= Me.Height Then

                            If x1 < x_pivot Then x_pivot = x1
                            If PlotPlan.Activity(idx).WorkableDay(x_period) = True Then
                                p_ActiveDaysOut += x1 : p_ActiveDaysOutNum += 1
                                ' The selected and unselected branches currently paint the same
                                ' fill.
                                If idx = SelectedActivity Then
                                    If MonoChrome = False Then
                                        e.Graphics.FillRectangle(System.Drawing.Brushes.LightGreen, x1, y1, x2 - x1, y2 - y1)
                                    Else
                                        e.Graphics.FillRectangle(patternBrush(0), x1, y1, x2 - x1, y2 - y1)
                                    End If
                                Else
                                    If MonoChrome = False Then
                                        e.Graphics.FillRectangle(System.Drawing.Brushes.LightGreen, x1, y1, x2 - x1, y2 - y1)
                                    Else
                                        e.Graphics.FillRectangle(patternBrush(0), x1, y1, x2 - x1, y2 - y1)
                                    End If
                                End If
                            Else
                                constraintIdx = PlotPlan.Activity(idx).ConstraintType(x_period) + 3
                                Math.DivRem(constraintIdx, numBrushes, brushIdx)
                                e.Graphics.FillRectangle(constraintBrush(brushIdx), x1, y1, x2 - x1, y2 - y1)
                            End If
                        End If
                    Next

                    For x_period = PlotPlan.Activity(idx).EF - PlotPlan.Activity(idx).FloatUsed To PlotPlan.Activity(idx).LF - 1
                        x1 = Plan.leftCorner + (x_period - HScrollBar1.Value) * Plan.colDayWidth + 1
                        x2 = Plan.leftCorner + (x_period + 1 - HScrollBar1.Value) * Plan.colDayWidth - 1
                        y1 = Plan.topCorner + (idx - VScrollBar1.Value) * Plan.rowActivityHeight + 2
                        y2 = Plan.topCorner + (idx - VScrollBar1.Value + 1) * Plan.rowActivityHeight - 2
                        If x1 >= Plan.leftCorner And x2 <= Plan.leftCorner + Plan.WindowDuration * Plan.colDayWidth And y1 >= Plan.topCorner And y2 <= Me.Height Then

                            If x1 < x_pivot Then x_pivot = x1
                            If PlotPlan.Activity(idx).WorkableDay(x_period) = True Then
                                p_ActiveDaysOut += x1 : p_ActiveDaysOutNum += 1
                                If idx = SelectedActivity Then
                                    If MonoChrome = False Then
                                        e.Graphics.FillRectangle(System.Drawing.Brushes.LightBlue, x1, y1, x2 - x1, y2 - y1)
                                    Else
                                        e.Graphics.FillRectangle(patternBrush(0), x1, y1, x2 - x1, y2 - y1)
                                    End If
                                Else
                                    If MonoChrome = False Then
                                        e.Graphics.FillRectangle(System.Drawing.Brushes.LightBlue, x1, y1, x2 - x1, y2 - y1)
                                    Else
                                        e.Graphics.FillRectangle(patternBrush(0), x1, y1, x2 - x1, y2 - y1)
                                    End If
                                End If
                            Else
                                constraintIdx = PlotPlan.Activity(idx).ConstraintType(x_period) + 3
                                Math.DivRem(constraintIdx, numBrushes, brushIdx)
                                e.Graphics.FillRectangle(constraintBrush(brushIdx), x1, y1, x2 - x1, y2 - y1)
                            End If
                        End If
                    Next
                End If


                ' The label is drawn only outside CashFlow and only when some visible workable day
                ' was found. It uses PseudoNym in place of Name when one is set.
                If p_ActiveDaysOut > 0 And CashFlow = False Then

                    p_Text = PlotPlan.Activity(idx).Name
                    If PlotPlan.Activity(idx).PseudoNym <> "" Then p_Text = PlotPlan.Activity(idx).PseudoNym

                    ' The label is centred on the mean x of the workable cells at about 5 pixels
                    ' per character, and clamped at x_pivot. For example, cells at 261, 281 and
                    ' 301 average 281, and an 8-character name starts at 241, raised to 261 if
                    ' x_pivot is 261. y1 and y2 still hold the last drawn cell.
                    p_ActiveDaysOut = p_ActiveDaysOut / p_ActiveDaysOutNum
                    x1 = p_ActiveDaysOut + 5 * Len(p_Text)
                    y1 = CInt((y1 + y2) / 2 + 2)
                    x_textpos = p_ActiveDaysOut - 5 * Len(p_Text)
                    If x_textpos < x_pivot Then x_textpos = x_pivot
                    y_textpos = y1 - 10
                    e.Graphics.DrawString(p_Text, f1, brush, x_textpos, y_textpos)
                End If

            Next

            'Draws linked activities.
            For idx = PlotPlan.numActivityRows To PlotPlan.numActivity - 1
                ' Only activities indexed from numActivityRows upward get link arrows. Each arrow
                ' runs from a predecessor's EF edge to this activity's ES edge, at the middles of
                ' the two rows.
                x2 = Plan.leftCorner + (PlotPlan.Activity(idx).ES - HScrollBar1.Value) * Plan.colDayWidth
                y2 = Plan.topCorner + (idx - VScrollBar1.Value) * Plan.rowActivityHeight + Plan.rowActivityHeight / 2
                If x2 >= Plan.leftCorner And x2 <= Plan.leftCorner + Plan.WindowDuration * Plan.colDayWidth And y2 >= Plan.topCorner And y2 <= Me.Height Then
                    For a2 As Long = 0 To PlotPlan.Activity(idx).numPred - 1
                        x1 = Plan.leftCorner + (PlotPlan.Activity(PlotPlan.Activity(idx).Predecessors(a2).predActivity).EF - HScrollBar1.Value) * Plan.colDayWidth
                        y1 = Plan.topCorner + (PlotPlan.Activity(idx).Predecessors(a2).predActivity - VScrollBar1.Value) * Plan.rowActivityHeight + Plan.rowActivityHeight / 2
                        If x1 >= Plan.leftCorner And x1 <= Plan.leftCorner + Plan.WindowDuration * Plan.colDayWidth And y1 >= Plan.topCorner And y1 <= Me.Height Then

                            ' An 8-pixel bracket hangs off the predecessor's end. If both ends
                            ' share an x, the line drops and jogs 8 pixels left to enter from the
                            ' side. Otherwise it drops to the target row and runs across. Two
                            ' 5-pixel strokes form the arrowhead.
                            e.Graphics.DrawLine(redPen, x1, y1, x1 + 8, y1)
                            e.Graphics.DrawLine(redPen, x1 + 8, y1, x1 + 8, y1 + 8)
                            e.Graphics.DrawLine(redPen, x1 + 8, y1 + 8, x1, y1 + 8)
                            If x1 = x2 Then
                                e.Graphics.DrawLine(redPen, x1, y1 + 8, x2, y2 - 8)
                                e.Graphics.DrawLine(redPen, x2, y2 - 8, x2 - 8, y2 - 8)
                                e.Graphics.DrawLine(redPen, x2 - 8, y2 - 8, x2 - 8, y2)
                                e.Graphics.DrawLine(redPen, x2 - 8, y2, x2, y2)
                            Else
                                e.Graphics.DrawLine(redPen, x1, y1 + 8, x1, y2)
                                e.Graphics.DrawLine(redPen, x1, y2, x2, y2)
                            End If

                            e.Graphics.DrawLine(redPen, x2, y2, x2 - 5, y2 - 5)
                            e.Graphics.DrawLine(redPen, x2, y2, x2 - 5, y2 + 5)

                        End If
                    Next
                End If
            Next


            'Draws column headings
            For idx = 0 To Plan.numColumns - 1
                ' Headings sit 25 pixels above the grid, at each column's stored left position.
                x_textpos = Plan.colHeadingLeft(idx) : y_textpos = Plan.topCorner - 25
                e.Graphics.DrawString(Plan.colHeading(idx), f1, brush, x_textpos, y_textpos)
            Next

            ' This clears ShowKey for good, not just for this paint, so the key stays hidden after
            ' CashFlow is turned off.
            If CashFlow Then ShowKey = False
            If ShowKey = True Then 'Show Schedule Key

                ' The key starts one row below the last activity row and scrolls with the rows.
                x1 = 10 : y1 = Plan.topCorner + PlotPlan.numActivity * Plan.rowActivityHeight + Plan.rowActivityHeight - VScrollBar1.Value * Plan.rowActivityHeight

                x_textpos = x1 : y_textpos = y1
                e.Graphics.DrawString("Schedule Key", f1, brush, x_textpos, y_textpos)

                ' keyRowOffset places the first constraint entry two rows under the title in
                ' colour mode and one row under it in monochrome.
                If MonoChrome = True Then
                    e.Graphics.FillRectangle(patternBrush(0), x1, y1 + Plan.rowActivityHeight - 4 + 1, 20, Plan.rowActivityHeight - 2)
                    keyRowOffset = 2
                Else
                    e.Graphics.FillRectangle(constraintBrush(2), x1, y1 + Plan.rowActivityHeight - 4 + 1, 20, Plan.rowActivityHeight - 2)
                    keyRowOffset = 3
                End If

                x_textpos = x1 + 30 : y_textpos = y1 + Plan.rowActivityHeight + 1
                e.Graphics.DrawString("Working Day", f1, brush, x_textpos, y_textpos)

                For idx = 0 To numPlotConstraints - 1
                    x_textpos = x1 + 30 : y_textpos = y1 + Plan.rowActivityHeight * (idx + keyRowOffset - 1) + 1
                    ' Using idx + 3 mod 17, the same mapping as the bars, makes key entry i show
                    ' the colour of ConstraintType i.
                    constraintIdx = idx + 3
                    Math.DivRem(constraintIdx, numBrushes, brushIdx)
                    e.Graphics.FillRectangle(constraintBrush(brushIdx), x1, y1 + Plan.rowActivityHeight * (idx + keyRowOffset - 1) - 4 + 1, 20, Plan.rowActivityHeight - 2)
                    e.Graphics.DrawString(PlotConstraints(idx).Type, f1, brush, x_textpos, y_textpos)

                Next
            End If
            f1.Dispose() : brush.Dispose() : format.Dispose()

        End If

        If ViewPlans Then
            Dim polyLine() As Drawing.Point

            ' The source rectangle starts at the scroll offsets and covers the image size divided
            ' by PlotScaleX/PlotScalePP (or PlotScaleY/PlotScalePP) before being stretched to fill
            ' picPlot. For example, width 4000, PlotScaleX 2 and PlotScalePP 1 give a
            ' 2000-pixel-wide source.
            e.Graphics.DrawImage(Pict1, New System.Drawing.Rectangle(0, 0, picPlot.Width, picPlot.Height), New System.Drawing.Rectangle(HScrollBar1.Value, VScrollBar1.Value, Pict1.Width / (PlotScaleX / PlotScalePP), Pict1.Height / (PlotScaleY / PlotScalePP)), System.Drawing.GraphicsUnit.Pixel)

            ' The selected crew activity is outlined by scaling its stored polygon by MagFac /
            ' PlotScalePP and shifting by the scroll offsets, scaled the same way. DrawPolygon
            ' needs at least one point here.
            If SelectedActivity >= 0 And SelectedCrewActivity >= 0 Then
                ReDim polyLine(Plan.crewActivity(SelectedActivity, SelectedCrewActivity).numPolyPts - 1)
                For idx = 0 To Plan.crewActivity(SelectedActivity, SelectedCrewActivity).numPolyPts - 1
                    polyLine(idx).X = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(idx).X / PlotScalePP * MagFac - HScrollBar1.Value / PlotScalePP * MagFac
                    polyLine(idx).Y = Plan.crewActivity(SelectedActivity, SelectedCrewActivity).polyPts(idx).Y / PlotScalePP * MagFac - VScrollBar1.Value / PlotScalePP * MagFac
                Next
                e.Graphics.DrawPolygon(Pens.Red, polyLine)

            End If
            If TCM427 = True Then
                ' In this mode a red line is drawn from P1, first converted by PlanToScreen, to P2
                ' used as given.
                If cmdScale.Text = "Sel 2" Then
                    ReDim polyLine(1)
                    PlanToScreen(P1, polyLine(0))
                    e.Graphics.DrawLine(Pens.Red, polyLine(0), P2)
                End If

            End If

        End If

        ' The hierarchy is five tiers of labels, j = 0 to 4. SProj.Layout(j, i) holds a code per
        ' column, and a run of equal codes forms one block. When the code changes at column i, the
        ' block ending at i − 1 is labelled, and a bracket is drawn from p_PrevCol to i on the
        ' next tier's baseline.
        If ShowHierarchy Then
            ' p_Select is True, so a block is drawn only when its item is Checked.
            Dim p_Select As Boolean = True
            Dim p_colWidth As Integer
            Dim p_NotSelectedCrew As Integer
            Dim p_PrevCol As Integer
            Dim j As Long
            'Draw heading grid.
            p_colWidth = 16
            ' These are the top y of each tier. Tier j's bracket sits half a column above tier j +
            ' 1's top, so tiers 0 to 3 use the next entry.
            Dim p_worktypeRowHeight() As Integer = {10, 110, 230, 410, 860}

            p_NotSelectedCrew = 10

            Dim f1 As New System.Drawing.Font("Arial", 10)
            Dim brush As New System.Drawing.SolidBrush(Color.Black)
            Dim format As New System.Drawing.StringFormat()
            format.FormatFlags = System.Drawing.StringFormatFlags.DirectionVertical
            format.LineAlignment = StringAlignment.Center

            'Major Workitem,Minor Workitem,Crews + Worktype Functions

            j = 0 : p_PrevCol = 0
            For i As Long = 1 To 161
                ' Label x is the block centre: for example, p_PrevCol 3, i 7, width 16 and no
                ' scroll give 10 + 4.5 * 16 = 82. The bracket runs from 10 + 48 − 8 + 2 = 52 to 10
                ' + 112 − 8 − 2 = 112.
                If SProj.Layout(j, i) <> SProj.Layout(j, i - 1) Then
                    'Identify the top left corner of the text box representing the label for the block OR two or more contiguous code worktimes as currently found in multiworkitem.
                    x1 = 10 + (i - 1 + p_PrevCol) / 2 * p_colWidth - HScrollBar1.Value
                    y1 = p_worktypeRowHeight(j)
                    If p_Select = False Or SProj.MajorWorktypes(SProj.Layout(j, i - 1)).Checked = True Then
                        e.Graphics.DrawString(SProj.MajorWorktypes(SProj.Layout(j, i - 1)).Name, f1, brush, x1, y1, format)
                        x1 = 10 + (p_PrevCol) * p_colWidth - p_colWidth / 2 + 2 - HScrollBar1.Value
                        y1 = p_worktypeRowHeight(j + 1) - p_colWidth / 2
                        x2 = 10 + (i * p_colWidth) - p_colWidth / 2 - 2 - HScrollBar1.Value
                        y2 = p_worktypeRowHeight(j + 1) - p_colWidth / 2

                        e.Graphics.DrawLine(Pens.Black, x1, y1, x2, y2)
                        y1 += 10
                        e.Graphics.DrawLine(Pens.Black, x1, y1, x1, y2)
                        e.Graphics.DrawLine(Pens.Black, x2, y1, x2, y2)
                        x1 = (x1 + x2) / 2
                        x2 = x1

                        ' A stem runs from the centre of the bracket up to the end of the label
                        ' text, estimated at 10 pixels per character. It stops 10 pixels above the
                        ' bracket when the name is long.
                        y1 = p_worktypeRowHeight(j) + Len(SProj.MajorWorktypes(SProj.Layout(j, i - 1)).Name) * 10
                        If y1 > y2 Then y1 = y2 - 10
                        e.Graphics.DrawLine(Pens.Black, x1, y1, x2, y2)

                    End If
                    p_PrevCol = i
                End If

                x1 = x1 + p_colWidth
            Next

            ' Tier 1 uses SubWorktypes with the same layout rules as tier 0.
            j = 1 : p_PrevCol = 0
            For i As Long = 1 To 161
                If SProj.Layout(j, i) <> SProj.Layout(j, i - 1) Then
                    'Identify the top left corner of the text box representing the label for the block OR two or more contiguous code worktimes as currently found in multiworkitem.
                    x1 = 10 + (i - 1 + p_PrevCol) / 2 * p_colWidth - HScrollBar1.Value
                    y1 = p_worktypeRowHeight(j)
                    If p_Select = False Or SProj.SubWorktypes(SProj.Layout(j, i - 1)).Checked = True Then
                        e.Graphics.DrawString(SProj.SubWorktypes(SProj.Layout(j, i - 1)).Name, f1, brush, x1, y1, format)
                        x1 = 10 + (p_PrevCol) * p_colWidth - p_colWidth / 2 + 2 - HScrollBar1.Value
                        y1 = p_worktypeRowHeight(j + 1) - p_colWidth / 2
                        x2 = 10 + (i * p_colWidth) - p_colWidth / 2 - 2 - HScrollBar1.Value
                        y2 = p_worktypeRowHeight(j + 1) - p_colWidth / 2

                        e.Graphics.DrawLine(Pens.Black, x1, y1, x2, y2)
                        y1 += 10
                        e.Graphics.DrawLine(Pens.Black, x1, y1, x1, y2)
                        e.Graphics.DrawLine(Pens.Black, x2, y1, x2, y2)
                        x1 = (x1 + x2) / 2
                        x2 = x1

                        y1 = p_worktypeRowHeight(j) + Len(SProj.SubWorktypes(SProj.Layout(j, i - 1)).Name) * 10
                        If y1 > y2 Then y1 = y2 - 10
                        e.Graphics.DrawLine(Pens.Black, x1, y1, x2, y2)

                    End If
                    p_PrevCol = i
                End If

                x1 = x1 + p_colWidth
            Next

            ' Tier 2 uses MinorWorktypes.
            j = 2 : p_PrevCol = 0
            For i As Long = 1 To 161
                If SProj.Layout(j, i) <> SProj.Layout(j, i - 1) Then
                    'Identify the top left corner of the text box representing the label for the block OR two or more contiguous code worktimes as currently found in multiworkitem.
                    x1 = 10 + (i - 1 + p_PrevCol) / 2 * p_colWidth - HScrollBar1.Value
                    y1 = p_worktypeRowHeight(j)
                    If p_Select = False Or SProj.MinorWorktypes(SProj.Layout(j, i - 1)).Checked = True Then
                        e.Graphics.DrawString(SProj.MinorWorktypes(SProj.Layout(j, i - 1)).Name, f1, brush, x1, y1, format)
                        x1 = 10 + (p_PrevCol) * p_colWidth - p_colWidth / 2 + 2 - HScrollBar1.Value
                        y1 = p_worktypeRowHeight(j + 1) - p_colWidth / 2
                        x2 = 10 + (i * p_colWidth) - p_colWidth / 2 - 2 - HScrollBar1.Value
                        y2 = p_worktypeRowHeight(j + 1) - p_colWidth / 2

                        e.Graphics.DrawLine(Pens.Black, x1, y1, x2, y2)
                        y1 += 10
                        e.Graphics.DrawLine(Pens.Black, x1, y1, x1, y2)
                        e.Graphics.DrawLine(Pens.Black, x2, y1, x2, y2)
                        x1 = (x1 + x2) / 2
                        x2 = x1

                        y1 = p_worktypeRowHeight(j) + Len(SProj.MinorWorktypes(SProj.Layout(j, i - 1)).Name) * 10
                        If y1 > y2 Then y1 = y2 - 10
                        e.Graphics.DrawLine(Pens.Black, x1, y1, x2, y2)

                    End If
                    p_PrevCol = i
                End If

                x1 = x1 + p_colWidth
            Next

            ' Tier 3 uses Functions.
            j = 3 : p_PrevCol = 0
            For i As Long = 1 To 161
                If SProj.Layout(j, i) <> SProj.Layout(j, i - 1) Then
                    'Identify the top left corner of the text box representing the label for the block OR two or more contiguous code worktimes as currently found in multiworkitem.
                    x1 = 10 + (i - 1 + p_PrevCol) / 2 * p_colWidth - HScrollBar1.Value
                    y1 = p_worktypeRowHeight(j)
                    If p_Select = False Or SProj.Functions(SProj.Layout(j, i - 1)).Checked = True Then
                        e.Graphics.DrawString(SProj.Functions(SProj.Layout(j, i - 1)).Name, f1, brush, x1, y1, format)
                        x1 = 10 + (p_PrevCol) * p_colWidth - p_colWidth / 2 + 2 - HScrollBar1.Value
                        y1 = p_worktypeRowHeight(j + 1) - p_colWidth / 2
                        x2 = 10 + (i * p_colWidth) - p_colWidth / 2 - 2 - HScrollBar1.Value
                        y2 = p_worktypeRowHeight(j + 1) - p_colWidth / 2

                        e.Graphics.DrawLine(Pens.Black, x1, y1, x2, y2)
                        y1 += 10
                        e.Graphics.DrawLine(Pens.Black, x1, y1, x1, y2)
                        e.Graphics.DrawLine(Pens.Black, x2, y1, x2, y2)
                        x1 = (x1 + x2) / 2
                        x2 = x1

                        y1 = p_worktypeRowHeight(j) + Len(SProj.Functions(SProj.Layout(j, i - 1)).Name) * 10
                        If y1 > y2 Then y1 = y2 - 10
                        e.Graphics.DrawLine(Pens.Black, x1, y1, x2, y2)

                    End If
                    p_PrevCol = i
                End If

                x1 = x1 + p_colWidth
            Next

            ' Tier 4 labels Crews only and has no bracket or stem.
            j = 4 : p_PrevCol = 0
            For i As Long = 1 To 161
                If SProj.Layout(j, i) <> SProj.Layout(j, i - 1) Then

                    'Identify the top left corner of the text box representing the label for the block OR two or more contiguous code worktimes as currently found in multiworkitem.
                    x1 = 10 + (i - 1 + p_PrevCol) / 2 * p_colWidth - HScrollBar1.Value
                    y1 = p_worktypeRowHeight(j)

                    If p_Select = False Or SProj.Crews(SProj.Layout(j, i - 1)).Checked = True Then

                        e.Graphics.DrawString(SProj.Crews(SProj.Layout(j, i - 1)).Name, f1, brush, x1, y1, format)

                    End If
                    p_PrevCol = i
                End If

                x1 = x1 + p_colWidth
            Next
            f1.Dispose() : brush.Dispose() : format.Dispose()
        End If

        ' The pen, font, format and brushes made at the top serve this paint alone.
        redPen.Dispose() : labelFont.Dispose() : labelFormat.Dispose()
        ' Only the objects created in this method are disposed. The stock Pens and Brushes used
        ' above are left alone.
        For idx = 0 To 16
            patternBrush(idx).Dispose() : constraintBrush(idx).Dispose()
        Next
    End Sub

End Class
