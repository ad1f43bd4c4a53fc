Public Class ExitTests
    <Fact>
    Public Sub ExitAsksToSaveThenSavesToTheProjectFileAndEnds()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "exit.esp")
        SaveOpenTests.SaveAs(CalendarTests.Scheduled(), path)
        Assert.Equal("US 45", IO.File.ReadAllLines(path)(3))
        Dim exe = GetType(ExitTests).Assembly.Location
        Dim run As New Diagnostics.ProcessStartInfo("mono", """" & exe & """ Exit """ & path & """") With {.UseShellExecute = False}
        Using p = Diagnostics.Process.Start(run)
            Assert.True(p.WaitForExit(120000))
            Assert.Equal(0, p.ExitCode)
        End Using
        Assert.Equal("IL 9", IO.File.ReadAllLines(path)(3))
    End Sub
End Class
