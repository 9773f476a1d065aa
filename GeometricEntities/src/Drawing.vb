' Two serializable figures are defined here: a circular sector or circular segment built from a
' center and two arc end points, and a hollow circular ring built from an outer diameter D and a
' wall thickness t. Each figure keeps its defining points. Each constructor, property setter and
' transform ends with CreateSegmentsAndPolygons, which replaces Segments, EdgeSegments and
' Polygons with lists rebuilt from those points. PointInside answers from the rebuilt geometry.
' Draw maps the defining points through the Graphics transform, resets the transform, and draws
' and fills a GraphicsPath in device pixels before restoring the caller's state.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Geometry

<Serializable()>
Public Class ArcPolygon
    Inherits IFigure

    ''' <summary>
    ''' The five setters below each store their value and rebuild the whole geometry, so assigning
    ''' several of them in a row rebuilds once per assignment; the constructor and the transforms
    ''' write the backing fields directly and rebuild once at the end.
    ''' </summary>
    Private _PointCenter As Geometry.Point
    Public Property PointCenter As Geometry.Point
        Get
            Return _PointCenter
        End Get
        Set(value As Geometry.Point)
            _PointCenter = value
            CreateSegmentsAndPolygons()
        End Set
    End Property

    Private _Point1 As Geometry.Point
    Public Property Point1 As Geometry.Point
        Get
            Return _Point1
        End Get
        Set(value As Geometry.Point)
            _Point1 = value
            CreateSegmentsAndPolygons()
        End Set
    End Property

    Private _Point2 As Geometry.Point
    Public Property Point2 As Geometry.Point
        Get
            Return _Point2
        End Get
        Set(value As Geometry.Point)
            _Point2 = value
            CreateSegmentsAndPolygons()
        End Set
    End Property

    Private _Direction As ArcDirection
    Public Property Direction As ArcDirection
        Get
            Return _Direction
        End Get
        Set(value As ArcDirection)
            _Direction = value
            CreateSegmentsAndPolygons()
        End Set
    End Property

    Private _Type As ArcPolygonType
    Public Property Type As ArcPolygonType
        Get
            Return _Type
        End Get
        Set(value As ArcPolygonType)
            _Type = value
            CreateSegmentsAndPolygons()
        End Set
    End Property

    Public Enum ArcDirection
        Clockwise
        CounterClockwise
    End Enum
    Public Enum ArcPolygonType
        Sector
        Segment
    End Enum
    ''' <summary>
    ''' Point1Fixed and Point2Fixed are carried over by Clone; nothing else in this class reads
    ''' them.
    ''' </summary>
    Public Point1Fixed As Boolean
    Public Point2Fixed As Boolean
    ''' <summary>
    ''' Rebuilds the outline as one closed loop. The arc is always constructed from PointA to
    ''' PointB, and Clockwise is expressed by swapping the end points rather than by a different
    ''' segment type. For example, Clockwise with Point1 = (1,0) and Point2 = (0,1) builds the arc
    ''' from (0,1) to (1,0).
    ''' </summary>
    Public Overrides Sub CreateSegmentsAndPolygons()

        Segments = New List(Of Segment)
        EdgeSegments = New List(Of Segment)
        Polygons = New List(Of Polygon)

        ' When both end points coincide, the straight edges would have zero length, so only the
        ' arc is added; Draw renders this case as a full circle.
        Dim sameP1P2 As Boolean = Point1.Equals(Point2)
        Dim PointA As Geometry.Point
        Dim PointB As Geometry.Point

        If Direction = ArcDirection.CounterClockwise Then
            PointA = Point1.Clone
            PointB = Point2.Clone
        Else
            PointA = Point2.Clone
            PointB = Point1.Clone
        End If


        Select Case Type

            ' Sector loop order is PointB to center, center to PointA, then arc PointA to PointB,
            ' so consecutive segments share end points.
            Case ArcPolygonType.Sector
                If Not sameP1P2 Then
                    Dim SegmentCenterP2 As New Segment(PointB, PointCenter)
                    Segments.Add(SegmentCenterP2)
                    EdgeSegments.Add(SegmentCenterP2)
                End If
                If Not sameP1P2 Then
                    Dim SegmentP1Center As New Segment(PointCenter, PointA)
                    Segments.Add(SegmentP1Center)
                    EdgeSegments.Add(SegmentP1Center)
                End If
                Dim ArcSegmentP1P2 As New Segment(PointA, PointB, SegmentType.CircleArc, PointCenter)
                Segments.Add(ArcSegmentP1P2)
                EdgeSegments.Add(ArcSegmentP1P2)

            ' Circular segment loop is the arc PointA to PointB closed by the chord back from
            ' PointB to PointA.
            Case ArcPolygonType.Segment
                Dim ArcSegmentP2P1 As New Segment(PointA, PointB, SegmentType.CircleArc, PointCenter)
                Segments.Add(ArcSegmentP2P1)
                EdgeSegments.Add(ArcSegmentP2P1)
                If Not sameP1P2 Then
                    Dim SegmentP1P2 As New Segment(PointB, PointA)
                    Segments.Add(SegmentP1P2)
                    EdgeSegments.Add(SegmentP1P2)
                End If


        End Select

        ' The single polygon is given the same Segments list object and the figure's material
        ' index.
        Dim tmpPolygon As New Polygon
        tmpPolygon.Type = PolygonType.Normal
        tmpPolygon.Segments = Segments
        tmpPolygon.MaterialIndexProperty = _MaterialIndexProperty
        Polygons.Add(tmpPolygon)

    End Sub

    ''' <summary>
    ''' Returns the first CircleArc in Segments; every rebuild adds exactly one arc, so after
    ''' construction this is not Nothing.
    ''' </summary>
    Private Function GetArcSegment() As Segment
        For Each seg In Segments
            If seg.Type = SegmentType.CircleArc Then Return seg
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Arcs of 180 degrees or less, and a full 360, are tested through the polygons. A reflex arc
    ''' is tested against its complement: the arc from P2 back to P1 spans 360 minus the total, so
    ''' 270 becomes 90. A point strictly inside the radius is inside unless it falls in that
    ''' complementary part. Points exactly on the circle return False, because the distance test is
    ''' strict.
    ''' </summary>
    Public Overrides Function PointInside(p As Geometry.Point) As Boolean

        'special care if the arc is greater than 180, cause in this case the segment would extend
        'beyond the point1 or point2 (if CCW)
        Dim Arcseg As Segment = GetArcSegment()
        If Arcseg.TotalAngle > 180 And Arcseg.TotalAngle < 360 Then
            'we invert the point1-point2 so the Arcseg is < 180 representing the
            'same arc
            Dim tmparcseg As New Segment(Arcseg.P2, Arcseg.P1, SegmentType.CircleArc, Arcseg.ArcCenter)
            ' Sector: for a 270 degree sector, a point inside the radius but within the coordinate
            ' limits of the missing 90 degree wedge is rejected.
            If Me.Type = ArcPolygonType.Sector Then
                If Tools.DistanceBetweenPoints(Arcseg.ArcCenter, p) < Arcseg.Radius Then
                    If tmparcseg.PointInSegmentCoordinateLimits(p) Then Return False Else Return True
                Else
                    Return False
                End If
            Else
                ' Circular segment: a point inside the radius is rejected when
                ' Tools.PointInsideArcSegment places it in the small segment cut off by the
                ' complementary arc.
                If Tools.DistanceBetweenPoints(Arcseg.ArcCenter, p) < Arcseg.Radius Then
                    If Tools.PointInsideArcSegment(tmparcseg, p) Then Return False Else Return True
                Else
                    Return False
                End If

            End If

        Else
            For Each pol In Polygons
                If pol.PointInside(p) Then Return True
            Next
            Return False
        End If

    End Function
    ''' <summary>
    ''' Fields are assigned directly so the geometry is built once, after all five values are set.
    ''' </summary>
    Public Sub New(ByVal __PointCenter As Geometry.Point, ByVal __Point1 As Geometry.Point, ByVal __Point2 As Geometry.Point, ByVal __Type As ArcPolygonType, ByVal __Direction As ArcDirection)
        _PointCenter = __PointCenter
        _Point1 = __Point1
        _Point2 = __Point2
        _Type = __Type
        _Direction = __Direction
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' The offsets are negated because TranslateOrigin moves the coordinate origin, which matches
    ''' how Rotate moves to and back from aboutPoint.
    ''' </summary>
    Public Overrides Sub Translate(ByVal dx As Double, ByVal dy As Double)
        _PointCenter = _PointCenter.TranslateOrigin(-dx, -dy)
        _Point1 = _Point1.TranslateOrigin(-dx, -dy)
        _Point2 = _Point2.TranslateOrigin(-dx, -dy)
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Only the three defining points are scaled; the radius and arc follow from them on rebuild.
    ''' </summary>
    Public Overrides Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)
        _PointCenter = _PointCenter.Scale(factor)
        _Point1 = _Point1.Scale(factor)
        _Point2 = _Point2.Scale(factor)
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Degrees become radians (90 gives pi/2). Each point is expressed relative to aboutPoint, the
    ''' coordinate system is rotated by the negative angle, and the origin is moved back.
    ''' </summary>
    Public Overrides Sub Rotate(ByVal aboutPoint As Geometry.Point, ByVal angleDegrees As Double)
        Dim angleRadians As Double = angleDegrees / 180 * Math.PI
        _PointCenter = _PointCenter.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        _Point1 = _Point1.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        _Point2 = _Point2.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Mirroring reverses orientation, so the mirrored end points are exchanged (mirrored Point1
    ''' becomes Point2) to let the unchanged Direction still describe the mirrored arc. The Point1
    ''' and Point2 setters also rebuild.
    ''' </summary>
    Public Overrides Sub Mirror(ByVal aboutAxis As SingleSegment)
        _PointCenter = Geometry.Tools.MirrorPointAboutAxis(_PointCenter, aboutAxis.Seg)
        Dim MPoint1 As Geometry.Point = Geometry.Tools.MirrorPointAboutAxis(_Point1, aboutAxis.Seg)
        Dim MPoint2 As Geometry.Point = Geometry.Tools.MirrorPointAboutAxis(_Point2, aboutAxis.Seg)
        Point2 = MPoint1.Clone
        Point1 = MPoint2.Clone
        CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Draw(ByVal g As Graphics, Pen As System.Drawing.Pen, Brush As System.Drawing.Brush)

        Try
            ' Slots are 0 center, 1 PointA, 2 PointB, and 3 the corner (x - r, y + r) of the
            ' circle's bounding square in world units.
            Dim Points(3) As PointF

            Dim PointA As Geometry.Point
            Dim PointB As Geometry.Point

            If Direction = ArcDirection.CounterClockwise Then
                PointA = Point1.Clone
                PointB = Point2.Clone
            Else
                PointA = Point2.Clone
                PointB = Point1.Clone
            End If

            Points(0) = New PointF(PointCenter.x, PointCenter.y)
            Points(1) = New PointF(PointA.x, PointA.y)
            Points(2) = New PointF(PointB.x, PointB.y)
            Dim radius As Double = Geometry.Tools.DistanceBetweenPoints(PointA, PointCenter)
            Points(3) = New PointF(PointCenter.x - radius, PointCenter.y + radius)

            ' Transforming these points up front lets the path be built in device pixels after the
            ' transform is reset below.
            g.Transform.TransformPoints(Points)

            ' Radius in device pixels, measured from centre to PointA; the square of side 2 *
            ' radiusPixels assumes equal x and y scaling.
            Dim radiusPixels As Double = Math.Sqrt(Math.Pow(Points(0).X - Points(1).X, 2) + Math.Pow(Points(0).Y - Points(1).Y, 2))
            ' A zero pixel radius would give an empty bounding square, so nothing is drawn.
            If radiusPixels = 0 Then Return
            ' The square has a side of twice the pixel radius and starts at the transformed corner
            ' point.
            Dim rectF As New RectangleF(Points(3), New SizeF(2 * radiusPixels, 2 * radiusPixels))

            Dim Arcseg As Segment = GetArcSegment()

            Dim path As New System.Drawing.Drawing2D.GraphicsPath

            Dim samePoint As Boolean = PointA.Equals(PointB)
            With path
                ' Sweep angles are negated because device y points down. For example, theta1 = 30
                ' and TotalAngle = 90 give AddArc(rect, -30, -90), which appears counterclockwise
                ' on screen.
                If samePoint Then
                    .AddArc(rectF, 0, 360)
                ElseIf Type = ArcPolygonType.Sector Then
                    .AddLine(Points(0), Points(1))
                    .AddArc(rectF, -Arcseg.theta1, -Arcseg.TotalAngle)
                    .AddLine(Points(2), Points(0))
                Else
                    .AddArc(rectF, -Arcseg.theta1, -Arcseg.TotalAngle)
                    .AddLine(Points(2), Points(1))
                End If
            End With

            ' The state is saved before ResetTransform so the caller's transform is back in place
            ' afterwards.
            Dim tmpGState As GraphicsState = g.Save

            g.ResetTransform()
            g.DrawPath(Pen, path)
            g.FillPath(Brush, path)
            g.Restore(tmpGState)


        Catch

        End Try

    End Sub
    ''' <summary>
    ''' The constructor rebuilds the geometry from copied points; the fixed flags and material index
    ''' are then copied across.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim tmp As New ArcPolygon(PointCenter.Clone, Point1.Clone, Point2.Clone, Type, Direction)

        tmp.Point1Fixed = Point1Fixed
        tmp.Point2Fixed = Point2Fixed
        tmp.MaterialIndexProperty = MaterialIndexProperty
        Return tmp

    End Function

End Class

''' <summary>
''' Hollow circular section whose five points are placed by a local and a global cardinal point.
''' </summary>
<Serializable()>
Public Class CHSPolygon
    Inherits IFigure

    ''' <summary>
    ''' CardinalPointIndex is only carried over by Clone in this class.
    ''' </summary>
    Public CardinalPointIndex As Integer

    Private _D As Double
    Property D As Double
        Get
            Return _D
        End Get
        Set(value As Double)
            ' Changing D or t refills Points where the section now lies before rebuilding.
            _D = value
            RefillPoints(Points, AddressOf FillPoints, 2, 3, 4)
            CreateSegmentsAndPolygons()
        End Set
    End Property

    Private _t As Double
    Property t As Double
        Get
            Return _t
        End Get
        Set(value As Double)
            _t = value
            RefillPoints(Points, AddressOf FillPoints, 2, 3, 4)
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' Neither cardinal point setter rebuilds; the cardinal points only take effect when FillPoints
    ''' runs.
    ''' </summary>
    Private _CardinalPointGlobal As Geometry.Point
    Public Property CardinalPointGlobal() As Geometry.Point
        Get
            Return _CardinalPointGlobal
        End Get
        Set(ByVal Value As Geometry.Point)
            _CardinalPointGlobal = Value
        End Set
    End Property

    Private _CardinalPointLocal As Geometry.Point
    Public Property CardinalPointLocal() As Geometry.Point
        Get
            Return _CardinalPointLocal
        End Get
        Set(ByVal Value As Geometry.Point)
            _CardinalPointLocal = Value
        End Set
    End Property

    Public Points As New List(Of Geometry.Point) 'points defining the CHS in the local coord system
    ''' <summary>
    ''' Appends five local points to whatever Points already holds: 0 on the outer rim, 1 on the
    ''' inner rim, 2 the center, and 3 and 4 at (-D/2, D/2) and (D/2, D/2). With D = 100 and t = 5
    ''' these are (50,0), (45,0), (0,0), (-50,50) and (50,50). If either cardinal point is Nothing,
    ''' nothing is added.
    ''' </summary>
    Public Sub FillPoints()

        If CardinalPointGlobal IsNot Nothing And CardinalPointLocal IsNot Nothing Then
            With Points
                .Add(New Geometry.Point(D / 2, 0))
                .Add(New Geometry.Point(D / 2 - t, 0))
                .Add(New Geometry.Point(0, 0))
                .Add(New Geometry.Point(-D / 2, D / 2))
                .Add(New Geometry.Point(D / 2, D / 2))
            End With

            For i = 1 To Points.Count
                ' The origin moves to the local cardinal point and then back by the global one, so
                ' the local cardinal point lands on the global one; RotateSystem(0) leaves
                ' orientation unchanged.
                Points(i - 1) = Points(i - 1).TranslateOrigin(CardinalPointLocal.x, CardinalPointLocal.y).RotateSystem(0).TranslateOrigin(-CardinalPointGlobal.x, -CardinalPointGlobal.y)
            Next
        End If

    End Sub
    ''' <summary>
    ''' With no points the previous lists stay as they are. Otherwise both walls are full circles
    ''' around Points(2), each starting and ending at its own rim point; Points(3) and Points(4) are
    ''' not used here.
    ''' </summary>
    Public Overrides Sub CreateSegmentsAndPolygons()

        If Points.Count = 0 Then Return

        Segments = New List(Of Segment)
        EdgeSegments = New List(Of Segment)
        Polygons = New List(Of Polygon)

        'define the local segments/polygons
        Dim Lsegments As New List(Of Segment)
        Dim Lpolygon As New Polygon

        ' Outer wall: start and end are both Points(0), giving a closed circle of radius D/2.
        Dim s0 As New Segment(Points(0), Points(0), SegmentType.CircleArc, Points(2))
        EdgeSegments.Add(s0)

        ' Inner wall through Points(1); both circles together form one DoubleArc polygon.
        Dim s1 As New Segment(Points(1), Points(1), SegmentType.CircleArc, Points(2))
        EdgeSegments.Add(s1)
        Lsegments.Add(s0)
        Lsegments.Add(s1)
        Lpolygon.Segments = Lsegments
        Lpolygon.MaterialIndexProperty = _MaterialIndexProperty
        Lpolygon.Type = PolygonType.DoubleArc
        Polygons.Add(Lpolygon)

        'add them in the OverAllSegments
        Segments.AddRange(Lsegments)

    End Sub
    ''' <summary>
    ''' Relies on the DoubleArc polygon from the last rebuild; Polygons(0) exists only once a
    ''' rebuild has run with points.
    ''' </summary>
    Public Overrides Function PointInside(p As Geometry.Point) As Boolean
        Return Polygons(0).PointInside(p)
    End Function
    ''' <summary>
    ''' The backing fields are written directly so the D and t setters do not refill points before
    ''' the cardinal points are set.
    ''' </summary>
    Public Sub New(ByVal __D As Double, ByVal __t As Double, ByVal __CardinalPointGlobal As Geometry.Point, ByVal __CardinalPointLocal As Geometry.Point)
        _D = __D
        _t = __t
        Me.CardinalPointGlobal = __CardinalPointGlobal
        Me.CardinalPointLocal = __CardinalPointLocal
        FillPoints()
        CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Translate(ByVal dx As Double, ByVal dy As Double)
        For i = 1 To Points.Count
            Points(i - 1) = Points(i - 1).TranslateOrigin(-dx, -dy)
        Next
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' D and t are scaled together with the points so that Draw's D-based corners stay consistent
    ''' with the scaled rim points.
    ''' </summary>
    Public Overrides Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)
        _D *= factor : _t *= factor
        ScalePoints(Points, factor)
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' The ring is symmetric, but rotation still moves its center and rim points around aboutPoint.
    ''' </summary>
    Public Overrides Sub Rotate(ByVal aboutPoint As Geometry.Point, ByVal angleDegrees As Double)
        Dim angleRadians As Double = angleDegrees / 180 * Math.PI
        For i = 1 To Points.Count
            Points(i - 1) = Points(i - 1).TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        Next
        CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Mirror(ByVal aboutAxis As SingleSegment)
        'the polygons
        For i = 1 To Points.Count
            Points(i - 1) = Geometry.Tools.MirrorPointAboutAxis(Points(i - 1), aboutAxis.Seg)
        Next
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Outer and inner circles go into one path as separate figures. Under the default alternate
    ''' fill mode the inner disc is left unfilled, so only the ring is painted.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics, Pen As System.Drawing.Pen, Brush As System.Drawing.Brush)
        Try
            Dim Points(2) As PointF

            Dim path As New System.Drawing.Drawing2D.GraphicsPath
            With path
                Dim PointCenter As New PointF(Me.Points(2).x, Me.Points(2).y)

                'points outer
                Dim outerRimPoint As New PointF(Me.Points(0).x, Me.Points(0).y)

                Points = New PointF(2) {}
                Points(0) = PointCenter
                ' The corner is the center offset by (-D/2, +D/2) in world units. The pixel radius
                ' is measured from the transformed center to the transformed rim point.
                Points(1) = New PointF(PointCenter.X - Me.D / 2, PointCenter.Y + Me.D / 2)
                Points(2) = outerRimPoint

                g.Transform.TransformPoints(Points)

                Dim radiusPixels As Double = Math.Sqrt(Math.Pow(Points(2).X - Points(0).X, 2) + Math.Pow(Points(2).Y - Points(0).Y, 2))
                Dim rectF As New RectangleF(Points(1).X, Points(1).Y, 2 * radiusPixels, 2 * radiusPixels)
                .AddArc(rectF, 0, 360)
                .StartFigure()

                'the points inner
                Dim innerRimPoint As New PointF(Me.Points(1).x, Me.Points(1).y)
                Points = New PointF(2) {}
                Points(0) = PointCenter
                ' Inner corner is moved inward by t, matching radius D/2 - t; with D = 100 and t =
                ' 5 it is (cx - 45, cy + 45).
                Points(1) = New PointF(PointCenter.X - Me.D / 2 + Me.t, PointCenter.Y + Me.D / 2 - Me.t)
                Points(2) = innerRimPoint

                g.Transform.TransformPoints(Points)

                radiusPixels = Math.Sqrt(Math.Pow(Points(2).X - Points(0).X, 2) + Math.Pow(Points(2).Y - Points(0).Y, 2))
                rectF = New RectangleF(Points(1).X, Points(1).Y, 2 * radiusPixels, 2 * radiusPixels)
                .AddArc(rectF, 0, 360)

                path.CloseFigure()

            End With

            ' The state is saved before ResetTransform because the path is already in device
            ' pixels; restoring returns the caller's transform.
            Dim tmpGState As GraphicsState = g.Save

            g.ResetTransform()
            g.DrawPath(Pen, path)
            g.FillPath(Brush, path)
            g.Restore(tmpGState)


        Catch

        End Try

    End Sub
    ''' <summary>
    ''' The constructor fills points from the cardinal points. The list is then replaced by a new
    ''' list with this figure's current entries, so translations and rotations carry over, and the
    ''' geometry is rebuilt from it.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim tmp As New CHSPolygon(D, t, CardinalPointGlobal.Clone, CardinalPointLocal.Clone)

        tmp.MaterialIndexProperty = MaterialIndexProperty

        tmp.Points = New List(Of Geometry.Point)(Points)
        tmp.CreateSegmentsAndPolygons() 'if all points were deleted and then forced to be added again

        tmp.UserDims = UserDims
        tmp.Name = Name
        tmp.Regulation = Regulation
        tmp.CardinalPointIndex = CardinalPointIndex

        Return tmp

    End Function
End Class
