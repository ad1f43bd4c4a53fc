''' <summary>
''' A review form lays out a project template as one row per activity, with number, name,
''' predecessor, quantity, unit and production columns, and lets the user insert, delete, rename and
''' edit rows before writing them into ExpertSystem.SProj. All working data lives in the TAs grid.
''' The load handler fills it from the template library, a stage or the current plan, edit handlers
''' write into it, and UpdateList disposes the row controls and rebuilds them for the rows inside
''' the scroll window. Handlers find their row from the sender's Top, so every row control must sit
''' on the FirstRowTop plus RowHeight grid. Inserting or deleting a row shifts TAs and renumbers
''' every predecessor reference through UpdatePredStrings, and cmdAccept's text selects whether
''' accepting stores the whole grid (Accept) or only the rows that changed (Update).
''' </summary>
Public Class frmTemplate
    ''' <summary>
    ''' numActivities is the count of TAs rows in use; numResources is only carried through to size
    ''' TemplateActivities on accept.
    ''' </summary>
    Dim numActivities, numResources As Integer
    ''' <summary>
    ''' True while the Add Above/Delete/Add Below list is showing; a click on any activity while it
    ''' shows just hides it.
    ''' </summary>
    Dim AddDeleteShown As Boolean = False
    ''' <summary>
    ''' Pixel layout: column lefts, row pitch and extra height for header and buttons. A row's Top
    ''' is FirstRowTop + (row - vsb) * RowHeight, and handlers invert that, e.g. Top 124 gives (124
    ''' - 60) / 32 = 2, plus vsb.
    ''' </summary>
    Dim NumberLeft As Integer = 40
    Dim ActivityLeft As Integer = 100
    Dim PredecessorLeft As Integer = 470
    Dim RowHeight As Integer = 32
    Dim ExtraHeight As Integer = 200
    Dim FirstRowTop As Integer = 60
    ''' <summary>
    ''' vsb is the index of the first row shown; maxActs is how many rows fit, and UpdateList builds
    ''' controls only for rows vsb through vsb + maxActs - 1.
    ''' </summary>
    Dim vsb, maxActs As Integer
    Dim WHeight, numMasters As Integer
    ''' <summary>
    ''' Maps each master-template entry in the new-row chooser to its index in TemplateLibrary;
    ''' filled by UpdateList, read by newActivityAdded.
    ''' </summary>
    Dim TLMap() As Integer
    ''' <summary>
    ''' lastChangeAdd and addedAct record the last insert for the Update branch of accept; ActNo is
    ''' the row last touched by a handler; Text2Left and Text3Left are the left edges of the
    ''' quantity and production boxes, which DisableTextBoxes uses to find them.
    ''' </summary>
    Public lastChangeAdd As Boolean, addedAct As Integer, ActNo As Integer, Text2Left As Integer
    ''' <summary>
    ''' TAs(column, row) is the working copy: 0 name, 1 predecessor string, 2 quantity, 3
    ''' production, 4 alternate name shown instead of the name, 5 unit override; rows run 0 to 100.
    ''' dontDisable is the row whose boxes stay enabled in Update mode, -1 for none.
    ''' </summary>
    Public Text3Left As Integer, dontDisable As Integer = -1, TAs(5, 100) As String
    ''' <summary>
    ''' Row that shows the activity chooser instead of a button; -1 when none.
    ''' </summary>
    Public newActNo As Integer = -1
    ''' <summary>
    ''' CINo(row) is the index of the critical item whose name matches that row, set in UpdateList;
    ''' it keeps its old value when no name matches.
    ''' </summary>
    Public CINo(1000) As Integer
    ''' <summary>
    ''' Stays False until the first rebuild, so the hover handlers ignore earlier events.
    ''' </summary>
    Public ListActive As Boolean = False
    ''' <summary>
    ''' modActNo is the row being renamed or hovered. When FirstTime is set, the next accept offers
    ''' to save the project and clears it.
    ''' </summary>
    Public modActNo As Integer, FirstTime As Boolean = False

    Private Sub frmTemplate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Label7a.Text = "Left Click Activity to Add/Delete activities  Right Click to change name"
        ' Four sources fill TAs. A new project takes a stage's stored template (all six columns)
        ' or a library template (names and predecessors only); an existing project takes the
        ' stage's or the main plan's activities. All but the library case start in Update mode
        ' with Accept disabled.
        If ExpertSystem.StartAction = "NewProject" Then
            If ExpertSystem.MSTemplate = True Then 'this should never happen because can't modify designer templates
                numActivities = ExpertSystem.Stages(ExpertSystem.StageNo).SProj.numTemplateActivities
                numResources = ExpertSystem.Stages(ExpertSystem.StageNo).SProj.numTemplateResources
                For i = 0 To numActivities - 1
                    For j = 0 To 5
                        TAs(j, i) = ExpertSystem.Stages(ExpertSystem.StageNo).SProj.TemplateActivities(j, i)
                    Next j
                Next i
                cmdAccept.Text = "Update"
                cmdAccept.Enabled = False
                cmdCancel.Enabled = False
                Me.Text = ExpertSystem.Stages(ExpertSystem.StageNo).stageName & " Template Review - " & ExpertSystem.Stages(ExpertSystem.StageNo).SProj.TemplateName
            Else
                ' Only names and predecessors come from the library, so quantity, production,
                ' alternate name and unit start empty; cmdAccept's text is not set here, unlike
                ' the other branches.
                numActivities = ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).numActivity
                numResources = ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).numResource
                For i = 0 To numActivities - 1
                    TAs(0, i) = ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).ActivityName(i)
                    TAs(1, i) = ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).PredString(i)
                Next i
                If ExpertSystem.MultiStage = True Then
                    Me.Text = ExpertSystem.Stages(ExpertSystem.StageNo).stageName & " Template Review - " & ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).Name
                Else
                    Me.Text = "Template Review - " & ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).Name
                End If
            End If

        Else
            If ExpertSystem.MSTemplate = True Then
                numActivities = ExpertSystem.Stages(ExpertSystem.StageNo).SProj.numTemplateActivities
                numResources = ExpertSystem.Stages(ExpertSystem.StageNo).SProj.numTemplateResources
                For i = 0 To numActivities - 1
                    TAs(0, i) = ExpertSystem.Stages(ExpertSystem.StageNo).Plan.Activity(i).Name
                    TAs(1, i) = ExpertSystem.Stages(ExpertSystem.StageNo).Plan.Activity(i).PredString
                    TAs(2, i) = ExpertSystem.Stages(ExpertSystem.StageNo).Plan.Activity(i).Quantity
                    TAs(3, i) = ExpertSystem.Stages(ExpertSystem.StageNo).Plan.Activity(i).Production
                    TAs(4, i) = ExpertSystem.Stages(ExpertSystem.StageNo).Plan.Activity(i).PseudoNym
                    TAs(5, i) = ExpertSystem.Stages(ExpertSystem.StageNo).Plan.Activity(i).PseudoUnit
                Next i
                cmdAccept.Text = "Update"
                cmdAccept.Enabled = False
                Me.Text = ExpertSystem.Stages(ExpertSystem.StageNo).stageName & " Template Review - " & ExpertSystem.Stages(ExpertSystem.StageNo).SProj.TemplateName
            Else
                numActivities = ExpertSystem.Plan.numActivity
                numResources = ExpertSystem.Plan.numResource
                For i = 0 To numActivities - 1
                    TAs(0, i) = ExpertSystem.Plan.Activity(i).Name
                    TAs(1, i) = ExpertSystem.Plan.Activity(i).PredString
                    TAs(2, i) = ExpertSystem.Plan.Activity(i).Quantity
                    TAs(3, i) = ExpertSystem.Plan.Activity(i).Production
                    TAs(4, i) = ExpertSystem.Plan.Activity(i).PseudoNym
                    TAs(5, i) = ExpertSystem.Plan.Activity(i).PseudoUnit
                Next i
                cmdAccept.Text = "Update"
                cmdAccept.Enabled = False
                If ExpertSystem.MultiStage = True Then
                    Me.Text = ExpertSystem.Stages(ExpertSystem.StageNo).stageName & " Template Review - " & ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).Name

                Else
                    Me.Text = "Template Review - " & ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).Name
                End If
            End If
        End If
        ' Index order matters: lstAddDelete_Click maps 0, 1 and 2 to AddAbove, Delete and
        ' AddBelow.
        lstAddDelete.Items.Add("Add Above")
        lstAddDelete.Items.Add("Delete")
        lstAddDelete.Items.Add("Add Below")
        ' E.g. 10 activities give 10 * 32 + 200 = 520 pixels.
        Me.Height = numActivities * RowHeight + ExtraHeight
        WHeight = My.Computer.Screen.WorkingArea.Size.Height
        ' The Double quotient rounds to the nearest Integer on assignment; a 1040-pixel working
        ' area gives (1040 - 120) / 32 = 28.75, so 29 rows.
        maxActs = ((WHeight - 120) / RowHeight)
        If numActivities > maxActs Then
            AddScrollBar()
        End If
        UpdateList()
        ' Label6a.Left is set by UpdateList, so the width has to be computed after it runs.
        Me.Width = Label6a.Left + Label6a.Width + 150
    End Sub

    ''' <summary>
    ''' Rebuilds every per-row control from TAs for the visible window; the Remove helpers keep
    ''' buttons and labels outside the row band by their Top. It also stores into TAs(3) the default
    ''' production it displays, so calling it can change data.
    ''' </summary>
    Private Sub UpdateList()

        RemoveButtons(Me, 0)
        RemoveLabels(Me)
        RemoveTextBoxes(Me)
        RemoveComboBoxes(Me)
        ' Header lefts come from the same offsets as the row controls below them.
        Label1a.Left = NumberLeft - 30
        Label2a.Left = ActivityLeft
        Label3a.Left = PredecessorLeft
        Label4a.Left = PredecessorLeft + 150
        Label5a.Left = PredecessorLeft + 270
        Label6a.Left = PredecessorLeft + 370

        Dim itState As String, j As Integer
        For i = 0 To numActivities - 1
            ' Only rows in the scroll window get controls; the others stay in TAs untouched.
            If i >= vsb And i < (maxActs + vsb) Then
                'Add label for activity number
                Dim act As New Label
                act.Parent = Me
                act.Height = RowHeight
                act.Width = 30
                act.Left = NumberLeft
                act.Top = FirstRowTop + (i - vsb) * RowHeight
                act.Text = i + 1
                act.Font = New Font(act.Font.Name, 11, act.Font.Style, act.Font.Unit)
                act.TextAlign = ContentAlignment.MiddleLeft

                ' Chooser items go in a fixed order, master templates, then critical items, then
                ' Other, which newActivityAdded decodes by index.
                If i = newActNo Then
                    Dim newAct As New ComboBox
                    newAct.Parent = Me
                    newAct.Height = RowHeight
                    newAct.Width = 350
                    newAct.Left = ActivityLeft
                    newAct.Top = FirstRowTop + (i - vsb) * RowHeight
                    numMasters = 0
                    ' TLMap is sized for every template, but only its first numMasters entries are
                    ' filled.
                    ReDim TLMap(0 To ExpertSystem.numTemplates - 1)
                    For j = 0 To ExpertSystem.numTemplates - 1
                        itState = ExpertSystem.TemplateLibrary(j).Name
                        ' A master template is one whose name is longer than 10 characters and
                        ' ends in Series or Parallel; the length test keeps both Mid start
                        ' positions at 1 or above.
                        If Len(itState) > 10 Then
                            If Mid(itState, Len(itState) - 5, 6) = "Series" Or Mid(itState, Len(itState) - 7, 8) = "Parallel" Then
                                newAct.Items.Add(ExpertSystem.TemplateLibrary(j).Name)
                                TLMap(numMasters) = j
                                numMasters = numMasters + 1
                            End If
                        End If
                    Next j
                    For j = 0 To ExpertSystem.numCriticalItems - 1
                        newAct.Items.Add(ExpertSystem.CriticalItems(j).Name)

                    Next j

                    newAct.Items.Add("Other")
                    newAct.Font = New Font(newAct.Font.Name, 11, newAct.Font.Style, newAct.Font.Unit)
                    AddHandler newAct.SelectedIndexChanged, AddressOf newActivityAdded

                Else
                    Dim newAct As New Button
                    newAct.Parent = Me
                    newAct.Height = RowHeight
                    newAct.Width = 350
                    newAct.Left = ActivityLeft
                    newAct.Top = FirstRowTop + (i - vsb) * RowHeight
                    ' The button shows the alternate name when one is set; the hover handlers swap
                    ' in the real name while the pointer is over it.
                    If TAs(4, i) = "" Then
                        newAct.Text = TAs(0, i)
                    Else
                        newAct.Text = TAs(4, i)
                    End If
                    newAct.Font = New Font(newAct.Font.Name, 11, newAct.Font.Style, newAct.Font.Unit)
                    newAct.TextAlign = ContentAlignment.MiddleLeft
                    AddHandler newAct.MouseDown, AddressOf ActivityClicked
                    AddHandler newAct.MouseHover, AddressOf ActivityHover
                    AddHandler newAct.MouseLeave, AddressOf ActivityUnHover
                End If


                'Add TextBox for Predecessors
                Dim Pred As New TextBox
                Pred.Parent = Me
                Pred.Height = RowHeight
                Pred.Width = 140
                Pred.Left = PredecessorLeft
                Pred.Top = FirstRowTop + (i - vsb) * RowHeight
                Pred.Text = TAs(1, i)
                Pred.Font = New Font(Pred.Font.Name, 11, Pred.Font.Style, Pred.Font.Unit)
                Pred.TextAlign = HorizontalAlignment.Right
                AddHandler Pred.TextChanged, AddressOf PredChanged

                'Add Label for Units
                Dim UnitsL As New Label
                UnitsL.Parent = Me

                UnitsL.Height = RowHeight
                UnitsL.Width = 120
                UnitsL.Left = PredecessorLeft + 270
                UnitsL.Top = FirstRowTop + (i - vsb) * RowHeight
                'Find default unit For Activity
                For j = 0 To ExpertSystem.numCriticalItems - 1
                    If ExpertSystem.CriticalItems(j).Name = TAs(0, i) Then
                        UnitsL.Text = ExpertSystem.CriticalItems(j).Unit
                        CINo(i) = j
                    End If
                Next j
                ' A row's own unit override takes precedence over the critical item's unit.
                If TAs(5, i) <> "" Then UnitsL.Text = TAs(5, i)
                UnitsL.Font = New Font(UnitsL.Font.Name, 11, UnitsL.Font.Style, UnitsL.Font.Unit)
                UnitsL.TextAlign = ContentAlignment.MiddleLeft
                AddHandler UnitsL.Click, AddressOf changeUnits

                'Add TextBox for production quantities
                Dim DP As New TextBox
                DP.Parent = Me
                DP.Height = RowHeight
                DP.Width = 110
                DP.Left = PredecessorLeft + 400
                Text3Left = DP.Left
                DP.Top = FirstRowTop + (i - vsb) * RowHeight

                ' Calendar-day and lump-sum units force production to 1. Otherwise a zero
                ' production, or a 1 under Power Law, becomes the midpoint of the item's Low and
                ' High, e.g. Low 100 and High 300 give 200, and that value is stored in TAs too.
                If UnitsL.Text = "calendar day" Or UnitsL.Text = "lump sum" Or UnitsL.Text = "C DAY" Or UnitsL.Text = "L SUM" Then
                    DP.Text = "1"
                    TAs(3, i) = 1
                ElseIf Val(TAs(3, i)) = 0 Or (Val(TAs(3, i)) = 1 And (cmdProductionRateSource.Text = "Power Law")) Then
                    DP.Text = 0.5 * (ExpertSystem.CriticalItems(CINo(i)).Low + ExpertSystem.CriticalItems(CINo(i)).High)
                    TAs(3, i) = 0.5 * (ExpertSystem.CriticalItems(CINo(i)).Low + ExpertSystem.CriticalItems(CINo(i)).High)
                Else
                    DP.Text = TAs(3, i)
                End If
                DP.Font = New Font(DP.Font.Name, 11, DP.Font.Style, DP.Font.Unit)
                DP.TextAlign = HorizontalAlignment.Right
                ' The handler is attached after the text is set, so building the box does not fire
                ' it.
                AddHandler DP.TextChanged, AddressOf ProductionChanged
            End If
        Next i

        ' Quantity boxes are made in a second pass over the same window; a zero or blank quantity
        ' shows as an empty box.
        For i = 0 To numActivities - 1
            'Add TextBox for quantity
            If i >= vsb And i < (maxActs + vsb) Then
                Dim QT As New TextBox
                QT.Parent = Me
                QT.Height = RowHeight
                QT.Width = 110
                QT.Left = PredecessorLeft + 150
                Text2Left = QT.Left
                QT.Top = FirstRowTop + (i - vsb) * RowHeight
                If Val(TAs(2, i)) <> 0 Then
                    QT.Text = TAs(2, i)
                End If
                QT.Font = New Font(QT.Font.Name, 11, QT.Font.Style, QT.Font.Unit)
                QT.TextAlign = HorizontalAlignment.Right
                ' QuantityChanged runs on Leave, once editing of the box ends; since it can
                ' rebuild the list, running it per keystroke would dispose the box being typed in.
                AddHandler QT.Leave, AddressOf QuantityChanged
            End If
        Next i
        ' In Update mode quantity and production boxes are disabled except those of row
        ' dontDisable; predecessor boxes stay editable.
        If cmdAccept.Text = "Update" Then DisableTextBoxes(Me)
        ListActive = True

    End Sub
    ''' <summary>
    ''' Swaps a clicked units label for a combo box of abbreviated unit names at the same place; the
    ''' choice is handled by unitSelected.
    ''' </summary>
    Private Sub changeUnits(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CB As ComboBox, x As Integer
        x = 0
        If vsbActs.Visible Then x = 60
        ' Row from the label's Top, by the shared grid formula.
        ActNo = (sender.Top - FirstRowTop) / RowHeight + vsb
        sender.Visible = False
        CB = New ComboBox
        CB.Parent = Me
        CB.Height = RowHeight
        CB.Width = 120
        CB.Left = sender.Left
        CB.Top = sender.Top
        For i = 0 To ExpertSystem.numUnitNames - 1
            CB.Items.Add(ExpertSystem.abbrUnitNames(i))
        Next i
        CB.Font = New Font(CB.Font.Name, 11, CB.Font.Style, CB.Font.Unit)
        AddHandler CB.SelectedIndexChanged, AddressOf unitSelected


    End Sub
    ''' <summary>
    ''' Writes the chosen unit onto the critical item named like the row's activity, not onto the
    ''' row's override, so after the rebuild every row of that activity without its own override
    ''' shows it. The rebuild also disposes the temporary combo box.
    ''' </summary>
    Private Sub unitSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim task As String
        task = TAs(0, ActNo)
        For i = 0 To ExpertSystem.numCriticalItems - 1
            If ExpertSystem.CriticalItems(i).Name = task Then ExpertSystem.CriticalItems(i).Unit = sender.SelectedItem
        Next i

        UpdateList()
        cmdAccept.Enabled = True
    End Sub
    ''' <summary>
    ''' Pins the command row 90 pixels above the bottom edge; RemoveButtons relies on this, removing
    ''' only buttons whose Top is less than Height - 90.
    ''' </summary>
    Private Sub frmTemplate_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        cmdAccept.Top = Me.Height - 90
        cmdCancel.Top = Me.Height - 90
        cmdSave.Top = Me.Height - 90
        chkCalcProd.Top = Me.Height - 90
        chkCalcProd.Left = Label5a.Left
        cmdProductionRateSource.Top = Me.Height - 90
        cmdProductionRateSource.Left = chkCalcProd.Left + chkCalcProd.Width + 10
        Label7a.Top = Me.Height - 100
        Label7a.Left = cmdSave.Left + cmdSave.Width + 20
    End Sub
    ''' <summary>
    ''' Shows the real name while the pointer is over an activity with an alternate name;
    ''' ActivityUnHover puts the alternate name back.
    ''' </summary>
    Private Sub ActivityHover(ByVal sender As Object, ByVal e As System.EventArgs)
        If ListActive Then
            modActNo = (sender.Top - FirstRowTop) / RowHeight + vsb
            If TAs(4, modActNo) <> "" Then sender.Text = TAs(0, modActNo)
        End If
    End Sub
    Private Sub ActivityUnHover(ByVal sender As Object, ByVal e As System.EventArgs)
        If ListActive Then
            modActNo = (sender.Top - FirstRowTop) / RowHeight + vsb
            If TAs(4, modActNo) <> "" Then sender.Text = TAs(4, modActNo)
        End If
    End Sub
    ''' <summary>
    ''' A right click renames, only in Accept mode; any other click toggles the add/delete list
    ''' beside the clicked row.
    ''' </summary>
    Private Sub ActivityClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim offset As Integer, NewName As String
        offset = 0
        If vsbActs.Visible Then offset = 60
        If e.Button.ToString = "Right" And cmdAccept.Text = "Accept" Then
            modActNo = (sender.Top - FirstRowTop) / RowHeight + vsb
            ' With no alternate name yet, entering the original name leaves it empty; an empty
            ' reply, as InputBox returns on Cancel, changes nothing.
            If TAs(4, modActNo) = "" Then
                NewName = InputBox("Enter new name.", "New Name", TAs(0, modActNo))
                If NewName <> "" Then
                    TAs(4, modActNo) = NewName
                    If TAs(4, modActNo) = TAs(0, modActNo) Then TAs(4, modActNo) = ""
                End If
            Else
                ' With an alternate name set, any non-empty reply replaces it, so entering the
                ' original name keeps it as the alternate name.
                NewName = InputBox("Enter new name.", "New Name", TAs(0, modActNo))
                If NewName <> "" Then TAs(4, modActNo) = NewName
            End If
        ElseIf Not (AddDeleteShown) And (cmdAccept.Text = "Accept" Or cmdAccept.Enabled = False) Then
            ' ActNo fixes the target row for the later add or delete choice.
            ActNo = (sender.Top - FirstRowTop) / RowHeight + vsb
            lstAddDelete.Left = sender.Left + sender.Width + 5
            lstAddDelete.Top = sender.Top
            lstAddDelete.Visible = True
            AddDeleteShown = True
        Else
            lstAddDelete.Visible = False
            AddDeleteShown = False
        End If

    End Sub
    ''' <summary>
    ''' Inserts a row at ActNo. Rows from ActNo down move one place, leaving the new row as a copy
    ''' of the clicked one until newActivityAdded overwrites it.
    ''' </summary>
    Private Sub AddAbove()
        numActivities = numActivities + 1
        If numActivities > maxActs Then
            AddScrollBar()
        Else
            Me.Height = numActivities * RowHeight + ExtraHeight
        End If

        ' Copies run from the bottom so no row is overwritten before it has moved.
        For i = numActivities - 1 To ActNo + 1 Step -1
            For j = 0 To 5
                TAs(j, i) = TAs(j, i - 1)
            Next j
        Next i
        ' Renumbering runs downward so each number rises by one exactly once: with ActNo 2 and six
        ' rows after the insert, 5 becomes 6 before 4 becomes 5, down to 2 becoming 3. Going
        ' upward would turn 2 into 3 and then that 3 into 4. Number ActNo, the row above, is
        ' included, so its dependents now point at the new row, which newActivityAdded makes
        ' follow that row.
        For i = numActivities - 1 To ActNo Step -1
            UpdatePredStrings(i + 1, i)
        Next i
        ' newActNo makes UpdateList show the chooser on the new row; lastChangeAdd and addedAct
        ' tell the Update branch of accept where the insert happened.
        newActNo = ActNo
        lastChangeAdd = True
        addedAct = newActNo
        UpdateList()
        AddDeleteShown = False
        lstAddDelete.Visible = False
        cmdAccept.Enabled = True

    End Sub
    ''' <summary>
    ''' Works like AddAbove, but the new row is ActNo + 1 and the clicked row keeps its number.
    ''' </summary>
    Private Sub AddBelow()
        numActivities = numActivities + 1
        If numActivities > maxActs Then
            AddScrollBar()
        Else
            Me.Height = numActivities * RowHeight + ExtraHeight
        End If

        For i = numActivities - 1 To ActNo + 1 Step -1
            For j = 0 To 5
                TAs(j, i) = TAs(j, i - 1)
            Next j
        Next i
        ' Only numbers from ActNo + 1, the clicked row's own number, upward are raised; clicking
        ' index 2 of five gives 5→6, 4→5, 3→4. References to the clicked row now reach the new
        ' row, which gets the clicked row as its predecessor.
        For i = numActivities - 1 To ActNo + 1 Step -1
            UpdatePredStrings(i + 1, i)
        Next i
        newActNo = ActNo + 1
        lastChangeAdd = True
        addedAct = newActNo
        UpdateList()
        AddDeleteShown = False
        lstAddDelete.Visible = False
        cmdAccept.Enabled = True
    End Sub
    ''' <summary>
    ''' Removes row ActNo, closes the gap in TAs and shrinks the form.
    ''' </summary>
    Private Sub Delete()

        ' Rows after the deleted one move up; the old last row is left beyond the new count and
        ' ignored.
        For i = ActNo + 1 To numActivities - 1
            For j = 0 To 5
                TAs(j, i - 1) = TAs(j, i)
            Next j
        Next i
        numActivities = numActivities - 1

        Me.Height = numActivities * RowHeight + ExtraHeight

        ' Here renumbering goes upward for the same reason, so each reference drops by one exactly
        ' once: 6 becomes 5 before 7 becomes 6, up to the former last number.
        For i = ActNo To numActivities
            ' The deleted activity's own number, ActNo + 1, becomes ActNo, so its dependents now
            ' follow the row that was above it: deleting row 3 of five maps 3→2, 4→3, 5→4.
            ' Deleting the first row turns references to it into 0, no predecessor.
            UpdatePredStrings(i, i + 1)
        Next i
        lastChangeAdd = False
        UpdateList()
        AddDeleteShown = False
        lstAddDelete.Visible = False
        cmdAccept.Enabled = True
    End Sub
    ''' <summary>
    ''' Places the bar right of the production header, sized to maxActs rows; Maximum is the number
    ''' of rows that do not fit, e.g. 40 activities with 29 shown give 11.
    ''' </summary>
    Private Sub AddScrollBar()
        vsbActs.Left = Label6a.Left + Label6a.Width + 80
        vsbActs.Top = Label3a.Top + Label3a.Height
        vsbActs.Height = maxActs * RowHeight
        vsbActs.Maximum = numActivities - maxActs
        vsbActs.Visible = True
    End Sub
    ''' <summary>
    ''' Copies the box text into TAs, raising only s to S; other characters are checked on accept.
    ''' In Update mode it enables Accept and tells ExpertSystem which activity's predecessors
    ''' changed.
    ''' </summary>
    Private Sub PredChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim a As String, j As Integer
        ActNo = (sender.Top - FirstRowTop) / RowHeight + vsb
        a = sender.Text
        TAs(1, ActNo) = ""
        For j = 1 To Len(a)


            If Mid(a, j, 1) = "s" Then
                TAs(1, ActNo) = TAs(1, ActNo) + "S"

            Else
                TAs(1, ActNo) = TAs(1, ActNo) + Mid(a, j, 1)

            End If
        Next j
        If cmdAccept.Text = "Update" Then
            cmdAccept.Enabled = True
            ExpertSystem.changedAct = ActNo
            ExpertSystem.predecessorChanged = True
        End If
    End Sub
    ''' <summary>
    ''' Stores the quantity and, when chkCalcProd is checked, derives production from the chosen
    ''' rate source: BDE Average is the midpoint of Low and High, Linear is LRSlope * quantity +
    ''' LRIntercept, Power Law is exp(PLSlope * ln(quantity) + PLIntercept). E.g. Linear with slope
    ''' 2, intercept 10 and quantity 45 gives 100.
    ''' </summary>
    Private Sub QuantityChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim a As Single
        ActNo = (sender.Top - FirstRowTop) / RowHeight + vsb
        TAs(2, ActNo) = Val(sender.text)
        If cmdProductionRateSource.Text = "BDE Average" Then a = 0.5 * (ExpertSystem.CriticalItems(CINo(ActNo)).Low +
        ExpertSystem.CriticalItems(CINo(ActNo)).High)

        If cmdProductionRateSource.Text = "Linear" Then a = ((ExpertSystem.CriticalItems(CINo(ActNo)).LRSlope *
        TAs(2, ActNo) + ExpertSystem.CriticalItems(CINo(ActNo)).LRIntercept))
        ' E.g. PLSlope 0.5 and PLIntercept 0 with quantity 16 give exp(0.5 * ln 16) = 4.
        If cmdProductionRateSource.Text = "Power Law" Then a = (Math.Exp(Math.Log(TAs(2, ActNo)) *
        ExpertSystem.CriticalItems(CINo(ActNo)).PLSlope + ExpertSystem.CriticalItems(CINo(ActNo)).PLIntercept))

        ' Math.Floor(a + 0.5) rounds halves up, so 12.5 becomes 13; a negative result leaves
        ' production as it was.
        If a >= 0 And chkCalcProd.Checked = True Then
            TAs(3, ActNo) = Math.Floor(a + 0.5)
            UpdateList()
        End If

    End Sub
    Private Sub QTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim a As String
        a = sender.Text
        If a <> "" Then
            ' If the last character is a line feed, spaces are trimmed from both ends and the
            ' final character dropped.
            If Mid(a, Len(a), 1) = vbLf Then
                sender.Text = Mid(Trim(a), 1, Len(Trim(a)) - 1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the typed production as a number; Val reads the leading numeric part, so 12abc stores
    ''' 12 and empty text stores 0.
    ''' </summary>
    Private Sub ProductionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ActNo = (sender.Top - FirstRowTop) / RowHeight + vsb
        TAs(3, ActNo) = Val(sender.text)
    End Sub
    ''' <summary>
    ''' Fills the new row from the chooser: a master template supplies only its name, a critical
    ''' item its name and midpoint production, and Other opens frmNewCI to define a new critical
    ''' item.
    ''' </summary>
    Private Sub newActivityAdded(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i, j As Integer
        i = sender.SelectedIndex
        ' Indices below numMasters are templates, mapped through TLMap; the next numCriticalItems
        ' indices are critical items in their stored order.
        If i < numMasters Then
            TAs(0, newActNo) = ExpertSystem.TemplateLibrary(TLMap(sender.SelectedIndex)).Name
        ElseIf i < numMasters + ExpertSystem.numCriticalItems Then
            TAs(0, newActNo) = ExpertSystem.CriticalItems(sender.SelectedIndex - numMasters).Name
            For j = 0 To ExpertSystem.numCriticalItems - 1
                If ExpertSystem.CriticalItems(j).Name = TAs(0, newActNo) Then
                    CINo(i) = j
                    TAs(3, newActNo) = 0.5 * (ExpertSystem.CriticalItems(CINo(i)).Low + ExpertSystem.CriticalItems(CINo(i)).High)
                End If
            Next j
        Else
            ExpertSystem.newCIOpen = True

            ' Grows CriticalItems by one slot at index numCriticalItems, which frmNewCI is left to
            ' fill; the count is raised only after the name is read back.
            ReDim Preserve ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems)
            frmNewCI.Show()
            ' Pumps messages until frmNewCI clears newCIOpen, so this handler waits for the other
            ' form without it being shown modally.
            Do
                My.Application.DoEvents()
            Loop While ExpertSystem.newCIOpen

            TAs(0, newActNo) = ExpertSystem.CriticalItems(ExpertSystem.numCriticalItems).Name
            ExpertSystem.numCriticalItems += 1
        End If
        ' The new activity's predecessor is its own index, which is the number shown on the row
        ' above it. The quantity and alias copied from the shifted row are not its own.
        TAs(1, newActNo) = newActNo
        TAs(2, newActNo) = Nothing
        TAs(4, newActNo) = ""
        TAs(5, newActNo) = ""
        ' dontDisable keeps the new row's quantity and production boxes editable in Update mode;
        ' clearing newActNo makes the next rebuild show a button there.
        dontDisable = newActNo
        newActNo = -1
        UpdateList()
    End Sub
    ''' <summary>
    ''' Disposes the per-row activity buttons, those above the command row and right of minLeft. The
    ''' pass repeats until it finds none, since disposing shrinks the collection being enumerated
    ''' and some controls are passed over.
    ''' </summary>
    Private Sub RemoveButtons(ByVal ctrlParent As Control, ByVal minLeft As Integer)
        Dim a As Control, count As Integer
        Do
            count = 0
            For Each a In ctrlParent.Controls
                If TypeOf (a) Is Button And a.Top < Me.Height - 90 And a.Left > minLeft Then
                    ' Disposing also removes it; its font, made for it alone, goes too.
                    a.Dispose()
                    a.Font.Dispose()
                    count += 1
                End If
            Next a
        Loop While count > 0
    End Sub
    ''' <summary>
    ''' Labels between the header band (Top up to RowHeight) and the command row are the per-row
    ''' number and unit labels.
    ''' </summary>
    Private Sub RemoveLabels(ByVal ctrlParent As Control)
        Dim a As Control, count As Integer
        Do
            count = 0
            For Each a In ctrlParent.Controls
                If TypeOf (a) Is Label And a.Top > RowHeight And a.Top < Me.Height - 90 Then
                    ' Disposing also removes it; its font, made for it alone, goes too.
                    a.Dispose()
                    a.Font.Dispose()
                    count += 1
                End If
            Next a
        Loop While count > 0
    End Sub
    ''' <summary>
    ''' Every text box on the form is a per-row box, so all of them go.
    ''' </summary>
    Private Sub RemoveTextBoxes(ByVal ctrlParent As Control)
        Dim a As Control, count As Integer
        Do
            count = 0
            For Each a In ctrlParent.Controls
                If TypeOf (a) Is TextBox Then
                    ' Disposing also removes it; its font, made for it alone, goes too.
                    a.Dispose()
                    a.Font.Dispose()
                    count += 1
                End If
            Next a
        Loop While count > 0
    End Sub
    ''' <summary>
    ''' Removes the new-row chooser and any unit combo box left by changeUnits.
    ''' </summary>
    Private Sub RemoveComboBoxes(ByVal ctrlParent As Control)
        Dim a As Control, count As Integer
        Do
            count = 0
            For Each a In ctrlParent.Controls
                If TypeOf (a) Is ComboBox Then
                    ' Disposing also removes it; its font, made for it alone, goes too.
                    a.Dispose()
                    a.Font.Dispose()
                    count += 1
                End If
            Next a
        Loop While count > 0
    End Sub
    ''' <summary>
    ''' Quantity and production boxes are told apart by their left edge, and each box's row comes
    ''' from its Top.
    ''' </summary>
    Private Sub DisableTextBoxes(ByVal ctrlParent As Control)
        Dim a As Control, count As Integer
        count = 0
        For Each a In ctrlParent.Controls
            If TypeOf (a) Is TextBox And (a.Left = Text2Left Or a.Left = Text3Left) And (a.Top - FirstRowTop) / RowHeight + vsb <> dontDisable Then
                a.Enabled = False
                count += 1
            End If
        Next a
    End Sub
    ''' <summary>
    ''' Renumbers every reference to activity oldNum as newNum in all predecessor strings. Each
    ''' comma-separated entry is a number followed by an optional suffix that starts at the first S
    ''' or F, in either case. For example, "3,12SS+2" with oldNum 12 and newNum 13 becomes
    ''' "3,13SS+2". Only the number part is compared, so suffixes pass through unchanged. An empty
    ''' string or entry reads as 0, no predecessor.
    ''' </summary>
    Private Sub UpdatePredStrings(ByVal newNum As Integer, ByVal oldNum As Integer)
        'Look at old number
        Dim i, j As Integer
        ' i holds the position of the previous comma, 0 at the start; for each comma the text
        ' between is one entry.
        Dim changed As String, itNum As Integer, itState As String
        For k = 0 To numActivities - 1
            changed = ""
            i = 0
            For j = 1 To Len(TAs(1, k))
                If Mid(TAs(1, k), j, 1) = "," Then
                    itState = Mid(TAs(1, k), i + 1, j - i - 1)
                    ' i is reused as a scan index starting at 2, so the first character always
                    ' counts as number even if it is S or F; it is set back to the comma position
                    ' afterwards.
                    i = 1
                    Do
                        i = i + 1
                    Loop While Mid(itState, i, 1) <> "S" And Mid(itState, i, 1) <> "s" And Mid(itState, i, 1) <> "F" And Mid(itState, i, 1) <> "f" And i <= Len(itState)
                    itNum = Val(Mid(itState, 1, i - 1))

                    If itNum = oldNum Then itNum = newNum
                    ' The number is written back from itNum, so its form is normalized: 07 becomes
                    ' 7 and an empty entry becomes 0.
                    changed = changed & itNum & Mid(itState, i) & ","

                    i = j

                End If
            Next j
            ' After the loop j is Len + 1, so this takes the text after the last comma, or the
            ' whole string when there is none.
            itState = Mid(TAs(1, k), i + 1, j - i - 1)
            i = 1
            Do
                i = i + 1
            Loop While Mid(itState, i, 1) <> "S" And Mid(itState, i, 1) <> "s" And Mid(itState, i, 1) <> "F" And Mid(itState, i, 1) <> "f" And i <= Len(itState)
            itNum = Val(Mid(itState, 1, i - 1))

            If itNum = oldNum Then itNum = newNum
            changed = changed & itNum & Mid(itState, i)
            TAs(1, k) = changed

        Next k
    End Sub

    ''' <summary>
    ''' In Accept mode the whole grid is stored afresh with validated predecessors; in Update mode
    ''' only rows an insert, delete or edit could have moved are copied. Either way columns 2 to 5
    ''' of every row are copied at the end. b records whether every checked predecessor string
    ''' passed.
    ''' </summary>
    Private Sub cmdAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccept.Click
        Dim i, j As Integer, a As String, b As Boolean
        b = True
        If cmdAccept.Text = "Accept" Then
            ExpertSystem.SProj.numTemplateActivities = numActivities
            ExpertSystem.SProj.numTemplateResources = numResources
            ' ReDim without Preserve clears the table, so a rejected row's predecessor stays
            ' empty.
            ReDim ExpertSystem.SProj.TemplateActivities(6 + numResources, numActivities - 1)
            For i = 0 To numActivities - 1 'Cycle through tasks
                ExpertSystem.SProj.TemplateActivities(0, i) = TAs(0, i)
                ExpertSystem.SProj.TemplateActivities(2, i) = TAs(2, i)
                ExpertSystem.SProj.TemplateActivities(3, i) = TAs(3, i)
                ExpertSystem.SProj.TemplateActivities(4, i) = TAs(4, i)
                ExpertSystem.SProj.TemplateActivities(5, i) = TAs(5, i)
                a = ""
                Dim reject As Boolean = False
                For j = 1 To Len(TAs(1, i)) 'Scan predecessor strings

                    ' Allowed characters are space, comma, S, s, plus, minus and digits; spaces
                    ' are dropped and s becomes S. F and f are not in the set, so a predecessor
                    ' containing them is rejected, with one message per illegal character.
                    If Mid(TAs(1, i), j, 1) = " " Or Mid(TAs(1, i), j, 1) = "," Or
                        Mid(TAs(1, i), j, 1) = "S" Or Mid(TAs(1, i), j, 1) = "s" Or
                        Mid(TAs(1, i), j, 1) = "+" Or Mid(TAs(1, i), j, 1) = "-" Or
                        Mid(TAs(1, i), j, 1) = "0" Or (Val(Mid(TAs(1, i), j, 1)) >= 1 And
                        Val(Mid(TAs(1, i), j, 1)) <= 9) Then
                        If Mid(TAs(1, i), j, 1) = "s" Then
                            a = a & "S"
                        ElseIf Mid(TAs(1, i), j, 1) <> " " Then
                            a = a & Mid(TAs(1, i), j, 1)
                        End If
                    Else
                        MsgBox("Illegal character in predecessor string for Activity " & Trim(i + 1), , "Rejected")
                        reject = True
                        b = False

                    End If
                Next j
                If Not (reject) Then ExpertSystem.SProj.TemplateActivities(1, i) = a
            Next i
            DisableTextBoxes(Me)
            ' For a multi-stage project an accepted template is copied into its stage, and
            ' frmNewProject's OK is enabled once every stage has been reviewed.
            If ExpertSystem.MultiStage = True And b Then
                ExpertSystem.SProj.TemplateName = ExpertSystem.TemplateLibrary(ExpertSystem.TemplateNo).Name
                CopySProj(ExpertSystem.SProj, ExpertSystem.Stages(ExpertSystem.StageNo).SProj)
                frmNewProject.numStagesReviewed = frmNewProject.numStagesReviewed + 1
                If frmNewProject.numStagesReviewed = ExpertSystem.numStages Then frmNewProject.cmdOK.Enabled = True
                Me.Close()
            End If


        Else
            ExpertSystem.SProj.numTemplateActivities = numActivities
            ExpertSystem.SProj.numTemplateResources = numResources

            ' After an insert the table grows in its last dimension only; rows below the added one
            ' are copied with predecessors as they stand, and only the added row is validated.
            If lastChangeAdd = True Then
                ReDim Preserve ExpertSystem.SProj.TemplateActivities(6 + numResources, numActivities - 1)
                For i = numActivities - 1 To addedAct + 1 Step -1
                    ExpertSystem.SProj.TemplateActivities(0, i) = TAs(0, i)
                    ExpertSystem.SProj.TemplateActivities(1, i) = TAs(1, i)
                    ExpertSystem.SProj.TemplateActivities(2, i) = TAs(2, i)
                    ExpertSystem.SProj.TemplateActivities(3, i) = TAs(3, i)
                    ExpertSystem.SProj.TemplateActivities(4, i) = TAs(4, i)
                    ExpertSystem.SProj.TemplateActivities(5, i) = TAs(5, i)

                Next i
                a = ""
                Dim reject As Boolean = False
                i = addedAct
                ExpertSystem.SProj.TemplateActivities(0, i) = TAs(0, i)
                ExpertSystem.SProj.TemplateActivities(2, i) = TAs(2, i)
                ExpertSystem.SProj.TemplateActivities(3, i) = TAs(3, i)
                ExpertSystem.SProj.TemplateActivities(4, i) = TAs(4, i)
                ExpertSystem.SProj.TemplateActivities(5, i) = TAs(5, i)
                For j = 1 To Len(TAs(1, i)) 'Scan predecessor strings

                    If Mid(TAs(1, i), j, 1) = " " Or Mid(TAs(1, i), j, 1) = "," Or
                    Mid(TAs(1, i), j, 1) = "S" Or Mid(TAs(1, i), j, 1) = "s" Or
                    Mid(TAs(1, i), j, 1) = "+" Or Mid(TAs(1, i), j, 1) = "-" Or
                    Mid(TAs(1, i), j, 1) = "0" Or (Val(Mid(TAs(1, i), j, 1)) >= 1 And
                    Val(Mid(TAs(1, i), j, 1)) <= 9) Then
                        If Mid(TAs(1, i), j, 1) = "s" Then
                            a = a & "S"
                        ElseIf Mid(TAs(1, i), j, 1) <> " " Then
                            a = a & Mid(TAs(1, i), j, 1)
                        End If
                    Else
                        MsgBox("Illegal character in predecessor string for Activity " & Trim(i + 1), , "Rejected")
                        reject = True
                        b = False
                    End If
                Next j
                If Not (reject) Then ExpertSystem.SProj.TemplateActivities(1, i) = a
            Else
                ' After a delete or an edit, rows from ActNo, the row last touched by a handler,
                ' to the end are copied, then the table is trimmed to the new count.
                For i = ActNo To numActivities - 1
                    ExpertSystem.SProj.TemplateActivities(0, i) = TAs(0, i)
                    ExpertSystem.SProj.TemplateActivities(1, i) = TAs(1, i)
                    ExpertSystem.SProj.TemplateActivities(2, i) = TAs(2, i)
                    ExpertSystem.SProj.TemplateActivities(3, i) = TAs(3, i)
                    ExpertSystem.SProj.TemplateActivities(4, i) = TAs(4, i)
                    ExpertSystem.SProj.TemplateActivities(5, i) = TAs(5, i)
                Next i
                ReDim Preserve ExpertSystem.SProj.TemplateActivities(6 + numResources, numActivities - 1)
            End If

        End If

        ' Quantity, production, alternate name and unit are refreshed for all rows, including
        ' those before ActNo that the copies above skipped.
        For i = 0 To numActivities - 1
            ExpertSystem.SProj.TemplateActivities(2, i) = TAs(2, i)
            ExpertSystem.SProj.TemplateActivities(3, i) = TAs(3, i)
            ExpertSystem.SProj.TemplateActivities(4, i) = TAs(4, i)
            ExpertSystem.SProj.TemplateActivities(5, i) = TAs(5, i)
        Next i
        ' On success the form switches to Update mode; in Update mode ExpertSystem first gets the
        ' insert details and the changed row, then RefreshSchedule runs.
        If b Then
            dontDisable = -1
            If cmdAccept.Text = "Update" Then
                ExpertSystem.UpdateTemplate = True
                ExpertSystem.lastChangeAdd = lastChangeAdd
                ExpertSystem.addedAct = addedAct
                ExpertSystem.TactNo = ActNo  ' Kluge added 7/20/09 to fix edit form bug
                ExpertSystem.RefreshSchedule()
                DisableTextBoxes(Me)
            End If
            cmdAccept.Text = "Update"
            cmdAccept.Enabled = False
            Me.SendToBack()
            ' A multi-stage project enables OK above, once every stage is reviewed.
            If ExpertSystem.MultiStage = False Then frmNewProject.cmdOK.Enabled = True
        End If
        ' When the project already has a file it is overwritten through SaveProject; otherwise the
        ' project is named NewProject and the Save As menu item is triggered.
        If FirstTime Then
            If MsgBox("Save Project?", vbYesNo, "Save") = vbYes Then
                If ExpertSystem.ProjectFileName <> "" Then
                    Dim save As New System.IO.FileStream(ExpertSystem.ProjectFileName, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
                    Dim saveStream As New IO.StreamWriter(save)

                    ExpertSystem.SaveProject(saveStream)
                Else
                    ExpertSystem.ProjectName = "NewProject"
                    ExpertSystem.SaveProjectAsToolStripMenuItem.PerformClick()
                End If
                FirstTime = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-shows frmNewProject's Review button and closes without storing anything.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        frmNewProject.cmdReview.Visible = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes a template file: contract number, activity count, then for each activity its name and
    ''' its cleaned predecessor string, or 0 when that string has an illegal character. Quantities,
    ''' production, alternate names and units are not written.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim j As Integer, a As String, b As Boolean
        b = True
        ExpertSystem.SaveFile.Filter = "Expert System Template|*.est"
        ExpertSystem.SaveFile.Title = "Expert System Template File"
        ExpertSystem.SaveFile.FileName = ExpertSystem.SProj.ContractNo
        ' Cancelling the dialog ends the save with nothing written.
        If ExpertSystem.SaveFile.ShowDialog() <> DialogResult.OK Then Exit Sub

        If ExpertSystem.SaveFile.FileName <> "" Then 'Ensure valid filename on SaveFileDialog


            Dim save As New System.IO.FileStream(ExpertSystem.SaveFile.FileName, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
            Dim saveStream As New IO.StreamWriter(save)

            saveStream.WriteLine(ExpertSystem.SProj.ContractNo)
            saveStream.WriteLine(numActivities)
            For i = 0 To numActivities - 1
                saveStream.WriteLine(TAs(0, i)) 'Write Activity descriptions

                a = ""
                Dim reject As Boolean = False
                For j = 1 To Len(TAs(1, i)) 'Scan predecessor strings

                    If Mid(TAs(1, i), j, 1) = " " Or Mid(TAs(1, i), j, 1) = "," Or
                    Mid(TAs(1, i), j, 1) = "S" Or Mid(TAs(1, i), j, 1) = "s" Or
                    Mid(TAs(1, i), j, 1) = "+" Or Mid(TAs(1, i), j, 1) = "-" Or
                    Mid(TAs(1, i), j, 1) = "0" Or (Val(Mid(TAs(1, i), j, 1)) >= 1 And
                    Val(Mid(TAs(1, i), j, 1)) <= 9) Then
                        If Mid(TAs(1, i), j, 1) = "s" Then
                            a = a & "S"
                        ElseIf Mid(TAs(1, i), j, 1) <> " " Then
                            a = a & Mid(TAs(1, i), j, 1)
                        End If
                    Else
                        MsgBox("Illegal character in predecessor string for Activity " & Trim(i + 1), , "Rejected")
                        reject = True
                        b = False
                    End If
                Next j
                If Not (reject) Then
                    saveStream.WriteLine(a)
                Else
                    saveStream.WriteLine("0")
                End If

            Next i
            saveStream.Close()


        End If
    End Sub

    ''' <summary>
    ''' Scrolling only moves the window: vsb becomes the first row shown and the controls are
    ''' rebuilt.
    ''' </summary>
    Private Sub vsbActs_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsbActs.ValueChanged
        vsb = vsbActs.Value
        UpdateList()
    End Sub

    ''' <summary>
    ''' When checked, recomputes production for every row with the same formulas as QuantityChanged;
    ''' a zero or negative result stores 0, which the rebuild turns, for rows in view, into the
    ''' Low-High midpoint or 1 for calendar-day and lump-sum units. Unchecking changes nothing.
    ''' </summary>
    Private Sub chkCalcProd_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCalcProd.CheckedChanged
        Dim a As Single, i As Integer
        If chkCalcProd.Checked = True Then
            For i = 0 To numActivities - 1
                If cmdProductionRateSource.Text = "BDE Average" Then a = 0.5 * (ExpertSystem.CriticalItems(CINo(i)).Low +
                ExpertSystem.CriticalItems(CINo(i)).High)

                If cmdProductionRateSource.Text = "Linear" Then a = ((ExpertSystem.CriticalItems(CINo(i)).LRSlope *
                TAs(2, i) + ExpertSystem.CriticalItems(CINo(i)).LRIntercept))
                If cmdProductionRateSource.Text = "Power Law" Then a = (Math.Exp(Math.Log(TAs(2, i)) *
                ExpertSystem.CriticalItems(CINo(i)).PLSlope + ExpertSystem.CriticalItems(CINo(i)).PLIntercept))


                If a > 0 Then
                    TAs(3, i) = Math.Floor(a + 0.5)
                Else
                    TAs(3, i) = 0
                End If
            Next i
            UpdateList()
        End If
    End Sub

    ''' <summary>
    ''' A SelectedIndex of -1, no selection, runs none of the three; Save is enabled either way.
    ''' </summary>
    Private Sub lstAddDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAddDelete.Click
        Dim choice As Integer
        choice = lstAddDelete.SelectedIndex
        If choice = 0 Then AddAbove()
        If choice = 1 Then Delete()
        If choice = 2 Then AddBelow()
        cmdSave.Enabled = True

    End Sub


    ''' <summary>
    ''' Cycles BDE Average, Linear, Power Law; any other text restarts at BDE Average.
    ''' </summary>
    Private Sub cmdProductionRateSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProductionRateSource.Click
        If cmdProductionRateSource.Text = "BDE Average" Then
            cmdProductionRateSource.Text = "Linear"
        ElseIf cmdProductionRateSource.Text = "Linear" Then
            cmdProductionRateSource.Text = "Power Law"
        Else
            cmdProductionRateSource.Text = "BDE Average"
        End If
        ' Turning the box off and on fires CheckedChanged twice, and the second call recomputes
        ' every row with the new source.
        If chkCalcProd.Checked Then
            chkCalcProd.Checked = False
            chkCalcProd.Checked = True
        End If
    End Sub
End Class
