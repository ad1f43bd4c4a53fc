' Builds a time-estimate report for the current project as a new Excel workbook through late-bound
' automation, then offers to save it and passes the open workbook to GenerateBarChart. The click
' handler first runs evaluateDNAT on the single Plan or on each stage's Plan. It then lays out a
' fixed header and column captions, works out the last table row from the activity counts, and
' draws the table borders and the sign-off block relative to that row. Only after that does it
' write one row per activity. The handler reads the form's shared MultiStage, Stages, numStages,
' Plan and SProj state, and may set ProjectName as a side effect.
Partial Public Class ExpertSystem
    Inherits System.Windows.Forms.Form

    Private Sub cmdGenerateReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerateReport.Click

        ' i and j serve as the stage and activity loop counters, while r is the running sheet row
        ' used by the fill loops.
        Dim i As Integer, j As Integer
        Dim r As Integer
        ' These are declared as Object, so every Excel member call below is resolved at run time,
        ' which needs Option Strict Off for this file.
        Dim XLApp As Object, newXLBook As Object, newXLSheet As Object
        Dim sheetName As String


        ' evaluateDNAT runs on every plan before any DNAT value is read, so columns G and H
        ' reflect whatever it updates.
        If MultiStage Then
            For i = 0 To numStages - 1
                evaluateDNAT(Stages(i).Plan)
            Next i
        Else
            evaluateDNAT(Plan)
        End If

        sheetName = "Sheet1"

        ' CreateObject starts a new, hidden Excel instance and throws a COM exception if Excel is
        ' not available on the machine.
        XLApp = CreateObject("Excel.Application")
        newXLBook = XLApp.Workbooks.Add
        newXLSheet = newXLBook.Worksheets(1)
        newXLSheet.name = "BDE 220"

        With newXLSheet

            .Range("B1").Value = "Evronia Department"
            .Range("B2").Value = "of Transportation"
            .Range("B1:B2").Font.Bold = True

            .Range("F5").Value = "Estimate"
            .Range("G5").Value = "of Time"
            .Range("H5").Value = "Required"
            .Range("F5:H5").Font.Bold = True
            ' -4152, -4108 and -4131 are Excel's right, center and left alignment constants, so
            ' the three caption words close up into one phrase across F, G and H.
            .Range("F5:F5").HorizontalAlignment = -4152
            .Range("G5:G5").HorizontalAlignment = -4108
            .Range("H5:H5").HorizontalAlignment = -4131

            .Range("E8").Value = "Route"
            .Range("E9").Value = "Section"
            .Range("E10").Value = "County"
            .Range("E11").Value = "Project"

            .Range("F8").Value = SProj.RouteNo
            .Range("F9").Value = SProj.Section
            .Range("F10").Value = SProj.County
            .Range("F11").Value = SProj.Description

            ' Borders(9) is the bottom edge, so each of rows 8 to 11 gets a rule under F:H beneath
            ' the value written in F.
            With .Range("F8:H8")
                With .Borders(9)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
            End With
            With .Range("F9:H9")
                With .Borders(9)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
            End With
            With .Range("F10:H10")
                With .Borders(9)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
            End With
            With .Range("F11:H11")
                With .Borders(9)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
            End With

            .Range("B13:H16").HorizontalAlignment = -4108
            .Range("B14").Value = "Item"
            .Range("C13").Value = "Unit"
            .Range("C14").Value = "(Check One)"
            .Range("C15").Value = "English"
            .Range("C16").Value = "Metric"
            .Range("D14").Value = "Quantity"
            .Range("E13").Value = "Rate"
            .Range("E14").Value = "Per"
            .Range("E15").Value = "Day"
            .Range("F14").Value = "Days"
            .Range("G13").Value = "Days Not"
            .Range("G14").Value = "Affecting"
            .Range("G15").Value = "Time"
            .Range("H13").Value = "Total"
            .Range("H14").Value = "Days"
            .Range("H15").Value = "Required"

            ' Borders 7 to 11 are the left, top, bottom, right and inside-vertical edges. With no
            ' inside-horizontal rule, the four caption rows read as one header cell per column.
            With .Range("B13:H16")
                With .Borders(7)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
                With .Borders(8)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
                With .Borders(9)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
                With .Borders(10)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
                With .Borders(11)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
            End With

            ' The first data row is 17, directly under the header block that ends at row 16.
            r = 17

            Dim endRow As Integer
            ' endRow must equal the last row the fill loop writes. Each stage takes a heading row,
            ' its activities and a sub-total row. For example, stages with 3 and 4 activities give
            ' 16+(3+2)+(4+2)=27: heading 17, activities 18-20, sub-total 21, heading 22,
            ' activities 23-26, sub-total 27.
            If MultiStage Then
                endRow = 16
                For i = 0 To numStages - 1
                    endRow = endRow + Stages(i).Plan.numActivity
                    endRow = endRow + 2
                Next i
            Else
                ' A single plan has no heading or sub-total rows, so 5 activities fill rows 17 to
                ' 21 and endRow is 21.
                endRow = Plan.numActivity + 16
            End If

            ' The table grid is drawn before any data is written, so its size depends only on
            ' endRow. Borders(12), the inside-horizontal edge, gives every activity row its own
            ' ruled line.
            With .Range(RangeString(17, 2, endRow, 8))
                With .Borders(7)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
                With .Borders(8)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
                With .Borders(9)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
                With .Borders(10)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
                With .Borders(11)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
                With .Borders(12)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
            End With

            ' The three total cells in column 8 below the table get left, bottom, right and
            ' inside-horizontal edges. Their top edge is the table's own bottom border.
            With .Range(RangeString(endRow + 1, 8, endRow + 3, 8))
                With .Borders(7)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
                With .Borders(9)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
                With .Borders(10)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
                With .Borders(12)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
            End With

            ' These labels sit in column 4 beside the three total cells, and the sign-off line
            ' follows two rows later.
            .Range(CellString(endRow + 1, 4)).Value = "Total Actual Working Days Required"
            .Range(CellString(endRow + 2, 4)).Value = "Total Days from page one"
            .Range(CellString(endRow + 3, 4)).Value = "Total Days"
            .Range(CellString(endRow + 5, 1)).Value = "Made by"
            .Range(CellString(endRow + 5, 3)).Value = "Date"
            .Range(CellString(endRow + 5, 5)).Value = "Checked by"
            .Range(CellString(endRow + 5, 7)).Value = "Date"
            .Range(CellString(endRow + 6, 7)).Value = "Regional Engineer"

            ' Each single-cell range gets a bottom rule, giving a line next to each sign-off label
            ' to write on.
            With .Range(RangeString(endRow + 5, 2, endRow + 5, 2))
                With .Borders(9)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
            End With
            With .Range(RangeString(endRow + 5, 4, endRow + 5, 4))
                With .Borders(9)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
            End With
            With .Range(RangeString(endRow + 5, 6, endRow + 5, 6))
                With .Borders(9)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
            End With
            With .Range(RangeString(endRow + 5, 8, endRow + 5, 8))
                With .Borders(9)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
            End With
            With .Range(RangeString(endRow + 6, 5, endRow + 6, 6))
                With .Borders(9)
                    .LineStyle = 1
                    .ColorIndex = 0
                    .TintAndShade = 0
                    .Weight = 2
                End With
            End With

            .Columns("A:A").ColumnWidth = 8
            .Columns("B:B").ColumnWidth = 30.33
            .Columns("C:C").ColumnWidth = 12.33
            .Columns("D:D").ColumnWidth = 11.11
            .Columns("E:E").ColumnWidth = 9.78
            .Columns("F:F").ColumnWidth = 9.78
            .Columns("G:G").ColumnWidth = 10.33
            .Columns("H:H").ColumnWidth = 9.22

            ' Only the first total cell receives a formula. It adds column 8 from row 17 to
            ' endRow, and in the multi-stage layout the heading and sub-total rows leave column 8
            ' empty, so only activity values are summed.
            .Range(CellString(endRow + 1, 8)).Formula = "=Sum(" & RangeString(17, 8, endRow, 8) & ")"

            If MultiStage Then
                For j = 0 To numStages - 1
                    ' r points at this stage's heading row. It is then advanced, so activity i
                    ' lands at row r + i directly under the heading.
                    .cells(r, 2) = Stages(j).stageName & " Construction"
                    r = r + 1
                    For i = 0 To Stages(j).Plan.numActivity - 1

                        .Cells(i + r, 2) = Stages(j).Plan.Activity(i).Name
                        .Cells(i + r, 3) = Stages(j).Plan.Activity(i).Units
                        .Cells(i + r, 4) = Stages(j).Plan.Activity(i).Quantity
                        .Cells(i + r, 5) = Stages(j).Plan.Activity(i).Production
                        .Cells(i + r, 6) = Stages(j).Plan.Activity(i).Duration
                        .Cells(i + r, 7) = Stages(j).Plan.Activity(i).DNAT
                        ' Column 8 holds Duration minus DNAT for each activity, and this is the
                        ' value the total formula adds up.
                        .Cells(i + r, 8) = Stages(j).Plan.Activity(i).Duration - Stages(j).Plan.Activity(i).DNAT

                    Next i
                    ' r skips past this stage's activities to its sub-total row, where the label
                    ' goes in column 7. r then moves on to the next stage's heading row.
                    r = r + Stages(j).Plan.numActivity
                    .cells(r, 7) = "Sub-Total ="
                    r = r + 1
                Next j

            Else

                ' In the single-plan path r stays at 17, so activity i is written to row 17 + i,
                ' ending exactly at endRow.
                For i = 0 To Plan.numActivity - 1

                    .Cells(i + r, 2) = Plan.Activity(i).Name
                    .Cells(i + r, 3) = Plan.Activity(i).Units
                    .Cells(i + r, 4) = Plan.Activity(i).Quantity
                    .Cells(i + r, 5) = Plan.Activity(i).Production
                    .Cells(i + r, 6) = Plan.Activity(i).Duration
                    .Cells(i + r, 7) = Plan.Activity(i).DNAT
                    .Cells(i + r, 8) = Plan.Activity(i).Duration - Plan.Activity(i).DNAT
                Next i

            End If

        End With

        ' ProjectName is only defaulted when empty and keeps its value on the form afterwards, so
        ' later reports suggest the same file name.
        If ProjectName = "" Then
            If SProj.ContractNo <> "" Then
                ProjectName = SProj.ContractNo
            Else
                ProjectName = "NewProject"
            End If
        End If

        SaveFile.Filter = "Expert System Report|*.xlsx"
        SaveFile.Title = "Save Report File"
        SaveFile.FileName = ProjectName & ".xlsx"

        ' Cancelling the dialog clears FileName so SaveAs is skipped. The workbook is still shown
        ' and charted, just unsaved.
        If SaveFile.ShowDialog() <> DialogResult.OK Then SaveFile.FileName = ""

        If SaveFile.FileName <> "" Then
            newXLBook.SaveAs(SaveFile.FileName)
        End If
        ' Excel is made visible before the chart is added, leaving the workbook open for the user
        ' rather than closed by this handler.
        XLApp.visible = True
        GenerateBarChart(XLApp, newXLBook)


        ' Dropping the references and forcing a collection lets the runtime release its COM
        ' wrappers for the Excel objects.
        newXLSheet = Nothing
        newXLBook = Nothing
        XLApp = Nothing
        GC.Collect()

    End Sub

End Class
