' Models an I-shaped cross-section as an IFigure built from a list of 37 indexed points: two
' flanges of width b and thickness tf, a web of thickness tw, and optional root fillets of radius
' r. FillPoints builds those points around the section centre and places them using the local and
' global cardinal points and the rotation angle. CreateSegmentsAndPolygons then turns the points
' into an outline polygon, four fillet polygons and the list of drawable edges. Dimension setters,
' Translate, Scale, Rotate and Mirror all change Points first and then rebuild the segments, so
' that order must be kept. Draw and PointInside read fixed point indices, and IsMirror chooses the
' arc direction after a reflection.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Math
Imports Geometry
Imports PointF = System.Drawing.PointF
Imports RectangleF = System.Drawing.RectangleF
Imports Drawing2D = System.Drawing.Drawing2D

''' <summary>
''' The point indices are the contract between FillPoints and every other member, and the numbering
''' comments in FillPoints are the reference for them.
''' </summary>
<Serializable()> Public Class HPolygon
    Inherits IFigure

    '     Y|       ||
    '      |    ___||___
    '      |   |__    __|
    '      o---------------> X
    '          |      |
    '     h   ||  b   ||
    '         ||      ||

    'Parametros
    Sub New(__h As Double, __b As Double, __tf As Double,
            __tw As Double, __r As Double,
            __CardinalPointGlobal As Point,
            __CardinalPointLocal As Point,
            __RotationAngleDegrees As Double)

        ' The fields are written directly rather than through the setters, so no refill runs until
        ' all five dimensions and both cardinal points are known. FillPoints then exits early if
        ' either cardinal point is Nothing, and CreateSegmentsAndPolygons does nothing on an empty
        ' list.
        _h = __h
        _b = __b
        _tf = __tf
        _tw = __tw
        _r = __r

        CardinalPointGlobal = __CardinalPointGlobal
        CardinalPointLocal = __CardinalPointLocal
        RotationAngleDegrees = __RotationAngleDegrees

        FillPoints()

        'Crear segmentos y poligonos
        CreateSegmentsAndPolygons()

    End Sub

    'Parametros obligatorios
    Private _h As Double
    Public Property h As Double
        Set(value As Double)
            _h = value
            ' The field is written before the refill because FillPoints reads the public
            ' properties. Indices 31, 0 and 11 are the placed section centre and the two ends of
            ' the top flange edge, the same ends angle() measures. Segments and polygons are
            ' rebuilt afterwards to match the new points.
            RefillPoints(Points, AddressOf FillPoints, 31, 0, 11)
            CreateSegmentsAndPolygons()
        End Set
        Get
            Return _h
        End Get
    End Property

    Private _b As Double
    Public Property b As Double
        Set(value As Double)
            _b = value
            ' Same order as h: write the field, refill the points, then rebuild.
            RefillPoints(Points, AddressOf FillPoints, 31, 0, 11)
            CreateSegmentsAndPolygons()
        End Set
        Get
            Return _b
        End Get
    End Property

    Private _tf As Double
    Public Property tf As Double
        Set(value As Double)
            _tf = value
            RefillPoints(Points, AddressOf FillPoints, 31, 0, 11)
            CreateSegmentsAndPolygons()
        End Set
        Get
            Return _tf
        End Get
    End Property

    Private _tw As Double
    Public Property tw As Double
        Set(value As Double)
            _tw = value
            RefillPoints(Points, AddressOf FillPoints, 31, 0, 11)
            CreateSegmentsAndPolygons()
        End Set
        Get
            Return _tw
        End Get
    End Property

    Private _r As Double
    Public Property r As Double
        Set(value As Double)
            _r = value
            RefillPoints(Points, AddressOf FillPoints, 31, 0, 11)
            CreateSegmentsAndPolygons()
        End Set
        Get
            Return _r
        End Get
    End Property

    'Otras Propiedades para graficar el IPE
    Private _CardinalPointGlobal As Point
    Public Property CardinalPointGlobal As Point
        Set(value As Point)
            ' The value is only stored, and existing Points do not move until FillPoints runs
            ' again, where this point is applied after the rotation.
            _CardinalPointGlobal = value
        End Set
        Get
            Return _CardinalPointGlobal
        End Get
    End Property

    Private _CardinalPointLocal As Point
    Public Property CardinalPointLocal As Point
        Set(value As Point)
            ' The value is only stored. FillPoints applies this point before the rotation, so it
            ' chooses which spot of the section is carried to the global point.
            _CardinalPointLocal = value
        End Set
        Get
            Return _CardinalPointLocal
        End Get
    End Property

    ''' <summary>
    ''' This is set only by the constructor and read only by FillPoints. Rotate changes Points but
    ''' not this value, which is why Clone copies Points instead of relying on it.
    ''' </summary>
    Private RotationAngleDegrees As Double
    ''' <summary>
    ''' Geometry code here never reads this, and only Clone copies it.
    ''' </summary>
    Public CardinalPointIndex As Integer 'propiedad opcional que puede no utilizarse

    'Otras Propiedades 
    Public Points As New List(Of Point)

    ''' <summary>
    ''' Gives the direction of the top flange edge from point 0 to point 11, passed as normalised y
    ''' and x components. Unrotated, the vector is (b, 0), giving the arguments (0, 1). With b = 0
    ''' both components are 0/0, which is NaN. Draw subtracts this value from each fillet start
    ''' angle.
    ''' </summary>
    Public Function angle() As Double
        Dim length As Double = DistanceBetweenPoints(Points(0), Points(11))
        Dim line As New Point(Points(11).x - Points(0).x, Points(11).y - Points(0).y)
        Return GetAngleInDegrees(line.y / length, line.x / length)
    End Function
    ''' <summary>
    ''' The sign of the cross product of P1−P0 and P2−P0 gives the winding of the first outline
    ''' corner. Unreflected, crossZ = tf·(b−tw)/2; with b = 100, tw = 6 and tf = 10 that is 470, so
    ''' the result is False. Translation and rotation keep the sign, while one Mirror call flips it.
    ''' If b equals tw or tf is 0, crossZ is 0 and the result is False.
    ''' </summary>
    Public Function IsMirror() As Boolean
        Dim v1 As New Point(Points(1).x - Points(0).x, Points(1).y - Points(0).y)
        Dim v2 As New Point(Points(2).x - Points(0).x, Points(2).y - Points(0).y)

        Dim crossZ As Double = v1.x * v2.y - v1.y * v2.x

        Return crossZ < 0
    End Function
    ''' <summary>
    ''' Each point is rewritten in place with the negated offsets, the same convention FillPoints
    ''' uses for the global cardinal point. The cardinal point properties themselves stay unchanged.
    ''' </summary>
    Public Overrides Sub Translate(ByVal dx As Double, ByVal dy As Double)
        For i As Integer = 1 To Points.Count
            Points(i - 1) = Points(i - 1).TranslateOrigin(-dx, -dy)
        Next
        CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)
        ' The dimensions are scaled through the backing fields so that the setters and their
        ' refill are not triggered; the existing points are scaled by ScalePoints instead.
        _h *= factor : _b *= factor : _tf *= factor : _tw *= factor : _r *= factor
        ScalePoints(Points, factor)
        CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Rotate(ByVal aboutPoint As Point, angleDegrees As Double)
        ' Converts degrees to radians, so 90 becomes 0.5π. Each point is shifted into a frame
        ' centred on aboutPoint, rotated by the negated angle as FillPoints does, and shifted
        ' back.
        Dim angle As Double = (angleDegrees / 180) * PI
        'Puntos
        For i As Integer = 1 To Points.Count
            Points(i - 1) = Points(i - 1).TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angle).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        Next

        'Segmentos y poligonos
        CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Mirror(ByVal aboutAxis As SingleSegment)
        'Puntos
        For i As Integer = 1 To Points.Count
            ' A reflection reverses the winding of points 0, 1 and 2, so IsMirror changes and the
            ' rebuild below swaps every fillet arc's end points.
            Points(i - 1) = MirrorPointAboutAxis(Points(i - 1), aboutAxis.Seg)
        Next
        'Segmentos y poligonos
        CreateSegmentsAndPolygons()
    End Sub

    Public Overrides Sub CreateSegmentsAndPolygons()
        ' An empty list means FillPoints exited because a cardinal point was Nothing; returning
        ' here avoids indexing it.
        If Points.Count = 0 Then Exit Sub

        'Inicializar
        Segments = New List(Of Segment)
        ' All three lists are rebuilt on every call. Segments holds every polygon side, Polygons
        ' holds the closed regions, and EdgeSegments holds only what is drawn as visible outline.
        EdgeSegments = New List(Of Segment)
        Polygons = New List(Of Polygon)

        'Segmentos
        Dim LineList As New List(Of Segment)

        'segmentos que tocan el borde exterior del poligono
        Dim s1 As New Segment(Points(0), Points(1), SegmentType.Straight)
        ' Only the outer faces s1, s5, s6, s7, s11 and s12 go straight into EdgeSegments. The
        ' flange undersides and web faces (s2–s4 and s8–s10) run into the fillet corners, so their
        ' visible parts are added later as s25–s30, which stop at the tangent points.
        EdgeSegments.Add(s1)
        Dim s2 As New Segment(Points(1), Points(2), SegmentType.Straight)
        Dim s3 As New Segment(Points(2), Points(3), SegmentType.Straight)
        Dim s4 As New Segment(Points(3), Points(4), SegmentType.Straight)
        Dim s5 As New Segment(Points(4), Points(5), SegmentType.Straight)
        EdgeSegments.Add(s5)
        Dim s6 As New Segment(Points(5), Points(6), SegmentType.Straight)
        EdgeSegments.Add(s6)
        Dim s7 As New Segment(Points(6), Points(7), SegmentType.Straight)
        EdgeSegments.Add(s7)
        Dim s8 As New Segment(Points(7), Points(8), SegmentType.Straight)
        Dim s9 As New Segment(Points(8), Points(9), SegmentType.Straight)
        Dim s10 As New Segment(Points(9), Points(10), SegmentType.Straight)
        Dim s11 As New Segment(Points(10), Points(11), SegmentType.Straight)
        EdgeSegments.Add(s11)
        Dim s12 As New Segment(Points(11), Points(0), SegmentType.Straight)
        EdgeSegments.Add(s12)

        ' s1 to s12 trace points 0 to 11 and back to 0, forming the closed unfilleted outline.
        ' This one Normal polygon covers both flanges and the web.
        LineList.Add(s1)
        LineList.Add(s2)
        LineList.Add(s3)
        LineList.Add(s4)
        LineList.Add(s5)
        LineList.Add(s6)
        LineList.Add(s7)
        LineList.Add(s8)
        LineList.Add(s9)
        LineList.Add(s10)
        LineList.Add(s11)
        LineList.Add(s12)

        'Poligono 1
        Dim poly1 As New Polygon
        poly1.Segments = LineList
        poly1.MaterialIndexProperty = Me._MaterialIndexProperty
        poly1.Type = PolygonType.Normal
        Polygons.Add(poly1)

        'Segmentos y poligonos
        Segments.AddRange(LineList)

        ' Each fillet is a three-sided InvertedArc polygon: an arc between two tangent points with
        ' the circle centre as the extra argument, closed by straight sides to the square corner.
        ' For h = 200, tf = 10, tw = 6 and r = 12, the top-left fillet uses tangents 12 = (−3, 78)
        ' and 13 = (−15, 90), centre 14 = (−15, 78) and corner 2 = (−3, 90), before placement.
        If r > 0 Then
            Dim LineList2 As New List(Of Segment)
            Dim poly2 As New Polygon
            Dim s13, s14, s15 As Segment
            ' After a reflection the arc's start and end points are swapped so the fillet keeps
            ' the same sense relative to the reflected outline. The straight sides are reordered
            ' so they still join end to end.
            If IsMirror() Then
                s13 = New Segment(Points(13), Points(12), Geometry.SegmentType.CircleArc, Points(14))
                s14 = New Segment(Points(12), Points(2), SegmentType.Straight)
                s15 = New Segment(Points(2), Points(13), SegmentType.Straight)
            Else
                s13 = New Segment(Points(12), Points(13), Geometry.SegmentType.CircleArc, Points(14))
                s14 = New Segment(Points(13), Points(2), SegmentType.Straight)
                s15 = New Segment(Points(2), Points(12), SegmentType.Straight)
            End If
            LineList2.Add(s13)
            ' Only the arc is visible outline, and the two straight sides inside the solid stay
            ' out of EdgeSegments.
            EdgeSegments.Add(s13)
            LineList2.Add(s14)
            LineList2.Add(s15)

            poly2.Segments = LineList2
            poly2.Type = PolygonType.InvertedArc
            poly2.MaterialIndexProperty = Me._MaterialIndexProperty
            Polygons.Add(poly2)

            'Poligono 3
            Dim LineList3 As New List(Of Segment)
            Dim poly3 As New Polygon
            Dim s16, s17, s18 As Segment
            If IsMirror() Then
                ' Top-right fillet: tangent points 15 and 16, centre 25, corner 9.
                s16 = New Segment(Points(16), Points(15), Geometry.SegmentType.CircleArc, Points(25))
                s17 = New Segment(Points(15), Points(9), SegmentType.Straight)
                s18 = New Segment(Points(9), Points(16), SegmentType.Straight)
            Else
                s16 = New Segment(Points(15), Points(16), Geometry.SegmentType.CircleArc, Points(25))
                s17 = New Segment(Points(16), Points(9), SegmentType.Straight)
                s18 = New Segment(Points(9), Points(15), SegmentType.Straight)
            End If

            LineList3.Add(s16)
            EdgeSegments.Add(s16)
            LineList3.Add(s17)
            LineList3.Add(s18)

            poly3.Segments = LineList3
            poly3.Type = PolygonType.InvertedArc
            poly3.MaterialIndexProperty = Me._MaterialIndexProperty
            Polygons.Add(poly3)

            'Poligono 4
            Dim LineList4 As New List(Of Segment)
            Dim poly4 As New Polygon
            Dim s19, s20, s21 As Segment
            If IsMirror() Then
                ' Bottom-left fillet: tangent points 17 and 18, centre 26, corner 3.
                s19 = New Segment(Points(18), Points(17), Geometry.SegmentType.CircleArc, Points(26))
                s20 = New Segment(Points(17), Points(3), SegmentType.Straight)
                s21 = New Segment(Points(3), Points(18), SegmentType.Straight)
            Else
                s19 = New Segment(Points(17), Points(18), Geometry.SegmentType.CircleArc, Points(26))
                s20 = New Segment(Points(18), Points(3), SegmentType.Straight)
                s21 = New Segment(Points(3), Points(17), SegmentType.Straight)
            End If
            LineList4.Add(s19)
            EdgeSegments.Add(s19)
            LineList4.Add(s20)
            LineList4.Add(s21)

            poly4.Segments = LineList4
            poly4.Type = PolygonType.InvertedArc
            poly4.MaterialIndexProperty = Me._MaterialIndexProperty
            Polygons.Add(poly4)

            'Poligono 5
            Dim LineList5 As New List(Of Segment)
            Dim poly5 As New Polygon
            Dim s22, s23, s24 As Segment

            If IsMirror() Then
                ' Bottom-right fillet: tangent points 19 and 20, centre 27, corner 8.
                s22 = New Segment(Points(20), Points(19), Geometry.SegmentType.CircleArc, Points(27))
                s23 = New Segment(Points(19), Points(8), SegmentType.Straight)
                s24 = New Segment(Points(8), Points(20), SegmentType.Straight)
            Else
                s22 = New Segment(Points(19), Points(20), Geometry.SegmentType.CircleArc, Points(27))
                s23 = New Segment(Points(20), Points(8), SegmentType.Straight)
                s24 = New Segment(Points(8), Points(19), SegmentType.Straight)
            End If


            LineList5.Add(s22)
            EdgeSegments.Add(s22)
            LineList5.Add(s23)
            LineList5.Add(s24)

            poly5.Segments = LineList5
            poly5.Type = PolygonType.InvertedArc
            poly5.MaterialIndexProperty = Me._MaterialIndexProperty
            Polygons.Add(poly5)

            'Segmentos y poligonos
            Segments.AddRange(LineList2)
            Segments.AddRange(LineList3)
            Segments.AddRange(LineList4)
            Segments.AddRange(LineList5)
        End If

        'Segmentos que no estan en los poligonos pero son necesarios para dibujar
        Dim s25 As New Segment(Points(1), Points(13), Geometry.SegmentType.Straight)
        ' These faces are built even when r is 0. In that case the tangent points fall on the
        ' corners (13 and 21 equal 2, 22 and 17 equal 3, 20 and 23 equal 8, 24 and 15 equal 9). So
        ' s25–s30 become the full faces s2–s4 and s8–s10, and the drawn outline stays closed.
        Dim s26 As New Segment(Points(21), Points(22), SegmentType.Straight)
        Dim s27 As New Segment(Points(17), Points(4), SegmentType.Straight)
        Dim s28 As New Segment(Points(7), Points(20), SegmentType.Straight)
        Dim s29 As New Segment(Points(23), Points(24), SegmentType.Straight)
        Dim s30 As New Segment(Points(15), Points(10), SegmentType.Straight)
        EdgeSegments.Add(s25)
        EdgeSegments.Add(s26)
        EdgeSegments.Add(s27)
        EdgeSegments.Add(s28)
        EdgeSegments.Add(s29)
        EdgeSegments.Add(s30)

    End Sub
    Public Overrides Function PointInside(ByVal p As Geometry.Point) As Boolean
        ' A hit in the outline polygon or in any fillet polygon counts as inside.
        For Each poly As Polygon In Polygons
            If poly.PointInside(p) Then
                Return True
            End If
        Next

        'segmentos que unen el alma con el ala
        If r > 0 Then
            ' Points 21–24 coincide with 12, 18, 19 and 16, so these eight segments are exactly
            ' the straight sides where the fillet polygons meet the outline polygon. A point lying
            ' on one of these shared seams is reported inside whatever Polygon.PointInside does at
            ' its own boundary.
            Dim s1 As New Segment(Points(21), Points(2), SegmentType.Straight)
            Dim s2 As New Segment(Points(24), Points(9), SegmentType.Straight)
            Dim s3 As New Segment(Points(22), Points(3), SegmentType.Straight)
            Dim s4 As New Segment(Points(23), Points(8), SegmentType.Straight)
            Dim s5 As New Segment(Points(2), Points(13), SegmentType.Straight)
            Dim s6 As New Segment(Points(9), Points(15), SegmentType.Straight)
            Dim s7 As New Segment(Points(3), Points(17), SegmentType.Straight)
            Dim s8 As New Segment(Points(8), Points(20), SegmentType.Straight)
            If s1.PointOnSegment(p) Or
               s2.PointOnSegment(p) Or
               s3.PointOnSegment(p) Or
               s4.PointOnSegment(p) Or
               s5.PointOnSegment(p) Or
               s6.PointOnSegment(p) Or
               s7.PointOnSegment(p) Or
               s8.PointOnSegment(p) Then
                Return True
            End If
        End If

        Return False

    End Function
    'Crear Puntos
    Public Sub FillPoints()

        ' Without both cardinal points the section cannot be placed, so Points stays empty.
        If Me.CardinalPointGlobal Is Nothing Then Exit Sub
        If Me.CardinalPointLocal Is Nothing Then Exit Sub

        ' Points are appended, not replaced, so the list must be empty on entry for the numbering
        ' comments to match the indices read elsewhere. Coordinates are relative to the section
        ' centre: for h = 200 and b = 100, point 0 is (−50, 100) and point 11 is (50, 100).
        With Points
            .Add(New Geometry.Point(-b / 2, h / 2))  '0
            .Add(New Geometry.Point(-b / 2, h / 2 - tf))  '1
            .Add(New Geometry.Point(-tw / 2, h / 2 - tf))  '2
            .Add(New Geometry.Point(-tw / 2, -h / 2 + tf))  '3
            .Add(New Geometry.Point(-b / 2, -h / 2 + tf))  '4
            .Add(New Geometry.Point(-b / 2, -h / 2))   '5
            .Add(New Geometry.Point(b / 2, -h / 2))    '6
            .Add(New Geometry.Point(b / 2, -h / 2 + tf))  '7
            .Add(New Geometry.Point(tw / 2, -h / 2 + tf))  '8
            .Add(New Geometry.Point(tw / 2, h / 2 - tf))  '9
            .Add(New Geometry.Point(b / 2, h / 2 - tf))  '10
            .Add(New Geometry.Point(b / 2, h / 2)) '11
            ' Points 12–20 are fillet tangent points, and 14 and 25–27 are the fillet centres.
            ' Points 21–24 repeat the web tangent points 12, 18, 19 and 16.
            .Add(New Geometry.Point(-tw / 2, h / 2 - (r + tf))) '12
            .Add(New Geometry.Point(-tw / 2 - r, h / 2 - tf)) '13
            .Add(New Geometry.Point(-tw / 2 - r, h / 2 - (r + tf))) '14
            .Add(New Geometry.Point(tw / 2 + r, h / 2 - tf)) '15
            .Add(New Geometry.Point(tw / 2, h / 2 - (r + tf))) '16
            .Add(New Geometry.Point(-tw / 2 - r, -h / 2 + tf)) '17
            .Add(New Geometry.Point(-tw / 2, -h / 2 + (r + tf))) '18
            .Add(New Geometry.Point(tw / 2, -h / 2 + (r + tf))) '19
            .Add(New Geometry.Point(tw / 2 + r, -h / 2 + tf)) '20
            .Add(New Geometry.Point(-tw / 2, h / 2 - tf - r)) '21
            .Add(New Geometry.Point(-tw / 2, -h / 2 + tf + r)) '22
            .Add(New Geometry.Point(tw / 2, -h / 2 + tf + r)) '23
            .Add(New Geometry.Point(tw / 2, h / 2 - tf - r)) '24
            .Add(New Geometry.Point(tw / 2 + r, h / 2 - (r + tf))) '25
            .Add(New Geometry.Point(-tw / 2 - r, -h / 2 + (r + tf))) '26
            .Add(New Geometry.Point(tw / 2 + r, -h / 2 + (r + tf))) '27
            .Add(New Geometry.Point(tw / 2, -h / 2 + tf + 2 * r)) '28
            .Add(New Geometry.Point(-tw / 2 - 2 * r, -h / 2 + tf + 2 * r)) '29
            .Add(New Geometry.Point(-tw / 2 - 2 * r, h / 2 - tf)) '30
            ' Point 31 is the section centre and point 32 lies r along local X from it. Placement
            ' is rigid, so they stay r apart, which Draw uses to measure the radius on screen.
            ' Points 33–36 repeat the fillet centres 25, 27, 26 and 14 for Draw.
            .Add(New Geometry.Point(0, 0)) '31
            .Add(New Geometry.Point(r, 0)) '32
            .Add(New Geometry.Point(tw / 2 + r, h / 2 - tf - r)) '33
            .Add(New Geometry.Point(tw / 2 + r, -h / 2 + tf + r)) '34
            .Add(New Geometry.Point(-tw / 2 - r, -h / 2 + tf + r)) '35
            .Add(New Geometry.Point(-tw / 2 - r, h / 2 - tf - r)) '36

            'rotación y traslación
            For i As Integer = 1 To .Count
                ' Every point gets the same chain: shift by the local cardinal point, rotate by
                ' RotationAngleDegrees in radians with the sign negated as in Rotate, then shift
                ' by the global cardinal point.
                .Item(i - 1) = .Item(i - 1).TranslateOrigin(CardinalPointLocal.x, CardinalPointLocal.y) _
                                           .RotateSystem(-RotationAngleDegrees / 180 * PI) _
                                           .TranslateOrigin(-CardinalPointGlobal.x, -CardinalPointGlobal.y)
            Next

        End With

    End Sub

    'Metodos de la interface
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal Pen As System.Drawing.Pen, ByVal Brush As System.Drawing.Brush)

        ' Set in the first fillet block and reused by the other three, which run under the same r
        ' > 0 condition.
        Dim Arc_radius As Single

        ' Any exception inside is swallowed and the figure is simply not drawn. One example is an
        ' out-of-range index when Points is empty.
        Try

            Dim pts2F(2) As PointF

            Using G_Path As New System.Drawing.Drawing2D.GraphicsPath()
            With G_Path
                'creamos los arcs 
                Dim pts2(15) As PointF

                ' The path visits 0, 11, 10, 15, a fillet, 24, 23, a fillet, 20, 7, 6, 5, 4, 17, a
                ' fillet, 22, 21, a fillet, 13 and 1. The web-to-flange corners 2, 3, 8 and 9 are
                ' never visited.
                pts2(0) = New PointF(CSng(Points(0).x), CSng(Points(0).y)) 'p0
                pts2(1) = New PointF(CSng(Points(11).x), CSng(Points(11).y)) 'p11
                pts2(2) = New PointF(CSng(Points(10).x), CSng(Points(10).y)) 'p10

                pts2(3) = New PointF(CSng(Points(15).x), CSng(Points(15).y)) 'p15
                pts2(4) = New PointF(CSng(Points(24).x), CSng(Points(24).y)) 'p24
                pts2(5) = New PointF(CSng(Points(23).x), CSng(Points(23).y)) 'p23
                pts2(6) = New PointF(CSng(Points(20).x), CSng(Points(20).y)) 'p20

                pts2(7) = New PointF(CSng(Points(7).x), CSng(Points(7).y)) 'p7
                pts2(8) = New PointF(CSng(Points(6).x), CSng(Points(6).y)) 'p6
                pts2(9) = New PointF(CSng(Points(5).x), CSng(Points(5).y)) 'p5
                pts2(10) = New PointF(CSng(Points(4).x), CSng(Points(4).y)) 'p4
                pts2(11) = New PointF(CSng(Points(17).x), CSng(Points(17).y)) 'p17
                pts2(12) = New PointF(CSng(Points(22).x), CSng(Points(22).y)) 'p22
                pts2(13) = New PointF(CSng(Points(21).x), CSng(Points(21).y)) 'p21
                pts2(14) = New PointF(CSng(Points(13).x), CSng(Points(13).y)) 'p13
                pts2(15) = New PointF(CSng(Points(1).x), CSng(Points(1).y)) 'p1

                ' The points are mapped to device space here, and the transform is reset before
                ' drawing so the path is not transformed twice.
                g.Transform.TransformPoints(pts2)

                .AddLine(pts2(0), pts2(1))
                .AddLine(pts2(1), pts2(2))
                .AddLine(pts2(2), pts2(3))

                If r > 0 Then
                    'p33 = center,
                    'p31 = before
                    'p32 = after
                    Dim Center As PointF = New PointF(CSng(Points(33).x), CSng(Points(33).y))

                    Dim before As PointF = New PointF(CSng(Points(31).x), CSng(Points(31).y))

                    Dim after As PointF = New PointF(CSng(Points(32).x), CSng(Points(32).y))

                    ReDim pts2F(2)
                    pts2F(0) = before
                    ' This is the corner of the fillet circle's bounding square in world
                    ' coordinates. A circle has the same square at any rotation, so only the start
                    ' angle depends on angle().
                    pts2F(1) = New PointF(CSng(Center.X - r), CSng(Center.Y + r))
                    pts2F(2) = after
                    g.Transform.TransformPoints(pts2F)

                    ' This is the device-space radius: the distance between the transformed points
                    ' 31 and 32.
                    Arc_radius = CSng(Sqrt((pts2F(2).X - pts2F(0).X) ^ 2 + (pts2F(2).Y - pts2F(0).Y) ^ 2))
                    Dim Rect_top_left As New RectangleF(pts2F(1).X, pts2F(1).Y, Arc_radius * 2, Arc_radius * 2)

                    ' GDI+ measures arc angles in degrees, clockwise from +X in device space. The
                    ' base start angles step 270, 180, 90 and 0 over the four fillets, each minus
                    ' angle(). Mirrored arcs use the negated base and a +90 sweep, because a
                    ' reflection reverses the traversal.
                    If IsMirror() Then
                        .AddArc(Rect_top_left, CSng(-270 - angle()), 90)
                    Else
                        .AddArc(Rect_top_left, CSng(270 - angle()), -90)
                    End If
                End If

                .AddLine(pts2(4), pts2(5))


                If r > 0 Then
                    ' The bottom-right fillet is centred on point 34 and reuses the radius
                    ' measured above.
                    Dim Center As PointF = New PointF(CSng(Points(34).x), CSng(Points(34).y))
                    ReDim pts2F(0)
                    pts2F(0) = New PointF(CSng(Center.X - r), CSng(Center.Y + r))

                    g.Transform.TransformPoints(pts2F)

                    Dim Rect_top_left As New RectangleF(pts2F(0).X, pts2F(0).Y, 2 * Arc_radius, 2 * Arc_radius)

                    If IsMirror() Then
                        .AddArc(Rect_top_left, CSng(-180 - angle()), 90)
                    Else
                        .AddArc(Rect_top_left, CSng(180 - angle()), -90)
                    End If
                End If

                .AddLine(pts2(6), pts2(7))
                .AddLine(pts2(7), pts2(8))
                .AddLine(pts2(8), pts2(9))
                .AddLine(pts2(9), pts2(10))
                .AddLine(pts2(10), pts2(11))

                If r > 0 Then
                    ' The bottom-left fillet is centred on point 35.
                    Dim Center As PointF = New PointF(CSng(Points(35).x), CSng(Points(35).y))

                    ReDim pts2F(0)
                    pts2F(0) = New PointF(CSng(Center.X - r), CSng(Center.Y + r))
                    g.Transform.TransformPoints(pts2F)

                    Dim Rect_top_left As New RectangleF(pts2F(0).X, pts2F(0).Y, 2 * Arc_radius, 2 * Arc_radius)

                    If IsMirror() Then
                        .AddArc(Rect_top_left, CSng(-90 - angle()), 90)
                    Else
                        .AddArc(Rect_top_left, CSng(90 - angle()), -90)
                    End If
                End If


                .AddLine(pts2(12), pts2(13))

                If r > 0 Then
                    ' The top-left fillet is centred on point 36 and closes back to tangent point
                    ' 13.
                    Dim Center As PointF = New PointF(CSng(Points(36).x), CSng(Points(36).y))

                    ReDim pts2F(0)
                    pts2F(0) = New PointF(CSng(Center.X - r), CSng(Center.Y + r))
                    g.Transform.TransformPoints(pts2F)

                    Dim Rect_top_left As New RectangleF(pts2F(0).X, pts2F(0).Y, 2 * Arc_radius, 2 * Arc_radius)

                    If IsMirror() Then
                        .AddArc(Rect_top_left, CSng((0) - angle()), 90)
                    Else
                        .AddArc(Rect_top_left, CSng((0) - angle()), -90)
                    End If
                End If

                .AddLine(pts2(14), pts2(15))
                .AddLine(pts2(15), pts2(0))

            End With

            ' The state is saved so the reset transform does not carry into later drawing.
            Dim grPathState As System.Drawing.Drawing2D.GraphicsState = g.Save
            g.ResetTransform()
            G_Path.CloseFigure()
            g.DrawPath(Pen, G_Path)
            g.FillPath(Brush, G_Path)
            g.Restore(grPathState)
            End Using

        Catch

        End Try

    End Sub
    Public Overrides Function Clone() As Object
        ' The constructor regenerates points from the stored parameters, but those do not record
        ' Translate, Rotate or Mirror calls. Copying the current Points and rebuilding the
        ' segments keeps the clone's geometry identical to this one's.
        Dim res As New HPolygon(h, b, tf, tw, r, CardinalPointGlobal.Clone(), CardinalPointLocal.Clone(), RotationAngleDegrees)
        res.MaterialIndexProperty = MaterialIndexProperty
        ' A new list holding the same elements, so adding or removing points in one figure leaves
        ' the other's list unchanged.
        res.Points = New List(Of Point)(Points)
        res.CreateSegmentsAndPolygons()
        res.UserDims = UserDims
        res.Name = Name
        res.Regulation = Regulation
        res.GlobalCardinalPoint = GlobalCardinalPoint
        res.CardinalPointIndex = CardinalPointIndex
        Return res
    End Function




End Class
