''' <summary>
''' Details the critical item of a schedule row that is not a master: its production range, and the
''' quantity, production and duration of ExpertSystem.PlotPlan.Activity(CrewNo).
''' </summary>
Public Class CrewActivities
    Inherits System.Windows.Forms.Form

    Public CrewNo As Integer
    Public Low As Single
    Public High As Single
    Public Unit As String
    Friend WithEvents lblDetails As New Label

    Private Sub CrewActivities_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Size = New Size(420, 180)
        lblDetails.Dock = DockStyle.Fill
        lblDetails.Font = New Font(lblDetails.Font.Name, 11, lblDetails.Font.Style, lblDetails.Font.Unit)
        Me.Controls.Add(lblDetails)
        With ExpertSystem.PlotPlan.Activity(CrewNo)
            lblDetails.Text = "Production range: " & Low & " to " & High & " " & Unit & "/day" & vbCrLf & _
                "Quantity: " & .Quantity & " " & Unit & vbCrLf & _
                "Production: " & .Production & " " & Unit & "/day" & vbCrLf & _
                "Duration: " & .Duration & " days"
        End With
    End Sub
End Class
