' Models a rectangular ring: an outer b-by-h rectangle with corners rounded by r2, minus an inner
' rectangle inset by t with corners rounded by r1. The constructor stores the dimensions and
' placement, FillPoints computes a fixed list of 35 points, and CreateSegmentsAndPolygons builds
' Segments, EdgeSegments and Polygons from those points by fixed indices. Translate, Rotate,
' Mirror and Scale change Points and then rebuild the derived lists. PointInside and Draw read the
' same point indices directly, so Points must be filled, in the index layout FillPoints produces,
' before any of these are called.
Imports Geometry
<Serializable()>
Partial Public Class RHSPolygon
    Inherits IFigure

    Private _h As Double
    ''' <summary>
    ''' Total outer height along the local y axis; the outer sharp corners sit at y = ±h/2.
    ''' </summary>
    Public Property h As Double
        Get
            Return _h
        End Get
        Set(value As Double)
            ' Like the other dimension setters, this regenerates Points from the dimensions while
            ' keeping the section's current placement, then rebuilds segments and polygons.
            _h = value
            RefillPoints(Points, AddressOf FillPoints, 32, 0, 3)
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _b As Double
    ''' <summary>
    ''' Total outer width along the local x axis; the outer sharp corners sit at x = ±b/2.
    ''' </summary>
    Public Property b As Double
        Get
            Return _b
        End Get
        Set(value As Double)
            _b = value
            RefillPoints(Points, AddressOf FillPoints, 32, 0, 3)
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _t As Double
    ''' <summary>
    ''' Wall thickness; the inner rectangle measures (b - 2t) by (h - 2t), so t must stay below b/2
    ''' and h/2 for the hole to have positive size.
    ''' </summary>
    Public Property t As Double
        Get
            Return _t
        End Get
        Set(value As Double)
            _t = value
            RefillPoints(Points, AddressOf FillPoints, 32, 0, 3)
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _r1 As Double
    ''' <summary>
    ''' Fillet radius of the inner corners; a value of zero or less skips the inner corner pieces
    ''' and their arcs in CreateSegmentsAndPolygons and Draw.
    ''' </summary>
    Public Property r1 As Double
        Get
            Return _r1
        End Get
        Set(value As Double)
            _r1 = value
            RefillPoints(Points, AddressOf FillPoints, 32, 0, 3)
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _r2 As Double
    ''' <summary>
    ''' Fillet radius of the outer corners; a value of zero or less skips the outer corner pieces
    ''' and their arcs.
    ''' </summary>
    Public Property r2 As Double
        Get
            Return _r2
        End Get
        Set(value As Double)
            _r2 = value
            RefillPoints(Points, AddressOf FillPoints, 32, 0, 3)
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _CardinalPointGlobal As Point
    ''' <summary>
    ''' Unlike the dimension setters, this setter only stores the value and does not recompute
    ''' Points; FillPoints reads it when placing the points.
    ''' </summary>
    Public Property CardinalPointGlobal As Point
        Get
            Return _CardinalPointGlobal
        End Get
        Set(value As Point)
            _CardinalPointGlobal = value
        End Set
    End Property
    Private _CardinalPointLocal As Point
    Public Property CardinalPointLocal As Point
        Get
            Return _CardinalPointLocal
        End Get
        Set(value As Point)
            _CardinalPointLocal = value
        End Set
    End Property

    ''' <summary>
    ''' Set only by the constructor and read only by FillPoints; Rotate does not update it, so the
    ''' current orientation comes from angle(), which measures it from the points.
    ''' </summary>
    Private RotationAngleDegrees As Double
    ''' <summary>
    ''' Not read anywhere else in this class; Clone carries it over to the copy.
    ''' </summary>
    Public CardinalPointIndex As Integer
    ''' <summary>
    ''' Index layout shared by every method: 0-3 outer sharp corners (bottom-left, top-left,
    ''' top-right, bottom-right in local axes), 4-11 outer fillet tangent points, 12-15 inner sharp
    ''' corners, 16-23 inner tangent points, 24-27 outer fillet centres, 28-31 inner fillet centres,
    ''' 32 the local origin, 33 and 34 the origin offset by r2 and r1.
    ''' </summary>
    Public Points As New List(Of Point)
    ''' <summary>
    ''' Returns the direction of the bottom outer edge, from point 0 to point 3, which lies along
    ''' the local +x axis, so it gives the section's current rotation in degrees. The unit vector is
    ''' passed as (sine, cosine).
    ''' </summary>
    Public Function angle() As Double
        Dim l As Double = Geometry.Tools.DistanceBetweenPoints(Points(0), Points(3))
        Dim vec As Point
        vec = New Point(Points(3).x - Points(0).x, Points(3).y - Points(0).y)
        ' With b = 0, points 0 and 3 coincide, l is zero and both ratios are not finite.
        Return Geometry.Tools.GetAngleInDegrees(vec.y / l, vec.x / l)
    End Function
    ''' <summary>
    ''' Uses the sign of the cross product of the vectors from the origin point 32 to points 0 and
    ''' 3. In local axes this equals b*h/2, e.g. 2500 for b = 100, h = 50, which is positive.
    ''' Rotation and translation keep the sign and a reflection flips it, so a True result means the
    ''' points have been mirrored.
    ''' </summary>
    Public Function IsMirror() As Boolean
        Dim vec1 As Point, vec2 As Point
        vec1 = New Point(Points(0).x - Points(32).x, Points(0).y - Points(32).y)
        vec2 = New Point(Points(3).x - Points(32).x, Points(3).y - Points(32).y)
        Return vec1.x * vec2.y - vec1.y * vec2.x < 0
    End Function
    ''' <summary>
    ''' Appends the 35 points in local axes and then moves them all into place. It only appends, so
    ''' callers that regenerate must supply an empty list first.
    ''' </summary>
    Public Sub FillPoints()

        ' When either cardinal point is Nothing, nothing is added and Points keeps its previous
        ' contents.
        If CardinalPointGlobal IsNot Nothing And CardinalPointLocal IsNot Nothing Then
            With Points
                ' Example with b = 100, h = 50, t = 5, r2 = 10, r1 = 5: point 0 is (-50, -25),
                ' tangent points 4 and 5 are (-40, 25) and (-50, 15), and centre 24 is (-40, 15).
                ' The inner half-sizes are 45 and 20, so point 12 is (-45, -20) and centre 28 is
                ' (-40, 15).
                .Add(New Point(-b / 2, -h / 2))
                .Add(New Point(-b / 2, h / 2))
                .Add(New Point(b / 2, h / 2))
                .Add(New Point(b / 2, -h / 2))
                .Add(New Point(-b / 2 + r2, h / 2))
                .Add(New Point(-b / 2, h / 2 - r2))
                .Add(New Point(b / 2, h / 2 - r2))
                .Add(New Point(b / 2 - r2, h / 2))
                .Add(New Point(b / 2 - r2, -h / 2))
                .Add(New Point(b / 2, -h / 2 + r2))
                .Add(New Point(-b / 2, -h / 2 + r2))
                .Add(New Point(-b / 2 + r2, -h / 2))
                .Add(New Point(-(b - 2 * t) / 2, -(h - 2 * t) / 2))
                .Add(New Point(-(b - 2 * t) / 2, (h - 2 * t) / 2))
                .Add(New Point((b - 2 * t) / 2, (h - 2 * t) / 2))
                .Add(New Point((b - 2 * t) / 2, -(h - 2 * t) / 2))
                .Add(New Point(-(b - 2 * t) / 2 + r1, (h - 2 * t) / 2))
                .Add(New Point(-(b - 2 * t) / 2, (h - 2 * t) / 2 - r1))
                .Add(New Point((b - 2 * t) / 2, (h - 2 * t) / 2 - r1))
                .Add(New Point((b - 2 * t) / 2 - r1, (h - 2 * t) / 2))
                .Add(New Point((b - 2 * t) / 2 - r1, -(h - 2 * t) / 2))
                .Add(New Point((b - 2 * t) / 2, -(h - 2 * t) / 2 + r1))
                .Add(New Point(-(b - 2 * t) / 2, -(h - 2 * t) / 2 + r1))
                .Add(New Point(-(b - 2 * t) / 2 + r1, -(h - 2 * t) / 2))
                .Add(New Point(-b / 2 + r2, h / 2 - r2))
                .Add(New Point(b / 2 - r2, h / 2 - r2))
                .Add(New Point(b / 2 - r2, -h / 2 + r2))
                .Add(New Point(-b / 2 + r2, -h / 2 + r2))
                .Add(New Point(-(b - 2 * t) / 2 + r1, (h - 2 * t) / 2 - r1))
                .Add(New Point((b - 2 * t) / 2 - r1, (h - 2 * t) / 2 - r1))
                .Add(New Point((b - 2 * t) / 2 - r1, -(h - 2 * t) / 2 + r1))
                .Add(New Point(-(b - 2 * t) / 2 + r1, -(h - 2 * t) / 2 + r1))

                ' Points 32-34 travel through the same transform as the outline, so Draw can
                ' measure the transformed radii as the distance from 32 to 33 (outer) and from 32
                ' to 34 (inner).
                .Add(New Point(0, 0))
                .Add(New Point(r2, 0))
                .Add(New Point(r1, 0))

            End With

            ' For each point, the local cardinal point is taken as the origin, the system is
            ' rotated by the stored angle in radians, and the result is shifted by the global
            ' cardinal point. The local cardinal point therefore lands on the global one.
            For i As Integer = 1 To Me.Points.Count
                Me.Points(i - 1) = Me.Points(i - 1).TranslateOrigin(Me.CardinalPointLocal.x, Me.CardinalPointLocal.y).RotateSystem(-Me.RotationAngleDegrees / 180 * Math.PI).TranslateOrigin(-Me.CardinalPointGlobal.x, -Me.CardinalPointGlobal.y)
            Next

        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the region list in this order: the outer sharp rectangle, up to four outer corner
    ''' pieces, the inner sharp rectangle, up to four inner corner pieces, and then the eight
    ''' straight sides appended to EdgeSegments after the arcs.
    ''' </summary>
    Public Overrides Sub CreateSegmentsAndPolygons()

        ' An empty Points list leaves the previous Segments, EdgeSegments and Polygons untouched.
        If Points.Count <> 0 Then
            Segments = New List(Of Segment)
            EdgeSegments = New List(Of Segment)
            Polygons = New List(Of Polygon)

            Dim tmp As List(Of Segment)
            Dim tmppol As Polygon
            Dim s1, s2, s3, s4 As Segment


            tmp = New List(Of Segment)
            tmppol = New Polygon
            s1 = New Segment(Points(0), Points(1))
            tmp.Add(s1)
            s2 = New Segment(Points(1), Points(2))
            tmp.Add(s2)
            s3 = New Segment(Points(2), Points(3))
            tmp.Add(s3)
            s4 = New Segment(Points(3), Points(0))
            tmp.Add(s4)
            tmppol.Segments = tmp
            ' This is the sharp-cornered solid. When r2 > 0, the four corner pieces below are
            ' typed InvertedArc with material -1 over the region between each sharp corner and its
            ' fillet.
            tmppol.MaterialIndexProperty = Me._MaterialIndexProperty
            tmppol.Type = Geometry.PolygonType.Normal
            Me.Polygons.Add(tmppol)

            Dim s5, s6, s7, s8, s9, s10, s11, s12, s12a As Segment 'segments interior angles
            ' Each outer corner piece is a three-sided region: the fillet arc between two tangent
            ' points, around its centre, plus two straight lines back to the sharp corner.
            If Me.r2 > 0 Then
                Dim pol5 As New Polygon
                Dim l5 As New List(Of Segment)
                ' A reflection reverses the winding of the point order, so swapping the arc's
                ' start and end, and the direction of the two lines, keeps the triangle's
                ' traversal the same as in the unmirrored case.
                If Me.IsMirror Then
                    s5 = New Segment(Points(5), Points(4), Geometry.SegmentType.CircleArc, Points(24))
                    s6 = New Segment(Points(4), Points(1))
                    s7 = New Segment(Points(1), Points(5))
                Else
                    s5 = New Segment(Points(4), Points(5), Geometry.SegmentType.CircleArc, Points(24))
                    s6 = New Segment(Points(5), Points(1))
                    s7 = New Segment(Points(1), Points(4))
                End If
                l5.Add(s5)
                ' Only the arc goes into EdgeSegments; the two lines to the sharp corner are
                ' internal and are not part of the visible outline.
                EdgeSegments.Add(s5)
                l5.Add(s6)
                l5.Add(s7)
                pol5.Segments = l5
                pol5.MaterialIndexProperty = -1
                pol5.Type = Geometry.PolygonType.InvertedArc
                Polygons.Add(pol5)

                Dim pol6 As New Polygon
                Dim l6 As New List(Of Segment)
                If Me.IsMirror Then
                    s8 = New Segment(Points(7), Points(6), Geometry.SegmentType.CircleArc, Points(25))
                    s9 = New Segment(Points(6), Points(2))
                    s10 = New Segment(Points(2), Points(7))
                Else
                    s8 = New Segment(Points(6), Points(7), Geometry.SegmentType.CircleArc, Points(25))
                    s9 = New Segment(Points(7), Points(2))
                    s10 = New Segment(Points(2), Points(6))
                End If

                l6.Add(s8)
                Me.EdgeSegments.Add(s8)
                l6.Add(s9)
                l6.Add(s10)
                pol6.Segments = l6
                pol6.MaterialIndexProperty = -1
                pol6.Type = Geometry.PolygonType.InvertedArc
                Me.Polygons.Add(pol6)

                Dim pol7 As New Polygon
                Dim l7 As New List(Of Segment)
                If Me.IsMirror Then
                    s11 = New Segment(Points(9), Points(8), Geometry.SegmentType.CircleArc, Points(26))
                    s12 = New Segment(Points(8), Points(3))
                    s12a = New Segment(Points(3), Points(9))
                Else
                    s11 = New Segment(Points(8), Points(9), Geometry.SegmentType.CircleArc, Points(26))
                    s12 = New Segment(Points(9), Points(3))
                    s12a = New Segment(Points(3), Points(8))
                End If
                l7.Add(s11)
                Me.EdgeSegments.Add(s11)
                l7.Add(s12)
                l7.Add(s12a)
                pol7.Segments = l7
                pol7.MaterialIndexProperty = -1
                pol7.Type = Geometry.PolygonType.InvertedArc
                Me.Polygons.Add(pol7)

                Dim pol8 As New Polygon
                Dim l8 As New List(Of Segment)
                If Me.IsMirror Then
                    s8 = New Segment(Points(11), Points(10), Geometry.SegmentType.CircleArc, Points(27))
                    s9 = New Segment(Points(10), Points(0))
                    s10 = New Segment(Points(0), Points(11))
                Else
                    s8 = New Segment(Points(10), Points(11), Geometry.SegmentType.CircleArc, Points(27))
                    s9 = New Segment(Points(11), Points(0))
                    s10 = New Segment(Points(0), Points(10))
                End If
                l8.Add(s8)
                Me.EdgeSegments.Add(s8)
                l8.Add(s9)
                l8.Add(s10)
                pol8.Segments = l8
                pol8.MaterialIndexProperty = -1
                pol8.Type = Geometry.PolygonType.InvertedArc
                Me.Polygons.Add(pol8)
            End If


            'hole
            Dim s13, s14, s15, s16, s17, s18, s19, s20 As Segment
            Dim holeSegments As New List(Of Segment)
            Dim holePoly As New Polygon
            s13 = New Segment(Points(12), Points(13))
            holeSegments.Add(s13)
            s14 = New Segment(Points(13), Points(14))
            holeSegments.Add(s14)
            s15 = New Segment(Points(14), Points(15))
            holeSegments.Add(s15)
            s16 = New Segment(Points(15), Points(12))
            holeSegments.Add(s16)
            holePoly.Segments = holeSegments
            ' The inner sharp rectangle has no material (-1) and is typed Normal. The inner
            ' corner pieces below carry the section's material index, unlike the outer ones, while
            ' being typed InvertedArc.
            holePoly.MaterialIndexProperty = -1
            holePoly.Type = Geometry.PolygonType.Normal
            Me.Polygons.Add(holePoly)
            ' The inner corner pieces fill the region between each inner sharp corner and its
            ' fillet, which is material because the fillet rounds the hole. They follow the same
            ' arc-and-two-lines pattern and the same mirror swap as the outer pieces.
            If Me.r1 > 0 Then

                Dim pol9 As New Polygon
                Dim l9 As New List(Of Segment)
                If Me.IsMirror Then
                    s17 = New Segment(Points(17), Points(16), Geometry.SegmentType.CircleArc, Points(28))
                    s18 = New Segment(Points(16), Points(13))
                    s19 = New Segment(Points(13), Points(17))
                Else
                    s17 = New Segment(Points(16), Points(17), Geometry.SegmentType.CircleArc, Points(28))
                    s18 = New Segment(Points(17), Points(13))
                    s19 = New Segment(Points(13), Points(16))
                End If
                l9.Add(s17)
                Me.EdgeSegments.Add(s17)
                l9.Add(s18)
                l9.Add(s19)
                pol9.Segments = l9
                pol9.MaterialIndexProperty = Me._MaterialIndexProperty
                pol9.Type = Geometry.PolygonType.InvertedArc
                Me.Polygons.Add(pol9)

                Dim pol10 As New Polygon
                Dim l10 As New List(Of Segment)
                Dim s21, s22 As Segment
                If Me.IsMirror Then
                    s20 = New Segment(Points(19), Points(18), Geometry.SegmentType.CircleArc, Points(29))
                    s21 = New Segment(Points(18), Points(14))
                    s22 = New Segment(Points(14), Points(19))
                Else

                    s20 = New Segment(Points(18), Points(19), Geometry.SegmentType.CircleArc, Points(29))
                    s21 = New Segment(Points(19), Points(14))
                    s22 = New Segment(Points(14), Points(18))
                End If

                l10.Add(s20)
                Me.EdgeSegments.Add(s20)
                l10.Add(s21)
                l10.Add(s22)
                pol10.Segments = l10
                pol10.MaterialIndexProperty = Me._MaterialIndexProperty
                pol10.Type = Geometry.PolygonType.InvertedArc
                Me.Polygons.Add(pol10)

                Dim pol11 As New Polygon
                Dim l11 As New List(Of Segment)
                Dim s23, s24, s25 As Segment
                If Me.IsMirror Then
                    s23 = New Segment(Points(21), Points(20), Geometry.SegmentType.CircleArc, Points(30))
                    s24 = New Segment(Points(20), Points(15))
                    s25 = New Segment(Points(15), Points(21))
                Else

                    s23 = New Segment(Points(20), Points(21), Geometry.SegmentType.CircleArc, Points(30))
                    s24 = New Segment(Points(21), Points(15))
                    s25 = New Segment(Points(15), Points(20))
                End If

                l11.Add(s23)
                Me.EdgeSegments.Add(s23)
                l11.Add(s24)
                l11.Add(s25)
                pol11.Segments = l11
                pol11.MaterialIndexProperty = Me._MaterialIndexProperty
                pol11.Type = Geometry.PolygonType.InvertedArc
                Me.Polygons.Add(pol11)

                Dim pol12 As New Polygon
                Dim l12 As New List(Of Segment)
                Dim s26, s27, s28 As Segment
                If Me.IsMirror Then
                    s26 = New Segment(Points(23), Points(22), Geometry.SegmentType.CircleArc, Points(31))
                    s27 = New Segment(Points(22), Points(12))
                    s28 = New Segment(Points(12), Points(23))
                Else

                    s26 = New Segment(Points(22), Points(23), Geometry.SegmentType.CircleArc, Points(31))
                    s27 = New Segment(Points(23), Points(12))
                    s28 = New Segment(Points(12), Points(22))
                End If

                l12.Add(s26)
                Me.EdgeSegments.Add(s26)
                l12.Add(s27)
                l12.Add(s28)
                pol12.Segments = l12
                pol12.MaterialIndexProperty = Me._MaterialIndexProperty
                pol12.Type = Geometry.PolygonType.InvertedArc
                Me.Polygons.Add(pol12)


            End If
            'edges segments
            Dim se1, se2, se5, se6, se7, se8, se9, se10 As Segment

            ' These are the straight outline sides between tangent points, e.g. se1 runs up the
            ' outer left side from 10 to 5. With a zero radius the tangent points coincide with
            ' the sharp corners (r2 = 0 makes point 10 equal to point 0), so the sides span the
            ' full rectangle.
            se1 = New Segment(Points(10), Points(5))
            se2 = New Segment(Points(4), Points(7))
            se5 = New Segment(Points(6), Points(9))
            se6 = New Segment(Points(8), Points(11))
            se7 = New Segment(Points(22), Points(17))
            se8 = New Segment(Points(16), Points(19))
            se9 = New Segment(Points(18), Points(21))
            se10 = New Segment(Points(20), Points(23))

            EdgeSegments.Add(se1)
            EdgeSegments.Add(se2)
            EdgeSegments.Add(se5)
            EdgeSegments.Add(se6)
            EdgeSegments.Add(se7)
            EdgeSegments.Add(se8)
            EdgeSegments.Add(se9)
            EdgeSegments.Add(se10)

        End If
    End Sub
    ''' <summary>
    ''' Builds two closed outlines directly from Points: u1 is the rounded outer boundary and u2 is
    ''' the rounded inner boundary, each made of four arcs alternating with four sides. It does not
    ''' use the Polygons list.
    ''' </summary>
    Public Overrides Function PointInside(p As Point) As Boolean
        Dim u1 As New Polygon
        Dim u2 As New Polygon
        Dim s2, s3, s4, s5, s6, s7, s8, s9 As Segment
        Dim s12, s13, s14, s15, s16, s17, s18, s19 As Segment
        s2 = New Segment(Points(4), Points(5), Geometry.SegmentType.CircleArc, Points(24))
        s3 = New Segment(Points(5), Points(10))
        s4 = New Segment(Points(10), Points(11), Geometry.SegmentType.CircleArc, Points(27))
        s5 = New Segment(Points(11), Points(8))
        s6 = New Segment(Points(8), Points(9), Geometry.SegmentType.CircleArc, Points(26))
        s7 = New Segment(Points(9), Points(6))
        s8 = New Segment(Points(6), Points(7), Geometry.SegmentType.CircleArc, Points(25))
        s9 = New Segment(Points(7), Points(4))
        u1.Type = Geometry.PolygonType.Normal
        u1.Segments.Add(s2)
        u1.Segments.Add(s3)
        u1.Segments.Add(s4)
        u1.Segments.Add(s5)
        u1.Segments.Add(s6)
        u1.Segments.Add(s7)
        u1.Segments.Add(s8)
        u1.Segments.Add(s9)

        s12 = New Segment(Points(16), Points(17), Geometry.SegmentType.CircleArc, Points(28))
        s13 = New Segment(Points(17), Points(22))
        s14 = New Segment(Points(22), Points(23), Geometry.SegmentType.CircleArc, Points(31))
        s15 = New Segment(Points(23), Points(20))
        s16 = New Segment(Points(20), Points(21), Geometry.SegmentType.CircleArc, Points(30))
        s17 = New Segment(Points(21), Points(18))
        s18 = New Segment(Points(18), Points(19), Geometry.SegmentType.CircleArc, Points(29))
        s19 = New Segment(Points(19), Points(16))
        u2.Type = Geometry.PolygonType.Normal
        u2.Segments.Add(s12)
        u2.Segments.Add(s13)
        u2.Segments.Add(s14)
        u2.Segments.Add(s15)
        u2.Segments.Add(s16)
        u2.Segments.Add(s17)
        u2.Segments.Add(s18)
        u2.Segments.Add(s19)
        ' A point is inside when it lies within the outer outline and not within the hole; both
        ' tests are evaluated.
        Return u1.PointInside(p) And Not u2.PointInside(p)
    End Function
    ''' <summary>
    ''' Assigns the backing fields instead of the properties, because each dimension setter
    ''' regenerates the points and would run before the other dimensions and the cardinal points
    ''' exist.
    ''' </summary>
    Public Sub New(ByVal __h As Double, ByVal __b As Double, ByVal __t As Double, ByVal __r1 As Double, ByVal __r2 As Double, ByVal __CardinalPointGlobal As Point, ByVal __CardinalPointLocal As Point, ByVal __RotationAngleDegrees As Double)
        _h = __h
        _b = __b
        _t = __t
        _r1 = __r1
        _r2 = __r2
        Me.CardinalPointGlobal = __CardinalPointGlobal
        Me.CardinalPointLocal = __CardinalPointLocal
        Me.RotationAngleDegrees = __RotationAngleDegrees

        ' This order is required: FillPoints needs the cardinal points and the angle set above,
        ' and CreateSegmentsAndPolygons needs the filled Points.
        Me.FillPoints()
        Me.CreateSegmentsAndPolygons()

    End Sub
    ''' <summary>
    ''' The copy is first built from the dimensions and placement. The two cardinal points are
    ''' cloned so the copy does not share those objects with the source.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim p As New RHSPolygon(Me.h, Me.b, Me.t, Me.r1, Me.r2, Me.CardinalPointGlobal.Clone, Me.CardinalPointLocal.Clone, Me.RotationAngleDegrees)
        p.MaterialIndexProperty = Me.MaterialIndexProperty
        ' Replacing the computed points keeps any translate, rotate or mirror applied to the
        ' source, which the dimensions and cardinal points do not record. The list is new, but
        ' because Point is a reference type it holds the same Point objects.
        p.Points = New List(Of Point)(Me.Points)
        p.CreateSegmentsAndPolygons()
        p.UserDims = Me.UserDims
        p.Name = Me.Name
        p.Regulation = Me.Regulation
        p.GlobalCardinalPoint = Me.GlobalCardinalPoint
        p.CardinalPointIndex = Me.CardinalPointIndex
        Return p
    End Function

    ''' <summary>
    ''' Moves every point by (dx, dy) and rebuilds the derived lists; the dimensions and cardinal
    ''' points are left unchanged.
    ''' </summary>
    Public Overrides Sub Translate(dx As Double, dy As Double)
        For i As Integer = 1 To Me.Points.Count
            Me.Points(i - 1) = Me.Points(i - 1).TranslateOrigin(-dx, -dy)
        Next
        Me.CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)
        ' Writes the backing fields rather than the properties, so the existing points are scaled
        ' in place instead of being regenerated five times by the setters.
        _h *= factor : _b *= factor : _t *= factor : _r1 *= factor : _r2 *= factor
        ScalePoints(Points, factor)
        CreateSegmentsAndPolygons()
    End Sub


    ''' <summary>
    ''' Uses the same pattern as FillPoints: it makes aboutPoint the origin, rotates the system by
    ''' the negated angle in radians (90 degrees becomes π/2), and shifts back. RotationAngleDegrees
    ''' is not updated.
    ''' </summary>
    Public Overrides Sub Rotate(aboutPoint As Point, angleDegrees As Double)
        Dim ang As Double = angleDegrees / 180 * Math.PI
        For i As Integer = 1 To Me.Points.Count

            Me.Points(i - 1) = Me.Points(i - 1).TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-ang).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone()
        Next
        Me.CreateSegmentsAndPolygons()
    End Sub

    ''' <summary>
    ''' A reflection reverses the winding of the points. IsMirror detects this, and the rebuild and
    ''' Draw branch on it.
    ''' </summary>
    Public Overrides Sub Mirror(aboutAxis As SingleSegment)
        For i As Integer = 1 To Me.Points.Count
            Me.Points(i - 1) = Geometry.Tools.MirrorPointAboutAxis(Me.Points(i - 1), aboutAxis.Seg)
        Next
        Me.CreateSegmentsAndPolygons()
    End Sub

    ''' <summary>
    ''' Builds one GraphicsPath in device coordinates holding two figures, the outer rounded outline
    ''' and the inner one. It then draws and fills the path with the transform reset.
    ''' </summary>
    Public Overrides Sub Draw(g As System.Drawing.Graphics, Pen As System.Drawing.Pen, Brush As System.Drawing.Brush)

        Dim ar(2) As System.Drawing.PointF, cpt As System.Drawing.PointF, rec As System.Drawing.RectangleF, rad As Single

        Try
            ReDim ar(2)

            Using myGraphicsPath As New System.Drawing.Drawing2D.GraphicsPath()
            With myGraphicsPath

                ' These are the tangent points in drawing order, two per rectangle side.
                ' pfa(1)->pfa(2) is the top outer side and pfa(9)->pfa(10) the top inner side,
                ' with an arc added before each side when its radius is positive.
                Dim pfa(15) As System.Drawing.PointF
                pfa(0) = New System.Drawing.PointF(Me.Points(5).x, Me.Points(5).y)
                pfa(1) = New System.Drawing.PointF(Me.Points(4).x, Me.Points(4).y)
                pfa(2) = New System.Drawing.PointF(Me.Points(7).x, Me.Points(7).y)
                pfa(3) = New System.Drawing.PointF(Me.Points(6).x, Me.Points(6).y)
                pfa(4) = New System.Drawing.PointF(Me.Points(9).x, Me.Points(9).y)
                pfa(5) = New System.Drawing.PointF(Me.Points(8).x, Me.Points(8).y)
                pfa(6) = New System.Drawing.PointF(Me.Points(11).x, Me.Points(11).y)
                pfa(7) = New System.Drawing.PointF(Me.Points(10).x, Me.Points(10).y)
                pfa(8) = New System.Drawing.PointF(Me.Points(17).x, Me.Points(17).y)
                pfa(9) = New System.Drawing.PointF(Me.Points(16).x, Me.Points(16).y)
                pfa(10) = New System.Drawing.PointF(Me.Points(19).x, Me.Points(19).y)
                pfa(11) = New System.Drawing.PointF(Me.Points(18).x, Me.Points(18).y)
                pfa(12) = New System.Drawing.PointF(Me.Points(21).x, Me.Points(21).y)
                pfa(13) = New System.Drawing.PointF(Me.Points(20).x, Me.Points(20).y)
                pfa(14) = New System.Drawing.PointF(Me.Points(23).x, Me.Points(23).y)
                pfa(15) = New System.Drawing.PointF(Me.Points(22).x, Me.Points(22).y)

                ' Applies the current world-to-device transform to every tangent point. Because
                ' the points are already in device space, the transform must be removed before
                ' drawing.
                g.Transform.TransformPoints(pfa)

                If Me.r2 > 0 Then
                    cpt = New System.Drawing.PointF(Me.Points(24).x, Me.Points(24).y)

                    ReDim ar(2)
                    ar(0) = New System.Drawing.PointF(Me.Points(32).x, Me.Points(32).y)
                    ar(1) = New System.Drawing.PointF(cpt.X - Me.r2, cpt.Y + Me.r2)
                    ar(2) = New System.Drawing.PointF(Me.Points(33).x, Me.Points(33).y)

                    g.Transform.TransformPoints(ar)
                    ' Takes the device-space outer radius from the transformed distance between
                    ' points 32 and 33, so any scale in g.Transform is included. The same value is
                    ' reused for the remaining outer corners.
                    rad = Math.Sqrt(((ar(2).X - ar(0).X) ^ 2 + (ar(2).Y - ar(0).Y) ^ 2))

                    ' The bounding square of the fillet circle is anchored at the transformed
                    ' (centre.x - r, centre.y + r) with side 2*rad. A circle's bounding square
                    ' stays axis-aligned whatever the section's rotation.
                    rec = New System.Drawing.RectangleF(ar(1).X, ar(1).Y, 2 * rad, 2 * rad)

                    If Me.IsMirror() Then

                        ' The corners start at 180, 270, 0 and 90 degrees, one quarter turn apart,
                        ' each offset by the section's angle and sweeping 90 degrees, so the arcs
                        ' and sides trace the outline in one direction. When mirrored, the start
                        ' angle and the sweep are negated.
                        .AddArc(rec, -180 - Me.angle(), -90)
                    Else
                        .AddArc(rec, 180 - Me.angle(), 90)

                    End If


                End If

                .AddLine(pfa(1), pfa(2))

                If Me.r2 > 0 Then
                    cpt = New System.Drawing.PointF(Me.Points(25).x, Me.Points(25).y)

                    ReDim ar(0)

                    ar(0) = New System.Drawing.PointF(cpt.X - Me.r2, cpt.Y + Me.r2)
                    g.Transform.TransformPoints(ar)
                    ' rad still holds the outer radius measured at the first corner.
                    rec = New System.Drawing.RectangleF(ar(0).X, ar(0).Y, 2 * rad, 2 * rad)
                    If Me.IsMirror Then
                        .AddArc(rec, -270 - Me.angle(), -90)
                    Else
                        .AddArc(rec, 270 - Me.angle(), +90)
                    End If

                End If
                .AddLine(pfa(3), pfa(4))
                If Me.r2 > 0 Then
                    cpt = New System.Drawing.PointF(Me.Points(26).x, Me.Points(26).y)

                    ReDim ar(0)

                    ar(0) = New System.Drawing.PointF(cpt.X - Me.r2, cpt.Y + Me.r2)
                    g.Transform.TransformPoints(ar)
                    rec = New System.Drawing.RectangleF(ar(0).X, ar(0).Y, 2 * rad, 2 * rad)
                    If Me.IsMirror Then
                        .AddArc(rec, +0 - Me.angle(), -90)
                    Else
                        .AddArc(rec, +0 - Me.angle(), +90)
                    End If

                End If

                .AddLine(pfa(5), pfa(6))
                If Me.r2 > 0 Then
                    cpt = New System.Drawing.PointF(Me.Points(27).x, Me.Points(27).y)

                    ReDim ar(0)

                    ar(0) = New System.Drawing.PointF(cpt.X - Me.r2, cpt.Y + Me.r2)
                    g.Transform.TransformPoints(ar)
                    rec = New System.Drawing.RectangleF(ar(0).X, ar(0).Y, 2 * rad, 2 * rad)
                    If Me.IsMirror Then
                        .AddArc(rec, -90 - Me.angle(), -90)
                    Else
                        .AddArc(rec, 90 - Me.angle(), +90)
                    End If

                End If
                .AddLine(pfa(7), pfa(0))
                ' Starting a new figure keeps the inner outline from being joined to the outer
                ' one.
                .StartFigure()

                ' Measures the inner radius from points 32 and 34 and overwrites rad, which the
                ' following inner corners then reuse.
                If Me.r1 > 0 Then
                    cpt = New System.Drawing.PointF(Me.Points(28).x, Me.Points(28).y)

                    ReDim ar(2)
                    ar(0) = New System.Drawing.PointF(Me.Points(32).x, Me.Points(32).y)
                    ar(1) = New System.Drawing.PointF(cpt.X - Me.r1, cpt.Y + Me.r1)
                    ar(2) = New System.Drawing.PointF(Me.Points(34).x, Me.Points(34).y)

                    g.Transform.TransformPoints(ar)
                    rad = Math.Sqrt(((ar(2).X - ar(0).X) ^ 2 + (ar(2).Y - ar(0).Y) ^ 2))

                    rec = New System.Drawing.RectangleF(ar(1).X, ar(1).Y, 2 * rad, 2 * rad)

                    If Me.IsMirror() Then

                        .AddArc(rec, -180 - Me.angle(), -90)
                    Else
                        .AddArc(rec, 180 - Me.angle(), 90)

                    End If


                End If

                .AddLine(pfa(9), pfa(10))
                If Me.r1 > 0 Then
                    cpt = New System.Drawing.PointF(Me.Points(29).x, Me.Points(29).y)

                    ReDim ar(0)

                    ar(0) = New System.Drawing.PointF(cpt.X - Me.r1, cpt.Y + Me.r1)
                    g.Transform.TransformPoints(ar)
                    rec = New System.Drawing.RectangleF(ar(0).X, ar(0).Y, 2 * rad, 2 * rad)
                    If Me.IsMirror() Then
                        .AddArc(rec, -270 - Me.angle(), -90)
                    Else
                        .AddArc(rec, 270 - Me.angle(), +90)
                    End If

                End If
                .AddLine(pfa(11), pfa(12))
                If Me.r1 > 0 Then
                    cpt = New System.Drawing.PointF(Me.Points(30).x, Me.Points(30).y)

                    ReDim ar(0)

                    ar(0) = New System.Drawing.PointF(cpt.X - Me.r1, cpt.Y + Me.r1)
                    g.Transform.TransformPoints(ar)
                    rec = New System.Drawing.RectangleF(ar(0).X, ar(0).Y, 2 * rad, 2 * rad)
                    If Me.IsMirror() Then
                        .AddArc(rec, +0 - Me.angle(), -90)
                    Else
                        .AddArc(rec, +0 - Me.angle(), +90)
                    End If

                End If

                .AddLine(pfa(13), pfa(14))
                If Me.r1 > 0 Then
                    cpt = New System.Drawing.PointF(Me.Points(31).x, Me.Points(31).y)

                    ReDim ar(0)

                    ar(0) = New System.Drawing.PointF(cpt.X - Me.r1, cpt.Y + Me.r1)
                    g.Transform.TransformPoints(ar)
                    rec = New System.Drawing.RectangleF(ar(0).X, ar(0).Y, 2 * rad, 2 * rad)
                    If Me.IsMirror() Then
                        .AddArc(rec, -90 - Me.angle(), -90)
                    Else
                        .AddArc(rec, 90 - Me.angle(), +90)
                    End If

                End If
                .AddLine(pfa(15), pfa(8))

                .CloseFigure()

            End With
            Dim g2 As System.Drawing.Drawing2D.GraphicsState = g.Save()
            ' The state is saved and then restored so the caller's transform comes back after
            ' drawing.
            g.ResetTransform()

            g.DrawPath(Pen, myGraphicsPath)
            ' The default Alternate fill mode of GraphicsPath leaves the area inside the inner
            ' figure unfilled, so only the ring between the two figures is painted.
            g.FillPath(Brush, myGraphicsPath)
            g.Restore(g2)
            End Using
        Catch ex As Exception

        End Try

    End Sub

End Class
