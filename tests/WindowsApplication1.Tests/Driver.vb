''' <summary>
''' Runs one test class's facts outside the test runner: WindowsApplication1.Tests.exe ClassName.
''' </summary>
Module Driver
    Sub Main(ByVal args As String())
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
