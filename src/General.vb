' Holds shared helpers for earthwork and alignment computations: parsing labelled and delimited
' text and station strings, converting between plan, plot and station/offset coordinates along a
' horizontal alignment, triangulating surfaces, computing cut-fill and mass-haul results, and
' copying schedule records field by field. The alignment geometry runs GetAngle360, then
' GetArcCenter, then GetEndPoint or GetArcPoints, and ToStaOffCoords and FromStaOffCoords read the
' Angle360 values and arc centres those leave in each HorizontalSegment. The earthwork chain has a
' fixed order: COGOToTIN (through CreateTINs) builds the existing and design TINs, CutFill
' subtracts them through TINElevation, and MassDiagram turns the cut-fill TIN into cumulative
' volumes, mass sections and sorted work segments. The plot conversions read scale, centre, shift
' and angle from ExpertSystem, and the month tables are indexed directly by month number 1 to 12.
Imports System.IO

Module General
    ''' <summary>
    ''' Indexed by month number 1 to 12, with index 0 as padding so a month value can be used
    ''' directly; months 1 to 4 and month 12 hold zero working days.
    ''' </summary>
    Public WorkingDaysPerMonth() As Integer = {0, 0, 0, 0, 0, 15, 17, 17, 17, 16, 16, 14, 0}             'month: no work, half weeks + 1st holiday
    ''' <summary>
    ''' Uses the same 1-based month indexing; February is fixed at 28 days, so leap years are not
    ''' represented in this table.
    ''' </summary>
    Public CalendarDaysPerMonth() As Integer = {0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
    ''' <summary>
    ''' Average rain days per month, using the same 1-based indexing with a padding entry at index
    ''' 0.
    ''' </summary>
    Public AveRainDaysPerMonth() As Integer = {0, 5, 4, 5, 6, 7, 6, 5, 5, 4, 5, 5, 5}

    ''' <summary>
    ''' Declared without a size; nothing in this module allocates or fills it, so it must be ReDim'd
    ''' before anything indexes it.
    ''' </summary>
    Public RainDaysPerMonth() As Integer
    ''' <summary>
    ''' Fixed capacity of 20001 entries (indices 0 to 20000); numCDs is declared beside it, and
    ''' neither is written anywhere in this module.
    ''' </summary>
    Public ContractDescriptions(20000) As ContDescr
    Public numCDs As Long
    'Performs Common Functions (Menu)
    Public Function GetString(ByVal sss As String, ByVal Label As String, ByVal DataStart As Integer) As String
        If Mid(sss, 1, Len(Label)) = Label Then
            GetString = Mid(sss, DataStart, Len(sss) - DataStart + 1)
        Else
            GetString = "Error " & Label
        End If
    End Function

    ''' <summary>
    ''' Uses the same prefix test as GetString, but converts the remaining text to Double
    ''' implicitly, so non-numeric data throws an InvalidCastException rather than returning the
    ''' sentinel. A label mismatch returns -1.1E+38, which callers can test for as a missing value.
    ''' </summary>
    Public Function GetDouble(ByVal sss As String, ByVal Label As String, ByVal DataStart As Integer) As Double
        If Mid(sss, 1, Len(Label)) = Label Then
            GetDouble = Mid(sss, DataStart, Len(sss) - DataStart + 1)
        Else
            GetDouble = -1.1E+38
        End If
    End Function

    ''' <summary>
    ''' Parses degrees, minutes and seconds separated by single spaces, starting at DataStart, and
    ''' derives the decimal-degree and radian fields from them. For example, "ANGLE 12 30 45.5" with
    ''' DataStart 7 gives Degrees 12, Minutes 30, Seconds 45.5 and AngleDeg about 12.5126. On a
    ''' label mismatch only Seconds is set, to -1.1E+38, and the other fields keep their previous
    ''' values.
    ''' </summary>
    Public Sub GetAngleDMS(ByVal sss As String, ByVal Label As String, ByVal DataStart As Integer, ByRef Angle As AngleDMS)
        Dim i0 As Integer
        Dim i1 As Integer

        If Mid(sss, 1, Len(Label)) = Label Then
            ' i0 marks the character before the current field and i1 walks forward to the space
            ' that ends it, so each field is Mid(sss, i0 + 1, i1 - i0 - 1).
            i0 = DataStart - 1
            i1 = i0
            ' The scan has no end-of-string test, so the text must contain a space after the
            ' degrees and another after the minutes.
            Do
                i1 = i1 + 1
            Loop Until Mid(sss, i1, 1) = " "
            Angle.Degrees = CInt(Mid(sss, i0 + 1, i1 - i0 - 1))

            i0 = i1
            Do
                i1 = i1 + 1
            Loop Until Mid(sss, i1, 1) = " "
            Angle.Minutes = CInt(Mid(sss, i0 + 1, i1 - i0 - 1))

            ' Seconds take everything after the second space, so they may carry a fraction, while
            ' degrees and minutes go through CInt.
            Angle.Seconds = CDbl(Mid(sss, i1 + 1, Len(sss) - i1))
            Angle.AngleDeg = Angle.Degrees + Angle.Minutes / 60 + Angle.Seconds / 3600
            Angle.AngleRad = Angle.AngleDeg * Math.PI / 180
        Else
            Angle.Seconds = -1.1E+38
        End If
    End Sub

    ''' <summary>
    ''' Converts a segment's surveyor-style angle into a signed mathematical angle, measured
    ''' counter-clockwise from east, in both degrees and radians. For arcs the deflection in Angle
    ''' becomes negative for a RIGHT turn and positive for LEFT; for tangents the quadrant bearing
    ''' becomes an angle in Bearing. GetEndPoint, GetArcPoints, ToStaOffCoords and FromStaOffCoords
    ''' read these Angle360 fields, so the conversion must already have run on the segments they
    ''' use.
    ''' </summary>
    Public Sub GetAngle360(ByRef Segment As HorizontalSegment)

        ' An arc direction other than RIGHT or LEFT leaves Angle360Deg untouched, but Angle360Rad
        ' is still recomputed from it.
        If Segment.Latitude = "ARC" Then
            If Segment.ArcDirection = "RIGHT" Then Segment.Angle.Angle360Deg = -Segment.Angle.AngleDeg
            If Segment.ArcDirection = "LEFT" Then Segment.Angle.Angle360Deg = Segment.Angle.AngleDeg
            Segment.Angle.Angle360Rad = Segment.Angle.Angle360Deg * Math.PI / 180
        Else
            'Convert Bearings to 360 degrees:
            If Segment.Latitude = "NORTH" And Segment.Departure = "EAST" Then Segment.Bearing.Angle360Deg = 90 - Segment.Bearing.AngleDeg
            If Segment.Latitude = "NORTH" And Segment.Departure = "WEST" Then Segment.Bearing.Angle360Deg = 90 + Segment.Bearing.AngleDeg
            If Segment.Latitude = "SOUTH" And Segment.Departure = "WEST" Then Segment.Bearing.Angle360Deg = -90 - Segment.Bearing.AngleDeg
            If Segment.Latitude = "SOUTH" And Segment.Departure = "EAST" Then Segment.Bearing.Angle360Deg = -90 + Segment.Bearing.AngleDeg
            ' For a 30 degree bearing, the quadrant rules above give 60 for NORTH EAST, 120 for
            ' NORTH WEST, -120 for SOUTH WEST and -60 for SOUTH EAST, so results lie between -180
            ' and 180 degrees. Latitude or Departure words outside these pairs leave Angle360Deg
            ' as it was.
            Segment.Bearing.Angle360Rad = Segment.Bearing.Angle360Deg * Math.PI / 180
        End If
    End Sub

    ''' <summary>
    ''' Computes where a segment ends. Tangents are measured from their East/North start point and
    ''' arcs from their centre, so for arcs GetArcCenter and GetAngle360 must already have filled
    ''' Center and Angle360Rad, and PrevSeg must have its bearing converted.
    ''' </summary>
    Public Sub GetEndPoint(ByVal PrevSeg As HorizontalSegment, ByVal Segment As HorizontalSegment, ByRef EndPoint As Point3D)
        Dim Tangent As Double

        If Segment.Latitude = "ARC" Then
            ' Tangent is the direction from the centre to the arc's start point. A RIGHT curve has
            ' its centre on the right of the incoming bearing, so seen from the centre the start
            ' lies 90 degrees counter-clockwise of that bearing; a LEFT curve is the mirror case.
            If Segment.ArcDirection = "RIGHT" Then
                Tangent = PrevSeg.Bearing.Angle360Rad + Math.PI / 2
            Else
                Tangent = PrevSeg.Bearing.Angle360Rad - Math.PI / 2
            End If
            ' Example: the incoming bearing is due east (Angle360Rad 0), with a RIGHT curve of
            ' radius 100 and a 90 degree deflection (Angle360Rad -pi/2) starting at (E, N).
            ' GetArcCenter puts the centre at (E, N - 100), Tangent is pi/2, and the end angle 0
            ' gives (E + 100, N - 100), heading south.
            EndPoint.X = Segment.Center.X + Segment.Radius * Math.Cos(Tangent + Segment.Angle.Angle360Rad)
            EndPoint.Y = Segment.Center.Y + Segment.Radius * Math.Sin(Tangent + Segment.Angle.Angle360Rad)
        Else
            ' Tangents use the quadrant bearing directly: departure is Length times the sine and
            ' latitude is Length times the cosine, with signs from EAST/WEST and NORTH/SOUTH. N 30
            ' E for 100 units moves +50 east and about +86.6 north.
            EndPoint.X = Segment.East
            If Segment.Departure = "EAST" Then
                EndPoint.X = EndPoint.X + Segment.Length * Math.Sin(Segment.Bearing.AngleRad)
            Else
                EndPoint.X = EndPoint.X - Segment.Length * Math.Sin(Segment.Bearing.AngleRad)
            End If
            EndPoint.Y = Segment.North
            If Segment.Latitude = "NORTH" Then
                EndPoint.Y = EndPoint.Y + Segment.Length * Math.Cos(Segment.Bearing.AngleRad)
            Else
                EndPoint.Y = EndPoint.Y - Segment.Length * Math.Cos(Segment.Bearing.AngleRad)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Places the arc centre one Radius from the arc start (ArcSeg East/North), perpendicular to
    ''' the previous segment's quadrant bearing: to its right for RIGHT curves and to its left
    ''' otherwise. The sine and cosine of a quadrant angle are never negative, so the NORTH/SOUTH
    ''' and EAST/WEST tests supply the signs. For an incoming N 90 E bearing and a RIGHT curve of
    ''' radius 100, the centre lies 100 units due south of the start.
    ''' </summary>
    Public Sub GetArcCenter(ByVal PrevSeg As HorizontalSegment, ByRef ArcSeg As HorizontalSegment)

        If ArcSeg.ArcDirection = "RIGHT" Then
            If PrevSeg.Latitude = "NORTH" Then
                ArcSeg.Center.X = ArcSeg.East + ArcSeg.Radius * Math.Cos(PrevSeg.Bearing.AngleRad)
            Else
                ArcSeg.Center.X = ArcSeg.East - ArcSeg.Radius * Math.Cos(PrevSeg.Bearing.AngleRad)
            End If
            If PrevSeg.Departure = "EAST" Then
                ArcSeg.Center.Y = ArcSeg.North - ArcSeg.Radius * Math.Sin(PrevSeg.Bearing.AngleRad)
            Else
                ArcSeg.Center.Y = ArcSeg.North + ArcSeg.Radius * Math.Sin(PrevSeg.Bearing.AngleRad)
            End If
        Else
            ' Any ArcDirection other than RIGHT is treated as a left curve here, whereas
            ' GetAngle360 acts only on the exact word LEFT.
            If PrevSeg.Latitude = "NORTH" Then
                ArcSeg.Center.X = ArcSeg.East - ArcSeg.Radius * Math.Cos(PrevSeg.Bearing.AngleRad)
            Else
                ArcSeg.Center.X = ArcSeg.East + ArcSeg.Radius * Math.Cos(PrevSeg.Bearing.AngleRad)
            End If
            If PrevSeg.Departure = "EAST" Then
                ArcSeg.Center.Y = ArcSeg.North + ArcSeg.Radius * Math.Sin(PrevSeg.Bearing.AngleRad)
            Else
                ArcSeg.Center.Y = ArcSeg.North - ArcSeg.Radius * Math.Sin(PrevSeg.Bearing.AngleRad)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills ArcPoints(0) to ArcPoints(numSteps) with evenly spaced points from the arc start to
    ''' its end, using the same start radial as GetEndPoint, so the last point matches GetEndPoint's
    ''' result. ArcPoints must already hold numSteps + 1 elements, and numSteps must be positive,
    ''' because with 0 the fraction iStep / numSteps is 0/0. For example, numSteps 4 and a -pi/2
    ''' deflection turn the radial by -pi/8 per step.
    ''' </summary>
    Public Sub GetArcPoints(ByVal PrevSeg As HorizontalSegment, ByVal ArcSeg As HorizontalSegment, ByVal numSteps As Integer, ByRef ArcPoints() As Point3D)
        Dim Tangent As Double
        Dim iStep As Long

        If ArcSeg.ArcDirection = "RIGHT" Then
            Tangent = PrevSeg.Bearing.Angle360Rad + Math.PI / 2
        Else
            Tangent = PrevSeg.Bearing.Angle360Rad - Math.PI / 2
        End If
        For iStep = 0 To numSteps
            ArcPoints(iStep).X = ArcSeg.Center.X + ArcSeg.Radius * Math.Cos(Tangent + ArcSeg.Angle.Angle360Rad * iStep / numSteps)
            ArcPoints(iStep).Y = ArcSeg.Center.Y + ArcSeg.Radius * Math.Sin(Tangent + ArcSeg.Angle.Angle360Rad * iStep / numSteps)
        Next iStep
    End Sub

    '''Reading Values From Delimited Strings'''

    Public Function ReadInt(ByVal StrX As String, ByVal Index As Integer, ByVal Delimeter As String) As Integer
        'Returns Index-th (integer) value from delimited string
        Dim j As Integer = 0
        Dim CountIndex As Integer = 0
        Dim Intj As Integer

        ' Each outer pass consumes one field: Intj is where the field starts, and the inner scan
        ' stops at the delimiter that ends it. A run of delimiters counts as one separator because
        ' the scan continues while the next character is also a delimiter, so the field before a
        ' run keeps the extra delimiters at its end. With space delimiters, "7   9" gives "7  "
        ' and "9". Index 0 and Index 1 both return the first field, since the outer loop always
        ' runs at least once.
        Do
            Intj = j + 1
            Do
                j = j + 1
            Loop While (Mid$(StrX, j, 1) <> Delimeter Or Mid$(StrX, j + 1, 1) = Delimeter) And j <= Len(StrX)
            CountIndex = CountIndex + 1
        Loop While CountIndex < Index
        ' An empty field leaves j equal to Intj and returns 0 instead of passing an empty string
        ' to CInt; this covers a field before a leading delimiter and an Index beyond the last
        ' field. A non-numeric field still throws.
        If j > Intj Then
            ReadInt = CInt(Mid$(StrX, Intj, j - Intj))
        Else
            ReadInt = 0 'Make this sub not crash because of int format
        End If
    End Function

    ''' <summary>
    ''' Uses the same field scan as ReadInt but returns the raw text, so "A;B;C" with ";" and Index
    ''' 2 gives "B". An empty or missing field gives an empty string.
    ''' </summary>
    Public Function ReadStr(ByVal StrX As String, ByVal Index As Integer, ByVal Delimeter As String) As String
        'Returns Index-th (string) value from delimited string
        Dim j As Integer = 0
        Dim CountIndex As Integer = 0
        Dim Intj As Integer

        Do
            Intj = j + 1
            Do
                j = j + 1
            Loop While (Mid$(StrX, j, 1) <> Delimeter Or Mid$(StrX, j + 1, 1) = Delimeter) And j <= Len(StrX)
            CountIndex = CountIndex + 1
        Loop While CountIndex < Index
        If j > Intj Then
            ReadStr = Mid$(StrX, Intj, j - Intj)
        Else
            ReadStr = "" 'Make this sub not crash because of int format
        End If
    End Function

    ''' <summary>
    ''' Uses the same field scan as ReadInt with CLng, so fields beyond the Integer range still
    ''' parse; an empty or missing field gives 0.
    ''' </summary>
    Public Function ReadLng(ByVal StrX As String, ByVal Index As Integer, ByVal Delimeter As String) As Long
        'Returns Index-th (long) value from delimited string
        Dim j As Integer = 0
        Dim CountIndex As Integer = 0
        Dim Intj As Integer

        Do
            Intj = j + 1
            Do
                j = j + 1
            Loop While (Mid$(StrX, j, 1) <> Delimeter Or Mid$(StrX, j + 1, 1) = Delimeter) And j <= Len(StrX)
            CountIndex = CountIndex + 1
        Loop While CountIndex < Index
        If j > Intj Then
            ReadLng = CLng(Mid$(StrX, Intj, j - Intj))
        Else
            ReadLng = 0 'Make this sub not crash because of int format
        End If
    End Function

    ''' <summary>
    ''' Uses the same field scan with CDbl: "1.5,2.25,3" with "," and Index 2 gives 2.25. An empty
    ''' field gives 0, which cannot be told apart from a real zero.
    ''' </summary>
    Public Function ReadDbl(ByVal StrX As String, ByVal Index As Integer, ByVal Delimeter As String) As Double
        'Returns Index-th (double) value from delimited string
        Dim j As Integer = 0
        Dim CountIndex As Integer = 0
        Dim Intj As Integer

        Do
            Intj = j + 1
            Do
                j = j + 1
            Loop While (Mid$(StrX, j, 1) <> Delimeter Or Mid$(StrX, j + 1, 1) = Delimeter) And j <= Len(StrX)
            CountIndex = CountIndex + 1
        Loop While CountIndex < Index
        If j > Intj Then
            ReadDbl = CDbl(Mid$(StrX, Intj, j - Intj))
        Else
            ReadDbl = 0 'Make this sub not crash because of int format
        End If
    End Function

    ''' <summary>
    ''' Uses the same field scan with CSng, so the result has single precision; an empty or missing
    ''' field gives 0.
    ''' </summary>
    Public Function ReadSng(ByVal StrX As String, ByVal Index As Integer, ByVal Delimeter As String) As Single
        'Returns Index-th (single) value from delimited string
        Dim j As Integer = 0
        Dim CountIndex As Integer = 0
        Dim Intj As Integer

        Do
            Intj = j + 1
            Do
                j = j + 1
            Loop While (Mid$(StrX, j, 1) <> Delimeter Or Mid$(StrX, j + 1, 1) = Delimeter) And j <= Len(StrX)
            CountIndex = CountIndex + 1
        Loop While CountIndex < Index
        If j > Intj Then
            ReadSng = CSng(Mid$(StrX, Intj, j - Intj))
        Else
            ReadSng = 0 'Make this sub not crash because of int format
        End If
    End Function

    ''' <summary>
    ''' Unlike the other readers, this scan stops at the first delimiter even when another follows,
    ''' so each delimiter in a run starts a new field. The field text goes straight to CBool, so it
    ''' must be non-empty and convertible, such as True, False or a number.
    ''' </summary>
    Public Function ReadBln(ByVal StrX As String, ByVal Index As Integer, ByVal Delimeter As String) As Boolean
        'Returns Index-th (Boolean) value from delimited string
        Dim j As Integer = 0
        Dim CountIndex As Integer = 0
        Dim Intj As Integer

        Do
            Intj = j + 1
            Do
                j = j + 1
            Loop While (Mid$(StrX, j, 1) <> Delimeter) And j <= Len(StrX)
            CountIndex = CountIndex + 1
        Loop While CountIndex < Index
        ReadBln = CBool(Mid$(StrX, Intj, j - Intj))
    End Function

    ''' <summary>
    ''' Finds the Index-th field as ReadDbl does and, when the field is not empty, splits it into
    ''' hundreds and remainder around the '+' sign. For "12+34.56", Station100 is 12 and StationDec
    ''' is 34.56; the two digits between '+' and '.' set a multiplier of 10 ^ 2, so Station is
    ''' 1234.56. "12+34" without a decimal point gives 1234 the same way. An empty field sets only
    ''' StationStr, to an empty string, and leaves the numeric outputs unchanged.
    ''' </summary>
    Public Sub ReadStation(ByVal StrX As String, ByVal Index As Integer, ByVal Delimeter As String, _
                           ByRef Station As Double, ByRef Station100 As Integer, ByRef StationDec As Double, ByRef StationStr As String)

        'Reads a station (just like ReadDbl) but also outputs station values in 100 + and Dec specified formats (used in mass predesign)
        Dim j0 As Integer = 0
        Dim CountIndex As Integer = 0
        Dim Intj0 As Integer
        Dim Intj1 As Integer
        Dim Intj2 As Integer

        Do
            Intj0 = j0 + 1
            Do
                j0 = j0 + 1
            Loop While (Mid$(StrX, j0, 1) <> Delimeter Or Mid$(StrX, j0 + 1, 1) = Delimeter) And j0 <= Len(StrX)
            CountIndex = CountIndex + 1
        Loop While CountIndex < Index
        If j0 > Intj0 Then
            StationStr = Mid$(StrX, Intj0, j0 - Intj0)
            Intj1 = Intj0
            ' Intj1 stops on the '+', and this scan has no length check, so every non-empty field
            ' read here must contain a '+' after its first character.
            Do
                Intj1 = Intj1 + 1
            Loop While Mid$(StrX, Intj1, 1) <> "+"
            Intj2 = Intj1
            ' Intj2 stops on the first '.' after the '+', or one position past the end of StrX
            ' when there is none, so Intj2 - Intj1 - 1 counts the whole-number digits after the
            ' '+'.
            Do
                Intj2 = Intj2 + 1
            Loop While (Mid$(StrX, Intj2, 1) <> ".") And Intj2 <= Len(StrX)

            Station100 = CLng(Mid$(StrX, Intj0, Intj1 - Intj0))
            StationDec = CDbl(Mid$(StrX, Intj1 + 1, j0 - Intj1 - 1))
            Station = Station100 * 10 ^ (Intj2 - Intj1 - 1) + StationDec
        Else
            StationStr = ""
        End If
    End Sub

    '''Formatting String, Used For Output Text'''

    Public Function RString(ByVal Value As Double, ByVal nDec As Integer) As String
        'Round string to specified number of decimal places
        Dim i As Integer
        ' Truncates rather than rounds: the text of CStr(Value) is cut nDec places after the '.',
        ' so 3.14159 with nDec 2 gives "3.14" and 2.999 gives "2.99". A negative nDec zeroes
        ' whole-number digits: 1234.5 with -2 keeps "12" and appends two zeros, giving "1200". A
        ' value with no fractional part, such as 5 with nDec 2, gets no decimal point or padding.
        Dim CurrStr As String = CStr(Value)

        i = 0
        ' i ends on the '.' or, when CStr produced no '.', on the last character.
        Do
            i = i + 1
        Loop While Mid$(CurrStr, i, 1) <> "." And i < Len(CurrStr)
        If nDec > 0 Then CurrStr = Mid$(CurrStr, 1, i + nDec)
        ' With nDec 0, only the characters before the '.' are kept, so 3.7 gives "3".
        If nDec = 0 Then CurrStr = Mid$(CurrStr, 1, i - 1)
        If nDec < 0 Then
            CurrStr = Mid$(CurrStr, 1, i + nDec - 1)
            For i = nDec To -1
                CurrStr = CurrStr & "0"
            Next i
        End If
        RString = CurrStr
    End Function

    ''' <summary>
    ''' Formats a station as the hundreds, a '+', the last two whole digits and then nDec decimals,
    ''' truncating any extra decimals. For example, 1234.567 with nDec 2 gives "12+34.56", a whole
    ''' 1234 gives "12+34.00", 123.4 with nDec 1 gives "1+23.4", and -1234.5 with nDec 1 gives
    ''' "-12+34.5". Zero is handled separately as "0+00", followed by a point and nDec zeros.
    ''' </summary>
    Public Function StaString(ByVal Value As Double, ByVal nDec As Integer) As String
        'Round string to specified number of decimal places and
        'add + after hundreds digit, for +0.00 >= X > -0.00
        Dim i As Integer
        Dim k As Integer
        Dim CurrStr As String
        Dim StaStr As String

        If Value = 0 Then
            StaStr = "0+00"
            If nDec > 0 Then
                StaStr = StaStr & "."
                For i = 1 To nDec
                    StaStr = StaStr & "0"
                Next i
            End If
        Else
            StaStr = ""
            CurrStr = CStr(Value)
            ' The sign is written separately and the digits are built from the absolute value, so
            ' the '+' position is found the same way for negative stations.
            If Value < 0 Then
                StaStr = "-"
                Value = -Value
                CurrStr = CStr(Value)
            End If
            If Value < 100 Then StaStr = StaStr & "0"
            i = 0
            Do
                i = i + 1
            Loop While Mid$(CurrStr, i, 1) <> "." And i < Len(CurrStr)
            ' A whole number has no '.' in its CStr output; appending one keeps i on the decimal
            ' point and lets the zero padding below fill nDec places.
            If Len(CurrStr) = i Then
                CurrStr = CurrStr & "."
                i = i + 1
            End If
            If nDec > 0 And i > 3 Then
                StaStr = StaStr & Mid$(CurrStr, 1, i - 3) & "+" & Mid$(CurrStr, i - 2, 3 + nDec)
                ' Only a whole number reaches this point with nothing after the '.', so padding
                ' never lengthens existing decimals: 1234.5 with nDec 2 gives "12+34.5" with no
                ' trailing zero.
                If Len(CurrStr) - i = 0 Then
                    For k = 0 To nDec - 1
                        StaStr = StaStr & "0"
                    Next k
                End If
            End If
            ' With nDec 0, only the two whole digits after the hundreds follow the '+', so 1234.9
            ' gives "12+34".
            If nDec = 0 And i > 3 Then StaStr = StaStr & Mid$(CurrStr, 1, i - 3) & "+" & Mid$(CurrStr, i - 2, 2)
            ' An nDec of -1 or -2 zeroes the last whole digits: 1234.5 with -1 keeps "12+3" and
            ' adds one zero to give "12+30", and with -2 it gives "12+00".
            If nDec < 0 And i > 3 And nDec > -3 Then
                StaStr = StaStr & Mid$(CurrStr, 1, i - 3) & "+" & Mid$(CurrStr, i - 2, 2 + nDec)
                For i = nDec To -1
                    StaStr = StaStr & "0"
                Next i
            End If
        End If
        StaString = StaStr
    End Function

    '''Plan View Scale'''

    Public Sub ToPlotCoords(ByVal X As Double, ByVal Y As Double, ByRef IX1 As Integer, ByRef IY1 As Integer)

        ' Maps world X/Y to pixel positions in ExpertSystem.picPlot. Coordinates taken relative to
        ' PlotCenter and adjusted by PlotShift are scaled by PlotScale and placed about the
        ' picture centre, with Y inverted because pixel rows grow downward. Example: with centre
        ' (1000, 500), no shift, scale 2 and a 400 by 300 picture, (1010, 520) maps to (220, 110).
        ' PlotAngle is not applied in this direction.
        IX1 = CInt((X - ExpertSystem.PlotCenter.X + ExpertSystem.PlotShift.X) * ExpertSystem.PlotScale + ExpertSystem.picPlot.Width / 2)
        IY1 = CInt(ExpertSystem.picPlot.Height / 2 - (Y - ExpertSystem.PlotCenter.Y - ExpertSystem.PlotShift.Y) * ExpertSystem.PlotScale)

    End Sub

    ''' <summary>
    ''' Reverses ToPlotCoords. Pixels become world offsets from the picture centre, which are put in
    ''' polar form so the whole offset can be rotated by ExpertSystem.PlotAngle before PlotCenter
    ''' and PlotShift are added back. With PlotAngle 0, pixel (220, 110) from the ToPlotCoords
    ''' example returns (1010, 520). PlotScale must not be zero.
    ''' </summary>
    Public Sub FromPlotCoords(ByVal IX1 As Integer, ByVal IY1 As Integer, ByRef X As Double, ByRef Y As Double)
        Dim x1 As Double
        Dim y1 As Double
        Dim r1 As Double
        Dim Alpha1 As Double

        x1 = (IX1 - ExpertSystem.picPlot.Width / 2) / ExpertSystem.PlotScale
        y1 = (ExpertSystem.picPlot.Height / 2 - IY1) / ExpertSystem.PlotScale
        r1 = Math.Sqrt(x1 ^ 2 + y1 ^ 2)
        ' Atan2 keeps the quadrant of the offset, so the rotation is correct for pixels on any
        ' side of the centre.
        Alpha1 = Math.Atan2(y1, x1)

        X = r1 * Math.Cos(Alpha1 + ExpertSystem.PlotAngle) + ExpertSystem.PlotCenter.X - ExpertSystem.PlotShift.X
        Y = r1 * Math.Sin(Alpha1 + ExpertSystem.PlotAngle) + ExpertSystem.PlotCenter.Y + ExpertSystem.PlotShift.Y

    End Sub

    ''' <summary>
    ''' Projects a plan point onto the alignment, giving the station along it and a signed
    ''' perpendicular offset that is positive to the right of travel and negative to the left. Every
    ''' segment is tested in order and each match overwrites the outputs, so when a point falls
    ''' within more than one segment, the last match wins.
    ''' </summary>
    Public Sub ToStaOffCoords(ByVal Model As COGOData, ByVal X As Double, ByVal Y As Double, ByRef Station As Double, ByRef Offset As Double)
        Dim currHSeg As Integer
        Dim AngleC As Double
        Dim CosAtB As Double
        Dim CosBtC As Double
        Dim StaX As Double
        Dim StaY As Double
        Dim OffX As Double
        Dim OffY As Double
        Dim x0 As Double
        Dim y0 As Double
        Dim x1 As Double
        Dim y1 As Double
        Dim Radius As Double
        Dim BeginAngle As Double
        Dim EndAngle As Double
        Dim FoundIt As Boolean

        ' Segments 0 to numHSegment - 1 are tested. An arc reads the bearing of the segment before
        ' it, so the first segment cannot be an arc.
        For currHSeg = 0 To Model.numHSegment - 1
            If Model.HSegment(currHSeg).Latitude <> "ARC" Then
                x0 = Model.HSegment(currHSeg).East
                y0 = Model.HSegment(currHSeg).North
                ' The far end is rebuilt from the start point, Length and the Angle360 bearing, so
                ' GetAngle360 must already have run on this segment.
                x1 = x0 + Model.HSegment(currHSeg).Length * Math.Cos(Model.HSegment(currHSeg).Bearing.Angle360Rad)
                y1 = y0 + Model.HSegment(currHSeg).Length * Math.Sin(Model.HSegment(currHSeg).Bearing.Angle360Rad)
                OffX = X - x1
                OffY = Y - y1
                StaX = x0 - x1
                StaY = y0 - y1
                ' CosAtB is the cosine of the angle at the far end between the point and the
                ' start; CosBtC below is the same cosine measured at the start. When both are
                ' positive, the foot of the perpendicular lies strictly inside the segment.
                AngleC = OffX * StaX + OffY * StaY
                CosAtB = AngleC / (Math.Sqrt(OffX ^ 2 + OffY ^ 2) * Math.Sqrt(StaX ^ 2 + StaY ^ 2))
                OffX = X - x0
                OffY = Y - y0
                StaX = x1 - x0
                StaY = y1 - y0
                AngleC = OffX * StaX + OffY * StaY
                CosBtC = AngleC / (Math.Sqrt(OffX ^ 2 + OffY ^ 2) * Math.Sqrt(StaX ^ 2 + StaY ^ 2))
                ' Rounding can push a cosine slightly past 1, which would make Sqrt(1 - cos^2)
                ' NaN, so the clamps keep it real. A point exactly on an end point gives 0/0
                ' instead, and that NaN fails the test below, so this segment does not claim the
                ' point.
                If CosBtC > 1 Then CosBtC = 1
                If CosBtC < -1 Then CosBtC = -1
                If CosAtB > 1 Then CosAtB = 1
                If CosAtB < -1 Then CosAtB = -1

                If CosBtC > 0 And CosAtB > 0 Then
                    FoundIt = True
                    ' The test expression is twice the signed area of start, end and point, and a
                    ' positive value gives a negative offset. Station is the start station plus
                    ' the distance from the start times CosBtC. Example: a tangent running east
                    ' from (0, 0) at station 1000 gives point (30, 4) station 1030 and offset -4.
                    If X * y0 - x0 * Y + x0 * y1 - x1 * y0 + x1 * Y - X * y1 > 0 Then 'Point (X, Y) is to the left of begin-end line
                        Station = Model.HSegment(currHSeg).Station + Math.Sqrt(OffX ^ 2 + OffY ^ 2) * CosBtC
                        Offset = -Math.Sqrt(OffX ^ 2 + OffY ^ 2) * Math.Sqrt(1 - CosBtC ^ 2)
                    Else
                        Station = Model.HSegment(currHSeg).Station + Math.Sqrt(OffX ^ 2 + OffY ^ 2) * CosBtC
                        Offset = +Math.Sqrt(OffX ^ 2 + OffY ^ 2) * Math.Sqrt(1 - CosBtC ^ 2)
                    End If
                    If Model.HSegment(currHSeg).StationUpdate Then
                        If Station > Model.HSegment(currHSeg).OldStation Then Station = Station - Model.HSegment(currHSeg).OldStation
                    End If
                End If
            Else
                ' Arcs are tested by angle instead: AngleC is the point's direction from the
                ' centre, between -pi and pi as returned by Atan2.
                x0 = Model.HSegment(currHSeg).Center.X
                y0 = Model.HSegment(currHSeg).Center.Y
                Radius = Model.HSegment(currHSeg).Radius
                AngleC = Math.Atan2(Y - y0, X - x0)
                ' BeginAngle and EndAngle are the two radials bounding the arc, arranged so the
                ' arc always runs clockwise from BeginAngle to EndAngle. For RIGHT curves,
                ' BeginAngle is the start radial, as in GetEndPoint, and the negative deflection
                ' turns it clockwise. For LEFT curves, the start radial is stored as EndAngle and
                ' the positive deflection gives BeginAngle at the arc's end. Each angle is wrapped
                ' once into the range -pi to pi.
                If Model.HSegment(currHSeg).ArcDirection = "RIGHT" Then
                    BeginAngle = Model.HSegment(currHSeg - 1).Bearing.Angle360Rad + Math.PI / 2
                    If BeginAngle > Math.PI Then BeginAngle = BeginAngle - 2 * Math.PI
                    EndAngle = BeginAngle + Model.HSegment(currHSeg).Angle.Angle360Rad
                    If EndAngle < -Math.PI Then EndAngle = EndAngle + 2 * Math.PI
                Else
                    EndAngle = Model.HSegment(currHSeg - 1).Bearing.Angle360Rad - Math.PI / 2
                    If EndAngle < -Math.PI Then EndAngle = EndAngle + 2 * Math.PI
                    BeginAngle = EndAngle + Model.HSegment(currHSeg).Angle.Angle360Rad
                    If BeginAngle > Math.PI Then BeginAngle = BeginAngle - 2 * Math.PI
                End If
                ' Without a wrap, the arc covers angles strictly between EndAngle and BeginAngle.
                ' Example: a RIGHT curve with BeginAngle pi/2 and EndAngle 0, and a point at angle
                ' pi/4 and distance R - 5 from the centre, gives offset +5 and station equal to
                ' the segment station plus R pi/4.
                If EndAngle < BeginAngle Then
                    If (AngleC > EndAngle) And (AngleC < BeginAngle) Then
                        FoundIt = True
                        If Model.HSegment(currHSeg).ArcDirection = "RIGHT" Then
                            ' On a RIGHT curve the centre is on the right, so points inside the
                            ' radius get a positive offset; on a LEFT curve the centre is on the
                            ' left and the sign flips. Arc length is measured from the start
                            ' radial, which is BeginAngle for RIGHT curves and EndAngle for LEFT
                            ' curves.
                            Offset = Radius - Math.Sqrt((X - x0) ^ 2 + (Y - y0) ^ 2)
                            Station = Model.HSegment(currHSeg).Station + (BeginAngle - AngleC) * Radius
                        Else
                            Offset = Math.Sqrt((X - x0) ^ 2 + (Y - y0) ^ 2) - Radius
                            Station = Model.HSegment(currHSeg).Station + (AngleC - EndAngle) * Radius
                        End If
                    End If
                Else
                    ' Here the span crosses the -pi/pi cut, so the arc consists of the angles
                    ' above EndAngle and those below BeginAngle, and 2 pi is added where the arc
                    ' length passes through the cut. Example: BeginAngle -0.75 pi, EndAngle 0.75
                    ' pi and AngleC 0.9 pi on a RIGHT curve give (-0.75 pi + 2 pi - 0.9 pi) R =
                    ' 0.35 pi R.
                    If (AngleC > EndAngle) Or (AngleC < BeginAngle) Then
                        FoundIt = True
                        If Model.HSegment(currHSeg).ArcDirection = "RIGHT" Then
                            Offset = Radius - Math.Sqrt((X - x0) ^ 2 + (Y - y0) ^ 2)
                            If AngleC > EndAngle Then Station = Model.HSegment(currHSeg).Station + (BeginAngle + 2 * Math.PI - AngleC) * Radius
                            If AngleC < BeginAngle Then Station = Model.HSegment(currHSeg).Station + (BeginAngle - AngleC) * Radius
                        Else
                            Offset = Math.Sqrt((X - x0) ^ 2 + (Y - y0) ^ 2) - Radius
                            If AngleC > EndAngle Then Station = Model.HSegment(currHSeg).Station + (AngleC - EndAngle) * Radius
                            If AngleC < BeginAngle Then Station = Model.HSegment(currHSeg).Station + (AngleC - EndAngle + 2 * Math.PI) * Radius
                        End If
                    End If
                End If
            End If
        Next currHSeg

        ' FoundIt starts as False by default, so a Station of -100 with Offset 0 marks a point
        ' that no segment claimed.
        If Not FoundIt Then
            Station = -100
            Offset = 0
        End If

    End Sub

    ''' <summary>
    ''' Inverse of ToStaOffCoords: returns plan coordinates for a station and offset, and in Angle
    ''' the direction pointing to the right of travel, which is the side of positive offsets. Each
    ''' segment's range runs from its own Station to the next entry's, so HSegment(numHSegment) must
    ''' exist as a closing record holding the end station. X and Y start at -1.0E+38 so an unmatched
    ''' station can be detected after the scan.
    ''' </summary>
    Public Sub FromStaOffCoords(ByVal Model As COGOData, ByVal Station As Double, ByVal Offset As Double, ByRef XCoord As Double, ByRef YCoord As Double, ByRef Angle As Double)
        Dim currHSeg As Integer
        Dim x0 As Double
        Dim y0 As Double
        Dim Radius As Double
        Dim Tangent As Double
        Dim StaPlus As Double
        Dim StaMinus As Double
        Dim CrossedVertex As Boolean
        Dim BeyondCurve As Boolean

        BeyondCurve = False
        StaPlus = 0.0#
        StaMinus = 0.0#
        CrossedVertex = False

        XCoord = -1.0E+38
        YCoord = -1.0E+38
        Do
            For currHSeg = 0 To Model.numHSegment - 1
                ' A segment without StationUpdate accepts stations from its own Station to the
                ' next one. With StationUpdate set, it also accepts that range with the upper end
                ' raised by OldStation - NewStation, or with the lower end lowered by the same
                ' amount, so stations written on either side of the equation find the segment.
                If (Not Model.HSegment(currHSeg).StationUpdate And Station >= Model.HSegment(currHSeg).Station And Station <= Model.HSegment(currHSeg + 1).Station) Or _
                   (Model.HSegment(currHSeg).StationUpdate And ((Station >= Model.HSegment(currHSeg).Station And Station <= Model.HSegment(currHSeg + 1).Station + Model.HSegment(currHSeg).OldStation - Model.HSegment(currHSeg).NewStation) Or
                                                               (Station >= Model.HSegment(currHSeg).Station - Model.HSegment(currHSeg).OldStation + Model.HSegment(currHSeg).NewStation And Station <= Model.HSegment(currHSeg + 1).Station))) Then
                    If Model.HSegment(currHSeg).Latitude = "ARC" Then
                        Radius = Model.HSegment(currHSeg).Radius
                        x0 = Model.HSegment(currHSeg).Center.X
                        y0 = Model.HSegment(currHSeg).Center.Y
                        ' The arc's start radial is the incoming bearing turned by 90 degrees, and
                        ' each unit of station turns the radial by 1 / Radius radians:
                        ' counter-clockwise on a LEFT curve and clockwise on a RIGHT one. Positive
                        ' offsets lie outside a LEFT curve and inside a RIGHT curve, which is why
                        ' the code uses Radius + Offset and Radius - Offset.
                        Tangent = Model.HSegment(currHSeg - 1).Bearing.Angle360Rad
                        If Model.HSegment(currHSeg).ArcDirection = "LEFT" Then
                            Tangent = Tangent - Math.PI / 2
                            Angle = Tangent + (Station - Model.HSegment(currHSeg).Station) / Model.HSegment(currHSeg).Radius
                            Radius = Radius + Offset
                        Else
                            Tangent = Tangent + Math.PI / 2
                            Angle = Tangent - (Station - Model.HSegment(currHSeg).Station) / Model.HSegment(currHSeg).Radius
                            Radius = Radius - Offset
                            ' On a RIGHT curve, Angle points outward from the centre, which is the
                            ' left side of travel; this flag makes the end of the method turn it
                            ' by pi so that Angle points right.
                            BeyondCurve = True
                        End If
                        XCoord = x0 + Radius * Math.Cos(Angle)
                        YCoord = y0 + Radius * Math.Sin(Angle)
                    Else
                        Angle = Model.HSegment(currHSeg).Bearing.Angle360Rad
                        ' Only a station accepted through the lowered equation window can fall
                        ' below the segment start; adding OldStation - NewStation converts it back
                        ' to the segment's own stationing before it is measured along the bearing.
                        If Station < Model.HSegment(currHSeg).Station Then
                            Station = Station + (Model.HSegment(currHSeg).OldStation - Model.HSegment(currHSeg).NewStation)
                        End If
                        XCoord = Model.HSegment(currHSeg).East + (Station - Model.HSegment(currHSeg).Station) * Math.Cos(Angle)
                        YCoord = Model.HSegment(currHSeg).North + (Station - Model.HSegment(currHSeg).Station) * Math.Sin(Angle)
                        ' Turning the travel direction by -pi/2 gives the right-hand normal, along
                        ' which the offset is applied. Example: for a tangent from (0, 0) at
                        ' station 1000 heading east, station 1030 with offset 4 gives (30, -4).
                        Angle = Angle - Math.PI / 2
                        XCoord = XCoord + Offset * Math.Cos(Angle)
                        YCoord = YCoord + Offset * Math.Sin(Angle)
                    End If
                End If
            Next currHSeg
            ' A second pass that matched the station clears the flag, which ends the loop.
            If CrossedVertex And (XCoord > -1.0E+37) Then CrossedVertex = False
            ' When no segment matched, the station of either the first segment or the closing
            ' record is moved, whichever end is nearer, so the requested station sits 0.01 inside
            ' the range, and the scan repeats. Example: if stations begin at 0 and -5 is
            ' requested, HSegment(0).Station becomes -5.01. CrossedVertex toggles here, so the
            ' loop makes at most two passes.
            If (XCoord < -1.0E+37) Then
                If Math.Abs(Station - Model.HSegment(0).Station) < Math.Abs(Station - Model.HSegment(Model.numHSegment).Station) Then
                    StaMinus = Station - Model.HSegment(0).Station - 0.01
                    Model.HSegment(0).Station = Model.HSegment(0).Station + StaMinus
                Else
                    StaPlus = Station - Model.HSegment(Model.numHSegment).Station + 0.01
                    Model.HSegment(Model.numHSegment).Station = Model.HSegment(Model.numHSegment).Station + StaPlus
                End If
                CrossedVertex = Not CrossedVertex
            End If
        Loop While CrossedVertex

        ' The station shifts made for an out-of-range request are subtracted again after the scan;
        ' both are 0 when the first pass matched.
        Model.HSegment(0).Station = Model.HSegment(0).Station - StaMinus
        Model.HSegment(Model.numHSegment).Station = Model.HSegment(Model.numHSegment).Station - StaPlus
        ' After the pi turn, any angle above pi is brought back by 2 pi.
        If BeyondCurve Then
            Angle = Angle + Math.PI
            If Angle > Math.PI Then Angle = Angle - 2 * Math.PI
        End If

    End Sub

    '''Used for Sorting Corners while Clearing Areas on Design Screen'''

    Public Sub SortCorners(ByRef P0 As System.Drawing.Point, ByRef P1 As System.Drawing.Point)
        ' Swaps each coordinate independently so that P0 becomes the top-left corner and P1 the
        ' bottom-right corner of the rectangle they span, in screen coordinates where Y grows
        ' downward; for example, (50, 10) and (20, 40) become (20, 10) and (50, 40).
        Dim i1 As Integer
        If P0.X > P1.X Then
            i1 = P0.X
            P0.X = P1.X
            P1.X = i1
        End If
        If P0.Y > P1.Y Then
            i1 = P0.Y
            P0.Y = P1.Y
            P1.Y = i1
        End If
    End Sub

    ''' <summary>
    ''' Builds Model.ExTIN when Type is "Existing" or Model.DsTIN when it is "Design", both from the
    ''' same alignment; any other Type value does nothing.
    ''' </summary>
    Public Sub CreateTINs(ByRef Model As COGOData, ByVal Type As String)

        'This sub creates existing and design surface TINs from cogo model for input into
        'CRS mass haul diagram

        If Type = "Existing" Then COGOToTIN(Model, Model.ExTIN)
        If Type = "Design" Then COGOToTIN(Model, Model.DsTIN)

    End Sub

    ''' <summary>
    ''' Points must already be ordered by station, with each cross-section's points kept together
    ''' and ordered by offset, because rows are detected by a change in station and the zigzag walks
    ''' offsets in ascending order. Capacity is fixed at 10001 triangles and 1001 row entries, and
    ''' the closing row entry uses one of them.
    ''' </summary>
    Public Sub COGOToTIN(ByVal CModel As COGOData, ByRef Model As TINModel)

        'Creates tin model by connecting points 2 by 2 by station, ie, if the terrain 
        'is cross-sectioned at regular intervals, the end return this sub generates a 
        'triangular surface model.  This CRS TIN is different in that the triangles do 
        'not cross the original cross-sections.

        Dim Offset As Double
        ' Points whose station lies within 0.005 of the current row's first point belong to the
        ' same cross-section.
        Const Tolerance As Double = 0.005
        Dim iPoint As Long
        Dim Point00 As Long
        Dim Point01 As Long
        Dim iRow As Long

        'Create array of first points in rows of triangles, used to create TINs:
        ReDim Model.Tri(2, 10000)
        ReDim Model.firstPointInRow(1000)
        ReDim Model.firstTriInRow(1000)

        'Identify the first point in the model as the first point in the first row of triangles:
        Model.numRow = 0
        Model.firstPointInRow(Model.numRow) = 0
        Model.numRow = Model.numRow + 1
        For iPoint = 0 To Model.numPoint - 1

            'Find coordinates of points from station and offset:
            FromStaOffCoords(CModel, Model.Point(iPoint).Station, Model.Point(iPoint).Offset, Model.Point(iPoint).Easting, Model.Point(iPoint).Northing, Offset)

            'identify next row of triangles as the first point not on first triangle from previous row:

            If Math.Abs(Model.Point(iPoint).Station - Model.Point(Model.firstPointInRow(Model.numRow - 1)).Station) > Tolerance Then
                ' A new row starts at the first point whose station differs from the current row's
                ' first point by more than the tolerance. For stations 100, 100, 100.003 and 150,
                ' rows start at points 0 and 3.
                Model.firstPointInRow(Model.numRow) = iPoint
                Model.numRow = Model.numRow + 1
            End If

        Next

        ' The closing entry, numPoint, lets every row, including the last, end at
        ' firstPointInRow(iRow + 1) - 1.
        Model.firstPointInRow(Model.numRow) = Model.numPoint ' Redimension after loop to connected with last point.

        'Connect each point in one row with the two points closest, but at
        'least one point higher up, into a triangle:
        Model.numTri = 0 'Initialize number of triangles with 0
        Model.firstTriInRow(0) = 0


        'iRow is the row at the top of the 2-row strip of triangles - up to 2 x number of rows of triangles

        For iRow = 0 To Model.numRow - 2

            ' Each strip joins row iRow (the top row, walked by Point00) with row iRow + 1 (the
            ' bottom row, walked by Point01). Every triangle advances one of the two by a single
            ' point, so a strip joining rows of m and n points gets m + n - 2 triangles.
            Point00 = Model.firstPointInRow(iRow) 'First point at the top of 2-row strip of triangles
            Point01 = Model.firstPointInRow(iRow + 1) 'First point at the bottom of 2-row strip of triangles

            'Triangulate the two rows in a 'zigzag' way: a left-turning triangle followed by a right-turning triangle
            'First the left and then the right corners of both rows are looped through, until the left or right corners meet
            Do

                'Loop through left corners:
                Do While (Model.Point(Point00 + 1).Offset <= Model.Point(Point01 + 1).Offset Or Point01 + 1 = Model.firstPointInRow(iRow + 2)) And Point00 + 1 < Model.firstPointInRow(iRow + 1)
                    ' Advances the top row while its next offset does not exceed the bottom row's
                    ' next offset, or while the bottom row is exhausted, forming the triangle
                    ' (bottom, top, next top). Example: top offsets -10, 0, 10 and bottom offsets
                    ' -5, 5 give triangles (b0, t0, t1), (b0, t1, b1) and (b1, t1, t2).
                    Model.Tri(0, Model.numTri) = Point01
                    Model.Tri(1, Model.numTri) = Point00
                    Model.Tri(2, Model.numTri) = Point00 + 1
                    Model.numTri = Model.numTri + 1
                    Point00 = Point00 + 1
                Loop

                'Loop through right corners:
                Do While (Model.Point(Point01 + 1).Offset <= Model.Point(Point00 + 1).Offset Or Point00 + 1 = Model.firstPointInRow(iRow + 1)) And Point01 + 1 < Model.firstPointInRow(iRow + 2)
                    ' Mirror step: advances the bottom row while its next offset does not exceed
                    ' the top row's next offset, or while the top row is exhausted, forming the
                    ' triangle (bottom, top, next bottom).
                    Model.Tri(0, Model.numTri) = Point01
                    Model.Tri(1, Model.numTri) = Point00
                    Model.Tri(2, Model.numTri) = Point01 + 1
                    Model.numTri = Model.numTri + 1
                    Point01 = Point01 + 1
                Loop

            Loop While Point00 + 1 < Model.firstPointInRow(iRow + 1) Or Point01 + 1 < Model.firstPointInRow(iRow + 2)
            ' The triangles of strip iRow run from firstTriInRow(iRow) to firstTriInRow(iRow + 1)
            ' - 1, which is the range TINElevation and MassDiagram walk.
            Model.firstTriInRow(iRow + 1) = Model.numTri
        Next

    End Sub

    ''' <summary>
    ''' Builds Model.CutFillTIN with the design TIN's rows, triangles, stations and plan positions,
    ''' setting each point's elevation to design minus existing. Positive values are therefore fill
    ''' and negative values cut, as TriVolArea expects. ExTIN and DsTIN must both already be
    ''' triangulated and hold elevations.
    ''' </summary>
    Public Sub CutFill(ByRef Model As COGOData)
        Dim iTri As Long
        Dim iPoint As Long
        Dim iRow As Long

        Model.CutFillTIN.numPoint = Model.DsTIN.numPoint
        Model.CutFillTIN.numRow = Model.DsTIN.numRow
        Model.CutFillTIN.numTri = Model.DsTIN.numTri

        ReDim Model.CutFillTIN.firstPointInRow(Model.CutFillTIN.numRow)
        ReDim Model.CutFillTIN.firstTriInRow(Model.CutFillTIN.numRow)
        ReDim Model.CutFillTIN.Point(Model.CutFillTIN.numPoint - 1)
        ReDim Model.CutFillTIN.Tri(2, Model.CutFillTIN.numTri - 1)

        For iRow = 0 To Model.DsTIN.numRow - 1
            Model.CutFillTIN.firstPointInRow(iRow) = Model.DsTIN.firstPointInRow(iRow)
            Model.CutFillTIN.firstTriInRow(iRow) = Model.DsTIN.firstTriInRow(iRow)
        Next iRow
        For iPoint = 0 To Model.DsTIN.numPoint - 1
            Model.CutFillTIN.Point(iPoint).Easting = Model.DsTIN.Point(iPoint).Easting
            Model.CutFillTIN.Point(iPoint).Northing = Model.DsTIN.Point(iPoint).Northing
            Model.CutFillTIN.Point(iPoint).Offset = Model.DsTIN.Point(iPoint).Offset
            Model.CutFillTIN.Point(iPoint).Station = Model.DsTIN.Point(iPoint).Station
            Model.CutFillTIN.Point(iPoint).Station100 = Model.DsTIN.Point(iPoint).Station100
            Model.CutFillTIN.Point(iPoint).StationDec = Model.DsTIN.Point(iPoint).StationDec
            Model.CutFillTIN.Point(iPoint).StationStr = Model.DsTIN.Point(iPoint).StationStr

            ' TINElevation writes the existing-ground elevation into the cut-fill point, using the
            ' Easting and Northing just copied to locate it; the subtraction that follows turns it
            ' into the difference, so these two steps must stay in this order.
            TINElevation(Model.ExTIN, Model.CutFillTIN.Point(iPoint))

            Model.CutFillTIN.Point(iPoint).Elevation = Model.DsTIN.Point(iPoint).Elevation - Model.CutFillTIN.Point(iPoint).Elevation
        Next iPoint
        For iTri = 0 To Model.DsTIN.numTri - 1
            Model.CutFillTIN.Tri(0, iTri) = Model.DsTIN.Tri(0, iTri)
            Model.CutFillTIN.Tri(1, iTri) = Model.DsTIN.Tri(1, iTri)
            Model.CutFillTIN.Tri(2, iTri) = Model.DsTIN.Tri(2, iTri)
        Next iTri
    End Sub

    ''' <summary>
    ''' Interpolates a surface elevation at Coord's plan position, searching only the strip whose
    ''' bounding cross-section stations contain Coord.Station. Elevation stays 0 when no triangle in
    ''' that strip contains the point.
    ''' </summary>
    Public Sub TINElevation(ByVal TINFileX As TINModel, ByRef Coord As PointXD)
        Dim iRow As Long
        Dim iTri As Long
        Dim iRowPrev As Long
        Dim TriArea As Double
        Dim A1 As Double
        Dim A2 As Double
        Dim A3 As Double

        Coord.Elevation = 0

        For iRow = 0 To TINFileX.numRow - 2

            ' The last strip whose start and end stations bracket the station wins; if none does,
            ' iRowPrev keeps its default of 0 and the first strip is searched.
            If Coord.Station >= TINFileX.Point(TINFileX.firstPointInRow(iRow)).Station And Coord.Station <= TINFileX.Point(TINFileX.firstPointInRow(iRow + 1)).Station Then iRowPrev = iRow
            ' A strip whose stations decrease from one row to the next accepts stations at or
            ' beyond its start or at or before its end.
            If TINFileX.Point(TINFileX.firstPointInRow(iRow)).Station > TINFileX.Point(TINFileX.firstPointInRow(iRow + 1)).Station Then
                If Coord.Station >= TINFileX.Point(TINFileX.firstPointInRow(iRow)).Station Or Coord.Station <= TINFileX.Point(TINFileX.firstPointInRow(iRow + 1)).Station Then iRowPrev = iRow
            End If
        Next iRow

        For iTri = TINFileX.firstTriInRow(iRowPrev) To TINFileX.firstTriInRow(iRowPrev + 1) - 1
            ' Containment test: A1, A2 and A3 are the signed areas of the point with each edge.
            ' Their absolute values add up to the triangle's area only when the point lies inside
            ' the triangle or on an edge, which is checked to within 0.1 percent.
            TriArea = Area(TINFileX.Point(TINFileX.Tri(0, iTri)).Easting, TINFileX.Point(TINFileX.Tri(0, iTri)).Northing, TINFileX.Point(TINFileX.Tri(1, iTri)).Easting, TINFileX.Point(TINFileX.Tri(1, iTri)).Northing, _
                     TINFileX.Point(TINFileX.Tri(2, iTri)).Easting, TINFileX.Point(TINFileX.Tri(2, iTri)).Northing)
            A1 = Area(TINFileX.Point(TINFileX.Tri(0, iTri)).Easting, TINFileX.Point(TINFileX.Tri(0, iTri)).Northing, TINFileX.Point(TINFileX.Tri(1, iTri)).Easting, TINFileX.Point(TINFileX.Tri(1, iTri)).Northing, _
                              Coord.Easting, Coord.Northing)
            A2 = Area(TINFileX.Point(TINFileX.Tri(1, iTri)).Easting, TINFileX.Point(TINFileX.Tri(1, iTri)).Northing, TINFileX.Point(TINFileX.Tri(2, iTri)).Easting, TINFileX.Point(TINFileX.Tri(2, iTri)).Northing, _
                              Coord.Easting, Coord.Northing)
            A3 = Area(TINFileX.Point(TINFileX.Tri(2, iTri)).Easting, TINFileX.Point(TINFileX.Tri(2, iTri)).Northing, TINFileX.Point(TINFileX.Tri(0, iTri)).Easting, TINFileX.Point(TINFileX.Tri(0, iTri)).Northing, _
                              Coord.Easting, Coord.Northing)
            If Math.Abs((Math.Abs(TriArea) - Math.Abs(A1) - Math.Abs(A2) - Math.Abs(A3)) / TriArea) < 0.001 Then
                ' Each sub-area weights the vertex opposite it, which is barycentric
                ' interpolation. Example: vertices (0,0), (10,0) and (0,10) with elevations 1, 2
                ' and 3, and point (2,3), give TriArea 50, A1 15, A2 25 and A3 10, so the
                ' elevation is (15*3 + 25*1 + 10*2) / 50 = 1.8. A point on a shared edge passes
                ' the test for both triangles and takes the later triangle's value.
                Coord.Elevation = (A1 * TINFileX.Point(TINFileX.Tri(2, iTri)).Elevation + A2 * TINFileX.Point(TINFileX.Tri(0, iTri)).Elevation + A3 * TINFileX.Point(TINFileX.Tri(1, iTri)).Elevation) / TriArea
            End If
        Next iTri

    End Sub

    ''' <summary>
    ''' Signed shoelace area of a triangle: positive when the vertices run counter-clockwise and
    ''' negative when they run clockwise; (0,0), (10,0), (0,10) gives 50.
    ''' </summary>
    Public Function Area(ByVal X0 As Double, ByVal Y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double

        Area = 0.5 * (X0 * y1 + x1 * y2 + x2 * Y0 - x1 * Y0 - x2 * y1 - X0 * y2)

    End Function

    ''' <summary>
    ''' When JustAnalyze is True, the method skips rebuilding Model.MassDiagram and the CSV file and
    ''' reruns only the keypoint, section and work-segment steps on the stored diagram. Stored
    ''' cumulative volumes stay in the TIN's cubic units; only the CSV output and the section
    ''' quantities are divided by 27.
    ''' </summary>
    Public Sub MassDiagram(ByRef Model As COGOData, ByVal JustAnalyze As Boolean)

        'This sub generates a mass diagram from the cut-fill TIN and writes it
        'to MassDiagram.csv, then:

        'Finds keypoints (crossings, peaks and valleys) in the mass diagram

        'Calculates mass sections, split into short, medium and long haul parts

        'Creates work segments for the mass sections and orders the work segments
        'by begin station

        'While Generating Mass Diagram, Store StationUpdates in MassDiagram() Array:
        Dim Area0 As Double

        Dim i0 As Long
        Dim Vol1 As Double
        Dim Vol2 As Double
        Dim Vol3 As Double
        Dim A1 As Double
        Dim A2 As Double
        Dim A3 As Double
        Dim B1 As Double
        Dim B2 As Double

        Dim iLastKey As Long
        Dim iNextKey As Long
        Dim iSmallestStation As Long
        Dim iRock As Long
        Dim iStation As Long
        Dim iTinRow As Long
        Dim iTinRowPrev As Long
        Dim iTri As Long
        Dim iTempM As Long

        Dim iPlusStart As Long
        Dim LastPlus As Double
        Dim SplitPlus As Double

        Dim iSplitKeySta As Long

        Dim SplitSegVolume As Double
        Dim CrossedTriangle() As Point3D
        Dim Survived As Boolean
        Dim Station0 As Double

        Dim TempMass() As Double
        Dim SurviveKey() As Double
        Dim TempKey() As Double
        Dim SortStation() As Double

        ' A scratch triangle reused for every TriVolArea call.
        ReDim CrossedTriangle(2)

        If Not JustAnalyze Then

            ReDim Model.MassDiagram(Model.CutFillTIN.numRow)

            'Store UStation values (corrected station values - previous stationupdates not assessed) as array structure

            Dim fs As New FileStream("C:\ExpertSystem\MassDiagram.csv", FileMode.Create, FileAccess.Write, FileShare.None)
            ' FileMode.Create replaces any earlier diagram file, and the writer is closed after
            ' the last row has been written.
            Dim m_Streamwriter As New StreamWriter(fs)
            For iTinRow = 0 To Model.CutFillTIN.numRow - 1 'assess each row of model
                ' Each TIN row is one cross-section, and the station of its first point stands for
                ' the whole row.
                Model.MassDiagram(iTinRow).Station = Model.CutFillTIN.Point(Model.CutFillTIN.firstPointInRow(iTinRow)).Station

                Dim Found As Boolean = False

                ' UStation applies the station equation of the segment that contains the row's
                ' station, searching first only segments whose stations increase, so later steps
                ' work on one continuous stationing. Example: a StationUpdate segment with
                ' OldStation 1500 and NewStation 1450 turns a row station of 1600 into 1550.
                iStation = 0 'assess each segment of horizontal alignment until stationupdate intersection found
                Do
                    If Model.HSegment(iStation).Station < Model.HSegment(iStation + 1).Station Then
                        If Model.MassDiagram(iTinRow).Station >= Model.HSegment(iStation).Station And Model.MassDiagram(iTinRow).Station < Model.HSegment(iStation + 1).Station Then
                            Found = True
                            If Model.HSegment(iStation).StationUpdate Then
                                Model.MassDiagram(iTinRow).UStation = Model.MassDiagram(iTinRow).Station + Model.HSegment(iStation).NewStation - Model.HSegment(iStation).OldStation
                            Else
                                Model.MassDiagram(iTinRow).UStation = Model.MassDiagram(iTinRow).Station
                            End If
                        End If
                    End If
                    iStation = iStation + 1
                Loop Until iStation >= Model.numHSegment Or Found
                If Not Found Then 'special negative curve condition whereby station order is reversed
                    iStation = 0
                    Do
                        ' This fallback tries segments whose stations decrease, matching stations
                        ' at or beyond the segment start or below the next station. After the
                        ' first row, a shifted value beyond Model.LastStation or below the first
                        ' row's UStation falls back to the raw station.
                        If Model.HSegment(iStation).Station > Model.HSegment(iStation + 1).Station Then
                            If Model.MassDiagram(iTinRow).Station >= Model.HSegment(iStation).Station Or Model.MassDiagram(iTinRow).Station < Model.HSegment(iStation + 1).Station Then
                                Found = True
                                If Model.HSegment(iStation).StationUpdate Then 'the hard part: if update point has come about already, skip...
                                    Model.MassDiagram(iTinRow).UStation = Model.MassDiagram(iTinRow).Station + Model.HSegment(iStation).NewStation - Model.HSegment(iStation).OldStation
                                    If iTinRow > 0 Then
                                        If Model.MassDiagram(iTinRow).UStation > Model.LastStation Or Model.MassDiagram(iTinRow).UStation < Model.MassDiagram(0).UStation Then Model.MassDiagram(iTinRow).UStation = Model.MassDiagram(iTinRow).Station
                                    End If
                                Else
                                    Model.MassDiagram(iTinRow).UStation = Model.MassDiagram(iTinRow).Station
                                End If
                            End If
                        End If
                        iStation = iStation + 1
                    Loop Until iStation >= Model.numHSegment Or Found
                End If
            Next iTinRow
            ' Row 0 is the origin of the diagram, so every cumulative value starts at zero there.
            Model.MassDiagram(0).CutVolume = 0
            Model.MassDiagram(0).FillVolume = 0
            Model.MassDiagram(0).CutArea = 0
            Model.MassDiagram(0).FillArea = 0
            Model.MassDiagram(0).CummCutV = 0
            Model.MassDiagram(0).CummFillV = 0
            Model.MassDiagram(0).CummVolume = 0
            Model.MassDiagram(0).NetVolume = 0
            Model.MassDiagram(0).CummCutA = 0
            Model.MassDiagram(0).CummFillA = 0
            Model.MassDiagram(0).CummArea = 0

            'Calculate incremental volumes per TIN row:
            m_Streamwriter.WriteLine("Station,Volume,Area")
            m_Streamwriter.WriteLine((Model.MassDiagram(0).UStation) & "," & Model.MassDiagram(0).CummVolume & "," & Model.MassDiagram(0).CummArea)
            ' Row iTinRow collects the triangles of strip iTinRow - 1, so each row's volume is the
            ' earth between it and the previous cross-section.
            For iTinRow = 1 To Model.CutFillTIN.numRow - 1
                Model.MassDiagram(iTinRow).CutVolume = 0
                Model.MassDiagram(iTinRow).FillVolume = 0
                Model.MassDiagram(iTinRow).CutArea = 0
                Model.MassDiagram(iTinRow).FillArea = 0

                For iTri = Model.CutFillTIN.firstTriInRow(iTinRow - 1) To Model.CutFillTIN.firstTriInRow(iTinRow) - 1
                    For i0 = 0 To 2
                        CrossedTriangle(i0).X = Model.CutFillTIN.Point(Model.CutFillTIN.Tri(i0, iTri)).Easting
                        CrossedTriangle(i0).Y = Model.CutFillTIN.Point(Model.CutFillTIN.Tri(i0, iTri)).Northing
                        CrossedTriangle(i0).Z = Model.CutFillTIN.Point(Model.CutFillTIN.Tri(i0, iTri)).Elevation
                    Next i0
                    TriVolArea(CrossedTriangle, Model.MassDiagram(iTinRow).CutVolume, Model.MassDiagram(iTinRow).FillVolume, Model.MassDiagram(iTinRow).CutArea, Model.MassDiagram(iTinRow).FillArea)
                Next iTri

                Model.MassDiagram(iTinRow).CummCutV = Model.MassDiagram(iTinRow - 1).CummCutV + Model.MassDiagram(iTinRow).CutVolume
                Model.MassDiagram(iTinRow).CummFillV = Model.MassDiagram(iTinRow - 1).CummFillV + Model.MassDiagram(iTinRow).FillVolume
                ' Net mass is cut minus fill divided by ExpertSystem.Shrinkage; with cut 1000,
                ' fill 900 and Shrinkage 0.9, the strip balances to 0. A rising CummVolume
                ' therefore means surplus cut, and a falling one means fill demand.
                Model.MassDiagram(iTinRow).NetVolume = Model.MassDiagram(iTinRow).CutVolume - Model.MassDiagram(iTinRow).FillVolume / ExpertSystem.Shrinkage
                Model.MassDiagram(iTinRow).CummVolume = Model.MassDiagram(iTinRow - 1).CummVolume + Model.MassDiagram(iTinRow).NetVolume

                Model.MassDiagram(iTinRow).CummCutA = Model.MassDiagram(iTinRow - 1).CummCutA + Model.MassDiagram(iTinRow).CutArea
                Model.MassDiagram(iTinRow).CummFillA = Model.MassDiagram(iTinRow - 1).CummFillA + Model.MassDiagram(iTinRow).FillArea
                Model.MassDiagram(iTinRow).CummArea = Model.MassDiagram(iTinRow).CummCutA + Model.MassDiagram(iTinRow).CummFillA

                ' The CSV gets cumulative volume divided by 27, while the stored CummVolume stays
                ' in the original units; area is written unchanged.
                m_Streamwriter.WriteLine((Model.MassDiagram(iTinRow).UStation) & "," & Model.MassDiagram(iTinRow).CummVolume / 27 & "," & Model.MassDiagram(iTinRow).CummArea)
            Next iTinRow
            m_Streamwriter.Close()
        End If

        'With mass diagram data calculated, find keypoints:

        ReDim TempMass(100)
        ReDim SurviveKey(100)
        iTempM = 0
        ReDim TempKey(100)
        iTempM = 0
        ' TempMass lists balance-line stations and SurviveKey holds the mass level of each; the
        ' first entry is the diagram start at level 0. Each array holds at most 101 entries, as
        ' does TempKey.
        TempMass(iTempM) = Model.MassDiagram(0).UStation
        SurviveKey(iTempM) = 0
        iTempM = iTempM + 1

        ' Only rows 1 to numRow - 2 are classified, because each test looks at both the previous
        ' and the next row.
        For iTinRow = 1 To Model.CutFillTIN.numRow - 2
            ' When the masses on both sides share a sign, or one is zero, there is no crossing;
            ' negative mass on either side marks the row as being in shortage.
            If Model.MassDiagram(iTinRow).CummVolume * Model.MassDiagram(iTinRow + 1).CummVolume >= 0 Then
                If Model.MassDiagram(iTinRow).CummVolume < 0 Or Model.MassDiagram(iTinRow + 1).CummVolume < 0 Then Model.MassDiagram(iTinRow).Shortage = True
            Else
                Model.MassDiagram(iTinRow).KeyPtType = "Crossing"
                ' The crossing station linearly interpolates the zero: UStation 100 with mass -50
                ' and UStation 200 with mass 150 give (100 * 150 + 200 * 50) / 200 = 125.
                Model.MassDiagram(iTinRow).KeyStation = (Model.MassDiagram(iTinRow).UStation * Math.Abs(Model.MassDiagram(iTinRow + 1).CummVolume) + Model.MassDiagram(iTinRow + 1).UStation * Math.Abs(Model.MassDiagram(iTinRow).CummVolume)) _
                                                       / Math.Abs(Model.MassDiagram(iTinRow + 1).CummVolume - Model.MassDiagram(iTinRow).CummVolume)
                Model.MassDiagram(iTinRow).KeyMass = 0
            End If
            ' Cut marks rows where the diagram rises toward the next row.
            If Model.MassDiagram(iTinRow + 1).CummVolume > Model.MassDiagram(iTinRow).CummVolume Then Model.MassDiagram(iTinRow).Cut = True
            ' An extreme farther from zero is labelled Peak and one nearer zero Valley, so above
            ' zero a local maximum is a Peak, while in a shortage region a local minimum is. A
            ' Peak or Valley label replaces a Crossing label set on the same row.
            If Model.MassDiagram(iTinRow).Shortage Then
                If Model.MassDiagram(iTinRow).CummVolume < Model.MassDiagram(iTinRow - 1).CummVolume And Model.MassDiagram(iTinRow).CummVolume < Model.MassDiagram(iTinRow + 1).CummVolume Then Model.MassDiagram(iTinRow).KeyPtType = "Peak" 'micromasses are monotonocally increasing or decreasing
                If Model.MassDiagram(iTinRow).CummVolume > Model.MassDiagram(iTinRow - 1).CummVolume And Model.MassDiagram(iTinRow).CummVolume > Model.MassDiagram(iTinRow + 1).CummVolume Then Model.MassDiagram(iTinRow).KeyPtType = "Valley"
            Else
                If Model.MassDiagram(iTinRow).CummVolume < Model.MassDiagram(iTinRow - 1).CummVolume And Model.MassDiagram(iTinRow).CummVolume < Model.MassDiagram(iTinRow + 1).CummVolume Then Model.MassDiagram(iTinRow).KeyPtType = "Valley"
                If Model.MassDiagram(iTinRow).CummVolume > Model.MassDiagram(iTinRow - 1).CummVolume And Model.MassDiagram(iTinRow).CummVolume > Model.MassDiagram(iTinRow + 1).CummVolume Then Model.MassDiagram(iTinRow).KeyPtType = "Peak"
            End If
            If Model.MassDiagram(iTinRow).KeyPtType = "Peak" Or Model.MassDiagram(iTinRow).KeyPtType = "Valley" Then
                Vol1 = Model.MassDiagram(iTinRow - 1).CummVolume
                Vol2 = Model.MassDiagram(iTinRow).CummVolume
                Vol3 = Model.MassDiagram(iTinRow + 1).CummVolume
                A1 = Model.MassDiagram(iTinRow - 1).UStation
                A2 = Model.MassDiagram(iTinRow).UStation
                A3 = Model.MassDiagram(iTinRow + 1).UStation
                ' The extreme is refined by fitting V = Vol1 + B1 (a - A1)^2 + B2 (a - A1) through
                ' the row and its two neighbours and taking the vertex at a = A1 - B2 / (2 B1).
                ' Example: stations 0, 10, 20 with masses 0, 10, 0 give B1 = -0.1 and B2 = 2, so
                ' KeyStation is 10 and KeyMass is 10.
                B1 = (Vol3 - Vol1 - (A3 - A1) / (A2 - A1) * (Vol2 - Vol1)) / ((A3 - A1) ^ 2 - (A2 - A1) * (A3 - A1))
                B2 = (Vol3 - Vol1 - B1 * (A3 - A1) ^ 2) / (A3 - A1)
                Model.MassDiagram(iTinRow).KeyStation = A1 - B2 / (2 * B1)
                Model.MassDiagram(iTinRow).KeyMass = Vol1 + B1 * (Model.MassDiagram(iTinRow).KeyStation - A1) ^ 2 + B2 * (Model.MassDiagram(iTinRow).KeyStation - A1)
            End If
            If Model.MassDiagram(iTinRow).KeyPtType = "Valley" Then
                ' For a Valley, ValleySta1 and ValleySta2 are the stations where the diagram
                ' returns to the valley's level before and after it. Each search walks outward to
                ' the first row no farther from zero than KeyMass, then interpolates between that
                ' row and its neighbour.
                SplitSegVolume = Model.MassDiagram(iTinRow).KeyMass
                iTinRowPrev = iTinRow
                Do
                    iTinRowPrev = iTinRowPrev - 1
                Loop While Math.Abs(Model.MassDiagram(iTinRowPrev).CummVolume) > Math.Abs(SplitSegVolume)
                Station0 = (Model.MassDiagram(iTinRowPrev).UStation * Math.Abs(Model.MassDiagram(iTinRowPrev + 1).CummVolume - SplitSegVolume) + Model.MassDiagram(iTinRowPrev + 1).UStation * Math.Abs(Model.MassDiagram(iTinRowPrev).CummVolume - SplitSegVolume)) _
                   / Math.Abs(Model.MassDiagram(iTinRowPrev + 1).CummVolume - Model.MassDiagram(iTinRowPrev).CummVolume)
                Model.MassDiagram(iTinRow).ValleySta1 = Station0
                iTinRowPrev = iTinRow
                Do
                    iTinRowPrev = iTinRowPrev + 1
                Loop While Math.Abs(Model.MassDiagram(iTinRowPrev).CummVolume) > Math.Abs(SplitSegVolume) And iTinRowPrev < Model.CutFillTIN.numRow - 1
                ' If the forward search reaches the last row, ValleySta2 is set one station past
                ' that row, and the entry is then left out of TempMass below.
                If iTinRowPrev < Model.CutFillTIN.numRow - 1 Then
                    Station0 = (Model.MassDiagram(iTinRowPrev).UStation * Math.Abs(Model.MassDiagram(iTinRowPrev - 1).CummVolume - SplitSegVolume) + Model.MassDiagram(iTinRowPrev - 1).UStation * Math.Abs(Model.MassDiagram(iTinRowPrev).CummVolume - SplitSegVolume)) _
                        / Math.Abs(Model.MassDiagram(iTinRowPrev - 1).CummVolume - Model.MassDiagram(iTinRowPrev).CummVolume)
                    Model.MassDiagram(iTinRow).ValleySta2 = Station0
                Else
                    Model.MassDiagram(iTinRow).ValleySta2 = Model.MassDiagram(iTinRowPrev).UStation + 1
                End If
            End If
            ' Crossings enter the balance list at level 0, while a valley adds its own station and
            ' both of its return stations at its KeyMass level.
            If Model.MassDiagram(iTinRow).KeyPtType = "Crossing" Then
                TempMass(iTempM) = Model.MassDiagram(iTinRow).KeyStation
                SurviveKey(iTempM) = 0
                iTempM = iTempM + 1
            End If
            If Model.MassDiagram(iTinRow).KeyPtType = "Valley" Then
                TempMass(iTempM) = Model.MassDiagram(iTinRow).KeyStation
                SurviveKey(iTempM) = Model.MassDiagram(iTinRow).KeyMass
                iTempM = iTempM + 1
                TempMass(iTempM) = Model.MassDiagram(iTinRow).ValleySta1
                SurviveKey(iTempM) = Model.MassDiagram(iTinRow).KeyMass
                iTempM = iTempM + 1
                If Model.MassDiagram(iTinRow).ValleySta2 <= Model.MassDiagram(Model.CutFillTIN.numRow - 1).UStation Then
                    TempMass(iTempM) = Model.MassDiagram(iTinRow).ValleySta2
                    SurviveKey(iTempM) = Model.MassDiagram(iTinRow).KeyMass
                    iTempM = iTempM + 1
                End If
            End If
        Next

        'Order micromasses by station
        For iTinRow = 0 To iTempM - 1
            ' Exchange sort by station that swaps SurviveKey in step, so each level stays with its
            ' station; Area0 serves only as a swap temporary here.
            For iStation = iTinRow + 1 To iTempM - 1
                If TempMass(iTinRow) > TempMass(iStation) Then
                    Area0 = TempMass(iTinRow)
                    TempMass(iTinRow) = TempMass(iStation)
                    TempMass(iStation) = Area0
                    Area0 = SurviveKey(iTinRow)
                    SurviveKey(iTinRow) = SurviveKey(iStation)
                    SurviveKey(iStation) = Area0
                End If
            Next
        Next

        ' Peak pass: each Peak becomes one mass section between the two balance-list stations
        ' around its key station. Its quantity is the peak's height above the left station's
        ' level, and its average haul is 0.6 times the section length.
        iLastKey = 0
        ReDim Model.MassSection(100)
        For iTinRow = 0 To Model.CutFillTIN.numRow - 2
            If Model.MassDiagram(iTinRow).KeyPtType = "Peak" Then 'Set main values for micromass
                Model.MassSection(iLastKey).Type = "Peak"
                For iStation = 0 To iTempM - 2
                    If Model.MassDiagram(iTinRow).KeyStation > TempMass(iStation) And Model.MassDiagram(iTinRow).KeyStation < TempMass(iStation + 1) Then
                        Model.MassSection(iLastKey).Quantity = Math.Abs(Model.MassDiagram(iTinRow).KeyMass - SurviveKey(iStation))
                        Model.MassSection(iLastKey).Sta1 = TempMass(iStation)
                        Model.MassSection(iLastKey).Sta2 = TempMass(iStation + 1)
                        Model.MassSection(iLastKey).AveHaulDist = (Model.MassSection(iLastKey).Sta2 - Model.MassSection(iLastKey).Sta1) * 0.6

                        'Separate short and long sections from medium sections (short, medium and long lenth sections
                        'have different filling times in the masshaul)
                        Model.MassSection(iLastKey).ShortBroken = False
                        ' Sections no longer than SMThreshold are entirely short haul. Longer ones
                        ' are split by level: FindStaAtDist lowers a level from the peak until the
                        ' diagram's width at that level reaches SMThreshold, the material above
                        ' that level is short haul, and its two stations become the inner bounds
                        ' of the medium part.
                        If Model.MassSection(iLastKey).Sta2 - Model.MassSection(iLastKey).Sta1 <= Model.SMThreshold Then 'Section no longer than SMThreshold
                            Model.MassSection(iLastKey).ShortQuantity = Model.MassSection(iLastKey).Quantity
                            Model.MassSection(iLastKey).ShortAHD = Model.MassSection(iLastKey).AveHaulDist
                            Model.MassSection(iLastKey).ShortSta1 = Model.MassSection(iLastKey).Sta1
                            Model.MassSection(iLastKey).ShortSta4 = Model.MassSection(iLastKey).Sta2
                        Else
                            SplitSegVolume = Model.MassDiagram(iTinRow).KeyMass
                            ' The split starts from whichever is nearer zero: the fitted KeyMass
                            ' or the row's own mass.
                            If Math.Abs(Model.MassDiagram(iTinRow).CummVolume) < Math.Abs(SplitSegVolume) Then SplitSegVolume = Model.MassDiagram(iTinRow).CummVolume
                            FindStaAtDist(Model, iTinRow, SplitSegVolume, Model.SMThreshold, Model.MassSection(iLastKey).ShortSta1, Model.MassSection(iLastKey).ShortSta4)
                            Model.MassSection(iLastKey).ShortQuantity = Math.Abs(Model.MassDiagram(iTinRow).KeyMass - SplitSegVolume)
                            Model.MassSection(iLastKey).ShortAHD = Model.SMThreshold * 0.6
                            Model.MassSection(iLastKey).MediumSta2 = Model.MassSection(iLastKey).ShortSta1
                            Model.MassSection(iLastKey).MediumSta3 = Model.MassSection(iLastKey).ShortSta4
                            ' Up to MLThreshold, the remainder is medium haul. Beyond it, a second
                            ' split at MLThreshold width separates medium from long, and BrokenAHD
                            ' gives each band an average haul from its outer and inner station
                            ' pairs.
                            If Model.MassSection(iLastKey).Sta2 - Model.MassSection(iLastKey).Sta1 <= Model.MLThreshold Then 'Section no longer than MLThreshold
                                Model.MassSection(iLastKey).MediumQuantity = Model.MassSection(iLastKey).Quantity - Model.MassSection(iLastKey).ShortQuantity
                                Model.MassSection(iLastKey).MediumSta1 = Model.MassSection(iLastKey).Sta1
                                Model.MassSection(iLastKey).MediumSta4 = Model.MassSection(iLastKey).Sta2
                            Else
                                SplitSegVolume = Model.MassDiagram(iTinRow).KeyMass - Math.Sign(Model.MassDiagram(iTinRow).KeyMass) * Model.MassSection(iLastKey).ShortQuantity
                                FindStaAtDist(Model, iTinRow, SplitSegVolume, Model.MLThreshold, Model.MassSection(iLastKey).MediumSta1, Model.MassSection(iLastKey).MediumSta4)
                                Model.MassSection(iLastKey).MediumQuantity = Math.Abs(Model.MassDiagram(iTinRow).KeyMass - Math.Sign(Model.MassDiagram(iTinRow).KeyMass) * Model.MassSection(iLastKey).ShortQuantity - SplitSegVolume)
                                Model.MassSection(iLastKey).LongSta2 = Model.MassSection(iLastKey).MediumSta1
                                Model.MassSection(iLastKey).LongSta3 = Model.MassSection(iLastKey).MediumSta4
                                Model.MassSection(iLastKey).LongQuantity = Model.MassSection(iLastKey).Quantity - Model.MassSection(iLastKey).ShortQuantity - Model.MassSection(iLastKey).MediumQuantity
                                Model.MassSection(iLastKey).LongSta1 = Model.MassSection(iLastKey).Sta1
                                Model.MassSection(iLastKey).LongSta4 = Model.MassSection(iLastKey).Sta2
                                Model.MassSection(iLastKey).LongAHD = BrokenAHD(Model, Model.MassSection(iLastKey).LongSta1, Model.MassSection(iLastKey).LongSta2, Model.MassSection(iLastKey).LongSta3, Model.MassSection(iLastKey).LongSta4)
                            End If
                            Model.MassSection(iLastKey).MediumAHD = BrokenAHD(Model, Model.MassSection(iLastKey).MediumSta1, Model.MassSection(iLastKey).MediumSta2, Model.MassSection(iLastKey).MediumSta3, Model.MassSection(iLastKey).MediumSta4)
                        End If
                    End If
                Next
                'Convert units in cubic yards:
                Model.MassSection(iLastKey).Quantity = Model.MassSection(iLastKey).Quantity / 27
                Model.MassSection(iLastKey).ShortQuantity = Model.MassSection(iLastKey).ShortQuantity / 27
                Model.MassSection(iLastKey).MediumQuantity = Model.MassSection(iLastKey).MediumQuantity / 27
                Model.MassSection(iLastKey).LongQuantity = Model.MassSection(iLastKey).LongQuantity / 27
                iLastKey = iLastKey + 1
            End If
        Next

        ' Second pass over the sorted balance list: each non-zero level met for the first time
        ' (TempKey records the levels already handled) opens a section from the previous entry to
        ' this one, with quantity equal to the drop from the previous entry's level.
        iNextKey = 0
        LastPlus = 0
        For iStation = 0 To iTempM - 1
            If SurviveKey(iStation) <> 0 Then
                Survived = False
                For iRock = 0 To iNextKey - 1
                    If SurviveKey(iStation) = TempKey(iRock) Then Survived = True
                Next iRock
                If Not Survived Then
                    SplitPlus = 0
                    Model.MassSection(iLastKey).Type = "Broken"
                    LastPlus = SurviveKey(iStation - 1)
                    Model.MassSection(iLastKey).Quantity = Math.Abs(SurviveKey(iStation) - LastPlus)
                    Model.MassSection(iLastKey).Sta1 = TempMass(iStation - 1)
                    Model.MassSection(iLastKey).Sta2 = TempMass(iStation)
                    ' The scan looks ahead for an entry where the same level recurs and is
                    ' followed by the previous level; that pair closes the section and supplies
                    ' Sta3 and Sta4. SplitPlus records the first later station at this level.
                    iPlusStart = iStation + 1
                    Do
                        If SplitPlus = 0 And SurviveKey(iPlusStart) = SurviveKey(iStation) Then
                            SplitPlus = TempMass(iPlusStart)
                        End If
                        iPlusStart = iPlusStart + 1
                    Loop While (SurviveKey(iPlusStart) <> SurviveKey(iStation) Or SurviveKey(iPlusStart + 1) <> LastPlus) And iPlusStart < iTempM
                    ' If the closing pair is found, the section is Broken: material moves across
                    ' the gap from Sta2 to Sta3, and iSplitKeySta below is the valley row found
                    ' around SplitPlus. Otherwise the level is left unbalanced, and the section
                    ' becomes Borrow when the level is below zero or Waste when it is above.
                    If iPlusStart < iTempM - 1 Then
                        Model.MassSection(iLastKey).Sta3 = TempMass(iPlusStart)
                        Model.MassSection(iLastKey).Sta4 = TempMass(iPlusStart + 1)
                        Model.MassSection(iLastKey).AveHaulDist = BrokenAHD(Model, Model.MassSection(iLastKey).Sta1, Model.MassSection(iLastKey).Sta2, Model.MassSection(iLastKey).Sta3, Model.MassSection(iLastKey).Sta4)
                        For iTinRow = 0 To Model.CutFillTIN.numRow - 2
                            If Model.MassDiagram(iTinRow).UStation < SplitPlus And Model.MassDiagram(iTinRow + 1).UStation > SplitPlus Then
                                If Model.MassDiagram(iTinRow).KeyPtType = "Valley" Then iSplitKeySta = iTinRow
                                If Model.MassDiagram(iTinRow + 1).KeyPtType = "Valley" Then iSplitKeySta = iTinRow + 1
                            End If
                        Next iTinRow
                        ' The gap between Sta2 and Sta3 decides the haul class. When the gap is
                        ' shorter than SMThreshold, ShortBroken keeps the short part as two
                        ' pieces, and the whole span from Sta1 to Sta4 decides whether
                        ' FindStaAtDist splits are still needed, as in the Peak pass.
                        If Model.MassSection(iLastKey).Sta3 - Model.MassSection(iLastKey).Sta2 < Model.SMThreshold Then
                            Model.MassSection(iLastKey).ShortBroken = True
                            Model.MassSection(iLastKey).ShortSta2 = Model.MassSection(iLastKey).Sta2
                            Model.MassSection(iLastKey).ShortSta3 = Model.MassSection(iLastKey).Sta3
                            If Model.MassSection(iLastKey).Sta4 - Model.MassSection(iLastKey).Sta1 < Model.SMThreshold Then
                                Model.MassSection(iLastKey).ShortQuantity = Model.MassSection(iLastKey).Quantity
                                Model.MassSection(iLastKey).ShortSta1 = Model.MassSection(iLastKey).Sta1
                                Model.MassSection(iLastKey).ShortSta4 = Model.MassSection(iLastKey).Sta4
                            Else
                                SplitSegVolume = Model.MassDiagram(iSplitKeySta).KeyMass
                                FindStaAtDist(Model, iSplitKeySta, SplitSegVolume, Model.SMThreshold, Model.MassSection(iLastKey).ShortSta1, Model.MassSection(iLastKey).ShortSta4)
                                Model.MassSection(iLastKey).ShortQuantity = Math.Abs(Model.MassDiagram(iSplitKeySta).KeyMass - SplitSegVolume)
                                Model.MassSection(iLastKey).MediumSta2 = Model.MassSection(iLastKey).ShortSta1
                                Model.MassSection(iLastKey).MediumSta3 = Model.MassSection(iLastKey).ShortSta4
                                If Model.MassSection(iLastKey).Sta4 - Model.MassSection(iLastKey).Sta1 < Model.MLThreshold Then
                                    Model.MassSection(iLastKey).MediumQuantity = Model.MassSection(iLastKey).Quantity - Model.MassSection(iLastKey).ShortQuantity
                                    Model.MassSection(iLastKey).MediumSta1 = Model.MassSection(iLastKey).Sta1
                                    Model.MassSection(iLastKey).MediumSta4 = Model.MassSection(iLastKey).Sta4
                                Else
                                    SplitSegVolume = Model.MassDiagram(iSplitKeySta).KeyMass - Model.MassSection(iLastKey).ShortQuantity
                                    FindStaAtDist(Model, iSplitKeySta, SplitSegVolume, Model.MLThreshold, Model.MassSection(iLastKey).MediumSta1, Model.MassSection(iLastKey).MediumSta4)
                                    Model.MassSection(iLastKey).MediumQuantity = Math.Abs(Model.MassDiagram(iSplitKeySta).KeyMass - Model.MassSection(iLastKey).ShortQuantity - SplitSegVolume)
                                    Model.MassSection(iLastKey).LongSta2 = Model.MassSection(iLastKey).MediumSta1
                                    Model.MassSection(iLastKey).LongSta3 = Model.MassSection(iLastKey).MediumSta4
                                    Model.MassSection(iLastKey).LongQuantity = Model.MassSection(iLastKey).Quantity - Model.MassSection(iLastKey).ShortQuantity - Model.MassSection(iLastKey).MediumQuantity
                                    Model.MassSection(iLastKey).LongSta1 = Model.MassSection(iLastKey).Sta1
                                    Model.MassSection(iLastKey).LongSta4 = Model.MassSection(iLastKey).Sta4
                                    Model.MassSection(iLastKey).LongAHD = BrokenAHD(Model, Model.MassSection(iLastKey).LongSta1, Model.MassSection(iLastKey).LongSta2, Model.MassSection(iLastKey).LongSta3, Model.MassSection(iLastKey).LongSta4)
                                End If
                                Model.MassSection(iLastKey).MediumAHD = BrokenAHD(Model, Model.MassSection(iLastKey).MediumSta1, Model.MassSection(iLastKey).MediumSta2, Model.MassSection(iLastKey).MediumSta3, Model.MassSection(iLastKey).MediumSta4)
                            End If
                            Model.MassSection(iLastKey).ShortAHD = BrokenAHD(Model, Model.MassSection(iLastKey).ShortSta1, Model.MassSection(iLastKey).ShortSta2, Model.MassSection(iLastKey).ShortSta3, Model.MassSection(iLastKey).ShortSta4)
                        Else 'No short section - need to find out if there are medium and long sections
                            Model.MassSection(iLastKey).ShortBroken = False
                            If Model.MassSection(iLastKey).Sta3 - Model.MassSection(iLastKey).Sta2 < Model.MLThreshold Then
                                Model.MassSection(iLastKey).MediumSta2 = Model.MassSection(iLastKey).Sta2
                                Model.MassSection(iLastKey).MediumSta3 = Model.MassSection(iLastKey).Sta3
                                If Model.MassSection(iLastKey).Sta4 - Model.MassSection(iLastKey).Sta1 < Model.MLThreshold Then
                                    Model.MassSection(iLastKey).MediumQuantity = Model.MassSection(iLastKey).Quantity
                                    Model.MassSection(iLastKey).MediumSta1 = Model.MassSection(iLastKey).Sta1
                                    Model.MassSection(iLastKey).MediumSta4 = Model.MassSection(iLastKey).Sta4
                                Else
                                    SplitSegVolume = Model.MassDiagram(iSplitKeySta).KeyMass
                                    FindStaAtDist(Model, iSplitKeySta, SplitSegVolume, Model.MLThreshold, Model.MassSection(iLastKey).MediumSta1, Model.MassSection(iLastKey).MediumSta4)
                                    Model.MassSection(iLastKey).MediumQuantity = Math.Abs(Model.MassDiagram(iSplitKeySta).KeyMass - SplitSegVolume)
                                    Model.MassSection(iLastKey).LongSta2 = Model.MassSection(iLastKey).MediumSta1
                                    Model.MassSection(iLastKey).LongSta3 = Model.MassSection(iLastKey).MediumSta4
                                    Model.MassSection(iLastKey).LongQuantity = Model.MassSection(iLastKey).Quantity - Model.MassSection(iLastKey).MediumQuantity
                                    Model.MassSection(iLastKey).LongSta1 = Model.MassSection(iLastKey).Sta1
                                    Model.MassSection(iLastKey).LongSta4 = Model.MassSection(iLastKey).Sta4
                                    Model.MassSection(iLastKey).LongAHD = BrokenAHD(Model, Model.MassSection(iLastKey).LongSta1, Model.MassSection(iLastKey).LongSta2, Model.MassSection(iLastKey).LongSta3, Model.MassSection(iLastKey).LongSta4)
                                End If
                                Model.MassSection(iLastKey).MediumAHD = BrokenAHD(Model, Model.MassSection(iLastKey).MediumSta1, Model.MassSection(iLastKey).MediumSta2, Model.MassSection(iLastKey).MediumSta3, Model.MassSection(iLastKey).MediumSta4)
                            Else
                                ' A gap of MLThreshold or more makes everything long haul, using
                                ' the BrokenAHD already computed for the full section.
                                Model.MassSection(iLastKey).LongSta2 = Model.MassSection(iLastKey).Sta2
                                Model.MassSection(iLastKey).LongSta3 = Model.MassSection(iLastKey).Sta3
                                Model.MassSection(iLastKey).LongQuantity = Model.MassSection(iLastKey).Quantity
                                Model.MassSection(iLastKey).LongSta1 = Model.MassSection(iLastKey).Sta1
                                Model.MassSection(iLastKey).LongSta4 = Model.MassSection(iLastKey).Sta4
                                Model.MassSection(iLastKey).LongAHD = Model.MassSection(iLastKey).AveHaulDist
                            End If
                        End If
                    Else
                        If SurviveKey(iStation) < 0 Then
                            Model.MassSection(iLastKey).Type = "Borrow"
                        End If
                        If SurviveKey(iStation) > 0 Then
                            Model.MassSection(iLastKey).Type = "Waste"
                        End If
                    End If
                    'Convert units in cubic yards:
                    Model.MassSection(iLastKey).Quantity = Model.MassSection(iLastKey).Quantity / 27
                    Model.MassSection(iLastKey).ShortQuantity = Model.MassSection(iLastKey).ShortQuantity / 27
                    Model.MassSection(iLastKey).MediumQuantity = Model.MassSection(iLastKey).MediumQuantity / 27
                    Model.MassSection(iLastKey).LongQuantity = Model.MassSection(iLastKey).LongQuantity / 27
                    iLastKey = iLastKey + 1
                    TempKey(iNextKey) = SurviveKey(iStation)
                    iNextKey = iNextKey + 1
                End If
            End If
        Next
        ' The remainder after the last balance entry closes the diagram: a negative final mass
        ' makes a Borrow section and any other a Waste section, with quantity equal to the
        ' difference from the last entry's level divided by 27.
        If Model.MassDiagram(Model.CutFillTIN.numRow - 1).CummVolume < 0 Then
            Model.MassSection(iLastKey).Type = "Borrow"
            Model.MassSection(iLastKey).Quantity = -(Model.MassDiagram(Model.CutFillTIN.numRow - 1).CummVolume - SurviveKey(iTempM - 1)) / 27
        Else
            Model.MassSection(iLastKey).Type = "Waste"
            Model.MassSection(iLastKey).Quantity = (Model.MassDiagram(Model.CutFillTIN.numRow - 1).CummVolume - SurviveKey(iTempM - 1)) / 27
        End If
        Model.MassSection(iLastKey).Sta1 = TempMass(iTempM - 1)
        Model.MassSection(iLastKey).Sta2 = Model.MassDiagram(Model.CutFillTIN.numRow - 1).UStation
        iLastKey = iLastKey + 1
        ' numMassSection includes this closing section; MassSection holds at most 101 entries.
        Model.numMassSection = iLastKey

        'Insert mass diagram work segments into WSeg array
        ReDim Model.WSeg(200)
        ' WSeg holds up to 201 work segments, each tagged with its section number. A short part
        ' gives one segment (0Short), or two when ShortBroken (1Short and 2Short); medium and long
        ' parts always give two, covering their outer bands Sta1 to Sta2 and Sta3 to Sta4.
        Model.numWSeg = 0 'Start with no work segments
        For iTinRow = 0 To Model.numMassSection - 1
            If Model.MassSection(iTinRow).ShortQuantity > 0 Then
                Model.WSeg(Model.numWSeg).BeginStation = Model.MassSection(iTinRow).ShortSta1
                If Model.MassSection(iTinRow).ShortBroken Then
                    Model.WSeg(Model.numWSeg).EndStation = Model.MassSection(iTinRow).ShortSta2
                    Model.WSeg(Model.numWSeg).BSectNum = iTinRow
                    Model.WSeg(Model.numWSeg).SML = "1Short"
                    Model.numWSeg = Model.numWSeg + 1
                    Model.WSeg(Model.numWSeg).BeginStation = Model.MassSection(iTinRow).ShortSta3
                    Model.WSeg(Model.numWSeg).EndStation = Model.MassSection(iTinRow).ShortSta4
                    Model.WSeg(Model.numWSeg).BSectNum = iTinRow
                    Model.WSeg(Model.numWSeg).SML = "2Short"
                    Model.numWSeg = Model.numWSeg + 1
                Else
                    Model.WSeg(Model.numWSeg).EndStation = Model.MassSection(iTinRow).ShortSta4
                    Model.WSeg(Model.numWSeg).BSectNum = iTinRow
                    Model.WSeg(Model.numWSeg).SML = "0Short"
                    Model.numWSeg = Model.numWSeg + 1
                End If
            End If
            If Model.MassSection(iTinRow).MediumQuantity > 0 Then
                Model.WSeg(Model.numWSeg).BeginStation = Model.MassSection(iTinRow).MediumSta1
                Model.WSeg(Model.numWSeg).EndStation = Model.MassSection(iTinRow).MediumSta2
                Model.WSeg(Model.numWSeg).BSectNum = iTinRow
                Model.WSeg(Model.numWSeg).SML = "1Medium"
                Model.numWSeg = Model.numWSeg + 1
                Model.WSeg(Model.numWSeg).BeginStation = Model.MassSection(iTinRow).MediumSta3
                Model.WSeg(Model.numWSeg).EndStation = Model.MassSection(iTinRow).MediumSta4
                Model.WSeg(Model.numWSeg).BSectNum = iTinRow
                Model.WSeg(Model.numWSeg).SML = "2Medium"
                Model.numWSeg = Model.numWSeg + 1
            End If
            If Model.MassSection(iTinRow).LongQuantity > 0 Then
                Model.WSeg(Model.numWSeg).BeginStation = Model.MassSection(iTinRow).LongSta1
                Model.WSeg(Model.numWSeg).EndStation = Model.MassSection(iTinRow).LongSta2
                Model.WSeg(Model.numWSeg).BSectNum = iTinRow
                Model.WSeg(Model.numWSeg).SML = "1Long"
                Model.numWSeg = Model.numWSeg + 1
                Model.WSeg(Model.numWSeg).BeginStation = Model.MassSection(iTinRow).LongSta3
                Model.WSeg(Model.numWSeg).EndStation = Model.MassSection(iTinRow).LongSta4
                Model.WSeg(Model.numWSeg).BSectNum = iTinRow
                Model.WSeg(Model.numWSeg).SML = "2Long"
                Model.numWSeg = Model.numWSeg + 1
            End If
        Next iTinRow

        'Sort work segments by beginstation:
        ReDim Model.WSOrder(Model.numWSeg - 1)
        ' WSOrder(k) ends up as the index of the k-th segment by BeginStation, and invWSOrder maps
        ' back: begin stations 300, 100, 200 give WSOrder 1, 2, 0 and invWSOrder 2, 0, 1. With no
        ' segments, both arrays are empty.
        ReDim SortStation(Model.numWSeg - 1)
        For iStation = 0 To Model.numWSeg - 1
            Model.WSOrder(iStation) = iStation
            SortStation(iStation) = Model.WSeg(iStation).BeginStation

        Next iStation
        For iStation = 0 To Model.numWSeg - 1
            For iTinRow = iStation + 1 To Model.numWSeg - 1
                ' SortStation is swapped together with WSOrder, so later comparisons see the
                ' station values that have already been moved.
                If SortStation(iStation) > SortStation(iTinRow) Then
                    iSmallestStation = Model.WSOrder(iStation)
                    Model.WSOrder(iStation) = Model.WSOrder(iTinRow)
                    Model.WSOrder(iTinRow) = iSmallestStation
                    Area0 = SortStation(iStation)
                    SortStation(iStation) = SortStation(iTinRow)
                    SortStation(iTinRow) = Area0
                End If
            Next iTinRow
        Next iStation
        ReDim Model.invWSOrder(Model.numWSeg - 1)
        For iStation = 0 To Model.numWSeg - 1
            Model.invWSOrder(Model.WSOrder(iStation)) = iStation
        Next iStation

    End Sub

    ''' <summary>
    ''' Adds one triangle's cut and fill plan areas and volumes to running totals passed by
    ''' reference, so callers must zero them before a batch. Z is the cut-fill depth, fill when
    ''' positive and cut when negative, and CutVolume is accumulated as a positive amount.
    ''' </summary>
    Public Sub TriVolArea(ByVal Points() As Point3D, ByRef CutVolume As Double, ByRef FillVolume As Double, _
    ByRef CutArea As Double, ByRef FillArea As Double)

        'Find cut and fill volume for one triangle start and end points of work segment

        Dim Inside As Boolean
        Dim L0 As Double 'portion area of triangle
        Dim L1 As Double
        Dim ZeroPts(1) As Point3D
        Dim HighZPt As Integer
        Dim MidZPt As Integer
        Dim LowZPt As Integer

        '    Point 0.2        Z=+2        Z>0 -> Fill: A+,V+
        '       0          2\5/          Z<0 -> Cut: A+,V+
        '      / \          \ /
        '     /   \       4--6---0 Z=0   If two points zero> y= mx+b,
        '   1/_____\3      3\ /            m=(0-z0)/(z1-z0), so m(x-z0)=x,
        '       |             1 Z=-2      and y = mx+m(x-z0)+z0 for x,y
        '       |                       between z0 and z1
        '    __\|/__
        ' Point 1.-2

        Inside = False

        ' Section Inside Foundation Boundary:
        If Points(0).Z >= 0 And Points(1).Z >= 0 And Points(2).Z >= 0 Then
            ' A triangle lying entirely on one side is a prism: area times mean depth, so depths
            ' 2, 4 and 6 over 10 square units add 40 to fill. L1 keeps Area's sign, so the vertex
            ' order decides the sign of what is added. A triangle with all depths zero passes both
            ' tests and adds its area to both totals with no volume.
            L1 = Area(Points(0).X, Points(0).Y, Points(1).X, Points(1).Y, _
            Points(2).X, Points(2).Y)
            FillArea = FillArea + L1
            FillVolume = FillVolume + L1 * (Points(0).Z + Points(1).Z + Points(2).Z) / 3
            Inside = True
        End If
        If Points(0).Z <= 0 And Points(1).Z <= 0 And Points(2).Z <= 0 Then
            L1 = Area(Points(0).X, Points(0).Y, Points(1).X, Points(1).Y, _
            Points(2).X, Points(2).Y)
            CutArea = CutArea + L1
            CutVolume = CutVolume - L1 * (Points(0).Z + Points(1).Z + Points(2).Z) / 3
            Inside = True
        End If

        ' Find inside area between boundary:
        If Not Inside Then
            ' For mixed signs, the two vertices that share a sign become HighZPt and MidZPt, and
            ' the lone vertex becomes LowZPt, whatever its sign.
            If (Points(0).Z * Points(1).Z > 0) Then 'Triangle sides 0, 1 inside boundary
                HighZPt = 0
                MidZPt = 1
                LowZPt = 2
            End If
            If (Points(1).Z * Points(2).Z > 0) Then 'Triangle sides 1, 2 inside boundary
                HighZPt = 1
                MidZPt = 2
                LowZPt = 0
            End If
            If (Points(2).Z * Points(0).Z > 0) Then 'Triangle sides 2, 0 inside boundary
                HighZPt = 2
                MidZPt = 0
                LowZPt = 1
            End If
            ' L0 is the fraction along each edge, from a paired vertex toward the lone one, where
            ' depth reaches zero; depths 2 and -2 meet halfway, at 0.5.
            L0 = Points(HighZPt).Z / (Points(HighZPt).Z - Points(LowZPt).Z)
            ZeroPts(0).X = Points(HighZPt).X * (1 - L0) + Points(LowZPt).X * L0
            ZeroPts(0).Y = Points(HighZPt).Y * (1 - L0) + Points(LowZPt).Y * L0
            L0 = Points(MidZPt).Z / (Points(MidZPt).Z - Points(LowZPt).Z)
            ZeroPts(1).X = Points(MidZPt).X * (1 - L0) + Points(LowZPt).X * L0
            ZeroPts(1).Y = Points(MidZPt).Y * (1 - L0) + Points(LowZPt).Y * L0

            ' Area of Part of Triangle Inside Boundary
            L0 = Area(Points(LowZPt).X, Points(LowZPt).Y, ZeroPts(0).X, ZeroPts(0).Y, _
            ZeroPts(1).X, ZeroPts(1).Y)
            ' Area of Part of Triangle Outside Boundary
            L1 = Area(Points(0).X, Points(0).Y, Points(1).X, Points(1).Y, _
            Points(2).X, Points(2).Y) - L0
            ' Find volume of area in each section depending on cut-fill depth
            ' If lowzpt depth negative:
            If Points(LowZPt).Z < 0 Then
                ' The small triangle around the lone vertex is a pyramid with depths 0, 0 and z,
                ' so its volume is area times z / 3. The remaining four-sided part uses area times
                ' (zHigh + zMid) / 4, the mean of its corner depths zHigh, zMid, 0 and 0.
                CutArea = CutArea + L0
                CutVolume = CutVolume - L0 * Points(LowZPt).Z / 3
                FillArea = FillArea + L1
                FillVolume = FillVolume + L1 * (Points(HighZPt).Z + Points(MidZPt).Z) / 4
            Else ' LowZPt Is Positive Here
                ' Mirror case: the lone vertex is in fill and the two paired vertices are in cut.
                FillArea = FillArea + L0
                FillVolume = FillVolume + L0 * Points(LowZPt).Z / 3
                CutArea = CutArea + L1
                CutVolume = CutVolume - L1 * (Points(HighZPt).Z + Points(MidZPt).Z) / 4
            End If
        End If

    End Sub


    ''' <summary>
    ''' Average haul for a section split by a gap: the full gap Sta3 - Sta2 plus 0.55 times the
    ''' combined width of the two outer bands; stations 100, 200, 500, 650 give 300 + 0.55 * 250 =
    ''' 437.5.
    ''' </summary>
    Public Function BrokenAHD(ByVal Model As COGOData, ByVal Sta1 As Double, ByVal Sta2 As Double, ByVal Sta3 As Double, ByVal Sta4 As Double) As Double
        'This is not a perfect function, returns average of:
        'Ave. Haul Dist. of each inside area plus half the Ave. Haul Dist.
        'between each inside area
        BrokenAHD = Sta3 - Sta2 + ((Sta2 - Sta1 + (Sta4 - Sta3)) * 0.55) '0.7 - 0.3 * 0.5
    End Function

    ''' <summary>
    ''' Lowers the level Mass toward zero in steps of 27. At each level it walks back and forward
    ''' from row StartIndex to where the diagram crosses that level, interpolating FirstStation and
    ''' LastStation, and stops once they are at least Distance apart. Mass is passed by reference
    ''' and returns the final level, which callers turn into a quantity. The first step is taken
    ''' before anything is measured.
    ''' </summary>
    Public Sub FindStaAtDist(ByVal Model As COGOData, ByVal StartIndex As Long, ByRef Mass As Double, ByVal Distance As Double, ByRef FirstStation As Double, ByRef LastStation As Double)
        Dim iTinRow As Long
        Dim Area0 As Double

        Do
            Mass = Mass - Math.Sign(Mass) * 27
            iTinRow = StartIndex
            ' Each walk continues while a row's mass lies beyond the level, farther from zero on
            ' the level's side, and stops at the first row that does not.
            Do
                iTinRow = iTinRow - 1
            Loop While (Model.MassDiagram(iTinRow).CummVolume - Mass) * Math.Sign(Mass) > 0 And iTinRow >= 0

            ' The interpolation weights each station by the other row's distance from the level,
            ' so rows with masses 900 and 1100 around a level of 1000 give the midpoint of their
            ' stations.
            Area0 = (Model.MassDiagram(iTinRow).UStation * Math.Abs(Model.MassDiagram(iTinRow + 1).CummVolume - Mass) + Model.MassDiagram(iTinRow + 1).UStation * Math.Abs(Model.MassDiagram(iTinRow).CummVolume - Mass)) _
                    / Math.Abs(Model.MassDiagram(iTinRow + 1).CummVolume - Model.MassDiagram(iTinRow).CummVolume)
            FirstStation = Area0

            iTinRow = StartIndex
            Do
                iTinRow = iTinRow + 1
            Loop While (Model.MassDiagram(iTinRow).CummVolume - Mass) * Math.Sign(Mass) > 0 And iTinRow < Model.CutFillTIN.numRow

            Area0 = (Model.MassDiagram(iTinRow).UStation * Math.Abs(Model.MassDiagram(iTinRow - 1).CummVolume - Mass) + Model.MassDiagram(iTinRow - 1).UStation * Math.Abs(Model.MassDiagram(iTinRow).CummVolume - Mass)) _
                    / Math.Abs(Model.MassDiagram(iTinRow - 1).CummVolume - Model.MassDiagram(iTinRow).CummVolume)
            LastStation = Area0
        Loop While LastStation - FirstStation < Distance
    End Sub

    ''' <summary>
    ''' Copies only these five fields; CopyType performs the full copy of a Types record.
    ''' </summary>
    Public Sub CopyCrew(ByVal FromCrew As Types, ByRef ToCrew As Types)

        ToCrew.ShortName = FromCrew.ShortName
        ToCrew.Name = FromCrew.Name
        ToCrew.Unit = FromCrew.Unit
        ToCrew.Low = FromCrew.Low
        ToCrew.High = FromCrew.High
    End Sub

    ''' <summary>
    ''' Reallocates ToConstr to exactly numItems entries, discarding whatever it held, and copies
    ''' the eight fields of each entry. A numItems of 0 leaves it empty, and FromConstr must hold at
    ''' least numItems entries.
    ''' </summary>
    Public Sub CopyConstraints(ByVal FromConstr() As Constraint, ByRef ToConstr() As Constraint, ByVal numItems As Integer)
        Dim iTempM As Integer

        ReDim ToConstr(numItems - 1)
        For iTempM = 0 To numItems - 1
            ToConstr(iTempM).Type = FromConstr(iTempM).Type
            ToConstr(iTempM).Name = FromConstr(iTempM).Name
            ToConstr(iTempM).FirstDay = FromConstr(iTempM).FirstDay
            ToConstr(iTempM).LastDay = FromConstr(iTempM).LastDay
            ToConstr(iTempM).Activity = FromConstr(iTempM).Activity
            ToConstr(iTempM).ActivityNo = FromConstr(iTempM).ActivityNo
            ToConstr(iTempM).AllYears = FromConstr(iTempM).AllYears
            ToConstr(iTempM).tempNo = FromConstr(iTempM).tempNo
        Next iTempM
    End Sub

    ''' <summary>
    ''' Copies an activity and its temperature record field by field. The resource, input and
    ''' calculation arrays and the MSS and MSF arrays are always reallocated to the source counts.
    ''' Predecessors, WorkableDay and ConstraintType are reallocated only when Redimension is True,
    ''' so with False the target arrays must already be large enough.
    ''' </summary>
    Public Sub CopyTActivity(ByVal FromAct As TActivity, ByRef ToAct As TActivity, ByVal FromTemp As TemperatureData, _
        ByRef ToTemp As TemperatureData, ByVal FromPlanDur As Long, FromPlanDimDur As Long, ByVal Redimension As Boolean)

        Dim iStep As Integer
        Dim iResource As Integer
        Dim iDay As Long
        Dim iPred As Integer
        Dim iMSS As Integer
        Dim iMSF As Integer

        'Copy one activity to another

        ToAct.Name = FromAct.Name
        ToAct.PredString = FromAct.PredString
        ToAct.ShortName = FromAct.ShortName
        ToAct.PseudoNym = FromAct.PseudoNym
        ToAct.CINo = FromAct.CINo
        ToAct.ES = FromAct.ES
        ToAct.EF = FromAct.EF
        ToAct.LS = FromAct.LS
        ToAct.LF = FromAct.LF
        ToAct.TF = FromAct.TF
        ToAct.FF = FromAct.FF
        ToAct.FloatUsed = FromAct.FloatUsed
        ToAct.StartDate = FromAct.StartDate
        ToAct.FinishDate = FromAct.FinishDate
        ToAct.Quantity = FromAct.Quantity
        ToAct.Production = FromAct.Production
        ToAct.LinkSimilar = FromAct.LinkSimilar
        ToAct.RepeatNo = FromAct.RepeatNo
        ToAct.Notes = FromAct.Notes
        ToAct.Units = FromAct.Units
        ToAct.PseudoUnit = FromAct.PseudoUnit
        ToAct.numCoTAs = FromAct.numCoTAs
        ToAct.numCoRepeats = FromAct.numCoRepeats
        ToAct.TemplateActNo = FromAct.TemplateActNo
        ToAct.numCrews = FromAct.numCrews
        ToAct.numInputs = FromAct.numInputs
        ToAct.numCalculations = FromAct.numCalculations
        ToAct.Cost = FromAct.Cost
        ToAct.Price = FromAct.Price
        ' A count of zero makes this ReDim to -1, which leaves an empty array and skips the copy
        ' loop.
        ReDim ToAct.Resource(FromAct.numResource - 1)
        For iResource = 0 To FromAct.numResource - 1
            ToAct.Resource(iResource).Name = FromAct.Resource(iResource).Name
            ToAct.Resource(iResource).numReqd = FromAct.Resource(iResource).numReqd
        Next iResource
        ' The copy keeps its own resource array, filled above, and the count that goes with it.
        ToAct.numResource = FromAct.numResource
        ReDim ToAct.InputValues(FromAct.numInputs - 1)
        For iStep = 0 To FromAct.numInputs - 1
            ToAct.InputValues(iStep) = FromAct.InputValues(iStep)
        Next iStep
        ReDim ToAct.CalculationValues(FromAct.numCalculations - 1)
        For iStep = 0 To FromAct.numCalculations - 1
            ToAct.CalculationValues(iStep) = FromAct.CalculationValues(iStep)
        Next iStep
        ToAct.Duration = FromAct.Duration
        ToAct.Calculated = FromAct.Calculated
        ToAct.Reviewed = FromAct.Reviewed
        ToAct.Critical = FromAct.Critical
        ToAct.numPred = FromAct.numPred
        ' With Redimension False, the existing Predecessors array must already have numPred slots.
        If Redimension Then
            ReDim ToAct.Predecessors(FromAct.numPred - 1)
        End If
        For iPred = 0 To FromAct.numPred - 1
            ToAct.Predecessors(iPred).predActivity = FromAct.Predecessors(iPred).predActivity
            ToAct.Predecessors(iPred).predType = FromAct.Predecessors(iPred).predType
            ToAct.Predecessors(iPred).Lag = FromAct.Predecessors(iPred).Lag
            ToAct.Predecessors(iPred).LagCalendarDays = FromAct.Predecessors(iPred).LagCalendarDays
        Next iPred
        ToAct.PredString = FromAct.PredString
        ' The master's sub-plan and calendar go with it, so a stage keeps them.
        ToAct.Master = FromAct.Master
        ToAct.Master.ActivitySpecificConstraints = FromAct.Master.ActivitySpecificConstraints
        ToAct.MasterActivity = FromAct.MasterActivity
        ToAct.Master.numTemplateActivities = FromAct.Master.numTemplateActivities
        ToAct.Master.numRepeats = FromAct.Master.numRepeats
        ToAct.Master.NeedsUpdate = FromAct.Master.NeedsUpdate
        ToAct.Master.StartDate = FromAct.Master.StartDate
        If Redimension Then
            ' WorkableDay and ConstraintType are sized 0 to FromPlanDimDur, but only entries 0 to
            ' FromPlanDimDur - 1 are copied, so the top entry is not copied.
            ReDim ToAct.WorkableDay(FromPlanDimDur)
            ReDim ToAct.ConstraintType(FromPlanDimDur)
        End If
        For iDay = 0 To FromPlanDimDur - 1
            ToAct.WorkableDay(iDay) = FromAct.WorkableDay(iDay)
            ToAct.ConstraintType(iDay) = FromAct.ConstraintType(iDay)
        Next iDay
        ToAct.numMSStart = FromAct.numMSStart
        ReDim ToAct.MSS(ToAct.numMSStart - 1)
        For iMSS = 0 To ToAct.numMSStart - 1
            ToAct.MSS(iMSS) = FromAct.MSS(iMSS)
        Next iMSS
        ToAct.numMSFinish = FromAct.numMSFinish
        ReDim ToAct.MSF(ToAct.numMSFinish - 1)
        For iMSF = 0 To ToAct.numMSFinish - 1
            ToAct.MSF(iMSF) = FromAct.MSF(iMSF)
        Next iMSF
        ' The temperature record is copied alongside the activity, so a plan's Activity and
        ' Temperatures arrays stay paired by index.
        ToTemp.Activity = FromTemp.Activity
        ToTemp.FirstDay = FromTemp.FirstDay
        ToTemp.LastDay = FromTemp.LastDay
        ToTemp.MinMeanMax = FromTemp.MinMeanMax
        ToTemp.Name = FromTemp.Name
        ToTemp.Probability = FromTemp.Probability
        ToTemp.Temperature = FromTemp.Temperature
        ToTemp.Type = FromTemp.Type
        ToTemp.TypeHT = FromTemp.TypeHT
        ToTemp.MinMeanMaxHT = FromTemp.MinMeanMaxHT
        ToTemp.TemperatureHT = FromTemp.TemperatureHT
        ToTemp.FirstDayHT = FromTemp.FirstDayHT
        ToTemp.LastDayHT = FromTemp.LastDayHT
    End Sub

    ''' <summary>
    ''' Copies a plan's header fields, then copies each activity, paired with the temperature record
    ''' at the same index, through CopyTActivity with Redimension True, so each activity's own
    ''' arrays are always rebuilt. The Redimension argument here controls only whether the plan's
    ''' Activity, Temperatures and Resource arrays are reallocated; with False, they must already
    ''' hold numActivity and numResource entries.
    ''' </summary>
    Public Sub CopyPlan(ByVal FromPlan As ScheduleTemplate, ByRef ToPlan As ScheduleTemplate, ByVal Redimension As Boolean, ByVal Sender As Integer)

        Dim iAct As Integer
        Dim iResource As Integer

        'Copy one plan to another
        ToPlan.hasMaster = FromPlan.hasMaster
        ToPlan.MasterName = FromPlan.MasterName
        ToPlan.MasterShortName = FromPlan.MasterShortName
        ToPlan.MasterLevel = FromPlan.MasterLevel
        ToPlan.MasterActNo = FromPlan.MasterActNo
        ToPlan.Duration = FromPlan.Duration
        ToPlan.DimDuration = FromPlan.DimDuration
        ToPlan.StartDate = FromPlan.StartDate
        ToPlan.FinishDate = FromPlan.FinishDate
        ToPlan.numActivity = FromPlan.numActivity
        ToPlan.numActivityRows = FromPlan.numActivityRows
        ToPlan.numResource = FromPlan.numResource
        ToPlan.ProjectEF = FromPlan.ProjectEF
        ToPlan.ProjectWorkingDays = FromPlan.ProjectWorkingDays
        ToPlan.ProjectCalendarDays = FromPlan.ProjectCalendarDays
        If Redimension Then
            ReDim ToPlan.Activity(FromPlan.numActivity - 1)
            ReDim ToPlan.Temperatures(FromPlan.numActivity - 1)
            ReDim ToPlan.Resource(FromPlan.numResource - 1)
        End If
        For iAct = 0 To FromPlan.numActivity - 1
            CopyTActivity(FromPlan.Activity(iAct), ToPlan.Activity(iAct), FromPlan.Temperatures(iAct), ToPlan.Temperatures(iAct), FromPlan.Duration, FromPlan.DimDuration, True)
        Next iAct
        For iResource = 0 To FromPlan.numResource - 1
            ToPlan.Resource(iResource).Name = FromPlan.Resource(iResource).Name
            ToPlan.Resource(iResource).numAvail = FromPlan.Resource(iResource).numAvail
        Next iResource
    End Sub

    ''' <summary>
    ''' Copies a project record: its scalar fields, the TemplateActivities table, its resources, the
    ''' full calendar (justTemps False) and each crew through CopyType. ToProj.Crews is not
    ''' reallocated, so it must already hold numCrews entries.
    ''' </summary>
    Public Sub CopySProj(ByVal FromProj As SchdProject, ByRef ToProj As SchdProject)
        Dim iStep As Integer
        Dim jStep As Integer

        ToProj.Name = FromProj.Name
        ToProj.ContractNo = FromProj.ContractNo
        ToProj.RouteNo = FromProj.RouteNo
        ToProj.Section = FromProj.Section
        ToProj.County = FromProj.County
        ToProj.Scheduler = FromProj.Scheduler
        ToProj.Description = FromProj.Description
        ToProj.ContractType = FromProj.ContractType
        ToProj.ProjectType = FromProj.ProjectType
        ToProj.StartDate = FromProj.StartDate
        ToProj.FinishDate = FromProj.FinishDate
        ToProj.LettingDate = FromProj.LettingDate
        ToProj.DaysToAward = FromProj.DaysToAward
        ToProj.DaysToStart = FromProj.DaysToStart
        ToProj.TemplateName = FromProj.TemplateName
        ToProj.numTemplateActivities = FromProj.numTemplateActivities
        ToProj.numTemplateResources = FromProj.numTemplateResources
        ' The table has rows 0 to 6 plus one row per template resource, and one column per
        ' template activity.
        ReDim ToProj.TemplateActivities(6 + FromProj.numTemplateResources, FromProj.numTemplateActivities - 1)
        For iStep = 0 To 6 + FromProj.numTemplateResources
            For jStep = 0 To FromProj.numTemplateActivities - 1
                ToProj.TemplateActivities(iStep, jStep) = FromProj.TemplateActivities(iStep, jStep)
            Next jStep
        Next iStep
        ReDim ToProj.Resources(FromProj.numTemplateResources - 1)
        For iStep = 0 To FromProj.numTemplateResources - 1
            ToProj.Resources(iStep).Name = FromProj.Resources(iStep).Name
            ToProj.Resources(iStep).numAvail = FromProj.Resources(iStep).numAvail
        Next iStep

        CopyCalendar(FromProj.ProjCalendar, ToProj.ProjCalendar, False)

        ToProj.CalendarDefined = FromProj.CalendarDefined
        ToProj.CalendarType = FromProj.CalendarType

        ToProj.ProjectLocation.X = FromProj.ProjectLocation.X
        ToProj.ProjectLocation.Y = FromProj.ProjectLocation.Y
        ToProj.ProjectPointLocation.X = FromProj.ProjectPointLocation.X
        ToProj.ProjectPointLocation.Y = FromProj.ProjectPointLocation.Y
        ToProj.ProjectLocated = FromProj.ProjectLocated

        ToProj.numCrews = FromProj.numCrews
        For iStep = 0 To FromProj.numCrews - 1
            CopyType(FromProj.Crews(iStep), ToProj.Crews(iStep))
        Next iStep
    End Sub

    ''' <summary>
    ''' Copies a Types record field by field, reallocating subTypes, Inputs, Constants and
    ''' Calculations to the source counts before filling them; a count of zero leaves the matching
    ''' array empty.
    ''' </summary>
    Public Sub CopyType(ByVal fromType As Types, ByVal toType As Types)
        Dim iStep As Integer

        'source is the "real" crew, rather than the "generic" crew inside existing projects
        toType.ShortName = fromType.ShortName
        toType.Name = fromType.Name
        toType.PseudoNym = fromType.PseudoNym
        toType.numSubTypes = fromType.numSubTypes
        ReDim toType.subTypes(fromType.numSubTypes - 1)
        For iStep = 0 To fromType.numSubTypes - 1
            toType.subTypes(iStep) = fromType.subTypes(iStep)
        Next iStep
        toType.Checked = fromType.Checked
        toType.Unit = fromType.Unit
        toType.PseudoUnit = fromType.PseudoUnit
        toType.Low = fromType.Low
        toType.High = fromType.High
        toType.CTemp = fromType.CTemp
        toType.HighTemp = fromType.HighTemp
        toType.MinMeanMax = fromType.MinMeanMax
        toType.MinMeanMaxHT = fromType.MinMeanMaxHT
        toType.numRefItems = fromType.numRefItems
        ReDim toType.RefString(fromType.numRefItems - 1)
        ReDim toType.RefItems(4, fromType.numRefItems - 1)
        toType.Wisdom = fromType.Wisdom
        toType.CrewType = fromType.CrewType
        toType.numInputs = fromType.numInputs
        ReDim toType.Inputs(fromType.numInputs - 1)
        For iStep = 0 To fromType.numInputs - 1
            toType.Inputs(iStep) = fromType.Inputs(iStep)
        Next iStep
        toType.numConstants = fromType.numConstants
        ReDim toType.Constants(fromType.numConstants - 1)
        For iStep = 0 To fromType.numConstants - 1
            toType.Constants(iStep) = fromType.Constants(iStep)
        Next iStep
        toType.numCalculations = fromType.numCalculations
        ReDim toType.Calculations(fromType.numCalculations - 1)
        For iStep = 0 To fromType.numCalculations - 1
            toType.Calculations(iStep) = fromType.Calculations(iStep)
        Next iStep
    End Sub

    ''' <summary>
    ''' With justTemps True, only RandTempConstr and the daily temperature tables are copied; with
    ''' False, Standard and the constraints are also copied through CopyConstraints. The tables
    ''' cover 365 days (0 to 364), with 10 coefficients (0 to 9) per day for each of min, mean and
    ''' max.
    ''' </summary>
    Public Sub CopyCalendar(ByVal FromCal As ProjectCalendar, ByRef ToCal As ProjectCalendar, ByVal justTemps As Boolean)
        Dim iDay As Integer
        Dim iStep As Integer

        If Not justTemps Then
            ToCal.Standard = FromCal.Standard
            ToCal.numConstraints = FromCal.numConstraints
            ReDim ToCal.Constraints(FromCal.numConstraints - 1)
            CopyConstraints(FromCal.Constraints, ToCal.Constraints, FromCal.numConstraints)
        End If

        'Copy RandomWeatherTemplates
        ToCal.RandTempConstr = FromCal.RandTempConstr

        ' ReDim Preserve gives the source tables exactly 365 days before the copy loop reads them,
        ' padding with zeros or dropping extra days. For the coefficient tables only the last
        ' dimension may change, so their first bound must already be 9.
        ReDim Preserve FromCal.MaxTemps(364)
        ReDim Preserve FromCal.MinTemps(364)
        ReDim Preserve FromCal.MeanTemps(364)
        ReDim Preserve FromCal.MinTempCoefs(9, 364)
        ReDim Preserve FromCal.MeanTempCoefs(9, 364)
        ReDim Preserve FromCal.MaxTempCoefs(9, 364)
        ' The target tables are created fresh, discarding their earlier contents.
        ReDim ToCal.MaxTemps(364)
        ReDim ToCal.MinTemps(364)
        ReDim ToCal.MeanTemps(364)
        ReDim ToCal.MinTempCoefs(9, 364)
        ReDim ToCal.MeanTempCoefs(9, 364)
        ReDim ToCal.MaxTempCoefs(9, 364)
        For iDay = 0 To 364
            ToCal.MaxTemps(iDay) = FromCal.MaxTemps(iDay)
            ToCal.MinTemps(iDay) = FromCal.MinTemps(iDay)
            ToCal.MeanTemps(iDay) = FromCal.MeanTemps(iDay)
            For iStep = 0 To 9
                ToCal.MinTempCoefs(iStep, iDay) = FromCal.MinTempCoefs(iStep, iDay)
                ToCal.MeanTempCoefs(iStep, iDay) = FromCal.MeanTempCoefs(iStep, iDay)
                ToCal.MaxTempCoefs(iStep, iDay) = FromCal.MaxTempCoefs(iStep, iDay)
            Next iStep
        Next iDay

    End Sub
    ''' <summary>
    ''' Rounds up to DecimalPlace decimals in single precision: 2.341 with 2 gives 2.35, and -1.25
    ''' with 1 gives -1.2, since rounding goes toward positive infinity. A negative DecimalPlace
    ''' rounds whole digits, so 1234 with -2 gives 1300. Values already exact at that precision come
    ''' back unchanged, within the limits of Single rounding.
    ''' </summary>
    Public Function RoundUp(ByVal Value As Single, ByVal DecimalPlace As Integer) As Single
        Dim X As Single
        X = CSng(Value * (10 ^ DecimalPlace))
        If X - Int(X) > 0 Then
            X = CSng(Int(X + 1.0))
        End If
        RoundUp = CSng(X / 10 ^ DecimalPlace)
    End Function
End Module
