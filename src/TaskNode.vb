''' <summary>
''' A task entry form whose button opens a new calculator window, seeded with the task name as its
''' title and with this form's unit labels and duration, production and quantity text.
''' </summary>
Public Class TaskNode

    Private Sub txtDuration_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDuration.TextChanged

    End Sub

    Private Sub cmdCalculator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalculator.Click
        ' Each click builds a separate calculator window, so several can be open at once.
        Dim frmTaskCalc As New frmCalculator
        frmTaskCalc.Text = Me.lblTaskName.Text
        frmTaskCalc.lblDurUnit.Text = Me.lblDurUnit.Text
        frmTaskCalc.lblProdUnit.Text = Me.lblProdUnit.Text
        frmTaskCalc.lblQuanUnit.Text = Me.lblQuanUnit.Text
        frmTaskCalc.txtDuration.Text = Me.txtDuration.Text
        frmTaskCalc.txtProduction.Text = Me.txtProduction.Text
        frmTaskCalc.txtQuantity.Text = Me.txtQuantity.Text
        ' Show returns at once, and no value is copied back from the calculator into this form.
        frmTaskCalc.Show()
    End Sub
End Class
