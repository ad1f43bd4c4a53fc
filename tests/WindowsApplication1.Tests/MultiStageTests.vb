Public Class MultiStageTests
    Private Shared Sub ReviewStage(ByVal np As frmNewProject, ByVal stage As Integer, ByVal template As String, Optional ByVal illegal As String = Nothing)
        Dim top = np.cmdReview.Top + stage * 30
        Dim combo = np.Controls.OfType(Of ComboBox)().Single(Function(c) c.Top = top And c.Width = 350)
        combo.SelectedItem = template
        Dim review = np.Controls.OfType(Of Button)().Single(Function(b) b.Top = top And b.Text = "Review")
        Assert.True(review.Enabled)
        Raise.MouseDown(review)
        Assert.False(review.Enabled)
        Dim t = NewProjectTests.Open(Of frmTemplate)()
        Assert.StartsWith("Stage " & (stage + 1) & " Template Review - " & template, t.Text)
        If illegal IsNot Nothing Then
            ' An illegal predecessor keeps the stage's review open until it is corrected.
            Dim pred = t.Controls.OfType(Of TextBox)().Where(Function(b) b.Width = 140).OrderBy(Function(b) b.Top).ElementAt(1)
            Dim given = pred.Text
            pred.Text = illegal
            t.cmdAccept.PerformClick()
            Assert.True(t.Visible)
            Assert.Equal(stage, np.numStagesReviewed)
            pred.Text = given
        End If
        t.cmdAccept.PerformClick()
    End Sub

    <Fact>
    Public Sub StagesAreScheduledInOrderAndTheMenuSwitchesBetweenThem()
        NewProjectTests.StartNewProject(0)
        ' A cancelled stage count defines no stage, and Define Stages stays.
        UI.Click("Cancel")
        UI.Enter("2")
        ' Rejected, for stage 1's illegal predecessor.
        UI.Click("OK")
        UI.Run(Sub()
                   Dim np = UI.Forms.frmNewProject
                   np.cmbProjectType.SelectedItem = "Multi-Stage"
                   Assert.Equal("Define Stages", np.cmdReview.Text)
                   np.cmdReview.PerformClick()
                   Assert.True(np.cmdReview.Visible)
                   np.cmdReview.PerformClick()
                   ReviewStage(np, 0, "Resurfacing", "1x")
                   Assert.Equal(1, np.numStagesReviewed)
                   Assert.False(np.cmdOK.Enabled)
                   ReviewStage(np, 1, "Reconstruction")
                   Assert.True(np.cmdOK.Enabled)
               End Sub)
        ' Stage 1 opens the calendar editor, and Close saves it; stage 2's master asks for its
        ' repeats; the project is saved at the end of OK.
        UI.WhenForm(Function(f) TypeOf f Is frmEditCalendar, Sub(f) CType(f, frmEditCalendar).cmdClose.PerformClick())
        UI.Click("Yes")
        UI.Enter("2")
        Dim atOK = IO.Path.Combine(IO.Path.GetTempPath(), "stagesok.esp")
        IO.File.Delete(atOK)
        UI.Click("Yes")
        UI.Enter(atOK, "Save")
        UI.Run(Sub() UI.Forms.frmNewProject.cmdOK.PerformClick())
        Dim es = UI.Run(Function() UI.Forms.ExpertSystem)
        UI.Run(Sub()
                   Assert.Equal(0, UI.Pending())
                   Assert.Equal(2, es.numStages)
                   Assert.Equal(5, es.Stages(0).Plan.numActivity)
                   Assert.Equal(8, es.Stages(1).Plan.numActivity)
                   Assert.Equal(#3/8/2027#, es.Stages(0).SProj.StartDate)
                   Assert.Equal(es.Stages(0).SProj.FinishDate.AddDays(1), es.Stages(1).SProj.StartDate)
                   Dim items = es.MultiStageToolStripMenuItem.DropDownItems.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToArray()
                   Assert.Equal({"Stage 1", "Stage 2"}, items)
                   Assert.Equal(0, es.StageNo)
                   Assert.Equal(5, es.Plan.numActivity)
                   es.MultiStageToolStripMenuItem.DropDownItems(1).PerformClick()
                   Assert.Equal(1, es.StageNo)
                   Assert.Equal(8, es.Plan.numActivity)
                   Assert.Equal(es.Stages(1).SProj.StartDate, es.SProj.StartDate)
               End Sub)
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "stages.esp")
        SaveOpenTests.SaveAs(es, path)
        ' The file saved at the end of OK already holds every stage as scheduled. Only a stage
        ' plan's length, the line before its 3653-day array size, follows how often it was refreshed.
        Dim viewed = IO.File.ReadAllLines(path), saved = IO.File.ReadAllLines(atOK)
        Assert.Equal(viewed.Length, saved.Length)
        Assert.All(Enumerable.Range(0, viewed.Length).Where(Function(i) viewed(i) <> saved(i)), Sub(i) Assert.Equal("3653", viewed(i + 1)))
        Dim starts = UI.Run(Function() es.Stages.Take(2).Select(Function(s) s.SProj.StartDate & " " & s.SProj.FinishDate & " " & s.Plan.numActivity).ToArray())
        Dim opened = SaveOpenTests.OpenProject(path)
        UI.Run(Sub()
                   Assert.Equal(0, UI.Pending())
                   Assert.True(opened.MultiStage)
                   Assert.Equal(starts, opened.Stages.Take(2).Select(Function(s) s.SProj.StartDate & " " & s.SProj.FinishDate & " " & s.Plan.numActivity).ToArray())
                   Assert.Equal(2, opened.MultiStageToolStripMenuItem.DropDownItems.Count)
                   opened.OpenFile = New OpenFileDialog()
               End Sub)
        ' A version 1.0 file, with no stages, opened next is read as a single-stage project: its
        ' header, then stage 1's schedule.
        Dim old = IO.Path.Combine(IO.Path.GetTempPath(), "version1.esp")
        IO.File.WriteAllLines(old, viewed.Skip(3).Take(17).Concat(viewed.Skip(22).TakeWhile(Function(l) l <> "Stage 2")))
        UI.Enter(old, "Open")
        UI.Run(Sub() opened.OpenProjectToolStripMenuItem.PerformClick())
        UI.Pump()
        UI.Run(Sub()
                   Assert.False(opened.MultiStage)
                   Assert.Equal(5, opened.Plan.numActivity)
               End Sub)
    End Sub
End Class
