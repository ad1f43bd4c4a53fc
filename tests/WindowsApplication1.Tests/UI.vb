Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's forms on one STA thread with a message loop, as the program runs them, and
''' answers the modal dialogs they open (MsgBox, InputBox, file dialogs) from a queue.
''' </summary>
Friend Module UI
    Private uiThread As Thread
    Private host As Control
    Private ReadOnly answers As New Queue(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private ReadOnly seen As New HashSet(Of Form)
    Private ReadOnly firstSeen As New Dictionary(Of Form, DateTime)
    Public ReadOnly Log As New List(Of String)
    Public Trace As Boolean

    Private Sub Start()
        If uiThread IsNot Nothing Then Exit Sub
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim ready As New ManualResetEvent(False)
        uiThread = New Thread(Sub()
                                  host = New Control()
                                  host.CreateControl()
                                  Dim handle = host.Handle
                                  Dim t As New System.Windows.Forms.Timer With {.Interval = 150}
                                  AddHandler t.Tick, AddressOf Answer
                                  t.Start()
                                  ready.Set()
                                  Application.Run()
                              End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        ready.WaitOne()
    End Sub

    ''' <summary>
    ''' Runs the action on the UI thread and waits for it; its exception is rethrown. An action
    ''' that has not ended after two minutes fails the test, since the program hangs.
    ''' </summary>
    Public Sub Run(ByVal action As Action)
        Start()
        Dim err As Exception = Nothing
        Dim done = host.BeginInvoke(Sub()
                                        Try
                                            action()
                                        Catch ex As Exception
                                            err = ex
                                        End Try
                                    End Sub)
        If Not done.AsyncWaitHandle.WaitOne(120000) Then Throw New TimeoutException("The program hangs." & vbLf & "Dialogs: " & String.Join(vbLf, Log))
        If err IsNot Nothing Then Throw New Exception("On the UI thread: " & err.ToString() & vbLf & "Dialogs: " & String.Join(vbLf, Log), err)
    End Sub

    Public Function Run(Of T)(ByVal fn As Func(Of T)) As T
        Dim result As T
        Run(Sub() result = fn())
        Return result
    End Function

    ''' <summary>Lets queued events run for about the given time.</summary>
    Public Sub Pump(Optional ByVal ms As Integer = 300)
        Dim until = DateTime.Now.AddMilliseconds(ms)
        Do While DateTime.Now < until
            Run(Sub() Application.DoEvents())
            Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>Queues the answer for the next modal dialog that opens.</summary>
    Public Sub WhenDialog(ByVal handler As Action(Of Form))
        WhenForm(Function(f) f.Modal, handler)
    End Sub

    ''' <summary>Queues the handler for the next form the test matches, modal or not.</summary>
    Public Sub WhenForm(ByVal match As Func(Of Form, Boolean), ByVal handler As Action(Of Form))
        SyncLock answers
            answers.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(match, handler))
        End SyncLock
    End Sub

    Public Sub Click(ByVal text As String)
        WhenDialog(Sub(f) ButtonOf(f, text).PerformClick())
    End Sub

    ''' <summary>Types the text into the dialog's first text box (or file name box), then clicks the button.</summary>
    Public Sub Enter(ByVal value As String, Optional ByVal button As String = "OK")
        WhenDialog(Sub(f)
                       Dim box = AllControls(f).FirstOrDefault(Function(c) (TypeOf c Is TextBox OrElse (TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown)) AndAlso c.Visible)
                       box.Text = value
                       ButtonOf(f, button).PerformClick()
                   End Sub)
    End Sub

    ''' <summary>
    ''' Starts over as a new run of the program would: every form is disposed (not closed, since
    ''' closing the main window ends the program) and the default instances are made anew.
    ''' </summary>
    Public Sub Fresh()
        Run(Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    f.Dispose()
                Next
                With WindowsApplication1.My.MyProject.Forms
                    .ExpertSystem = Nothing
                    .frmCALTALIA = Nothing
                    .frmNewProject = Nothing
                    .frmProjInfo = Nothing
                    .frmTemplate = Nothing
                    .frmEditCalendar = Nothing
                End With
            End Sub)
        SyncLock answers
            answers.Clear()
        End SyncLock
        Log.Clear()
    End Sub

    Public ReadOnly Property Forms As WindowsApplication1.My.MyProject.MyForms
        Get
            Return WindowsApplication1.My.MyProject.Forms
        End Get
    End Property

    Public Function Pending() As Integer
        SyncLock answers
            Return answers.Count
        End SyncLock
    End Function

    Public Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Dim list As New List(Of Control)
        For Each c As Control In parent.Controls
            list.Add(c)
            list.AddRange(AllControls(c))
        Next
        Return list
    End Function

    Public Function ButtonOf(ByVal f As Control, ByVal text As String) As Button
        Return AllControls(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text)
    End Function

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each gone In firstSeen.Keys.Where(Function(x) Not x.Visible).ToList()
            firstSeen.Remove(gone)
        Next
        Dim open = Application.OpenForms.Cast(Of Form)().ToList()
        For Each f As Form In open
            If Not f.Visible OrElse seen.Contains(f) Then Continue For
            Dim handler As Action(Of Form) = Nothing
            SyncLock answers
                If answers.Count > 0 AndAlso answers.Peek().Key(f) Then handler = answers.Peek().Value
            End SyncLock
            If handler Is Nothing And Not f.Modal Then Continue For
            ' A form is answered once it has settled on the screen.
            If Not firstSeen.ContainsKey(f) Then firstSeen(f) = DateTime.Now
            If DateTime.Now < firstSeen(f).AddMilliseconds(400) Then Continue For
            seen.Add(f)
            Log.Add(DateTime.Now.ToString("mm:ss.fff") & " " & f.GetType().Name & " """ & f.Text & """: " & String.Join(" | ", AllControls(f).Where(Function(c) TypeOf c Is Label).Select(Function(c) c.Text)))
            If Trace Then Console.WriteLine(Log.Last())
            If handler Is Nothing Then
                ' An unexpected dialog is closed, so the test fails instead of hanging.
                Log.Add("  closed as unexpected")
                f.Close()
            Else
                SyncLock answers
                    answers.Dequeue()
                End SyncLock
                ' Answered after this tick, so a dialog the answer opens is answered too.
                ' A timer, since Mono's DoEvents runs timers but not posted invokes.
                Dim once As New System.Windows.Forms.Timer With {.Interval = 10}
                AddHandler once.Tick, Sub()
                                          once.Stop()
                                          once.Dispose()
                                          handler(f)
                                      End Sub
                once.Start()
            End If
            Exit For
        Next
    End Sub
End Module

''' <summary>Raises a control's protected mouse and focus events, as a user's click or Tab does.</summary>
Friend Module Raise
    ''' <summary>Calls the control's protected On... method, such as OnMouseWheel.</summary>
    Public Sub Invoke(ByVal c As Control, ByVal method As String, ByVal args As EventArgs)
        GetType(Control).GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {args})
    End Sub

    Public Sub MouseDown(ByVal c As Control, Optional ByVal button As MouseButtons = MouseButtons.Left)
        ' The pointer goes where a user's would be, since hover and leave handlers follow it.
        Cursor.Position = c.PointToScreen(New Point(c.Width \ 2, c.Height \ 2))
        For i = 1 To 10
            Application.DoEvents()
            Thread.Sleep(20)
        Next
        Invoke(c, "OnMouseDown", New MouseEventArgs(button, 1, 2, 2, 0))
    End Sub

    Public Sub Click(ByVal c As Control)
        Invoke(c, "OnClick", EventArgs.Empty)
    End Sub

    Public Sub Leave(ByVal c As Control)
        Invoke(c, "OnLeave", EventArgs.Empty)
    End Sub
End Module
