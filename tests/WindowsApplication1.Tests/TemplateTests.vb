''' <summary>
''' Exercises the template form that the new project dialog's Review button opens: it adds, deletes
''' and renames rows, edits predecessors and quantities, saves, and checks that the main window's
''' plan is rescheduled. The helpers find controls by layout rather than by name, and sort each set
''' by Top, so an index counts rows from the top. TA reads the form's TAs table, where column 0
''' holds each row's item and column 1 its predecessors. A dialog that an action opens is answered
''' from UI's queue, so WhenForm or Enter must be called before the UI.Run that opens the dialog.
''' </summary>
Public Class TemplateTests
    Private Shared Function Row(ByVal t As frmTemplate, ByVal i As Integer) As Button
        ' Row buttons are the only buttons 350 wide. ElementAt throws when there are fewer rows
        ' than the index asks for.
        Return t.Controls.OfType(Of Button)().Where(Function(b) b.Width = 350).OrderBy(Function(b) b.Top).ElementAt(i)
    End Function

    Private Shared Function Predecessors(ByVal t As frmTemplate, ByVal i As Integer) As TextBox
        Return t.Controls.OfType(Of TextBox)().Where(Function(b) b.Width = 140).OrderBy(Function(b) b.Top).ElementAt(i)
    End Function

    Private Shared Function Quantity(ByVal t As frmTemplate, ByVal i As Integer) As TextBox
        ' Quantity boxes are the text boxes that line up with Label4a's left edge.
        Return t.Controls.OfType(Of TextBox)().Where(Function(b) b.Left = t.Label4a.Left).OrderBy(Function(b) b.Top).ElementAt(i)
    End Function

    Private Shared Function TA(ByVal t As frmTemplate, ByVal column As Integer, ByVal index As Integer) As String
        Return t.TAs(column, index)
    End Function

    ''' <summary>
    ''' The test comments show choice 0 as Add Above, 1 as delete and 2 as Add Below, all applied to
    ''' the row that got the mouse down.
    ''' </summary>
    Private Shared Sub AddDelete(ByVal t As frmTemplate, ByVal index As Integer, ByVal choice As Integer)
        Raise.MouseDown(Row(t, index))
        t.lstAddDelete.SelectedIndex = choice
        Raise.Click(t.lstAddDelete)
    End Sub

    Private Shared Sub Choose(ByVal t As frmTemplate, ByVal item As String)
        ' Single throws unless the form has exactly one combo box among its direct controls, so
        ' this only works while the item chooser is showing.
        Dim chooser = t.Controls.OfType(Of ComboBox)().Single()
        chooser.SelectedItem = item
    End Sub

    Private Shared Function Review(ByVal projectType As String) As frmTemplate
        NewProjectTests.StartNewProject(0)
        UI.Run(Sub()
                   UI.Forms.frmNewProject.cmbProjectType.SelectedItem = projectType
                   UI.Forms.frmNewProject.cmdReview.PerformClick()
               End Sub)
        ' Pump lets queued events run before Open looks for the template form.
        UI.Pump()
        Return UI.Run(Function() NewProjectTests.Open(Of frmTemplate)())
    End Function

    <Fact>
    Public Sub RowsAreAddedDeletedRenamedAndTheTemplateUpdatesTheSchedule()
        Dim t = Review("Resurfacing")
        Dim est = IO.Path.Combine(IO.Path.GetTempPath(), "revised.est")
        ' Deleting the file first means the lines read back later can only come from this test's
        ' save.
        IO.File.Delete(est)
        UI.Run(Sub()
                   ' Add Above on the first row, then a critical item for it. The rows drawn before
                   ' are released.
                   Dim firstRow = Row(t, 0)
                   AddDelete(t, 0, 0)
                   ' The row button found before the add has been disposed, so a row must be
                   ' looked up again after every add or delete.
                   Assert.True(firstRow.IsDisposed)
                   Choose(t, "Tree Removal")
                   Assert.Equal("Tree Removal", TA(t, 0, 0))
                   Assert.Equal("Mobilization", TA(t, 0, 1))
                   Assert.Equal("1", TA(t, 1, 1))
                   ' Delete the new row again; the numbers close up.
                   AddDelete(t, 0, 1)
                   Assert.Equal("Mobilization", TA(t, 0, 0))
                   Assert.Equal("1", TA(t, 1, 1))
                   ' An emptied predecessor box does not stop an add; Add Below the last row.
                   Predecessors(t, 0).Text = ""
                   ' Row index 4 is the last row, so the new row lands at index 5, and its
                   ' predecessor "5" is the 1-based number of the row above it.
                   AddDelete(t, 4, 2)
                   Choose(t, "Seeding")
                   Assert.Equal("Seeding", TA(t, 0, 5))
                   Assert.Equal("5", TA(t, 1, 5))
               End Sub)
        ' A new critical item through "Other".
        UI.WhenForm(Function(f) TypeOf f Is frmNewCI, Sub(f)
                                                         Dim ci = CType(f, frmNewCI)
                                                         ci.txtName.Text = "Sign Installation"
                                                         ci.txtUnits.Text = "each"
                                                         ci.cmdOK.PerformClick()
                                                     End Sub)
        UI.Run(Sub()
                   AddDelete(t, 5, 2)
                   Choose(t, "Other")
                   Assert.Equal("Sign Installation", TA(t, 0, 6))
                   Assert.Equal(1, UI.Forms.ExpertSystem.numNewCIs)
               End Sub)
        ' Right click renames.
        UI.Enter("Cold Milling")
        UI.Run(Sub() Raise.MouseDown(Row(t, 1), MouseButtons.Right))
        UI.Enter(est, "Save")
        UI.Run(Sub()
                   Assert.Equal("Cold Milling", TA(t, 4, 1))
                   ' Predecessors and quantity.
                   Dim pred = Predecessors(t, 2)
                   pred.Text = "1, 2s"
                   ' Predecessor text is stored in upper case, and the spaces are removed before
                   ' comparing, so only the numbers and the link letter are checked.
                   Assert.Equal("1,2S", TA(t, 1, 2).Replace(" ", ""))
                   Dim qty = Quantity(t, 2)
                   qty.Text = "4000"
                   ' Raising Leave stands in for tabbing out of the box, which is when the
                   ' quantity reaches TAs.
                   Raise.Leave(qty)
                   Assert.Equal("4000", TA(t, 2, 2))
                   t.cmdSave.PerformClick()
               End Sub)
        Assert.Equal({"C-100", "7", "Mobilization", "0", "Milling", "1"}, IO.File.ReadAllLines(est).Take(6).ToArray())
        ' A delete also renumbers a reference to the last row.
        UI.Run(Sub()
                   ' Predecessor numbers are 1-based row numbers, so "7" refers to the row at
                   ' index 6; deleting the row at index 1 shifts it up, and the reference becomes
                   ' "6".
                   Predecessors(t, 0).Text = "7"
                   AddDelete(t, 1, 1)
                   Assert.Equal("6", TA(t, 1, 0))
               End Sub)
    End Sub

    <Fact>
    Public Sub ProductionFollowsTheRateSourceAndUpdateReschedules()
        Dim t = Review("Resurfacing")
        UI.Run(Sub()
                   Dim qty = Quantity(t, 2)
                   qty.Text = "4000"
                   Raise.Leave(qty)
                   t.chkCalcProd.Checked = True
                   Assert.Equal("1500", TA(t, 3, 2))
                   ' Each click moves to the next rate source. Three clicks bring the production
                   ' back to 1500, so the values repeat every three clicks.
                   t.cmdProductionRateSource.PerformClick()
                   Assert.Equal("Linear", t.cmdProductionRateSource.Text)
                   Assert.Equal("1000", TA(t, 3, 2))
                   t.cmdProductionRateSource.PerformClick()
                   Assert.Equal("1552", TA(t, 3, 2))
                   t.cmdProductionRateSource.PerformClick()
                   Assert.Equal("1500", TA(t, 3, 2))
                   t.cmdAccept.PerformClick()
                   Assert.Equal("Update", t.cmdAccept.Text)
                   Assert.True(UI.Forms.frmNewProject.cmdOK.Enabled)
               End Sub)
        NewProjectTests.Schedule()
        UI.Run(Sub()
                   Dim es = UI.Forms.ExpertSystem
                   Assert.Equal(3, es.Plan.Activity(2).Duration)
                   Dim before = es.Plan.Activity(4).ES
                   Assert.Equal(es.Plan.Activity(3).EF, before)
                   Dim pred = Predecessors(t, 4)
                   ' Predecessor "3" refers to Activity(2), one below the row number, so the row
                   ' at index 4 now follows Activity(2) rather than Activity(3).
                   pred.Text = "3"
                   Assert.True(t.cmdAccept.Enabled)
                   t.cmdAccept.PerformClick()
                   Assert.Equal(es.Plan.Activity(2).EF, es.Plan.Activity(4).ES)
                   Assert.True(es.Plan.Activity(4).ES < before)
                   ' A start-to-start link with no lag starts with its predecessor. The lag of 1
                   ' puts that start on a working day.
                   Predecessors(t, 3).Text = "3SS1"
                   t.cmdAccept.PerformClick()
                   pred.Text = "4SS0"
                   t.cmdAccept.PerformClick()
                   Assert.True(es.Plan.Activity(4).WorkableDay(es.Plan.Activity(3).ES))
                   Assert.Equal(es.Plan.Activity(3).ES, es.Plan.Activity(4).ES)
               End Sub)
    End Sub

    <Fact>
    Public Sub RowsAddedInUpdateModeAreScheduledUnderTheirOwnNames()
        Dim t = Review("Resurfacing")
        ' The rename answer is queued before the right click that opens its box; accepting then
        ' puts the renamed row into the plan.
        UI.Enter("Cold Milling 2in")
        UI.Run(Sub()
                   Raise.MouseDown(Row(t, 1), MouseButtons.Right)
                   t.cmdAccept.PerformClick()
               End Sub)
        NewProjectTests.Schedule()
        UI.Run(Sub()
                   Dim es = UI.Forms.ExpertSystem
                   ' Below the last row: the new activity gets working days and follows the last one.
                   AddDelete(t, 4, 2)
                   Choose(t, "Seeding")
                   Dim qty = Quantity(t, 5)
                   qty.Text = "12"
                   Raise.Leave(qty)
                   t.cmdAccept.PerformClick()
                   Assert.Equal("Seeding", es.Plan.Activity(5).Name)
                   Assert.True(es.Plan.Activity(5).ES >= es.Plan.Activity(4).EF)
                   Assert.True(es.Plan.Activity(5).WorkableDay(es.Plan.Activity(5).ES))
                   ' Beside a renamed row: the new row shows its own item, with no quantity.
                   AddDelete(t, 1, 2)
                   Choose(t, "Seeding")
                   Assert.Equal("Seeding", Row(t, 2).Text)
                   ' Joining the three cells checks in one assertion that the new row's quantity
                   ' and its columns 4 and 5 are all empty.
                   Assert.Equal("", TA(t, 2, 2) & TA(t, 4, 2) & TA(t, 5, 2))
                   Assert.Equal("Cold Milling 2in", Row(t, 1).Text)
                   t.cmdAccept.PerformClick()
                   Assert.Equal("Seeding", es.Plan.Activity(2).Name)
                   ' An empty PseudoNym means the activity keeps its item name rather than taking
                   ' the renamed row's text.
                   Assert.Equal("", es.Plan.Activity(2).PseudoNym)
               End Sub)
    End Sub
End Class
