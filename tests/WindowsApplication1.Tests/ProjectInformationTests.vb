''' <summary>
''' Checks that the Project Information window shows the values entered during New Project and
''' stores edits on OK. Cancel must return to the schedule without reopening New Project or changing
''' the plan.
''' </summary>
Public Class ProjectInformationTests
    <Fact>
    Public Sub ProjectInformationShowsAndStoresTheProjectsValues()
        NewProjectTests.StartNewProject(0)
        NewProjectTests.ReviewAndAccept("Resurfacing")
        NewProjectTests.Schedule()
        UI.Run(Sub() UI.Forms.ExpertSystem.ProjectInformationToolStripMenuItem.PerformClick())
        UI.Pump()
        UI.Run(Sub()
                   Dim pi = UI.Forms.frmProjInfo
                   Assert.Equal("C-100", pi.txtProject.Text)
                   Assert.Equal("US 45", pi.txtRoute.Text)
                   ' On reopening, the county appears in txtCounty, not in the county list.
                   Assert.Equal("County 55", pi.txtCounty.Text)
                   pi.txtSection.Text = "12-3"
                   pi.txtDescription.Text = "Resurface"
                   pi.txtScheduler.Text = "J. Doe"
                   pi.cmdOK.PerformClick()
                   ' The edits are on SProj as soon as OK returns.
                   Dim sp = UI.Forms.ExpertSystem.SProj
                   Assert.Equal("12-3", sp.Section)
                   Assert.Equal("Resurface", sp.Description)
                   Assert.Equal("J. Doe", sp.Scheduler)
                   Assert.Equal("C-100", sp.ContractNo)
               End Sub)
        ' Cancel goes back to the schedule.
        UI.Run(Sub() UI.Forms.ExpertSystem.ProjectInformationToolStripMenuItem.PerformClick())
        UI.Pump()
        UI.Run(Sub() UI.Forms.frmProjInfo.cmdCancel.PerformClick())
        UI.Pump()
        UI.Run(Sub()
                   ' No visible New Project form means Cancel went back to the schedule.
                   Assert.False(Application.OpenForms.OfType(Of frmNewProject)().Any(Function(f) f.Visible))
                   Assert.Equal(5, UI.Forms.ExpertSystem.Plan.numActivity)
               End Sub)
    End Sub
End Class
