' Helpers for the section drawing control. They collect arc centres and mark them with dots, and
' they draw concrete cover help lines while rebuilding SnapPointsReinforcementHelpLines, the point
' list used for snapping. They also draw curvilinear polygons as hatched paths, draw markers of
' fixed pixel size at world points, compute an arc end point, find where figure edges cross, and
' format bound numbers for text boxes. DrawReinforcementHelpLines and
' IntersectionCheckBetweenPolygons each clear and refill a shared list (snap points,
' coincidentFigures) on every call, so those lists only reflect the latest call.
Imports Geometry
Imports GeometricEntities
Imports Section
Imports Parameters
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Partial Public Class Control
    Inherits System.Windows.Forms.UserControl

#Region "Fields"

#End Region

#Region "Methods and Functions"
    ''' <summary>
    ''' Walks the figures and picks at most one centre per figure by its type; figures of any other
    ''' type add nothing, and duplicates are not removed.
    ''' </summary>
    Private Function FindAllArcCenters(ByVal Pols As List(Of IFigure)) As List(Of Point)
        Dim ArcCenters As New List(Of Point)
        For Each fig In Pols
            If TypeOf fig Is Circle Then
                Dim crl = CType(fig, Circle)
                ' Reinforcement circles are skipped, so bars do not get a centre dot.
                If Not crl.IsReinforcement Then
                    ArcCenters.Add(crl.Center)
                End If
            ElseIf TypeOf fig Is CHSPolygon Then
                ' A CHSPolygon takes the arc centre of its first edge segment, so it must have at
                ' least one edge segment.
                Dim chs = CType(fig, CHSPolygon)
                ArcCenters.Add(chs.EdgeSegments(0).ArcCenter)
            ElseIf TypeOf fig Is ArcPolygon Then
                Dim arc = CType(fig, ArcPolygon)
                ' An ArcPolygon contributes a centre only when its two end points coincide (a full
                ' circle).
                If arc.Point1.Equals(arc.Point2) Then
                    ArcCenters.Add(arc.PointCenter)
                End If
            ElseIf TypeOf fig Is DoubleArcPolygon Then
                Dim arc = CType(fig, DoubleArcPolygon)
                ArcCenters.Add(arc.DoubleArcCenter)
            ElseIf TypeOf fig Is InvertedArcPolygon Then
                Dim arc = CType(fig, InvertedArcPolygon)
                ArcCenters.Add(arc.InvertedArcCenter)
            ElseIf TypeOf fig Is PointPolygon Then
                ' Only inscribed point polygons have a centre worth marking; other point polygon
                ' types add nothing.
                If CType(fig, PointPolygon).Type = PointPolygon.PointPolygonType.Inscribed Then
                    ArcCenters.Add(CType(fig, PointPolygon).CenterPoint)
                End If
            End If
        Next
        Return ArcCenters
    End Function
    ''' <summary>
    ''' Draws a small filled dot in ArcDotsColor at each centre that FindAllArcCenters returns. The
    ''' pen and brush are created and disposed once per dot.
    ''' </summary>
    Private Sub DrawDotsAtArcCenters(ByVal g As Graphics, ByVal Pols As List(Of IFigure))
        Dim PointsToCheck As List(Of Point) = Me.FindAllArcCenters(Pols)
        For Each pc In PointsToCheck
            Using dotPen As New Pen(Me.ArcDotsColor, 1.0F), dotBrush As New SolidBrush(Me.ArcDotsColor)
                ' Radius 2 pixels, point given in world coordinates, filled with the brush, so the
                ' dot keeps the same screen size at any zoom.
                Me.DrawCircleAroundPoint(g, pc, dotPen, 2, True, True, dotBrush)
            End Using
        Next
    End Sub
    ''' <summary>
    ''' For each figure with concrete material, finds points lying at the cover distance inside its
    ''' outline and draws dotted markers there. Those points become the new snap points for placing
    ''' reinforcement. If an exception is thrown, the loop stops and the snap list keeps only the
    ''' points gathered before that figure.
    ''' </summary>
    Private Sub DrawReinforcementHelpLines(ByVal g As Graphics)
        Try
            'Clear the list and recreate it

            SnapPointsReinforcementHelpLines.Clear()
            ' Cover distance in world units; each offset edge and each circle marker is shifted by
            ' this amount.
            Dim point_cover As Double = VO.ReinforcementHelpLinesCover
            Using HelpCrossPen As New Pen(ReinforcementHelpLinesColor, 1)
            ' One dotted pen is shared by every marker of every figure and is disposed at the End
            ' Using below.
            HelpCrossPen.DashStyle = Drawing2D.DashStyle.Dot
            For Each fig In Section.GeometricData.Figures
                Dim SnapPoints As New List(Of Point)
                ' Only figures with a material index other than -1 and a Concrete material get
                ' help lines. AndAlso keeps -1 from being used as a list index.
                If fig.MaterialIndexProperty <> -1 AndAlso Me.Section.ParametersData.Materials.GetAllMaterials.Item(fig.MaterialIndexProperty).Type = MaterialBaseClass.MaterialType.Concrete Then
                    If TypeOf fig Is PointPolygon Then
                        Dim a As PointPolygon = CType(fig, PointPolygon)
                        Dim EdgetoDraw As Geometry.Segment
                        Dim seg_temp1, seg_temp2 As Geometry.Segment
                        ' The sign of the offset follows the winding of the stored points. When
                        ' the second stored point equals the second point of the counter-clockwise
                        ' listing, the stored order is counter-clockwise and the sign turns
                        ' positive. This keeps the parallel edges on the same side of the outline
                        ' for both windings.
                        Dim Move As Double = -point_cover
                        If a.Polygons(0).GetPoints.Item(1).Equals(a.Polygons(0).GetPointsCounterClockwise.Item(1)) Then
                            Move = Move * (-1)
                        End If
                        ' Offsets each pair of neighbouring edges and intersects them to get one
                        ' corner of the offset outline. For n edges this gives n-1 corners, and
                        ' the closing corner is added after the loop. Example: a rectangle with 4
                        ' edges gives corners for i = 0, 1, 2, plus the closing one, so 4 in
                        ' total. At least two edges are needed.
                        For i As Integer = 0 To a.EdgeSegments.Count - 2
                            seg_temp1 = Geometry.Tools.FindParallelSegmentAtDistance(a.EdgeSegments(i), Move)
                            seg_temp2 = Geometry.Tools.FindParallelSegmentAtDistance(a.EdgeSegments(i + 1), Move)
                            ' The first offset edge is kept so that the corner between the last
                            ' and the first edge can be found once the loop ends.
                            If i = 0 Then
                                EdgetoDraw = seg_temp1
                            End If
                            Dim Point_temp1, Point_temp2 As Point
                            Dim BoolResult1, BoolResult2 As Boolean
                            Geometry.Tools.SegmentLineIntersection(seg_temp1, seg_temp2, Point_temp1, Point_temp2, BoolResult1, False, False, False, BoolResult2)
                            ' When BoolResult1 is set, the computed intersection point is not
                            ' used. The corner is taken from the offset edges' end points instead:
                            ' seg_temp1.P1 if it equals seg_temp2.P2, otherwise seg_temp1.P2.
                            If BoolResult1 Then
                                If seg_temp1.P1.Equals(seg_temp2.P2) Then
                                    SnapPoints.Add(seg_temp1.P1)
                                Else
                                    SnapPoints.Add(seg_temp1.P2)
                                End If
                            Else
                                SnapPoints.Add(Point_temp1)
                            End If
                        Next
                        Dim p_temp1, p_temp2 As Point
                        Dim BoolResult3, BoolResult4 As Boolean
                        ' seg_temp2 still holds the last offset edge from the final iteration, so
                        ' this intersection closes the outline back to the first edge.
                        Geometry.Tools.SegmentLineIntersection(seg_temp2, EdgetoDraw, p_temp1, p_temp2, BoolResult3, False, False, False, BoolResult4)
                        SnapPoints.Add(p_temp1)
                        '########## Draw the points on the screen
                        'find the value to move the points when printed on the screen
                        Dim moveOnScreen As Double = Me.PixelsToWorldHorizontal(Me.Parameters.ReinforcementHelpLinesLengthPixels)
                        ' For each side of the offset outline, including the side from the last
                        ' point back to the first, two short strokes are drawn along the side. One
                        ' stroke is centred on its start and one on its end, with positions given
                        ' as fractions of the side's length. Example: side length 200,
                        ' moveOnScreen 10 gives fac1 -0.05, fac2 0.05, fac3 0.95, fac4 1.05, so
                        ' each stroke reaches 10 units either side of a corner. Together with the
                        ' neighbouring side's stroke, this draws a cross at every corner.
                        For i As Integer = 0 To SnapPoints.Count - 1
                            Dim seg As Segment
                            If i = SnapPoints.Count - 1 Then
                                seg = New Segment(SnapPoints.Item(i), SnapPoints.Item(0))
                            Else
                                seg = New Segment(SnapPoints.Item(i), SnapPoints.Item(i + 1))
                            End If
                            Dim length As Double = Math.Sqrt((seg.Dx) ^ 2 + (seg.Dy) ^ 2)
                            ' Two equal neighbouring snap points give a length of zero, so these
                            ' fractions are not finite for that side.
                            Dim fac1 As Double = -moveOnScreen / length
                            Dim fac2 As Double = moveOnScreen / length
                            Dim fac3 As Double = 1 - fac2
                            Dim fac4 As Double = 1 + fac2
                            Dim p1 = seg.GetPointRelativeToLength(fac1)
                            Dim p2 = seg.GetPointRelativeToLength(fac2)
                            Dim p3 = seg.GetPointRelativeToLength(fac3)
                            Dim p4 = seg.GetPointRelativeToLength(fac4)
                            Dim newfig As New SingleSegment(New Segment(p1, p2))
                            Dim newfig2 As New SingleSegment(New Segment(p3, p4))
                            newfig.Draw(g, HelpCrossPen)
                            newfig2.Draw(g, HelpCrossPen)
                        Next
                    ElseIf TypeOf fig Is SegmentFromPolyline Then
                        ' A polyline figure is rebuilt as a closed point polygon from clones of
                        ' each edge's start point plus the last edge's end point. This lets the
                        ' same offset-and-intersect steps below apply to it.
                        Dim a As SegmentFromPolyline = CType(fig, SegmentFromPolyline)
                        Dim EdgetoDraw As Geometry.Segment
                        Dim seg_temp1, seg_temp2 As Geometry.Segment
                        Dim Poly As BindingList(Of Point) = New BindingList(Of Point)
                        For Each element As Segment In a.EdgeSegments
                            Poly.Add(element.P1.Clone)
                        Next
                        Poly.Add(a.EdgeSegments(a.EdgeSegments.Count - 1).P2.Clone)
                        Dim tempP As PointPolygon = New PointPolygon(Poly, PointPolygon.PointPolygonType.Polygon)
                        Dim Move As Double = -point_cover
                        ' Here the winding test compares the first points of the two listings
                        ' rather than the second.
                        If tempP.Polygons(0).GetPoints.Item(0).Equals(tempP.Polygons(0).GetPointsCounterClockwise.Item(0)) Then
                            Move = Move * (-1)
                        End If
                        ' Same corner finding as for point polygons, run on the edges of the
                        ' rebuilt polygon.
                        For i As Integer = 0 To tempP.EdgeSegments.Count - 2
                            seg_temp1 = Tools.FindParallelSegmentAtDistance(tempP.EdgeSegments(i), Move)
                            seg_temp2 = Tools.FindParallelSegmentAtDistance(tempP.EdgeSegments(i + 1), Move)
                            If i = 0 Then
                                EdgetoDraw = seg_temp1
                            End If
                            Dim Point_temp1, Point_temp2 As Point
                            Dim BoolResult1, BoolResult2 As Boolean
                            Geometry.Tools.SegmentLineIntersection(seg_temp1, seg_temp2, Point_temp1, Point_temp2, BoolResult1, False, False, False, BoolResult2)
                            If BoolResult1 Then
                                If seg_temp1.P1.Equals(seg_temp2.P2) Then
                                    SnapPoints.Add(seg_temp1.P1)
                                Else
                                    SnapPoints.Add(seg_temp1.P2)
                                End If
                            Else
                                SnapPoints.Add(Point_temp1)
                            End If
                        Next
                        Dim p_temp1, p_temp2 As Point
                        Dim BoolResult3, BoolResult4 As Boolean
                        Geometry.Tools.SegmentLineIntersection(seg_temp2, EdgetoDraw, p_temp1, p_temp2, BoolResult3, False, False, False, BoolResult4)
                        SnapPoints.Add(p_temp1)
                        '########## Draw the points on the screen
                        'find the value to move the points when printed on the screen
                        Dim moveOnScreen As Double = Me.PixelsToWorldHorizontal(Me.Parameters.ReinforcementHelpLinesLengthPixels)
                        ' Same corner crosses as above, one pair of strokes per side of the offset
                        ' outline.
                        For i As Integer = 0 To SnapPoints.Count - 1
                            Dim seg As Segment
                            If i = SnapPoints.Count - 1 Then
                                seg = New Segment(SnapPoints.Item(i), SnapPoints.Item(0))
                            Else
                                seg = New Segment(SnapPoints.Item(i), SnapPoints.Item(i + 1))
                            End If
                            Dim length As Double = Math.Sqrt((seg.Dx) ^ 2 + (seg.Dy) ^ 2)
                            Dim fac1 As Double = -moveOnScreen / length
                            Dim fac2 As Double = moveOnScreen / length
                            Dim fac3 As Double = 1 - fac2
                            Dim fac4 As Double = 1 + fac2
                            Dim p1 = seg.GetPointRelativeToLength(fac1)
                            Dim p2 = seg.GetPointRelativeToLength(fac2)
                            Dim p3 = seg.GetPointRelativeToLength(fac3)
                            Dim p4 = seg.GetPointRelativeToLength(fac4)
                            Dim newfig As New SingleSegment(New Segment(p1, p2))
                            Dim newfig2 As New SingleSegment(New Segment(p3, p4))
                            newfig.Draw(g, HelpCrossPen)
                            newfig2.Draw(g, HelpCrossPen)
                        Next
                    ElseIf TypeOf fig Is Circle Then
                        Dim a As Circle = CType(fig, Circle)
                        ' A concrete circle that is not a bar gets its centre plus four points on
                        ' the axes, each at cover distance inside the rim, and each is marked with
                        ' a 3-pixel circle. Example: centre (0,0), diameter 40, cover 5 gives
                        ' (15,0), (0,15), (-15,0) and (0,-15).
                        If Not a.IsReinforcement Then
                            SnapPoints.Add(a.Center)
                            Me.DrawCircleAroundPoint(g, a.Center, HelpCrossPen, 3)
                            Dim p_temp1 As New Point(a.Center.x + a.Diameter / 2 - point_cover, a.Center.y)
                            SnapPoints.Add(p_temp1)
                            Me.DrawCircleAroundPoint(g, p_temp1, HelpCrossPen, 3)
                            Dim p_temp2 As New Point(a.Center.x, a.Center.y + a.Diameter / 2 - point_cover)
                            SnapPoints.Add(p_temp2)
                            Me.DrawCircleAroundPoint(g, p_temp2, HelpCrossPen, 3)
                            Dim p_temp3 As New Point(a.Center.x - a.Diameter / 2 + point_cover, a.Center.y)
                            SnapPoints.Add(p_temp3)
                            Me.DrawCircleAroundPoint(g, p_temp3, HelpCrossPen, 3)
                            Dim p_temp4 As New Point(a.Center.x, a.Center.y - a.Diameter / 2 + point_cover)
                            SnapPoints.Add(p_temp4)
                            Me.DrawCircleAroundPoint(g, p_temp4, HelpCrossPen, 3)
                        End If
                    ElseIf TypeOf fig Is DoubleArcPolygon Then
                        Dim a As DoubleArcPolygon = CType(fig, DoubleArcPolygon)
                        ' Only a double-arc polygon whose points A and B coincide gets markers.
                        ' Its diameter is twice the larger distance from the centre to A or C; for
                        ' example, distances 10 and 12 give a diameter of 24, so the markers sit
                        ' at 12 minus cover from the centre.
                        If a.DoubleArcPointA.Equals(a.DoubleArcPointB) Then
                            SnapPoints.Add(a.DoubleArcCenter)
                            Me.DrawCircleAroundPoint(g, a.DoubleArcCenter, HelpCrossPen, 3)
                            Dim point_diameter As Double = 2 * Math.Max(Tools.DistanceBetweenPoints(a.DoubleArcCenter, a.DoubleArcPointA), Tools.DistanceBetweenPoints(a.DoubleArcCenter, a.DoubleArcPointC))
                            Dim p_temp1 As New Point(a.DoubleArcCenter.x + point_diameter / 2 - point_cover, a.DoubleArcCenter.y)
                            SnapPoints.Add(p_temp1)
                            Me.DrawCircleAroundPoint(g, p_temp1, HelpCrossPen, 3)
                            Dim p_temp2 As New Point(a.DoubleArcCenter.x, a.DoubleArcCenter.y + point_diameter / 2 - point_cover)
                            SnapPoints.Add(p_temp2)
                            Me.DrawCircleAroundPoint(g, p_temp2, HelpCrossPen, 3)
                            Dim p_temp3 As New Point(a.DoubleArcCenter.x - point_diameter / 2 + point_cover, a.DoubleArcCenter.y)
                            SnapPoints.Add(p_temp3)
                            Me.DrawCircleAroundPoint(g, p_temp3, HelpCrossPen, 3)
                            Dim p_temp4 As New Point(a.DoubleArcCenter.x, a.DoubleArcCenter.y - point_diameter / 2 + point_cover)
                            SnapPoints.Add(p_temp4)
                            Me.DrawCircleAroundPoint(g, p_temp4, HelpCrossPen, 3)
                        End If
                    End If
                    ' Snap points are added per figure, so figures that are not concrete, or are
                    ' of types with no branch here, add no snap points.
                    Me.SnapPointsReinforcementHelpLines.AddRange(SnapPoints)
                End If
            Next
            End Using
        Catch ex As Exception
            Dim tempBreak As Int16 = 0
        End Try
    End Sub
    Private Sub DrawCLPolygons(ByVal g As Graphics, ByVal CLPols As List(Of CurviLinearPolygon))
        Dim arrow As AdjustableArrowCap
        arrow = New AdjustableArrowCap(16, 16)
        Dim pen1 As New Pen(Brushes.Black, 4) With {
            .CustomEndCap = arrow
                        }
        For Each a In CLPols
            Dim graphicsPath1 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
            Dim pt(3) As PointF
            ' The rotation angle is zero.
            Dim angle_torad As Double = 0 * Math.PI / 180
            Dim point1_temp As Point = a.Point1.RotateSystem(angle_torad)
            Dim point2_temp As Point = a.Point2.RotateSystem(angle_torad)
            Dim point3_temp As Point = a.Point3.RotateSystem(angle_torad)
            Dim point4_temp As Point = a.Point4.RotateSystem(angle_torad)
            Dim arc_center1_temp As Point = Nothing
            If a.RightSideCurved Then
                arc_center1_temp = a.RightArcCenter.RotateSystem(angle_torad)
            End If
            Dim arc_center2_temp As Point = Nothing
            If a.LeftSideCurved Then
                arc_center2_temp = a.LeftArcCenter.RotateSystem(angle_torad)
            End If
            ' A temporary copy of the polygon, used to read RightSegment and LeftSegment, whose
            ' theta1 and TotalAngle become the start and sweep angles of the arcs.
            Dim fig As New CurviLinearPolygon With {
                .Point1 = point1_temp.Clone,
                .Point2 = point2_temp.Clone,
                .Point3 = point3_temp.Clone,
                .Point4 = point4_temp.Clone
            }
            With fig
                .MaterialIndex = a.MaterialIndex
                .MaterialSegmentIndex = a.MaterialSegmentIndex
                .IsBackground = a.IsBackground
                ' Arc centres are copied only for curved sides; on straight sides they stay
                ' Nothing.
                If arc_center2_temp IsNot Nothing Then .LeftArcCenter = arc_center2_temp.Clone
                If arc_center1_temp IsNot Nothing Then .RightArcCenter = arc_center1_temp.Clone
                .D5 = a.D5
                .D6 = a.D6
                .LeftSideCurved = a.LeftSideCurved
                .RightSideCurved = a.RightSideCurved
            End With

            pt(0) = New PointF(point1_temp.x, point1_temp.y)
            pt(1) = New PointF(point2_temp.x, point2_temp.y)
            pt(2) = New PointF(point3_temp.x, point3_temp.y)
            pt(3) = New PointF(point4_temp.x, point4_temp.y)

            graphicsPath1.AddLine(pt(0), pt(1))
            If a.RightSideCurved Then
                Dim pt_center_of_arc As New PointF(arc_center1_temp.x, arc_center1_temp.y)
                ' The right arc's radius is the distance from its centre to point 2, where the
                ' right side starts. AddArc needs the circle's bounding square, which is placed
                ' with its corner at centre minus radius.
                Dim radius1 As Double = Tools.DistanceBetweenPoints(arc_center1_temp, point2_temp)
                Dim rect_arc_draw As New RectangleF(arc_center1_temp.x - radius1, arc_center1_temp.y - radius1, 2 * radius1, 2 * radius1)
                graphicsPath1.AddArc(rect_arc_draw, fig.RightSegment.theta1, fig.RightSegment.TotalAngle)
            Else
                graphicsPath1.AddLine(pt(1), pt(2))
            End If
            graphicsPath1.AddLine(pt(2), pt(3))
            If a.LeftSideCurved Then
                Dim pt_center_of_arc As New PointF(arc_center2_temp.x, arc_center2_temp.y)
                ' The left arc's radius is measured to point 4, where the left side starts.
                Dim radius2 As Double = Tools.DistanceBetweenPoints(arc_center2_temp, point4_temp)
                Dim rect_arc_draw As New RectangleF(arc_center2_temp.x - radius2, arc_center2_temp.y - radius2, 2 * radius2, 2 * radius2)
                graphicsPath1.AddArc(rect_arc_draw, fig.LeftSegment.theta1, fig.LeftSegment.TotalAngle)
            Else
                graphicsPath1.AddLine(pt(3), pt(0))
            End If

            ' The outline is drawn before the hatch fill, so the fill is painted over the inside
            ' of the edge line.
            g.DrawPath(PenCLPolygonEdge, graphicsPath1)

            Dim hatchBrush1 As HatchBrush
            'create hatch
            hatchBrush1 = Nothing
            hatchBrush1 = New HatchBrush(HatchStyle.Divot, Color.DarkOliveGreen, Color.Transparent)
            g.FillPath(hatchBrush1, graphicsPath1)
            ' The brush and path are disposed on every pass, because a new pair is created for
            ' each polygon.
            hatchBrush1.Dispose()
            graphicsPath1.Dispose()
        Next
        pen1.Dispose()
        arrow.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a circle with a fixed radius in pixels, whatever the zoom. It saves the graphics state
    ''' and resets the transform so that coordinates are device pixels. When PointIsGivenInWorldSys
    ''' is set, the point is mapped with TransformToDevice first. The saved state is restored at the
    ''' end, so the caller's world transform stays in force. Example: radius 3 draws in a 6 by 6
    ''' pixel box centred on the point. Fill needs a brush to be passed.
    ''' </summary>
    Private Sub DrawCircleAroundPoint(ByVal g As Graphics, ByVal p As Geometry.Point, ByVal Pen As Pen, ByVal radius_pixels As Integer, Optional ByVal PointIsGivenInWorldSys As Boolean = True, Optional ByVal Fill As Boolean = False, Optional ByVal fillBrush As Brush = Nothing)
        Dim graphicState_temp As Drawing2D.GraphicsState
        graphicState_temp = g.Save
        g.ResetTransform()
        Dim p_temp As PointF
        If PointIsGivenInWorldSys Then
            p_temp = CType(Me.TransformToDevice(New PointF(p.x, p.y)), PointF)
        Else
            p_temp = New PointF(p.x, p.y)
        End If
        g.DrawEllipse(Pen, p_temp.X - radius_pixels, p_temp.Y - radius_pixels, 2 * radius_pixels, 2 * radius_pixels)
        If Fill Then g.FillEllipse(fillBrush, p_temp.X - radius_pixels, p_temp.Y - radius_pixels, 2 * radius_pixels, 2 * radius_pixels)
        g.Restore(graphicState_temp)
    End Sub
    ''' <summary>
    ''' Returns the point on the circle around CenterOfArc through P1 that lies in the direction
    ''' from the centre towards PointToGetTheta2. The angle comes from the normalised sine and
    ''' cosine of that direction, and the radius from the distance to P1. Example: centre (0,0), P1
    ''' (5,0), PointToGetTheta2 (0,10) gives sine 1 and cosine 0, so 90 degrees and a result of
    ''' about (0,5). If PointToGetTheta2 is the centre, the distance is zero and the sine and cosine
    ''' are not numbers.
    ''' </summary>
    Private Function CalculateP2Arc(ByVal P1 As Point, ByVal PointToGetTheta2 As Point, ByVal CenterOfArc As Point) As Point
        Dim sin_theta_temp As Double = (PointToGetTheta2.y - CenterOfArc.y) / Tools.DistanceBetweenPoints(CenterOfArc, New Point(PointToGetTheta2.x, PointToGetTheta2.y))
        Dim cos_theta_temp As Double = (PointToGetTheta2.x - CenterOfArc.x) / Tools.DistanceBetweenPoints(CenterOfArc, New Point(PointToGetTheta2.x, PointToGetTheta2.y))
        Dim theta2_temp As Double = Tools.GetAngleInDegrees(sin_theta_temp, cos_theta_temp)
        Dim radius_temp As Double = Tools.DistanceBetweenPoints(CenterOfArc, P1)
        Dim x_temp As Double = CenterOfArc.x + radius_temp * Math.Cos(Math.PI * theta2_temp / 180)
        Dim y_temp As Double = CenterOfArc.y + radius_temp * Math.Sin(Math.PI * theta2_temp / 180)
        Return New Point(x_temp, y_temp)
    End Function
    ''' <summary>
    ''' Gathers every edge segment from the given figures and tests every ordered pair, a segment
    ''' with itself included, so the work grows with the square of the segment count. Points are
    ''' kept once each by Point equality. As a side effect, coincidentFigures is rebuilt from the
    ''' section's own figures, not from the list passed in.
    ''' </summary>
    Public Function IntersectionCheckBetweenPolygons(ByVal PolygonsToCheck As List(Of IFigure)) As List(Of Point)
        Dim PointsIntersecting As New List(Of Point)
        'First get all the segments from all the polygons
        Dim SegmentsToCheck As New List(Of Segment)
        For Each element As IFigure In PolygonsToCheck
            SegmentsToCheck.AddRange(element.EdgeSegments)
        Next
        For Each SegmToCheck As Segment In SegmentsToCheck
            For Each SegmSeeWhichIntersect As Segment In SegmentsToCheck
                Dim p1, p2 As Point
                Dim boolresult1, boolresult2 As Boolean
                ' A pair only counts when the general intersection reports a hit and both result
                ' flags are false.
                If Geometry.Tools.GeneralSegmentIntersection(SegmToCheck, SegmSeeWhichIntersect, p1, p2, boolresult1, boolresult2) Then
                    If boolresult1 = False And boolresult2 = False Then
                        If p1 IsNot Nothing Then
                            ' p1 counts when the other segment is a full 360 degree arc, or when
                            ' p1 is not one of that segment's end points. This leaves out vertices
                            ' that neighbouring edges of the same outline share.
                            If (SegmSeeWhichIntersect.Type = SegmentType.CircleArc AndAlso SegmSeeWhichIntersect.TotalAngle = 360) Or Not (p1.Equals(SegmSeeWhichIntersect.P1) Or p1.Equals(SegmSeeWhichIntersect.P2)) Then
                                ' VB And binds tighter than Or, so each line is one "end point
                                ' lies on the other segment and equals p1" test. A point where one
                                ' segment merely touches the other with an end point is left out,
                                ' unless the other segment is a circle arc.
                                If SegmSeeWhichIntersect.Type = SegmentType.CircleArc Or Not (SegmToCheck.PointOnSegment(SegmSeeWhichIntersect.P1) And SegmSeeWhichIntersect.P1.Equals(p1) Or
                                        SegmToCheck.PointOnSegment(SegmSeeWhichIntersect.P2) And SegmSeeWhichIntersect.P2.Equals(p1) Or
                                        SegmSeeWhichIntersect.PointOnSegment(SegmToCheck.P1) And SegmToCheck.P1.Equals(p1) Or
                                        SegmSeeWhichIntersect.PointOnSegment(SegmToCheck.P2) And SegmToCheck.P2.Equals(p1)) Then
                                    If Not PointsIntersecting.Contains(p1) Then
                                        PointsIntersecting.Add(p1)
                                    End If
                                End If
                            End If
                        End If
                        ' p2 is tested like p1, but the two circle-arc conditions swap places: any
                        ' arc passes the first test, and only a full 360 degree arc passes the
                        ' second.
                        If p2 IsNot Nothing Then
                            If SegmSeeWhichIntersect.Type = SegmentType.CircleArc Or Not (p2.Equals(SegmSeeWhichIntersect.P1) Or p2.Equals(SegmSeeWhichIntersect.P2)) Then
                                If (SegmSeeWhichIntersect.Type = SegmentType.CircleArc AndAlso SegmSeeWhichIntersect.TotalAngle = 360) Or Not (SegmToCheck.PointOnSegment(SegmSeeWhichIntersect.P1) And SegmSeeWhichIntersect.P1.Equals(p2) Or
                                        SegmToCheck.PointOnSegment(SegmSeeWhichIntersect.P2) And SegmSeeWhichIntersect.P2.Equals(p2) Or
                                        SegmSeeWhichIntersect.PointOnSegment(SegmToCheck.P1) And SegmToCheck.P1.Equals(p2) Or
                                        SegmSeeWhichIntersect.PointOnSegment(SegmToCheck.P2) And SegmToCheck.P2.Equals(p2)) Then
                                    If Not PointsIntersecting.Contains(p2) Then
                                        PointsIntersecting.Add(p2)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next
        'here, insert the check for inner coincidents
        Me.coincidentFigures.Clear()
        ' FindAll counts the figure itself, so a count above one means another figure equals it.
        ' Every member of an equal group is added, so a pair gives two entries.
        For Each fig In Me.Section.GeometricData.Figures
            If Me.Section.GeometricData.Figures.FindAll(Function(figg) figg.Equals(fig)).Count > 1 Then
                Me.coincidentFigures.Add(fig)
            End If
        Next
        'until here

        Return PointsIntersecting
    End Function
    Private Sub FormatDoubleValue(sender As Object, cevent As ConvertEventArgs)
        ' Only conversions to String are formatted, and other target types pass through unchanged.
        ' CDbl throws if the value cannot be read as a number. A box whose text already reads as
        ' the value keeps that text, so Mono's binding, which formats the value back into the box
        ' at each keystroke, leaves the number being typed as it is. So does a box of a closed
        ' dialog, whose binding Mono keeps on the shared point and would write back rounded.
        If cevent.DesiredType Is GetType(System.String) Then
            Dim typed As Double
            Dim box = CType(sender, Binding).Control
            ' The sender must be a Binding, since the cast fails otherwise. Example: the box shows
            ' "2.50" and the value is 2.5; TryParse gives 2.5, which matches, so "2.50" is kept
            ' instead of being reformatted. TryParse reads the text with the current culture.
            If box.IsDisposed OrElse (Double.TryParse(box.Text, typed) AndAlso typed = CDbl(cevent.Value)) Then
                cevent.Value = box.Text
            Else
                ' Otherwise the value is formatted by NumberFormatter.Number, so every bound box
                ' shows numbers in the same style.
                cevent.Value = NumberFormatter.Number.ConvertToString(CDbl(cevent.Value))
            End If
        End If
    End Sub
    Private Sub ForceRepaint()
        ' Invalidate only queues a repaint; painting happens later through the message loop, not
        ' during this call.
        Me.Invalidate()
    End Sub
#End Region

#Region "Events"
    Public Event ModifyingFigureStartedorEnded As ModifyingFigureStartedorEndedEventHandler
    Public Event Action As ActionEventHandler
    Public Event reinforcementInserted As reinforcementInsertedEventHandler

#End Region

End Class
