' Stand-in for Microsoft Excel, which is a host program and not to be had here. It is compiled into
' the program so that CreateObject("Excel.Application") finds it by its ProgId, and it holds only
' the members the report (cmdGenerateReport_Click, GenerateBarChart) calls. It keeps the values
' written to each sheet's cells; SaveAs writes them as plain text, sheet by sheet, one row a line,
' cells tab-separated. Formatting is accepted and kept no further.
Imports System.Runtime.InteropServices

Namespace ExcelStandIn

    <ComVisible(True), ProgId("Excel.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks
    End Class

    Public Class Workbooks
        Public Function Add() As Workbook
            Return New Workbook
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly Sheets As Worksheet() = {New Worksheet("Sheet1"), New Worksheet("Sheet2"), New Worksheet("Sheet3")}

        ''' <summary>Sheets are numbered from 1, as in Excel.</summary>
        Public Function Worksheets(ByVal index As Integer) As Worksheet
            Return Sheets(index - 1)
        End Function

        Public Sub SaveAs(ByVal fileName As String)
            Using writer As New IO.StreamWriter(fileName)
                For Each sheet In Sheets
                    writer.WriteLine(sheet.Name)
                    For row = 1 To sheet.LastRow()
                        writer.WriteLine(String.Join(vbTab, Enumerable.Range(1, sheet.LastColumn(row)).Select(Function(column) CStr(sheet.Value(row, column)))))
                    Next
                Next
            End Using
        End Sub
    End Class

    Public Class Worksheet
        Public Property Name As String
        Private ReadOnly Values As New Dictionary(Of Point, Object)

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Friend Property Value(ByVal row As Integer, ByVal column As Integer) As Object
            Get
                Dim found As Object = Nothing
                Values.TryGetValue(New Point(column, row), found)
                Return found
            End Get
            Set(ByVal value As Object)
                Values(New Point(column, row)) = value
            End Set
        End Property

        Friend Function LastRow() As Integer
            Return If(Values.Count = 0, 0, Values.Keys.Max(Function(p) p.Y))
        End Function

        Friend Function LastColumn(ByVal row As Integer) As Integer
            Return Values.Keys.Where(Function(p) p.Y = row).Select(Function(p) p.X).DefaultIfEmpty(0).Max()
        End Function

        ''' <summary>An address such as "B1" or "F8:H8".</summary>
        Public Function Range(ByVal address As String) As Range
            Dim ends = address.Split(":"c)
            Return New Range(Me, Cell(ends(0)), Cell(ends(ends.Length - 1)))
        End Function

        Private Shared Function Cell(ByVal address As String) As Point
            Dim letters = New String(address.TakeWhile(Function(c) Char.IsLetter(c)).ToArray())
            Dim column = letters.ToUpper().Aggregate(0, Function(n, c) n * 26 + Asc(c) - 64)
            Dim row = address.Substring(letters.Length)
            Return New Point(column, If(row = "", 0, CInt(row)))
        End Function

        ''' <summary>Reads a cell as a range; writing one sets its value.</summary>
        Public Property Cells(ByVal row As Integer, ByVal column As Integer) As Object
            Get
                Return New Range(Me, New Point(column, row), New Point(column, row))
            End Get
            Set(ByVal value As Object)
                Me.Value(row, column) = value
            End Set
        End Property

        ''' <summary>A column by number or by an address such as "A:A".</summary>
        Public Function Columns(ByVal column As Object) As Range
            Return New Range(Me, Nothing, Nothing)
        End Function

        Public Function Rows(ByVal row As Integer) As Range
            Return New Range(Me, Nothing, Nothing)
        End Function
    End Class

    Public Class Range
        Private ReadOnly Sheet As Worksheet
        Private ReadOnly First, Last As Point
        Public Property Font As New Font
        Public Property Interior As New Interior
        Public Property HorizontalAlignment As Integer
        Public Property Orientation As Integer
        Public Property ColumnWidth As Double
        Public Property RowHeight As Double

        Friend Sub New(ByVal sheet As Worksheet, ByVal first As Point, ByVal last As Point)
            Me.Sheet = sheet
            Me.First = first
            Me.Last = last
        End Sub

        ''' <summary>Setting it fills every cell of the range; reading gives the first cell's.</summary>
        Public Property Value As Object
            Get
                Return Sheet.Value(First.Y, First.X)
            End Get
            Set(ByVal value As Object)
                For row = First.Y To Last.Y
                    For column = First.X To Last.X
                        Sheet.Value(row, column) = value
                    Next
                Next
            End Set
        End Property

        Public Property Formula As Object
            Get
                Return Value
            End Get
            Set(ByVal value As Object)
                Me.Value = value
            End Set
        End Property

        Public Function Borders(ByVal index As Integer) As Border
            Return New Border
        End Function
    End Class

    Public Class Font
        Public Property Bold As Boolean
        Public Property Size As Double
    End Class

    Public Class Interior
        Public Property Color As Integer
    End Class

    Public Class Border
        Public Property LineStyle As Integer
        Public Property ColorIndex As Integer
        Public Property TintAndShade As Double
        Public Property Weight As Integer
    End Class
End Namespace
