''' <summary>
''' The test program's own start: "Exit FILE COPY" opens the project, saves it as COPY, edits its
''' route and exits through File > Exit, answering Yes to "Save Changes" (ExitTests runs it, since
''' the program ends its process). "ClassName [seconds [fact]]" runs a test class's facts outside the test runner.
''' </summary>
Module Driver
    Sub Main(ByVal args As String())
        If args(0) = "Exit" Then
            Dim es = SaveOpenTests.OpenProject(args(1))
            SaveOpenTests.SaveAs(es, args(2))
            UI.Run(Sub() es.ProjectInformationToolStripMenuItem.PerformClick())
            UI.Pump()
            UI.Run(Sub()
                       UI.Forms.frmProjInfo.txtRoute.Text = "IL 9"
                       UI.Forms.frmProjInfo.cmdOK.PerformClick()
                   End Sub)
            UI.Click("Yes")
            UI.Run(Sub() es.ExitToolStripMenuItem.PerformClick())
            ' Reached only when the program did not end.
            Environment.Exit(3)
        End If
        UI.Trace = True
        Dim t = System.Type.GetType("WindowsApplication1.Tests." & args(0))
        For Each m In t.GetMethods().Where(Function(x) x.GetCustomAttributes(GetType(FactAttribute), False).Any() And (args.Length < 3 OrElse x.Name.Contains(args(2))))
            Try
                m.Invoke(Activator.CreateInstance(t), Nothing)
                Console.WriteLine("PASS " & m.Name)
            Catch ex As Exception
                Console.WriteLine("FAIL " & m.Name & ": " & ex.InnerException.ToString())
            End Try
        Next
        Console.WriteLine(String.Join(vbLf, UI.Log))
        If args.Length > 1 Then UI.Pump(CInt(args(1)) * 1000)
    End Sub
End Module
