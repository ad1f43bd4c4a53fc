' Declares the designer half of a Windows Forms form: the WithEvents controls, and state fields
' for layout widths, map bitmaps, calendar sizing and constraint bookkeeping. The constructor
' builds the controls through InitializeComponent, and Dispose releases the designer's component
' container before the base form cleans up. Option Strict and Option Explicit require explicit
' conversions and declared variables throughout.
Option Strict On
Option Explicit On
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmEditCalendar
    Inherits System.Windows.Forms.Form
    ' this form adds a temperature constraint to the project

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets Handles clauses in the other partial code attach to these controls,
    ''' and makes the controls reachable from elsewhere in the assembly.
    ''' </summary>
    Friend WithEvents txtLastDay As System.Windows.Forms.TextBox
    Friend WithEvents txtConstraintName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lstConstraints As System.Windows.Forms.ListBox
    Friend WithEvents cmdAddConstraint As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbActivity As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdToggleMap As System.Windows.Forms.Button
    Friend WithEvents picMap As System.Windows.Forms.PictureBox
    Friend WithEvents cmdLocate As System.Windows.Forms.Button
    Friend WithEvents chkAllYears As System.Windows.Forms.CheckBox
    Friend WithEvents txtA As System.Windows.Forms.TextBox
    Friend WithEvents txtR As System.Windows.Forms.TextBox
    Friend WithEvents txtG As System.Windows.Forms.TextBox
    Friend WithEvents txtB As System.Windows.Forms.TextBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents vsbTempCons As System.Windows.Forms.VScrollBar
    Friend WithEvents chkRandTempConstr As System.Windows.Forms.CheckBox

    Private Updating As Boolean = False
    Private Changed As Boolean = False

    Private Pict1 As Bitmap
    Private Pict2 As Bitmap


    Private LocateProject As Boolean
    Private Map2 As Boolean
    Private InitialSave As Boolean = False
    Private numTemperatureConstraints As Integer
    Private mapData(,) As MapKey
    Private rowHeight As Integer = 30
    Private ActivityLeft, TemperatureLeft, FirstDayLeft, LastDayLeft, MMMLeft, UpdateLeft, AddLeft As Integer
    Private temperatureNum As Integer
    Private TemperatureToActivityMap() As Integer
    ''' <summary>
    ''' VB array bounds are upper indexes, so this holds 201 elements (0 to 200); TypeDupl(100) and
    ''' dummyact(100) below hold 101 each.
    ''' </summary>
    Private RainDayShift(200) As Integer

    ''' <summary>
    ''' Four desired widths pair with newCCW(3), which also has four slots (indexes 0 to 3).
    ''' </summary>
    Private CCW() As Integer = {20, 20, 10, 10}  ' desired width of four visible columns in listbox.
    Private newCCW(3) As Integer 'actual width of displayed columns in listbox; may be longer because cannot shorten null column
    Private sizeAdjust As Single = 16.8F

    ''' <summary>
    ''' Created as a field initializer, so it exists before InitializeComponent runs in the
    ''' constructor.
    ''' </summary>
    Public YearCalendar As New MonthCalendar
    Public StartPicked As Boolean
    Public MapOpen As Boolean
    Public TypeDupl(100) As Integer
    Public dummyact(100) As String
    
    Public frmFontHeight As Integer
    Public ssFont11Height As Integer
    Public courFont11Height As Integer
    Public aaa As Integer = 9
    Public blockWidth As Integer

    Public firstTime As Boolean = True
    Public minHeight As Integer
    Public WWidth, WHeight As Integer
    Public calRows As Integer = 3
    Public calStageNo As Integer

    ''' <summary>
    ''' Field initializers such as rowHeight = 30 and calRows = 3 run before this body, so
    ''' InitializeComponent can already read them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally guarantees MyBase.Dispose runs even if disposing the components throws.
        Try
            ' Managed components are released only on an explicit Dispose (disposing True), not
            ' during finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
