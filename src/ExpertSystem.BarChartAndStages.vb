Option Strict Off
Option Explicit On

Imports vb = Microsoft.VisualBasic
Imports System
Imports System.IO.Directory

Partial Public Class ExpertSystem
    Inherits System.Windows.Forms.Form



    Private Sub GenerateBarChart(ByVal oExcel As Object, ByVal oBook As Object)

        Dim StartIndex As Integer
        Dim i, j, k, x, y As Integer
        Dim oSheet As Object
        Dim SheetName As String
        Dim Placed As Boolean
        Dim numRows As Integer

        Dim DayCount As Long

        DayCount = 0

        On Error GoTo MyError


        SheetName = "Sheet2"

        ' Worksheets 2 and 3 are used, so the workbook needs at least three sheets. Any error
        ' shows its message and exits, leaving what was already written.
        oSheet = oBook.Worksheets(2)

        oSheet.name = "Working Day"

        With oSheet

            ' Row 1 holds the day headers, so activity i goes on row i+2.
            StartIndex = 2
            If MultiStage Then
                numRows = 1
                For i = 0 To numStages - 1
                    numRows = numRows + Stages(i).Plan.numActivity
                    numRows = numRows + 2
                Next i
            Else
                numRows = Plan.numActivity + 1
            End If

            If MultiStage Then
                For j = 0 To numStages - 1
                    .Cells(StartIndex, 2) = Stages(j).stageName + " Construction"
                    StartIndex = StartIndex + 1
                    For i = 0 To Stages(j).Plan.numActivity - 1

                        .Cells(i + StartIndex, 2) = Stages(j).Plan.Activity(i).Name
                    Next i
                    StartIndex = StartIndex + Stages(j).Plan.numActivity
                    StartIndex = StartIndex + 1
                Next j
            Else

                .columns(1).columnwidth = 30
                .columns(2).columnwidth = 1

                For i = 0 To Plan.numActivity - 1

                    .Cells(i + StartIndex, 1) = Plan.Activity(i).Name

                Next i

                For y = 0 To Plan.ProjectCalendarDays - 1

                    Placed = False

                    For x = 0 To Plan.numActivity - 1

                        ' The interval is half-open: ES is included and EF is excluded, so ES=3,
                        ' EF=5 covers days 3 and 4.
                        If Plan.Activity(x).ES <= y And Plan.Activity(x).EF > y And Plan.Activity(x).WorkableDay(y) Then

                            ' Placed is reset for each calendar day, so a day gets one working-day
                            ' column however many activities work on it. Days with no work get no
                            ' column.
                            If Not Placed Then
                                DayCount = DayCount + 1
                            End If
                            ' Working day n goes in column 2+n, so the first working day is in
                            ' column 3. Column 2 is a narrow spacer.
                            .Cells(1, 1 + 1 + DayCount) = DayCount
                            .Cells(1, 1 + 1 + DayCount).font.size = 8
                            .Columns(1 + 1 + DayCount).columnwidth = 2

                            .Cells(StartIndex + x, 1 + 1 + DayCount).interior.Color = ColorTranslator.ToOle(Color.Red)

                            Placed = True

                        End If

                    Next x


                Next y
            End If


        End With

        oSheet = Nothing

        oSheet = oBook.Worksheets(3)

        oSheet.name = "Calendar Day"

        With oSheet

            StartIndex = 2
            If MultiStage Then
                numRows = 1
                For i = 0 To numStages - 1
                    numRows = numRows + Stages(i).Plan.numActivity
                    numRows = numRows + 2
                Next i
            Else
                numRows = Plan.numActivity + 1
            End If


            If MultiStage Then

                For j = 0 To numStages - 1
                    .Cells(StartIndex, 2) = Stages(j).stageName + " Construction"
                    StartIndex = StartIndex + 1
                    For i = 0 To Stages(j).Plan.numActivity - 1

                        .Cells(i + StartIndex, 2) = Stages(j).Plan.Activity(i).Name
                    Next i
                    StartIndex = StartIndex + Stages(j).Plan.numActivity
                    StartIndex = StartIndex + 1
                Next j

            Else
                For i = 0 To Plan.numActivity - 1

                    .Cells(i + StartIndex, 1) = Plan.Activity(i).Name

                Next i

                ' set the widths ofhte columns again for the next page which is in calendar days
                For i = 0 To Plan.ProjectCalendarDays
                    .columns(i + 1).columnwidth = 0.5
                Next i

                .rows(1).rowheight = 50

                .columns(1).columnwidth = 30

                ' if there are going to be two pages, the first page of schedule will be blocked out in
                ' working days and the second page will be blocked out in calendar days.

                ' to get the second page right, just need to convert one page to the other and offset that
                ' half page up to the end of the sheet

                For y = 0 To Plan.ProjectCalendarDays - 1

                    For i = 0 To Plan.numActivity - 1

                        If Plan.Activity(i).ES <= y And Plan.Activity(i).EF > y And Plan.Activity(i).WorkableDay(y) Then

                            ' Only days on which some activity works are widened to 2. Calendar
                            ' day y goes in column y+2.
                            .Columns(y + 2).columnwidth = 2
                            .Cells(1, y + 2) = DateAdd(DateInterval.Day, y, Plan.StartDate)
                            .Cells(1, y + 2).font.size = 8
                            ' The date header is rotated 90 degrees, and row 1 is heightened to 50
                            ' so that it fits.
                            .cells(1, y + 2).orientation = 90

                            .Cells(i + StartIndex, y + 2).interior.Color = ColorTranslator.ToOle(Color.Green)

                            Placed = True

                        End If

                    Next i

                Next y
            End If
        End With

        oSheet = Nothing

Myexit:
        Exit Sub

MyError:

        MsgBox(Err.Description)
        GoTo Myexit

    End Sub

    Private Function CellString(ByVal Row1 As Integer, ByVal Column1 As Integer) As String
        'function returns a text string that represents the cell references in excel format
        'cell string is determined for a single column

        CellString = Chr(64 + Column1) & Trim(Row1)

    End Function

    Private Function RangeString(ByVal Row1 As Integer, ByVal Column1 As Integer, ByVal Row2 As Integer, ByVal Column2 As Integer) As String
        'function returns a text string that represents the cell references in excel format
        'cell string is determined for a single column

        RangeString = Chr(64 + Column1) & Trim(Row1) & ":" & Chr(64 + Column2) & Trim(Row2)

    End Function

    Public Sub MultiStageSelected(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim Item As Integer
        Dim i As Integer
        Dim j As Integer

        ' new version - all visible fields now stored in Stages(StageNo).Plan :
        frmTemplate.Close()

        ' When stage names repeat, the last match wins. When nothing matches, Item stays 0.
        For i = 0 To numStages - 1
            If CType(sender, ToolStripMenuItem).Text = Stages(i).stageName Then
                Item = i
            End If
        Next i
        j = StageNo
        MSSelected(j, Item)

    End Sub

    Public Sub MSSelected(ByVal lstNo As Integer, ByVal stSel As Integer)

        Dim k As Integer
        If StageNo <> stSel Then
            ' The working SProj, Plan and PlotPlan are saved back into the stage being left before
            ' the loop overwrites them. If the selected stage is already current, this step and
            ' the rescheduling of later stages are skipped.
            CopySProj(SProj, Stages(StageNo).SProj)
            CopyPlan(Plan, Stages(StageNo).Plan, True, 28)
            CopyPlan(PlotPlan, Stages(StageNo).PlotPlan, True, 29)
            ' Each later stage starts the day after the previous stage's recalculated finish, so
            ' the stages must be rescheduled in forward order, one after another.
            For k = lstNo + 1 To numStages - 1
                ' first copy current stage into template

                ' then copy next stage into current stage

                StageNo = k
                ' The start date is set before the stage is loaded into the working copies, so
                ' that RefreshSchedule uses it.
                Stages(StageNo).SProj.StartDate = DateAdd(DateInterval.Day, 1, Stages(StageNo - 1).SProj.FinishDate)

                CopySProj(Stages(StageNo).SProj, SProj)
                CopyPlan(Stages(StageNo).Plan, Plan, True, 30)
                CopyPlan(Stages(StageNo).PlotPlan, PlotPlan, True, 31)

                ' recalculate the schedule - this uses the current stage
                RefreshSchedule()
                CopySProj(SProj, Stages(StageNo).SProj)
                CopyPlan(Plan, Stages(StageNo).Plan, True, 32)
                CopyPlan(PlotPlan, Stages(StageNo).PlotPlan, True, 33)
            Next k
        End If
        ' then copy the required plan into the template and show
        CopySProj(Stages(stSel).SProj, SProj)
        CopyPlan(Stages(stSel).Plan, Plan, True, 34)
        CopyPlan(Stages(stSel).PlotPlan, PlotPlan, True, 35)
        StageNo = stSel
        frmTemplate.Show()
        RefreshSchedule()


    End Sub

    Private Sub ProjectInformationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectInformationToolStripMenuItem.Click
        frmProjInfo.Show()
    End Sub


End Class
