''' <summary>
''' Generates the report twice from a Reconstruction schedule and compares the saved sheets, line by
''' line, with the plan's activities. It then runs the bar chart step directly through reflection
''' and saves the workbook again to read the chart sheets. The UI log counts the dialogs shown, so
''' an error box would show as an extra entry.
''' </summary>
Public Class ReportTests
    ''' <summary>
    ''' Deletes any old file first, so the lines read back come from this run only.
    ''' </summary>
    Private Shared Function Report(ByVal es As WindowsApplication1.ExpertSystem, ByVal name As String) As String()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), name)
        IO.File.Delete(path)
        ' Mono leaves a file dialog's form up once it is answered, so each report gets its own.
        UI.Run(Sub() es.SaveFile = New SaveFileDialog())
        ' The Save dialog's answer is queued before the button that opens it is clicked.
        UI.Enter(path, "Save")
        UI.Run(Sub() es.cmdGenerateReport.PerformClick())
        Return IO.File.ReadAllLines(path)
    End Function

    <Fact>
    Public Sub ReportWritesTheEstimateAndBarChartSheets()
        ' Reconstruction overlaps its activities (an SS lag), so days not affecting time count.
        NewProjectTests.StartNewProject(0)
        NewProjectTests.ReviewAndAccept("Reconstruction")
        UI.Enter("2")
        NewProjectTests.Schedule()
        Dim es = UI.Run(Function() UI.Forms.ExpertSystem)
        ' Days not affecting time are still zero before any report. After the report they are
        ' above zero.
        Assert.True(UI.Run(Function() es.Plan.Activity.Take(es.Plan.numActivity).Sum(Function(a) a.DNAT)) = 0)
        UI.Log.Clear()
        Dim first = Report(es, "report1.xlsx")
        Dim second = Report(es, "report2.xlsx")
        ' Only the two file dialogs: no error box.
        Assert.Equal(2, UI.Log.Count)
        Assert.Equal(first, second)
        Assert.Equal("BDE 220", first(0))
        ' The estimate sheet runs from the line after BDE 220 up to the Working Day chart.
        Dim sheet = first.Skip(1).TakeWhile(Function(l) l <> "Working Day").ToArray()
        Assert.Equal("Evronia Department", sheet(0).Split(vbTab(0))(1))
        Assert.Equal("US 45", sheet(7).Split(vbTab(0))(5))
        Dim rows = UI.Run(Function() Enumerable.Range(0, es.Plan.numActivity).Select(Function(i) String.Join(vbTab, {"", es.Plan.Activity(i).Name, es.Plan.Activity(i).Units, CStr(es.Plan.Activity(i).Quantity), CStr(es.Plan.Activity(i).Production), CStr(es.Plan.Activity(i).Duration), CStr(es.Plan.Activity(i).DNAT), CStr(es.Plan.Activity(i).Duration - es.Plan.Activity(i).DNAT)})).ToArray())
        ' Sheet rows 16 through 23 hold one tab-separated row per activity: blank, name, units,
        ' quantity, production, duration, days not affecting time, and duration minus those days.
        Assert.Equal(rows, sheet.Skip(16).Take(8).ToArray())
        Assert.Equal("Tree Removal", sheet(17).Split(vbTab(0))(1))
        Assert.True(UI.Run(Function() es.Plan.Activity.Take(es.Plan.numActivity).Sum(Function(a) a.DNAT)) > 0)
        ' GenerateBarChart runs after the save, as it does in Excel: the same workbook saved once
        ' more shows the chart sheets.
        Dim charted = IO.Path.Combine(IO.Path.GetTempPath(), "chart.xlsx")
        UI.Run(Sub()
                   Dim xl = CreateObject("Excel.Application")
                   Dim book = xl.Workbooks.Add
                   ' GenerateBarChart is private, so it is found by reflection and invoked with
                   ' the Excel application and the workbook.
                   GetType(WindowsApplication1.ExpertSystem).GetMethod("GenerateBarChart", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(es, {xl, book})
                   book.SaveAs(charted)
               End Sub)
        ' The chart step showed no dialog.
        Assert.Equal(2, UI.Log.Count)
        Dim lines = IO.File.ReadAllLines(charted)
        Dim working = lines.SkipWhile(Function(l) l <> "Working Day").Skip(1).TakeWhile(Function(l) l <> "Calendar Day").ToArray()
        Assert.Equal("Mobilization", working(1).Split(vbTab(0))(0))
        Assert.Equal("1", working(0).Split(vbTab(0))(2))
        Dim calendar = lines.SkipWhile(Function(l) l <> "Calendar Day").Skip(1).ToArray()
        Assert.Equal("Seeding", calendar(8).Split(vbTab(0))(0))
    End Sub
End Class
