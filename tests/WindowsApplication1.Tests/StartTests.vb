''' <summary>
''' Checks what the start form's new-project path leaves behind, reading the program's forms on the
''' UI thread: the main window is visible with its start action and county data loaded, and the new
''' project dialog is open with its choices and default dates.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub NewProjectOnTheStartFormOpensTheMainWindowAndTheNewProjectDialog()
        NewProjectTests.NewProjectOnTheStartForm()
        UI.Run(Sub()
                   Dim es = UI.Forms.ExpertSystem
                   Assert.Equal("NewProject", es.StartAction)
                   Assert.True(es.Visible)
                   Assert.Equal("County 102", es.CountyGeography(101).Name)
                   Assert.Equal("9", es.CountyGeography(101).District)
                   Dim np = UI.Forms.frmNewProject
                   Assert.True(np.Visible)
                   ' The items are cast to strings, so the array comparison checks both the order
                   ' and the number of project types.
                   Assert.Equal({"Resurfacing", "Reconstruction", "Culverts - Series", "Multi-Stage", "Saved Template"}, np.cmbProjectType.Items.Cast(Of String)().ToArray())
                   Assert.Equal("1/22/2027", np.cmbLettingDate.Text)
                   Assert.Equal("3/8/2027", np.txtStartDate.Text)
               End Sub)
    End Sub
End Class
