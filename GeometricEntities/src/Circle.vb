' Models a solid circle or a reinforcement bar as a figure whose outline is one closed arc segment
' wrapped in a single polygon. Every property setter and every transform (Translate, Scale,
' Rotate, Mirror) calls CreateSegmentsAndPolygons, so Segments, EdgeSegments and Polygons are
' rebuilt from current state rather than edited in place. When IsReinforcement is set, the outline
' radius comes from Rebar.Diameter converted into the figure's length unit instead of from
' Diameter. Hit-testing and drawing of a bar can instead use the fixed
' UnscaledReinforcementDiameter, so a bar keeps a set size on screen whatever its real diameter.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Geometry

<System.Serializable()> Public Class Circle
    Inherits IFigure

    ''' <summary>
    ''' Read on every reinforcement rebuild to convert the rebar diameter, and Scale overwrites its
    ''' Length unit; the constructor assigns it before the first rebuild.
    ''' </summary>
    Public Units As Parameters.Units

    ''' <summary>
    ''' When true, the outline radius comes from Rebar rather than Diameter, and Draw adds a dotted
    ''' cross through the centre.
    ''' </summary>
    Public Property IsReinforcement As Boolean
        Get
            Return _IsReinforcement
        End Get
        Set(ByVal Value As Boolean)
            _IsReinforcement = Value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Dim _IsReinforcement As Boolean = False
    Public Property Rebar As Parameters.ReinforcementRebar
        Get
            Return _Rebar
        End Get
        Set(ByVal Value As Parameters.ReinforcementRebar)
            _Rebar = Value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Dim _Rebar As New Parameters.ReinforcementRebar
    ''' <summary>
    ''' Chooses between the true rebar size and UnscaledReinforcementDiameter for PointInside and
    ''' Draw; CreateSegmentsAndPolygons does not read it, so the polygon follows the true rebar size
    ''' either way.
    ''' </summary>
    Public Property DrawReinforcementScaled As Boolean
        Get
            Return _DrawReinforcementScaled
        End Get
        Set(ByVal Value As Boolean)
            _DrawReinforcementScaled = Value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Dim _DrawReinforcementScaled As Boolean = False
    Public Property UnscaledReinforcementDiameter As Double
        Get
            Return _UnscaledReinforcementDiameter
        End Get
        Set(ByVal Value As Double)
            _UnscaledReinforcementDiameter = Value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    ''' <summary>
    ''' A diameter in the figure's length unit, read only for reinforcement that is not drawn
    ''' scaled; Scale multiplies it along with Diameter.
    ''' </summary>
    Dim _UnscaledReinforcementDiameter As Double = 0.01


    Public Property Center As Geometry.Point
        Get
            Return _Center
        End Get
        Set(ByVal value As Geometry.Point)
            _Center = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Dim _Center As Geometry.Point
    Public Property Diameter As Double
        Get
            Return _Diameter
        End Get
        Set(ByVal value As Double)
            _Diameter = value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Dim _Diameter As Double

    ''' <summary>
    ''' This setter and GrowFactor's rebuild, so their values reach the bar polygon at once.
    ''' </summary>
    Public Property KeepConstantDuringDesign As Boolean
        Get
            Return _KeepConstantDuringDesign
        End Get
        Set(ByVal Value As Boolean)
            _KeepConstantDuringDesign = Value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Dim _KeepConstantDuringDesign As Boolean = False
    Public Property GrowFactor As Double
        Get
            Return _GrowFactor
        End Get
        Set(ByVal Value As Double)
            _GrowFactor = Value
            CreateSegmentsAndPolygons()
        End Set
    End Property
    Dim _GrowFactor As Double = 0.0

    ''' <summary>
    ''' Starts from fresh lists on each call so repeated rebuilds never accumulate segments. A full
    ''' circle is one CircleArc segment whose start and end are the same point on the rightmost
    ''' edge: centre (1, 2) with diameter 0.4 gives V1 = (1.2, 2). The polygon shares the Segments
    ''' list and receives the reinforcement, design and material settings, so it carries them on its
    ''' own.
    ''' </summary>
    Public Overrides Sub CreateSegmentsAndPolygons()
        Try
            Me.Segments = New List(Of Segment)
            Me.EdgeSegments = New List(Of Segment)
            Me.Polygons = New List(Of Polygon)

            If IsReinforcement Then

                ' Rebar.Diameter is held in the rebar-diameter unit and converted to the length
                ' unit of Center, so the radius is in the same coordinates as the centre.
                Dim rDiameter = Parameters.UnitsConverter.ConvertLength(Rebar.Diameter, Units.RebarDiameter, Units.Length)
                Dim V1 As New Geometry.Point(Center.x + rDiameter / 2, Center.y)
                Dim s As New Segment(V1, V1, Geometry.SegmentType.CircleArc, Center)
                Me.Segments.Add(s)
                Me.EdgeSegments.Add(s)
            Else

                Dim V1 As New Geometry.Point(Center.x + Diameter / 2, Center.y)
                Dim s As New Segment(V1, V1, Geometry.SegmentType.CircleArc, Center)
                Me.Segments.Add(s)
                Me.EdgeSegments.Add(s)
            End If
            Dim p As New Polygon
            p.IsReinforcement = Me.IsReinforcement
            p.KeepConstantDuringDesign = Me.KeepConstantDuringDesign
            p.GrowFactor = Me.GrowFactor
            p.Type = Geometry.PolygonType.DoubleArc
            p.Segments = Me.Segments
            p.MaterialIndexProperty = _MaterialIndexProperty
            Me.Polygons.Add(p)

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' An unscaled bar is hit-tested as a disk of radius UnscaledReinforcementDiameter / 2 around
    ''' Center (0.005 with the default 0.01), not by its true outline; every other case asks the
    ''' polygons.
    ''' </summary>
    Public Overrides Function PointInside(ByVal p As Geometry.Point) As Boolean
        If (IsReinforcement And Not DrawReinforcementScaled) Then
            Dim d = Geometry.Tools.DistanceBetweenPoints(Center, p)
            Return d <= UnscaledReinforcementDiameter / 2
        Else
            For Each pol In Polygons
                If pol.PointInside(p) Then
                    Return True
                End If
            Next
            Return False
        End If
    End Function


    ''' <summary>
    ''' Writes the backing fields instead of the properties so the outline is built once, after
    ''' Units has been assigned.
    ''' </summary>
    Public Sub New(ByVal __Center As Geometry.Point, ByVal __Diameter As Double, ByVal _Units As Parameters.Units)
        MyBase.New()
        _Center = __Center
        _Diameter = __Diameter
        Me.Units = _Units.Clone
        CreateSegmentsAndPolygons()
    End Sub

    ''' <summary>
    ''' OtherPoint is shifted together with Center, though only Center feeds the rebuilt outline.
    ''' </summary>
    Public Overrides Sub Translate(ByVal dx As Double, ByVal dy As Double)
        _Center = _Center.TranslateOrigin(-dx, -dy)
        Me.OtherPoint = OtherPoint.TranslateOrigin(-dx, -dy)
        CreateSegmentsAndPolygons()
    End Sub
    ''' <summary>
    ''' Switching Units.Length keeps the rebar outline consistent without touching Rebar, because
    ''' its diameter is converted into whatever Length now is. Example: factor 1000 with a unit 1000
    ''' times smaller turns Diameter 0.4 into 400 and the unscaled diameter 0.01 into 10.
    ''' </summary>
    Public Overrides Sub Scale(ByVal factor As Double, ByVal lengthUnit As Parameters.UnitsEnums.Length)
        Units.Length = lengthUnit
        _Center = _Center.Scale(factor)
        OtherPoint = OtherPoint.Scale(factor)
        _Diameter *= factor
        _UnscaledReinforcementDiameter *= factor
        CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Rotate(ByVal aboutPoint As Geometry.Point, ByVal angleDegrees As Double)
        ' Degrees to radians, e.g. 90 gives pi/2. Each point is moved into a frame centred on
        ' aboutPoint, turned there by the negated angle, and moved back; assigning Center through
        ' its property also rebuilds.
        Dim angleRadians As Double = angleDegrees / 180 * Math.PI
        Me.Center = Center.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        Me.OtherPoint = OtherPoint.TranslateOrigin(aboutPoint.x, aboutPoint.y).RotateSystem(-angleRadians).TranslateOrigin(-aboutPoint.x, -aboutPoint.y).Clone
        CreateSegmentsAndPolygons()
    End Sub
    Public Overrides Sub Mirror(ByVal aboutAxis As SingleSegment)
        Me.Center = Geometry.Tools.MirrorPointAboutAxis(Me.Center, aboutAxis.Seg)
        Me.OtherPoint = Geometry.Tools.MirrorPointAboutAxis(Me.OtherPoint, aboutAxis.Seg)
        CreateSegmentsAndPolygons()
    End Sub

    ''' <summary>
    ''' Works in device pixels: model points are pushed through the current transform, the radius is
    ''' measured between transformed points, and the path is drawn with the transform reset, so the
    ''' pen width is not scaled.
    ''' </summary>
    Public Overrides Sub Draw(g As Graphics, Pen As Pen, Brush As Brush)

        Dim d As Double
        If IsReinforcement Then
            d = Parameters.UnitsConverter.ConvertLength(Rebar.Diameter, Units.RebarDiameter, Units.Length)
        Else
            d = Diameter
        End If


        ' Index 0 is the centre, 1 lies one true radius to the right and 4 one unscaled radius to
        ' the left; their distance after transformation is the on-screen radius, e.g. 100 pixels
        ' per unit and d = 0.4 give 20.
        Dim r() As PointF = {New PointF(CSng(Center.x), CSng(Center.y)),
                             New PointF(CSng(Center.x + d / 2), CSng(Center.y)),
                             Nothing,
                             New PointF(CSng(Center.x - d / 2), CSng(Center.y + d / 2)),
                             New PointF(CSng(Center.x - UnscaledReinforcementDiameter / 2), CSng(Center.y))}
        g.Transform.TransformPoints(r)
        Dim radius As Double
        If Me.IsReinforcement Then
            If Me.DrawReinforcementScaled Then
                radius = Math.Sqrt((r(0).X - r(1).X) ^ 2 + (r(0).Y - r(1).Y) ^ 2)
            Else
                radius = Math.Sqrt((r(0).X - r(4).X) ^ 2 + (r(0).Y - r(4).Y) ^ 2)
            End If
        Else
            radius = Math.Sqrt((r(0).X - r(1).X) ^ 2 + (r(0).Y - r(1).Y) ^ 2)
        End If

        ' A zero radius, such as a zero Diameter, draws nothing.
        If radius = 0 Then Exit Sub
        Dim path As New System.Drawing.Drawing2D.GraphicsPath
        path.AddArc(New RectangleF(New PointF(CSng(r(0).X - radius), CSng(r(0).Y - radius)), New SizeF(CSng(2 * radius), CSng(2 * radius))), 0, 360)
        path.CloseFigure()

        ' Saving the state lets the caller's transform return after ResetTransform.
        Dim state As System.Drawing.Drawing2D.GraphicsState = g.Save


        g.ResetTransform()
        g.DrawPath(Pen, path)
        g.FillPath(Brush, path)
        If IsReinforcement Then
            Dim LinePen As New Pen(Color.Black, 1)
            LinePen.DashStyle = DashStyle.Dot
            g.DrawLine(LinePen, r(0).X, r(0).Y - CSng(1.5 * radius), r(0).X, r(0).Y + CSng(1.5 * radius))
            g.DrawLine(LinePen, r(0).X - CSng(1.5 * radius), r(0).Y, r(0).X + CSng(1.5 * radius), r(0).Y)
        End If
        g.Restore(state)

    End Sub


    Public Overrides Function Clone() As Object
        ' IsReinforcement is assigned after Rebar so its rebuild already uses the copied bar;
        ' every setter rebuilds, and the last leaves the final outline.
        Dim NewCir As New Circle(Me.Center.Clone, Me.Diameter, Units.Clone())
        With NewCir

            .MaterialIndexProperty = MaterialIndexProperty
            .Rebar = Rebar.Clone
            .OtherPoint = OtherPoint.Clone
            .specifiedUsing2Points = specifiedUsing2Points
            .IsReinforcement = Me.IsReinforcement
            .DrawReinforcementScaled = Me.DrawReinforcementScaled
            .UnscaledReinforcementDiameter = Me.UnscaledReinforcementDiameter
            .KeepConstantDuringDesign = Me.KeepConstantDuringDesign
            .GrowFactor = Me.GrowFactor

        End With
        Return NewCir
    End Function
    ''' <summary>
    ''' Transformed alongside Center in every transform and copied by Clone.
    ''' </summary>
    Public OtherPoint As New Geometry.Point
    Public specifiedUsing2Points As Boolean = True
End Class
