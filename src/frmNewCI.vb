' A small dialog fills the critical item slot at index numCriticalItems of
' ExpertSystem.CriticalItems from the name, unit and optional temperature fields. It also gives
' that slot one production input and one matching calculation, then closes. The checkbox handler
' shows or hides the temperature boxes and their labels, and cmdOK counts the new item in
' numNewCIs and clears newCIOpen.
Partial Public Class frmNewCI

	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' An empty name or unit field leaves that slot's existing value untouched; the short name
        ' keeps at most the first 10 characters, so "Excavation work" becomes "Excavation".
        If txtName.Text <> "" Then
            ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).Name = txtName.Text
            If Len(txtName.Text) > 10 Then
                ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).ShortName = Mid(ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).Name, 1, 10)
            Else
                ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).ShortName = ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).Name
            End If
        End If
        If txtUnits.Text <> "" Then
            ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).Unit = txtUnits.Text
        End If
        ' Low and high temperatures are stored only while the checkbox is ticked, and blank boxes
        ' leave the stored values as they were.
        If chkTemperature.Checked = True Then
            If txtLow.Text <> "" Then ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).CTemp = txtLow.Text
            If txtHigh.Text <> "" Then ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).HighTemp = txtHigh.Text
            ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).MinMeanMaxHT = "Max"
        End If
        ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).CrewType = "Crew"
        ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).numInputs = 1
        ReDim ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).Inputs(0)
        ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).Inputs(0).Name = "Production"
        ' The production value is the mean of the two temperature boxes even when the checkbox is
        ' off; Val turns blank text into 0, so low 10 and high 20 give 15, and a blank high gives
        ' 5.
        ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).Inputs(0).Value = 0.5 * (Val(txtLow.Text) + Val(txtHigh.Text))
        ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).Inputs(0).Units = ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).Unit & "/day"
        ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).numCalculations = 1
        ReDim ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).Calculations(0)
        ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).Calculations(0).Name = "Production"
        ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).Calculations(0).Formula = "I1"
        ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).Calculations(0).Units = ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).Unit & "/day"
        ' numCriticalItems itself is not changed here; only numNewCIs grows.
        ExpertSystem.numNewCIs += 1
        ExpertSystem.newCIOpen = False
        Me.Close()
    End Sub

    Private Sub chkTemperature_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTemperature.CheckedChanged
        If chkTemperature.Checked = True Then
            txtHigh.Visible = True
            txtLow.Visible = True
            Label3.Visible = True
            Label4.Visible = True
        Else
            txtHigh.Visible = False
            txtLow.Visible = False
            Label3.Visible = False
            Label4.Visible = False
        End If
    End Sub
End Class
