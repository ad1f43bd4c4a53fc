'QC passed 11/19/08
''' <summary>
''' The DMS fields and AngleDeg hold the same angle in two forms: 30° 15' 36" is 30 + 15/60 +
''' 36/3600 = 30.26 degrees, about 0.5281 rad. Nothing here keeps the forms in step.
''' </summary>
Public Structure AngleDMS
    Public Degrees As Integer
    Public Minutes As Integer
    Public Seconds As Double

    Public AngleDeg As Double
    Public AngleRad As Double
    Public Angle360Deg As Double
    Public Angle360Rad As Double
End Structure
Public Structure Constraint
    ''' <summary>
    ''' Type is plain text, so code comparing it must use these exact spellings; a misspelled value
    ''' matches none of them.
    ''' </summary>
    Public Type As String  '"Activity", "FairWeather", "Climatic", "Window"
    Public Name As String
    Public FirstDay As Date
    Public LastDay As Date
    Public Activity As String
    Public ActivityNo As Integer
    Public AllYears As Boolean
    Public tempNo As Integer
End Structure
Public Structure ContDescr
    Public Year As Integer
    Public ContractNo As String
    Public District As String
    Public Description As String
End Structure
Public Structure CountyBoundary
    Public Name As String
    Public District As String
    Public numPts As Integer
    Public XC As Integer ' x coordinate of county center
    Public YC As Integer ' y coordinate of county center
    ''' <summary>
    ''' Nothing ties numPts to the length of Points(); the array stays Nothing until ReDim, so
    ''' readers must check both.
    ''' </summary>
    Public Points() As Point
End Structure
Public Structure CrewCalculation
    Public Name As String
    Public Formula As String
    Public Units As String
    Public Value As Double
End Structure
Public Structure CrewInput
    Public Name As String
    Public Value As Double
    Public Units As String
End Structure
Public Structure CrewType
    Public Designation As String
    Public numItems As Integer
    Public ItemName() As String
End Structure
Public Structure EquipmentType
    Public Name As String
    Public ProdUnits As String
    Public ColumnTypes As String
    Public ColumnHeadings() As String
    Public Model() As String
    Public Distance() As Single
    Public Production(,) As Single
    Public numModels As Integer
    Public numColumns As Integer
End Structure
Public Structure Hauler

    Public Type As String
    Public Name As String
    Public A As Double
    Public B As Double

End Structure
''' <summary>
''' MActivity holds a ScheduleTemplate, whose Activity() holds TActivity, which holds an MActivity
''' again; this nesting compiles only because the cycle passes through an array.
''' </summary>
Public Structure MActivity
    Public TemplateNo As Integer
    Public numTemplateActivities As Integer ' record # associated with this activity as stored in templates array
    ''' <summary>
    ''' Zero means the master runs once; 2 means three runs in all.
    ''' </summary>
    Public numRepeats As Integer ' number of additional times that master activity should be repeated
    Public numConstraints As Integer
    Public Constraints() As Constraint
    Public Plan As ScheduleTemplate
    Public CalendarDefined As Boolean ' do we have start and finish dates defined by the calendar
    ''' <summary>
    ''' Until assigned, these dates hold 1/1/0001, the Date default; CalendarDefined is what tells
    ''' whether they mean anything.
    ''' </summary>
    Public StartDate As Date
    Public FinishDate As Date     ' start and finish dates for master activity
    Public NeedsUpdate As Boolean 'does the master need updating
    Public ActivitySpecificConstraints As Boolean 'set in TemplateLoad; based on "Apply Special Rules..." check, when initialized for project

    Public isSeries As Boolean 'has Sequential Repeats checked
End Structure

Public Structure Point3D
    Public X As Double
    Public Y As Double
    Public Z As Double
End Structure
Public Structure PredType
    Public predActivity As Integer
    Public predType As String
    Public Lag As Integer
    Public LagCalendarDays As Integer
End Structure
Public Structure RefItem
    Public Name As String
    Public Units As String
    Public Minimum As Double
    Public Mean As Double
    Public Maximum As Double
End Structure
Public Structure Reference
    Public Source As String
    Public ColumnNames() As String
    Public numItems As Integer
    Public Activity() As RefItem
End Structure

''' <summary>
''' Assigning a SchdProject copies its scalar fields, but its arrays (Resources, StageStartDate,
''' ProjectTypes and the rest) are shared by both copies until one side ReDims them.
''' </summary>
Public Structure SchdProject
    Public Name As String
    Public ContractNo As String
    Public RouteNo As String
    Public Section As String
    Public County As String
    Public Scheduler As String
    Public Description As String

    Public ContractType As String       ' Always set to "Regular" until next version
    Public ProjectType As String        ' Highway & Bridge (determine automatically), Highway Only, Bridge Only, City Paving, Resurfacing, Utilities, Anything Else
    Public StartDate As Date          ' record start date
    Public FinishDate As Date          ' record finish date
    Public LettingDate As Date

    Public DaysToAward As Integer
    Public DaysToStart As Integer

    Public TemplateName As String
    Public numTemplateActivities As Integer
    Public TemplateActivities(,) As String   ' Array containing information about each activity
    Public numTemplateResources As Integer
    Public Resources() As ProjectResource
    Public ProjCalendar As ProjectCalendar
    Public CalendarDefined As Boolean

    Public ProjectLocation As Point3D     ' X, Y & Z coordinates for project located on the project map
    ''' <summary>
    ''' System.Drawing.Point has Integer X and Y, so filling it from the Double ProjectLocation
    ''' loses the fractional part; keep ProjectLocation for exact values.
    ''' </summary>
    Public ProjectPointLocation As Point   ' Point defining the project location (X & Y from ProjectLocation
    Public ProjectLocated As Boolean      ' flag that indicates whether or not the project has been sucessfully
    ' located on the project map.

    Public numStages As Integer ' Number of Stages to project - default = 1; specified by user or artificially set in viewpsWindow
    Public TimeScale As String ' Month, Season, Year
    Public StageStartDate() As Date 'Start date of Stage
    Public StageFinishDate() As Date 'Finish date of Stage
    Public numProjectTypes As Integer ' for all stages
    Public numMajorWorktypes As Integer ' for all stages
    Public numSubWorktypes As Integer ' for all stages
    Public numMinorWorktypes As Integer ' for all stages
    Public numFunctions As Integer ' for all stages
    Public numCrews As Integer ' for all stages
    Public ProjectTypes() As Types   ' short and pseudonym for items in use for all stages, user or system-specified
    Public MajorWorktypes() As Types
    Public SubWorktypes() As Types
    Public MinorWorktypes() As Types
    Public Functions() As Types
    Public Crews() As Types

    Public CalendarType As String '"M-F" or "S-S" or "Custom"? based on Calendar.CalDefType
    Public WorkingDays As Integer 'per week from Calendar; MF = 5; SSun = 7
    Public Layout(,) As Integer 'Reserved for Stage layout within project region

End Structure
 
Public Structure ScheduleActivity
    Public Name As String
    Public Duration As Double
    Public Resource() As ActivityResource
    Public numResource As Integer
    Public Predecessor() As String ' usually only short or medium term
    Public PredNum() As Integer ' index to predecessors
    Public numPred As Integer
    Public Quantity As Double 'for major pay items in planning stage
    Public Distance As Double 'default for activity being used
    ''' <summary>
    ''' The four stations split the range into up to three segments, A to B, B to C and C to D.
    ''' </summary>
    Public StationA As Double 'begin of station range
    Public StationB As Double 'seg1 end or seg2 beg
    Public StationC As Double 'seg2 end or seg3 beg
    Public StationD As Double 'end of station range
End Structure
''' <summary>
''' ScheduleTemplate is a value type: reading Activity(i) into a variable gives a copy, so changes
''' to that copy's scalar fields are lost unless it is stored back, while changes made through its
''' arrays are not.
''' </summary>
Public Structure ScheduleTemplate
    Public Name As String
    ''' <summary>
    ''' numActivity covers only the current view and maxActivity the whole template, so a loop over
    ''' every activity needs maxActivity.
    ''' </summary>
    Public numActivity As Integer 'in current view
    Public maxActivity As Integer 'number of activities in template
    Public maxActivityPerCrew As Integer 'number of activities in any 1 crew
    Public Activity() As TActivity
    Public numResource As Integer
    Public Resource() As ProjectResource
    Public DailyResource(,) As Integer
    Public hasMaster As Boolean
    Public MasterName As String 'a=1000
    Public MasterShortName As String
    Public MasterLevel As Integer 'takes 1 or more chars; 1 char = level 1; 2 char = level2, etc.
    Public MasterActNo As Integer 'number in template (a=1000 for Master)
    Public MasterNeedsUpdate As Boolean
    Public MasterActivitySpecificConstraints As Boolean 'applies to both master and members
    Public numColumns As Integer
    Public colHeading() As String
    Public colWidth() As Integer
    Public colHeadingLeft() As Integer
    Public TotalColumnWidth As Integer
    Public numRows As Integer
    Public rowHeight() As Integer
    Public TotalRowHeight As Integer
    Public Temperatures() As TemperatureData
    Public CompletionDateSpecified As Boolean 'True = CompleteDate, False = C-Factor
    Public maxYears As Integer 'needed to set max size of array - must be known for both CM and ES projects so cannot simply use CompletionDate
    Public ProjectEF As Integer 'T2 = CM; ES (customized "latest" guess for ES)
    Public ProjectWorkingDays As Integer 'will this be same as Calendar.WorkingDays?
    Public ProjectCalendarDays As Integer

    Public numMajor As Integer
    Public majorName() As String
    Public numSub As Integer
    Public subName() As String
    Public numMinor As Integer
    Public minorName() As String
    Public numFunctions As Integer
    Public functionName() As String
    Public numCrews() As Integer
    Public numCrew As Integer
    Public maxCrews As Integer
    Public crewName(,) As String
    ''' <summary>
    ''' crewActivity holds TActivity copies, not links into Activity(); an edit to a scalar field in
    ''' one array is not seen in the other.
    ''' </summary>
    Public crewActivity(,) As TActivity
    Public numCrewActivities() As Integer

    Public numStages As Integer
    Public TimeScale As String ' Month, Season, Year, ES
    Public StartDate As Date 'Start of 'project' (ES) or stage.startdate if Stage > 1
    Public FinishDate As Date 'Early Finish
    Public StageStartDate() As Date
    Public StageFinishDate() As Date
    Public Duration As Long ' in days
    Public DimDuration As Long ' dimension of stage: TimeScale="M" numMonths; "S" numSeasons; "Y" numYears
    Public numActivityRows As Long 'if 2 or more rows/activity = numRows
    Public WindowStartDate As Date 'beginning of visible area
    Public WindowFinishDate As Date
    Public WindowDuration As Long
    Public WindowTopRow As Long 'beginning row number within array of activities
    Public WindowBottomRow As Long
    'Borders, sizes, etc. for plot area

    Public colMajorWidth As Integer ' sets width of columns for Major Worktype
    Public colSubWidth As Integer '         "            Sub Worktype
    Public colMinorWidth As Integer ' sets width of columns for Minor Worktype
    Public colFuncWidth As Integer '          "               Function
    Public colCrewWidth As Integer
    Public colDayWidth As Integer
    Public rowMilestoneHeight As Integer
    Public rowDayHeight As Integer '            -do-    day labels
    Public rowActivityHeight As Integer '        -do-   Activities
    Public topCorner As Integer 'x-coord of upper left corner
    Public leftCorner As Integer 'y-coord of upper left corner
    Public Border As Integer 'pixel width of margin
    Public DayLabelStep As Integer 'affects font size and font style
End Structure
Public Structure Templates
    Public Name As String 'Template name (generated automatically based on PType and WType)
    Public Abbr As String 'Abbreviation for name
    Public numActivity As Integer 'Number of activities in this template
    Public ActivityName() As String 'Short description of each activity
    Public PredString() As String
    Public numPred As Integer
    Public Predecessors() As Integer 'Activity numbers of predecessors
    Public Cost() As Double 'Cost for each activity
    Public Price() As Double 'Bid for each activity
    ''' <summary>
    ''' Values are working days, so turning them into dates needs the calendar's working week; 10
    ''' working days on a five-day week spans two calendar weeks.
    ''' </summary>
    Public Duration() As Integer 'Duration (in working days) of each activity
    Public numResource As Integer
    Public PResource() As ProjectResource 'PResource(1 to numResource)
    Public AResource(,) As ActivityResource 'AResource(1 to numResource, 1 to NumActivity)
End Structure

Public Structure TemperatureData
    Public Type As String '"WorkHour", "Activity", "FairWeather"
    Public TypeHT As String
    Public Name As String
    Public Temperature As Single 'Celcius
    Public TemperatureHT As Single 'Celcius
    Public FirstDay As Date
    Public LastDay As Date
    ''' <summary>
    ''' Probability is a fraction, not a percentage: 0.25 means 25%, and a value such as 25 lies
    ''' outside the 0 to 1.0 range.
    ''' </summary>
    Public Probability As Single '(on a day with temperatures equal to TemperatureHT)0=0%;0.5=50%; 1.0 = 100%
    Public Activity As String
    Public MinMeanMax As String
    Public MinMeanMaxHT As String
    Public tempNo As Integer
    Public FirstDayHT As Date
    Public LastDayHT As Date 'This and the preceding statement may need to be used if HT is used as time in the future
    Public Used As Boolean
    Public UsedHT As Boolean
End Structure
''' <summary>
''' Tri stores indices into Point(), so reordering or removing points breaks every triangle that
''' names them; numPoint and numTri count only the filled entries.
''' </summary>
Public Structure TINModel
    'TIN model of the Earth's surface for an area
    Public Point() As PointXD
    ' Array[1 to numPoint] - information about each point
    Public Tri(,) As Long ' Array[1 to numTri, 1 to 3]
    ' Locations of points within Point() that are the 3 vertices of each triangle
    Public numPoint As Long ' number of unordered data points in the TIN
    Public numTri As Long ' number of triangles in the TIN
    Public numRow As Long ' number of rows or H segments in the model
    Public firstPointInRow() As Long
    ' Array[1 to numRow] - points contained in the 2 neighboring rows are
    ' the points that should be used to construct the triangles in that area
    Public firstTriInRow() As Long
    ' Array[1 to numRow] - index to the array Tri of the first triangle
    ' to use for interpolation within the quad formed by these rows
End Structure
Public Structure VerticalSegment
    Public Station As Double
    Public Length As Double
    Public Slope As Double
    Public Elevation As Double
End Structure
Public Structure Milestone
    Public Name As String
    Public TPlus As Single 'Minus means date is set directly, as in RR, plus means this is based on another milestone
    Public MDate As Date
    'Arbitrary-due to predecessors. Used for calculations when TPlus negative.
    Public StartByTasks As String 'List of tasks that must start before this milestone
    Public numSBT As Integer 'Number of Tasks on list
    Public SBTList() As PredType 'List of tasks that must start before this milestone
    Public FinishByTasks As String 'List of tasks that must finish before this milestone
    Public numFBT As Integer
    Public FBTList() As PredType
End Structure
Public Structure PlotMap
    Public FileName As String
    Public Width As Integer
    Public Height As Integer
    Public X0 As Single
    Public Y0 As Single
    Public Angle As Single
    Public Scale As Single
    ''' <summary>
    ''' P1 and P2 are whole-number Points, while Point1 and Point2 carry Double values; moving a
    ''' value between the two kinds loses fractions.
    ''' </summary>
    Public P1 As Point
    Public P2 As Point
    Public Point1 As PointXD '2D point defining 1 key point on the project boundary
    Public Point2 As PointXD
End Structure
Public Structure PointXD
    ' 2D point specified by horizontal distance along project alignment and either the
    ' offset from a reference line or northing and easting position
    Public Station As Double ' horizontal distance in feet along a reference line
    ''' <summary>
    ''' Station times 100 held as a whole number, so 1234.56 becomes 123456 and compares exactly as
    ''' an integer.
    ''' </summary>
    Public Station100 As Long 'integer (long) value of station *100
    Public StationDec As Double 'Decimal station (100 ft)
    ''' <summary>
    ''' Display text only; sort and compare by Station, Station100 or StationDec, since text order
    ''' differs from numeric order ("9" sorts after "10").
    ''' </summary>
    Public StationStr As String 'string value displayed in cell x-coord
    Public Offset As Double ' offset or horizontal distance in feet from the reference line
    Public Elevation As Double ' elevation in feet; optional item
    Public Northing As Double ' northing coordinate
    Public Easting As Double ' easting coordinate
End Structure
Public Structure ProjectResource
    'Array [1 to numResources] - used to store information about
    'resources currently defined for a project
    Public Name As String
    'Short web designator for resource
    Public numAvail As Integer
    'Number of resources available for the project
End Structure
Public Structure ActivityResource
    'Used for Pay Items with a determined quantity - number of units
    'Array[1 to numReading Resources] - used to store info about resources required for this activity
    Public Type As String 'Crew/Labor, Equipment/Method, Material, Non-consume; Type of Activity Resource
    Public Name As String 'generally 2-4 characters - resources available for this activity
    ''' <summary>
    ''' Number is text that may include letters, so parse it only after checking.
    ''' </summary>
    Public Number As String 'generally 1-3 digits/characters - for specific crew availability
    Public numReqd As Integer 'Number of resources used for this activity
End Structure
''' <summary>
''' If PlotPlan is filled by assigning Plan, both share the same Activity() and other arrays, so
''' edits through one show in the other until one is ReDim'd.
''' </summary>
Public Structure ESJob
    'Array[1 to numJobs] - data about a Short Term CPM job to be scheduled
    Public stageName As String 'identifier for job being scheduled.  In the case of
    'project planning the string "Project" can be used.
    Public templateNo As Integer 'the number of the template to be used for the stage
    Public SProj As SchdProject 'project stage
    Public Plan As ScheduleTemplate 'new schedule & calendar for the Beta CPM job
    Public PlotPlan As ScheduleTemplate 'plotting parameters for schedule, months included, names, colors, etc.
End Structure

''' <summary>
''' Copying COGOData copies its three TINModels by value but shares all their arrays, along with
''' HSegment, MassDiagram, WSeg and the rest.
''' </summary>
Public Structure COGOData
    'the structure for storing entire COGO plotting information
    Public Units As String 'English or Metric
    Public HSegment() As HorizontalSegment 'Array[1 to numHSegment] - information about each horizontal alignment
    Public VSegment() As VerticalSegment 'Array[1 to numVSeg] - information about each vertical alignment
    Public FirstStation As Double 'starting station of the project - used for the purposes
    Public LastStation As Double 'ending station of the project - viewing profile sheets, cross sections, mass diagram, etc.
    Public numHSegment As Integer 'number of horixontal segments in alignment - should be at least one
    Public numVSegment As Integer 'number of vertical segments in alignment
    Public SWPoint As Point3D 'Point at SW corner: X=Northing,Y=Easting,Z=Range (ft or m)
    Public NEPoint As Point3D 'Point at NE corner
    Public ExTIN As TINModel 'Existing Ground TIN model
    Public DsTIN As TINModel 'Proposed Design Surface TIN model
    Public CutFillTIN As TINModel 'Cut and Fill TIN model
    Public MassDiagram() As MassPoint 'Array[1 to numMasspoints] - information about mass diagram
    'this array is stored similar to the VSegment array in that the information is
    'based on the project stationing - to make calculations easier
    Public MassSection() As BalancedSection 'Array[1 to numMassSection] - information
    'about each Worksegment based on the mass diagram items
    Public numMassSection As Integer 'number of longitudinal sections 1 to last offset
    ''' <summary>
    ''' The Short/Medium/Long split needs SMThreshold below MLThreshold; with the defaults a 4000 ft
    ''' haul falls in Medium and an 8000 ft haul in Long.
    ''' </summary>
    Public SMThreshold As Double ' short to medium hauling distance threshold 1500 ft default
    Public MLThreshold As Double ' medium to long haul threshold 6000 ft default
    'work segment array definitions
    Public WSeg() As WorkSegment 'Array[1 to numWSeg] - Worksegment information
    ''' <summary>
    ''' numWSeg sizes WSeg, WSOrder and invWSOrder alike; the two order arrays are inverse
    ''' permutations, invWSOrder(WSOrder(i)) = i, so WSOrder {3,1,2} pairs with invWSOrder {2,3,1},
    ''' and re-sorting one means rebuilding the other.
    ''' </summary>
    Public numWSeg As Long 'number of calculated worksegments
    'work segment short-to-long haul computations
    Public WSOrder() As Long 'Array[1 to numWSeg]
    'sorted array that orders the entire array based on haul distance track of cummulative quantities
    Public invWSOrder() As Long 'Array[1 to numWSeg]
    'reverse ordered array that tracks the original order for quick identification

    Public Activity() As ScheduleActivity
    Public numActivity As Long
End Structure
Public Structure WorkSegment
    'array that aids in the organization of information based on the mass history diagram points
    Public BeginStation As Double 'worksegment begin station
    Public EndStation As Double 'worksegment end station
    Public BSectNum As Long 'balanced section number associated with the worksegment - default = 0 -unbalanced section
    'when sorted from short to long haul distance a cumulative list of quantities will be tracked
    Public SML As String 'Short, Medium, or Long designator
End Structure
Public Structure HorizontalSegment
    Public StationUpdate As Boolean 'has the horizontal alignment been shifted
    Public OldStation As Double 'starting station used to calculate the shift
    Public NewStation As Double
    Public UStation As Double 'U is the current station, Station is the curve station, Length is the length of the curve
    Public Station As Double 'station of curve PI, or line start
    Public Length As Double 'length of curve or line
    Public North As Double 'north coordinate
    Public East As Double 'east coordinate
    Public Latitude As String
    Public Bearing As AngleDMS 'azimuth of tangent
    Public Departure As String ' counter-clockwise angle between two lines (clockwise from Initial)
    Public Angle As AngleDMS 'Deflection of curve (positive for right curve, neg for left)
    Public ArcDirection As String 'right, left, or Nothing
    Public Radius As Double 'radius of horizontal curve
    ''' <summary>
    ''' For a circular curve the tangent is Radius × tan(deflection / 2); a 1000 ft radius with a
    ''' 30° deflection gives about 268 ft.
    ''' </summary>
    Public Tangent As Double 'tangent length from PI to PC or PT
    Public Center As Point3D 'center of circle (curve only) X=Northing,Y=Easting,Z=radius (ft or m)
    Public PT As Point3D 'circle tangent point (curve only) X=Northing,Y=Easting,Z=0.0 (ft or m)
End Structure
Public Structure BalancedSection
    'the structure that contains the balanced sections based on a zero volume or
    'uphill fill, where balance between cut and fill exists
    Public Type As String 'Cut / Fill designator
    Public Quantity As Double 'net quantity within the section
    Public Sta1 As Double 'end of dozer section
    Public Sta2 As Double 'end of scraper section
    Public Sta3 As Double 'end of sort of scraper section
    Public Sta4 As Double 'last station of truck section
    Public AveHaulDist As Double 'Average Haul Distance of Activity
    'Short Term Activity
    Public ShortQuantity As Double
    Public ShortAHD As Double
    Public ShortBroken As Boolean 'T or F
    Public ShortSta1 As Double
    Public ShortSta2 As Double
    Public ShortSta3 As Double
    Public ShortSta4 As Double
    'Medium Term Activity
    Public MediumQuantity As Double
    Public MediumAHD As Double
    Public MediumSta1 As Double
    Public MediumSta2 As Double
    Public MediumSta3 As Double
    Public MediumSta4 As Double
    'Long Term Activity
    Public LongQuantity As Double
    Public LongAHD As Double
    Public LongSta1 As Double
    Public LongSta2 As Double
    Public LongSta3 As Double
    Public LongSta4 As Double
    'For each active in each term
    Public DozerName As String '"None" if not assigned
    Public numDozer As Integer
    ''' <summary>
    ''' A worked case: 12000 cy moved in 40 hr gives 300 cy/hr.
    ''' </summary>
    Public ShortProd As Double 'total quantity / total time
    Public ShortTime As Double 'Time for this dozer
    Public ScraperName As String '"None" if not assigned
    Public numScraper As Integer
    Public MediumProd As Double
    Public MediumTime As Double
    Public TruckName As String
    Public numTruck As Integer
    Public LongProd As Double
    Public LongTime As Double
    'Option of doing dozer first and then pick easiest scraper - quantity/time
    'Monitor other option of what was left and best scraper (Currently using this)
    'Then the easiest truck and quantity/time

End Structure
Public Structure MassPoint
    'the necessary information needed to track the mass diagram - or mass history diagram
    Public Station As Double 'horizontal station - original station
    Public UStation As Double 'shifted horizontal station
    Public CutVolume As Double
    Public FillVolume As Double
    Public CummCutV As Double
    Public CummFillV As Double
    Public NetVolume As Double
    ''' <summary>
    ''' A running total along the stations: net volumes 100, -40 and -80 give 100, 60 and -20, so
    ''' changing or inserting a point means recomputing every later total.
    ''' </summary>
    Public CummVolume As Double 'summation of points so far
    Public CutArea As Double
    Public FillArea As Double
    Public CummCutA As Double
    Public CummFillA As Double
    Public CummArea As Double 'summation of areas
    Public Shortage As Boolean
    Public Cut As Boolean
    Public KeyPtType As String
    Public KeyStation As Double 'multiple rows for each key mass-pt sta
    Public ValleySta1 As Double  'ending station of valley
    Public ValleySta2 As Double 'ending station of hill (peak)
    Public KeyMass As Double
End Structure

''' <summary>
''' Types carries many arrays whose counts sit in separate fields (numSubTypes, numRefItems,
''' numInputs, numConstants, numCalculations, numTypes); the arrays stay Nothing until ReDim, and
''' nothing keeps counts and lengths in step.
''' </summary>
Public Structure Types
    Public ShortName As String
    Public Name As String
    Public PseudoNym As String
    Public numSubTypes As Integer
    Public subTypes() As Integer  'arrays of integers to link to hierarchy
    Public Checked As Boolean
    Public Unit As String  'unit used for cost right now, but can also be used for price by changing .Unit to .Price
    Public PseudoUnit As String  'used for temporary purposes only
    Public Low As Single   'estimate of lower boundary for temperature
    Public High As Single  'full shutdown temperature
    Public maxQuantity As Single
    Public LRSlope As Single           'used for Cost vs. Quantity relationships
    Public LRIntercept As Single
    Public PLSlope As Single           'used for Cost vs. Quantity relationships
    Public PLIntercept As Single
    Public CTemp As Single 'temperature used when calculating arithmetic average temperature
    Public HighTemp As Single
    Public MinMeanMax As String
    Public MinMeanMaxHT As String
    Public RefString() As String
    Public RefItems(,) As Integer
    Public numRefItems As Integer
    Public Wisdom As String 'idea, thought, or saying for knowledge based system question
    Public CrewType As String 'designator for crew templates, etc.
    Public numInputs As Integer
    Public numConstants As Integer
    Public numCalculations As Integer
    Public Inputs() As CrewInput
    Public Constants() As Double
    Public Calculations() As CrewCalculation
    Public numTypes As Integer
    Public numSTypes() As Integer
    Public numMethods() As Integer
    Public a() As String
    Public Units() As String
    Public STypes(,) As String
    Public Methods(,) As String
    Public Rates(,,) As Double
    Public ProdData() As ProdRateData
    Public numDataPts As Long
    Public DataFileName As String
End Structure
Public Structure ProdRateData
    'stores a single data value from the past for Quantity vs. Production relationships
    Public ContractNo As String
    Public Quantity As Double
    Public WorkingDays As Double
    Public Production As Double
    Public Year As Integer
    Public District As String
    Public Description As String
    Public Selected As Boolean
    Public Type As String 'Activity Designator
    Public TypeFullName As String 'Full name of activity
    Public Reject As Boolean 'reject weird points
End Structure
Public Structure ProjectCalendar
    Public Standard As String ' Look up Standards for MUTCD or Our specifications  'Should this be the Calendar Days/Year and User Define the conversion to Working Days?
    Public numConstraints As Integer
    Public Constraints() As Constraint ' Array(1 to numConstraints) containing information about each constraint
    Public numMaps As Integer ' Number of maps or different types of key maps
    Public MapKeys() As MapKey    'Array(1 to numMaps) - Key to Temperature Maps
    Public MaxTemps() As Single
    Public MinTemps() As Single
    Public MeanTemps() As Single
    Public MinTempCoefs(,) As Double
    Public MeanTempCoefs(,) As Double
    Public MaxTempCoefs(,) As Double
    Public RandTempConstr As Boolean
End Structure
''' <summary>
''' colorKey, rangeDateKey and rangeValueKey share the first index, one row per band; when a single
''' band is used for a constraint, its two dates mark the ends of the constraint period.
''' </summary>
Public Structure MapKey
    Public FileName As String ' Name of WMF image for key
    Public Season As String '"Spr", "Sum", "Fall", "All" 
    Public Month As String
    Public MonthNo As Integer
    Public MinMeanMax As String '"Min", "Max", "Mean", "PFW" - format for key
    '"Perc. Days 25-35 C" - % of days in month with temp >=25 and <=35 deg C
    Public colorKey() As Color ' Array[1 to MeanBands+1] - colors corresponding
    ' to various temperature bands for a given range value - legend for the map
    Public rangeDateKey(,) As Date ' Array[1 to MeanBands+1, 1 to 2] - range of dates
    ' corresponding to various bands for given range values - legend for the map
    ' If a specific range of values is used for constraints (i.e. 0 to 50%)
    ' only 1 (one) band is used and 2 dates are recorded for legend and constraint period
    Public rangeValueKey(,) As Double ' Array[1 to MeanBands+1, 1 to 2] - range of values
    ' used for selection by constraint and probability (i.e. 25 to >50%)
    Public numBands As Integer
End Structure
Public Structure TemplateMilestones
    Public Name As String ' name of stored template
    Public numMilestones As Integer ' Number of milestone dates defined for a template
    Public TM() As Milestone ' Array[1 to numMilestones] - list of milestone dates - variable dimensioned
End Structure
''' <summary>
''' Storing a TActivity into any array stores a copy; only its own arrays (Predecessors, Resource,
''' WorkableDay and the like) stay shared with the source.
''' </summary>
Public Structure TActivity
    Public ShortName As String  'Short name used in CPM graph
    Public Name As String       'Name of Activity
    Public PseudoNym As String  'Designations for Crew production lookup table
    Public PredString As String 'List of immediate predecessors and types
    Public WorkableDay() As Boolean 'Which days activity can occur within template (M-F = IsWorking Condition)
    Public ConstraintType() As Byte 'Type of constraint each day might have
    Public numPred As Integer   'Number of immediate predecessors
    Public Predecessors() As PredType
    Public Critical As Boolean  'Is it a critical activity
    Public CINo As Integer      'Number of critical activity
    Public Duration As Integer  'Number of days for crew to perform activity
    Public CriticalDuration As Long 'duration from beginning-most activity to graph Duration
    Public Production As Single 'Total production for rate or ignore (fixed duration
    Public Quantity As Single   'Quantity to be performed (determines amount of transport)
    Public numCrews As Integer  'Number of crews required
    Public numInputs As Integer 'Number of required input variables
    Public numCalculations As Integer 'Number of Calculations to perform
    Public InputValues() As Double
    Public CalculationValues() As Double
    Public MasterActivity As Boolean 'Is a master activity?
    Public Master As MActivity  'Master activity description
    Public LinkSimilar As Boolean 'Link the activity to others with same name (new or template-based)
    'when constraints are updated
    Public RepeatNo As Integer ' each activity can be repeated as many times as needed
    Public TemplateActNo As Integer ' index of activity in template - in case activity is repeated


    Public numCoTAs As Integer ' Number of concurrently occurring activities
    ' this activity can be scheduled with (starting on the same date)
    Public numCoRepeats As Integer ' Number of repeats for sequential repeats (occurring in sequence, 1 directly after 1
    'CoTANo vs. activity code for repeats
    Public Notes As String 'User notes for activity
    Public Reviewed As Boolean 'Has activity been reviewed
    Public Calculated As Boolean 'Has activity been calculated
    Public StartDate As Date
    Public FinishDate As Date
    Public Cost As Double       'Cost of activity
    Public Price As Double      'Price (bid) of activity
    Public numResource As Integer 'Number of resources for the activity
    Public Resource() As ActivityResource 'associated resource information for the activity
    ' resource information read from arrays based on Work Type
    Public MajorCat As String 'Full name of Major work type selected by user
    Public SubCat As String 'Full name of sub work type selected by user
    Public MinorCat As String 'Full name of minor work type selected by user
    Public FunctionCat As String 'Full name of function selected by user
    Public CrewCat As String 'Short name of crew selected by user, used for crew production lookup table
    Public CrewTypeNo As Integer 'index to crew in CrewType - used mainly for linking code between activities
    ' with same crew type (i.e. 1 HR excavator)
    Public Stage As Integer 'Main stage activity belongs to
    Public subStage As Integer 'Sub-designator
    Public Description As String 'Short description
    Public PredName() As String 'Array(1 to numPred) - list of short names for immediate predecessor activities
    'This is also an arbitrary length!
    Public TimeUnits As String  'Designation of time units (i.e. days, weeks, months, years)
    Public Units As String      'Designation of production units used for activity               can use Designation for this
    Public PseudoUnit As String 'Temporary production unit designation used to change base units
    Public StationA As Double ' begin station of date range - primarily for construction activities
    ''' <summary>
    ''' Same scaling as PointXD.Station100: 1234.56 gives 123456. Each of stations A to D keeps its
    ''' own three forms, which must be updated together.
    ''' </summary>
    Public StationA100 As Long 'integer (long) value of stationA * 100
    Public StationADec As Double 'decimal value of stationA for comparison AS A NUMBER (not text)
    Public StationB As Double 'station or offset designator used for major pay item stockpile
    Public StationB100 As Long
    Public StationBDec As Double
    Public StationC As Double
    Public StationC100 As Long
    Public StationCDec As Double
    Public StationD As Double ' last station in date range
    Public StationD100 As Long
    Public StationDDec As Double
    Public ES As Integer      'Early Start
    Public LS As Integer      'Late Start
    Public EF As Integer      'Early Finish
    Public LF As Integer      'Late Finish
    ''' <summary>
    ''' By the usual CPM rules TF = LS - ES = LF - EF, and FF never exceeds TF; ES 5, EF 12, LS 9
    ''' and LF 16 give TF 4.
    ''' </summary>
    Public TF As Integer      'Total Float
    Public FF As Integer      'Free Float
    Public FloatUsed As Integer 'Float used - days within range 0 to TF
    Public DNAT As Integer    'Days Not Available for Template (TemperatureThreshold prevents work)
    Public HPos As Integer    'Horizontal Position on the graph
    Public VPos As Integer    'Vertical Position
    Public DrawingNo As Integer 'Drawing situation number (at least up to 200)
    Public numPolyPts As Integer 'the total number of points defining the polygon
    Public polyPts() As Point 'Array[1 to numPolyPts] - information about each polygonal
    'point defining a region - numPolyPts must be at least 4 for closing points
    Public numMSStart As Integer '# of milestones that determine start date
    Public MSS() As Integer 'Milestone numbers that must start or finish before this activity
    Public numMSFinish As Integer
    Public MSF() As Integer
End Structure
