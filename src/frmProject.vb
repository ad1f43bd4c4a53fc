' Sets up a project: the constructor loads schedule templates, crews and equipment from fixed
' files, and the user adds stages and sub-stages and picks a template for each stage and sub-stage
' pair. AnalyzeCPM turns a template's predecessor lists into grid columns and rows, and CreateCPM
' lays these out as TaskNode controls joined by thin button connectors. When the form is shown for
' a new project it reads WorkTypes.dat into ExpertSystem.SProj, and CreateHierarchy flattens the
' type tree into SProj.Layout. The user then ticks types column by column, each column a group box
' 200 pixels right of its parent. Ticks live in the buttons' Enabled flags and are copied back
' into SProj whenever group boxes are removed, which OK and Apply do before the project can be
' saved.
Option Explicit On

Public Class frmProject
    ''' <summary>
    ''' Equals the number of items in cmbStageNo, so stage k sits at combo index k - 1.
    ''' </summary>
    Public numStages As Integer
    ''' <summary>
    ''' Sub-stage count per stage, indexed by the stage combo's index; cmdAddStage_Click grows it
    ''' before the new stage is selected.
    ''' </summary>
    Public numSubStages() As Integer
    ''' <summary>
    ''' Template index chosen for each stage and sub-stage pair, addressed by the two combo indices;
    ''' a pair never assigned reads 0, the first template.
    ''' </summary>
    Public templateNo(10, 100) As Integer
    ''' <summary>
    ''' Slot order matches the item order of cmbTemplate, so a combo index also serves as a template
    ''' index.
    ''' </summary>
    Public Templates() As ScheduleTemplate
    Public numTemplates As Integer
    ''' <summary>
    ''' Sized from numCrews before ReadCrews fills exactly that many records; Equipment is sized the
    ''' same way from numEquips.
    ''' </summary>
    Public Crew() As CrewType
    Public numCrews As Integer
    Public Equipment() As EquipmentType
    Public numEquips As Integer
    Public maxActivities As Integer = 25
    Public CPMInitialized As Boolean = False
    ''' <summary>
    ''' Flags that tell monthCalendar1_DateSelected which box gets the date: Stages picks stage
    ''' dates or project dates, and StartDate or StageStartDate picks start or finish.
    ''' </summary>
    Public StartDate As Boolean
    Public StageStartDate As Boolean
    Public Stages As Boolean
    ''' <summary>
    ''' Name of the hierarchy column last acted on, set by the project type combo or by the column
    ''' of a clicked button.
    ''' </summary>
    Public CurrentLevel As String

    ''' <summary>
    ''' Both arrays grow before the counter rises and before the new item is selected, because
    ''' selecting it raises cmbStageNo_SelectedIndexChanged, which reads numSubStages and the stage
    ''' date arrays at the new index. Example: with 2 stages, numSubStages grows to slots 0 to 2,
    ''' item 3 is added at index 2, and index 2 is selected.
    ''' </summary>
    Private Sub cmdAddStage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddStage.Click
        ReDim Preserve numSubStages(numStages)
        ' Items.Count is read before the Add below, so it equals the new stage's index.
        ReDim Preserve ExpertSystem.Plan.StageStartDate(cmbStageNo.Items.Count)
        ReDim Preserve ExpertSystem.Plan.StageFinishDate(cmbStageNo.Items.Count)

        numStages = numStages + 1
        cmbStageNo.Items.Add(numStages)
        cmbStageNo.SelectedIndex = numStages - 1
        ' A new stage has no sub-stages, so its list starts empty.
        cmbSubStageNo.Items.Clear()

    End Sub

    ''' <summary>
    ''' A stage must be selected, because the stage combo's index addresses numSubStages. The new
    ''' sub-stage is numbered from 1 and selected at index count - 1. This raises
    ''' cmbSubStageNo_SelectedIndexChanged, which loads the pair's template choice, 0 for a new
    ''' pair.
    ''' </summary>
    Private Sub cmdAddSubStage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddSubStage.Click
        numSubStages(cmbStageNo.SelectedIndex) = numSubStages(cmbStageNo.SelectedIndex) + 1
        cmbSubStageNo.Items.Add(numSubStages(cmbStageNo.SelectedIndex))
        cmbSubStageNo.SelectedIndex = numSubStages(cmbStageNo.SelectedIndex) - 1
    End Sub

    ''' <summary>
    ''' Asks for a file name through the shared dialog on ExpertSystem, then creates or truncates
    ''' that file and writes four lines, each holding 0. Cancelling, or an empty name, returns
    ''' before any file is touched. On success the chosen path becomes ExpertSystem.ProjectFileName.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim FStream As System.IO.FileStream
        Dim FReader As System.IO.StreamWriter
        ExpertSystem.SaveFile.Filter = "Expert System Project|*.esp"
        ExpertSystem.SaveFile.Title = "Save Project Data File"
        ExpertSystem.SaveFile.FileName = ExpertSystem.ProjectName & ".esp"
        If ExpertSystem.SaveFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        If ExpertSystem.SaveFile.FileName = "" Then Exit Sub
        FStream = New System.IO.FileStream(ExpertSystem.SaveFile.FileName, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
        FReader = New System.IO.StreamWriter(FStream)


        FReader.WriteLine("0")
        FReader.WriteLine("0")
        FReader.WriteLine("0")
        FReader.WriteLine("0")

        ' Closing the writer also flushes the four lines and closes FStream.
        FReader.Close()
        ExpertSystem.ProjectFileName = ExpertSystem.SaveFile.FileName
    End Sub

    ''' <summary>
    ''' Setting these texts raises the TextChanged handlers below, which write any valid date back
    ''' into SProj at the same stage index.
    ''' </summary>
    Private Sub cmbStageNo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbStageNo.SelectedIndexChanged
        txtStageStartDate.Text = CStr(ExpertSystem.Plan.StageStartDate(cmbStageNo.SelectedIndex))
        txtStageFinishDate.Text = CStr(ExpertSystem.Plan.StageFinishDate(cmbStageNo.SelectedIndex))
        ' The sub-stage list shows the selected stage's own sub-stages.
        cmbSubStageNo.Items.Clear()
        For i As Integer = 1 To numSubStages(cmbStageNo.SelectedIndex)
            cmbSubStageNo.Items.Add(i)
        Next
    End Sub

    Private Sub cmbTemplate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTemplate.SelectedIndexChanged
        ' templateNo covers stages 0 to 10 and sub-stages 0 to 100; with no stage or sub-stage
        ' selected, the network is only drawn.
        If cmbStageNo.SelectedIndex >= 0 And cmbSubStageNo.SelectedIndex >= 0 Then templateNo(cmbStageNo.SelectedIndex, cmbSubStageNo.SelectedIndex) = cmbTemplate.SelectedIndex
        ' Initial is True here, so AnalyzeCPM recomputes HPos and VPos before the network is
        ' drawn.
        CreateCPM(cmbTemplate.SelectedIndex, True)
    End Sub

    Private Sub cmbSubStageNo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSubStageNo.SelectedIndexChanged
        ' Both combo indices must lie within templateNo's bounds. If the stored index equals the
        ' one already selected, the combo raises no SelectedIndexChanged, so the network is not
        ' redrawn.
        cmbTemplate.SelectedIndex = templateNo(cmbStageNo.SelectedIndex, cmbSubStageNo.SelectedIndex)
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        ' Load templates
        numTemplates = 3
        ' Each array is sized before its reader runs, since the readers write into slots that
        ' already exist.
        ReDim Templates(numTemplates - 1)
        cmbTemplate.Items.Add("Road - New Alignment")

        ' The file is found by the same text that was added to the combo, and it fills the slot
        ' that matches that item's index.
        ReadTemplate("Road - New Alignment", 0)


        cmbTemplate.Items.Add("Excavate")
        cmbTemplate.Items.Add("Pave")
        ReadTemplate("Excavate", 1)
        ReadTemplate("Pave", 2)

        ' Load Crews
        numCrews = 4
        ReDim Crew(numCrews - 1)
        ReadCrews()

        ' Load Equipment
        numEquips = 4
        ReDim Equipment(numEquips - 1)
        ReadEquipment()

        numStages = 0
    End Sub

    ''' <summary>
    ''' Recomputes the layout first, then draws a new group box of task nodes and connector lines.
    ''' Each call replaces the network drawn before with a group named Group1, and RemoveGroupBox
    ''' with a left edge of 20 or less removes it.
    ''' </summary>
    Public Sub CreateCPM(ByVal TIndex As Integer, ByVal Initial As Boolean)
        Dim i, j, k As Integer
        Dim HPos As Integer = 0
        Dim HOffset As Integer = 10
        Dim VOffset As Integer = 10

        ' Runs first because, with Initial True, it writes the HPos and VPos that place every node
        ' below.
        AnalyzeCPM(TIndex, Initial)

        ' The network drawn before is replaced, not left behind the new one.
        For Each oldNetwork In Controls.OfType(Of GroupBox)().Where(Function(g) g.Controls.OfType(Of TaskNode)().Any()).ToList()
            oldNetwork.Dispose()
        Next

        Dim NewGroup As New GroupBox
        NewGroup.Parent = Me
        NewGroup.Left = 20
        NewGroup.Top = 150
        NewGroup.Width = Me.Width - 60
        NewGroup.Height = Me.Height - 210
        NewGroup.Text = Templates(TIndex).Name
        ' Hierarchy columns use this name too, and group boxes are told apart by Left. This
        ' network at Left 20 shares the first hierarchy column's position, so building that column
        ' or calling RemoveGroupBox with 20 removes it.
        NewGroup.Name = "Group1"

        ' HPos ends as the rightmost column used, so nodes in that column get no right-hand stub.
        For i = 0 To Templates(TIndex).numActivity - 1
            If Templates(TIndex).Activity(i).HPos > HPos Then HPos = Templates(TIndex).Activity(i).HPos
        Next

        For i = 0 To Templates(TIndex).numActivity - 1
            Dim NewTask As New TaskNode
            NewTask.Parent = NewGroup
            ' Node numbers are 1-based to match predActivity, where 0 stands for the project
            ' start. The label shows at most the first 10 characters of Description.
            NewTask.lblTaskName.Text = Mid(Templates(TIndex).Activity(i).Description, 1, 10)
            NewTask.lblTaskNo.Text = CStr(i + 1)
            NewTask.txtDuration.Text = CStr(Templates(TIndex).Activity(i).Duration)
            NewTask.txtQuantity.Text = CStr(10000)
            NewTask.txtProduction.Text = CStr(1)
            ' Each row or column step is a node's size plus a 10-pixel gap. Example: a node 40
            ' pixels high in row 2 sits at Top 20 + 2 * 50 = 120.
            NewTask.Top = 20 + Templates(TIndex).Activity(i).VPos * (NewTask.Height + VOffset)
            NewTask.Left = 20 + Templates(TIndex).Activity(i).HPos * (NewTask.Width + HOffset)

            ' Black stubs, 2 pixels high and half a gap plus one pixel wide, sit at mid-height. A
            ' node past the first column gets one on its left, and a node short of the last column
            ' gets one on its right, so stubs from adjacent columns meet in the gap.
            If Templates(TIndex).Activity(i).HPos > 0 Then
                Dim DepBtn As New Button
                DepBtn.Parent = NewGroup
                DepBtn.BackColor = Color.Black
                DepBtn.Height = 2
                DepBtn.Width = CInt(HOffset / 2 + 1)
                DepBtn.FlatStyle = FlatStyle.Flat
                DepBtn.Left = CInt(NewTask.Left - HOffset / 2 - 1)
                DepBtn.Top = CInt(NewTask.Top + NewTask.Height / 2)
            End If
            If Templates(TIndex).Activity(i).HPos < HPos Then
                Dim DepBtn As New Button
                DepBtn.Parent = NewGroup
                DepBtn.BackColor = Color.Black
                DepBtn.Height = 2
                DepBtn.Width = CInt(HOffset / 2 + 1)
                DepBtn.FlatStyle = FlatStyle.Flat
                DepBtn.Left = NewTask.Left + NewTask.Width
                DepBtn.Top = CInt(NewTask.Top + NewTask.Height / 2)


            End If

            ' Vertical connectors are drawn only for predecessors in a different row, and
            ' predActivity 0, the start, gets none. Red marks a predecessor in the adjacent column
            ' and green one further left. The two sit 2 pixels apart so they do not overlap.
            For j = 0 To Templates(TIndex).Activity(i).numPred - 1
                If Templates(TIndex).Activity(i).Predecessors(j).predActivity > 0 Then
                    Dim relVPos = Templates(TIndex).Activity(i).VPos - Templates(TIndex).Activity(Templates(TIndex).Activity(i).Predecessors(j).predActivity - 1).VPos
                    If Not relVPos = 0 Then
                        If Templates(TIndex).Activity(i).HPos - Templates(TIndex).Activity(Templates(TIndex).Activity(i).Predecessors(j).predActivity - 1).HPos = 1 Then
                            Dim DepBtn As New Button
                            DepBtn.Parent = NewGroup
                            DepBtn.BackColor = Color.Red
                            ' The line spans the absolute value of relVPos in row steps, plus one
                            ' pixel. If the predecessor is below (relVPos < 0), the line starts at
                            ' this node's mid-height and runs down; otherwise it starts relVPos
                            ' steps higher, at the predecessor's mid-height. Example: with a
                            ' 50-pixel row step and relVPos 2, Height is 101 and Top is this
                            ' node's middle minus 100.
                            DepBtn.Height = (NewTask.Height + VOffset) * Math.Abs(relVPos) + 1
                            DepBtn.Width = 2
                            DepBtn.FlatStyle = FlatStyle.Flat
                            DepBtn.Left = CInt(NewTask.Left - HOffset / 2 - 1)
                            If relVPos < 0 Then
                                DepBtn.Top = CInt(NewTask.Top + NewTask.Height / 2)
                            Else
                                DepBtn.Top = CInt(NewTask.Top + NewTask.Height / 2 - (NewTask.Height + VOffset) * relVPos)
                            End If
                        Else
                            Dim DepBtn As New Button
                            DepBtn.Parent = NewGroup
                            DepBtn.BackColor = Color.Green
                            DepBtn.Height = (NewTask.Height + VOffset) * Math.Abs(relVPos) + 1
                            DepBtn.Width = 2
                            DepBtn.FlatStyle = FlatStyle.Flat
                            DepBtn.Left = CInt(NewTask.Left - HOffset / 2 + 1)
                            If relVPos < 0 Then
                                DepBtn.Top = CInt(NewTask.Top + NewTask.Height / 2)
                            Else
                                DepBtn.Top = CInt(NewTask.Top + NewTask.Height / 2 - (NewTask.Height + VOffset) * relVPos)
                            End If
                        End If
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Moves existing children whose names start with Task to their template's grid cells, taking
    ''' the 0-based activity index from the characters after Task, so Task3 goes to Activity(3)'s
    ''' cell. Indices beyond the template's activities are left in place. The top margin here is
    ''' 120, where CreateCPM uses 20.
    ''' </summary>
    Private Sub FillCPM(ByVal ctrlParent As Control, ByVal TIndex As Integer)
        Dim child As Control
        Dim HOffset As Integer = 10
        Dim VOffset As Integer = 10
        Dim actIndex As Integer

        For Each child In ctrlParent.Controls

            If Mid(child.Name, 1, 4) = "Task" Then
                ' The part after Task must be a number, or CInt throws.
                actIndex = CInt(Mid(child.Name, 5, Len(child.Name) - 1))
                If actIndex < Templates(TIndex).numActivity Then
                    child.Top = 120 + Templates(TIndex).Activity(actIndex).VPos * (child.Height + VOffset)
                    child.Left = 20 + Templates(TIndex).Activity(actIndex).HPos * (child.Width + HOffset)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads one template into Templates(TIndex), one value per line: the name, the activity count,
    ''' then for each activity three category lines, the description, a predecessor count with that
    ''' many predecessor numbers, duration, time unit, production, and ES, LS, EF, LF, TF, FF.
    ''' Nothing in the file labels the values, so the order must match exactly. The file is opened
    ''' without sharing.
    ''' </summary>
    Sub ReadTemplate(ByVal TemplateName As String, ByVal TIndex As Integer)
        Dim FStream As System.IO.FileStream
        Dim FReader As System.IO.StreamReader
        Dim i, j As Integer


        FStream = New System.IO.FileStream("C:\ExpertSystem\" + TemplateName + ".est", IO.FileMode.Open, IO.FileAccess.Read, _
        IO.FileShare.None)
        FReader = New System.IO.StreamReader(FStream)

        Templates(TIndex).Name = FReader.ReadLine()
        Templates(TIndex).numActivity = CInt(FReader.ReadLine())
        ReDim Templates(TIndex).Activity(Templates(TIndex).numActivity - 1)
        For i = 0 To Templates(TIndex).numActivity - 1
            With Templates(TIndex).Activity(i)
                .MajorCat = FReader.ReadLine()
                .SubCat = FReader.ReadLine()
                .MinorCat = FReader.ReadLine()
                .Description = FReader.ReadLine()

                .numPred = CInt(FReader.ReadLine())
                ' A predecessor count of 0 gives an empty array, and the loop below reads nothing.
                ReDim .Predecessors(.numPred - 1)
                For j = 0 To .numPred - 1
                    ' Predecessor numbers are 1-based activity numbers, with 0 meaning the project
                    ' start, which is how AnalyzeCPM and CreateCPM read them.
                    .Predecessors(j).predActivity = CInt(FReader.ReadLine())
                Next

                .Duration = CInt(FReader.ReadLine())
                .TimeUnits = FReader.ReadLine()
                .Production = CSng(FReader.ReadLine())
                .ES = CInt(FReader.ReadLine())
                .LS = CInt(FReader.ReadLine())
                .EF = CInt(FReader.ReadLine())
                .LF = CInt(FReader.ReadLine())
                .TF = CInt(FReader.ReadLine())
                .FF = CInt(FReader.ReadLine())
            End With
        Next

        FReader.Close()
    End Sub

    ''' <summary>
    ''' Reads numCrews crews. A crew's first line is its designation. Each later line is one of its
    ''' items until a line whose second character is a digit 1 to 9 (character codes 49 to 57), or
    ''' the line End; that stopping line becomes the next crew's designation. Example: C1, Laborer,
    ''' Foreman, C2 gives crew 0 two items and makes C2 crew 1's designation. Item lines need at
    ''' least two characters, because Asc of an empty string throws.
    ''' </summary>
    Sub ReadCrews()
        Dim FStream As System.IO.FileStream
        Dim FReader As System.IO.StreamReader
        Dim i As Integer
        Dim TextLine As String

        FStream = New System.IO.FileStream("C:\ExpertSystem\Crews.txt", IO.FileMode.Open, IO.FileAccess.Read, _
            IO.FileShare.None)
        FReader = New System.IO.StreamReader(FStream)

        TextLine = FReader.ReadLine()
        For i = 0 To numCrews - 1
            Crew(i).Designation = TextLine
            TextLine = FReader.ReadLine()
            Do While (Asc(Mid(TextLine, 2, 1)) < 49 Or Asc(Mid(TextLine, 2, 1)) > 57) And Not TextLine = "End"
                ReDim Preserve Crew(i).ItemName(Crew(i).numItems)
                Crew(i).ItemName(Crew(i).numItems) = TextLine
                Crew(i).numItems += 1
                TextLine = FReader.ReadLine()
            Loop
        Next
        FReader.Close()
    End Sub

    ''' <summary>
    ''' Reads numEquips production tables, each preceded by a name line, a units line and one more
    ''' line.
    ''' </summary>
    Sub ReadEquipment()
        ' Scratch tables shared by all equipment; a table in the file may hold at most 21 rows and
        ' 21 columns.
        Dim Production(20, 20) As Single
        Dim i, j, k, numRows, numCols As Integer
        Dim FStream As System.IO.FileStream
        Dim FReader As System.IO.StreamReader
        Dim TextLine As String
        Dim ProductionH(20) As String
        Dim ProductionV(20) As String


        FStream = New System.IO.FileStream("C:\ExpertSystem\Equipment.txt", IO.FileMode.Open, IO.FileAccess.Read, _
                    IO.FileShare.None)
        FReader = New System.IO.StreamReader(FStream)
        For i = 0 To numEquips - 1
            Equipment(i).Name = FReader.ReadLine()
            Equipment(i).ProdUnits = FReader.ReadLine()
            ' The next read replaces this value before it is used, so this read only steps over
            ' one line of the file.
            TextLine = FReader.ReadLine()
            numRows = 0
            ' One cell per line; New Row ends a row and End Table ends the table. Row 0 holds the
            ' column headings, and its first cell is also kept as ColumnTypes. In later rows the
            ' first cell is a model name and the rest are production figures.
            Do
                numCols = 0
                TextLine = FReader.ReadLine()
                If numRows = 0 And numCols = 0 Then Equipment(i).ColumnTypes = TextLine
                Do
                    If numRows = 0 Then
                        ProductionV(numCols) = TextLine
                    ElseIf numCols = 0 Then
                        ProductionH(numRows) = TextLine
                    Else
                        Production(numRows, numCols) = CSng(TextLine)
                    End If
                    numCols = numCols + 1
                    TextLine = FReader.ReadLine()
                Loop Until TextLine = "New Row" Or TextLine = "End Table"
                numRows = numRows + 1
            Loop Until TextLine = "End Table"
            ' Row 0 holds headings, so the model count is rows minus one. Columns come from the
            ' last row read, minus its name cell. Example: Model, Soil A, Soil B, New Row, M1, 10,
            ' 12, End Table gives numRows 2 and numCols 3, so M1 goes in Model(1), the headings
            ' are Model, Soil A and Soil B, and Production(1,1) = 10 and Production(1,2) = 12.
            Equipment(i).numModels = numRows - 1
            ' Model and Production are 1-based; slot 0 is left unset.
            ReDim Equipment(i).Model(Equipment(i).numModels)
            For j = 1 To Equipment(i).numModels
                Equipment(i).Model(j) = ProductionH(j)
            Next
            Equipment(i).numColumns = numCols - 1
            ReDim Equipment(i).ColumnHeadings(Equipment(i).numColumns)
            For j = 0 To Equipment(i).numColumns
                Equipment(i).ColumnHeadings(j) = CStr(ProductionV(j))
            Next


            ReDim Equipment(i).Production(numRows, numCols)
            For j = 1 To Equipment(i).numModels
                For k = 1 To Equipment(i).numColumns
                    Equipment(i).Production(j, k) = Production(j, k)
                Next
            Next
        Next
        FReader.Close()
    End Sub

    ''' <summary>
    ''' Slot 0 of each local array is a start node, and slot i stands for Activity(i - 1). Every
    ''' duration is set to 1 rather than taken from the template, so an activity's early start
    ''' equals the length of the longest predecessor chain before it. With Initial True, that early
    ''' start becomes the activity's HPos column.
    ''' </summary>
    Public Sub AnalyzeCPM(ByVal TIndex As Integer, ByVal Initial As Boolean)
        Dim Tracker(Templates(TIndex).numActivity) As Integer
        Dim ES(Templates(TIndex).numActivity) As Integer
        Dim EF(Templates(TIndex).numActivity) As Integer
        Dim Duration(Templates(TIndex).numActivity) As Integer
        Dim Initialized(Templates(TIndex).numActivity) As Integer
        Dim LS(Templates(TIndex).numActivity) As Integer
        Dim LF(Templates(TIndex).numActivity) As Integer
        Dim Connect(Templates(TIndex).numActivity) As Integer
        Dim Changed As Boolean
        Dim Iteration As Integer
        Dim i, j, k As Integer
        Dim CurAct As Integer
        Dim CurPtr As Integer
        Dim FinishTime As Integer
        Dim FinishActivity As Integer

        For i = 1 To Templates(TIndex).numActivity
            Duration(i) = 1
        Next

        Iteration = 0

        ' Forward pass, breadth first. CurAct starts at the start node, whose ES of -1 and
        ' duration 1 give its successors ES 0. Each sweep scans every activity for a predecessor
        ' equal to CurAct. A successor seen for the first time is queued in Connect; later visits
        ' only raise its ES to the latest predecessor finish. An ES of 0 is read as not yet
        ' reached.
        Do
            Changed = False
            CurPtr = 0

            ES(0) = -1
            Duration(0) = 1
            CurAct = 0
            k = 0
            FinishTime = 0

            ' Example: A follows the start, B follows A, C follows the start, and D follows B and
            ' C. Sweeps over start, A, C and B give ES 0 to A and C and ES 1 to B. D first gets ES
            ' 1 from C, then ES 2 from B, so FinishTime is 3 and FinishActivity is D.
            Do
                For i = 1 To Templates(TIndex).numActivity
                    For j = 0 To Templates(TIndex).Activity(i - 1).numPred - 1
                        If Templates(TIndex).Activity(i - 1).Predecessors(j).predActivity = CurAct Then
                            If CurAct = 0 Then
                                k = k + 1
                                Connect(k) = i
                                ES(i) = ES(CurAct) + Duration(CurAct)
                                EF(i) = ES(i) + Duration(i)
                            Else
                                If ES(i) = 0 Then
                                    k = k + 1
                                    Connect(k) = i
                                    ES(i) = ES(CurAct) + Duration(CurAct)
                                    EF(i) = ES(i) + Duration(i)
                                Else
                                    If ES(CurAct) + Duration(CurAct) > ES(i) Then
                                        ES(i) = ES(CurAct) + Duration(CurAct)
                                        EF(i) = ES(i) + Duration(i)
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' The backward pass starts from this single latest-finishing activity.
                    If EF(i) > FinishTime Then
                        FinishTime = EF(i)
                        FinishActivity = i
                    End If
                    ' Initialized and Tracker hold the last ES and EF seen, and any difference
                    ' marks the pass as changed. The outer loop repeats until a pass changes
                    ' nothing, or after 10 passes.
                    If Not (Initialized(i) = ES(i) And Tracker(i) = EF(i)) Then
                        Initialized(i) = ES(i)
                        Tracker(i) = EF(i)
                        Changed = True
                    End If
                Next
                CurPtr = CurPtr + 1
                If CurPtr <= Templates(TIndex).numActivity Then CurAct = Connect(CurPtr)
            Loop While CurPtr <= Templates(TIndex).numActivity
            Iteration = Iteration + 1
        Loop While Changed And Iteration < 10

        'LS and LF
        For i = 1 To Templates(TIndex).numActivity
            ' Backward pass: every start and finish is first reset to FinishTime.
            EF(i) = FinishTime
            ES(i) = FinishTime
        Next

        Iteration = 0

        ' Starting from FinishActivity, each predecessor whose finish lies after its successor's
        ' start is pulled back to end at that start and is queued in Connect to be visited. The
        ' results are kept in the local LS and LF arrays, repeated under the same change test and
        ' 10-pass limit as the forward pass.
        Do
            Changed = False
            CurAct = FinishActivity
            EF(CurAct) = FinishTime
            ES(CurAct) = EF(CurAct) - Duration(CurAct)

            CurPtr = 0
            k = 0
            Connect(k) = CurAct
            k = k + 1

            Do
                For j = 0 To Templates(TIndex).Activity(CurAct - 1).numPred - 1
                    If ES(CurAct) < EF(Templates(TIndex).Activity(CurAct - 1).Predecessors(j).predActivity) Then
                        If EF(Templates(TIndex).Activity(CurAct - 1).Predecessors(j).predActivity) = FinishTime Then
                            k = k + 1
                        End If
                        EF(Templates(TIndex).Activity(CurAct - 1).Predecessors(j).predActivity) = ES(CurAct)
                        ES(Templates(TIndex).Activity(CurAct - 1).Predecessors(j).predActivity) = _
                            EF(Templates(TIndex).Activity(CurAct - 1).Predecessors(j).predActivity) _
                            - Duration(Templates(TIndex).Activity(CurAct - 1).Predecessors(j).predActivity)
                        Connect(k) = _
                            Templates(TIndex).Activity(CurAct - 1).Predecessors(j).predActivity
                    End If
                Next
                CurPtr = CurPtr + 1
                If CurPtr <= Templates(TIndex).numActivity Then CurAct = Connect(CurPtr)
            Loop While CurPtr <= Templates(TIndex).numActivity

            For i = 1 To Templates(TIndex).numActivity
                If Not (LS(i) = ES(i) And LF(i) = EF(i)) Then
                    LS(i) = ES(i)
                    LF(i) = EF(i)
                    Changed = True
                End If
            Next
            Iteration = Iteration + 1
        Loop While Changed And Iteration < 10

        ' Results leave this method only when Initial is True. HPos is the forward-pass start, and
        ' VPos counts the earlier activities already placed in that column. In the example above,
        ' A, B and D get row 0 and C gets row 1, because C follows A into column 0.
        If Initial Then
            ' Position is declared without a type, so its slots start as Nothing, which CInt reads
            ' as 0.
            Dim Position(Templates(TIndex).numActivity)
            For i = 0 To Templates(TIndex).numActivity - 1
                Templates(TIndex).Activity(i).HPos = Initialized(i + 1)
                Templates(TIndex).Activity(i).VPos = CInt(Position(Initialized(i + 1)))
                Position(Initialized(i + 1)) += 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' The four calendar buttons share one MonthCalendar. Each moves it onto itself, hides itself
    ''' and sets the two flags that DateSelected reads to choose the text box.
    ''' </summary>
    Private Sub cmdStartCalendar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStartCalendar.Click
        MonthCalendar1.Top = cmdStartCalendar.Top
        MonthCalendar1.Left = cmdStartCalendar.Left

        StartDate = True
        Stages = False
        cmdStartCalendar.Visible = False
        MonthCalendar1.Visible = True
    End Sub
    Private Sub cmdStageStartCalendar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStageStartCalendar.Click
        MonthCalendar1.Top = cmdStageStartCalendar.Top
        MonthCalendar1.Left = cmdStageStartCalendar.Left

        StageStartDate = True
        Stages = True
        cmdStageStartCalendar.Visible = False
        MonthCalendar1.Visible = True
    End Sub


    ''' <summary>
    ''' Writes the picked date as a short date string into the box the flags select, shows the
    ''' button that opened the calendar again, and hides the calendar. Example: the stage finish
    ''' button leaves Stages True and StageStartDate False, so the date goes to txtStageFinishDate.
    ''' </summary>
    Private Sub monthCalendar1_DateSelected(ByVal sender As Object, _
    ByVal e As DateRangeEventArgs) Handles MonthCalendar1.DateSelected
        If Stages = True Then
            If StageStartDate = True Then
                txtStageStartDate.Text = e.Start.ToShortDateString()
                cmdStageStartCalendar.Visible = True
            Else
                txtStageFinishDate.Text = e.Start.ToShortDateString()
                cmdStageFinishCalendar.Visible = True
            End If
        Else
            If StartDate = True Then
                txtStartDate.Text = e.Start.ToShortDateString()
                cmdStartCalendar.Visible = True
            Else
                txtFinishDate.Text = e.Start.ToShortDateString()
                cmdFinishCalendar.Visible = True
            End If
        End If
        MonthCalendar1.Visible = False
    End Sub

    Private Sub cmdFinishCalendar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinishCalendar.Click
        MonthCalendar1.Top = cmdFinishCalendar.Top
        MonthCalendar1.Left = cmdFinishCalendar.Left

        StartDate = False
        Stages = False
        cmdFinishCalendar.Visible = False
        MonthCalendar1.Visible = True

    End Sub
    Private Sub cmdStageFinishCalendar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStageFinishCalendar.Click
        MonthCalendar1.Top = cmdStageFinishCalendar.Top
        MonthCalendar1.Left = cmdStageFinishCalendar.Left

        StageStartDate = False
        Stages = True
        cmdStageFinishCalendar.Visible = False
        MonthCalendar1.Visible = True

    End Sub

    Private Sub frmProject_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim lineStr As String
        Dim i As Integer

        ' An empty SProj.Name marks a new project, so the types are loaded from WorkTypes.dat and
        ' the default dates run from today to 365 days later. Otherwise the form shows the SProj
        ' values it already holds.
        If ExpertSystem.SProj.Name = "" Then
            ' Read WorkTypes
            Dim FStream As New System.IO.FileStream("C:\ExpertSystem\WorkTypes.dat", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
            Dim FReader As New System.IO.StreamReader(FStream)
            ' 5 layers by 162 columns: room for 161 flattened paths plus the -1 end column that
            ' CreateHierarchy writes.
            ExpertSystem.SProj.Layout = New Integer(4, 161) {}
            txtName.Text = ExpertSystem.SProj.Name
            txtStartDate.Text = CStr(Today)
            txtFinishDate.Text = CStr(DateAdd(DateInterval.Day, 365, Today))
            lineStr = FReader.ReadLine()
            ' Each section begins with a header line whose count starts at a fixed character
            ' position, 15 here, and the later headers use their own positions, so each label in
            ' the file must keep its exact width. The sections come in order: project types,
            ' major, sub and minor worktypes, functions, then crews.
            ExpertSystem.SProj.numProjectTypes = CInt(Mid(lineStr, 15))
            ReDim ExpertSystem.SProj.ProjectTypes(ExpertSystem.SProj.numProjectTypes - 1)
            ReadWorkTypes(ExpertSystem.SProj.numProjectTypes, ExpertSystem.SProj.ProjectTypes, FReader)
            lineStr = FReader.ReadLine()
            ExpertSystem.SProj.numMajorWorktypes = CInt(Mid(lineStr, 17))
            ReDim ExpertSystem.SProj.MajorWorktypes(ExpertSystem.SProj.numMajorWorktypes - 1)
            ReadWorkTypes(ExpertSystem.SProj.numMajorWorktypes, ExpertSystem.SProj.MajorWorktypes, FReader)
            lineStr = FReader.ReadLine()
            ExpertSystem.SProj.numSubWorktypes = CInt(Mid(lineStr, 14))
            ReDim ExpertSystem.SProj.SubWorktypes(ExpertSystem.SProj.numSubWorktypes - 1)
            ReadWorkTypes(ExpertSystem.SProj.numSubWorktypes, ExpertSystem.SProj.SubWorktypes, FReader)
            lineStr = FReader.ReadLine()
            ExpertSystem.SProj.numMinorWorktypes = CInt(Mid(lineStr, 17))
            ReDim ExpertSystem.SProj.MinorWorktypes(ExpertSystem.SProj.numMinorWorktypes - 1)
            ReadWorkTypes(ExpertSystem.SProj.numMinorWorktypes, ExpertSystem.SProj.MinorWorktypes, FReader)
            lineStr = FReader.ReadLine()
            ExpertSystem.SProj.numFunctions = CInt(Mid(lineStr, 11))
            ReDim ExpertSystem.SProj.Functions(ExpertSystem.SProj.numFunctions - 1)
            ReadWorkTypes(ExpertSystem.SProj.numFunctions, ExpertSystem.SProj.Functions, FReader)
            lineStr = FReader.ReadLine()
            ExpertSystem.SProj.numCrews = CInt(Mid(lineStr, 7))
            ReDim ExpertSystem.SProj.Crews(ExpertSystem.SProj.numCrews - 1)
            ReadCrewTypes(ExpertSystem.SProj.numCrews, ExpertSystem.SProj.Crews, FReader)
            FReader.Close()
        Else
            txtName.Text = ExpertSystem.SProj.Name
            txtStartDate.Text = CStr(ExpertSystem.SProj.StartDate)
            txtFinishDate.Text = CStr(ExpertSystem.SProj.FinishDate)
        End If

        For i = 0 To ExpertSystem.SProj.numProjectTypes - 1
            cmbProjectType.Items.Add(ExpertSystem.SProj.ProjectTypes(i).Name)
        Next
        ' Selecting a type raises cmbProjectType_SelectedIndexChanged, which builds the first
        ' checkbox column, so the types must already be loaded. If several types are checked, the
        ' last one wins.
        For i = 0 To ExpertSystem.SProj.numProjectTypes - 1
            If ExpertSystem.SProj.ProjectTypes(i).Checked = True Then cmbProjectType.SelectedIndex = i
        Next

        cmbCalType.Items.Add("Calendar Day")
        cmbCalType.Items.Add("Working Day")
        cmbCalType.Items.Add("Workable Day")
        ' Runs on both branches; on the second branch it reuses the Layout array already held in
        ' SProj.
        CreateHierarchy(ExpertSystem.SProj)
    End Sub
    ''' <summary>
    ''' Flattens the five-level type tree into SP.Layout, one column per path from a major worktype
    ''' down to an entry in a function's subTypes. Row 0 holds the major index, and rows 1 to 4 hold
    ''' the sub, minor, function and final indices along the path. A branch with no subtypes at any
    ''' level adds no column. SP is passed by value, but its Layout array is the same one
    ''' ExpertSystem.SProj refers to.
    ''' </summary>
    Private Sub CreateHierarchy(ByVal SP As SchdProject)
        Dim MWT As Integer
        Dim SWT As Integer
        Dim MinT As Integer
        Dim FT As Integer
        Dim ST As Integer
        Dim Tracker As Integer
        Dim Layer As Integer

        ' Create Layout
        Tracker = 0
        ' Example: major 0 lists sub 2, sub 2 lists minor 5, minor 5 lists functions 1 and 3,
        ' function 1 lists 0 and function 3 lists 4. That gives column 0 = (0,2,5,1,0), column 1 =
        ' (0,2,5,3,4), and column 2 all -1.
        For MWT = 0 To SP.numMajorWorktypes - 1
            For SWT = 0 To SP.MajorWorktypes(MWT).numSubTypes - 1
                For MinT = 0 To SP.SubWorktypes(SP.MajorWorktypes(MWT).subTypes(SWT)).numSubTypes - 1
                    For FT = 0 To SP.MinorWorktypes(SP.SubWorktypes(SP.MajorWorktypes(MWT).subTypes(SWT)).subTypes(MinT)).numSubTypes - 1
                        For ST = 0 To SP.Functions(SP.MinorWorktypes(SP.SubWorktypes(SP.MajorWorktypes(MWT).subTypes(SWT)).subTypes(MinT)).subTypes(FT)).numSubTypes - 1
                            SP.Layout(4, Tracker) = SP.Functions(SP.MinorWorktypes(SP.SubWorktypes(SP.MajorWorktypes(MWT).subTypes(SWT)).subTypes(MinT)).subTypes(FT)).subTypes(ST)
                            SP.Layout(3, Tracker) = SP.MinorWorktypes(SP.SubWorktypes(SP.MajorWorktypes(MWT).subTypes(SWT)).subTypes(MinT)).subTypes(FT)
                            SP.Layout(2, Tracker) = SP.SubWorktypes(SP.MajorWorktypes(MWT).subTypes(SWT)).subTypes(MinT)
                            SP.Layout(1, Tracker) = SP.MajorWorktypes(MWT).subTypes(SWT)
                            SP.Layout(0, Tracker) = MWT
                            Tracker = Tracker + 1
                        Next
                    Next
                Next
            Next
        Next
        For Layer = 0 To 4
            SP.Layout(Layer, Tracker) = -1
        Next
        ExpertSystem.ShowHierarchy = True
        ExpertSystem.HScrollBar1.Maximum = 750
        ' Repaints picPlot now that Layout is filled.
        ExpertSystem.picPlot.Refresh()
    End Sub

    ''' <summary>
    ''' Parses one comma-separated line per type: the text before the first comma is the name, and
    ''' each later field is an index into the next level's array. subTypes grows by one slot after
    ''' each comma, so the field before the next comma already has a slot when it is stored.
    ''' Example: Road,3,7 gives Name Road, subTypes 3 and 7, and numSubTypes 2. A line with no comma
    ''' is a name with no subtypes. Every comma must be followed by a number, because CInt of an
    ''' empty field throws.
    ''' </summary>
    Private Sub ReadWorkTypes(ByVal numTypes As Integer, ByRef Types() As Types, ByVal Reader As System.IO.StreamReader)
        Dim i, j, Ptr, Tracker As Integer
        Dim TextLine As String

        For i = 0 To numTypes - 1
            TextLine = Reader.ReadLine()
            Tracker = 0
            Ptr = 0
            For j = 1 To Len(TextLine)
                If Mid(TextLine, j, 1) = "," Then
                    Tracker = Tracker + 1
                    If Tracker = 1 Then
                        Types(i).Name = Mid(TextLine, 1, j - 1)
                    Else
                        Types(i).subTypes(Tracker - 2) = CInt(Mid(TextLine, Ptr + 1, (j - Ptr - 1)))
                    End If
                    Ptr = j
                    ReDim Preserve Types(i).subTypes(Tracker - 1)
                End If
            Next
            Types(i).numSubTypes = Tracker
            If Tracker = 0 Then
                Types(i).Name = TextLine
            Else
                Types(i).subTypes(Tracker - 1) = CInt(Mid(TextLine, Ptr + 1, Len(TextLine) - Ptr))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fixed-width lines: characters 1 to 14 hold the name and 15 to 26 the unit, both trimmed,
    ''' then 27 to 34 hold Low and 35 to 42 hold High as numbers.
    ''' </summary>
    Private Sub ReadCrewTypes(ByVal numTypes As Integer, ByRef Types() As Types, ByVal Reader As System.IO.StreamReader)
        Dim i As Integer
        Dim TextLine As String

        For i = 0 To numTypes - 1
            TextLine = Reader.ReadLine()
            Types(i).Name = Trim(Mid(TextLine, 1, 14))
            Types(i).Unit = Trim(Mid(TextLine, 15, 12))
            Types(i).Low = CSng(Mid(TextLine, 27, 8))
            Types(i).High = CSng(Mid(TextLine, 35, 8))
        Next
    End Sub

    ''' <summary>
    ''' Marks the chosen type Checked without unchecking the others. It then builds the first column
    ''' at Left 20 from the type's subTypes, which index MajorWorktypes. Building that column first
    ''' removes every group box at Left 20 or more, the CPM network included.
    ''' </summary>
    Private Sub cmbProjectType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbProjectType.SelectedIndexChanged
        Dim i As Integer

        CurrentLevel = "ProjectType"
        i = cmbProjectType.SelectedIndex
        ExpertSystem.SProj.ProjectTypes(i).Checked = True

        CreateGroupCheckBoxes(ExpertSystem.SProj.ProjectTypes(i), ExpertSystem.SProj.MajorWorktypes, 20)

    End Sub

    ''' <summary>
    ''' Pairs a checkbox with the button in its row by equal Top, since CreateGroupCheckBoxes places
    ''' both at 30 + 30 * row. The button's Enabled then mirrors the tick, and RemoveCheckBox later
    ''' saves that Enabled value.
    ''' </summary>
    Private Sub CheckChange(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim child As Control

        For Each child In CType(sender, CheckBox).Parent.Controls
            If TypeOf child Is Button Then
                If child.Top = CType(sender, CheckBox).Top Then child.Enabled = CType(sender, CheckBox).Checked
            End If
        Next
    End Sub

    ''' <summary>
    ''' The Left of the clicked button's group box tells which column it is in and sets
    ''' CurrentLevel. The button's text is the index of the type to expand, whose subTypes form the
    ''' next column 200 pixels to the right. Example: button 3 in the column at 220 opens the minor
    ''' worktypes of SubWorktypes(3) at 420. A button in the column at 820 matches no case, so
    ''' nothing opens, and any other Left leaves CurrentLevel unchanged.
    ''' </summary>
    Private Sub ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim HPos As Integer
        Dim TransLevel As String

        HPos = CType(sender, Button).Parent.Left
        If HPos = 20 Then CurrentLevel = "ProjectType"
        If HPos = 220 Then CurrentLevel = "MajorWorktypes"
        If HPos = 420 Then CurrentLevel = "SubWorktypes"
        If HPos = 620 Then CurrentLevel = "MinorWorktypes"
        If HPos = 820 Then CurrentLevel = "Functions"
        TransLevel = CurrentLevel

        Select Case TransLevel
            Case "ProjectType"
                CreateGroupCheckBoxes(ExpertSystem.SProj.MajorWorktypes(CInt(CType(sender, Button).Text)), ExpertSystem.SProj.SubWorktypes, 220)
            Case "MajorWorktypes"
                CreateGroupCheckBoxes(ExpertSystem.SProj.SubWorktypes(CInt(CType(sender, Button).Text)), ExpertSystem.SProj.MinorWorktypes, 420)
            Case "SubWorktypes"
                CreateGroupCheckBoxes(ExpertSystem.SProj.MinorWorktypes(CInt(CType(sender, Button).Text)), ExpertSystem.SProj.Functions, 620)
            Case "MinorWorktypes"
                CreateGroupCheckBoxes(ExpertSystem.SProj.Functions(CInt(CType(sender, Button).Text)), ExpertSystem.SProj.Crews, 820)
        End Select
    End Sub
    ''' <summary>
    ''' Builds one column. Removing this column and every column further right first saves their
    ''' ticks into SProj. Each row holds a checkbox for one child type, named and ticked from
    ''' SubType, and a button that carries the child's index as text and is enabled to match.
    ''' Checked is set before the handler is attached, so CheckChange does not run during the build.
    ''' </summary>
    Private Sub CreateGroupCheckBoxes(ByVal SupType As Types, ByRef SubType() As Types, ByVal LeftLoc As Integer)
        Dim i As Integer

        RemoveGroupBox(Me, LeftLoc)

        Dim NewGroup As New GroupBox
        NewGroup.Parent = Me
        NewGroup.Left = LeftLoc
        NewGroup.Top = 150
        NewGroup.Width = 200
        ' 30 pixels per row plus a header strip; 4 subtypes give 150.
        NewGroup.Height = 30 + SupType.numSubTypes * 30
        NewGroup.Text = SupType.Name
        NewGroup.Name = "Group1"

        For i = 0 To SupType.numSubTypes - 1
            Dim newCheck As New CheckBox
            newCheck.Parent = NewGroup
            newCheck.Top = 30 + i * 30
            newCheck.Left = 20
            newCheck.Text = SubType(SupType.subTypes(i)).Name
            newCheck.Checked = SubType(SupType.subTypes(i)).Checked
            AddHandler newCheck.CheckedChanged, AddressOf CheckChange

            Dim newButton As New Button
            newButton.Parent = NewGroup
            newButton.Top = 30 + i * 30
            newButton.Width = 40
            newButton.Left = NewGroup.Width - newButton.Width - 10
            newButton.Text = CStr(SupType.subTypes(i))
            newButton.Enabled = newCheck.Checked
            AddHandler newButton.Click, AddressOf ButtonClick
        Next
    End Sub
    ''' <summary>
    ''' Empties one group box and saves state on the way. Each button's Enabled is written to the
    ''' Checked flag of the type whose index is the button's text, in the array chosen by the
    ''' group's Left: 20 for majors, 220 subs, 420 minors, 620 functions, 820 crews. Passes repeat
    ''' until one removes nothing, so a control skipped while the collection shrinks is caught on a
    ''' later pass.
    ''' </summary>
    Private Sub RemoveCheckBox(ByVal ctrlParent As Control)
        Dim ChildCount As Integer
        Dim child As Control
        Dim HPos As Integer

        Do
            ChildCount = 0
            For Each child In ctrlParent.Controls
                If TypeOf child Is CheckBox Then
                    ctrlParent.Controls.Remove(child)
                    ChildCount = ChildCount + 1
                End If
                If TypeOf child Is Button Then
                    HPos = ctrlParent.Left
                    ' The CPM network's connector buttons, also at left 20, have no text and hold
                    ' no state.
                    If HPos = 20 And child.Text <> "" Then ExpertSystem.SProj.MajorWorktypes(CInt(child.Text)).Checked = child.Enabled
                    If HPos = 220 Then ExpertSystem.SProj.SubWorktypes(CInt(child.Text)).Checked = child.Enabled
                    If HPos = 420 Then ExpertSystem.SProj.MinorWorktypes(CInt(child.Text)).Checked = child.Enabled
                    If HPos = 620 Then ExpertSystem.SProj.Functions(CInt(child.Text)).Checked = child.Enabled
                    If HPos = 820 Then ExpertSystem.SProj.Crews(CInt(child.Text)).Checked = child.Enabled

                    ctrlParent.Controls.Remove(child)
                    ChildCount = ChildCount + 1
                End If
            Next
        Loop While ChildCount > 0

    End Sub
    ''' <summary>
    ''' Removes every group box whose Left is at least LeftLoc, after RemoveCheckBox has saved its
    ''' ticks. With LeftLoc 20 this clears all hierarchy columns and the CPM network. It repeats its
    ''' passes the same way RemoveCheckBox does.
    ''' </summary>
    Private Sub RemoveGroupBox(ByVal ctrlParent As Control, ByVal LeftLoc As Integer)
        Dim ChildCount As Integer
        Dim child As Control

        Do
            ChildCount = 0
            For Each child In ctrlParent.Controls
                If TypeOf child Is GroupBox And child.Left >= LeftLoc Then
                    RemoveCheckBox(child)
                    ctrlParent.Controls.Remove(child)
                    ChildCount = ChildCount + 1
                End If
            Next
        Loop While ChildCount > 0
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ExpertSystem.SProj.Name = txtName.Text
        ' CDate throws on text that is not a date, so both date boxes must hold valid dates.
        ExpertSystem.SProj.StartDate = CDate(txtStartDate.Text)
        ExpertSystem.SProj.FinishDate = CDate(txtFinishDate.Text)

        ' Removing the columns before Close saves their last ticks into SProj.
        RemoveGroupBox(Me, 20)
        Close()

    End Sub

    ''' <summary>
    ''' Writes ExpertSystem.SProj to ProjectTemplate.dat, replacing any earlier file, one value per
    ''' line: name, dates, stage count and stage date pairs, the six type counts, then each type
    ''' list in the same order. All counts come first, so a reader can size every array before
    ''' reading the lists. Type lists are written one field per line with their Checked flags,
    ''' unlike the comma-separated lines in WorkTypes.dat.
    ''' </summary>
    Private Sub cmdSaveProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveProject.Click
        Dim FStream As New System.IO.FileStream("C:\ExpertSystem\ProjectTemplate.dat", IO.FileMode.Create, IO.FileAccess.Write, _
        IO.FileShare.None)
        Dim FReader As New System.IO.StreamWriter(FStream)
        Dim i As Integer

        ' Project Name

        FReader.WriteLine(ExpertSystem.SProj.Name)
        FReader.WriteLine(ExpertSystem.SProj.StartDate)
        FReader.WriteLine(ExpertSystem.SProj.FinishDate)
        FReader.WriteLine(ExpertSystem.SProj.numStages)
        For i = 0 To ExpertSystem.SProj.numStages - 1
            FReader.WriteLine(ExpertSystem.SProj.StageStartDate(i))
            FReader.WriteLine(ExpertSystem.SProj.StageFinishDate(i))
        Next

        FReader.WriteLine(ExpertSystem.SProj.numProjectTypes)
        FReader.WriteLine(ExpertSystem.SProj.numMajorWorktypes)
        FReader.WriteLine(ExpertSystem.SProj.numSubWorktypes)
        FReader.WriteLine(ExpertSystem.SProj.numMinorWorktypes)
        FReader.WriteLine(ExpertSystem.SProj.numFunctions)
        FReader.WriteLine(ExpertSystem.SProj.numCrews)
        WriteWorkTypes(ExpertSystem.SProj.numProjectTypes, ExpertSystem.SProj.ProjectTypes, FReader)
        WriteWorkTypes(ExpertSystem.SProj.numMajorWorktypes, ExpertSystem.SProj.MajorWorktypes, FReader)
        WriteWorkTypes(ExpertSystem.SProj.numSubWorktypes, ExpertSystem.SProj.SubWorktypes, FReader)
        WriteWorkTypes(ExpertSystem.SProj.numMinorWorktypes, ExpertSystem.SProj.MinorWorktypes, FReader)
        WriteWorkTypes(ExpertSystem.SProj.numFunctions, ExpertSystem.SProj.Functions, FReader)
        WriteCrewTypes(ExpertSystem.SProj.numCrews, ExpertSystem.SProj.Crews, FReader)
        FReader.Close()
    End Sub

    ''' <summary>
    ''' Per type: the name, Checked, the subtype count, then each subtype index on its own line; the
    ''' count tells a reader how many index lines follow.
    ''' </summary>
    Public Sub WriteWorkTypes(ByVal numTypes As Integer, ByVal Types() As Types, ByVal Writer As System.IO.StreamWriter)
        Dim i, j As Integer

        For i = 0 To numTypes - 1
            Writer.WriteLine(Types(i).Name)
            Writer.WriteLine(Types(i).Checked)
            Writer.WriteLine(Types(i).numSubTypes)
            For j = 0 To Types(i).numSubTypes - 1
                Writer.WriteLine(Types(i).subTypes(j))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Five lines per crew: name, Checked, unit, Low and High.
    ''' </summary>
    Public Sub WriteCrewTypes(ByVal numTypes As Integer, ByVal Types() As Types, ByVal Writer As System.IO.StreamWriter)
        Dim i As Integer

        For i = 0 To numTypes - 1
            Writer.WriteLine(Types(i).Name)
            Writer.WriteLine(Types(i).Checked)
            Writer.WriteLine(Types(i).Unit)
            Writer.WriteLine(Types(i).Low)
            Writer.WriteLine(Types(i).High)
        Next
    End Sub

    ''' <summary>
    ''' Does what OK does but leaves the form open. SProj is updated and all columns are removed,
    ''' which saves their ticks, and only then is Save Project enabled.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        ExpertSystem.SProj.Name = txtName.Text
        ExpertSystem.SProj.StartDate = CDate(txtStartDate.Text)
        ExpertSystem.SProj.FinishDate = CDate(txtFinishDate.Text)

        RemoveGroupBox(Me, 20)
        cmdSaveProject.Enabled = True

    End Sub

    Private Sub txtStageStartDate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStageStartDate.TextChanged
        ' Runs whenever the box changes, including when the stage combo or the calendar fills it.
        ' Text that is not a date is ignored, and the write needs a selected stage for its index.
        If IsDate(txtStageStartDate.Text) Then ExpertSystem.SProj.StageStartDate(cmbStageNo.SelectedIndex) = CDate(txtStageStartDate.Text)
    End Sub

    Private Sub txtStageFinishDate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStageFinishDate.TextChanged
        If IsDate(txtStageFinishDate.Text) Then ExpertSystem.SProj.StageFinishDate(cmbStageNo.SelectedIndex) = CDate(txtStageFinishDate.Text)
    End Sub

    Private Sub cmbCalType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCalType.SelectedIndexChanged
        ' The item's own text becomes CalendarType, so it holds one of the three strings added in
        ' the Shown handler.
        ExpertSystem.SProj.CalendarType = CStr(cmbCalType.SelectedItem)

        Select Case ExpertSystem.SProj.CalendarType
            Case "Calendar Day"

            Case "Working Day"

                Return
            Case "Workable Day"

        End Select
    End Sub
End Class
