''' <summary>
''' Shared steps that take a fresh run from the start form to a scheduled project, plus two facts
''' that use them. The steps must run in order: StartNewProject, then ReviewAndAccept, then
''' Schedule. Other test classes reuse them. Schedule registers its dialog answers and the calendar
''' editor handler before it presses OK, because those windows open while OK runs.
''' </summary>
Public Class NewProjectTests
    ''' <summary>
    ''' The most recently opened form of the given type. Last throws if none is open.
    ''' </summary>
    Friend Shared Function Open(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    ''' <summary>A fresh run's start form, and New Project on it.</summary>
    Friend Shared Sub NewProjectOnTheStartForm()
        UI.Fresh()
        UI.Run(Sub()
                   UI.Forms.frmCALTALIA.Show()
                   ' New Project is clicked on the UI thread, and the Pump after it lets the New
                   ' Project form appear.
                   UI.Forms.frmCALTALIA.cmdNewProject.PerformClick()
               End Sub)
        UI.Pump()
    End Sub

    ''' <summary>
    ''' New Project from the start form up to the project type: letting date, then Project
    ''' Information with a county of the chosen district.
    ''' </summary>
    Friend Shared Sub StartNewProject(ByVal lettingIndex As Integer)
        NewProjectOnTheStartForm()
        UI.Run(Sub()
                   ' The letting date index chooses the date that the start date is derived from.
                   UI.Forms.frmNewProject.cmbLettingDate.SelectedIndex = lettingIndex
                   UI.Forms.frmNewProject.cmdProjInfo.PerformClick()
               End Sub)
        UI.Pump()
        UI.Run(Sub()
                   Dim pi = UI.Forms.frmProjInfo
                   pi.txtProject.Text = "C-100"
                   pi.txtRoute.Text = "US 45"
                   ' District index 4 limits the county list. County 55 is then picked from that
                   ' list.
                   pi.cmbDistrict.SelectedIndex = 4
                   pi.cmbCounty.SelectedItem = "County 55"
                   pi.cmdOK.PerformClick()
               End Sub)
        UI.Pump()
    End Sub

    ''' <summary>Picks the project type, reviews and accepts its template.</summary>
    Friend Shared Sub ReviewAndAccept(ByVal projectType As String)
        UI.Run(Sub()
                   UI.Forms.frmNewProject.cmbProjectType.SelectedItem = projectType
                   UI.Forms.frmNewProject.cmdReview.PerformClick()
               End Sub)
        UI.Pump()
        UI.Run(Sub() Open(Of frmTemplate)().cmdAccept.PerformClick())
    End Sub

    ''' <summary>OK on New Project; the calendar editor that opens is saved and closed.</summary>
    Friend Shared Sub Schedule(Optional ByVal saveAs As String = Nothing)
        ' Handles the calendar editor when it opens during OK by saving and then closing it.
        UI.WhenForm(Function(f) TypeOf f Is frmEditCalendar, Sub(f)
                                                                 CType(f, frmEditCalendar).cmdSave.PerformClick()
                                                                 CType(f, frmEditCalendar).cmdClose.PerformClick()
                                                             End Sub)
        ' Answers the save prompt that OK raises. With a path, the answer is Yes and the path is
        ' entered in the Save dialog.
        If saveAs Is Nothing Then
            UI.Click("No")
        Else
            UI.Click("Yes")
            UI.Enter(saveAs, "Save")
        End If
        UI.Run(Sub() UI.Forms.frmNewProject.cmdOK.PerformClick())
        UI.Pump()
    End Sub

    <Fact>
    Public Sub NewProjectIsScheduledFromTheLettingDateAndTheReviewedTemplate()
        StartNewProject(1)
        UI.Run(Sub()
                   Dim np = UI.Forms.frmNewProject
                   Assert.True(np.cmbProjectType.Visible)
                   ' With letting date 3/5/2027, the start is 45 days later, 4/19/2027.
                   Assert.Equal("3/5/2027", np.cmbLettingDate.Text)
                   Assert.Equal("4/19/2027", np.txtStartDate.Text)
                   np.txtDaysToAward.Text = "40"
                   ' Ten more days to award move the start ten days, from 4/19 to 4/29. Setting
                   ' the value back to 30 restores the 4/19 start checked after scheduling.
                   Assert.Equal("4/29/2027", np.txtStartDate.Text)
                   np.txtDaysToAward.Text = "30"
                   Assert.Equal("C-100", UI.Forms.ExpertSystem.SProj.ContractNo)
                   Assert.Equal("County 55", UI.Forms.ExpertSystem.SProj.County)
               End Sub)
        ReviewAndAccept("Resurfacing")
        Schedule()
        UI.Run(Sub()
                   Dim es = UI.Forms.ExpertSystem
                   Assert.Equal(0, UI.Pending())
                   Assert.Equal(5, es.Plan.numActivity)
                   Assert.Equal(#4/19/2027#, es.SProj.StartDate)
                   Assert.True(es.SProj.FinishDate > es.SProj.StartDate)
                   Assert.True(es.PlotCalendarDefined)
               End Sub)
    End Sub

    <Fact>
    Public Sub MasterActivityRepeatsItsSubTemplate()
        NewProjectTests.StartNewProject(0)
        NewProjectTests.ReviewAndAccept("Reconstruction")
        ' Answers the repeat count that the master activity asks for.
        UI.Enter("2")
        Schedule()
        UI.Run(Sub()
                   Dim es = UI.Forms.ExpertSystem
                   Assert.Equal(0, UI.Pending())
                   ' Activity 3 is the master. Its sub-template runs twice.
                   Dim master = es.Plan.Activity(3)
                   Assert.Equal("Culverts - Series", master.Name)
                   Assert.True(master.MasterActivity)
                   Assert.Equal(2, master.Master.numRepeats)
                   Assert.Equal("Pipe Culverts", master.Master.Plan.Activity(0).Name)
                   Assert.True(master.Duration > 0)
                   ' Activity 5 cannot start before the master's early finish.
                   Assert.True(es.Plan.Activity(5).ES >= master.EF)
               End Sub)
    End Sub
End Class
