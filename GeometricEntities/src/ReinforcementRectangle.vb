' Models a rectangular cage of circular rebars as a figure. Point1 and Point2 are any two opposite
' corners, and OffsetToRebarCenter places four axis-aligned rebar lines inside the rectangle by
' default, or outside when InsertRebarLineOnTop is True. CreateCircles builds those lines and the
' rebar circles: optional corner bars first, then evenly spaced bars along the horizontal and
' vertical lines. CreateSegmentsAndPolygons turns each circle into one full-circle segment and one
' DoubleArc polygon, giving corner polygons their own grow factor. Every setter and transform
' triggers that rebuild, and PointInside tests the circles and then bands along the four lines.
Imports System.Math
Imports Geometry
Imports Parameters

<Serializable()>
Public Class ReinforcementRectangle
    Inherits IFigure
    ''' <summary>
    ''' Unit settings for converting rebar diameters; the constructor stores Units.Clone, and Scale
    ''' overwrites its Length.
    ''' </summary>
    Public Units As Units
    ''' <summary>
    ''' Circles concentric to _MainSegment defining the rebar arrangement (should not be saved in XML)
    ''' </summary>
    Private _Circles As New List(Of Circle)
    ''' <summary>
    ''' Returns the live list; every rebuild assigns a new one, so a reference a caller keeps goes
    ''' stale.
    ''' </summary>
    Public ReadOnly Property Circles() As List(Of Circle)
        Get
            Return _Circles
        End Get
    End Property
    Private _DrawReinforcementScaled As Boolean = False
    Public Property DrawReinforcementScaled() As Boolean
        Get
            Return _DrawReinforcementScaled
        End Get
        Set(ByVal value As Boolean)
            _DrawReinforcementScaled = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' Parallel _MainSegment defining the position of the rebar arrangement..
    ''' </summary>
    Private _ParallelSegment As List(Of SingleSegment)
    ''' <summary>
    ''' Four lines in fixed order: index 0 at the larger y, 1 at the smaller y, 2 at the smaller x,
    ''' 3 at the larger x. PointInside reads indexes 0 and 1.
    ''' </summary>
    Public ReadOnly Property ParallelSegment() As List(Of SingleSegment)
        Get
            Return _ParallelSegment
        End Get
    End Property
    ''' <summary>
    ''' Width of each band PointInside tests around the rebar lines; it is copied to every circle
    ''' and multiplied by Scale.
    ''' </summary>
    Private _UnscaledReinforcementDiameter As Double = 0.01
    Public Property UnscaledReinforcementDiameter() As Double
        Get
            Return _UnscaledReinforcementDiameter
        End Get
        Set(ByVal value As Double)
            _UnscaledReinforcementDiameter = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' Point1 and Point2 may be given in any corner order, because CreateCircles takes the min and
    ''' max of their coordinates.
    ''' </summary>
    Private _Point1 As Point
    Public Property Point1() As Point
        Get
            Return _Point1
        End Get
        Set(ByVal value As Point)
            _Point1 = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _Point2 As Point
    Public Property Point2() As Point
        Get
            Return _Point2
        End Get
        Set(ByVal value As Point)
            _Point2 = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _Rebar As New ReinforcementRebar
    Public Property Rebar() As ReinforcementRebar
        Get
            Return _Rebar
        End Get
        Set(ByVal value As ReinforcementRebar)
            _Rebar = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' Sizes and is assigned to the four corner bars, and is used only while PlaceRebarsAtCorners
    ''' is True.
    ''' </summary>
    Private _cornerRebar As New ReinforcementRebar
    Public Property cornerRebar() As ReinforcementRebar
        Get
            Return _cornerRebar
        End Get
        Set(ByVal value As ReinforcementRebar)
            _cornerRebar = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' Bars on each of the two horizontal lines, not counting corners; the default of 4 gives 8
    ''' bars.
    ''' </summary>
    Private _RebarNrHorizontal As Int32 = 4
    Public Property RebarNrHorizontal() As Int32
        Get
            Return _RebarNrHorizontal
        End Get
        Set(ByVal value As Int32)
            _RebarNrHorizontal = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' Bars on each of the two vertical lines, not counting corners; the default of 2 gives 4 bars.
    ''' </summary>
    Private _RebarNrVertical As Int32 = 2
    Public Property RebarNrVertical() As Int32
        Get
            Return _RebarNrVertical
        End Get
        Set(ByVal value As Int32)
            _RebarNrVertical = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' Distance from each rectangle side to its rebar line, in the length unit.
    ''' </summary>
    Private _OffsetToRebarCenter As Double = 0.0#
    Public Property OffsetToRebarCenter() As Double
        Get
            Return _OffsetToRebarCenter
        End Get
        Set(ByVal value As Double)
            _OffsetToRebarCenter = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' False, the default, moves the lines inward; True moves them outward. This is the opposite
    ''' sense of the same flag in ReinforcementCircle.
    ''' </summary>
    Private _InsertRebarLineOnTop As Boolean = False
    Public Property InsertRebarLineOnTop() As Boolean
        Get
            Return _InsertRebarLineOnTop
        End Get
        Set(ByVal value As Boolean)
            _InsertRebarLineOnTop = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _KeepConstantDuringDesign As Boolean = False
    Public Property KeepConstantDuringDesign() As Boolean
        Get
            Return _KeepConstantDuringDesign
        End Get
        Set(ByVal value As Boolean)
            _KeepConstantDuringDesign = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' When True, four corner bars made from cornerRebar are added ahead of all other bars.
    ''' </summary>
    Private _PlaceRebarsAtCorners As Boolean = True
    Public Property PlaceRebarsAtCorners() As Boolean
        Get
            Return _PlaceRebarsAtCorners
        End Get
        Set(ByVal value As Boolean)
            _PlaceRebarsAtCorners = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _GrowFactor As Double = 0.0#
    Public Property GrowFactor() As Double
        Get
            Return _GrowFactor
        End Get
        Set(ByVal value As Double)
            _GrowFactor = value
            CreateSegmentsAndPolygons()
        End Set
    End Property

    ''' <summary>
    ''' Applied only to the polygons of the four corner bars; the corner circles themselves receive
    ''' GrowFactor.
    ''' </summary>
    Private _cornerGrowFactor As Double = 0.0#
    Public Property cornerGrowFactor() As Double
        Get
            Return _cornerGrowFactor
        End Get
        Set(ByVal value As Double)
            _cornerGrowFactor = value
            CreateSegmentsAndPolygons()
        End Set
    End Property


    ''' <summary>
    ''' The order of _Circles matters, because CreateSegmentsAndPolygons treats the first four
    ''' entries as corner bars.
    ''' </summary>
    Private Sub CreateCircles()
        ' A reinforced rectangle is represented by circular reinforcements
        _Circles = New List(Of Circle)

        Dim MainSegment As New Segment(Point2, Point2, SegmentType.CircleArc, Point1)

        Dim outwards As Int32 = 1
        If InsertRebarLineOnTop = True Then outwards = -1
        ' ScaledPoint1 takes the smaller x and larger y, ScaledPoint2 the larger x and smaller y.
        ' The cage is therefore always built axis-aligned from these extremes.
        Dim ScaledPoint1 As Point = New Point(Math.Min(Point1.x, Point2.x), Math.Max(Point1.y, Point2.y))
        Dim ScaledPoint2 As Point = New Point(Math.Max(Point1.x, Point2.x), Math.Min(Point1.y, Point2.y))

        ' Take Point1 (0, 0), Point2 (0.4, 0.6), offset 0.05 and outwards 1. Then parSeg1 runs
        ' from (0.05, 0.55) to (0.35, 0.55), parSeg2 from (0.05, 0.05) to (0.35, 0.05), parSeg3
        ' from (0.05, 0.05) to (0.05, 0.55), and parSeg4 from (0.35, 0.05) to (0.35, 0.55).
        Dim parSeg1 As New SingleSegment(New Segment(New Point(ScaledPoint1.x + outwards * OffsetToRebarCenter, ScaledPoint1.y - outwards * OffsetToRebarCenter), _
                                                     New Point(ScaledPoint2.x - outwards * OffsetToRebarCenter, ScaledPoint1.y - outwards * OffsetToRebarCenter), SegmentType.Straight, Nothing))
        Dim parSeg2 As New SingleSegment(New Segment(New Point(ScaledPoint1.x + outwards * OffsetToRebarCenter, ScaledPoint2.y + outwards * OffsetToRebarCenter), _
                                                     New Point(ScaledPoint2.x - outwards * OffsetToRebarCenter, ScaledPoint2.y + outwards * OffsetToRebarCenter), SegmentType.Straight, Nothing))
        Dim parSeg3 As New SingleSegment(New Segment(New Point(ScaledPoint1.x + outwards * OffsetToRebarCenter, ScaledPoint2.y + outwards * OffsetToRebarCenter), _
                                                     New Point(ScaledPoint1.x + outwards * OffsetToRebarCenter, ScaledPoint1.y - outwards * OffsetToRebarCenter), SegmentType.Straight, Nothing))
        Dim parSeg4 As New SingleSegment(New Segment(New Point(ScaledPoint2.x - outwards * OffsetToRebarCenter, ScaledPoint2.y + outwards * OffsetToRebarCenter), _
                                                     New Point(ScaledPoint2.x - outwards * OffsetToRebarCenter, ScaledPoint1.y - outwards * OffsetToRebarCenter), SegmentType.Straight, Nothing))
        ' A new list on each rebuild, in the index order PointInside relies on.
        _ParallelSegment = New List(Of SingleSegment)
        With _ParallelSegment
            .Add(parSeg1)
            .Add(parSeg2)
            .Add(parSeg3)
            .Add(parSeg4)
        End With

        ' Template for the line bars; each clone receives its own centre below.
        Dim rebarCircle As New Circle(New Point(0.0#, 0.0#), UnitsConverter.ConvertLength(Rebar.Diameter, Units.RebarDiameter, Units.Length), Units)
        rebarCircle.MaterialIndexProperty = MaterialIndexProperty
        rebarCircle.Rebar = Rebar
        rebarCircle.IsReinforcement = True
        rebarCircle.DrawReinforcementScaled = DrawReinforcementScaled
        rebarCircle.UnscaledReinforcementDiameter = UnscaledReinforcementDiameter
        rebarCircle.KeepConstantDuringDesign = KeepConstantDuringDesign
        rebarCircle.GrowFactor = GrowFactor
        ' The corner template takes its diameter from cornerRebar, so corner bars can differ in
        ' size from line bars.
        If PlaceRebarsAtCorners = True Then
            Dim rebarCircleCorner As New Circle(New Point(0.0#, 0.0#), UnitsConverter.ConvertLength(cornerRebar.Diameter, Units.RebarDiameter, Units.Length), Units)
            rebarCircleCorner.MaterialIndexProperty = MaterialIndexProperty
            rebarCircleCorner.Rebar = cornerRebar
            rebarCircleCorner.IsReinforcement = True
            rebarCircleCorner.DrawReinforcementScaled = DrawReinforcementScaled
            rebarCircleCorner.UnscaledReinforcementDiameter = UnscaledReinforcementDiameter
            rebarCircleCorner.KeepConstantDuringDesign = KeepConstantDuringDesign
            rebarCircleCorner.GrowFactor = GrowFactor

            ' Corners are the ends of parSeg1 and parSeg2, which coincide with the ends of parSeg3
            ' and parSeg4. In the example they are (0.05, 0.55), (0.35, 0.55), (0.05, 0.05) and
            ' (0.35, 0.05).
            Dim rebarCircleC11 As Circle = rebarCircleCorner.Clone
            rebarCircleC11.Rebar = cornerRebar
            rebarCircleC11.Center = New Point(parSeg1.Seg.P1.x, parSeg1.Seg.P1.y)
            Me._Circles.Add(rebarCircleC11)

            Dim rebarCircleC12 As Circle = rebarCircleCorner.Clone
            rebarCircleC12.Rebar = cornerRebar
            rebarCircleC12.Center = New Point(parSeg1.Seg.P2.x, parSeg1.Seg.P2.y)
            Me._Circles.Add(rebarCircleC12)

            Dim rebarCircleC21 As Circle = rebarCircleCorner.Clone
            rebarCircleC21.Rebar = cornerRebar
            rebarCircleC21.Center = New Point(parSeg2.Seg.P1.x, parSeg2.Seg.P1.y)
            Me._Circles.Add(rebarCircleC21)

            Dim rebarCircleC22 As Circle = rebarCircleCorner.Clone
            rebarCircleC22.Rebar = cornerRebar
            rebarCircleC22.Center = New Point(parSeg2.Seg.P2.x, parSeg2.Seg.P2.y)
            Me._Circles.Add(rebarCircleC22)
        End If


        ' Spacing is LengthH / (N + 1) from the line start, and i runs 1 to N, so both line ends,
        ' the corner positions, stay free. Length 0.30 and N 4 give spacing 0.06 and x at 0.11,
        ' 0.17, 0.23 and 0.29, each used on both horizontal lines.
        Dim LengthH As Double = Math.Sqrt((parSeg1.Seg.P1.x - parSeg1.Seg.P2.x) ^ 2 + (parSeg1.Seg.P1.y - parSeg1.Seg.P2.y) ^ 2)
        For i As Int32 = 1 To RebarNrHorizontal
            Dim nextX As Double = parSeg1.Seg.P1.x + i * LengthH / (RebarNrHorizontal + 1)
            Dim rebarCircleH1 As Circle = rebarCircle.Clone
            rebarCircleH1.Center = New Point(nextX, parSeg1.Seg.P1.y)
            Me._Circles.Add(rebarCircleH1)
            Dim rebarCircleH2 As Circle = rebarCircle.Clone
            rebarCircleH2.Center = New Point(nextX, parSeg2.Seg.P1.y)
            Me._Circles.Add(rebarCircleH2)
        Next
        ' Vertical bars count up from parSeg3.P1, the lower end. Length 0.50 and N 2 give y of
        ' about 0.217 and 0.383 on both vertical lines, so the example has 16 circles with
        ' corners. A count of zero or less adds no bars.
        Dim LengthV As Double = Math.Sqrt((parSeg3.Seg.P1.x - parSeg3.Seg.P2.x) ^ 2 + (parSeg3.Seg.P1.y - parSeg3.Seg.P2.y) ^ 2)
        For i As Int32 = 1 To RebarNrVertical
            Dim nextY As Double = parSeg3.Seg.P1.y + i * LengthV / (RebarNrVertical + 1)
            Dim rebarCircleV1 As Circle = rebarCircle.Clone
            rebarCircleV1.Center = New Point(parSeg3.Seg.P1.x, nextY)
            Me._Circles.Add(rebarCircleV1)
            Dim rebarCircleV2 As Circle = rebarCircle.Clone
            rebarCircleV2.Center = New Point(parSeg4.Seg.P1.x, nextY)
            Me._Circles.Add(rebarCircleV2)
        Next
    End Sub
    ''' <summary>
    ''' CreateCircles runs first, then one segment and one DoubleArc polygon are built per circle,
    ''' in _Circles order.
    ''' </summary>
    Public Overrides Sub CreateSegmentsAndPolygons()
        ' Resets collections. Needs extension in case you want to add more segments (like double arcs...)
        CreateCircles()
        Segments = New List(Of Segment)
        EdgeSegments = New List(Of Segment)
        Polygons = New List(Of Polygon)

        ' Counts from 1, so entries 1 to 4 are the corner bars CreateCircles adds first.
        Dim polyIndex As Int32 = 1
        For Each c As Circle In _Circles
            ' The rightmost point of the circle; an arc from it back to itself about the centre
            ' traces the full rebar outline.
            Dim refPoint As New Point(c.Center.x + c.Diameter / 2, c.Center.y)
            Dim refSeg As New Segment(refPoint, refPoint, SegmentType.CircleArc, c.Center)
            Segments.Add(refSeg)
            EdgeSegments.Add(refSeg)
            Dim poly As New Polygon
            poly.IsReinforcement = True
            poly.Type = PolygonType.DoubleArc
            poly.KeepConstantDuringDesign = KeepConstantDuringDesign
            ' Without corner bars the first four polygons belong to line bars and keep GrowFactor.
            If PlaceRebarsAtCorners And polyIndex <= 4 Then
                poly.GrowFactor = cornerGrowFactor
            Else
                poly.GrowFactor = GrowFactor
            End If
            Dim segs As New List(Of Segment)
            segs.Add(refSeg)
            poly.Segments = segs
            poly.MaterialIndexProperty = Me._MaterialIndexProperty
            Polygons.Add(poly)
            polyIndex += 1
        Next

    End Sub
    ''' <summary>
    ''' True for a point in any rebar circle, or strictly inside one of four axis-aligned bands of
    ''' width UnscaledReinforcementDiameter along the rebar lines. Points between bars on a line
    ''' therefore count as inside.
    ''' </summary>
    Public Overrides Function PointInside(ByVal p As Geometry.Point) As Boolean
        ' Is the distance from p the center of a circle?
        For Each circ As Circle In _Circles
            If circ.PointInside(p) = True Then Return True
        Next

        ' Check reinforced rectangle only. We assume the correct rebar positioned to check in case of yes
        Dim sc1 As New Point(ParallelSegment(0).Seg.P1.x, ParallelSegment(0).Seg.P1.y)
        ' sc1 is the start of the larger-y line and sc2 the end of the smaller-y line, opposite
        ' corners of the rebar lines; in the example they are (0.05, 0.55) and (0.35, 0.05).
        Dim sc2 As New Point(ParallelSegment(1).Seg.P2.x, ParallelSegment(1).Seg.P2.y)
        ' Band around x = sc1.x over the full height; with diameter 0.01 it spans x 0.045 to 0.055
        ' and y 0.045 to 0.555.
        Dim xMin As Double = sc1.x - Me.UnscaledReinforcementDiameter / 2
        Dim xMax As Double = sc1.x + Me.UnscaledReinforcementDiameter / 2
        Dim yMin As Double = sc2.y - Me.UnscaledReinforcementDiameter / 2
        Dim yMax As Double = sc1.y + Me.UnscaledReinforcementDiameter / 2
        If p.x > xMin And p.x < xMax And p.y > yMin And p.y < yMax Then Return True
        ' point p is on the left rebar line
        xMin = sc2.x - Me.UnscaledReinforcementDiameter / 2
        ' Band around x = sc2.x over the same height.
        xMax = sc2.x + Me.UnscaledReinforcementDiameter / 2
        yMin = sc2.y - Me.UnscaledReinforcementDiameter / 2
        yMax = sc1.y + Me.UnscaledReinforcementDiameter / 2
        If p.x > xMin And p.x < xMax And p.y > yMin And p.y < yMax Then Return True
        ' point p is on the right rebar line
        xMin = sc1.x - Me.UnscaledReinforcementDiameter / 2
        ' Band around y = sc2.y over the full width.
        xMax = sc2.x + Me.UnscaledReinforcementDiameter / 2
        yMin = sc2.y - Me.UnscaledReinforcementDiameter / 2
        yMax = sc2.y + Me.UnscaledReinforcementDiameter / 2
        If p.x > xMin And p.x < xMax And p.y > yMin And p.y < yMax Then Return True
        ' point p is on the bottom rebar line
        xMin = sc1.x - Me.UnscaledReinforcementDiameter / 2
        ' Band around y = sc1.y over the full width. All comparisons are strict, so a point
        ' exactly on a band edge is outside.
        xMax = sc2.x + Me.UnscaledReinforcementDiameter / 2
        yMin = sc1.y - Me.UnscaledReinforcementDiameter / 2
        yMax = sc1.y + Me.UnscaledReinforcementDiameter / 2
        If p.x > xMin And p.x < xMax And p.y > yMin And p.y < yMax Then Return True
        ' point p is on the top rebar line
        Return False
    End Function
    ''' <summary>
    ''' Assigns backing fields directly and rebuilds once; Units must be set before that call
    ''' because CreateCircles reads it.
    ''' </summary>
    Public Sub New(ByVal __Point1 As Geometry.Point, ByVal __Point2 As Geometry.Point, ByVal __Rebar As ReinforcementRebar, ByVal _Units As Units)
        _Point1 = __Point1
        _Point2 = __Point2
        _Rebar = __Rebar
        Me.Units = _Units.Clone

        Me.CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' TranslateOrigin gets the negated offsets; each point setter rebuilds, and the final call
    ''' rebuilds with both points moved.
    ''' </summary>
    Public Overrides Sub Translate(ByVal dx As Double, ByVal dy As Double)
        Point1 = Point1.TranslateOrigin(-dx, -dy)
        Point2 = Point2.TranslateOrigin(-dx, -dy)
        Me.CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Backing fields are written so the rebuild runs once, after Units.Length holds the new unit.
    ''' Offset and band width are multiplied, while rebar diameters are converted again into the new
    ''' unit.
    ''' </summary>
    Public Overrides Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)
        Units.Length = lengthUnit
        _Point1 = _Point1.Scale(factor)
        _Point2 = _Point2.Scale(factor)
        _OffsetToRebarCenter *= factor : _UnscaledReinforcementDiameter *= factor
        Me.CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Points are turned about aboutPoint as in ReinforcementCircle. The cage is rebuilt
    ''' axis-aligned from the min and max coordinates of the moved points, so a rotation changes its
    ''' extent rather than tilting it.
    ''' </summary>
    Public Overrides Sub Rotate(ByVal aboutPoint As Geometry.Point, ByVal angleDegrees As Double)
        Dim angleRadians As Double = angleDegrees / 180.0# * PI
        Point1 = Point1.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        Point2 = Point2.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        Me.CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' The mirrored points are sorted again by CreateCircles, so the rebuilt cage stays
    ''' axis-aligned.
    ''' </summary>
    Public Overrides Sub Mirror(ByVal aboutAxis As SingleSegment)
        Point1 = Tools.MirrorPointAboutAxis(Point1, aboutAxis.Seg)
        Point2 = Tools.MirrorPointAboutAxis(Point2, aboutAxis.Seg)
        Me.CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Draws only the rebar circles; the rebar lines are not drawn.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Drawing.Graphics, ByVal Pen As Drawing.Pen, ByVal Brush As Drawing.Brush)
        For Each circ As Circle In _Circles
            circ.Draw(g, Pen, Brush)
        Next
    End Sub
    ''' <summary>
    ''' cornerRebar is copied only while corner bars are on; otherwise the copy keeps its own
    ''' default rebar. Every assignment rebuilds, and the last setter call leaves geometry that
    ''' reflects all copied values.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedFigure As New ReinforcementRectangle(Me.Point1.Clone, Me.Point2.Clone, Me.Rebar, Me.Units.Clone)
        clonedFigure.MaterialIndexProperty = Me.MaterialIndexProperty
        clonedFigure.OffsetToRebarCenter = Me.OffsetToRebarCenter
        clonedFigure.Rebar = Me.Rebar.Clone
        If Me.PlaceRebarsAtCorners = True Then
            clonedFigure.cornerRebar = Me.cornerRebar.Clone
        End If
        clonedFigure.RebarNrHorizontal = Me.RebarNrHorizontal
        clonedFigure.RebarNrVertical = Me.RebarNrVertical
        clonedFigure.InsertRebarLineOnTop = Me.InsertRebarLineOnTop
        clonedFigure.DrawReinforcementScaled = Me.DrawReinforcementScaled
        clonedFigure.UnscaledReinforcementDiameter = Me.UnscaledReinforcementDiameter
        clonedFigure.CreateSegmentsAndPolygons()
        clonedFigure.KeepConstantDuringDesign = Me.KeepConstantDuringDesign
        clonedFigure.PlaceRebarsAtCorners = Me.PlaceRebarsAtCorners
        clonedFigure.GrowFactor = Me.GrowFactor
        clonedFigure.cornerGrowFactor = Me.cornerGrowFactor
        Return clonedFigure
    End Function
End Class
