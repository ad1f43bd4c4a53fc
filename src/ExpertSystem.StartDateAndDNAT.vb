' Form logic that shifts the project and its master sub-schedules to a new start date, writes a
' day-by-day cash flow table, lays text out in fixed columns and counts activity overlap days. The
' start-date handler updates the shared Plan and SProj dates. With AutoUpdate on, it then sets
' CurrentCalendar, CurrentLevel and the PlotPlan/PlotConstraints copies before each click of the
' calendar menu item, working down two levels of master activities. When the CashFlow flag is set,
' it reads billing parameters from CFCashFlowParams.dat and writes CashFlow.csv.
Imports System.IO
Imports System.Drawing.Printing
Partial Public Class ExpertSystem
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one line of fixed columns: segment i starts at column Tabs(i) and is cut to
    ''' Tabs(i+1)-Tabs(i) characters, and the last column ends at 78, which is written into the
    ''' caller's Tabs array. Tabs needs numSegs+1 entries. For example, Tabs(0)=0, Tabs(1)=10 and
    ''' segments "Name","Cost" give "Name", six spaces, then "Cost" at column 10.
    ''' </summary>
    Private Sub MakeString(ByVal numSegs As Integer, ByVal Tabs() As Integer, ByVal Segments() As String, ByRef WriteString As String)
        Dim i, j, k As Integer
        Tabs(numSegs) = 78
        WriteString = ""
        j = Tabs(0)
        For i = 0 To numSegs - 1
            For k = 0 To j - 1
                WriteString = WriteString + " "
            Next k
            If Len(Segments(i)) <= Tabs(i + 1) - Tabs(i) Then
                WriteString = WriteString + Segments(i)
                j = Tabs(i + 1) - Tabs(i) - Len(Segments(i))
            Else
                ' A segment too wide for its column is truncated to exactly the column width, so
                ' the next one starts on its tab with no padding.
                WriteString = WriteString + Mid(Segments(i), 1, Tabs(i + 1) - Tabs(i))
                j = 0
            End If
        Next i
    End Sub

    Private Sub cmdStartDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStartDate.Click
        Dim NewStartDate As String
        Dim MasterConsumerInputFile As StreamReader
        Dim TimeIntervalType As String
        Dim MovingTotalPrice As Double
        Dim PayDay As Date
        Dim BillIntervalIndex As Integer
        Dim PayDelay As Integer
        Dim Deposit, BillPrice, TaxRate, AnnualInterestRate As Double
        Dim i, j As Integer

        NewStartDate = SProj.StartDate
        NewStartDate = InputBox("Enter new start date", "Start Date", NewStartDate)
        If IsDate(NewStartDate) Then
            ' The finish moves by as many days as the start, keeping the project length: a start
            ' moved 10 days later pushes the finish 10 days later. This needs the old StartDate,
            ' so it must run before the next line.
            SProj.FinishDate = DateAdd(DateInterval.Day, DateDiff(DateInterval.Day, SProj.StartDate, CDate(NewStartDate)), SProj.FinishDate)
            SProj.StartDate = CDate(NewStartDate)
            Plan.StartDate = SProj.StartDate
            Plan.FinishDate = SProj.FinishDate
            lblStartDate.Text = SProj.StartDate
            AutoUpdate = True
            CalendarToolStripMenuItem.PerformClick()
            For i = 0 To Plan.numActivity - 1
                If Plan.Activity(i).MasterActivity = True Then
                    If i < 10 Then CurrentCalendar = "0" & Trim(i)
                    If i >= 10 Then CurrentCalendar = Trim(i)
                    ' As the Master button does: the sub-schedule spans the project and starts ES days
                    ' after its new start.
                    Plan.Activity(i).Master.Plan.Duration = Plan.Duration
                    Plan.Activity(i).Master.Plan.DimDuration = Plan.DimDuration
                    Plan.Activity(i).Master.Plan.StartDate = DateAdd(DateInterval.Day, Plan.Activity(i).ES, Plan.StartDate)
                    Plan.Activity(i).Master.StartDate = Plan.Activity(i).Master.Plan.StartDate
                    numPlotConstraints = Plan.Activity(i).Master.numConstraints
                    CopyConstraints(Plan.Activity(i).Master.Constraints, PlotConstraints, Plan.Activity(i).Master.numConstraints)
                    CopyPlan(Plan.Activity(i).Master.Plan, PlotPlan, True, 26)
                    CurrentLevel = 1
                    CalendarToolStripMenuItem.PerformClick()
                    For j = 0 To Plan.Activity(i).Master.Plan.numActivity - 1
                        If Plan.Activity(i).Master.Plan.Activity(j).MasterActivity = True Then
                            If j < 10 Then CurrentCalendar = "0" & Trim(j)
                            If j >= 10 Then CurrentCalendar = Trim(j)
                            ' Nested keys prefix the parent's two digits, so child 12 of master 3
                            ' gives "0312".
                            If i < 10 Then CurrentCalendar = "0" & Trim(i) & CurrentCalendar
                            If i >= 10 Then CurrentCalendar = Trim(i) & CurrentCalendar
                            numPlotConstraints = Plan.Activity(i).Master.Plan.Activity(j).Master.numConstraints
                            CopyConstraints(Plan.Activity(i).Master.Plan.Activity(j).Master.Constraints, PlotConstraints, Plan.Activity(i).Master.Plan.Activity(j).Master.numConstraints)
                            CopyPlan(Plan.Activity(i).Master.Plan.Activity(j).Master.Plan, PlotPlan, True, 27)
                            CurrentLevel = 2
                            CalendarToolStripMenuItem.PerformClick()
                            DoMasterClicked()
                        End If
                    Next j
                    DoMasterClicked()
                End If
            Next i
            ' The shared calendar state is set back to the top-level project after all masters are
            ' redrawn.
            CurrentLevel = 0
            cmdStartDate.Enabled = True
            CurrentCalendar = "SProj"
            AutoUpdate = False
        Else
            MsgBox("State Date invalid.  Reverting to original date.", , "Invalid Start Date")
        End If
        ' The report runs whether or not the new date was accepted. Inside this block, CashFlow
        ' names the local daily-cost array, not the flag tested here.
        If CashFlow = True Then
            'Write Cash Flow report to spreadsheet 
            Dim CumCost, CumPrice, TotalPrice, TotalCost, AmountPaid, CumPayments As Double
            Dim CashFlow(Plan.Duration - 1), Payment(Plan.Duration - 1), WorkingCapitol(Plan.Duration - 1), DepositPayments(Plan.Duration - 1), MaxCashFlow As Double
            Dim WC As FileStream
            Dim MasterInputFile As FileStream
            Dim WCReport As StreamWriter
            MaxCashFlow = 0 : CumCost = 0 : CumPrice = 0 : AmountPaid = 0 : MovingTotalPrice = 0 : Deposit = 0 : CumPayments = 0 : TotalPrice = 0 : TotalCost = 0
            'Read in Constants from "CFCashFlowParams.dat" file 
            MasterInputFile = New FileStream(FileDirectory & "CFCashFlowParams.dat", FileMode.Open, FileAccess.Read, FileShare.None)
            MasterConsumerInputFile = New StreamReader(MasterInputFile)
            ' Parameter file lines, in order: interval type, bill day, payment delay in days,
            ' TaxRate, AnnualInterestRate.
            TimeIntervalType = Trim(MasterConsumerInputFile.ReadLine)
            BillIntervalIndex = MasterConsumerInputFile.ReadLine
            PayDelay = MasterConsumerInputFile.ReadLine
            TaxRate = MasterConsumerInputFile.ReadLine
            AnnualInterestRate = MasterConsumerInputFile.ReadLine
            MasterConsumerInputFile.Close()
            For i = 0 To Plan.numActivity - 1
                TotalCost = TotalCost + Plan.Activity(i).Cost
                MovingTotalPrice = MovingTotalPrice + Plan.Activity(i).Price
            Next i
            For i = 0 To Plan.ProjectCalendarDays + PayDelay - 1
                DepositPayments(i) = 0
                WorkingCapitol(i) = 0
                For j = 0 To Plan.numActivity - 1
                    ' Each activity spreads its Cost and Price evenly over its Duration, on
                    ' workable days from ES up to EF. For example, Cost 900 with Duration 3 adds
                    ' 300 per workable day.
                    If (i >= Plan.Activity(j).ES And i < Plan.Activity(j).EF And Plan.Activity(j).WorkableDay(i) = True) Then
                        'Expense
                        CashFlow(i) = CashFlow(i) + Plan.Activity(j).Cost / Plan.Activity(j).Duration
                        'Sales
                        Payment(i) = Payment(i) + Plan.Activity(j).Price / Plan.Activity(j).Duration
                    End If
                Next j
                CumPrice = CumPrice + Payment(i)
                If TimeIntervalType = "Month" Then
                    ' And binds tighter than Or, so there are two cases. If the bill day is at
                    ' least the CalendarDaysPerMonth value for day i's month, the bill falls where
                    ' the next day's date string shows day 1. Otherwise it falls where day i's
                    ' string shows /BillIntervalIndex/. Both read the day field after a one- or
                    ' two-digit month, so they rely on a month/day/year date string. For example,
                    ' bill day 31 in a 30-day month bills on the 30th.
                    If BillIntervalIndex >= CalendarDaysPerMonth(Month(DateAdd(DateInterval.Day, i, Plan.StartDate))) And
                        (Mid(CStr(DateAdd(DateInterval.Day, i + 1, Plan.StartDate)), 2, 3) = "/1/" Or
                         Mid(CStr(DateAdd(DateInterval.Day, i + 1, Plan.StartDate)), 3, 3) = "/1/") Or
                       BillIntervalIndex < CalendarDaysPerMonth(Month(DateAdd(DateInterval.Day, i, Plan.StartDate))) And
                        (Mid(CStr(DateAdd(DateInterval.Day, i, Plan.StartDate)), 2, 3) = "/" & Trim(BillIntervalIndex) & "/" Or
                         Mid(CStr(DateAdd(DateInterval.Day, i, Plan.StartDate)), 3, 3) = "/" & Trim(BillIntervalIndex) & "/" Or
                         Mid(CStr(DateAdd(DateInterval.Day, i, Plan.StartDate)), 2, 4) = "/" & Trim(BillIntervalIndex) & "/" Or
                         Mid(CStr(DateAdd(DateInterval.Day, i, Plan.StartDate)), 3, 4) = "/" & Trim(BillIntervalIndex) & "/") Then
                        BillPrice = CumPrice - TotalPrice
                        WorkingCapitol(i) = BillPrice
                        ' Until billed price reaches AnnualInterestRate × MovingTotalPrice, the
                        ' TaxRate fraction of each bill is held back; the bill that crosses the
                        ' threshold holds back only on its part below it. With total price 1000,
                        ' AnnualInterestRate 0.5 and TaxRate 0.1, bills of 300, 400 and 300
                        ' deposit 270, 180+200=380 and 300, leaving 50 held back.
                        If CumPrice <= AnnualInterestRate * MovingTotalPrice Then Deposit = BillPrice * (1 - TaxRate)
                        If CumPrice > AnnualInterestRate * MovingTotalPrice And TotalPrice < AnnualInterestRate * MovingTotalPrice Then Deposit = (AnnualInterestRate * MovingTotalPrice - TotalPrice) * (1 - TaxRate) + (CumPrice - AnnualInterestRate * MovingTotalPrice)
                        If TotalPrice >= AnnualInterestRate * MovingTotalPrice Then Deposit = BillPrice
                        TotalPrice = CumPrice
                        ' The deposit lands PayDelay days after the bill. PayDay starts at the
                        ' Date default value, so no deposit appears before the first bill.
                        PayDay = DateAdd(DateInterval.Day, PayDelay, DateAdd(DateInterval.Day, i, Plan.StartDate))
                    End If
                    If PayDay = DateAdd(DateInterval.Day, i, Plan.StartDate) Then
                        DepositPayments(i) = Deposit
                        CumPayments = CumPayments + Deposit
                    End If
                End If
            Next i
            WorkingCapitol(Plan.ProjectCalendarDays) += MovingTotalPrice - TotalPrice
            ' Whatever is still unpaid, the held-back amounts and any price billed after the last
            ' bill, is paid PayDelay days after the closing bill.
            DepositPayments(Plan.ProjectCalendarDays + PayDelay) = MovingTotalPrice - CumPayments
            'Write out headers 
            WC = New FileStream("C:\ExpertSystem\CashFlow.csv", FileMode.Create, FileAccess.Write, FileShare.None)
            WCReport = New StreamWriter(WC)
            ' These totals are reset because the billing loop reused them; CumCost is still zero
            ' from its first assignment.
            CumPrice = 0
            CumPayments = 0
            WCReport.WriteLine("Date,Cumm. Cost,Cumm. Price,Cumm. Pay,Daily Cost,Daily Price,Bill,Payment")
            For i = 0 To Plan.ProjectCalendarDays + PayDelay
                CumCost = CumCost + CashFlow(i)
                CumPrice = CumPrice + Payment(i)
                CumPayments = CumPayments + DepositPayments(i)
                ' MaxCashFlow is the largest gap between cumulative cost and cumulative payments.
                ' AmountPaid adds that gap for every day and is written as DollarDays.
                If CumCost - CumPayments > MaxCashFlow Then MaxCashFlow = CumCost - CumPayments
                AmountPaid = AmountPaid + (CumCost - CumPayments)
                WCReport.WriteLine(DateAdd(DateInterval.Day, i, Plan.StartDate) & "," & CumCost & "," & CumPrice & "," & CumPayments & "," & CashFlow(i) & "," & Payment(i) & "," & WorkingCapitol(i) & "," & DepositPayments(i))
            Next i
            WCReport.WriteLine("MaxCashFlow," & MaxCashFlow & ",DollarDays," & AmountPaid)
            WCReport.Close()
        End If
    End Sub

    ''' <summary>
    ''' Sets each activity's DNAT to the number of days on which it is active and workable alongside
    ''' some lower-indexed activity that is also working. On each day, the first working activity in
    ''' index order is skipped and every later one gets 1. For example, if activities 0 and 2 both
    ''' work on day 5, only activity 2 counts that day.
    ''' </summary>
    Private Sub evaluateDNAT(ByVal PP As ScheduleTemplate)
        Dim foundFirst As Boolean
        Dim d, a As Integer
        ' Counted afresh, so a later report shows the same figures.
        For a = 0 To PP.numActivity - 1
            PP.Activity(a).DNAT = 0
        Next a
        ' Loop on days
        For d = 0 To PP.Duration - 1
            foundFirst = False
            ' Loop on Activitys
            For a = 0 To PP.numActivity - 1
                If PP.Activity(a).ES <= d And PP.Activity(a).EF > d Then
                    If PP.Activity(a).WorkableDay(d) Then
                        If foundFirst Then
                            PP.Activity(a).DNAT = PP.Activity(a).DNAT + 1
                        Else
                            foundFirst = True
                        End If
                    End If
                End If
            Next a
        Next d
    End Sub
End Class
