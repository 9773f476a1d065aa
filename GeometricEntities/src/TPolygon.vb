' Models a T-shaped section as a list of 18 key points in global coordinates, and builds from them
' one outline polygon plus two fillet polygons used for hit-testing, edge queries and drawing. The
' constructor stores the dimensions, FillPoints builds the points in a local frame and maps them
' to global, and CreateSegmentsAndPolygons derives Segments, EdgeSegments and Polygons from those
' points. Translate, Rotate, Scale and Mirror change Points and then rebuild, so Points is the
' state every other member reads by index. IsMirror sets the winding of the fillet arcs both when
' the segments are built and when the outline is drawn.
Imports Geometry

<Serializable>
Public Class TPolygon
    Inherits IFigure
    Private _h As Double
    Private _b As Double
    Private _tf As Double
    Private _tw As Double
    Private _r As Double

    ''' <summary>
    ''' Total height of T.
    ''' Remarks: When assigning a value, the polygons are re-created.
    ''' </summary>
    Public Property h As Double
        Get
            Return _h
        End Get
        Set(value As Double)
            _h = value
            ' The same two steps run in all five dimension setters, and the order matters: the
            ' rebuild reads whatever Points holds once RefillPoints has returned.
            RefillPoints(Points, AddressOf FillPoints, 0, 1, 8)
            CreateSegmentsAndPolygons()
        End Set
    End Property

    ''' <summary>
    ''' Total width of T.
    ''' Remarks: When assigning a value, the polygons are re-created.
    ''' </summary>
    Public Property b As Double
        Get
            Return _b
        End Get
        Set(value As Double)
            _b = value
            RefillPoints(Points, AddressOf FillPoints, 0, 1, 8)
            CreateSegmentsAndPolygons()
        End Set
    End Property

    ''' <summary>
    ''' Thickness of flange.
    ''' Remarks: When assigning a value, the polygons are re-created.
    ''' </summary>
    Public Property tf As Double
        Get
            Return _tf
        End Get
        Set(value As Double)
            _tf = value
            RefillPoints(Points, AddressOf FillPoints, 0, 1, 8)
            CreateSegmentsAndPolygons()
        End Set
    End Property

    ''' <summary>
    ''' Thickness of web.
    ''' Remarks: When assigning a value, the polygons are re-created.
    ''' </summary>
    Public Property tw As Double
        Get
            Return _tw
        End Get
        Set(value As Double)
            _tw = value
            RefillPoints(Points, AddressOf FillPoints, 0, 1, 8)
            CreateSegmentsAndPolygons()
        End Set
    End Property

    ''' <summary>
    ''' Radius.
    ''' Remarks: When assigning a value, the polygons are re-created.
    ''' </summary>
    Public Property r As Double
        Get
            Return _r
        End Get
        Set(value As Double)
            _r = value
            RefillPoints(Points, AddressOf FillPoints, 0, 1, 8)
            CreateSegmentsAndPolygons()
        End Set
    End Property

    ''' <summary>
    ''' Neither cardinal point setter rebuilds anything. FillPoints reads both values, so a new
    ''' cardinal point only affects geometry the next time the points are filled.
    ''' </summary>
    Public Property CardinalPointGlobal() As Point
        Get
            Return _CardinalPointGlobal
        End Get
        Set(ByVal Value As Point)
            _CardinalPointGlobal = Value
        End Set
    End Property

    Public Property CardinalPointLocal() As Point
        Get
            Return _CardinalPointLocal
        End Get
        Set(ByVal Value As Point)
            _CardinalPointLocal = Value
        End Set
    End Property

    Private _CardinalPointGlobal As Point
    Private _CardinalPointLocal As Point
    ''' <summary>
    ''' Only the constructor sets this angle. Rotate and Mirror act on Points alone and leave it
    ''' unchanged, and Clone passes it on as stored.
    ''' </summary>
    Private RotationAngleDegrees As Double
    Public CardinalPointIndex As Integer
    ''' <summary>
    ''' The indices 0 to 17 come from the order in which FillPoints adds points.
    ''' CreateSegmentsAndPolygons, PointInside, angle, IsMirror and Draw all read fixed indices from
    ''' this list.
    ''' </summary>
    Public Points As New List(Of Point)


    ''' <summary>
    ''' Gives the direction of the flange top edge, from point 1 to point 8, normalised by its
    ''' length M and passed as (y, x) components. Draw subtracts it from the fillet arc start angles
    ''' so the arcs turn with the section. If b is 0, M is 0 and both components are NaN.
    ''' </summary>
    Public Function angle() As Double
        Dim M As Double = Tools.DistanceBetweenPoints(Points(1), Points(8))
        Dim U1 As Point = New Point(Points(8).x - Points(1).x, Points(8).y - Points(1).y)
        Return Tools.GetAngleInDegrees(U1.y / M, U1.x / M)
    End Function

    ''' <summary>
    ''' Tests the sign of the cross product of 0→1 and 0→8. Unmirrored and in local coordinates, v1
    ''' = (−b/2, h) and v2 = (b/2, h), so the product is −b·h. That is negative for positive b and
    ''' h, giving False. Translation and rotation keep the sign, while a reflection flips it, which
    ''' makes the result True after Mirror.
    ''' </summary>
    Public Function IsMirror() As Boolean
        Dim v1 As Point = New Point(Points(1).x - Points(0).x, Points(1).y - Points(0).y)
        Dim v2 As Point = New Point(Points(8).x - Points(0).x, Points(8).y - Points(0).y)
        Return v1.x * v2.y - v1.y * v2.x > 0
    End Function

    ''' <summary>
    ''' Adds the points in a local frame: point 0 is the bottom centre of the web and y rises to the
    ''' flange top at h. With h 200, b 100, tf 10, tw 8 and r 5: point 2 is (−50,190), point 3 is
    ''' (−4,190), point 9 is (−4,185), point 10 is (−9,190) and the fillet centre 11 is (−9,185).
    ''' Point 17, at (5,0), lies r from point 0. The indices only line up if Points was empty before
    ''' the call.
    ''' </summary>
    Public Sub FillPoints()

        ' If either cardinal point is Nothing, no points are added. CreateSegmentsAndPolygons then
        ' returns early on the empty list.
        If Not CardinalPointGlobal Is Nothing And Not CardinalPointLocal Is Nothing Then


            With Points
                ' 0
                .Add(New Point(0.0, 0.0))
                ' 1
                .Add(New Point(-b / 2, h))
                '2
                .Add(New Point(-b / 2, h - tf))
                ' 3
                .Add(New Point(-tw / 2, h - tf))
                ' 4
                .Add(New Point(-tw / 2, 0.0))
                '5
                .Add(New Point(tw / 2, 0.0))
                '6
                .Add(New Point(tw / 2, h - tf))
                '7
                .Add(New Point(b / 2, h - tf))
                '8
                .Add(New Point(b / 2, h))

                '9
                .Add(New Point(-tw / 2, h - (r + tf)))
                ' 10
                .Add(New Point(-tw / 2 - r, h - tf))
                '11
                .Add(New Point(-tw / 2 - r, h - (r + tf)))
                '12
                .Add(New Point(tw / 2 + r, h - tf))
                '13
                .Add(New Point(tw / 2, h - (r + tf)))
                '14
                .Add(New Point(tw / 2 + r, h - (r + tf)))
                '15
                .Add(New Point(-tw / 2, h - tf - r))
                ' 16
                .Add(New Point(tw / 2, h - tf - r))
                ' 17
                .Add(New Point(r, 0.0))
            End With

            ' Each point is shifted so that CardinalPointLocal becomes the origin, then rotated by
            ' RotationAngleDegrees converted to radians, then shifted by CardinalPointGlobal. This
            ' is the same translate, rotate, translate chain that Rotate uses about a point.
            For i = 1 To Points.Count
                Points.Item(i - 1) = Points.Item(i - 1).TranslateOrigin(CardinalPointLocal.x, CardinalPointLocal.y).RotateSystem(-RotationAngleDegrees / 180 * Math.PI).TranslateOrigin(-CardinalPointGlobal.x, -CardinalPointGlobal.y)
            Next

        End If

    End Sub

    Public Overrides Sub CreateSegmentsAndPolygons()

        ' With no points, the Segments, EdgeSegments and Polygons built earlier stay as they were.
        If Points.Count = 0 Then Exit Sub

        ' List of all segments. Some segments belong to many polygons
        Segments = New List(Of Geometry.Segment)
        EdgeSegments = New List(Of Geometry.Segment)
        Polygons = New List(Of Geometry.Polygon)

        ' List of segments which are used to describe a polygon
        Dim pl0 As New List(Of Segment)

        ' Geometry.Polygon 0
        Dim poly0 As New Polygon

        ' Polygon 0 is the outline 1-2-3-4-5-6-7-8 without fillets, typed Normal. Segments s1, s4,
        ' s7 and s8 (flange ends, web bottom, flange top) are edges in every case.
        Dim s1 As New Segment(Points(1), Points(2))
        EdgeSegments.Add(s1)
        Dim s2 As New Segment(Points(2), Points(3))
        Dim s3 As New Segment(Points(3), Points(4))
        Dim s4 As New Segment(Points(4), Points(5))
        EdgeSegments.Add(s4)
        Dim s5 As New Segment(Points(5), Points(6))
        Dim s6 As New Segment(Points(6), Points(7))
        Dim s7 As New Segment(Points(7), Points(8))
        EdgeSegments.Add(s7)
        Dim s8 As New Segment(Points(8), Points(1))
        EdgeSegments.Add(s8)

        pl0.Add(s1)
        pl0.Add(s2)
        pl0.Add(s3)
        pl0.Add(s4)
        pl0.Add(s5)
        pl0.Add(s6)
        pl0.Add(s7)
        pl0.Add(s8)

        poly0.Segments = pl0
        poly0.MaterialIndexProperty = _MaterialIndexProperty
        poly0.Type = PolygonType.Normal

        Polygons.Add(poly0)
        Segments.AddRange(pl0)



        'Geometry.Polygon 1
        If r > 0 Then

            ' Each fillet polygon is an arc from a web-side point to a flange-underside point,
            ' centred on 11 (left) or 14 (right). It is closed by two straight sides through the
            ' inner corner 3 or 6. Only the arcs are counted as edges.
            Dim pl1 As New List(Of Segment)
            Dim poly1 As New Polygon
            Dim s1_1 As Geometry.Segment
            Dim s1_2 As Segment
            Dim s1_3 As Segment


            ' After a reflection the points wind the other way. Swapping the arc's start and end
            ' keeps each triangle traversed consistently with its arc.
            If Me.IsMirror Then
                s1_1 = New Segment(Points(10), Points(9), SegmentType.CircleArc, Points(11))
                s1_2 = New Segment(Points(9), Points(3))
                s1_3 = New Segment(Points(3), Points(10))
            Else
                s1_1 = New Segment(Points(9), Points(10), SegmentType.CircleArc, Points(11))
                s1_2 = New Segment(Points(10), Points(3))
                s1_3 = New Segment(Points(3), Points(9))
            End If

            pl1.Add(s1_1)
            EdgeSegments.Add(s1_1)
            pl1.Add(s1_2)
            pl1.Add(s1_3)

            poly1.Segments = pl1
            poly1.Type = PolygonType.InvertedArc
            poly1.MaterialIndexProperty = _MaterialIndexProperty

            Polygons.Add(poly1)


            'Geometry.Polygon 2
            Dim pl2 As New List(Of Segment)
            Dim poly2 As New Polygon
            Dim s2_1 As Segment
            Dim s2_2 As Segment
            Dim s2_3 As Segment

            If IsMirror() Then

                s2_1 = New Segment(Points(13), Points(12), SegmentType.CircleArc, Points(14))
                s2_2 = New Segment(Points(12), Points(6))
                s2_3 = New Segment(Points(6), Points(13))
            Else
                s2_1 = New Segment(Points(12), Points(13), SegmentType.CircleArc, Points(14))
                s2_2 = New Segment(Points(13), Points(6))
                s2_3 = New Segment(Points(6), Points(12))
            End If

            pl2.Add(s2_1)
            EdgeSegments.Add(s2_1)
            pl2.Add(s2_2)
            pl2.Add(s2_3)

            poly2.Segments = pl2
            poly2.Type = PolygonType.InvertedArc
            poly2.MaterialIndexProperty = _MaterialIndexProperty

            Polygons.Add(poly2)
            ' The fillet segments reach Segments only here. Segments therefore holds 8 entries
            ' when r is 0 and 14 when r is positive.
            Segments.AddRange(pl1)
            Segments.AddRange(pl2)
        End If

        ' These four edges are not in Segments or in any polygon. They run along the flange
        ' underside from the outer corner to the fillet end, and down each web side from the
        ' fillet end to the bottom. When r is 0, points 10 and 15 coincide with 3, and points 12
        ' and 16 coincide with 6. EdgeSegments then has 8 entries, against 10 when r is positive.
        Dim s9 As New Segment(Points(2), Points(10))
        Dim s10 As New Segment(Points(15), Points(4))
        Dim s11 As New Segment(Points(7), Points(12))
        Dim s12 As New Segment(Points(16), Points(5))

        EdgeSegments.Add(s9)
        EdgeSegments.Add(s10)
        EdgeSegments.Add(s11)
        EdgeSegments.Add(s12)
    End Sub

    ''' <summary>
    ''' A point counts as inside if any polygon reports it. When r is positive, a point lying
    ''' exactly on a straight side of either fillet triangle (15–3, 3–10, 16–6 or 6–12) also counts.
    ''' These test segments are built anew on each call.
    ''' </summary>
    Public Overrides Function PointInside(ByVal p As Point) As Boolean
        For Each polygon In Polygons
            If polygon.PointInside(p) Then Return True
        Next

        'Check if the point lies in non_polygon structural boundary

        If r > 0 Then
            Dim s9 As New Segment(Points(15), Points(3))
            Dim s10 As New Segment(Points(16), Points(6))
            Dim s11 As New Segment(Points(3), Points(10))
            Dim s12 As New Segment(Points(6), Points(12))

            If s9.PointOnSegment(p) = True _
                Or s10.PointOnSegment(p) = True _
                Or s11.PointOnSegment(p) = True _
                Or s12.PointOnSegment(p) = True Then
                Return True

            End If

        End If


        Return False
    End Function

    ''' <summary>
    ''' The constructor assigns the backing fields directly, so the dimension setters do not refill
    ''' and rebuild while the other values are still unset. FillPoints has to run first, because
    ''' CreateSegmentsAndPolygons does nothing while Points is empty.
    ''' </summary>
    Public Sub New(ByVal __h As Double, ByVal __b As Double, ByVal __tf As Double, ByVal __tw As Double, ByVal __r As Double, ByVal __CardinalPointGlobal As Point, ByVal __CardinalPointLocal As Point, ByVal __RotationAngleDegrees As Double)

        _h = __h
        _b = __b
        _tf = __tf
        _tw = __tw
        _r = __r
        CardinalPointGlobal = __CardinalPointGlobal
        CardinalPointLocal = __CardinalPointLocal
        RotationAngleDegrees = __RotationAngleDegrees

        ' Fill the points based on h,b,tf,tw,r values
        FillPoints()

        ' This function creates the segments and polygons
        CreateSegmentsAndPolygons()

    End Sub

    ''' <summary>
    ''' Only Points moves. The dimensions, both cardinal points and RotationAngleDegrees keep their
    ''' values.
    ''' </summary>
    Public Overrides Sub Translate(ByVal dx As Double, ByVal dy As Double)
        For i = 1 To Points.Count
            Points(i - 1) = Points(i - 1).TranslateOrigin(-dx, -dy)
        Next

        CreateSegmentsAndPolygons()

    End Sub
    Public Overrides Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)
        ' The dimensions are scaled along with the points. This keeps r, which
        ' CreateSegmentsAndPolygons, PointInside and Draw all read, in step with the point
        ' spacing.
        _h *= factor : _b *= factor : _tf *= factor : _tw *= factor : _r *= factor
        ScalePoints(Points, factor)
        CreateSegmentsAndPolygons()
    End Sub

    Public Overrides Sub Rotate(ByVal aboutPoint As Point, ByVal angleDegrees As Double)

        Dim angle As Double = angleDegrees / 180 * Math.PI
        For i = 1 To Points.Count
            ' Each point is translated so aboutPoint becomes the origin, rotated by the angle in
            ' radians and translated back, which rotates it about aboutPoint.
            Points(i - 1) = Points(i - 1).TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angle).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        Next

        CreateSegmentsAndPolygons()

    End Sub

    Public Overrides Sub Mirror(ByVal aboutAxis As SingleSegment)

        ' Reflecting every point flips the sign that IsMirror tests. The next rebuild and Draw
        ' therefore swap the arc endpoints and the sweep directions.
        For i = 1 To Points.Count
            Points(i - 1) = Geometry.Tools.MirrorPointAboutAxis(Points(i - 1), aboutAxis.Seg)
        Next

        CreateSegmentsAndPolygons()

    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal Pen As System.Drawing.Pen, ByVal Brush As System.Drawing.Brush)
        ' Any exception raised inside this block is caught and discarded, so whatever has not yet
        ' been drawn is skipped and the caller sees no error.
        Try


            ' This local array hides the Points field, which is why the field is reached as
            ' Me.Points below.
            Dim Points(2) As Drawing.PointF
            Dim filletCenter As Drawing.PointF

            Dim R1 As Drawing.RectangleF
            Dim arcRadius As Single

            Dim gp As New Drawing.Drawing2D.GraphicsPath

            With gp

                ' Holds ten outline points in drawing order 1, 8, 7, 12, 13, 5, 4, 15, 10, 2: the
                ' flange top, the right flange, the right fillet, the web, the left fillet and the
                ' left flange underside. They are converted to pixels because the path is drawn
                ' after the transform is reset.
                Dim Arr1 As Drawing.PointF() = New Drawing.PointF(9) {New Drawing.PointF(Me.Points(1).x, Me.Points(1).y),
                                                                      New Drawing.PointF(Me.Points(8).x, Me.Points(8).y),
                                                                      New Drawing.PointF(Me.Points(7).x, Me.Points(7).y),
                                                                      New Drawing.PointF(Me.Points(12).x, Me.Points(12).y),
                                                                      New Drawing.PointF(Me.Points(13).x, Me.Points(13).y),
                                                                      New Drawing.PointF(Me.Points(5).x, Me.Points(5).y),
                                                                      New Drawing.PointF(Me.Points(4).x, Me.Points(4).y),
                                                                      New Drawing.PointF(Me.Points(15).x, Me.Points(15).y),
                                                                      New Drawing.PointF(Me.Points(10).x, Me.Points(10).y),
                                                                      New Drawing.PointF(Me.Points(2).x, Me.Points(2).y)
                    }

                g.Transform.TransformPoints(Arr1)

                .AddLine(Arr1(0), Arr1(1))
                .AddLine(Arr1(1), Arr1(2))
                .AddLine(Arr1(2), Arr1(3))


                If r > 0 Then
                    filletCenter = New Drawing.PointF(Me.Points(14).x, Me.Points(14).y)
                    Dim Origin As New Drawing.PointF(Me.Points(0).x, Me.Points(0).y)
                    Dim EndPoint As New Drawing.PointF(Me.Points(17).x, Me.Points(17).y)
                    ReDim Points(2)
                    Points(0) = Origin
                    ' The corner at (centre.x − r, centre.y + r) is transformed and used as the
                    ' origin of the arc's bounding square. In the unrotated example, centre 14 is
                    ' (9,185), so the corner is (4,190).
                    Points(1) = New Drawing.PointF(CSng(filletCenter.X - r), CSng(filletCenter.Y + r))
                    Points(2) = EndPoint

                    g.Transform.TransformPoints(Points)


                    ' The distance from point 0 to point 17 is r in pixels. arcRadius holds that
                    ' radius and is reused for the left fillet.
                    arcRadius = CSng(Math.Sqrt((Points(2).X - Points(0).X) ^ 2 + (Points(2).Y - Points(0).Y) ^ 2))
                    R1 = New Drawing.RectangleF(Points(1).X, Points(1).Y, 2 * arcRadius, 2 * arcRadius)
                    If Me.IsMirror Then
                        ' The start angle is offset by angle() so the arc follows the rotation. A
                        ' mirrored section sweeps +90 from −270 and an unmirrored one sweeps −90
                        ' from 270, because a reflection reverses the direction of the arc.
                        .AddArc(R1, CSng(-270 - Me.angle), 90)
                    Else
                        .AddArc(R1, CSng(270 - Me.angle), -90)
                    End If
                End If

                .AddLine(Arr1(4), Arr1(5))
                .AddLine(Arr1(5), Arr1(6))
                .AddLine(Arr1(6), Arr1(7))


                If r > 0 Then
                    filletCenter = New Drawing.PointF(Me.Points(11).x, Me.Points(11).y)
                    ReDim Points(0)
                    Points(0) = New Drawing.PointF(CSng(filletCenter.X - r), CSng(filletCenter.Y + r))
                    g.Transform.TransformPoints(Points)


                    ' This reuses arcRadius from the right fillet. Both fillet blocks depend on
                    ' the same r > 0 test, so the value is always set by the time this line runs.
                    R1 = New Drawing.RectangleF(Points(0).X, Points(0).Y, 2 * arcRadius, 2 * arcRadius)
                    If Me.IsMirror Then
                        .AddArc(R1, CSng(0 - Me.angle), 90)
                    Else
                        .AddArc(R1, CSng(0 - Me.angle), -90)
                    End If
                End If
                .AddLine(Arr1(8), Arr1(9))
                .AddLine(Arr1(9), Arr1(0))

            End With


            Dim gs0 As Drawing.Drawing2D.GraphicsState = g.Save()

            ' Reset graphics transform to identity matrix while saving state.
            g.ResetTransform()

            ' Close the curve. It automatically connects the last point to the first.
            gp.CloseFigure()
            ' The path is already in pixel coordinates, so it is drawn while the identity
            ' transform is in place.
            g.DrawPath(Pen, gp)
            g.FillPath(Brush, gp)

            ' Restore the graphic state.
            g.Restore(gs0)

        Catch
        End Try
    End Sub


    Public Overrides Function Clone() As Object

        ' The constructor fills Points from the dimensions, and the With clause then replaces that
        ' list with a copy of this one so that rotations and mirrors carry over. The next line
        ' rebuilds the geometry because the constructor's segments were made from the list that
        ' was replaced.
        Dim Result As New TPolygon(h, b, tf, tw, r, CardinalPointGlobal.Clone, CardinalPointLocal.Clone, RotationAngleDegrees) With {.MaterialIndexProperty = MaterialIndexProperty, .Points = New List(Of Point)(Points)}
        Result.CreateSegmentsAndPolygons()
        Result.UserDims = UserDims
        Result.Name = Name
        Result.Regulation = Regulation
        Result.GlobalCardinalPoint = GlobalCardinalPoint
        Result.CardinalPointIndex = CardinalPointIndex
        Return Result
    End Function
End Class
