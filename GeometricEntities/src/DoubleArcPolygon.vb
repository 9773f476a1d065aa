' Turns a centre, four rim points and a direction into a closed outline of straight and arc
' segments held in one DoubleArc-typed polygon, and draws it with GDI+. Direction only decides how
' A, B, C and D map onto the working points pp, pq, pd and pc: Clockwise swaps A with B and C with
' D, and CreateSegmentsAndPolygons and Draw repeat that mapping identically. Every setter and
' transform rebuilds the segments, while Draw builds its own path in device pixels from the same
' points. The shape becomes a pie slice when the inner point sits on the centre, and full circles
' when the outer endpoints coincide.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Geometry

''' <summary>
''' The region between two concentric arcs around DoubleArcCenter: A to B on one arc, C to D on the
''' other, joined by radial lines. Its polygon is always typed DoubleArc.
''' </summary>
<System.Serializable()> Public Class DoubleArcPolygon
    Inherits IFigure

    Public Property DoubleArcCenter() As Geometry.Point
        Get
            Return _DoubleArcCenter
        End Get
        Set(ByVal Value As Geometry.Point)
            _DoubleArcCenter = Value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Dim _DoubleArcCenter As Geometry.Point

    Public Property DoubleArcPointA() As Geometry.Point
        Get
            Return _DoubleArcPointA
        End Get
        Set(ByVal Value As Geometry.Point)
            _DoubleArcPointA = Value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Dim _DoubleArcPointA As Geometry.Point
    Public Property DoubleArcPointB() As Geometry.Point
        Get
            Return _DoubleArcPointB
        End Get
        Set(ByVal Value As Geometry.Point)
            _DoubleArcPointB = Value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Dim _DoubleArcPointB As Geometry.Point

    Public Property DoubleArcPointC() As Geometry.Point
        Get
            Return _DoubleArcPointC
        End Get
        Set(ByVal Value As Geometry.Point)
            _DoubleArcPointC = Value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Dim _DoubleArcPointC As Geometry.Point

    Public Property DoubleArcPointD() As Geometry.Point
        Get
            Return _DoubleArcPointD
        End Get
        Set(ByVal Value As Geometry.Point)
            _DoubleArcPointD = Value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Dim _DoubleArcPointD As Geometry.Point

    ''' <summary>
    ''' Changes which point starts each arc; both the outline and the drawn path read it.
    ''' </summary>
    Public Property Direction As ArcDirection
        Get
            Return _Direction
        End Get
        Set(ByVal Value As ArcDirection)
            _Direction = Value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Dim _Direction As ArcDirection

    Public Enum ArcDirection
        Clockwise
        CounterClockwise
    End Enum


    ''' <summary>
    ''' After the direction swap, pp to pq is the arc through A and B and pd to pc the arc through C
    ''' and D. The inner point's distance from the centre selects between a sector and a ring sector
    ''' below.
    ''' </summary>
    Public Overrides Sub CreateSegmentsAndPolygons()
        Dim pp As Geometry.Point
        Dim Pq As Geometry.Point
        Dim Pd As Geometry.Point
        Dim Pc As Geometry.Point
        If Direction = ArcDirection.CounterClockwise Then
            pp = DoubleArcPointA.Clone
            pq = DoubleArcPointB.Clone
            pd = DoubleArcPointC.Clone
            pc = DoubleArcPointD.Clone
        Else
            pp = DoubleArcPointB.Clone
            pq = DoubleArcPointA.Clone
            pd = DoubleArcPointD.Clone
            pc = DoubleArcPointC.Clone
        End If

        Me.Segments = New List(Of Segment)
        Me.EdgeSegments = New List(Of Segment)
        Me.Polygons = New List(Of Polygon)

        ' The inner arc has no radius here, so the figure is a sector: a single full-circle arc
        ' when pp and pq lie within ZeroDist, otherwise a pie slice closed by lines pq to centre
        ' and centre to pp.
        If Geometry.Tools.DistanceBetweenPoints(pd, DoubleArcCenter) < Geometry.GeometricParameters.ZeroDist Then
            If Geometry.Tools.DistanceBetweenPoints(pp, pq) < Geometry.GeometricParameters.ZeroDist Then
                Dim s3 As New Segment(pp, pq, Geometry.SegmentType.CircleArc, DoubleArcCenter)
                Me.Segments.Add(s3)
                Me.EdgeSegments.Add(s3)
            Else
                Dim s1 As New Segment(pq, DoubleArcCenter, Geometry.SegmentType.Straight)
                Dim s2 As New Segment(DoubleArcCenter, pp, Geometry.SegmentType.Straight)
                Me.Segments.Add(s1)
                Me.EdgeSegments.Add(s1)
                Me.Segments.Add(s2)
                Me.EdgeSegments.Add(s2)
                Dim s3 As New Segment(pp, pq, Geometry.SegmentType.CircleArc, DoubleArcCenter)
                Me.Segments.Add(s3)
                Me.EdgeSegments.Add(s3)
            End If

        Else
            ' Ring sector: line pd to pp, arc pp to pq, line pq to pc, arc pd to pc. The radial
            ' lines are dropped only when pp and pq are exactly equal, leaving two whole arcs that
            ' outline a full ring; this test uses Equals while the sector case uses ZeroDist.
            If Not pp.Equals(pq) Then
                Dim s1 As New Segment(pd, pp, Geometry.SegmentType.Straight)
                Me.Segments.Add(s1)
                Me.EdgeSegments.Add(s1)
            End If
            Dim s3 As New Segment(pp, pq, Geometry.SegmentType.CircleArc, DoubleArcCenter)
            Me.Segments.Add(s3)
            Me.EdgeSegments.Add(s3)
            If Not pp.Equals(pq) Then
                Dim s2 As New Segment(pq, pc, Geometry.SegmentType.Straight)
                Me.Segments.Add(s2)
                Me.EdgeSegments.Add(s2)
            End If
            ' The inner arc runs from pd to pc, the same sense as the outer arc from pp to pq.
            Dim s4 As New Segment(pd, pc, Geometry.SegmentType.CircleArc, DoubleArcCenter)
            Me.Segments.Add(s4)
            Me.EdgeSegments.Add(s4)
        End If
        ' A single polygon shares the Segments list and is typed DoubleArc in both the sector and
        ' ring cases.
        Dim p As New Polygon
        p.Type = Geometry.PolygonType.DoubleArc
        p.Segments = Me.Segments
        p.MaterialIndexProperty = _MaterialIndexProperty
        Me.Polygons.Add(p)
    End Sub

    ''' <summary>
    ''' Delegates to the polygon from the last rebuild, so the result follows the current points.
    ''' </summary>
    Public Overrides Function PointInside(ByVal p As Geometry.Point) As Boolean
        For Each pol In Polygons
            If pol.PointInside(p) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Assigns backing fields directly so construction triggers one rebuild after all five points
    ''' and the direction are set.
    ''' </summary>
    Public Sub New(ByVal __DoubleArcCenter As Geometry.Point, ByVal __DoubleArcPointA As Geometry.Point, ByVal __DoubleArcPointB As Geometry.Point, ByVal __DoubleArcPointC As Geometry.Point, ByVal __DoubleArcPointD As Geometry.Point, ByVal __Direction As ArcDirection)
        MyBase.New()
        _DoubleArcCenter = __DoubleArcCenter
        _DoubleArcPointA = __DoubleArcPointA
        _DoubleArcPointB = __DoubleArcPointB
        _DoubleArcPointC = __DoubleArcPointC
        _DoubleArcPointD = __DoubleArcPointD
        _Direction = __Direction
        CreateSegmentsAndPolygons()
    End Sub

    ''' <summary>
    ''' All five points take the same offset, which leaves both radii and the angular span
    ''' unchanged.
    ''' </summary>
    Public Overrides Sub Translate(ByVal dx As Double, ByVal dy As Double)
        _DoubleArcCenter = _DoubleArcCenter.TranslateOrigin(-dx, -dy)
        _DoubleArcPointA = _DoubleArcPointA.TranslateOrigin(-dx, -dy)
        _DoubleArcPointB = _DoubleArcPointB.TranslateOrigin(-dx, -dy)
        _DoubleArcPointC = _DoubleArcPointC.TranslateOrigin(-dx, -dy)
        _DoubleArcPointD = _DoubleArcPointD.TranslateOrigin(-dx, -dy)
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Scaling about the origin multiplies both radii by factor; lengthUnit is not stored by this
    ''' class.
    ''' </summary>
    Public Overrides Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)
        _DoubleArcCenter = _DoubleArcCenter.Scale(factor)
        _DoubleArcPointA = _DoubleArcPointA.Scale(factor)
        _DoubleArcPointB = _DoubleArcPointB.Scale(factor)
        _DoubleArcPointC = _DoubleArcPointC.Scale(factor)
        _DoubleArcPointD = _DoubleArcPointD.Scale(factor)
        CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Rotate(ByVal aboutPoint As Geometry.Point, ByVal angleDegrees As Double)
        ' Each point is rotated about aboutPoint by the same shifted-frame sequence Circle uses;
        ' 180 degrees becomes pi.
        Dim angleRadians As Double = angleDegrees / 180 * Math.PI
        _DoubleArcCenter = _DoubleArcCenter.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y)
        _DoubleArcPointA = _DoubleArcPointA.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y)
        _DoubleArcPointB = _DoubleArcPointB.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y)
        _DoubleArcPointC = _DoubleArcPointC.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y)
        _DoubleArcPointD = _DoubleArcPointD.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y)
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Reflection reverses rotational sense, so the endpoints of each arc are swapped to keep them
    ''' in the order the unchanged Direction expects.
    ''' </summary>
    Public Overrides Sub Mirror(ByVal aboutAxis As SingleSegment)

        _DoubleArcCenter = Geometry.Tools.MirrorPointAboutAxis(_DoubleArcCenter, aboutAxis.Seg)
        Dim a = Geometry.Tools.MirrorPointAboutAxis(_DoubleArcPointA, aboutAxis.Seg)
        Dim b = Geometry.Tools.MirrorPointAboutAxis(_DoubleArcPointB, aboutAxis.Seg)
        Dim c = Geometry.Tools.MirrorPointAboutAxis(_DoubleArcPointC, aboutAxis.Seg)
        Dim d = Geometry.Tools.MirrorPointAboutAxis(_DoubleArcPointD, aboutAxis.Seg)
        _DoubleArcPointA = b.Clone
        _DoubleArcPointB = a.Clone
        _DoubleArcPointC = d.Clone
        _DoubleArcPointD = c.Clone
        CreateSegmentsAndPolygons()
    End Sub

    ''' <summary>
    ''' Draws in device pixels: the model points and the two bounding-square corners are transformed
    ''' first, radii are measured in pixels, and the path is stroked and filled with the transform
    ''' reset, then the caller's state is restored.
    ''' </summary>
    Public Overrides Sub Draw(g As Graphics, Pen As Pen, Brush As Brush)
        Try
            Dim pp As Geometry.Point
            Dim Pq As Geometry.Point
            Dim Pd As Geometry.Point
            Dim pc As Geometry.Point
            If Direction = ArcDirection.CounterClockwise Then
                pp = DoubleArcPointA.Clone
                pq = DoubleArcPointB.Clone
                pd = DoubleArcPointC.Clone
                pc = DoubleArcPointD.Clone
            Else
                pp = DoubleArcPointB.Clone
                pq = DoubleArcPointA.Clone
                pd = DoubleArcPointD.Clone
                pc = DoubleArcPointC.Clone
            End If

            Dim path As New System.Drawing.Drawing2D.GraphicsPath
            With path
                ' Entries 0 to 4 are the centre and the four working points; 5 and 6 are filled
                ' below as (x - r, y + r) for the outer and inner radius, used after
                ' transformation as the rectangle origin passed to AddArc.
                Dim r() As PointF = {New PointF(CSng(DoubleArcCenter.x), CSng(DoubleArcCenter.y)),
                                     New PointF(CSng(pp.x), CSng(pp.y)),
                                     New PointF(CSng(pq.x), CSng(pq.y)),
                                     New PointF(CSng(pd.x), CSng(pd.y)),
                                     New PointF(CSng(pc.x), CSng(pc.y)),
                                     Nothing,
                                     Nothing}
                Dim r1 As Double = Geometry.Tools.DistanceBetweenPoints(DoubleArcCenter, pp)
                Dim r2 As Double = Geometry.Tools.DistanceBetweenPoints(DoubleArcCenter, pd)
                r(5) = New PointF(CSng(DoubleArcCenter.x - r1), CSng(DoubleArcCenter.y + r1))
                r(6) = New PointF(CSng(DoubleArcCenter.x - r2), CSng(DoubleArcCenter.y + r2))
                g.Transform.TransformPoints(r)
                ' Equal model radii, including both zero, leave nothing to draw; the check sits
                ' before any path figure is added.
                If r1 = r2 Then Exit Sub
                ' Radii in pixels: with 50 pixels per unit and r1 = 2, radius1 is 100.
                Dim radius1 As Double = Math.Sqrt((r(0).X - r(1).X) ^ 2 + (r(0).Y - r(1).Y) ^ 2)
                Dim radius2 As Double = Math.Sqrt((r(0).X - r(3).X) ^ 2 + (r(0).Y - r(3).Y) ^ 2)
                ' These segments are built only to read their start angle theta1 and sweep
                ' TotalAngle.
                Dim s1 As New Segment(pp, pq, Geometry.SegmentType.CircleArc, DoubleArcCenter)
                Dim s2 As New Segment(pd, pc, Geometry.SegmentType.CircleArc, DoubleArcCenter)
                ' GDI+ measures arc angles clockwise, so theta1 and TotalAngle are negated. The
                ' ring path runs outer arc pp to pq, line pq to pc, inner arc backwards from pc to
                ' pd, line pd to pp; theta1 = 0 and TotalAngle = 90 give an outer sweep from 0 by
                ' -90 and an inner one from -90 by +90.
                If Geometry.Tools.DistanceBetweenPoints(pp, pq) > Geometry.GeometricParameters.ZeroDist Then
                    ' A zero pixel radius for the inner point gives a pie slice closed through the
                    ' centre.
                    If radius2 = 0.0 Then
                        .AddArc(New RectangleF(r(5), New SizeF(CSng(2 * radius1), CSng(2 * radius1))), CSng(-s1.theta1), CSng(-s1.TotalAngle))
                        .AddLine(r(2), r(0))
                        .AddLine(r(0), r(1))
                    Else
                        .AddArc(New RectangleF(r(5), New SizeF(CSng(2 * radius1), CSng(2 * radius1))), CSng(-s1.theta1), CSng(-s1.TotalAngle))
                        .AddLine(r(2), r(4))
                        .AddArc(New RectangleF(r(6), New SizeF(CSng(2 * radius2), CSng(2 * radius2))), CSng(-s2.theta1 - s2.TotalAngle), CSng(s2.TotalAngle))
                        .AddLine(r(3), r(1))
                    End If
                Else
                    .AddArc(New RectangleF(r(5), New SizeF(CSng(2 * radius1), CSng(2 * radius1))), CSng(-s1.theta1), CSng(-s1.TotalAngle))
                    ' Two full circles, each its own figure. Under the path's default alternate fill
                    ' mode the inner circle stays unfilled.
                    If radius2 > 0 Then .StartFigure() : .AddArc(New RectangleF(r(6), New SizeF(CSng(2 * radius2), CSng(2 * radius2))), CSng(-s2.theta1 - s2.TotalAngle), CSng(s2.TotalAngle))
                End If
                ' Closes the last open figure so the outline ends where it began.
                .CloseFigure()
            End With
            Dim state As System.Drawing.Drawing2D.GraphicsState = g.Save


            g.ResetTransform()
            g.DrawPath(Pen, path)
            g.FillPath(Brush, path)

            g.Restore(state)

        Catch
        End Try
    End Sub

    Public Overrides Function Clone() As Object
        Dim NewPol As New DoubleArcPolygon(Me.DoubleArcCenter.Clone, Me.DoubleArcPointA.Clone, Me.DoubleArcPointB.Clone, Me.DoubleArcPointC.Clone, Me.DoubleArcPointD.Clone, Me.Direction)
        With NewPol

            .MaterialIndexProperty = MaterialIndexProperty
            .Point1Fixed = Me.Point1Fixed
            .Point2Fixed = Me.Point2Fixed
        End With
        Return NewPol
    End Function

    Public Point1Fixed As Boolean
    Public Point2Fixed As Boolean


End Class
