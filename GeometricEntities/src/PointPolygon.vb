''' <summary>
''' Stores a closed figure as an ordered list of points and derives its straight sides and single
''' polygon from them. Every transform moves Pts and the four helper points, then calls
''' CreateSegmentsAndPolygons again. Segments, EdgeSegments and Polygons are therefore derived
''' state, and after any direct edit of Pts they must be rebuilt through ApplyChanges. Segments and
''' EdgeSegments hold the same segment objects, and the polygon shares the Segments list itself.
''' Draw reads Pts directly, not the derived segments.
''' </summary>
<Serializable()> Public Class PointPolygon
    Inherits IFigure
    ''' <summary>
    ''' The constructor keeps the caller's list rather than a copy, so outside edits to it change
    ''' the figure but leave the segments stale until ApplyChanges.
    ''' </summary>
    Public Pts As ComponentModel.BindingList(Of Geometry.Point)
    Public Type As PointPolygonType
    Public DrawLastSegmentsWithDash As Boolean = False
    Public RectangleSpecifiedUsing2Point As Boolean = True
    Public length As Double
    Public width As Double
    ''' <summary>
    ''' These helper points are moved, scaled, turned, mirrored and cloned along with Pts, but the
    ''' shown code never builds segments from them.
    ''' </summary>
    Public FirstPoint As New Geometry.Point
    Public SecondPoint As New Geometry.Point
    Public NumberOfSides As Integer
    Public OtherPoint As New Geometry.Point
    Public CenterPoint As New Geometry.Point




#Region "Specific Procedures"
    ''' <summary>
    ''' Counts exact matches by Point.Equals; an empty list or an absent point gives 0.
    ''' </summary>
    Public Function GetNumberOfPointsEqualTo(ByVal p As Geometry.Point) As Integer
        Dim count As Integer = 0
        For i As Integer = 1 To Pts.Count
            If Pts(i - 1).Equals(p) Then count += 1
        Next
        Return count
    End Function

#Region "Get intersections between segments"
    ''' <summary>
    ''' Tests every ordered pair of segments, so a crossing of sides A and B is checked as A-B and
    ''' as B-A and may be added twice. Hits that equal an existing vertex are dropped. With
    ''' excludeLastSegment, any pair that includes index Count-1, the closing side, is skipped; with
    ''' four points, side 3 is ignored.
    ''' </summary>
    Public Overloads Function GetIntersectionsBetweenSegments(ByVal excludeLastSegment As Boolean) As List(Of Geometry.Point)
        GetIntersectionsBetweenSegments = New List(Of Geometry.Point)
        Dim i, j As Integer
        i = 0 : j = 0
        For Each Seg1 As Geometry.Segment In Segments
            j = 0
            For Each Seg2 As Geometry.Segment In Segments
                Dim P1, P2 As Geometry.Point
                Dim inf1, internal As Boolean
                If Not (Seg1.Equals(Seg2)) AndAlso (Not (excludeLastSegment And (i = Segments.Count - 1 Or j = Segments.Count - 1))) Then
                    If Geometry.Tools.SegmentLineIntersection(Seg1, Seg2, P1, P2, inf1, True, True, False, internal) And (Not inf1) Then
                        If ((Not P1 Is Nothing) And Not (Pts.Contains(P1))) Then GetIntersectionsBetweenSegments.Add(P1)
                        If ((Not P2 Is Nothing) And Not (Pts.Contains(P2))) Then GetIntersectionsBetweenSegments.Add(P2)
                    End If
                End If
                j += 1
            Next
            i += 1
        Next
    End Function
#End Region

#End Region

#Region "Procedures To Implement"

    ''' <summary>
    ''' Polygons holds at most one polygon here, and it is empty when Pts is empty, which gives
    ''' False.
    ''' </summary>
    Public Overloads Overrides Function PointInside(ByVal p As Geometry.Point) As Boolean
        For Each Pol As Geometry.Polygon In Polygons
            If Pol.PointInside(p) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Segments are built at once, while the material index is still 0; Clone sets the material
    ''' afterwards, and the setter passes it to this polygon.
    ''' </summary>
    Public Sub New(ByVal __Pts As ComponentModel.BindingList(Of Geometry.Point), ByVal __Type As PointPolygonType)
        Pts = __Pts
        Type = __Type
        CreateSegmentsAndPolygons()
    End Sub


    ''' <summary>
    ''' Negated offsets follow the same TranslateOrigin convention that Rotate uses to enter and
    ''' leave the pivot's frame.
    ''' </summary>
    Public Overrides Sub Translate(ByVal dx As Double, ByVal dy As Double)
        For i As Integer = 1 To Pts.Count
            Pts(i - 1) = Pts(i - 1).TranslateOrigin(-dx, -dy)
        Next
        FirstPoint = FirstPoint.TranslateOrigin(-dx, -dy)
        SecondPoint = SecondPoint.TranslateOrigin(-dx, -dy)
        OtherPoint = OtherPoint.TranslateOrigin(-dx, -dy)
        CenterPoint = CenterPoint.TranslateOrigin(-dx, -dy)
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' lengthUnit plays no part here; length and width are scaled with the points.
    ''' </summary>
    Public Overrides Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)
        For i As Integer = 1 To Pts.Count
            Pts(i - 1) = Pts(i - 1).Scale(factor)
        Next
        FirstPoint = FirstPoint.Scale(factor)
        SecondPoint = SecondPoint.Scale(factor)
        OtherPoint = OtherPoint.Scale(factor)
        CenterPoint = CenterPoint.Scale(factor)
        length *= factor : width *= factor
        CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Rotate(ByVal aboutPoint As Geometry.Point, ByVal angleDegrees As Double)
        ' The frame is turned by the negative angle so that the points turn by the positive one,
        ' with 90 degrees giving pi/2.
        Dim angleRadians As Double = angleDegrees / 180 * Math.PI
        For i As Integer = 1 To Pts.Count
            Pts(i - 1) = Pts(i - 1).TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone()
        Next
        FirstPoint = FirstPoint.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone()
        SecondPoint = SecondPoint.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone()
        OtherPoint = OtherPoint.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone()
        CenterPoint = CenterPoint.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone()
        CreateSegmentsAndPolygons()
    End Sub


    Public Overrides Sub Mirror(ByVal aboutAxis As SingleSegment)
        For i As Integer = 1 To Pts.Count
            Pts(i - 1) = Geometry.Tools.MirrorPointAboutAxis(Pts(i - 1), aboutAxis.Seg)
        Next
        FirstPoint = Geometry.Tools.MirrorPointAboutAxis(FirstPoint, aboutAxis.Seg)
        SecondPoint = Geometry.Tools.MirrorPointAboutAxis(SecondPoint, aboutAxis.Seg)
        OtherPoint = Geometry.Tools.MirrorPointAboutAxis(OtherPoint, aboutAxis.Seg)
        CenterPoint = Geometry.Tools.MirrorPointAboutAxis(CenterPoint, aboutAxis.Seg)
        CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal Pen As System.Drawing.Pen, ByVal Brush As System.Drawing.Brush)
        Try
            ' With fewer than two points nothing is drawn, and the Try swallows any drawing error.
            If Pts.Count <= 1 Then Exit Sub

            Dim path As New Drawing2D.GraphicsPath, pathD As New Drawing2D.GraphicsPath
            Dim devPts(Pts.Count - 1) As PointF
            Dim j As Integer = 0
            For Each pt In Pts
                devPts(j) = New PointF(CSng(pt.x), CSng(pt.y))
                j += 1
            Next
            ' Points are moved to device coordinates by hand and drawn after ResetTransform, so
            ' the pen width stays in device pixels whatever the zoom.
            g.Transform.TransformPoints(devPts)

            ' Adds every side except the last two, which the branch below places in either the
            ' solid or the dashed path.
            For i As Integer = 2 To Pts.Count - 1
                path.AddLine(devPts(i - 2), devPts(i - 1))
            Next
            ' The side from the second-to-last point to the last, and the side from the last point
            ' back to the first, go dashed as an open preview.
            If DrawLastSegmentsWithDash Then
                pathD.AddLine(devPts(Pts.Count - 2), devPts(Pts.Count - 1))
                pathD.AddLine(devPts(Pts.Count - 1), devPts(0))
            Else
                path.AddLine(devPts(Pts.Count - 2), devPts(Pts.Count - 1))
                path.AddLine(devPts(Pts.Count - 1), devPts(0))
            End If
            If Not DrawLastSegmentsWithDash Then
                path.CloseFigure()
                pathD.CloseFigure()
            End If
            Dim gstate = g.Save
            g.ResetTransform()
            g.DrawPath(Pen, path)
            If DrawLastSegmentsWithDash Then
                ' A separate dashed pen leaves the caller's pen unchanged.
                Dim Duplicate As New System.Drawing.Pen(Pen.Color, Pen.Width)
                Duplicate.DashStyle = Drawing2D.DashStyle.Dash
                g.DrawPath(Duplicate, pathD)
                Duplicate.Dispose()
            Else
                ' Only a fully solid outline is filled.
                g.FillPath(Brush, path)
            End If
            g.Restore(gstate)
            path.Dispose()
            pathD.Dispose()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Points are copied one by one, so the clone shares none of them; its segments come from the
    ''' constructor.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim p As New ComponentModel.BindingList(Of Geometry.Point)
        With p
            For Each pt As Geometry.Point In Pts
                .Add(pt.Clone)
            Next
        End With
        Return New PointPolygon(p, Type) With {.MaterialIndexProperty = Me.MaterialIndexProperty, .FirstPoint = FirstPoint.Clone, .SecondPoint = SecondPoint.Clone, .NumberOfSides = NumberOfSides, .OtherPoint = Me.OtherPoint.Clone, .CenterPoint = CenterPoint.Clone, .RectangleSpecifiedUsing2Point = RectangleSpecifiedUsing2Point, .length = length, .width = width}
    End Function
    Public Enum PointPolygonType
        Polygon = 0
        Rectangle = 1
        Inscribed = 2
    End Enum
#End Region

    ''' <summary>
    ''' Call this after editing Pts or the helper points directly.
    ''' </summary>
    Public Overloads Sub ApplyChanges()
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Three points give sides 0-1, 1-2 and 2-0, and the polygon takes the current material index.
    ''' </summary>
    Public Overloads Overrides Sub CreateSegmentsAndPolygons()
        Segments = New List(Of Geometry.Segment)
        EdgeSegments = New List(Of Geometry.Segment)
        Polygons = New List(Of Geometry.Polygon)
        For i As Integer = 2 To Pts.Count
            Dim seg As New Geometry.Segment(Pts(i - 2), Pts(i - 1), Geometry.SegmentType.Straight, Nothing)
            Segments.Add(seg)
            EdgeSegments.Add(seg)
        Next
        ' An empty list leaves all three lists empty and creates no polygon; a single point yields
        ' one side from that point back to itself.
        If Pts.Count = 0 Then Exit Sub
        Dim seg2 As New Geometry.Segment(Pts(Pts.Count - 1), Pts(0), Geometry.SegmentType.Straight, Nothing)
        Segments.Add(seg2)
        EdgeSegments.Add(seg2)
        Dim Pol As New Geometry.Polygon
        Pol.Type = Geometry.PolygonType.Normal
        Pol.Segments = Segments
        Pol.MaterialIndexProperty = Me._MaterialIndexProperty
        Polygons.Add(Pol)
    End Sub


End Class
