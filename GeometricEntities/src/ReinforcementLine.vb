' Models a straight row of reinforcement bars between two end points. Every geometric setting is a
' property whose setter rebuilds the whole figure. CreateSegmentsAndPolygons, through
' CreateCircles, is the single path from those settings to the Circles list, the parallel line the
' bars sit on, and the per-bar arc segments and polygons held by the base IFigure. Bars are placed
' either by a given count spread between the two end distances or by a fixed spacing. The
' transform methods move the end points (and, for Scale, every stored length) and then rebuild.
Imports Geometry
Imports GeneralTools
Imports Section = Geometry.Section
Imports System.Drawing.Drawing2D
Imports System.Linq
Imports System.ComponentModel
Imports System.Math
Imports Parameters
Imports SectionAnalysis.clsSectionAnalysis

<Serializable()>
Public Class ReinforcementLine
    Inherits IFigure
    ''' <summary>
    ''' Holds the unit settings. CreateCircles converts the bar diameter from Units.RebarDiameter to
    ''' Units.Length, and Scale switches Units.Length.
    ''' </summary>
    Public Units As Units
    ''' <summary>
    ''' Replaced with a new list on every rebuild, so a list obtained from Circles before a property
    ''' change no longer reflects the figure.
    ''' </summary>
    Private _Circles As New List(Of Circle)
    Public ReadOnly Property Circles As List(Of Circle)
        Get
            Return _Circles
        End Get
    End Property
    Private _DrawReinforcementScaled As Boolean = False
    Public Property DrawReinforcementScaled As Boolean
        Get
            Return _DrawReinforcementScaled
        End Get
        Set(value As Boolean)
            _DrawReinforcementScaled = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' The line on which bar centres are placed: the Point1-Point2 line shifted by
    ''' OffsetToRebarCenter, to the side chosen by InsertRebarLineOnTop. PointInside also builds its
    ''' hit band around it.
    ''' </summary>
    Private _ParallelSegment As SingleSegment
    Public ReadOnly Property ParallelSegment As SingleSegment
        Get
            Return _ParallelSegment
        End Get
    End Property


    ''' <summary>
    ''' Passed to every bar circle, and used by PointInside as the width of the band around the
    ''' parallel line.
    ''' </summary>
    Private _UnscaledReinforcementDiameter As Double = 0.01
    Public Property UnscaledReinforcementDiameter As Double
        Get
            Return _UnscaledReinforcementDiameter
        End Get
        Set(value As Double)
            _UnscaledReinforcementDiameter = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _Point1 As Point
    Public Property Point1 As Point
        Get
            Return _Point1
        End Get
        Set(value As Point)
            _Point1 = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _Point2 As Point
    Public Property Point2 As Point
        Get
            Return _Point2
        End Get
        Set(value As Point)
            _Point2 = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' Distance along the line from the start to the first bar.
    ''' </summary>
    Private _s1Distance As Double = 0.0#
    Public Property s1Distance As Double
        Get
            Return _s1Distance
        End Get
        Set(value As Double)
            _s1Distance = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' Distance kept free before the end of the line.
    ''' </summary>
    Private _s2Distance As Double = 0.0#
    Public Property s2Distance As Double
        Get
            Return _s2Distance
        End Get
        Set(value As Double)
            _s2Distance = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _Rebar As New ReinforcementRebar
    Public Property Rebar As ReinforcementRebar
        Get
            Return _Rebar
        End Get
        Set(value As ReinforcementRebar)
            _Rebar = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' Used only when RebarNrIsGiven is True; otherwise RebarDistance sets the spacing and the
    ''' count follows from the length.
    ''' </summary>
    Private _RebarNr As Integer = 4
    Public Property RebarNr As Integer
        Get
            Return _RebarNr
        End Get
        Set(value As Integer)
            _RebarNr = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _RebarDistance As Double = 0.1
    Public Property RebarDistance As Double
        Get
            Return _RebarDistance
        End Get
        Set(value As Double)
            _RebarDistance = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _OffsetToRebarCenter As Double = 0.0#
    Public Property OffsetToRebarCenter As Double
        Get
            Return _OffsetToRebarCenter
        End Get
        Set(value As Double)
            _OffsetToRebarCenter = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' Selects which branch of CreateCircles places the bars: by count (True) or by spacing
    ''' (False).
    ''' </summary>
    Private _RebarNrIsGiven As Boolean = True
    Public Property RebarNrIsGiven As Boolean
        Get
            Return _RebarNrIsGiven
        End Get
        Set(value As Boolean)
            _RebarNrIsGiven = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _InsertRebarLineOnTop As Boolean = False
    Public Property InsertRebarLineOnTop As Boolean
        Get
            Return _InsertRebarLineOnTop
        End Get
        Set(value As Boolean)
            _InsertRebarLineOnTop = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _KeepConstantDuringDesign As Boolean = False
    Public Property KeepConstantDuringDesign As Boolean
        Get
            Return _KeepConstantDuringDesign
        End Get
        Set(value As Boolean)
            _KeepConstantDuringDesign = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _GrowFactor As Double = 0.0#
    Public Property GrowFactor As Double
        Get
            Return _GrowFactor
        End Get
        Set(value As Double)
            _GrowFactor = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds _ParallelSegment and _Circles from the current settings. Bar positions are
    ''' distances from the start of the line. Each one is turned into a fraction r of the
    ''' Point1-Point2 length and interpolated between the parallel segment's end points. Every bar
    ''' copies this line's material, rebar, drawing and design settings.
    ''' </summary>
    Private Sub CreateCircles()
        _Circles = New List(Of Circle)
        Dim length As Double = DistanceBetweenPoints(Point1, Point2)
        Dim Seg As New Segment(Point1, Point2, SegmentType.Straight, Nothing)

        ' True puts the offset at +OffsetToRebarCenter, False at -OffsetToRebarCenter.
        Dim SignOfOffset As Integer = 1
        If Not InsertRebarLineOnTop Then SignOfOffset = -1

        _ParallelSegment = New SingleSegment(FindParallelSegmentAtDistance(Seg, SignOfOffset * OffsetToRebarCenter))

        ' Rebar.Diameter is stored in the rebar-diameter unit; converting it keeps the circles in
        ' the same length unit as the end points.
        Dim DiameterInNewUnits As Double = UnitsConverter.ConvertLength(Rebar.Diameter, Units.RebarDiameter, Units.Length)

        If RebarNrIsGiven Then

            ' Even spacing between the first and last bar. Example: length 1.0, s1 0.05, s2 0.05
            ' and four bars give sCalc 0.3 and positions 0.05, 0.35, 0.65, 0.95. A single bar gets
            ' spacing 0 and sits at s1; a count below 1 places none.
            Dim sCalc As Double = If(_RebarNr > 1, (length - _s1Distance - _s2Distance) / (_RebarNr - 1), 0.0#)
            For i As Integer = 1 To _RebarNr
                Dim r As Double = (_s1Distance + (i - 1) * sCalc) / length
                Dim P As New Point((1 - r) * _ParallelSegment.Seg.P1.x + r * _ParallelSegment.Seg.P2.x, (1 - r) * _ParallelSegment.Seg.P1.y + r * _ParallelSegment.Seg.P2.y)
                Dim c As New Circle(P, DiameterInNewUnits, Units)
                c.MaterialIndexProperty = MaterialIndexProperty
                c.Rebar = Rebar
                c.IsReinforcement = True
                c.DrawReinforcementScaled = DrawReinforcementScaled
                c.UnscaledReinforcementDiameter = UnscaledReinforcementDiameter
                c.KeepConstantDuringDesign = KeepConstantDuringDesign
                c.GrowFactor = GrowFactor
                _Circles.Add(c)
            Next
        Else
            ' Spacing mode places bars from s1 onward every RebarDistance while they stay within
            ' s2 of the end. ZeroDist lets a bar that lands on that limit, up to rounding, still
            ' be placed. Example: length 1.0, s1 0.05, s2 0.05 and spacing 0.3 give 0.05, 0.35,
            ' 0.65, 0.95, and 1.25 stops the loop. A zero or negative spacing places no bars and
            ' keeps the loop from running forever.
            If _RebarDistance > 0.0# Then
                Dim position As Double = _s1Distance
                While position <= length - _s2Distance + ZeroDist
                    Dim r As Double = position / length
                    Dim P As New Point((1 - r) * _ParallelSegment.Seg.P1.x + r * _ParallelSegment.Seg.P2.x, (1 - r) * _ParallelSegment.Seg.P1.y + r * _ParallelSegment.Seg.P2.y)
                    Dim c As New Circle(P, DiameterInNewUnits, Units)
                    c.MaterialIndexProperty = MaterialIndexProperty
                    c.Rebar = Rebar
                    c.IsReinforcement = True
                    c.DrawReinforcementScaled = DrawReinforcementScaled
                    c.UnscaledReinforcementDiameter = UnscaledReinforcementDiameter
                    c.KeepConstantDuringDesign = KeepConstantDuringDesign
                    c.GrowFactor = GrowFactor
                    _Circles.Add(c)
                    position += _RebarDistance
                End While
            End If

        End If

    End Sub
    ''' <summary>
    ''' Regenerates the bars first, then describes each one as a full circle arc whose start and end
    ''' are the same point: the circle's rightmost point, with the circle centre as arc centre. The
    ''' arc goes into both Segments and EdgeSegments and into its own DoubleArc polygon, flagged as
    ''' reinforcement and carrying the design settings.
    ''' </summary>
    Public Overrides Sub CreateSegmentsAndPolygons()

        CreateCircles()

        Segments = New List(Of Segment)
        EdgeSegments = New List(Of Segment)
        Polygons = New List(Of Polygon)

        For Each c As Circle In _Circles
            Dim P As New Point(c.Center.x + c.Diameter / 2, c.Center.y)
            Dim S As New Segment(P, P, SegmentType.CircleArc, c.Center)
            Segments.Add(S)
            EdgeSegments.Add(S)

            Dim Poly As New Polygon()
            Poly.IsReinforcement = True
            Poly.KeepConstantDuringDesign = KeepConstantDuringDesign
            Poly.GrowFactor = GrowFactor
            Poly.Type = PolygonType.DoubleArc
            Dim CircleSegments As New List(Of Segment) From {S}
            Poly.Segments = CircleSegments
            Poly.MaterialIndexProperty = _MaterialIndexProperty
            Polygons.Add(Poly)
        Next

    End Sub

    ''' <summary>
    ''' A point hits the line if it lies in any bar circle or in the strip of width
    ''' UnscaledReinforcementDiameter centred on the parallel line, so points between bars also
    ''' count.
    ''' </summary>
    Public Overrides Function PointInside(p As Point) As Boolean
        For Each c As Circle In _Circles
            If c.PointInside(p) Then Return True
        Next
        Dim SegUp As Segment = FindParallelSegmentAtDistance(ParallelSegment.Seg, UnscaledReinforcementDiameter / 2.0#)
        Dim SegDown As Segment = FindParallelSegmentAtDistance(ParallelSegment.Seg, -UnscaledReinforcementDiameter / 2.0#)
        ' Corners are listed up-start, up-end, down-end, down-start so the quadrilateral is walked
        ' around its edge without crossing itself.
        If PointInsideStraightPolygon(New List(Of Point) From {SegUp.P1, SegUp.P2, SegDown.P2, SegDown.P1}, p) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Assigns backing fields directly so the figure is built once, after Units is set;
    ''' CreateCircles needs Units for the diameter conversion.
    ''' </summary>
    Public Sub New(__Point1 As Point, __Point2 As Point, __Rebar As ReinforcementRebar, _Units As Units)
        _Point1 = __Point1
        _Point2 = __Point2
        _Rebar = __Rebar
        Units = _Units.Clone
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' The Point1 and Point2 setters each rebuild as well; the final call rebuilds with both points
    ''' moved.
    ''' </summary>
    Public Overrides Sub Translate(dx As Double, dy As Double)
        Point1 = Point1.TranslateOrigin(-dx, -dy)
        Point2 = Point2.TranslateOrigin(-dx, -dy)
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Writes backing fields so only one rebuild runs. Every stored length is multiplied, while the
    ''' bar diameter stays in its own unit and is reconverted into the new lengthUnit. Example:
    ''' factor 100 turns s1Distance 0.05 into 5.
    ''' </summary>
    Public Overrides Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)
        Units.Length = lengthUnit
        _Point1 = _Point1.Scale(factor)
        _Point2 = _Point2.Scale(factor)
        _s1Distance *= factor : _s2Distance *= factor : _RebarDistance *= factor
        _OffsetToRebarCenter *= factor : _UnscaledReinforcementDiameter *= factor
        CreateSegmentsAndPolygons()
    End Sub

    ''' <summary>
    ''' Converts degrees to radians (90 gives π/2). Each end point is shifted into a frame centred
    ''' on aboutPoint, passed through RotateSystem(-a) and shifted back. Offsets and spacings are
    ''' lengths and need no change.
    ''' </summary>
    Public Overrides Sub Rotate(aboutPoint As Point, angleDegrees As Double)
        Dim a As Double = angleDegrees / 180.0# * PI
        Point1 = Point1.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-a).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        Point2 = Point2.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-a).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        CreateSegmentsAndPolygons()
    End Sub

    ''' <summary>
    ''' Only the end points are mirrored; offset, side flag and distances are reapplied to the new
    ''' line by the rebuild.
    ''' </summary>
    Public Overrides Sub Mirror(aboutAxis As SingleSegment)
        Point1 = MirrorPointAboutAxis(Point1, aboutAxis.Seg)
        Point2 = MirrorPointAboutAxis(Point2, aboutAxis.Seg)
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Bars are drawn from the circles alone; the strip used by PointInside is not drawn.
    ''' </summary>
    Public Overrides Sub Draw(g As Graphics, Pen As Pen, Brush As Brush)
        For Each C In _Circles
            C.Draw(g, Pen, Brush)
        Next
    End Sub
    ''' <summary>
    ''' Each initializer assignment goes through a setter and so rebuilds the clone. Rebar is
    ''' replaced by a clone after the constructor used the original. KeepConstantDuringDesign and
    ''' GrowFactor are assigned last through their setters, whose rebuild copies them onto the
    ''' clone's circles and polygons.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedLine As New ReinforcementLine(Point1.Clone, Point2.Clone, Rebar, Units.Clone) With {
            .MaterialIndexProperty = MaterialIndexProperty,
            .OffsetToRebarCenter = OffsetToRebarCenter,
            .Rebar = Rebar.Clone,
            .RebarDistance = RebarDistance,
            .RebarNr = RebarNr,
            .RebarNrIsGiven = RebarNrIsGiven,
            .s1Distance = s1Distance,
            .s2Distance = s2Distance,
            .InsertRebarLineOnTop = InsertRebarLineOnTop,
            .DrawReinforcementScaled = DrawReinforcementScaled,
            .UnscaledReinforcementDiameter = UnscaledReinforcementDiameter
            }
        clonedLine.CreateSegmentsAndPolygons()
        clonedLine.KeepConstantDuringDesign = KeepConstantDuringDesign
        clonedLine.GrowFactor = GrowFactor
        Return clonedLine
    End Function
End Class
