' Models a channel-shaped (U) cross-section with optional root fillets as a figure. Its dimensions
' become 18 local points, which are placed by a cardinal-point shift and a rotation, and every
' later edit works on those points. CreateSegmentsAndPolygons rebuilds the segment, edge and
' polygon lists from the points, so it must follow any change to them; that is why each dimension
' setter, transform and Clone ends with it. PointInside and Draw read the same fixed point
' indices. Draw takes arc orientation from the points through angle and IsMirror, not from the
' stored rotation.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Geometry
Imports Geometry.Tools

<Serializable()>
Public Class UPolygon : Inherits GeometricEntities.IFigure

    ''' <summary>
    ''' Section dimensions as FillPoints uses them: h is the total height, b the flange width from
    ''' the web's outer face, tf the flange thickness, tw the web thickness centred on x = 0, and r
    ''' the root fillet radius, where zero gives sharp inner corners.
    ''' </summary>
    Dim _h, _b, _tf, _tw, _r As Double
    Private _CardinalPointGlobal As Geometry.Point
    Private _CardinalPointLocal As Geometry.Point
    ''' <summary>
    ''' Read only by FillPoints, when the points are built from the dimensions.
    ''' </summary>
    Private RotationAngleDegrees As Double

    Public CardinalPointIndex As Integer

    ''' <summary>
    ''' Fixed index layout used throughout: 0 is the cardinal point at the origin and 1–8 are the
    ''' outline corners in order, starting at the web's outer bottom corner. 9–11 are the top
    ''' fillet's flange point, web point and centre, and 12–14 the bottom fillet's web point, flange
    ''' point and centre. 15 and 16 repeat 10 and 12, and 17 lies r from point 0.
    ''' </summary>
    Public Points As New List(Of Geometry.Point)
    Public Property h() As Double
        Get
            Return _h
        End Get
        Set(ByVal value As Double)
            ' Each dimension setter passes FillPoints to RefillPoints with the indices 0, 2 and 3,
            ' then rebuilds the segments; the constructor assigns the fields directly instead.
            _h = value : RefillPoints(Points, AddressOf FillPoints, 0, 2, 3) : CreateSegmentsAndPolygons()
        End Set
    End Property
    Public Property b() As Double
        Get
            Return _b
        End Get
        Set(ByVal value As Double)
            _b = value : RefillPoints(Points, AddressOf FillPoints, 0, 2, 3) : CreateSegmentsAndPolygons()
        End Set
    End Property
    Public Property tf() As Double
        Get
            Return _tf
        End Get
        Set(ByVal value As Double)
            _tf = value : RefillPoints(Points, AddressOf FillPoints, 0, 2, 3) : CreateSegmentsAndPolygons()
        End Set
    End Property
    Public Property tw() As Double
        Get
            Return _tw
        End Get
        Set(ByVal value As Double)
            _tw = value : RefillPoints(Points, AddressOf FillPoints, 0, 2, 3) : CreateSegmentsAndPolygons()
        End Set
    End Property
    Public Property r() As Double
        Get
            Return _r
        End Get
        Set(ByVal value As Double)
            _r = value : RefillPoints(Points, AddressOf FillPoints, 0, 2, 3) : CreateSegmentsAndPolygons()
        End Set
    End Property
    Public Property CardinalPointGlobal() As Geometry.Point
        Get
            Return _CardinalPointGlobal
        End Get
        Set(ByVal value As Geometry.Point)
            _CardinalPointGlobal = value
        End Set
    End Property
    Public Property CardinalPointLocal() As Geometry.Point
        Get
            Return _CardinalPointLocal
        End Get
        Set(ByVal value As Geometry.Point)
            _CardinalPointLocal = value
        End Set
    End Property
    ''' <summary>
    ''' Direction of the top flange's outer edge from point 2 to point 3, which runs along +x in
    ''' local coordinates. The unit vector's y and x components go to GetAngleInDegrees, so after a
    ''' rotation or mirror this reflects the section's current orientation for Draw.
    ''' </summary>
    Function angle() As Double

        Dim l As Double = DistanceBetweenPoints(Points(3), Points(2))
        Dim v As New Geometry.Point(Points(3).x - Points(2).x, Points(3).y - Points(2).y)

        Return GetAngleInDegrees(v.y / l, v.x / l)

    End Function
    ''' <summary>
    ''' Sign of the cross product of the vectors from point 0 to points 2 and 3. Locally this is
    ''' (-tw/2)(h/2) - (h/2)(b - tw/2) = -b·h/2, e.g. -8000 for h = 200 and b = 80, so a section
    ''' placed only by translation and rotation returns False and a reflection by Mirror turns it
    ''' positive.
    ''' </summary>
    Function IsMirror() As Boolean

        Dim v1 As New Geometry.Point(Points(2).x - Points(0).x, Points(2).y - Points(0).y)
        Dim v2 As New Geometry.Point(Points(3).x - Points(0).x, Points(3).y - Points(0).y)

        Return v1.x * v2.y - v1.y * v2.x > 0

    End Function
    ''' <summary>
    ''' Appends the 18 points only when both cardinal points are set; otherwise
    ''' CreateSegmentsAndPolygons finds the list empty. With h = 200, b = 80, tf = 10, tw = 6 and r
    ''' = 8, point 3 is (77, 100) and point 5 is (3, 90). Fillet points 9 and 10 and centre 11 are
    ''' then (11, 90), (3, 82) and (11, 82).
    ''' </summary>
    Sub FillPoints()
        If Not CardinalPointGlobal Is Nothing And Not CardinalPointLocal Is Nothing Then
            With Points
                .Add(New Geometry.Point(0, 0)) 'Cardinal point Index=0
                .Add(New Geometry.Point(-tw / 2, -h / 2))
                .Add(New Geometry.Point(-tw / 2, +h / 2))
                .Add(New Geometry.Point(-tw / 2 + b, +h / 2))
                .Add(New Geometry.Point(-tw / 2 + b, +h / 2 - tf))
                .Add(New Geometry.Point(tw / 2, +h / 2 - tf))
                .Add(New Geometry.Point(tw / 2, -h / 2 + tf))
                .Add(New Geometry.Point(-tw / 2 + b, -h / 2 + tf))
                .Add(New Geometry.Point(-tw / 2 + b, -h / 2))
                .Add(New Geometry.Point(+tw / 2 + r, h / 2 - tf))
                .Add(New Geometry.Point(tw / 2, h / 2 - (r + tf)))
                .Add(New Geometry.Point(+tw / 2 + r, h / 2 - (r + tf)))
                .Add(New Geometry.Point(tw / 2, -h / 2 + (r + tf)))
                .Add(New Geometry.Point(tw / 2 + r, -h / 2 + tf))
                .Add(New Geometry.Point(tw / 2 + r, -h / 2 + (r + tf)))
                .Add(New Geometry.Point(tw / 2, +h / 2 - tf - r))
                .Add(New Geometry.Point(tw / 2, -h / 2 + tf + r))
                .Add(New Geometry.Point(r, 0))
            End With
            'Translate to the CardinalPoints

            'Translates to the current cd
            'then rotates 
            'and then translates back
            For i = 1 To Points.Count
                ' Each point is shifted by the local cardinal point, rotated by the angle in
                ' radians negated (90 degrees gives -π/2), then shifted by the global cardinal
                ' point.
                Points(i - 1) = Points(i - 1).TranslateOrigin(CardinalPointLocal.x, CardinalPointLocal.y).RotateSystem(-(RotationAngleDegrees / 180 * Math.PI)).TranslateOrigin(-CardinalPointGlobal.x, -CardinalPointGlobal.y)
            Next

        End If
    End Sub
    Public Overrides Sub CreateSegmentsAndPolygons()
        ' With no points the fixed indices below would be out of range, so the previous lists are
        ' left in place.
        If Points.Count = 0 Then Return

        ' The three inherited lists are replaced rather than cleared, so anything holding the old
        ' lists keeps the old geometry.
        Segments = New List(Of Segment)
        EdgeSegments = New List(Of Segment)
        Polygons = New List(Of Polygon)

        'Fill Local arrayLists
        Dim PolySegments As New List(Of Segment)
        Dim Polygon As New Polygon
        Dim seg12, seg23, seg34, seg45, seg56, seg67, seg78, seg81 As Segment

        'Flange
        seg12 = New Segment(Points(1), Points(2))
        ' Only the outer faces 1–2, 2–3, 3–4, 7–8 and 8–1 become edges here. The inner faces 4–5,
        ' 5–6 and 6–7 belong to the polygon only, and their trimmed versions are added as edges at
        ' the end.
        EdgeSegments.Add(seg12)

        'Web
        seg23 = New Segment(Points(2), Points(3))
        EdgeSegments.Add(seg23)
        'Flange
        seg34 = New Segment(Points(3), Points(4))
        EdgeSegments.Add(seg34)

        'Flange
        seg45 = New Segment(Points(4), Points(5))
        seg56 = New Segment(Points(5), Points(6))
        'Web
        seg67 = New Segment(Points(6), Points(7))

        'Flange
        seg78 = New Segment(Points(7), Points(8))
        EdgeSegments.Add(seg78)

        'Web
        seg81 = New Segment(Points(8), Points(1))
        EdgeSegments.Add(seg81)
        PolySegments.Add(seg12)
        PolySegments.Add(seg23)
        PolySegments.Add(seg34)
        PolySegments.Add(seg45)
        PolySegments.Add(seg56)
        PolySegments.Add(seg67)
        PolySegments.Add(seg78)
        PolySegments.Add(seg81)
        ' The main polygon is the closed sharp-cornered outline from 1 to 8 and back to 1,
        ' carrying the figure's material index.
        Polygon.Segments = PolySegments : Polygon.MaterialIndexProperty = _MaterialIndexProperty
        Polygon.Type = PolygonType.Normal : Polygons.Add(Polygon)

        Segments.AddRange(PolySegments)

        ' Each fillet becomes a three-sided InvertedArc polygon: the arc between its tangent
        ' points around the centre, plus two straight sides meeting at the sharp inner corner,
        ' point 5 or 6.
        If r > 0 Then
            Dim PolySegments1 As New List(Of Segment)
            Dim Polygon1 As New Polygon
            Dim seg91, seg910, seg106 As Segment
            'Sub-polygon
            If IsMirror() Then
                seg91 = New Segment(Points(10), Points(9), SegmentType.CircleArc, Points(11))
                EdgeSegments.Add(seg91)
                seg910 = New Segment(Points(9), Points(5))
                seg106 = New Segment(Points(5), Points(10))
            Else
                seg91 = New Segment(Points(9), Points(10), SegmentType.CircleArc, Points(11))
                EdgeSegments.Add(seg91)
                seg910 = New Segment(Points(10), Points(5))
                seg106 = New Segment(Points(5), Points(9))
            End If
            PolySegments1.Add(seg91)

            PolySegments1.Add(seg910)
            PolySegments1.Add(seg106)
            Polygon1.Segments = PolySegments1 : Polygon1.Type = PolygonType.InvertedArc : Polygon1.MaterialIndexProperty = _MaterialIndexProperty
            Polygons.Add(Polygon1)

            Dim PolySegments2 As New List(Of Segment)
            Dim Polygon2 As New Polygon
            Dim seg1213, seg136, seg612 As Segment
            ' Same swap for the bottom fillet, around centre 14 and corner 6.
            If IsMirror() Then
                seg1213 = New Segment(Points(13), Points(12), SegmentType.CircleArc, Points(14))
                EdgeSegments.Add(seg1213)
                seg136 = New Segment(Points(12), Points(6))
                seg612 = New Segment(Points(6), Points(13))
            Else
                seg1213 = New Segment(Points(12), Points(13), SegmentType.CircleArc, Points(14))
                EdgeSegments.Add(seg1213)
                seg136 = New Segment(Points(13), Points(6))
                seg612 = New Segment(Points(6), Points(12))
            End If
            PolySegments2.Add(seg1213)
            PolySegments2.Add(seg136)
            PolySegments2.Add(seg612)
            Polygon2.Segments = PolySegments2 : Polygon2.Type = PolygonType.InvertedArc : Polygon2.MaterialIndexProperty = _MaterialIndexProperty
            Polygons.Add(Polygon2)

            Segments.AddRange(PolySegments1)
            Segments.AddRange(PolySegments2)
        End If

        ' Inner edges trimmed at the fillet tangent points are flange 9–4, flange 13–7 and web
        ' 15–16. They are added even when r = 0; there 9 and 15 equal point 5 and 13 and 16 equal
        ' point 6, so they match the untrimmed faces.
        Dim seg95, seg137, seg1516 As Geometry.Segment
        seg95 = New Geometry.Segment(Points(9), Points(4))
        seg137 = New Geometry.Segment(Points(13), Points(7))
        seg1516 = New Geometry.Segment(Points(15), Points(16))

        EdgeSegments.Add(seg95)
        EdgeSegments.Add(seg137)
        EdgeSegments.Add(seg1516)


    End Sub
    ''' <summary>
    ''' A point inside any polygon is inside the figure. With fillets, the straight sides the fillet
    ''' triangles share with the main outline at corners 5 and 6 are also tested. A point lying
    ''' exactly on them then counts as inside whatever the polygon tests return.
    ''' </summary>
    Public Overrides Function PointInside(p As Geometry.Point) As Boolean
        For Each poly In Polygons
            If poly.PointInside(p) Then Return True
        Next
        If r > 0 Then

            Dim seg15__5, seg_5_9, seg16__6, seg_6_13 As Segment
            seg15__5 = New Segment(Points(15), Points(5))
            seg_5_9 = New Segment(Points(5), Points(9))

            seg16__6 = New Segment(Points(16), Points(6))
            seg_6_13 = New Segment(Points(6), Points(13))

            If seg15__5.PointOnSegment(p) Or seg_5_9.PointOnSegment(p) Or seg16__6.PointOnSegment(p) Or seg_6_13.PointOnSegment(p) Then
                Return True
            End If
        End If

        Return False
    End Function
    ''' <summary>
    ''' Fields are set directly, so RefillPoints does not run here; FillPoints builds the points
    ''' once and CreateSegmentsAndPolygons derives the lists. A Nothing cardinal point leaves the
    ''' figure without points.
    ''' </summary>
    Public Sub New(__h As Double, __b As Double, __tf As Double, __tw As Double, __r As Double, __CardinalPointGlobal As Geometry.Point, __CardinalPointLocal As Geometry.Point, __RotationAngleDegrees As Double)


        _h = __h : _b = __b : _tf = __tf : _tw = __tw : _r = __r
        CardinalPointGlobal = __CardinalPointGlobal
        CardinalPointLocal = __CardinalPointLocal
        RotationAngleDegrees = __RotationAngleDegrees
        FillPoints()
        CreateSegmentsAndPolygons()

    End Sub
    Public Overrides Sub Translate(ByVal dx As Double, ByVal dy As Double)
        For i = 1 To Points.Count
            ' Only the points move; the dimensions, cardinal points and RotationAngleDegrees keep
            ' their values.
            Points(i - 1) = Points(i - 1).TranslateOrigin(-dx, -dy)
        Next
        CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)
        ' Dimensions are scaled along with the points because PointInside and Draw read r
        ' directly; a factor of 10 turns r = 8 into 80.
        _h *= factor : _b *= factor : _tf *= factor : _tw *= factor : _r *= factor
        ScalePoints(Points, factor)
        CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Rotate(ByVal aboutPoint As Geometry.Point, angleDegrees As Double)
        ' Same shift, rotate and shift-back pattern as FillPoints but about aboutPoint; 30 degrees
        ' becomes about 0.5236 rad, passed negated.
        Dim theta As Double = angleDegrees / 180 * Math.PI
        For i = 1 To Points.Count
            Points(i - 1) = Points(i - 1).TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-theta).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        Next
        CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Mirror(ByVal aboutAxis As SingleSegment)
        For i = 1 To Points.Count
            ' Reflecting every point reverses the outline's orientation, which IsMirror detects
            ' and which the rebuilt fillet polygons and Draw's arc angles follow.
            Points(i - 1) = Geometry.Tools.MirrorPointAboutAxis(Points(i - 1), aboutAxis.Seg)
        Next
        CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal Pen As Pen, ByVal Brush As Brush)
        Dim radius As Single
        Try
            ' Resized for each arc: three points for the first (two to measure the radius, one for
            ' the rectangle corner) and one for the second, which reuses radius.
            Dim limits(2) As PointF
            Using path As New GraphicsPath
            With path
                ' The ten outline vertices in drawing order use the trimmed ends 9, 15, 16 and 13
                ' in place of corners 5 and 6; with r = 0 they coincide with those corners.
                Dim p_i_f(9) As PointF
                p_i_f(0) = New PointF(Points(1).x, Points(1).y)
                p_i_f(1) = New PointF(Points(2).x, Points(2).y)
                p_i_f(2) = New PointF(Points(3).x, Points(3).y)
                p_i_f(3) = New PointF(Points(4).x, Points(4).y)
                p_i_f(4) = New PointF(Points(9).x, Points(9).y)
                p_i_f(5) = New PointF(Points(15).x, Points(15).y)
                p_i_f(6) = New PointF(Points(16).x, Points(16).y)
                p_i_f(7) = New PointF(Points(13).x, Points(13).y)
                p_i_f(8) = New PointF(Points(7).x, Points(7).y)
                p_i_f(9) = New PointF(Points(8).x, Points(8).y)

                'limits is stored in memory, q_world is stored in graph.transform
                'Transform limits to graph.transform:
                g.Transform.TransformPoints(p_i_f)

                'Draw segments in graph.transform
                .AddLine(p_i_f(0), p_i_f(1))
                ' Within the open figure GDI+ joins each new line or arc to the previous end, so
                ' the arcs connect the trimmed flange and web ends.
                .AddLine(p_i_f(1), p_i_f(2))
                .AddLine(p_i_f(2), p_i_f(3))
                .AddLine(p_i_f(3), p_i_f(4))

                If r > 0 Then
                    Dim cp_arc_i As New PointF(Points(11).x, Points(11).y)
                    Dim p1_i_a As New PointF(Points(0).x, Points(0).y)
                    Dim p2_i_a As New PointF(Points(17).x, Points(17).y)
                    ReDim limits(2)
                    limits(0) = p1_i_a
                    ' The radius is measured in device units as the transformed distance between
                    ' points 0 and 17, which lie r apart. The rectangle corner is the arc centre
                    ' offset by -r in x and +r in y before transforming.
                    limits(1) = New PointF(cp_arc_i.X - r, cp_arc_i.Y + r)
                    limits(2) = p2_i_a
                    'q_world are stored in graph.transform
                    g.Transform.TransformPoints(limits)
                    'R is stored in memory
                    radius = CSng(Math.Sqrt((limits(2).X - limits(0).X) ^ 2 + (limits(2).Y - limits(0).Y) ^ 2))
                    'store a rectangle in limits
                    Dim rec As New RectangleF(limits(1).X, limits(1).Y, 2 * radius, 2 * radius)
                    'Draw arc using q_world values from limits
                    If IsMirror() Then
                        ' The start angle follows the current orientation from angle(). Unmirrored
                        ' at angle 0 the arc starts at 270 degrees and sweeps -90 to 180;
                        ' mirrored, the start is negated and the sweep becomes +90.
                        .AddArc(rec, CSng(-(270 + angle())), 90)
                    Else
                        .AddArc(rec, CSng(270 - angle()), -90)
                    End If
                End If

                .AddLine(p_i_f(5), p_i_f(6))

                If r > 0 Then
                    ' Reuses radius from the first arc, transforming only the corner around centre
                    ' 14. Its angles are 90 degrees below the first arc's, so unmirrored at angle
                    ' 0 it runs from 180 to 90.
                    Dim cp_arc_i As New PointF(Points(14).x, Points(14).y)

                    ReDim limits(0)
                    limits(0) = New PointF(cp_arc_i.X - r, cp_arc_i.Y + r)
                    'q_world are stored in graph.transform
                    g.Transform.TransformPoints(limits)
                    'store a rectangle in limits
                    Dim rec As New RectangleF(limits(0).X, limits(0).Y, 2 * radius, 2 * radius)
                    'Draw arc using q_world values from limits
                    If IsMirror() Then
                        .AddArc(rec, CSng(-(180 + angle())), 90)
                    Else
                        .AddArc(rec, CSng(180 - angle()), -90)
                    End If
                End If

                .AddLine(p_i_f(7), p_i_f(8))
                .AddLine(p_i_f(8), p_i_f(9))
                .AddLine(p_i_f(9), p_i_f(0))
            End With

            path.CloseFigure()
            Dim gs As GraphicsState
            gs = g.Save()
            ' The path already holds device coordinates, so the transform is cleared to avoid
            ' applying it twice; Save and Restore return the caller's transform afterwards.
            g.ResetTransform()
            ' The fill is painted before the outline, so the whole stroke stays visible.
            g.FillPath(Brush, path)
            g.DrawPath(Pen, path)
            g.Restore(gs)
            End Using
        Catch
        End Try


    End Sub
    Public Overrides Function Clone() As Object

        ' Points are replaced by a new list of the current points and the lists are rebuilt from
        ' it. Moves, rotations and mirrors applied since construction thus carry over, rather than
        ' the shape being rebuilt from the dimensions and the original rotation.
        Dim U As New UPolygon(h, b, tf, tw, r, CardinalPointGlobal.Clone, CardinalPointLocal.Clone, RotationAngleDegrees) With {.MaterialIndexProperty = MaterialIndexProperty, .Points = New List(Of Geometry.Point)(Points)}
        U.CreateSegmentsAndPolygons()
        U.UserDims = UserDims : U.Name = Name : U.Regulation = Regulation : U.GlobalCardinalPoint = GlobalCardinalPoint : U.CardinalPointIndex = CardinalPointIndex
        Return U
    End Function

End Class
