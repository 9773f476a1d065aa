Imports Geometry

''' <summary>
''' A quarter-circle fillet piece. It is the square of side R cornered at InvertedArcCenter, minus
''' the quarter disc of radius R. All geometry comes from the center, InvertedArcPointA and
''' Direction.
''' </summary>
<Serializable>
Public Class InvertedArcPolygon
    Inherits IFigure

    ''' <summary>
    ''' The central point of the inverted arc
    ''' </summary>
    Private _InvertedArcCenter As Point

    ''' <summary>
    ''' Each setter rebuilds every segment and polygon, so setting several properties rebuilds once
    ''' per assignment.
    ''' </summary>
    Public Property InvertedArcCenter() As Point
        Get
            Return _InvertedArcCenter
        End Get
        Set(ByVal Value As Point)
            _InvertedArcCenter = Value
            CreateSegmentsAndPolygons()
        End Set
    End Property

    ''' <summary>
    ''' The point on the arc which is used to extract the radius of the arc
    ''' </summary>
    Private _InvertedArcPointA As Point

    Public Property InvertedArcPointA() As Point
        Get
            Return _InvertedArcPointA
        End Get
        Set(ByVal Value As Point)
            _InvertedArcPointA = Value
            CreateSegmentsAndPolygons()
        End Set
    End Property

    ''' <summary>
    ''' Clockwise: InvertedArcCenter on the right of InvertedArcPointA
    ''' CounterClockwise: InvertedArcCenter on the Left of InvertedArcPointA
    ''' </summary>
    Public Enum InvertedArcDirection
        Clockwise = 0
        CounterClockwise = 1
    End Enum

    Private _Direction As InvertedArcDirection

    Public Property Direction() As InvertedArcDirection
        Get
            Return _Direction
        End Get
        Set(ByVal Value As InvertedArcDirection)
            _Direction = Value
            CreateSegmentsAndPolygons()
        End Set
    End Property

    ''' <summary>
    ''' The local system has its origin at InvertedArcCenter and its x axis toward
    ''' InvertedArcPointA. Example in local coordinates with R = 5: Clockwise gives P1 (0, -5), P2
    ''' (5, -5), P3 (5, 0). CounterClockwise gives P2 (5, 5) and P3 (0, 5), with P1 taken from
    ''' InvertedArcPointA.
    ''' </summary>
    Public Overrides Sub CreateSegmentsAndPolygons()
        Segments = New List(Of Geometry.Segment)
        EdgeSegments = New List(Of Geometry.Segment)
        Polygons = New List(Of Polygon)

        ' Radius of inverted arc
        Dim R As Double = Tools.DistanceBetweenPoints(InvertedArcCenter, InvertedArcPointA)

        ' Vector which define the rotation angle of the polygon
        Dim vector_angle_X As Double = (InvertedArcPointA.x - InvertedArcCenter.x) / R
        ' R is zero when the two points coincide, and both components are then 0 / 0, which gives
        ' NaN.
        Dim vector_angle_Y As Double = (InvertedArcPointA.y - InvertedArcCenter.y) / R

        ' Angle between Global and Local System in radians
        Dim Teta As Double = Math.PI * Tools.GetAngleInDegrees(vector_angle_Y, vector_angle_X) / 180

        ' Find P1, Global System
        Dim P1 As Point = InvertedArcPointA.Clone()
        If Direction = InvertedArcDirection.Clockwise Then
            P1 = New Point(0, -R)  ' Local System
            P1 = P1.RotateSystem(-Teta)  ' Rotate to Global System
            P1 = P1.TranslateOrigin(-InvertedArcCenter.x, -InvertedArcCenter.y)  ' Translate to Global System
        End If

        P1.RotateSystem(Teta)

        ' Find P2, Global System
        Dim P2 As Point = New Point(R, R)
        ' P2 is the square's corner opposite the center, where the two straight segments meet.
        If Direction = InvertedArcDirection.Clockwise Then P2 = New Point(R, -R)
        P2 = P2.RotateSystem(-Teta) 'Rotate to Global System
        P2 = P2.TranslateOrigin(-InvertedArcCenter.x, -InvertedArcCenter.y)  'Translate to Global System

        ' Find P3, Global System
        Dim P3 As Point = New Point(0, R)  ' Local System
        If Direction = InvertedArcDirection.Clockwise Then P3 = New Point(R, 0)
        P3 = P3.RotateSystem(-Teta)  'Rotate to Global System
        P3 = P3.TranslateOrigin(-InvertedArcCenter.x, -InvertedArcCenter.y)  'Translate to Global System

        ' End Point of Arc other than InvertedArcPointA, which is P3 itself when Clockwise
        If Direction = InvertedArcDirection.Clockwise Then _OtherArcPoint = P1 Else _OtherArcPoint = P3

        'Create Segments
        Dim s3 As New Geometry.Segment(P1, P3, SegmentType.CircleArc, InvertedArcCenter)
        ' Keep this order. Draw reads the arc from Segments(0) and the corner from Segments(2).P1
        ' by index.
        Segments.Add(s3)
        EdgeSegments.Add(s3)
        Dim s2 As New Geometry.Segment(P3, P2, SegmentType.Straight)
        Segments.Add(s2)
        EdgeSegments.Add(s2)
        Dim s1 As New Geometry.Segment(P2, P1, SegmentType.Straight)
        Segments.Add(s1)
        EdgeSegments.Add(s1)

        Dim poly0 As New Polygon
        poly0.Type = PolygonType.InvertedArc
        poly0.Segments = Segments
        poly0.MaterialIndexProperty = _MaterialIndexProperty
        Polygons.Add(poly0)


    End Sub



    Public Overrides Function PointInside(ByVal p As Point) As Boolean
        For Each polygon In Polygons
            If polygon.PointInside(p) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Fields are set directly so the geometry is built once, after all three values are known.
    ''' </summary>
    Public Sub New(ByVal __InvertedArcCenter As Point, ByVal __InvertedArcPointA As Point, ByVal __Direction As InvertedArcDirection)

        _InvertedArcCenter = __InvertedArcCenter
        _InvertedArcPointA = __InvertedArcPointA
        _Direction = __Direction

        ' This function creates the segments and polygons
        CreateSegmentsAndPolygons()
    End Sub

    ''' <summary>
    ''' Only the two defining points move, and everything else is rebuilt from them.
    ''' </summary>
    Public Overrides Sub Translate(ByVal dx As Double, ByVal dy As Double)

        _InvertedArcCenter = _InvertedArcCenter.TranslateOrigin(-dx, -dy)
        _InvertedArcPointA = _InvertedArcPointA.TranslateOrigin(-dx, -dy)

        CreateSegmentsAndPolygons()

    End Sub

    Public Overrides Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)
        _InvertedArcCenter = _InvertedArcCenter.Scale(factor)
        _InvertedArcPointA = _InvertedArcPointA.Scale(factor)
        CreateSegmentsAndPolygons()
    End Sub

    ''' <summary>
    ''' Rotating the axes by -angle about aboutPoint turns each point by +angle.
    ''' </summary>
    Public Overrides Sub Rotate(ByVal aboutPoint As Point, ByVal angleDegrees As Double)

        Dim angle As Double = angleDegrees / 180 * Math.PI

        _InvertedArcCenter = _InvertedArcCenter.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angle).TranslateOrigin(-aboutPoint.x, -aboutPoint.y)
        _InvertedArcPointA = _InvertedArcPointA.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angle).TranslateOrigin(-aboutPoint.x, -aboutPoint.y)

        CreateSegmentsAndPolygons()
    End Sub

    ''' <summary>
    ''' Field the holds the value of the end point of the arc which is not included among segments
    ''' </summary>
    Private _OtherArcPoint As Point = Nothing

    ''' <summary>
    ''' Direction is not changed. The mirrored arc end from the last rebuild becomes the new
    ''' InvertedArcPointA, and every setter and transform refreshes _OtherArcPoint.
    ''' </summary>
    Public Overrides Sub Mirror(ByVal aboutAxis As SingleSegment)

        ' The new center point is contained to _InvertedArcCenter variable
        _InvertedArcCenter = Tools.MirrorPointAboutAxis(_InvertedArcCenter, aboutAxis.Seg)

        ' The new radius point is taken from _OtherArcPoint variable
        _InvertedArcPointA = Tools.MirrorPointAboutAxis(_OtherArcPoint, aboutAxis.Seg)

        CreateSegmentsAndPolygons()

    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal Pen As System.Drawing.Pen, ByVal Brush As System.Drawing.Brush)
        ' Any exception, for example when Polygons is empty, skips drawing without notice.
        Try


            ' These are the center, arc start, arc end, the corner P2, and the top-left of the
            ' circle's bounding square.
            Dim Points(4) As Drawing.PointF
            Points(0) = New Drawing.PointF(Polygons(0).Segments(0).ArcCenter.x, Polygons(0).Segments(0).ArcCenter.y)
            Points(1) = New Drawing.PointF(Polygons(0).Segments(0).P1.x, Polygons(0).Segments(0).P1.y)
            Points(2) = New Drawing.PointF(Polygons(0).Segments(0).P2.x, Polygons(0).Segments(0).P2.y)
            Points(3) = New Drawing.PointF(Polygons(0).Segments(2).P1.x, Polygons(0).Segments(2).P1.y)
            ' The y + R corner and the negated arc angles fit a world-to-device transform that
            ' flips the y axis.
            Points(4) = New Drawing.PointF(Polygons(0).Segments(0).ArcCenter.x - Polygons(0).Segments(0).Radius, Polygons(0).Segments(0).ArcCenter.y + Polygons(0).Segments(0).Radius)

            ' Points go to device pixels because the transform is reset before drawing. The radius
            ' is therefore measured again in pixels from the converted center and arc start.
            g.Transform.TransformPoints(Points)

            Dim Radius As Double = Math.Sqrt((Points(0).X - Points(1).X) ^ 2 + (Points(0).Y - Points(1).Y) ^ 2)

            Dim R1 As New Drawing.RectangleF(Points(4), New Drawing.SizeF(2 * Radius, 2 * Radius))

            Dim path As New Drawing.Drawing2D.GraphicsPath

            path.AddArc(R1, -Polygons(0).Segments(0).theta1, -Polygons(0).Segments(0).TotalAngle)
            path.AddLine(Points(2), Points(3))
            path.AddLine(Points(3), Points(1))

            Dim gs0 As Drawing.Drawing2D.GraphicsState = g.Save()

            ' Reset graphics transform to identity matrix while saving state.
            g.ResetTransform()

            ' Close the curve. It automatically connects the last point to the first.
            path.CloseFigure()
            g.DrawPath(Pen, path)
            g.FillPath(Brush, path)

            ' Restore the graphic state.
            g.Restore(gs0)

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The constructor recomputes _OtherArcPoint and the polygons. MaterialIndexProperty is set
    ''' afterwards by the With initializer.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Return New InvertedArcPolygon(InvertedArcCenter.Clone, InvertedArcPointA.Clone, Direction) With {.MaterialIndexProperty = MaterialIndexProperty}
    End Function

End Class
