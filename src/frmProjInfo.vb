''' <summary>
''' Edits a schedule project's header fields. Load fills the text boxes from ExpertSystem.SProj and
''' fills the county and district lists. OK copies the boxes into the main project and into each
''' stage's project. The county text box and combo box sit at the same spot and swap visibility.
''' Picking a district narrows the county list, and picking a county records its index in
''' ExpertSystem.CountyNo. OK and Cancel both clear ProjInfoOpen and may show frmNewProject again.
''' </summary>
Public Class frmProjInfo

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim i As Integer

        ' The loop runs numStages + 1 times: i = 0 writes the top-level project and i = k writes
        ' Stages(k - 1), so with numStages = 2 three projects get the same values.
        For i = 0 To ExpertSystem.numStages
            If i = 0 Then
                assignBP(ExpertSystem.SProj)
            Else : assignBP(ExpertSystem.Stages(i - 1).SProj)
            End If

        Next

        ' For "Open Project", frmNewProject is shown and its OK handler fired, so that form also
        ' finishes its step without user input.
        If Me.Text = "Open Project" Then
            frmNewProject.Visible = False
            frmNewProject.Show()
            frmNewProject.cmdOK.PerformClick()
        End If
        ExpertSystem.ProjInfoOpen = False
        If ExpertSystem.NewProjectOpen = True Then
            ExpertSystem.NewProjectOpen = False
            frmNewProject.Show()
        End If

        If ExpertSystem.editPIfromNew = True Then
            frmNewProject.Show()
        End If

        Me.Close()
        frmNewProject.Label7.Visible = True
        frmNewProject.cmbProjectType.Visible = True
    End Sub

    ''' <summary>
    ''' ByRef passes the field or array element itself, so the assignments land in it even if
    ''' SchdProject is a value type.
    ''' </summary>
    Private Sub assignBP(ByRef SP As SchdProject)
        SP.ContractNo = txtProject.Text
        SP.RouteNo = txtRoute.Text
        SP.Section = txtSection.Text
        SP.County = txtCounty.Text
        SP.Description = txtDescription.Text
        SP.Scheduler = txtScheduler.Text
    End Sub

    Private Sub frmProjInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim j As Integer
        Dim cntyName As String

        ' An empty contract number is shown as "NewProject", which OK then stores as the contract
        ' number.
        If ExpertSystem.SProj.ContractNo = "" Then
            txtProject.Text = "NewProject"
        Else : txtProject.Text = ExpertSystem.SProj.ContractNo
        End If
        txtRoute.Text = ExpertSystem.SProj.RouteNo
        txtCounty.Text = ExpertSystem.SProj.County
        txtSection.Text = ExpertSystem.SProj.Section
        txtDescription.Text = ExpertSystem.SProj.Description
        txtScheduler.Text = ExpertSystem.SProj.Scheduler

        ' Indices 0 to 101 need CountyGeography to hold at least 102 entries; both other county
        ' loops use the same range.
        For j = 0 To 101
            cntyName = ExpertSystem.CountyGeography(j).Name
            cmbCounty.Items.Add(ExpertSystem.CountyGeography(j).Name)
        Next j

        For j = 1 To 9
            cmbDistrict.Items.Add(CStr(j))
        Next j

        cmbCounty.Top = txtCounty.Top
        cmbCounty.Left = txtCounty.Left
        ' The combo box is offered only while no county is set; clicking the text box brings it
        ' back.
        If txtCounty.Text = "" Then
            cmbCounty.Visible = True
            txtCounty.Visible = False
        Else
            cmbCounty.Visible = False
            txtCounty.Visible = True
        End If
        ' An "Open Project" dialog commits the loaded values at once, without waiting for the
        ' user. The handler is called directly, since PerformClick does nothing before the form shows.
        If Me.Text = "Open Project" Then
            cmdOK_Click(cmdOK, EventArgs.Empty)
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ExpertSystem.ProjInfoOpen = False
        If ExpertSystem.NewProjectOpen = True Then
            ExpertSystem.NewProjectOpen = False
            frmNewProject.Show()
        End If
        Me.Close()

    End Sub

    Private Sub cmbCounty_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCounty.SelectedIndexChanged
        txtCounty.Text = cmbCounty.SelectedItem

        Dim i As Integer

        ' The loop does not stop early, so if a name repeats the last index wins; with no match
        ' CountyNo keeps its old value.
        For i = 0 To 101
            If txtCounty.Text = ExpertSystem.CountyGeography(i).Name Then
                ExpertSystem.CountyNo = i
            End If
        Next

        cmbCounty.Visible = False
        txtCounty.Visible = True

    End Sub

    Private Sub txtCounty_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCounty.Click
        txtCounty.Visible = False
        cmbCounty.Visible = True
    End Sub

    Private Sub cmbDistrict_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDistrict.SelectedIndexChanged
        Dim i As Integer
        Dim name As String

        cmbCounty.Items.Clear()
        ' selDistrict is 1-based to match items "1" to "9"; with no selection, SelectedIndex -1
        ' gives 0.
        ExpertSystem.selDistrict = cmbDistrict.SelectedIndex + 1
        For i = 0 To 101
            name = ExpertSystem.CountyGeography(i).Name

            ' The list was cleared above, so only counties of the chosen district remain.
            If ExpertSystem.CountyGeography(i).District = cmbDistrict.SelectedItem Then
                cmbCounty.Items.Add(ExpertSystem.CountyGeography(i).Name)
            End If
        Next

    End Sub

End Class
