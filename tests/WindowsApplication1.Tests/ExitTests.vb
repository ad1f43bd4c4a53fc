''' <summary>
''' Runs the test executable as a separate process under mono with Driver's "Exit" arguments,
''' because exiting ends that process. The test then checks the files left on disk. The project is
''' first saved to one file. The child process opens it, saves it as a copy, changes the route to IL
''' 9, and exits, answering Yes to save. Only the copy should change.
''' </summary>
Public Class ExitTests
    <Fact>
    Public Sub ExitAsksToSaveThenSavesToTheFileLastSavedAsAndEnds()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "exit.esp")
        Dim copy = IO.Path.Combine(IO.Path.GetTempPath(), "exitcopy.esp")
        SaveOpenTests.SaveAs(CalendarTests.Scheduled(), path)
        ' The fourth line of the saved file holds the route.
        Assert.Equal("US 45", IO.File.ReadAllLines(path)(3))
        Dim exe = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WindowsApplication1.Tests.exe")
        Dim run As New Diagnostics.ProcessStartInfo("mono", """" & exe & """ Exit """ & path & """ """ & copy & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p = Diagnostics.Process.Start(run)
            ' Standard error is read asynchronously while standard output is read to the end.
            ' Otherwise a full error pipe could block the child while this process waits on
            ' output.
            Dim errors = p.StandardError.ReadToEndAsync()
            Dim output = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(120000))
            ' On failure, the message carries everything the child wrote.
            Assert.True(p.ExitCode = 0, output & errors.Result)
        End Using
        Assert.Equal("IL 9", IO.File.ReadAllLines(copy)(3))
        ' The save on exit goes to the copy, the file last saved as, so the original keeps US 45.
        Assert.Equal("US 45", IO.File.ReadAllLines(path)(3))
    End Sub
End Class
