''' <summary>
''' Builds a calculator form that, for the "Earth Exca" caption, lets the user pick a crew, an item
''' from that crew and a model, with each choice filling the next ComboBox from data held on
''' frmProject. Load lays these controls out in a row and creates a grid of text boxes to their
''' right. Choosing a model fills that grid with the equipment's column headings and production
''' rates. UpdateValues reads the rates back to turn a distance into a unit rate, then production
''' and duration, and every numeric TextChanged handler calls it again so the outputs stay current.
''' </summary>
Public Class frmCalculator
    'Earthwork
    Dim EquipNo As Integer
    ''' <summary>
    ''' Left edge of the generated grid, raised during Load to the rightmost text box edge plus a
    ''' 10-pixel gap.
    ''' </summary>
    Dim TableLeft As Integer = 0
    Dim TableCols As Integer
    Dim TableRows As Integer

    Dim Duration As Single
    Dim Quantity As Single
    Dim Production As Single

    Dim Distance As Single
    Dim UnitRate As Single

    Dim num1 As Integer
    Dim num2 As Integer
    Dim num3 As Integer




    ''' <summary>
    ''' Each row places its ComboBox, "x" label and text box left to right, 10 pixels apart, so
    ''' later controls depend on earlier widths. Only the "Earth Exca" caption gets this layout and
    ''' the grid.
    ''' </summary>
    Private Sub frmCalculator_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cntr As Integer
        Select Case Text
            Case "Earth Exca"
                'Earthwork
                Label1.Text = "Crew"
                ComboBox1.Left = Label1.Left + Label1.Width + 10
                For cntr = 0 To frmProject.numCrews - 1
                    ComboBox1.Items.Add(frmProject.Crew(cntr).Designation)
                Next cntr

                lblX1.Left = ComboBox1.Left + ComboBox1.Width + 10

                txtNum1.Left = lblX1.Left + lblX1.Width + 10
                ' TableLeft keeps the largest right edge of the three rows, so the grid clears all
                ' of them.
                If txtNum1.Left + txtNum1.Width + 10 > TableLeft Then TableLeft = txtNum1.Left + txtNum1.Width + 10

                Label2.Text = "Equipment Type"
                ComboBox2.Left = Label2.Left + Label2.Width + 10

                lblX2.Left = ComboBox2.Left + ComboBox2.Width + 10

                txtNum2.Left = lblX2.Left + lblX2.Width + 10
                If txtNum2.Left + txtNum2.Width + 10 > TableLeft Then TableLeft = txtNum2.Left + txtNum2.Width + 10

                Label3.Text = "Model"
                ComboBox3.Left = Label3.Left + Label3.Width + 10

                lblX3.Left = ComboBox3.Left + ComboBox3.Width + 10

                txtNum3.Left = lblX3.Left + lblX3.Width + 10
                If txtNum3.Left + txtNum3.Width + 10 > TableLeft Then TableLeft = txtNum3.Left + txtNum3.Width + 10

                TableCols = 10
                TableRows = 2
                ' The grid must exist before FillTable runs, because FillTable only fills controls
                ' whose names start with "Table".
                CreateTable()

        End Select

        ' Val returns 0 for text with no leading number, so empty boxes start the calculation at
        ' zero.
        Duration = Val(txtDuration.Text)
        Quantity = Val(txtQuantity.Text)
        Production = Val(txtProduction.Text)

        Distance = Val(txtDistance.Text)
        num1 = Val(txtNum1.Text)
        num2 = Val(txtNum2.Text)
        num3 = Val(txtNum3.Text)

        ' Before any selection, EquipNo is 0 and ComboBox3.SelectedIndex is -1, so UpdateValues
        ' reads the first equipment entry with row index 0.
        UpdateValues()


    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim cntr As Integer

        Select Case Text
            Case "Earth Exca"
                'Earthwork
                ComboBox2.Items.Clear()
                For cntr = 0 To frmProject.Crew(ComboBox1.SelectedIndex).numItems - 1
                    ComboBox2.Items.Add(frmProject.Crew(ComboBox1.SelectedIndex).ItemName(cntr))
                Next cntr

        End Select


    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Dim cntr As Integer

        Select Case Text
            Case "Earth Exca"
                'Earthwork

                For cntr = 0 To frmProject.numEquips - 1
                    If frmProject.Equipment(cntr).Name = ComboBox2.SelectedItem Then EquipNo = cntr
                Next cntr

                ComboBox3.Items.Clear()
                For cntr = 0 To frmProject.Equipment(EquipNo).numModels - 1
                    ' Models are stored from index 1, so list position cntr shows Model(cntr + 1).
                    ' The same offset appears wherever SelectedIndex + 1 is used.
                    ComboBox3.Items.Add(frmProject.Equipment(EquipNo).Model(cntr + 1))
                Next cntr

        End Select


    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        Dim cntr As Integer
        Dim numCols As Integer
        Dim TxtColType As TextBox
        Dim TxtProdUnits As TextBox
        Dim TxtColHdgs As TextBox
        Dim TxtColValue As TextBox
        ' New boxes are built here only when the caption is "Dirt". FillTable and UpdateValues
        ' below run for every caption.
        Select Case Text
            Case "Dirt"
                TxtColType = New TextBox
                TxtColType.Parent = Me
                TxtColType.Width = 60
                TxtColType.Height = 10
                TxtColType.Top = txtNum1.Top
                TxtColType.Left = TableLeft
                TxtColType.Text = frmProject.Equipment(EquipNo).ColumnTypes
                TxtColType.Name = "Table00"

                TxtProdUnits = New TextBox
                TxtProdUnits.Parent = Me
                TxtProdUnits.Width = 60
                TxtProdUnits.Height = 10
                TxtProdUnits.Top = TxtColType.Top + TxtColType.Height
                TxtProdUnits.Left = TxtColType.Left
                TxtProdUnits.Text = frmProject.Equipment(EquipNo).ProdUnits
                TxtProdUnits.Name = "Table10"

                numCols = frmProject.Equipment(EquipNo).numColumns
                For cntr = 1 To numCols
                    TxtColHdgs = New TextBox
                    TxtColHdgs.Parent = Me
                    TxtColHdgs.Width = 60
                    TxtColHdgs.Height = 10
                    TxtColHdgs.Top = TxtColType.Top
                    ' Column N sits N box widths right of TableLeft. For example, with TableLeft
                    ' 300, column 3 starts at 300 + 3 × 60 = 480.
                    TxtColHdgs.Left = TxtColType.Left + cntr * TxtColHdgs.Width
                    TxtColHdgs.Text = frmProject.Equipment(EquipNo).ColumnHeadings(cntr)
                    TxtColHdgs.Name = "Table0" + Trim(cntr)

                    TxtColValue = New TextBox
                    TxtColValue.Parent = Me
                    TxtColValue.Width = 60
                    TxtColValue.Height = 10
                    TxtColValue.Top = TxtColType.Top + TxtColType.Height
                    TxtColValue.Left = TxtColType.Left + cntr * TxtColValue.Width
                    TxtColValue.Text = frmProject.Equipment(EquipNo).Production(ComboBox3.SelectedIndex + 1, cntr)
                    TxtColValue.Name = "Table1" + Trim(cntr)

                Next cntr

        End Select
        FillTable(Me)
        UpdateValues()
    End Sub

    Private Sub frmCalculator_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove


        ' While the cursor's X lies strictly between 60 and 80, Label1 turns black and every
        ' "Table" text box is emptied. Outside that band, Label1 turns white and the grid keeps
        ' its text.
        If e.X > 60 And e.X < 80 Then
            Label1.BackColor = Color.Black
            ClearTable(Me)
        Else
            Label1.BackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' For the "Dozer" and "Scraper" names, UnitRate is interpolated linearly between the two
    ''' column headings that bracket Distance, using the production row of the selected model. If
    ''' Distance falls outside every pair, UnitRate keeps its last value. Where Distance equals a
    ''' shared heading, the later pair is evaluated last and sets UnitRate. "Excavator" and
    ''' "Dumptruck" leave UnitRate as it was.
    ''' </summary>
    Private Sub UpdateValues()
        Dim Col1 As Single
        Dim Col2 As Single
        Dim Rate1 As Single
        Dim Rate2 As Single
        Dim cntr As Integer

        Select Case Text
            Case "Earth Exca"
                Select Case frmProject.Equipment(EquipNo).Name
                    Case "Dozer", "Scraper"
                        For cntr = 1 To frmProject.Equipment(EquipNo).numColumns - 1
                            Col1 = frmProject.Equipment(EquipNo).ColumnHeadings(cntr)
                            Col2 = frmProject.Equipment(EquipNo).ColumnHeadings(cntr + 1)

                            Rate1 = frmProject.Equipment(EquipNo).Production(ComboBox3.SelectedIndex + 1, cntr)
                            Rate2 = frmProject.Equipment(EquipNo).Production(ComboBox3.SelectedIndex + 1, cntr + 1)

                            ' Example: headings 100 and 200, rates 50 and 30, Distance 150 gives
                            ' 50 + (30 − 50) × 50 / 100 = 40.
                            If Distance >= Col1 And Distance <= Col2 Then UnitRate = Rate1 + (Rate2 - Rate1) * (Distance - Col1) / (Col2 - Col1)
                        Next cntr


                    Case "Excavator"
                    Case "Dumptruck"
                End Select

                ' Continuing the example, UnitRate 40 with txtNum2 = 2 and txtNum1 = 3 gives
                ' Production 240. With Quantity 1200, Duration is then 1200 / 240 = 5.
                Production = UnitRate * num2 * num1
                ' The guard avoids dividing by zero. When Production is 0 or less, Duration keeps
                ' its previous value.
                If Production > 0 Then Duration = Quantity / Production

        End Select

        txtDuration.Text = Duration
        txtProduction.Text = Production


    End Sub

    ''' <summary>
    ''' Each input handler stores its parsed value, then recomputes, so the outputs follow every
    ''' keystroke.
    ''' </summary>
    Private Sub txtNum1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNum1.TextChanged
        num1 = Val(txtNum1.Text)
        UpdateValues()
    End Sub

    Private Sub txtNum2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNum2.TextChanged
        num2 = Val(txtNum2.Text)
        UpdateValues()
    End Sub

    Private Sub txtQuantity_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtQuantity.TextChanged
        Quantity = Val(txtQuantity.Text)
        UpdateValues()
    End Sub

    Private Sub txtDistance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDistance.TextChanged
        Distance = Val(txtDistance.Text)
        UpdateValues()
    End Sub


    ''' <summary>
    ''' Creates a two-row grid of 60-wide text boxes, a label column plus TableCols data columns.
    ''' Row 0 starts at txtNum1.Top and row 1 sits 10 pixels below it. Names encode position as
    ''' "Table" + row digit + column number, such as "Table03" or "Table112". FillTable relies on
    ''' this pattern.
    ''' </summary>
    Private Sub CreateTable()
        Dim Cntr As Integer
        Dim TxtColType As New TextBox
        Dim TxtProdUnits As New TextBox
        Dim TxtColHdgs As TextBox
        Dim TxtColValue As TextBox

        TxtColType.Parent = Me
        TxtColType.Width = 60
        TxtColType.Height = 10
        TxtColType.Top = txtNum1.Top
        TxtColType.Left = TableLeft
        TxtColType.Name = "Table00"

        TxtProdUnits.Parent = Me
        TxtProdUnits.Width = 60
        TxtProdUnits.Height = 10
        TxtProdUnits.Top = TxtColType.Top + TxtColType.Height
        TxtProdUnits.Left = TxtColType.Left
        TxtProdUnits.Name = "Table10"

        For Cntr = 1 To TableCols
            TxtColHdgs = New TextBox
            TxtColHdgs.Parent = Me
            TxtColHdgs.Width = 60
            TxtColHdgs.Height = 10
            TxtColHdgs.Top = TxtColType.Top
            TxtColHdgs.Left = TxtColType.Left + Cntr * TxtColHdgs.Width
            TxtColHdgs.Name = "Table0" + Trim(Cntr)

            TxtColValue = New TextBox
            TxtColValue.Parent = Me
            TxtColValue.Width = 60
            TxtColValue.Height = 10
            TxtColValue.Top = TxtColType.Top + TxtColType.Height
            TxtColValue.Left = TxtColType.Left + Cntr * TxtColValue.Width
            TxtColValue.Name = "Table1" + Trim(Cntr)

        Next Cntr


    End Sub


    ''' <summary>
    ''' Character 6 of a name is the row and the rest is the column. Column 0 receives ColumnTypes
    ''' (row 0) or ProdUnits (row 1). Numbered columns up to numColumns receive headings or
    ''' production values and are shown, while higher columns are hidden. For example, with 10
    ''' columns created and numColumns 6, columns 7 to 10 disappear.
    ''' </summary>
    Private Sub FillTable(ByVal ctrlParent As Control)
        Dim ctrlChild As Control
        Dim ColNo As Integer

        For Each ctrlChild In ctrlParent.Controls

            If TypeOf ctrlChild Is TextBox And Mid(ctrlChild.Name, 1, 5) = "Table" Then
                If Mid(ctrlChild.Name, 6, 1) = "0" And Mid(ctrlChild.Name, 7, 1) = "0" Then
                    ctrlChild.Text = frmProject.Equipment(EquipNo).ColumnTypes
                End If
                If Mid(ctrlChild.Name, 6, 1) = "1" And Mid(ctrlChild.Name, 7, 1) = "0" Then
                    ctrlChild.Text = frmProject.Equipment(EquipNo).ProdUnits
                End If
                If Mid(ctrlChild.Name, 7, 1) <> "0" Then
                    ' Everything from character 7 on is converted to the column number, so
                    ' "Table110" gives column 10.
                    ColNo = Mid(ctrlChild.Name, 7, Len(ctrlChild.Name) - 6)
                    If ColNo <= frmProject.Equipment(EquipNo).numColumns Then

                        If Mid(ctrlChild.Name, 6, 1) = "0" Then
                            ctrlChild.Text = frmProject.Equipment(EquipNo).ColumnHeadings(ColNo)
                        End If
                        If Mid(ctrlChild.Name, 6, 1) = "1" Then
                            ctrlChild.Text = frmProject.Equipment(EquipNo).Production(ComboBox3.SelectedIndex + 1, ColNo)
                        End If
                        ctrlChild.Visible = True
                    Else
                        ctrlChild.Visible = False
                    End If
                End If
            End If
            ' In nested containers, the "Table" text boxes are cleared rather than filled.
            If ctrlChild.HasChildren Then
                ClearTable(ctrlChild)
            End If

        Next


    End Sub

    ''' <summary>
    ''' Recursively blanks every text box whose name starts with "Table", at any depth, leaving
    ''' visibility and the other controls unchanged.
    ''' </summary>
    Private Sub ClearTable(ByVal ctrlParent As Control)
        Dim ctrlChild As Control

            For Each ctrlChild In ctrlParent.Controls
                If TypeOf ctrlChild Is TextBox And Mid(ctrlChild.Name, 1, 5) = "Table" Then
                    ctrlChild.Text = ""
                End If
                If ctrlChild.HasChildren Then
                    ClearTable(ctrlChild)
                End If
            Next
    End Sub
End Class
