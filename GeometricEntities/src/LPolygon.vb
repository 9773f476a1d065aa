' Models an L-shaped section with outer sizes h and b, leg thickness t and an inner fillet of
' radius r. FillPoints lays out twelve points in a local frame, optionally mirrored, and places
' them using the two cardinal points and the rotation angle. CreateSegmentsAndPolygons derives the
' polygons and outline edges from those points. Translate, Rotate, Mirror and Scale edit Points
' and then call CreateSegmentsAndPolygons again. The point indices are read by number in IsMirror,
' angle, PointInside and Draw, so their order must not change.
Imports Geometry
Imports System.Math
<Serializable()>
Public Class LPolygon
    Inherits IFigure


    Private _h As Double
    ''' <summary>
    ''' Each dimension setter stores the value, passes a lambda calling FillPoints (mirror therefore
    ''' False) to the inherited RefillPoints with indices 0, 1 and 2, and then rebuilds segments and
    ''' polygons.
    ''' </summary>
    Public Property h As Double
        Get
            Return _h
        End Get
        Set(value As Double)
            _h = value
            RefillPoints(Points, Sub() FillPoints(), 0, 1, 2)
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _b As Double
    Public Property b As Double
        Get
            Return _b
        End Get
        Set(value As Double)
            _b = value
            RefillPoints(Points, Sub() FillPoints(), 0, 1, 2)
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _t As Double
    Public Property t As Double
        Get
            Return _t
        End Get
        Set(value As Double)
            _t = value
            RefillPoints(Points, Sub() FillPoints(), 0, 1, 2)
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Private _r As Double
    Public Property r As Double
        Get
            Return _r
        End Get
        Set(value As Double)
            _r = value
            RefillPoints(Points, Sub() FillPoints(), 0, 1, 2)
            CreateSegmentsAndPolygons()
        End Set
    End Property

    Private _CardinalPointGlobal As Point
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
    ''' Read only by FillPoints and Clone; Rotate turns Points directly and leaves this value as it
    ''' is.
    ''' </summary>
    Private RotationAngleDegrees As Double

    ''' <summary>
    ''' Index 1 to 9 column-wise (default) , У character (24,25,26) excluded
    ''' </summary>
    Public CardinalPointIndex As Integer
    Public Points As New List(Of Point)
    ''' <summary>
    ''' Direction in degrees of the leg from point 0 to point 5, which is local (0,0) to (b,0),
    ''' worked out from the unit vector's sine and cosine. Draw subtracts it from the arc angles.
    ''' </summary>
    Public Function angle() As Double
        Dim l As Double
        l = Geometry.Tools.DistanceBetweenPoints(Points(0), Points(5))
        Dim v As New Point(Points(5).x - Points(0).x, _
                           Points(5).y - Points(0).y)
        Return Geometry.Tools.GetAngleInDegrees(v.y / l, v.x / l)
    End Function
    ''' <summary>
    ''' The sign of the cross product of P1−P0 and P2−P0. Unmirrored, in local terms these are (0,h)
    ''' and (t,h), giving −h·t &lt; 0 for positive h and t. With x negated they are (0,h) and
    ''' (−t,h), giving +h·t, so the result is True. A reflection, as in Mirror, flips the sign.
    ''' </summary>
    Public Function IsMirror() As Boolean
        '7+0-6
        '5+1-4
        'v3-v2      v0-v1    
        Dim v1 As Point, v2 As Point
        v1 = New Point(Points(1).x - Points(0).x, _
                         Points(1).y - Points(0).y)
        v2 = New Point(Points(2).x - Points(0).x, _
                         Points(2).y - Points(0).y)
        Return v1.x * v2.y - v1.y * v2.x > 0
    End Function
    ''' <summary>
    ''' Appends to Points without clearing it, so it relies on an empty list, as the constructor
    ''' provides. If either cardinal point is Nothing, it adds nothing.
    ''' </summary>
    Public Sub FillPoints(Optional ByVal mirror As Boolean = False)

        If CardinalPointGlobal Is Nothing Or CardinalPointLocal Is Nothing Then Exit Sub

        With Points
            .Add(New Point(0, 0))
            .Add(New Point(0, h))
            .Add(New Point(t, h))
            .Add(New Point(t, t))
            .Add(New Point(b, t))
            .Add(New Point(b, 0))

            'Right part
            .Add(New Point(t, t + r))
            .Add(New Point(t + r, t))
            .Add(New Point(t, t))
            .Add(New Point(t + r, t + r))
            .Add(New Point(r, r))
            .Add(New Point(r, 0))
            If mirror Then
                For Each p In Points
                    p.x = -p.x
                Next
            End If
            ' Each point is re-expressed with the origin moved to CardinalPointLocal, the frame
            ' rotated by RotationAngleDegrees in radians, and the origin moved by the negated
            ' CardinalPointGlobal, the same chain Rotate uses.
            For i = 1 To Points.Count
                Points(i - 1) = Points(i - 1).TranslateOrigin(CardinalPointLocal.x, CardinalPointLocal.y). _
                    RotateSystem(-RotationAngleDegrees / 180 * PI). _
                    TranslateOrigin(-CardinalPointGlobal.x, -CardinalPointGlobal.y)
            Next

        End With

    End Sub

    ''' <summary>
    ''' Polygons holds the six-sided body and, when r &gt; 0, a fillet polygon. EdgeSegments holds
    ''' only the outline 0-1, 1-2, 2-6, the arc, 7-4, 4-5 and 5-0, so the body's sides 2-3 and 3-4
    ''' are in Segments but are not edges.
    ''' </summary>
    Public Overrides Sub CreateSegmentsAndPolygons()


        ' An empty Points list, as when FillPoints returned early, leaves the previous lists as
        ' they were.
        If Points.Count = 0 Then Exit Sub

        Segments = New List(Of Segment)
        EdgeSegments = New List(Of Segment)
        Polygons = New List(Of Geometry.Polygon)

        Dim ListWithPolygonSegments As New List(Of Segment)
        Dim p As Geometry.Polygon
        'Left part
        Dim l0_1, l1_2, l2_3, l3_4, l4_5, l5_0 As Segment
        p = New Geometry.Polygon
        l0_1 = New Segment(Points(0), Points(1))
        EdgeSegments.Add(l0_1)
        l1_2 = New Segment(Points(1), Points(2))
        EdgeSegments.Add(l1_2)
        l2_3 = New Segment(Points(2), Points(3))
        l3_4 = New Segment(Points(3), Points(4))
        l4_5 = New Segment(Points(4), Points(5))
        EdgeSegments.Add(l4_5)
        l5_0 = New Segment(Points(5), Points(0))
        EdgeSegments.Add(l5_0)
        ListWithPolygonSegments.Add(l0_1)
        ListWithPolygonSegments.Add(l1_2)
        ListWithPolygonSegments.Add(l2_3)
        ListWithPolygonSegments.Add(l3_4)
        ListWithPolygonSegments.Add(l4_5)
        ListWithPolygonSegments.Add(l5_0)
        p.Segments = ListWithPolygonSegments
        p.MaterialIndexProperty = _MaterialIndexProperty
        p.Type = PolygonType.Normal
        Polygons.Add(p)
        Segments.AddRange(ListWithPolygonSegments)
        'Right part
        Dim l6_7, l7_3, l3_6 As Segment
        ' The fillet loop runs 6→7→3→6, or 7→6→3→7 when mirrored. Reversing it keeps the arc's
        ' direction about centre 9 consistent after a reflection, although the variable names then
        ' join other points.
        If r > 0 Then
            ListWithPolygonSegments = New List(Of Segment)
            p = New Geometry.Polygon
            'R 6left, 3low, arc7


            If Me.IsMirror Then
                'arc earlier
                l6_7 = New Segment(Points(7), Points(6), SegmentType.CircleArc, Points(9))
                l7_3 = New Segment(Points(6), Points(3))
                l3_6 = New Segment(Points(3), Points(7))
            Else
                'arc later
                l6_7 = New Segment(Points(6), Points(7), SegmentType.CircleArc, Points(9))
                l7_3 = New Segment(Points(7), Points(3))
                l3_6 = New Segment(Points(3), Points(6))
            End If

            ListWithPolygonSegments.Add(l6_7)
            EdgeSegments.Add(l6_7)
            ListWithPolygonSegments.Add(l7_3)
            ListWithPolygonSegments.Add(l3_6)
            p.Segments = ListWithPolygonSegments
            p.Type = PolygonType.InvertedArc
            p.MaterialIndexProperty = _MaterialIndexProperty
            Polygons.Add(p)
            Segments.AddRange(ListWithPolygonSegments)
        End If

        '2-6
        '7-4
        Dim l2_6, l7_4 As Segment

        ' These link the outer outline to the arc ends. With r = 0, points 6 and 7 equal point 3,
        ' so they become 2-3 and 3-4 and the outline still closes.
        l2_6 = New Segment(Points(2), Points(6))
        l7_4 = New Segment(Points(7), Points(4))
        EdgeSegments.Add(l2_6)
        EdgeSegments.Add(l7_4)
    End Sub

    ''' <summary>
    ''' When r &gt; 0, points lying exactly on the fillet's straight sides 3-6 and 3-7, which run
    ''' through the shape's interior, are accepted explicitly.
    ''' </summary>
    Public Overrides Function PointInside(ByVal p As Geometry.Point) As Boolean
        For Each Pol In Polygons
            If Pol.PointInside(p) Then Return True
        Next

        If r > 0 Then
            Dim l3_6, l7_3 As Segment
            l3_6 = New Segment(Points(3), Points(6))
            l7_3 = New Segment(Points(3), Points(7))
            If l3_6.PointOnSegment(p) Or l7_3.PointOnSegment(p) Then Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' The dimensions are written to the backing fields so that the setters' refill and rebuild do
    ''' not run; points and polygons are built once below.
    ''' </summary>
    Public Sub New(ByVal __h As Double, ByVal __b As Double, ByVal __t As Double, __r As Double,
                   ByVal __CardinalPointGlobal As Geometry.Point, ByVal __CardinalPointLocal As Geometry.Point,
                   ByVal __RotationAngleDegrees As Double, Optional ByVal mirror As Boolean = False)

        _h = __h
        _b = __b
        _t = __t
        _r = __r

        CardinalPointGlobal = __CardinalPointGlobal
        CardinalPointLocal = __CardinalPointLocal
        RotationAngleDegrees = __RotationAngleDegrees

        FillPoints(mirror)
        CreateSegmentsAndPolygons()
    End Sub


    Public Overrides Sub Translate(ByVal dx As Double, ByVal dy As Double)
        For i = 1 To Points.Count
            Points(i - 1) = Points(i - 1).TranslateOrigin(-dx, -dy)
        Next
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Dimensions and points scale together; for example, factor 10 turns h = 2 into 20.
    ''' </summary>
    Public Overrides Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)
        _h *= factor : _b *= factor : _t *= factor : _r *= factor
        ScalePoints(Points, factor)
        CreateSegmentsAndPolygons()
    End Sub

    Public Overrides Sub Rotate(ByVal aboutPoint As Geometry.Point, ByVal angleDegrees As Double)
        Dim angleRad As Double = angleDegrees / 180 * PI
        For i = 1 To Points.Count
            Points(i - 1) = Points(i - 1).TranslateOrigin(aboutPoint.x, aboutPoint.y). _
                RotateSystem(-angleRad). _
                TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        Next
        CreateSegmentsAndPolygons()
    End Sub

    ''' <summary>
    ''' Reflecting every point reverses IsMirror's answer, so the rebuild picks the other arc
    ''' direction.
    ''' </summary>
    Public Overrides Sub Mirror(ByVal aboutAxis As SingleSegment)
        For i = 1 To Points.Count
            Points(i - 1) = Geometry.Tools.MirrorPointAboutAxis(Points(i - 1), aboutAxis.Seg)
        Next
        CreateSegmentsAndPolygons()
    End Sub

    ''' <summary>
    ''' Builds one closed path, 0-1-2-6, the arc, then 7-4-5, in device coordinates, then strokes
    ''' and fills it. Any exception is caught and drawing stops silently.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Drawing.Graphics, ByVal Pen As Drawing.Pen, ByVal Brush As Drawing.Brush)
        Try
            Dim args() As Drawing.PointF = {New Drawing.PointF(0, 0), New Drawing.PointF(0, 0), New Drawing.PointF(0, 0)}
            Dim ArcCentre As Drawing.PointF
            Dim SquareAroundCircle As Drawing.RectangleF
            Dim Radius As Single

            Using GP As New System.Drawing.Drawing2D.GraphicsPath

            Dim GS As System.Drawing.Drawing2D.GraphicsState

            With GP
                Dim pts(9) As Drawing.PointF
                pts(0) = New Drawing.PointF(Me.Points(0).x, Me.Points(0).y)
                pts(1) = New Drawing.PointF(Me.Points(1).x, Me.Points(1).y)
                pts(2) = New Drawing.PointF(Me.Points(2).x, Me.Points(2).y)

                pts(3) = New Drawing.PointF(Me.Points(6).x, Me.Points(6).y)
                pts(4) = New Drawing.PointF(Me.Points(7).x, Me.Points(7).y)

                pts(5) = New Drawing.PointF(Me.Points(4).x, Me.Points(4).y)
                pts(6) = New Drawing.PointF(Me.Points(5).x, Me.Points(5).y)


                g.Transform.TransformPoints(pts)
                'outer edge
                .AddLine(pts(0), pts(1))
                .AddLine(pts(1), pts(2))
                .AddLine(pts(2), pts(3))
                If r > 0 Then
                    ' Radius is the distance from transformed Points(0) to Points(11), which is r
                    ' locally, so it includes scaling: r = 5 under a 2× transform gives 10.
                    ArcCentre = New Drawing.PointF(Me.Points(9).x, Me.Points(9).y)
                    args(0) = New Drawing.PointF(Me.Points(0).x, Me.Points(0).y)
                    args(1) = New Drawing.PointF(ArcCentre.X - r, ArcCentre.Y + r)
                    args(2) = New Drawing.PointF(Me.Points(11).x, Me.Points(11).y)
                    g.Transform.TransformPoints(args)
                    Radius = Math.Sqrt(Math.Pow(args(2).X - args(0).X, 2) + Math.Pow(args(2).Y - args(0).Y, 2))
                    SquareAroundCircle = New Drawing.RectangleF(args(1).X, args(1).Y, 2 * Radius, 2 * Radius)
                    ' GDI+ measures angles clockwise in degrees. Subtracting angle turns the
                    ' quarter arc with the figure, and the mirrored case sweeps the opposite way.
                    If Me.IsMirror Then
                        .AddArc(SquareAroundCircle, -180 - Me.angle, 90)
                    Else
                        .AddArc(SquareAroundCircle, 180 - Me.angle, -90)
                    End If
                End If
                ' GraphicsPath joins the previous end point to pts(4). With r = 0, pts(3) equals
                ' pts(4), so nothing extra is drawn.
                .AddLine(pts(4), pts(5))
                .AddLine(pts(5), pts(6))
                .AddLine(pts(6), pts(0))
            End With
            GP.CloseFigure()


            ' The transform is cleared because the coordinates were already transformed by hand;
            ' Save and Restore keep the caller's transform.
            GS = g.Save()
            g.ResetTransform()
            g.DrawPath(Pen, GP)
            g.FillPath(Brush, GP)
            g.Restore(GS)
            End Using

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The constructor's unmirrored points are replaced by this figure's current points, so earlier
    ''' moves, rotations and mirroring carry over into the rebuilt polygons.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim LP As New LPolygon(Me.h, Me.b, Me.t, Me.r, Me.CardinalPointGlobal.Clone, Me.CardinalPointLocal.Clone, _
                    Me.RotationAngleDegrees)
        With LP
            .MaterialIndexProperty = MaterialIndexProperty
            .Points = New List(Of Point)
            For Each p As Point In Me.Points
                .Points.Add(p)
            Next
            .CreateSegmentsAndPolygons()
            .UserDims = UserDims
            .Name = Name
            .Regulation = Regulation
            .GlobalCardinalPoint = GlobalCardinalPoint
            .CardinalPointIndex = CardinalPointIndex
        End With

        Return LP
    End Function
End Class 'LPolygon
