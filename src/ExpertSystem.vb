' Holds the shared state of a Windows Forms main window: project and file settings, plot view
' geometry, zoom and pan flags, acquisition and schedule data, map, template and county tables,
' and unit name lists. Most fields are Public, so they can be read and set from outside the form.
' Many arrays are paired with a count field, such as COGO with numCOGOs and TemplateLibrary with
' numTemplates. The constructor only builds the designer controls, and Dispose releases the
' component container before the base form is disposed.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D.PixelOffsetMode
Imports System.IO
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ExpertSystem
    Inherits System.Windows.Forms.Form
    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Project and File Declarations
    '''''''''''''''''''''''''''''''''''''''''''''''''
    Public ProjectName As String
    Public ProjectFileName As String
    Public FileDirectory As String
    Public CreateJobFile As New System.Windows.Forms.OpenFileDialog
    Public StartAction As String
    Public MAXDUR As Integer = 3650  'max duration
    '''''''''''''''''''''''''''''''''''
    'Windows Display Declarations 
    '''''''''''''''''''''''''''''''''''
    Public PlotType As String
    Public PlotNumber As Integer
    Public UnitConversion As Double
    Public PanOn As Boolean
    Public PlotMinPoint As Point3D
    Public PlotMaxPoint As Point3D
    Public PlotCenter As Point3D
    Public PlotShift As Point3D
    Public PlotCentPoint As Point3D
    Public PlotCenterAngle As Double
    Public PlotAngle As Double
    Public PlotScale As Double
    Public PlotScalePP As Double
    Public PlotScaleX As Double
    Public PlotScaleY As Double
    Public ZoomMultiplier As Double = 2
    Public MagFac As Single
    Public PlotBorderPixels As Integer = 0
    Dim ZoomBoxFlag0 As Boolean ' True after corner 1 selected
    Dim ZoomBoxFlag1 As Boolean ' True after corner 2 selected
    Dim MoveViewFlag As Boolean
    Dim P0 As Point
    Dim P1 As Point
    Dim P2 As Point
    ''''''''''''''''''''''''''''''''''''
    'Acquisition Declarations
    '''''''''''''''''''''''''''''''''''
    Public COGO() As COGOData
    Public maxCOGOs As Integer = 10
    Public numCOGOs As Integer = 0
    Public activeCOGO As Integer
    Public Shrinkage As Double = 1.0
    ''' <summary>
    ''' The defaults keep ShortMediumHaulThreshold (300) below MediumLongHaulThreshold (5000);
    ''' changing one without the other can reverse that order.
    ''' </summary>
    Public ShortMediumHaulThreshold As Double = 300.0
    Public MediumLongHaulThreshold As Double = 5000.0
    Public Schedule As Boolean
    Public SchdScroll As Boolean = True
    Public Plan As ScheduleTemplate
    Public SProj As SchdProject
    Public EVTAZOActivities() As Types
    Public numEVTAZOTypes As Integer
    Public ViewPlans As Boolean
    Public Pict1 As System.Drawing.Bitmap
    ''' <summary>
    ''' Both selections start at -1, which is below the first index of any zero-based array.
    ''' </summary>
    Public SelectedActivity As Integer = -1
    Public SelectedCrewActivity As Integer = -1
    Public COGOHorizOnly As Boolean
    ''''''''''''
    'Map Screen Declarations
    Public plotMaps() As PlotMap
    Public mapPlot As Boolean
    Public MapP1 As Boolean
    Public numMaps As Integer
    Public ShowHierarchy As Boolean = False
    ''''''''''''
    Public TCM427 As Boolean = False
    Public digScale As Double
    Public clElev As Double
    Dim ShowKey As Boolean = True
    Public CriticalItems() As Types
    Public numCriticalItems As Integer
    Public TemplateLibrary() As Templates
    Public numTemplates As Integer
    Public TemplateNo As Integer
    Public NewProject As Boolean
    Public UpdateTemplate As Boolean
    Public lastChangeAdd As Boolean
    Public addedAct As Integer ' Used in Add to Plan process to identify which activity was last added
    Public TactNo As Integer ' Used in Add to Plan process to identify which activity was last added
    Public justQuantities As Boolean
    Public justProduction As Boolean
    Public predecessorChanged As Boolean
    Public changedAct As Integer
    Public MSTemplate As Boolean = False
    Public numPlotConstraints As Integer
    Public PlotConstraints() As Constraint
    Public PlotPlan As ScheduleTemplate
    ''' <summary>
    ''' The default text matches the name of the SProj field declared above.
    ''' </summary>
    Public CurrentCalendar As String = "SProj"
    Public PlotCalendarDefined As Boolean
    Public CurrentLevel As Integer = 0
    Public LatestDate As Date
    Public AboveCrewNo1 As Integer
    Public AboveCrewNo2 As Integer
    Public TopCrewNo As Integer
    Public Ref() As Reference
    ''' <summary>
    ''' In Visual Basic the number is the upper bound, so this array has 102 elements, indexed 0 to
    ''' 101; CountyNo starts at -1, outside that range.
    ''' </summary>
    Public CountyGeography(101) As CountyBoundary
    Public CountyNo As Integer = -1
    Public AutoUpdate As Boolean
    Public CalendarOpen As Boolean
    Public CalendarSaved As Boolean
    Public ProjInfoOpen As Boolean
    Public CashFlow As Boolean = False
    Public StudentInput As Boolean = False
    Public MonoChrome As Boolean = False
    Public FloatSign As Integer = +1
    Public AwaitingResponse As Boolean = False
    Public numTemplateMilestones As Integer
    Public TMStones() As TemplateMilestones
    Public TMNumber As Integer
    Public LowResScreen As Boolean = False
    Public fontWidth As Integer
    Public newCIOpen As Boolean = False
    Public numNewCIs As Integer = 0
    Public numStages As Integer
    Public MultiStage As Boolean = False
    Public Stages() As ESJob
    Public StageNo As Integer
    Public VersionNo As String
    Public NewProjectOpen As Boolean
    Public editPIfromNew As Boolean
    ''' <summary>
    ''' The count of 12 matches the number of entries in both unitNames and abbrUnitNames.
    ''' </summary>
    Public numUnitNames As Integer = 12
    ''' <summary>
    ''' unitNames and abbrUnitNames are parallel by position, for example index 2 holds "cubic yard"
    ''' here and "CU YD" in the abbreviated list, so an entry added or moved in one list must be
    ''' added or moved in the other as well. The elements are typed Object but hold strings.
    ''' </summary>
    Public unitNames() As Object = {"acre", "calendar day", "cubic yard", "each", "foot", "gallon", _
        "lump sum", "pounds", "square foot", "square yard", "ton", "units"}
    Public abbrUnitNames() As Object = {"ACRE", "C DAY", "CU YD", "EACH", "FOOT", "GALLON", _
        "L SUM", "POUND", "SQ FT", "SQ YD", "TON", "UNIT"}
    Public selDistrict As Integer = 0
    Public selJobType As String = ""

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers in the class attach to these controls through Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents cmdGenerateReport As System.Windows.Forms.Button
    Friend WithEvents MultiStageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProjectInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' InitializeComponent creates the designer controls, so no code may use a control before this
    ''' call returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block runs the base Dispose even if disposing the components throws.
        Try
            ' When disposing is False the form is being finalized, so the managed component
            ' container is left alone; the Nothing check covers a form that never created it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
