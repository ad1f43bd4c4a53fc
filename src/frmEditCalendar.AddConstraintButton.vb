' Acts on the selected plot constraint according to the current caption of cmdAddConstraint:
' "Delete" removes the entry from ExpertSystem.PlotConstraints, "Modify" writes the editor fields
' back into it, and "Add" just calls AddConstraint. Delete and Modify both set numPlotConstraints
' to zero, clear lstConstraints and then load each kept entry in order into the editor controls,
' setting temperatureNum, before calling AddConstraint for it. Updating stays True for the whole
' of that replay. Every click ends by resetting the caption to "Add", setting Changed, clearing
' StartPicked and warning about duplicate Rain or Weekend constraints.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D

Partial Public Class frmEditCalendar
    Inherits System.Windows.Forms.Form

    Private Sub cmdAddConstraint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddConstraint.Click
        '*** This subroutine makes changes to the highlighted constraint.
        '*** It either deletes it, or modifies it to display changes made
        '*** and stores the changes.
        '*** The intent is for this routine to add constraints, but there
        '*** is no way to pick a PlotNo when adding.  Otherwise, we'd
        '*** need to allow them to have both start and end times.
        '************************************************************

        Dim i As Integer
        Dim thing As Control
        Dim originalNumConstraints As Integer
        Dim selectedConstraint As Integer
        Dim RainCount As Integer
        Dim WeekendCount As Integer

        If cmdAddConstraint.Text = "Delete" Then

            Updating = True

            '*** First find which constraint is selected
            selectedConstraint = lstConstraints.SelectedIndex
            '*** Now reset the number of constraints
            '*** If it was a temperature constraint, then we need to
            '*** see if there are less temp limits for this row and return
            '*** the buttons to their original state.  This means the
            '*** Modify and Delete buttons on the selected row, and the
            '*** temperature buttons on the old row for everything else.
            If Mid(txtConstraintName.Text, 1, 11) = "Temperature" Then
                For Each thing In Me.Controls
                    If TypeOf thing Is System.Windows.Forms.Button Then
                        ' A button's row is found by its vertical position: (tempNo - scroll
                        ' value) * (rowHeight + 5) + picMap.Top. With tempNo 3, vsbTempCons.Value
                        ' 1 and rowHeight 20, that is picMap.Top + 50. The selected entry's tempNo
                        ' is read here, before the entries below are shifted up.
                        If thing.Top = (ExpertSystem.PlotConstraints(selectedConstraint).tempNo - vsbTempCons.Value) * (rowHeight + 5) + picMap.Top _
                            And (thing.Text = "Add" Or thing.Text = "Upd") Then
                            thing.Visible = True
                        End If
                    End If
                Next thing
            End If

            lstConstraints.Items.Clear()
            ' The old count is saved because numPlotConstraints is set to zero before the replay
            ' loop.
            originalNumConstraints = ExpertSystem.numPlotConstraints
            ExpertSystem.numPlotConstraints = 0

            ' Entries after the deleted one move up one slot. With four entries and index 1
            ' deleted, entry 0 is replayed in place, entry 2 is copied into slot 1 and entry 3
            ' into slot 2.
            For i = 0 To originalNumConstraints - 1
                If i <> selectedConstraint Then
                    ' The editor controls are loaded from entry i before any copy, so the values
                    ' replayed are those of the entry being kept.
                    cmbConstraintType.Text = ExpertSystem.PlotConstraints(i).Type
                    txtConstraintName.Text = ExpertSystem.PlotConstraints(i).Name
                    cmbActivity.Text = ExpertSystem.PlotConstraints(i).Activity
                    chkAllYears.Checked = ExpertSystem.PlotConstraints(i).AllYears
                    ' All-years constraints are shown without a year through CStrDateWOYear. Other
                    ' constraints show the stored dates as they are.
                    If chkAllYears.Checked Then
                        txtFirstDay.Text = CStrDateWOYear(ExpertSystem.PlotConstraints(i).FirstDay)
                        txtLastDay.Text = CStrDateWOYear(ExpertSystem.PlotConstraints(i).LastDay)
                    Else
                        txtFirstDay.Text = ExpertSystem.PlotConstraints(i).FirstDay
                        txtLastDay.Text = ExpertSystem.PlotConstraints(i).LastDay
                    End If
                    If i > selectedConstraint Then
                        ' Every field, tempNo included, is copied down one slot.
                        ExpertSystem.PlotConstraints(i - 1).Type = ExpertSystem.PlotConstraints(i).Type
                        ExpertSystem.PlotConstraints(i - 1).Name = ExpertSystem.PlotConstraints(i).Name
                        ExpertSystem.PlotConstraints(i - 1).FirstDay = ExpertSystem.PlotConstraints(i).FirstDay
                        ExpertSystem.PlotConstraints(i - 1).LastDay = ExpertSystem.PlotConstraints(i).LastDay
                        ExpertSystem.PlotConstraints(i - 1).Activity = ExpertSystem.PlotConstraints(i).Activity
                        ExpertSystem.PlotConstraints(i - 1).ActivityNo = ExpertSystem.PlotConstraints(i).ActivityNo
                        ExpertSystem.PlotConstraints(i - 1).AllYears = ExpertSystem.PlotConstraints(i).AllYears
                        ExpertSystem.PlotConstraints(i - 1).tempNo = ExpertSystem.PlotConstraints(i).tempNo
                    End If
                    ' temperatureNum is set to this entry's tempNo before AddConstraint is called
                    ' for it.
                    temperatureNum = ExpertSystem.PlotConstraints(i).tempNo

                    AddConstraint()
                End If
            Next i

            Updating = False

        End If

        If cmdAddConstraint.Text = "Modify" Then

            Updating = True

            '*** First find which constraint is selected
            selectedConstraint = lstConstraints.SelectedIndex
            ExpertSystem.PlotConstraints(selectedConstraint).Type = cmbConstraintType.Text
            ExpertSystem.PlotConstraints(selectedConstraint).Name = txtConstraintName.Text
            ExpertSystem.PlotConstraints(selectedConstraint).Activity = cmbActivity.Text
            ExpertSystem.PlotConstraints(selectedConstraint).AllYears = chkAllYears.Checked
            If chkAllYears.Checked Then
                ' An all-years date typed without a year is completed with the year of
                ' PlotPlan.StartDate, so "3/15" becomes "3/15/" plus that year. If neither form
                ' parses, the stored date stays unchanged.
                If IsDate(txtFirstDay.Text) Then
                    ExpertSystem.PlotConstraints(selectedConstraint).FirstDay = txtFirstDay.Text
                ElseIf IsDate(txtFirstDay.Text & "/" & VB.Year(ExpertSystem.PlotPlan.StartDate)) Then
                    ExpertSystem.PlotConstraints(selectedConstraint).FirstDay = txtFirstDay.Text & "/" & VB.Year(ExpertSystem.PlotPlan.StartDate)
                End If
                If IsDate(txtLastDay.Text) Then
                    ExpertSystem.PlotConstraints(selectedConstraint).LastDay = txtLastDay.Text
                ElseIf IsDate(txtLastDay.Text & "/" & VB.Year(ExpertSystem.PlotPlan.StartDate)) Then
                    ExpertSystem.PlotConstraints(selectedConstraint).LastDay = txtLastDay.Text & "/" & VB.Year(ExpertSystem.PlotPlan.StartDate)
                End If
            Else
                ' Dates for constraints that are not all-years are stored exactly as typed, with
                ' no IsDate check.
                ExpertSystem.PlotConstraints(selectedConstraint).FirstDay = txtFirstDay.Text
                ExpertSystem.PlotConstraints(selectedConstraint).LastDay = txtLastDay.Text
            End If

            lstConstraints.Items.Clear()
            originalNumConstraints = lstConstraints.Items.Count
            ' The replay covers every entry, including the one just modified, and rebuilds
            ' lstConstraints from the stored values.
            originalNumConstraints = ExpertSystem.numPlotConstraints
            ExpertSystem.numPlotConstraints = 0

            For i = 0 To originalNumConstraints - 1
                cmbConstraintType.Text = ExpertSystem.PlotConstraints(i).Type
                txtConstraintName.Text = ExpertSystem.PlotConstraints(i).Name
                cmbActivity.Text = ExpertSystem.PlotConstraints(i).Activity
                chkAllYears.Checked = ExpertSystem.PlotConstraints(i).AllYears
                If chkAllYears.Checked Then
                    txtFirstDay.Text = CStrDateWOYear(ExpertSystem.PlotConstraints(i).FirstDay)
                    txtLastDay.Text = CStrDateWOYear(ExpertSystem.PlotConstraints(i).LastDay)
                Else
                    txtFirstDay.Text = ExpertSystem.PlotConstraints(i).FirstDay
                    txtLastDay.Text = ExpertSystem.PlotConstraints(i).LastDay
                End If
                temperatureNum = ExpertSystem.PlotConstraints(i).tempNo

                AddConstraint()

            Next i

            Updating = False

        End If

        If cmdAddConstraint.Text = "Add" Then AddConstraint()
        cmdAddConstraint.Text = "Add"
        Changed = True
        StartPicked = False

        ' The counts are taken from the list as it stands after any delete, modify or add.
        RainCount = 0
        WeekendCount = 0
        For i = 0 To ExpertSystem.numPlotConstraints - 1
            ' Types are matched by prefix: the first 4 characters against "Rain" and the first 8
            ' against "Weekends".
            If Mid(ExpertSystem.PlotConstraints(i).Type, 1, 4) = "Rain" Then
                RainCount = RainCount + 1
            End If
            If Mid(ExpertSystem.PlotConstraints(i).Type, 1, 8) = "Weekends" Then
                WeekendCount = WeekendCount + 1
            End If
        Next i

        ' Duplicates only cause a warning. Both constraints stay in the list until the user
        ' deletes one.
        If RainCount >= 2 Then MsgBox("Only one Rain constraint can be selected.  Delete additional constraints.", , "Multiple Rain Constraints")
        If WeekendCount >= 2 Then MsgBox("Only one Weekend constraint can be selected.  Delete additional constraints.", , "Multiple Weekend Constraints")
    End Sub

End Class
