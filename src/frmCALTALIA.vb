''' <summary>
''' Start form that sends the user into the ExpertSystem form for a new or existing project and can
''' check and remember an activation code. When UseActivationCode is True, a stored code is loaded
''' into the text box on Load, and the typed code is written back to the same file before either
''' project button hands over. A code that passes the check enables both project buttons and hides
''' the text box. Both project buttons do the same work and differ only in the StartAction string
''' they set.
''' </summary>
Public Class frmCALTALIA
    ''' <summary>
    ''' Guards both loading and saving of the code file; while it stays False, the file is never
    ''' read or written.
    ''' </summary>
    Dim UseActivationCode As Boolean = False

    Private Sub cmdNewProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewProject.Click
        If UseActivationCode = True Then
            saveActivationCode()
        End If
        Me.Hide()
        ExpertSystem.StartAction = "NewProject"
        ExpertSystem.Visible = False
        ExpertSystem.Show()
        ExpertSystem.SendToBack()
    End Sub

    Private Sub cmdOpenProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenProject.Click
        If UseActivationCode = True Then
            saveActivationCode()
        End If
        Me.Hide()
        ExpertSystem.StartAction = "OpenProject"
        ExpertSystem.Visible = False
        ExpertSystem.Show()
        ExpertSystem.SendToBack()
    End Sub

    Private Sub cmdData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdData.Click
        ' Works through the menu item on the ExpertSystem form, so this button runs whatever that
        ' item's handler does.
        ExpertSystem.DataToolStripMenuItem.PerformClick()
    End Sub

    Private Sub txtActivationCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtActivationCode.TextChanged

        Dim AC As Long

        ' Val reads only the leading number, so "74abc" gives 74 and text with no leading digits
        ' gives 0.
        AC = CLng(Val(txtActivationCode.Text))
        ' A code is accepted when it is a positive multiple of 37: for 74, Floor(74/37)*37 = 2*37
        ' = 74 matches, while for 75 it gives 74, which does not. A value of 0 is rejected by the
        ' first test.
        If AC > 0 And Math.Floor(CDbl(AC) / 37) * 37 = AC Then
            cmdNewProject.Enabled = True
            cmdOpenProject.Enabled = True
            txtActivationCode.Visible = False
        End If

    End Sub

    Private Sub saveActivationCode()

        ' FileMode.Create replaces any earlier file, so only the latest code is kept, as a single
        ' line.
        Dim fs As System.IO.FileStream = New System.IO.FileStream(Application.UserAppDataPath & "\actcode.txt", System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs)

        sw.WriteLine(txtActivationCode.Text)
        sw.Close()

    End Sub

    Private Sub frmCALTALIA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim actcode As String

        If UseActivationCode = True Then
            If System.IO.File.Exists(Application.UserAppDataPath & "\actcode.txt") Then
                ' Only the first line is read, which matches the single line that
                ' saveActivationCode writes.
                Dim fs As System.IO.FileStream = New System.IO.FileStream(Application.UserAppDataPath & "\actcode.txt", System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.None)
                Dim sw As System.IO.StreamReader = New System.IO.StreamReader(fs)

                actcode = sw.ReadLine()
                txtActivationCode.Text = actcode
                Label2.Visible = False

                sw.Close()
            End If
        End If
    End Sub
End Class
