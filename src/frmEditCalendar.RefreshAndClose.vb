' Redraws the constraint list as fixed-width text rows, strips the year from dates of constraints
' that apply to all years, and handles the calendar editor's close and redraw events.
' RefreshConstraints builds each row from the column widths in newCCW, then adopts those widths
' into CCW, and calls CStrDateWOYear for year-free dates. Closing may first run the save handler,
' then hands the stage number back to ExpertSystem and refreshes the schedule.
Partial Public Class frmEditCalendar
    Inherits System.Windows.Forms.Form

    Private Sub RefreshConstraints(ByRef PCs() As Constraint)
        Dim constr As Integer, j As Integer
        Dim cellString As String
        Dim numSpaces As Integer
        Dim Paren As Boolean
        Dim CloseParen As Boolean

        ' The row count is read from the list before it is cleared, so PCs must hold at least that
        ' many entries, and the number of rows never changes here.
        Dim numItems As Integer = lstConstraints.Items.Count
        lstConstraints.Items.Clear()
        For constr = 0 To numItems - 1
            'Constraint Type
            cellString = Mid(PCs(constr).Type, 1, newCCW(0))
            numSpaces = newCCW(0) - Len(PCs(constr).Type)
            If numSpaces < 0 Then numSpaces = 0
            For j = 1 To numSpaces + 2
                cellString = cellString & " "
            Next j

            'Constraint Name
            cellString = cellString & Mid(PCs(constr).Name, 1, newCCW(1))
            numSpaces = newCCW(1) - Len(PCs(constr).Name)
            If numSpaces < 0 Then numSpaces = 0
            For j = 1 To numSpaces + 2
                cellString = cellString & " "
            Next j

            'First Day
            If PCs(constr).AllYears = True Then
                cellString = cellString & Mid(CStrDateWOYear(PCs(constr).FirstDay), 1, newCCW(2))
                numSpaces = newCCW(2) - Len(CStrDateWOYear(PCs(constr).FirstDay))
                If numSpaces < 0 Then numSpaces = 0
                For j = 1 To numSpaces + 2
                    cellString = cellString & " "
                Next j

                'Last Day
                cellString = cellString & Mid(CStrDateWOYear(PCs(constr).LastDay), 1, newCCW(3))
                numSpaces = newCCW(3) - Len(CStrDateWOYear(PCs(constr).LastDay))
                If numSpaces < 0 Then numSpaces = 0
                For j = 1 To numSpaces + 2
                    cellString = cellString & " "
                Next j
            Else
                cellString = cellString & Mid(PCs(constr).FirstDay, 1, newCCW(2))
                numSpaces = newCCW(2) - Len(CStr(PCs(constr).FirstDay))
                If numSpaces < 0 Then numSpaces = 0
                For j = 1 To numSpaces + 2
                    cellString = cellString & " "
                Next j

                'Last Day
                cellString = cellString & Mid(PCs(constr).LastDay, 1, newCCW(3))
                numSpaces = newCCW(3) - Len(CStr(PCs(constr).LastDay))
                If numSpaces < 0 Then numSpaces = 0
                For j = 1 To numSpaces + 2
                    cellString = cellString & " "
                Next j
            End If

            'Lead Activity
            'Check to see whether to add a "(" before the activity
            'Such as if we have a percent type constraint to the start or
            'end of an activity
            Paren = False
            ' When the type contains "!" and the activity does not, the last two characters of the
            ' type are appended after the activity.
            For j = 1 To Len(PCs(constr).Type)
                If Mid(PCs(constr).Type, j, 1) = "!" Then Paren = True
            Next j
            cellString = cellString & PCs(constr).Activity
            'Check to see whether to add a ")"
            CloseParen = False
            For j = 1 To Len(PCs(constr).Activity)
                If Mid(PCs(constr).Activity, j, 1) = "!" Then CloseParen = True
            Next j
            If Paren = True And Not CloseParen Then
                cellString = cellString & Mid(PCs(constr).Type, Len(PCs(constr).Type) - 1, 2)
            End If

            lstConstraints.Items.Add(cellString)
        Next constr

        For constr = 0 To 3
            CCW(constr) = newCCW(constr)
        Next constr
    End Sub
    Private Function CStrDateWOYear(ByVal DateValue As Date) As String
        Dim DateString As String
        Dim i As Integer

        DateString = DateValue
        i = 0
        ' Each loop moves i to the next "/" or to the end of the text, so after two passes Mid
        ' keeps everything before the second slash: "3/15/2020" stops at i = 5 and yields "3/15".
        ' The date-to-text conversion uses the current culture, so the result depends on its
        ' format.
        Do : i = i + 1 : Loop Until Mid$(DateString, i, 1) = "/" Or i >= Len(DateString)
        Do : i = i + 1 : Loop Until Mid$(DateString, i, 1) = "/" Or i >= Len(DateString)

        CStrDateWOYear = Mid$(DateString, 1, i - 1)
    End Function
    Private Function CStrTextWOYear(ByVal DateText As String) As String
        Dim i As Integer
        i = 0
        Do : i = i + 1 : Loop Until Mid$(DateText, i, 1) = "/" Or i >= Len(DateText)
        Do : i = i + 1 : Loop Until Mid$(DateText, i, 1) = "/" Or i >= Len(DateText)

        CStrTextWOYear = Mid$(DateText, 1, i - 1)
    End Function
    Private Function CheckAllYears(ByVal DateText As String) As Boolean
        Dim i As Integer
        CheckAllYears = False
        i = 0
        Do : i = i + 1 : Loop Until Mid$(DateText, i, 1) = "/" Or i >= Len(DateText)
        Do : i = i + 1 : Loop Until Mid$(DateText, i, 1) = "/" Or i >= Len(DateText)
        ' True when the second scan reached the end of the text, as for "3/15" (i = 4 = length);
        ' "3/15/2020" stops at i = 5 and gives False.
        If i = Len(DateText) Then CheckAllYears = True
    End Function
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        'Close the current form
        If Changed = True Or Not InitialSave Then
            ' Yes saves as the Save button does, so a stage also keeps the saved calendar.
            If MsgBox("Save Changes?", MsgBoxStyle.YesNo, "Changes were made.") = MsgBoxResult.Yes Then cmdSave_Click(sender, e)
        End If
        ' The stage number is set back to calStageNo after any save, before the schedule is
        ' refreshed and the form closes.
        ExpertSystem.StageNo = calStageNo
        ExpertSystem.RefreshSchedule()
        Me.Close()
    End Sub
    Private Sub vsbTempCons_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsbTempCons.ValueChanged
        ' The strip from 5 pixels above picMap to its bottom edge goes to RemoveControls before
        ' ShowTemperatureConstraints runs, so each scrollbar change redraws that area.
        Call RemoveControls(Me, picMap.Top - 5, picMap.Top + picMap.Height)

        Call ShowTemperatureConstraints()
    End Sub
    Private Sub chkRandTempConstr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRandTempConstr.CheckedChanged
        Me.Refresh()
    End Sub
End Class
