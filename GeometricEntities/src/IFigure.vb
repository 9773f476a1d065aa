Imports Geometry

''' <summary>
''' Base of every figure. Segments, EdgeSegments and Polygons are derived from each subclass's
''' own data and must be rebuilt by CreateSegmentsAndPolygons after that data changes.
''' </summary>
<Serializable()> Public MustInherit Class IFigure
    Implements GeneralTools.IDeepEquals(Of IFigure), ICloneable
#Region "Public Member Fields"
    Protected Segments As List(Of Geometry.Segment)
    Public EdgeSegments As List(Of Geometry.Segment)
    Public Polygons As List(Of Geometry.Polygon)
    Public Selected As Boolean = False
    Public Name As String = ""
    Public UserDims As Boolean = False
    Public Regulation As String = ""
    Public GlobalCardinalPoint As New Geometry.Point
    Protected _MaterialIndexProperty As Integer = 0
#End Region

#Region "Implemented Procedures"
    Public ReadOnly Property Area() As Double
        Get
            Dim ar As Double = 0
            ' Computed afresh on every read, at angle 0. Each curvilinear polygon adds its
            ' I(0, 0); the strips of a -1 part come back as background strips, whose I(0, 0) is
            ' negative, so parts of 10 and a -1 part of 2 give 8.
            For Each Q As CurviLinearPolygon In CreateCLPols(0)
                Dim I(,) As Double = SectionAnalysis.Integrator.I(Q, False)
                If Q.MaterialIndex = -1 Then ar -= I(0, 0) Else ar += I(0, 0)
            Next
            Return ar
        End Get
    End Property
    Public Function CreateCLPols(thetaRad As Double) As List(Of CurviLinearPolygon)
        Dim Creator As New CLPolygonsCreator
        ' The creator drops the strips of a -1 (void) polygon unless it has a background
        ' material, so each void goes in as a copy with background 0 and yields negative strips.
        Creator.Polygons = Polygons.ConvertAll(Function(pol)
                                                   If pol.MaterialIndexProperty <> -1 Then Return pol
                                                   Dim v As Polygon = pol.Clone()
                                                   v.BackgroundMaterialIndexProperty = 0
                                                   Return v
                                               End Function)
        Creator.Create(thetaRad, False, True)
        ' The returned list is new, so adding or removing entries does not touch the creator,
        ' but its items are shared.
        Return New List(Of CurviLinearPolygon)(Creator.CLPolygons)
    End Function

    Public MustOverride Sub CreateSegmentsAndPolygons()

    Public MustOverride Function PointInside(ByVal p As Geometry.Point) As Boolean

    Public MustOverride Sub Draw(ByVal g As System.Drawing.Graphics, ByVal Pen As System.Drawing.Pen, ByVal Brush As System.Drawing.Brush)

    Public MustOverride Sub Translate(ByVal dx As Double, ByVal dy As Double)

    Public MustOverride Sub Rotate(ByVal aboutPoint As Geometry.Point, ByVal angleDegrees As Double)

    Public MustOverride Sub Mirror(ByVal aboutAxis As SingleSegment)

    ''' <summary>
    ''' Multiplies every coordinate and length of the figure by factor, as when the section's
    ''' length unit changes to lengthUnit. Bars take lengthUnit, so their diameters, kept in the
    ''' rebar-diameter unit, keep their size.
    ''' </summary>
    Public MustOverride Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)

    ''' <summary>
    ''' Scales the cardinal point and the points of a profile figure, for Scale.
    ''' </summary>
    Protected Sub ScalePoints(ByVal pts As List(Of Geometry.Point), ByVal factor As Double)
        GlobalCardinalPoint = GlobalCardinalPoint.Scale(factor)
        For i As Integer = 0 To pts.Count - 1
            pts(i) = pts(i).Scale(factor)
        Next
    End Sub

    ''' <summary>
    ''' Refills the points of a profile figure after a dimension changed, where the figure was
    ''' moved, turned or mirrored to: the local origin o stays put and the side from a to b
    ''' keeps its direction. o must lie off that side.
    ''' </summary>
    Protected Shared Sub RefillPoints(ByVal pts As List(Of Geometry.Point), ByVal fill As Action, ByVal o As Integer, ByVal a As Integer, ByVal b As Integer)
        Dim old As New List(Of Geometry.Point)(pts)
        pts.Clear()
        fill()
        If old.Count <> pts.Count Then Return
        Dim l0 As Double = Geometry.Tools.DistanceBetweenPoints(old(a), old(b))
        Dim l1 As Double = Geometry.Tools.DistanceBetweenPoints(pts(a), pts(b))
        If l0 = 0 OrElse l1 = 0 Then Return
        Dim ox As Double = (old(b).x - old(a).x) / l0, oy As Double = (old(b).y - old(a).y) / l0
        Dim nx As Double = (pts(b).x - pts(a).x) / l1, ny As Double = (pts(b).y - pts(a).y) / l1
        ' A mirror puts o on the other side of a-b.
        Dim sg As Double = If(((old(o).y - old(a).y) * ox - (old(o).x - old(a).x) * oy) * ((pts(o).y - pts(a).y) * nx - (pts(o).x - pts(a).x) * ny) < 0, -1.0, 1.0)
        Dim c0 As Geometry.Point = old(o), c1 As Geometry.Point = pts(o)
        For i As Integer = 0 To pts.Count - 1
            Dim dx As Double = pts(i).x - c1.x, dy As Double = pts(i).y - c1.y
            Dim u As Double = dx * nx + dy * ny, v As Double = -dx * ny + dy * nx
            pts(i) = New Geometry.Point(c0.x + u * ox - sg * v * oy, c0.y + u * oy + sg * v * ox)
        Next
    End Sub

    Public MustOverride Function Clone() As Object Implements ICloneable.Clone

#End Region

#Region "Specific Properties"
    Public Property MaterialIndexProperty() As Integer
        Get
            Return _MaterialIndexProperty
        End Get
        Set(ByVal value As Integer)
            ' Existing polygons are updated here, and polygons built later take
            ' _MaterialIndexProperty when CreateSegmentsAndPolygons runs. Polygons is Nothing
            ' before the first build. The hole pieces (-1) of a figure with a material stay holes.
            Dim oldValue = _MaterialIndexProperty
            _MaterialIndexProperty = value
            If Not Polygons Is Nothing Then
                For Each Pol In Polygons
                    If Pol.MaterialIndexProperty <> -1 OrElse oldValue = -1 Then Pol.MaterialIndexProperty = _MaterialIndexProperty
                Next
            End If
        End Set
    End Property
#End Region

#Region "Specific Procedures"
    ''' <summary>
    ''' True only for a pair of edges that intersect with neither sstart1 nor sstart2 set. A
    ''' figure without edges never overlaps.
    ''' </summary>
    Public Function EdgeSegmentsOverlap(ByVal other As IFigure) As Boolean
        EdgeSegmentsOverlap = False
        For Each s As Geometry.Segment In EdgeSegments
            For Each ss As Geometry.Segment In other.EdgeSegments
                Dim inters1, inters2 As Geometry.Point
                Dim sstart1, sstart2 As Boolean
                If Geometry.Tools.GeneralSegmentIntersection(s, ss, inters1, inters2, sstart1, sstart2) AndAlso Not (sstart1 Or sstart2) Then
                    Return True
                End If
            Next
        Next
    End Function
    ''' <summary>
    ''' The result depends on the kinds involved. With a reinforcement line as Me, it is True
    ''' when any circle centre lies in other. With one as other, it is False as soon as a centre
    ''' lies in Me and True otherwise. In all other cases, including two reinforcement lines,
    ''' any polygon pair passing PolygonInsidePolygon gives True.
    ''' </summary>
    Public Function FigureInsideFigure(ByVal other As IFigure) As Boolean
        If TypeOf Me Is ReinforcementLine AndAlso Not TypeOf (other) Is ReinforcementLine Then
            Dim selfR As GeometricEntities.ReinforcementLine = CType(Me, GeometricEntities.ReinforcementLine)
            For Each Circle As Circle In selfR.Circles
                If other.PointInside(Circle.Center) Then Return True
            Next
            Return False
        End If
        If Not TypeOf (Me) Is ReinforcementLine AndAlso TypeOf (other) Is ReinforcementLine Then
            'rinf inside material
            Dim otherR As ReinforcementLine = CType(other, ReinforcementLine)
            For Each Circle As Circle In otherR.Circles
                If Me.PointInside(Circle.Center) Then Return False
            Next
            Return True
        End If
        For Each pol As Geometry.Polygon In Me.Polygons
            For Each pol2 As Geometry.Polygon In other.Polygons
                If pol.PolygonInsidePolygon(pol2) Then Return True
            Next
        Next
        Return False
    End Function
#End Region

#Region "Implemented Functions"
    Public Function DeepEquals(ByVal v As IFigure) As Boolean Implements GeneralTools.IDeepEquals(Of IFigure).DeepEquals
        Dim other As IFigure = v
        If GeneralTools.Tools.CompareListsWithStandardEquals(Of Geometry.Segment)(other.Segments, Segments) AndAlso GeneralTools.Tools.CompareListsWithStandardEquals(Of Geometry.Segment)(other.EdgeSegments, EdgeSegments) AndAlso
        GeneralTools.Tools.CompareListsWithStandardEquals(Of Geometry.Polygon)(other.Polygons, Polygons) AndAlso
            other.GlobalCardinalPoint.Equals(Me.GlobalCardinalPoint) Then
            ' Material indices are also compared, polygon by polygon at the same position.
            For i As Integer = 1 To other.Polygons.Count
                If other.Polygons(i - 1).MaterialIndexProperty <> Me.Polygons(i - 1).MaterialIndexProperty Then Return False
            Next
            Return True
        Else
            Return False
        End If
    End Function
#End Region
    ''' <summary>
    ''' Runs the same tests as DeepEquals, except that material indices are not compared.
    ''' </summary>
    Public Function Equals2(ByVal v As IFigure) As Boolean
        Dim other As IFigure = v
        If GeneralTools.Tools.CompareListsWithStandardEquals(Of Geometry.Segment)(other.Segments, Segments) AndAlso GeneralTools.Tools.CompareListsWithStandardEquals(Of Geometry.Segment)(other.EdgeSegments, EdgeSegments) AndAlso
        GeneralTools.Tools.CompareListsWithStandardEquals(Of Geometry.Polygon)(other.Polygons, Polygons) AndAlso
            other.GlobalCardinalPoint.Equals(Me.GlobalCardinalPoint) Then
            For i As Integer = 1 To other.Polygons.Count
                Dim pol2 As Geometry.Polygon = other.Polygons(i - 1)
                Dim pol1 As Geometry.Polygon = Me.Polygons(i - 1)
            Next
            Return True
        Else
            Return False
        End If
    End Function
End Class
