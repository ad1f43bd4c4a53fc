''' <summary>
''' Opens a saved template file during New Project and checks that it becomes a new template library
''' entry and then the scheduled plan. The file lists a contract, an activity count, and each
''' activity's name followed by its predecessors.
''' </summary>
Public Class SavedTemplateTests
    <Fact>
    Public Sub SavedTemplateBecomesTheProjectTemplate()
        Dim est = IO.Path.Combine(IO.Path.GetTempPath(), "saved.est")
        IO.File.WriteAllLines(est, {"C-7", "3", "Earth Excavation", "0", "Aggregate Base Course", "1", "Seeding", "1,2"})
        NewProjectTests.StartNewProject(0)
        UI.Enter(est, "Open")
        NewProjectTests.ReviewAndAccept("Saved Template")
        UI.Run(Sub()
                   Dim es = UI.Forms.ExpertSystem
                   ' The saved template is appended as the fifth template, index 4, and becomes
                   ' the current one.
                   Assert.Equal(5, es.numTemplates)
                   Assert.Equal(4, es.TemplateNo)
                   Assert.Equal({"Earth Excavation", "Aggregate Base Course", "Seeding"}, es.TemplateLibrary(4).ActivityName)
               End Sub)
        NewProjectTests.Schedule()
        UI.Run(Sub()
                   Dim es = UI.Forms.ExpertSystem
                   Assert.Equal(3, es.Plan.numActivity)
                   Assert.Equal("Seeding", es.Plan.Activity(2).Name)
                   Assert.Equal("1,2", es.Plan.Activity(2).PredString)
                   ' With predecessors 1 and 2, Seeding starts no earlier than the early finish of
                   ' the activity at index 1.
                   Assert.True(es.Plan.Activity(2).ES >= es.Plan.Activity(1).EF)
               End Sub)
    End Sub
End Class
