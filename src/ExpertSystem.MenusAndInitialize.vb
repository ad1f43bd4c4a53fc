' Exports contract diary data from Access databases to CSV and handles several main-form menu
' commands: digitizing a plan image, setting the drawing scale, opening the calendar editor and
' saving a project. It also loads job templates and monthly day tables from text files, and splits
' a comma-separated predecessor string into records. The handlers share form-level state: plot
' limits and flags, the current calendar key, the plot constraint buffers and the project name.
' Save As spins on ProjInfoOpen, so it waits for the project-information dialog to close before it
' shows the save dialog.
Imports System.IO
Imports System.Data.OleDb
Imports System.Text
Partial Public Class ExpertSystem
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes two passes over the same set of district databases. The first writes pay-item
    ''' quantities joined to diary rows into DatabaseStuffN.csv; the second writes the diary rows
    ''' alone into ControllingItemsN.csv.
    ''' </summary>
    Private Sub DataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DataToolStripMenuItem.Click


        Dim dataContractNo, icorsDir, dID, ID1 As String
        Dim dataString(10) As String
        dataContractNo = "1"
        ID1 = "914"
        dID = "EARTH EXCAVATION"

        ' The folder name is built from the contract number, so "1" gives
        ' c:\ExpertSystem\District1ICORS\. The file list is read once and then reused by both
        ' passes.
        Dim icorsFiles() As String = System.IO.Directory.GetFiles("c:\ExpertSystem\District" & dataContractNo & "ICORS\", "*.mdb")
        Dim dataWriter As StreamWriter
        Dim dataFileStream As FileStream
        ' FileMode.Create replaces any earlier output, so each run rewrites the CSV from scratch.
        dataFileStream = New FileStream("C:\ExpertSystem\District" & dataContractNo & "ICORSAnalysis\DatabaseStuffN.csv", FileMode.Create, FileAccess.Write, FileShare.None)
        dataWriter = New StreamWriter(dataFileStream)
        For Each file As String In icorsFiles
            Dim fileInfo As New System.IO.FileInfo(file)
            Debug.Print(fileInfo.FullName)
            Dim connectString As String = ";Jet OLEDB:System Database=c:\2007icors\System.MDW;User Id=esuser;Password="
            ' Each database is opened through Jet with a workgroup system file. The Using block
            ' disposes the connection even if the query throws.
            Using connection1 As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & file & connectString)
                connection1.Open()
                Dim command1 As OleDbCommand
                Dim reader1 As OleDbDataReader
                Dim myString As New StringBuilder
                myString.AppendLine("SELECT tblPayItem.PayItemNbr, tblPayItem.PayItem, tblDailyQty.DqQuantity, tblDailyQty.DqDate, tblPayItem.ContractNbr, tblDiary.DiaryDate, tblDiary.ControllingItem, tblDiary.WRParagraph")
                myString.AppendLine("FROM tblDiary INNER JOIN (((tblPayItem INNER JOIN tblFasItem ON tblPayItem.PayitemID = tblFasItem.PayItemID)")
                myString.AppendLine("INNER JOIN tblCcsItem ON tblFasItem.FASItemID = tblCcsItem.FASItemID)")
                myString.AppendLine("INNER JOIN tblDailyQty ON tblCcsItem.CCSItemID = tblDailyQty.CcsItemID)")
                ' The diary is joined on date alone, so each daily quantity row comes out once for
                ' every diary row with the same date.
                myString.AppendLine(" ON tblDiary.DiaryDate = tblDailyQty.DqDate")

                reader1 = Nothing
                command1 = New OleDbCommand(myString.ToString, connection1)
                reader1 = command1.ExecuteReader() ' execute the SQL string
                If reader1.HasRows Then
                    Do While reader1.Read   ' advance to the next record in the recordset
                        Console.WriteLine(reader1("ContractNbr").ToString & "," & reader1("PayItemNbr").ToString & "," & reader1("PayItem").ToString & "," & reader1("DqDate").ToString & "," & _
                            reader1("DiaryDate").ToString & "," & reader1("ControllingItem").ToString & "," & reader1("WRParagraph").ToString & "," & reader1("DqQuantity").ToString)
                        ' The file's column order differs from the console line. Readers of the
                        ' CSV depend on this order, so commas in the text fields become spaces, as
                        ' in ControllingItemsN.csv.
                        dataWriter.WriteLine(reader1("ContractNbr").ToString & "," & reader1("ControllingItem").ToString.Replace(",", " ") & "," & reader1("PayItemNbr").ToString & "," & reader1("PayItem").ToString.Replace(",", " ") & "," & _
                            reader1("DqDate").ToString & "," & reader1("DiaryDate").ToString & "," & reader1("DqQuantity").ToString & "," & reader1("WRParagraph").ToString.Replace(",", " "))
                    Loop   ' repeat until there are no more records to add
                End If
                connection1.Close()
            End Using
        Next
        ' Closing the writer flushes its buffer to the CSV and releases the exclusive share before
        ' the second file is opened.
        dataWriter.Close()

        Dim fileStream As FileStream
        Dim fileWriter As StreamWriter
        fileStream = New FileStream("C:\ExpertSystem\District" & dataContractNo & "ICORSAnalysis\ControllingItemsN.csv", FileMode.Create, FileAccess.Write, FileShare.None)
        fileWriter = New StreamWriter(fileStream)


        For Each file As String In icorsFiles
            Dim fileInfo As New System.IO.FileInfo(file)
            Debug.Print(fileInfo.FullName)
            Dim connectString As String = ";Jet OLEDB:System Database=c:\2007icors\System.MDW;User Id=esuser;Password="
            Using connection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & file & connectString)
                connection.Open()

                Dim command As OleDbCommand
                Dim reader As OleDbDataReader
                Dim myString As New StringBuilder
                ' Only diary columns are read here, so this pass gives one line per diary entry,
                ' with no pay-item data.
                myString.AppendLine("SELECT tblDiary.ContractNbr, tblDiary.ControllingItem, tblDiary.DiaryDate, tblDiary.WorkingDaysCharged, tblDiary.WorkingDaysToDate, tblDiary.WRParagraph FROM tblDiary")

                reader = Nothing
                command = New OleDbCommand(myString.ToString, connection)
                reader = command.ExecuteReader() ' execute the SQL string
                If reader.HasRows Then
                    Do While reader.Read   ' advance to the next record in the recordset
                        dataString(0) = reader("ContractNbr").ToString
                        dataString(1) = reader("ControllingItem").ToString
                        dataString(2) = reader("DiaryDate").ToString
                        dataString(3) = reader("WorkingDaysCharged").ToString
                        dataString(4) = reader("WorkingDaysToDate").ToString
                        dataString(5) = reader("WRParagraph").ToString


                        ' Each of the six fields is rebuilt one character at a time with commas
                        ' turned into spaces, so "A, B" becomes "A  B" and cannot split a CSV
                        ' column.
                        For j = 0 To 5
                            Dim comma As Boolean = True
                            For i = 1 To Len(dataString(j))
                                If Mid(dataString(j), i, 1) = "," Then
                                    comma = False
                                End If
                            Next
                            Dim newChars As String = ""
                            For i = 1 To Len(dataString(j))
                                If Mid(dataString(j), i, 1) = "," Then
                                    newChars = newChars & " "
                                Else
                                    newChars = newChars & Mid(dataString(j), i, 1)
                                End If
                            Next
                            dataString(j) = newChars
                        Next
                        Console.WriteLine(dataString(0) & "," & dataString(1) & "," & dataString(2) & "," & dataString(3) & "," & dataString(4) & "," & dataString(5))

                        ' The file line uses the same field order as the console line above it.
                        fileWriter.WriteLine(dataString(0) & "," & dataString(1) & "," & dataString(2) & "," & dataString(3) & "," & dataString(4) & "," & dataString(5))
                    Loop   ' repeat until there are no more records to add
                End If
                connection.Close()
            End Using
        Next
        fileWriter.Close()
        End
    End Sub

    ''' <summary>
    ''' Loads a TIF plan and sets the plot limits to the image's pixel size, so the whole drawing
    ''' starts in view.
    ''' </summary>
    Private Sub DigitizeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DigitizeToolStripMenuItem.Click
        Dim i As Integer
        ViewPlans = True
        TCM427 = True
        cmdScale.Visible = True
        OpenFile.Filter = "Drawing (*.tif)|*.tif|All files (*.*)|*.*"
        OpenFile.Title = "Select TIF File"
        OpenFile.InitialDirectory = "C:\ExpertSystem\TIFFS\"

        If OpenFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Pict1 holds the whole image. The plot limits below run from 0 to its width and
            ' height in pixels.
            Pict1 = New Bitmap(OpenFile.FileName)
            PlotMinPoint.X = 0
            PlotMaxPoint.X = Pict1.Width
            PlotMinPoint.Y = 0
            PlotMaxPoint.Y = Pict1.Height
            ViewPlans = True
            Schedule = False
            ' Small scroll steps move 10 units and large steps move 100.
            HScrollBar1.SmallChange = 10
            HScrollBar1.LargeChange = 100
            VScrollBar1.SmallChange = 10
            VScrollBar1.LargeChange = 100
            ' FitView runs before Refresh, so the redraw uses the new limits.
            FitView()
            picPlot.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Steps through a scale routine that is driven by the button's own label. Each click does the
    ''' work that belongs to the current label.
    ''' </summary>
    Private Sub cmdScale_Click(sender As Object, e As EventArgs) Handles cmdScale.Click

        ' The first click relabels the button and disables it, so it cannot start the routine
        ' twice.
        If cmdScale.Text = "Scale" Then
            cmdScale.Text = "Sel 1"
            cmdScale.Enabled = False
        End If


        If cmdScale.Text = "Dist" Then
            ' Gives drawing units per pixel. For example, 100 typed into txtDist with P1 (0,0) and
            ' P2 (30,40) is 100 / 50 = 2.
            digScale = Val(txtDist.Text) / Math.Sqrt((((P2.X - P1.X) ^ 2) + ((P2.Y - P1.Y) ^ 2)))
            ' The label changes to the next step, which the next click runs with its own value.
            cmdScale.Text = "CLElev"
        ElseIf cmdScale.Text = "CLElev" Then
            clElev = Val(txtDist.Text)
        End If

    End Sub

    ''' <summary>
    ''' CurrentCalendar decides which calendar the editor shows. "SProj" is the project calendar, a
    ''' two-character key is a master activity number, and a longer key holds the activity in
    ''' characters 1-2 and the sub-activity in characters 3-4.
    ''' </summary>
    Private Sub CalendarToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CalendarToolStripMenuItem.Click

        Dim actNo, subA As Integer
        Dim MasterName As String
        If CurrentCalendar = "SProj" Then
            numPlotConstraints = SProj.ProjCalendar.numConstraints
            ' For the project calendar, data flows from the project into the plot buffers that the
            ' editor works on.
            CopyConstraints(SProj.ProjCalendar.Constraints, PlotConstraints, SProj.ProjCalendar.numConstraints)
            CopyPlan(Plan, PlotPlan, True, 23)
            frmEditCalendar.Text = SProj.ContractNo & " " & SProj.RouteNo & " Start Date: " & SProj.StartDate
            If MultiStage Then frmEditCalendar.Text = frmEditCalendar.Text & Stages(StageNo).stageName & " " & Stages(StageNo).SProj.TemplateName

        ElseIf Len(CurrentCalendar) = 2 Then
            actNo = CInt(CurrentCalendar)
            ' For activity keys, data flows the other way: the count is set first, and then the
            ' plot buffers are copied into the activity's master calendar.
            Plan.Activity(actNo).Master.numConstraints = numPlotConstraints
            CopyConstraints(PlotConstraints, Plan.Activity(actNo).Master.Constraints, Plan.Activity(actNo).Master.numConstraints)
            CopyPlan(PlotPlan, Plan.Activity(actNo).Master.Plan, False, 24)
            frmEditCalendar.Text = "Master Activity " & Plan.Activity(actNo).Name & "   Start Date: " & Plan.Activity(actNo).Master.StartDate

        Else
            ' A key of "0305" gives activity 3 and sub-activity 5 inside activity 3's master plan.
            subA = CInt(Mid(CurrentCalendar, 3, 2))
            actNo = CInt(Mid(CurrentCalendar, 1, 2))
            Plan.Activity(actNo).Master.Plan.Activity(subA).Master.numConstraints = numPlotConstraints
            CopyConstraints(PlotConstraints, Plan.Activity(actNo).Master.Plan.Activity(subA).Master.Constraints, Plan.Activity(actNo).Master.Plan.Activity(subA).Master.numConstraints)
            CopyPlan(PlotPlan, Plan.Activity(actNo).Master.Plan.Activity(subA).Master.Plan, False, 25)
            frmEditCalendar.Text = "Master Activity " & Plan.Activity(actNo).Name & " No. " & Plan.Activity(actNo).Master.Plan.Activity(subA).RepeatNo & " " & Plan.Activity(actNo).Master.Plan.Activity(subA).Name & "   Start Date: " & Plan.Activity(actNo).Master.Plan.Activity(subA).Master.StartDate
        End If
        frmEditCalendar.Show()
    End Sub

    Private Sub SaveProjectAsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveProjectAsToolStripMenuItem.Click
        Dim i, j, k, l As Integer
        Dim file1 As FileStream
        Dim file2 As StreamWriter

        ' With no contract number yet, the user is offered the project-information form before
        ' saving.
        If SProj.ContractNo = "" Then
            If MsgBox("Do you wish to enter project information?", vbYesNo, "Project Information") = vbYes Then
                frmProjInfo.Text = "Project Information"
                ProjInfoOpen = True
                ProjectInformationToolStripMenuItem.PerformClick()
            End If
        End If


        ' Keeps the form responsive while the project-information form is open. Saving goes on
        ' only after ProjInfoOpen turns false.
        Do
            Application.DoEvents()
        Loop While ProjInfoOpen

        If ProjectName = "" Then ProjectName = "NewProject"
        SaveFile.Filter = "Expert System Project|*.esp"
        SaveFile.Title = "Save Project Data File"
        SaveFile.FileName = ProjectName & ".esp"
        If SaveFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        If SaveFile.FileName <> "" Then
            file1 = New FileStream(SaveFile.FileName, FileMode.Create, FileAccess.Write, FileShare.None)
            file2 = New StreamWriter(file1)
            ' j ends at the last backslash and k at the last dot, so the name lies between them.
            For i = 1 To Len(SaveFile.FileName)
                If Mid(SaveFile.FileName, i, 1) = "\" Then j = i
                If Mid(SaveFile.FileName, i, 1) = "." Then k = i
            Next
            ' "C:\Jobs\Bridge.esp" gives j=8 and k=15, and Mid(...,9,6) is "Bridge".
            ProjectName = Mid(SaveFile.FileName, j + 1, k - j - 1)
            ProjectFileName = SaveFile.FileName
            SaveProject(file2)
        End If


    End Sub
    ''' <summary>
    ''' Reads templates until it reaches the one named PType or reaches the count given on the
    ''' file's first line. TAs and numTAs keep the last template read, so an unmatched name leaves
    ''' the final template in them.
    ''' </summary>
    Public Sub InitializeProject(ByRef PType As String, ByRef numTAs As Integer, ByRef TAs(,) As String)

        Dim FileIn, TempIn As StreamReader
        Dim Jobs As FileStream
        Dim Days As FileStream
        Dim fName, Temp As String
        Dim i1, i2, n1, n2 As Integer
        Dim PName, PNo, TSName As String
        Dim pos1, pos2, p3, p4 As Integer


        If CashFlow Then
            fName = FileDirectory & "CFJobTemplates.txt"
        Else
            fName = "JobTemplates.txt"
        End If


        ' Cash-flow files come from FileDirectory. The others are opened by bare name, so they
        ' resolve against the working directory.
        Jobs = New FileStream(fName, FileMode.Open, FileAccess.Read, FileShare.None)

        FileIn = New StreamReader(Jobs)
        ' The first line holds the number of templates in the library.
        n2 = FileIn.ReadLine


        i2 = 0
        Do ' Jobs in Library
            PName = FileIn.ReadLine
            PNo = FileIn.ReadLine
            numTAs = FileIn.ReadLine

            If CashFlow Then
                ' In cash-flow files, p3 name and value pairs follow. They are read only to move
                ' past them, but p3 still sets how many extra lines each task row has.
                p3 = FileIn.ReadLine
                For i1 = 0 To p3 - 1
                    TSName = FileIn.ReadLine
                    p4 = FileIn.ReadLine

                Next


                ' Each cash-flow task has five fixed lines plus p3 more, held in rows 5 to 4+p3.
                ReDim TAs(6 + p3, numTAs - 1)
                For i1 = 0 To numTAs - 1
                    TAs(0, i1) = FileIn.ReadLine
                    TAs(1, i1) = FileIn.ReadLine
                    TAs(2, i1) = FileIn.ReadLine
                    TAs(3, i1) = FileIn.ReadLine
                    TAs(4, i1) = FileIn.ReadLine
                    For i = 0 To p3 - 1
                        TAs(5 + i, i1) = FileIn.ReadLine
                    Next
                Next


            Else
                ReDim TAs(6 + p3, numTAs - 1)
                ' Non-cash-flow tasks have two lines each, stored in rows 0 and 1.
                For i1 = 0 To numTAs - 1
                    TAs(0, i1) = FileIn.ReadLine
                    TAs(1, i1) = FileIn.ReadLine
                Next
            End If


            i2 = i2 + 1

        Loop While i2 < n2 And PName <> PType


        FileIn.Close()

        If CashFlow Then
            fName = FileDirectory & "CFMonthlyDays.dat"
        Else
            fName = "MonthlyDays.dat"
        End If

        Days = New FileStream(fName, FileMode.Open, FileAccess.Read, FileShare.None)

        FileIn = New StreamReader(Days)

        ' Reads 12 lines into slots 1 to 12: working days from field 1 and average rain days from
        ' field 2 of each comma-separated line.
        i1 = 1
        Do
            Temp = FileIn.ReadLine
            WorkingDaysPerMonth(i1) = ReadInt(Temp, 1, ",")
            AveRainDaysPerMonth(i1) = ReadInt(Temp, 2, ",")
            i1 = i1 + 1
        Loop While i1 <= 12
        FileIn.Close()

    End Sub

    ''' <summary>
    ''' Splits predString at commas and passes each piece to parsePredecessor. Empty pieces become
    ''' "0", so "3,,5" gives three entries, the middle one parsed from "0".
    ''' </summary>
    Public Sub parsePredStr(ByVal predString As String, ByRef numPreds As Integer, ByRef preds() As PredType)
        Dim PreviousEnd, i As Integer
        Dim i1 As Integer
        Dim predStr As String
        ReDim preds(0)
        ' There is always at least one entry, because the text after the last comma, or the whole
        ' string when there is no comma, is parsed after the loop.
        numPreds = 1
        PreviousEnd = 0
        For i1 = 1 To Len(predString)
            If Mid(predString, i1, 1) = "," Then
                predStr = Mid(predString, PreviousEnd + 1, i1 - PreviousEnd - 1)
                If predStr = "" Then predStr = "0"
                parsePredecessor(predStr, preds(numPreds - 1))
                PreviousEnd = i1
                numPreds = numPreds + 1
                ' The array grows by one slot for each comma, ready for the next piece.
                ReDim Preserve preds(numPreds - 1)
            End If
        Next
        predStr = Mid(predString, PreviousEnd + 1, Len(predString) - PreviousEnd)
        If predStr = "" Then predStr = "0"
        parsePredecessor(predStr, preds(numPreds - 1))
        ' A single entry whose predActivity is -1 counts as no predecessors, so numPreds becomes 0
        ' while preds keeps one slot.
        If numPreds = 1 And preds(0).predActivity = -1 Then numPreds = 0
    End Sub

End Class
