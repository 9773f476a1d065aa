' Models a ring of equally spaced circular rebars around a centre point as a figure. PointCenter
' and PointOther fix a reference circle, and OffsetToRebarCenter moves the rebar centres onto a
' concentric circle inside or outside it. Every property setter and each transform calls
' CreateSegmentsAndPolygons. That call first rebuilds the rebar circles and ParallelSegment
' through CreateCircles, then derives one full-circle segment and one DoubleArc polygon per rebar.
' PointInside, Draw and Clone all work from the rebuilt circles, so they reflect the current
' property values.
Imports System.Math
Imports Geometry
Imports Parameters

<Serializable()>
Public Class ReinforcementCircle
    Inherits IFigure
    ''' <summary>
    ''' Unit settings used to convert the rebar diameter into the length unit; the constructor
    ''' stores the result of Units.Clone, and Scale overwrites its Length.
    ''' </summary>
    Public Units As Units
    ''' <summary>
    ''' Circles concentric to _MainSegment defining the rebar arrangement (should not be saved in XML)
    ''' </summary>
    Private _Circles As New List(Of Circle)
    ''' <summary>
    ''' Returns the live list. Each rebuild assigns a new list to _Circles, so a reference a caller
    ''' keeps goes stale after any property change or transform.
    ''' </summary>
    Public ReadOnly Property Circles() As List(Of Circle)
        Get
            Return _Circles
        End Get
    End Property
    ''' <summary>
    ''' Copied onto each rebar circle; like every setter here, changing it rebuilds all circles,
    ''' segments and polygons.
    ''' </summary>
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
    Private _ParallelSegment As SingleSegment
    Public ReadOnly Property ParallelSegment() As SingleSegment
        Get
            Return _ParallelSegment
        End Get
    End Property
    ''' <summary>
    ''' In the current length unit. It is copied to each circle, used by PointInside as the width of
    ''' the band around ParallelSegment, and multiplied by Scale.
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
    ''' Centre of the reference circle and of the rebar ring; every rebar after the first is rotated
    ''' about this point.
    ''' </summary>
    Private _PointCenter As Point
    Public Property PointCenter() As Point
        Get
            Return _PointCenter
        End Get
        Set(ByVal value As Point)
            _PointCenter = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' Its distance from PointCenter is the reference radius, and the first rebar centre is derived
    ''' from it.
    ''' </summary>
    Private _PointOther As Point
    Public Property PointOther() As Point
        Get
            Return _PointOther
        End Get
        Set(ByVal value As Point)
            _PointOther = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' Assigned to every circle; its Diameter, given in Units.RebarDiameter, is converted to
    ''' Units.Length to size the circles.
    ''' </summary>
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
    ''' Values below 2 give a single rebar, because the cloning loop in CreateCircles then does not
    ''' run.
    ''' </summary>
    Private _RebarNr As Int32 = 4
    Public Property RebarNr() As Int32
        Get
            Return _RebarNr
        End Get
        Set(ByVal value As Int32)
            _RebarNr = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' Radial distance between the reference circle and the circle of rebar centres;
    ''' InsertRebarLineOnTop decides the direction.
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
    ''' True moves the rebar centres outwards by OffsetToRebarCenter; False, the default, moves them
    ''' inwards.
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
    ''' Rebuilds _Circles and _ParallelSegment from the current properties.
    ''' CreateSegmentsAndPolygons needs both before it can derive segments.
    ''' </summary>
    Private Sub CreateCircles()
        ' A reinforced circle is represented by multiple polygon with circular segments
        _Circles = New List(Of Circle)

        ' A closed arc from PointOther back to itself about PointCenter, read here only for its
        ' radius.
        Dim MainSegment As New Segment(PointOther, PointOther, SegmentType.CircleArc, PointCenter)

        Dim outwards As Int32 = 1
        If InsertRebarLineOnTop = False Then outwards = -1
        ' The factor is (outwards × offset + radius) / radius. With radius 0.20 and offset 0.04 it
        ' is 0.8 inwards and 1.2 outwards, which gives rebar centres at radius 0.16 or 0.24.
        Dim ScaledPoint As Point = Tools.FindNewP2AfterScale(PointCenter, PointOther, (outwards * OffsetToRebarCenter + MainSegment.Radius) / MainSegment.Radius)
        ' The full circle through ScaledPoint about PointCenter, on which all rebar centres lie;
        ' PointInside builds its band from it.
        _ParallelSegment = New SingleSegment(New Segment(ScaledPoint, ScaledPoint, SegmentType.CircleArc, PointCenter))

        ' The first rebar sits on ScaledPoint; every other rebar is a clone of it.
        Dim rebarCircle As New Circle(ScaledPoint, UnitsConverter.ConvertLength(Rebar.Diameter, Units.RebarDiameter, Units.Length), Units)
        rebarCircle.MaterialIndexProperty = MaterialIndexProperty
        rebarCircle.Rebar = Rebar
        rebarCircle.IsReinforcement = True
        rebarCircle.DrawReinforcementScaled = DrawReinforcementScaled
        rebarCircle.UnscaledReinforcementDiameter = UnscaledReinforcementDiameter
        rebarCircle.KeepConstantDuringDesign = KeepConstantDuringDesign
        rebarCircle.GrowFactor = GrowFactor
        Me._Circles.Add(rebarCircle)

        Dim CurrentAngle As Double = 0.0#
        ' With RebarNr 4, DeltaAngle is 90 and the loop adds clones at 90, 180 and 270 degrees,
        ' four rebars in all. With RebarNr 0, DeltaAngle is infinite but the loop never runs, so
        ' one rebar remains.
        Dim DeltaAngle As Double = 360.0# / RebarNr
        For i As Int32 = 2 To RebarNr
            CurrentAngle += DeltaAngle
            ' Each clone is rotated from the unrotated original by the accumulated angle, so
            ' rotation errors do not build up from clone to clone.
            Dim newRebarCircle As Circle = rebarCircle.Clone
            newRebarCircle.Rotate(PointCenter, CurrentAngle)
            Me._Circles.Add(newRebarCircle)
        Next
    End Sub
    ''' <summary>
    ''' CreateCircles must run first because the loop reads the freshly built _Circles. The
    ''' collections then hold one entry per rebar, in _Circles order.
    ''' </summary>
    Public Overrides Sub CreateSegmentsAndPolygons()
        ' Resets collections. Needs extension in case you want to add more segments (like double arcs...)
        CreateCircles()
        Segments = New List(Of Segment)
        EdgeSegments = New List(Of Segment)
        Polygons = New List(Of Polygon)
        For Each c As Circle In _Circles
            ' The rightmost point of the circle; an arc from it back to itself about the centre
            ' traces the whole rebar outline. For example, centre (0.10, 0.05) with diameter 0.02
            ' gives (0.11, 0.05).
            Dim refPoint As New Point(c.Center.x + c.Diameter / 2, c.Center.y)
            Dim refSeg As New Segment(refPoint, refPoint, SegmentType.CircleArc, c.Center)
            ' The same Segment object goes into Segments, EdgeSegments and the polygon's segment
            ' list.
            Segments.Add(refSeg)
            EdgeSegments.Add(refSeg)
            Dim poly As New Polygon
            poly.IsReinforcement = True
            poly.Type = PolygonType.DoubleArc
            poly.KeepConstantDuringDesign = KeepConstantDuringDesign
            poly.GrowFactor = GrowFactor
            Dim segs As New List(Of Segment)
            segs.Add(refSeg)
            poly.Segments = segs
            poly.MaterialIndexProperty = Me._MaterialIndexProperty
            Polygons.Add(poly)
        Next
    End Sub
    ''' <summary>
    ''' True if p is in any rebar circle, or else in the annulus of width
    ''' UnscaledReinforcementDiameter centred on ParallelSegment. Points between rebars on that
    ''' circle therefore count as inside.
    ''' </summary>
    Public Overrides Function PointInside(ByVal p As Geometry.Point) As Boolean
        ' Is the distance from p the center of a circle?
        For Each circ As Circle In _Circles
            If circ.PointInside(p) = True Then Return True
        Next

        ' No unreinforced polygon defined for ReinforcementCircle.
        ' We assume the correct rebar positioned to check in.
        Dim p1 As Point = Tools.FindNewP2AfterScale(ParallelSegment.Seg.ArcCenter, ParallelSegment.Seg.P1, (ParallelSegment.Seg.Radius + Me.UnscaledReinforcementDiameter / 2) / ParallelSegment.Seg.Radius)
        ' p1 and p2 lie at radius R plus and minus half the diameter; with R 0.16 and diameter
        ' 0.01 the factors are 0.165/0.16 and 0.155/0.16.
        Dim p2 As Point = Tools.FindNewP2AfterScale(ParallelSegment.Seg.ArcCenter, ParallelSegment.Seg.P1, (ParallelSegment.Seg.Radius - Me.UnscaledReinforcementDiameter / 2) / ParallelSegment.Seg.Radius)
        ' The double-arc polygon bounded by the two radii is the annulus tested next.
        Dim pol As New DoubleArcPolygon(ParallelSegment.Seg.ArcCenter, p1, p1, p2, p2, DoubleArcPolygon.ArcDirection.CounterClockwise)
        If pol.PointInside(p) = True Then Return True
        Return False
    End Function

    ''' <summary>
    ''' The constructor assigns the backing fields directly and rebuilds once. Units must be set
    ''' before that call because CreateCircles reads it.
    ''' </summary>
    Public Sub New(ByVal __PointCenter As Geometry.Point, ByVal __PointOther As Geometry.Point, ByVal __Rebar As ReinforcementRebar, ByVal _Units As Units)
        _PointCenter = __PointCenter
        _PointOther = __PointOther
        _Rebar = __Rebar
        Me.Units = _Units.Clone
        Me.CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' TranslateOrigin is given the negated offsets. Each point setter rebuilds, and the final call
    ''' rebuilds once more with both points moved.
    ''' </summary>
    Public Overrides Sub Translate(ByVal dx As Double, ByVal dy As Double)
        PointCenter = PointCenter.TranslateOrigin(-dx, -dy)
        PointOther = PointOther.TranslateOrigin(-dx, -dy)
        Me.CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Writes backing fields rather than properties so the rebuild happens once, after Units.Length
    ''' holds the new unit; factor 100 turns an offset of 0.04 into 4. The rebar diameter is not
    ''' multiplied but converted again into the new unit by CreateCircles.
    ''' </summary>
    Public Overrides Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)
        Units.Length = lengthUnit
        _PointCenter = _PointCenter.Scale(factor)
        _PointOther = _PointOther.Scale(factor)
        _OffsetToRebarCenter *= factor : _UnscaledReinforcementDiameter *= factor
        Me.CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Each point is shifted to an origin at aboutPoint, turned with RotateSystem by the negated
    ''' angle in radians, and shifted back.
    ''' </summary>
    Public Overrides Sub Rotate(ByVal aboutPoint As Geometry.Point, ByVal angleDegrees As Double)
        Dim angleRadians As Double = angleDegrees / 180.0# * PI
        PointCenter = PointCenter.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        PointOther = PointOther.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        Me.CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' The ring is rebuilt from the mirrored defining points rather than mirrored circle by circle.
    ''' </summary>
    Public Overrides Sub Mirror(ByVal aboutAxis As SingleSegment)
        PointCenter = Tools.MirrorPointAboutAxis(PointCenter, aboutAxis.Seg)
        PointOther = Tools.MirrorPointAboutAxis(PointOther, aboutAxis.Seg)
        Me.CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Draws only the rebar circles; ParallelSegment is not drawn.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Drawing.Graphics, ByVal Pen As Drawing.Pen, ByVal Brush As Drawing.Brush)
        For Each circ As Circle In _Circles
            circ.Draw(g, Pen, Brush)
        Next
    End Sub
    ''' <summary>
    ''' The constructor receives the original Rebar, which the next assignment replaces with
    ''' Rebar.Clone so the copy does not hold that object. Every setter rebuilds, so the copy's
    ''' final geometry reflects all copied values.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedFigure As New ReinforcementCircle(Me.PointCenter.Clone, Me.PointOther.Clone, Me.Rebar, Me.Units.Clone)
        clonedFigure.MaterialIndexProperty = Me.MaterialIndexProperty
        clonedFigure.OffsetToRebarCenter = Me.OffsetToRebarCenter
        clonedFigure.Rebar = Me.Rebar.Clone
        clonedFigure.RebarNr = Me.RebarNr
        clonedFigure.InsertRebarLineOnTop = Me.InsertRebarLineOnTop
        clonedFigure.DrawReinforcementScaled = Me.DrawReinforcementScaled
        clonedFigure.UnscaledReinforcementDiameter = Me.UnscaledReinforcementDiameter
        clonedFigure.CreateSegmentsAndPolygons()
        clonedFigure.KeepConstantDuringDesign = Me.KeepConstantDuringDesign
        clonedFigure.GrowFactor = Me.GrowFactor
        Return clonedFigure
    End Function
End Class
