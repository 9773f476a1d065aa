' Turns a polyline into a band of given thickness around it and treats that band as one figure.
' CreateSegmentsAndPolygons derives two offset chains from the points and joins them into one
' closed boundary, stored as Segments, EdgeSegments and a single polygon. It keeps the chains in
' segsUp and segsDown for Draw. Pts, Direction and Thickness are public fields with no setter
' logic, so a caller who changes them must run ApplyChanges; the transform methods edit Pts in
' place and rebuild themselves. A polyline whose first and last points are equal is handled as
' closed.
Imports Geometry
Imports Section = Geometry.Section
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
<Serializable()>
Public Class SegmentFromPolyline
    Inherits IFigure
    ''' <summary>
    ''' Which side of the polyline gets the thickness; CreateSegmentsAndPolygons turns it into the
    ''' two offset distances.
    ''' </summary>
    Enum SegmentFromPolylineDirection
        Up
        Center
        Down
    End Enum
    ''' <summary>
    ''' The constructor keeps the list it is given rather than copying it, so Translate, Scale,
    ''' Rotate and Mirror change the caller's list as well.
    ''' </summary>
    Public Pts As BindingList(Of Point)

    Public Direction As SegmentFromPolylineDirection = SegmentFromPolylineDirection.Center
    Public Thickness As Double = 0.02
    Private _isClosed As Boolean
    Public ReadOnly Property isClosed As Boolean
        Get
            Return _isClosed
        End Get
    End Property
    ''' <summary>
    ''' Counts entries equal to p by Equals; for a closed polyline the start point counts twice.
    ''' </summary>
    Public Function GetNumberOfPointsEqualTo(p As Point) As Integer
        Dim CountPointsEqualtoTheGivenOne As Integer = 0
        For i As Integer = 1 To Pts.Count
            If Pts(i - 1).Equals(p) Then CountPointsEqualtoTheGivenOne += 1
        Next
        Return CountPointsEqualtoTheGivenOne
    End Function
    ''' <summary>
    ''' Entry point for callers that changed Pts, Direction or Thickness directly.
    ''' </summary>
    Public Sub ApplyChanges()
        'Calculate segments
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' The two offset chains from the last rebuild, kept so Draw can use them without recomputing.
    ''' </summary>
    Private segsUp As New List(Of Segment)
    Private segsDown As New List(Of Segment)
    ''' <summary>
    ''' Builds the band boundary as one loop: the up chain forwards, a connector at the far end, the
    ''' down chain backwards, and a connector back at the start. With fewer than two points the
    ''' lists stay empty and no polygon is made.
    ''' </summary>
    Public Overrides Sub CreateSegmentsAndPolygons()
        Segments = New List(Of Segment)
        EdgeSegments = New List(Of Segment)
        Polygons = New List(Of Polygon)

        _isClosed = False
        If Pts IsNot Nothing Then
            If Pts.Count > 1 Then
                _isClosed = Pts(0).Equals(Pts(Pts.Count - 1))
            End If
        End If
        If Pts.Count > 1 Then
            Dim dUp As Double, dDown As Double
            ' Up puts the whole thickness on the down offset, Down puts it on the up offset, and
            ' Center splits it. Example: Thickness 0.02 with Center gives 0.01 on each side.
            If Direction = SegmentFromPolylineDirection.Up Then
                dUp = 0.0#
                dDown = Thickness
            ElseIf Direction = SegmentFromPolylineDirection.Center Then
                dUp = Thickness / 2.0#
                dDown = Thickness / 2.0#
            Else
                dUp = Thickness
                dDown = 0.0#
            End If
            CreatePolygonFromItsCentroidLine(Pts, dUp, dDown, segsUp, segsDown)

            ' The array's upper bound equals the segment count, so n chain segments give n+1
            ' points: each segment's start plus the last segment's end. Example: three segments
            ' give four points. If a chain is empty the array holds one Nothing, which the later
            ' checks skip.
            Dim PtsUp(segsUp.Count) As Point
            Dim ind As Integer = 0
            For Each Seg As Segment In segsUp
                PtsUp(ind) = Seg.P1.Clone
                ind += 1
                If ind = segsUp.Count Then
                    PtsUp(ind) = Seg.P2.Clone
                End If

            Next

            Dim PtsDown(segsDown.Count) As Point
            ind = 0
            For Each Seg As Segment In segsDown
                PtsDown(ind) = Seg.P1.Clone
                ind += 1
                If ind = segsDown.Count Then
                    PtsDown(ind) = Seg.P2.Clone
                End If

            Next

            For i As Integer = 2 To PtsUp.GetLength(0)
                If PtsUp(i - 2) IsNot Nothing And PtsUp(i - 1) IsNot Nothing Then
                    Segments.Add(New Segment(PtsUp(i - 2), PtsUp(i - 1), SegmentType.Straight, Nothing))
                    EdgeSegments.Add(New Segment(PtsUp(i - 2), PtsUp(i - 1), SegmentType.Straight, Nothing))
                End If
            Next
            ' For a closed polyline, the connector between the first up and first down points is
            ' added here and again at the end in the opposite direction, and is left out of
            ' EdgeSegments. The ring is therefore one loop with a zero-width seam that is not
            ' reported as an edge.
            If _isClosed Then
                If PtsUp(0) IsNot Nothing And PtsDown(0) IsNot Nothing Then
                    Segments.Add(New Segment(PtsUp(0), PtsDown(0), SegmentType.Straight, Nothing))
                End If
            Else
                ' An open band gets real end caps, which do count as edges.
                If PtsUp(PtsUp.GetLength(0) - 1) IsNot Nothing And PtsDown(PtsDown.GetLength(0) - 1) IsNot Nothing Then
                    Segments.Add(New Segment(PtsUp(PtsUp.GetLength(0) - 1), PtsDown(PtsDown.GetLength(0) - 1), SegmentType.Straight, Nothing))
                    EdgeSegments.Add(New Segment(PtsUp(PtsUp.GetLength(0) - 1), PtsDown(PtsDown.GetLength(0) - 1), SegmentType.Straight, Nothing))
                End If
            End If
            For i As Integer = PtsDown.GetLength(0) To 2 Step -1
                If PtsDown(i - 1) IsNot Nothing And PtsDown(i - 2) IsNot Nothing Then
                    Segments.Add(New Segment(PtsDown(i - 1), PtsDown(i - 2), SegmentType.Straight, Nothing))
                    EdgeSegments.Add(New Segment(PtsDown(i - 1), PtsDown(i - 2), SegmentType.Straight, Nothing))
                End If
            Next
            If _isClosed Then
                If PtsDown(0) IsNot Nothing And PtsUp(0) IsNot Nothing Then
                    Segments.Add(New Segment(PtsDown(0), PtsUp(0), SegmentType.Straight, Nothing))
                End If
            Else
                If PtsDown(0) IsNot Nothing And PtsUp(0) IsNot Nothing Then
                    Segments.Add(New Segment(PtsDown(0), PtsUp(0), SegmentType.Straight, Nothing))
                    EdgeSegments.Add(New Segment(PtsDown(0), PtsUp(0), SegmentType.Straight, Nothing))
                End If
            End If
            ' The polygon takes the whole loop, seam segments included.
            Dim Poly As New Polygon(Segments, MaterialIndexProperty, PolygonType.Normal)
            Polygons.Add(Poly)

        End If
    End Sub

    ''' <summary>
    ''' True only if p is inside every polygon; with no polygons, as happens for fewer than two
    ''' points, it returns True.
    ''' </summary>
    Public Overrides Function PointInside(p As Point) As Boolean
        Dim RetVal As Boolean = True
        For Each Poly As Polygon In Polygons
            If Not Poly.PointInside(p) Then RetVal = False

        Next
        Return RetVal
    End Function
    ''' <summary>
    ''' Tests every ordered pair of different boundary segments for a crossing and keeps points that
    ''' are not an end point of either segment, so ordinary joints between neighbours are not
    ''' reported. Each pair is tested in both orders, so a crossing can appear twice, and duplicates
    ''' are not removed. The second crossing point is also dropped if it is a vertex of the first
    ''' polygon.
    ''' </summary>
    Public Function GetIntersectionsBetweenSegments() As List(Of Point)
        Dim Pts As New List(Of Point)
        Dim k As Integer = 0
        Dim l As Integer = 0
        For Each Seg1 As Segment In Segments
            l = 0
            For Each Seg2 As Segment In Segments
                If Not Seg1.Equals(Seg2) Then
                    Dim PCross1 As Point
                    Dim PCross2 As Point
                    Dim IsParallel As Boolean
                    Dim IsInside As Boolean
                    If SegmentLineIntersection(Seg1, Seg2, PCross1, PCross2, IsParallel, True, True, False, IsInside) And Not IsParallel Then
                        If PCross1 IsNot Nothing Then
                            If Not (PCross1.Equals(Seg1.P1) Or PCross1.Equals(Seg1.P2) Or PCross1.Equals(Seg2.P1) Or PCross1.Equals(Seg2.P2)) Then
                                Pts.Add(PCross1)
                            End If
                        End If

                        If PCross2 IsNot Nothing And Not Polygons(0).GetPoints.Contains(PCross2) Then
                            If Not (PCross2.Equals(Seg1.P1) Or PCross2.Equals(Seg1.P2) Or PCross2.Equals(Seg2.P1) Or PCross2.Equals(Seg2.P2)) Then
                                Pts.Add(PCross2)
                            End If
                        End If

                    End If
                End If
                l += 1
            Next
            k += 1
        Next

        Return Pts
    End Function
    ''' <summary>
    ''' Built with the default Thickness; a different thickness set afterwards needs ApplyChanges.
    ''' </summary>
    Public Sub New(__Pts As BindingList(Of Point), __Direction As SegmentFromPolylineDirection)
        Pts = __Pts
        Direction = __Direction
        'Calculate segments
        CreateSegmentsAndPolygons()

    End Sub
    Public Overrides Sub Translate(dx As Double, dy As Double)
        For i As Integer = 1 To Pts.Count
            Pts(i - 1) = Pts(i - 1).TranslateOrigin(-dx, -dy)
        Next
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Thickness is scaled with the points so the band keeps its proportions.
    ''' </summary>
    Public Overrides Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)
        For i As Integer = 1 To Pts.Count
            Pts(i - 1) = Pts(i - 1).Scale(factor)
        Next
        Thickness *= factor
        CreateSegmentsAndPolygons()
    End Sub

    ''' <summary>
    ''' Degrees to radians, then each point is shifted into a frame centred on aboutPoint, passed
    ''' through RotateSystem(-a) and shifted back.
    ''' </summary>
    Public Overrides Sub Rotate(aboutPoint As Point, angleDegrees As Double)
        Dim a As Double = angleDegrees / 180.0# * Math.PI
        For i As Integer = 1 To Pts.Count
            Pts(i - 1) = Pts(i - 1).TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-a).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        Next
        CreateSegmentsAndPolygons()
    End Sub

    Public Overrides Sub Mirror(aboutAxis As SingleSegment)
        For i As Integer = 1 To Pts.Count
            Pts(i - 1) = MirrorPointAboutAxis(Pts(i - 1), aboutAxis.Seg)
        Next
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Draws from the cached chains and Pts, not from Segments.
    ''' </summary>
    Public Overrides Sub Draw(g As Graphics, Pen As Pen, Brush As Brush)

        ' Any exception while drawing ends the method without drawing the rest.
        Try
            If segsUp.Count = 0 Then Exit Sub
            Dim k As Integer = 0
            Dim PtsUpF(segsUp.Count) As PointF
            k = 0
            For Each Seg As Segment In segsUp
                PtsUpF(k) = New PointF(Seg.P1.x, Seg.P1.y)
                k += 1
                If k = segsUp.Count Then
                    PtsUpF(k) = New PointF(Seg.P2.x, Seg.P2.y)
                End If
            Next

            Dim PtsDownF(segsDown.Count) As PointF
            k = 0
            For Each Seg As Segment In segsDown
                PtsDownF(k) = New PointF(Seg.P1.x, Seg.P1.y)
                k += 1
                If k = segsDown.Count Then
                    PtsDownF(k) = New PointF(Seg.P2.x, Seg.P2.y)
                End If
            Next

            Dim PtsF(Pts.Count - 1) As PointF
            k = 0
            For Each Pt As Point In Pts
                PtsF(k) = New PointF(Pt.x, Pt.y)
                k += 1
            Next

            ' Points are mapped to device coordinates by hand and the transform is reset, so pen
            ' width and dash pattern are in pixels rather than scaled with the world transform;
            ' Save and Restore put the transform back.
            g.Transform.TransformPoints(PtsUpF)
            g.Transform.TransformPoints(PtsDownF)
            g.Transform.TransformPoints(PtsF)

            Dim gsave As System.Drawing.Drawing2D.GraphicsState
            ' Save graphics settings.
            gsave = g.Save()
            g.ResetTransform()
            Dim path As New GraphicsPath()
            Dim pathPoly As New GraphicsPath()

            ' path collects the outline in loop order for the fill: up chain, far-end connector,
            ' down chain backwards and, for an open band, the start connector. pathPoly is the
            ' original polyline, drawn dashed in blue on top.
            For i As Integer = 2 To PtsUpF.GetLength(0)
                g.DrawLine(Pen, PtsUpF(i - 2), PtsUpF(i - 1))
                path.AddLine(PtsUpF(i - 2), PtsUpF(i - 1))
            Next
            path.AddLine(PtsUpF(PtsUpF.GetLength(0) - 1), PtsDownF(PtsDownF.GetLength(0) - 1))

            For i As Integer = 1 To PtsF.GetLength(0) - 1
                pathPoly.AddLine(PtsF(i - 1), PtsF(i))
            Next
            For i As Integer = PtsDownF.GetLength(0) To 2 Step -1
                g.DrawLine(Pen, PtsDownF(i - 1), PtsDownF(i - 2))
                path.AddLine(PtsDownF(i - 1), PtsDownF(i - 2))
            Next
            ' A closed band draws no cap lines; an open one draws both.
            If _isClosed Then
                pathPoly.AddLine(PtsF(PtsF.GetLength(0) - 1), PtsF(0))
            Else
                g.DrawLine(Pen, PtsUpF(0), PtsDownF(0))
                g.DrawLine(Pen, PtsUpF(PtsUpF.GetLength(0) - 1), PtsDownF(PtsDownF.GetLength(0) - 1))
                path.AddLine(PtsDownF(0), PtsUpF(0))
            End If
            g.FillPath(Brush, path)
            Dim MyPen As New Pen(Color.Blue, 2)
            MyPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            g.DrawPath(MyPen, pathPoly)
            g.Restore(gsave)
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Copies each point into a new list so the clone's Pts is separate. Thickness is set through
    ''' the initializer after the constructor has already built the geometry with the default, so
    ''' the explicit rebuild applies the copied thickness.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim ClonePts As New BindingList(Of Point)
        With ClonePts
            For Each Pt As Point In Pts
                .Add(Pt.Clone)
            Next
        End With
        Dim clonedPolyline As New SegmentFromPolyline(ClonePts, Direction) With {
            .MaterialIndexProperty = MaterialIndexProperty,
            .Thickness = Thickness
            }
        clonedPolyline.CreateSegmentsAndPolygons()
        clonedPolyline._isClosed = _isClosed
        Return clonedPolyline
    End Function


End Class
