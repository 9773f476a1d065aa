Imports System.ComponentModel
Imports GeometricEntities
Imports Xunit
Imports P = Geometry.Point

''' <summary>
''' Checks figure areas against closed-form formulas and the bar layouts of reinforcement lines and
''' rectangles. It also checks that design settings and mirroring reach a figure's polygons, that a
''' band has end edges, where a dimension line is drawn, and that hit testing picks a bar or the
''' concrete between bars.
''' </summary>
Public Class GeometricEntitiesTests

    ''' <summary>
    ''' A fillet fills the square r² less a quarter circle πr²/4, so its area is r²(1 − π/4) ≈
    ''' 0.2146 r².
    ''' </summary>
    Private Shared ReadOnly Fillet As Double = 1 - Math.PI / 4

    <Fact>
    Public Sub FiguresHaveTheAreaOfTheirShape()
        Dim disc As New Circle(New P(1, 2), 0.3, New Parameters.Units)
        ' The second argument is the diameter, so 0.3 gives a radius of 0.15.
        Assert.Equal(Math.PI * 0.15 ^ 2, disc.Area, 6)

        ' Start and end points coincide on each arc, so the figure is a full ring between radius
        ' 0.3 and radius 0.2.
        Dim donut As New DoubleArcPolygon(New P(0, 0), New P(0.3, 0), New P(0.3, 0), New P(0.2, 0), New P(0.2, 0), DoubleArcPolygon.ArcDirection.CounterClockwise)
        Assert.Equal(Math.PI * (0.3 ^ 2 - 0.2 ^ 2), donut.Area, 6)

        Dim rectangle As New PointPolygon(New BindingList(Of P) From {New P(0, 0), New P(0.3, 0), New P(0.3, 0.5), New P(0, 0.5)}, PointPolygon.PointPolygonType.Rectangle)
        Assert.Equal(0.3 * 0.5, rectangle.Area, 6)

        ' Four bars of 20 mm (the metric rebar diameter unit) on a line in metres.
        Dim barLine As New ReinforcementLine(New P(0, 0), New P(1, 0), New Parameters.ReinforcementRebar("20", 20), New Parameters.Units)
        Assert.Equal(4, barLine.Circles.Count)
        Assert.Equal(4 * Math.PI * 0.01 ^ 2, barLine.Area, 6)
    End Sub

    <Fact>
    Public Sub SteelProfilesHaveTheirNetArea()
        Dim o As New P(0, 0)
        Dim h = 0.3, b = 0.15, tf = 0.012, tw = 0.008, r = 0.015
        ' H section: two flanges, the web between them, and four root fillets.
        Assert.Equal(2 * b * tf + (h - 2 * tf) * tw + 4 * Fillet * r ^ 2, New HPolygon(h, b, tf, tw, r, o, o, 0).Area, 6)
        ' T section: one flange, a web of height h − tf, and two fillets; the U section likewise
        ' has two fillets.
        Assert.Equal(b * tf + (h - tf) * tw + 2 * Fillet * r ^ 2, New TPolygon(h, b, tf, tw, r, o, o, 0).Area, 6)
        Assert.Equal(2 * b * tf + (h - 2 * tf) * tw + 2 * Fillet * r ^ 2, New UPolygon(h, b, tf, tw, r, o, o, 0).Area, 6)
        ' L section: one leg of h × tw, the other of (b − tw) × tw, and one fillet.
        Assert.Equal(h * tw + (b - tw) * tw + Fillet * r ^ 2, New LPolygon(h, b, tw, r, o, o, 0).Area, 6)
        Dim t = 0.01, r1 = 0.01, r2 = 0.02
        ' RHS: outer box less inner box, minus four outer-corner fillets of r2, plus four
        ' inner-corner fillets of r1.
        Assert.Equal(b * h - (b - 2 * t) * (h - 2 * t) - 4 * Fillet * r2 ^ 2 + 4 * Fillet * r1 ^ 2, New RHSPolygon(h, b, t, r1, r2, o, o, 0).Area, 6)
        Assert.Equal(Math.PI / 4 * (h ^ 2 - (h - 2 * t) ^ 2), New CHSPolygon(h, t, o, o).Area, 6)
    End Sub

    <Fact>
    Public Sub BarDesignSettingsReachTheBarPolygon()
        Dim bar As New Circle(New P(0, 0), 0.02, New Parameters.Units) With {.IsReinforcement = True}
        bar.GrowFactor = 2
        ' Settings made on the circle must be passed on to its first polygon.
        bar.KeepConstantDuringDesign = True
        Assert.Equal(2, bar.Polygons(0).GrowFactor)
        Assert.True(bar.Polygons(0).KeepConstantDuringDesign)
    End Sub

    <Fact>
    Public Sub MirroredFilletLiesOnTheOtherSideOfTheAxis()
        For Each direction In {InvertedArcPolygon.InvertedArcDirection.Clockwise, InvertedArcPolygon.InvertedArcDirection.CounterClockwise}
            Dim fillet As New InvertedArcPolygon(New P(0, 0), New P(1, 0), direction)
            ' The third segment's P1 of the first polygon serves as the fillet's corner point.
            Dim corner = fillet.Polygons(0).Segments(2).P1
            fillet.Mirror(New SingleSegment(New Geometry.Segment(New P(0, 0), New P(1, 0))))
            ' After mirroring about the x axis, a point slightly inside the mirrored corner must
            ' lie inside the figure for both directions.
            Assert.True(fillet.PointInside(New P(0.9 * corner.x, -0.9 * corner.y)), direction.ToString())
        Next
    End Sub

    <Fact>
    Public Sub OpenBandHasAnEdgeAcrossEachEnd()
        Dim band As New SegmentFromPolyline(New BindingList(Of P) From {New P(0, 0), New P(1, 0)}, SegmentFromPolyline.SegmentFromPolylineDirection.Center)
        ' A two-point band has four edges: two sides along the line and one across each end.
        Assert.Equal(4, band.EdgeSegments.Count)
        Assert.Contains(band.EdgeSegments, Function(s) s.P1.x = 0 AndAlso s.P2.x = 0)
        Assert.Contains(band.EdgeSegments, Function(s) s.P1.x = 1 AndAlso s.P2.x = 1)
    End Sub

    <Fact>
    Public Sub LinearDimensionIsDrawnBesideItsMovedPoints()
        Dim d As New DimensionLine(0, 0, 1, 0, "1", Color.Green, Color.Green, Color.Red, Color.Red, 1, SystemFonts.DefaultFont, 4, DimensionLine.DimensionLineType.Linear, _extendDistance:=0.5)
        Using bmp As New Bitmap(10, 10), g = Graphics.FromImage(bmp)
            d.Draw(g)
            ' Moving the end to (0, 1) turns the measured line vertical; the second Draw
            ' recomputes where the dimension line lies.
            d.xEnd = 0 : d.yEnd = 1
            d.Draw(g)
        End Using
        Assert.Equal(-0.5, d.Pstart_dimLine.x, 6) : Assert.Equal(0, d.Pstart_dimLine.y, 6)
        ' The dimension line now runs from (−0.5, 0) to (−0.5, 1), offset by the extend distance
        ' beside the moved points.
        Assert.Equal(-0.5, d.Pend_dimLine.x, 6) : Assert.Equal(1, d.Pend_dimLine.y, 6)
    End Sub

    <Fact>
    Public Sub RectangleBarsAreWhereTheyAreDrawn()
        Dim rect As New ReinforcementRectangle(New P(1, 1), New P(1.4, 1.6), New Parameters.ReinforcementRebar("20", 20), New Parameters.Units)
        rect.DrawReinforcementScaled = True
        ' A 0.4 × 0.6 rectangle with 20 mm bars yields 16 bar circles.
        Assert.Equal(16, rect.Circles.Count)
        For Each c In rect.Circles
            Assert.True(c.PointInside(c.Center), "bar at " & c.Center.ToString())
        Next
    End Sub

    <Fact>
    Public Sub PointingAtARectangleOfBarsFindsTheBarOrTheConcreteBetween()
        Dim data As New GeometricData
        ' The concrete rectangle encloses all the bars and is figure 0; the bars are figure 1.
        data.Figures.Add(New PointPolygon(New BindingList(Of P) From {New P(0.9, 0.9), New P(1.5, 0.9), New P(1.5, 1.7), New P(0.9, 1.7)}, PointPolygon.PointPolygonType.Rectangle))
        Dim rect As New ReinforcementRectangle(New P(1, 1), New P(1.4, 1.6), New Parameters.ReinforcementRebar("20", 20), New Parameters.Units)
        data.Figures.Add(rect)
        ' Circles(0) and Circles(4) share a y coordinate, so the point halfway between them lies
        ' in the concrete.
        Dim corner = rect.Circles(0).Center, nextBar = rect.Circles(4).Center
        ' At a bar centre, the bars' figure is found ahead of the concrete around it.
        Assert.Equal(1, data.HitTestPolygon(corner, True))
        Assert.Equal(0, data.HitTestPolygon(New P((corner.x + nextBar.x) / 2, corner.y), True))
    End Sub

End Class
