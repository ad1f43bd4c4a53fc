' Shows a stored plan image in the picPlans box. Clicking cmdView opens and closes the plan's XPS
' file, sets PlanAvailable and forces a repaint. The Paint handler draws the bitmap only once that
' flag is set, so the box stays blank until the first click.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.IO
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Xps
Imports System.Windows.Xps.Packaging
Imports System.Windows.Xps.Serialization

Public Class PlanViewer
    Dim PlanAvailable As Boolean = False

    Private Sub cmdView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdView.Click
        Dim xpsd As New XpsDocument("C:\ExpertSystem\Plan1.xps", FileAccess.Read)
        xpsd.Close()
        Dim bmp As New System.Windows.Media.Imaging.BitmapImage
        ' Once set, the flag is never cleared, so every later repaint draws the plan.
        PlanAvailable = True
        picPlans.Refresh()


    End Sub

    Private Sub picPlans_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picPlans.Paint
        If PlanAvailable = True Then
            ' The bitmap is reloaded from disk on every repaint, drawn from the top-left corner
            ' and released again.
            Dim bmp As New Bitmap("C:\ExpertSystem\Plan1.bmp")
            e.Graphics.DrawImage(bmp, 0, 0)
            bmp.Dispose()
        End If
    End Sub

End Class
