' Draws a dimension annotation for two measured world points, either linear (an arrowed line set
' parallel to the measured segment) or radial (a line from a centre at the start point, with an
' arc as extension). The measured points live in xStart..yEnd, and the drawn ends live in
' Pstart_dimLine and Pend_dimLine. For Linear lines, Draw rebuilds those ends on every call from
' extendDistance, which GetExtendDistanceForThirdPoint sets from a picked point, so that call must
' come before Draw for the offset to show. Draw maps world points to pixels through the Graphics
' transform, then resets the transform and paints lines, caps and text in device pixels. HitTest
' reads the drawn ends, so it reflects the last Draw.
Imports System.Drawing
Imports GeneralTools
Imports Geometry
Imports NumberFormatter
Imports Point = Geometry.Point

<Serializable()> _
Public Class DimensionLine
    Implements ICloneable
    Implements IDeepEquals(Of DimensionLine)

    Public LineColor As Color
    Public SelectedLineColor As Color

    Public TextColor As Color
    Public SelectedTextColor As Color

    Public DimensionText As String

    ''' <summary>
    ''' Ends of the line actually drawn, in world units. The constructor sets them to the measured
    ''' points, each Linear Draw overwrites them, and for Radial Pend_dimLine is the far end of the
    ''' arc around the start point.
    ''' </summary>
    Public Pstart_dimLine As Point
    Public Pend_dimLine As Point


    ''' <summary>
    ''' Measured points in world units; Distance, equals and DeepEquals use only these, and for
    ''' Radial the start is the arc centre.
    ''' </summary>
    Public xStart As Double
    Public yStart As Double
    Public xEnd As Double
    Public yEnd As Double

    ''' <summary>
    ''' Pixel sizes are applied after Draw resets the transform, so they stay constant under zoom.
    ''' </summary>
    Public PenWidthPixels As Integer
    Public Font As Font
    ''' <summary>
    ''' Width and height of each arrow cap; six times this value, in pixels, is also the length
    ''' under which Draw moves the arrows outside the ends.
    ''' </summary>
    Public capSize As Integer
    Public textOffsetPixels As Integer

    Public text_placement As TextPlacement
    Public Enum TextPlacement
        OverDimLine
        BelowDimLine
    End Enum

    Public text_rotation As TextRotation
    Public Enum TextRotation
        AlignWithDimLine
        VerticalToDimLine
        AlwaysHorizontal
    End Enum

    Public showStartArrow As Boolean = True
    Public showEndArrow As Boolean = True
    ''' <summary>
    ''' Signed perpendicular offset of a Linear dimension line from the measured segment, in world
    ''' units. Positive is the left side when walking from start to end with y pointing up.
    ''' </summary>
    Public extendDistance As Double

    Public ShowExtendLines As Boolean
    ''' <summary>
    ''' The constructor takes a Double for this and VB's implicit conversion rounds it to an
    ''' Integer.
    ''' </summary>
    Public ExtendLineWidthPixels As Integer

    Public Selected As Boolean = False

    Public Type As DimensionLineType
    Public Enum DimensionLineType
        Linear
        Radial
    End Enum


    ''' <summary>
    ''' The drawn ends start on the measured points, so the line has no offset until a Linear Draw
    ''' applies extendDistance or a caller sets the ends.
    ''' </summary>
    Public Sub New(_xStart As Double, _yStart As Double, _xEnd As Double, _yEnd As Double, _
                   _DimensionText As String, _LineColor As Color, _TextColor As Color, _
                   _SelectedLineColor As Color, _SelectedTextColor As Color, _
                   _PenWidthPixels As Double, _Font As Font, _capSize As Integer, _
                   _Type As DimensionLineType,
                   Optional _text_placement As TextPlacement = TextPlacement.OverDimLine, _
                   Optional _text_rotation As TextRotation = TextRotation.AlwaysHorizontal, _
                   Optional _ShowExtendLines As Boolean = False, Optional _extendDistance As Double = 0, _
                   Optional _ExtendLineWidthPixels As Double = 0, Optional _textOffsetPixels As Integer = 0)
        xStart = _xStart
        yStart = _yStart
        xEnd = _xEnd
        yEnd = _yEnd
        DimensionText = _DimensionText
        LineColor = _LineColor
        TextColor = _TextColor
        SelectedLineColor = _SelectedLineColor
        SelectedTextColor = _SelectedTextColor
        ' The Double argument is rounded to an Integer by banker's rounding, so 1.5 becomes 2 and
        ' 2.5 also becomes 2.
        PenWidthPixels = _PenWidthPixels
        Font = _Font
        capSize = _capSize
        Type = _Type
        text_placement = _text_placement
        text_rotation = _text_rotation
        textOffsetPixels = _textOffsetPixels
        ShowExtendLines = _ShowExtendLines
        extendDistance = _extendDistance
        ExtendLineWidthPixels = _ExtendLineWidthPixels
        Pstart_dimLine = New Point(xStart, yStart)
        Pend_dimLine = New Point(xEnd, yEnd)
    End Sub

    ''' <summary>
    ''' Sets and returns extendDistance: its size is the perpendicular distance from the point to
    ''' the measured line, and its sign marks the side. For example, start (0,0), end (10,0) and
    ''' point (5,3) give dist 3. The line is not vertical, so m = 0 and c = 0; P1.x &lt; P2.x and 3
    ''' &gt; 0, so the result is +3. A point at (5,-3) gives -3.
    ''' </summary>
    Public Function GetExtendDistanceForThirdPoint(Point As Point) As Double


        Dim dist As Double = Tools.DistanceBetweenPointAndLine(New Point(Point.x, Point.y), _
                                                               New Point(xStart, yStart), _
                                                               New Point(xEnd, yEnd))

        ' Each reference builds a fresh Segment from the measured points. A vertical segment has
        ' no slope, so its side is decided by x alone: left of an upward segment is positive.
        If GetSegment_MeasuringDistance.xEquals = True Then
            If GetSegment_MeasuringDistance.P1.y < GetSegment_MeasuringDistance.P2.y Then
                If Point.x < GetSegment_MeasuringDistance.P1.x Then
                    extendDistance = dist
                Else
                    extendDistance = -dist
                End If
            Else
                If Point.x < GetSegment_MeasuringDistance.P1.x Then
                    extendDistance = -dist
                Else
                    extendDistance = dist
                End If
            End If
        Else
            ' The slope and intercept are used as y = m*x + c; a point above a left-to-right
            ' segment is on its positive side.
            Dim m As Double = GetSegment_MeasuringDistance.lamda
            Dim c As Double = GetSegment_MeasuringDistance.b
            If GetSegment_MeasuringDistance.P1.x < GetSegment_MeasuringDistance.P2.x Then
                If Point.y > m * Point.x + c Then
                    extendDistance = dist
                Else
                    extendDistance = -dist
                End If
            Else
                If Point.y > m * Point.x + c Then
                    extendDistance = -dist
                Else
                    extendDistance = dist
                End If
            End If

        End If

        Return extendDistance


    End Function
    ''' <summary>
    ''' Returns the point at the current measured Distance from the start, in the direction of the
    ''' given point, so the line keeps its length while being swung toward it. For example, start
    ''' (0,0), length 5 and point (-3,-4) give atan(4/3) ≈ 0.927; x is left of the start, so π is
    ''' added, and the result is (-3,-4).
    ''' </summary>
    Public Function GetNewEndingPointForSpecifiedOtherPoint(Point As Point) As Point
        Dim dist As Double = Distance
        Dim origAngle As Double = Tools.GetAngleInDegrees((Point.y - yStart) / dist, (Point.x - xStart) / dist) / 180 * Math.PI
        ' Atan only covers -90° to 90°, so adding π for points left of the start gives the full
        ' circle. A point straight above or below yields ±Infinity, and Atan turns that into ±90°.
        origAngle = Math.Atan((Point.y - yStart) / (Point.x - xStart))
        If Point.x - xStart < 0 Then origAngle = origAngle + Math.PI
        Return New Point(xStart + Math.Cos(origAngle) * dist, yStart + Math.Sin(origAngle) * dist)
    End Function
    ''' <summary>
    ''' Compares only the four measured coordinates, by exact Double equality and only against the
    ''' exact DimensionLine type. A Nothing argument throws on GetType.
    ''' </summary>
    Public Overrides Function equals(ByVal obj As Object) As Boolean
        If obj.GetType Is GetType(DimensionLine) Then
            Dim other As DimensionLine = DirectCast(obj, DimensionLine)
            Return other.xStart = xStart And other.xEnd = xEnd And _
                    other.yStart = yStart And other.yEnd = yEnd
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Built from the drawn ends, so it reflects the last Draw for Linear lines.
    ''' </summary>
    Public Function GetSegment_DimensionLine() As Segment
        Return New Segment(Pstart_dimLine, Pend_dimLine, SegmentType.Straight, Nothing)
    End Function
    Public Function GetSegment_MeasuringDistance() As Segment
        Return New Segment(New Point(xStart, yStart), New Point(xEnd, yEnd), SegmentType.Straight, Nothing)
    End Function
    Public ReadOnly Property Distance As Double
        Get
            Return Math.Sqrt(Math.Pow((xStart - xEnd), 2) + Math.Pow((yStart - yEnd), 2))
        End Get
    End Property
    ''' <summary>
    ''' Hit test in world units with tolerance zeroDist. First it checks a bounding box widened by
    ''' zeroDist, skipping any axis along which the line is nearly flat. Then it measures the
    ''' vertical gap to y = lamda*x + b, or the horizontal gap for a near-vertical line. For
    ''' example, line (0,0)-(10,0) with zeroDist 0.5 hits p (5,0.3), since |0 - 0.3| &lt; 0.5, but
    ''' misses p (12,0), since 11.5 &gt; 10.
    ''' </summary>
    Public Function HitTest(p As Point, zeroDist As Double) As Boolean
        Dim boolx As Boolean = True
        Dim booly As Boolean = True
        If Math.Abs(Pstart_dimLine.x - Pend_dimLine.x) > zeroDist Then boolx = (p.x + zeroDist >= GetSegment_DimensionLine.minx And _
           p.x - zeroDist <= GetSegment_DimensionLine.maxx)
        If Math.Abs(Pstart_dimLine.y - Pend_dimLine.y) > zeroDist Then booly = (p.y + zeroDist >= GetSegment_DimensionLine.miny And _
           p.y - zeroDist <= GetSegment_DimensionLine.maxy)

        Dim bool_else As Boolean = boolx And booly
        If Math.Abs(Pstart_dimLine.x - Pend_dimLine.x) <= zeroDist Then
            Return Math.Abs(p.x - GetSegment_DimensionLine.P1.x) < zeroDist And _
                GetSegment_DimensionLine.P1.y + zeroDist >= GetSegment_DimensionLine.miny And _
                p.y - zeroDist <= GetSegment_DimensionLine.maxy And bool_else
        Else
            ' The gap is vertical, not perpendicular, so steep lines get a narrower band than
            ' shallow ones.
            Return Math.Abs(GetSegment_DimensionLine.lamda * p.x + GetSegment_DimensionLine.b - p.y) < zeroDist And bool_else
        End If


    End Function


    ''' <summary>
    ''' RotationDegrees is subtracted from the text angle in the two rotated text modes; geometry is
    ''' placed by the Graphics transform alone.
    ''' </summary>
    Public Sub Draw(g As Graphics, Optional RotationDegrees As Double = 0)
        ' Any exception ends drawing silently, leaving the remaining parts unpainted.
        Try
            Dim dist As Double = Tools.DistanceBetweenPoints(New Point(xStart, yStart), New Point(xEnd, yEnd))
            ' A zero-length or NaN line draws nothing, which also keeps the divisions by dist
            ' below finite.
            If dist = 0 Or Double.IsNaN(dist) Then Exit Sub
            Dim angleDegStartToEnd As Double
            ' GetAngleInDegrees takes the sine then the cosine of the direction; this angle from
            ' the drawn ends serves Radial lines.
            angleDegStartToEnd = Tools.GetAngleInDegrees((Pend_dimLine.y - Pstart_dimLine.y) / dist, _
                                                         (Pend_dimLine.x - Pstart_dimLine.x) / dist)
            Dim angle As Double = angleDegStartToEnd / 180 * Math.PI

            Dim angleStartToEnd As Double = Tools.GetAngleInDegrees((yEnd - yStart) / dist, (xEnd - xStart) / dist)
            ' A Linear line is rebuilt parallel to the measured points below, so it takes their
            ' angle rather than that of the line drawn last.
            If Type = DimensionLineType.Linear Then angleDegStartToEnd = angleStartToEnd : angle = angleStartToEnd / 180 * Math.PI

            '*********************************************************************
            ' POINTS IN DEVICE COORDINATE SYSTEM FOR DRAWING
            '*********************************************************************
            If Type = DimensionLineType.Linear Then
                ' The offset vector (0, extendDistance) is rotated by the measured line's angle
                ' and placed at each measured point, giving a parallel line. For example,
                ' (0,0)-(10,0) with extendDistance 3 gets drawn ends (0,3) and (10,3).
                Dim P_rotatedAboutDimLineStart As Point = New Point(0, extendDistance)


                Dim P_rotated As Point
                If True Then
                    P_rotated = P_rotatedAboutDimLineStart.RotateSystem(-angle)
                    Pstart_dimLine = P_rotated.TranslateOrigin(-xStart, -yStart)
                End If

                If True Then
                    P_rotatedAboutDimLineStart = New Point(0, extendDistance)
                    P_rotated = P_rotatedAboutDimLineStart.RotateSystem(-angle)
                    Pend_dimLine = P_rotated.TranslateOrigin(-xEnd, -yEnd)
                End If
            End If

            ' Slots 0 and 1 hold the measured points and slots 2 and 3 hold the drawn ends. The
            ' Transform property returns a copy, so mapping them to pixels leaves g unchanged.
            Dim ParrayF() As PointF = New PointF(4) {}
            ParrayF(0) = New PointF(xStart, yStart)
            ParrayF(1) = New PointF(xEnd, yEnd)
            ParrayF(2) = New PointF(Pstart_dimLine.x, Pstart_dimLine.y)
            ParrayF(3) = New PointF(Pend_dimLine.x, Pend_dimLine.y)
            ParrayF(4) = New PointF(0, 0)

            g.Transform.TransformPoints(ParrayF)

            ' ASSUME DOESNT CROSS ONE ANGLE - SO WE WANT THE SHORTEST ONE
            Dim ParrayF_Ellipse() As PointF = New PointF(3) {}

            Dim seg As Segment = Nothing
            ' The radial arc runs from the measured end around the start point to Pend_dimLine. An
            ' arc of 180° or more is rebuilt reversed to take the shorter way. A full 360° leaves
            ' the ellipse points at zero, so the extension arc below gets a zero-size rectangle
            ' and is skipped.
            If Type = DimensionLineType.Radial Then
                seg = New Segment(New Point(xEnd, yEnd), Pend_dimLine, SegmentType.CircleArc, New Point(xStart, yStart))
                If seg.TotalAngle <> 360 Then
                    If seg.TotalAngle >= 180 Then
                        seg = New Segment(seg.P2, seg.P1, SegmentType.CircleArc, seg.ArcCenter)
                    End If
                    ParrayF_Ellipse(0) = New PointF(seg.ArcCenter.x, seg.ArcCenter.y)
                    ' Centre minus radius on both axes; the rectangle built from it subtracts
                    ' twice the device radius from this corner's y to reach its top.
                    ParrayF_Ellipse(1) = New PointF(seg.ArcCenter.x - seg.Radius, _
                                                    seg.ArcCenter.y - seg.Radius)
                    ParrayF_Ellipse(2) = New PointF(seg.P1.x, seg.P1.y)
                    ParrayF_Ellipse(3) = New PointF(seg.P2.x, seg.P2.y)
                    g.Transform.TransformPoints(ParrayF_Ellipse)

                End If
            End If

            ' This is the on-screen length of the measured segment in pixels.
            Dim lengthPixels As Double = Math.Sqrt(Math.Pow(ParrayF(0).X - ParrayF(1).X, 2) + _
                                               Math.Pow(ParrayF(0).Y - ParrayF(1).Y, 2))

            ' From here on everything is in device pixels; the saved state is restored after the
            ' text.
            Dim gs As Drawing2D.GraphicsState
            gs = g.Save
            g.ResetTransform()


            Dim LineColorToUse As Color
            Dim TextColorToUse As Color

            If Selected = True Then
                LineColorToUse = SelectedLineColor
                TextColorToUse = SelectedTextColor
            Else
                LineColorToUse = LineColor
                TextColorToUse = TextColor
            End If


            ' Dash-dot extension lines run from each measured point to its drawn end for Linear,
            ' or along the arc for Radial.
            If ShowExtendLines Then
                Dim pdashed As Pen

                If Selected Then
                    pdashed = New Pen(SelectedLineColor)
                Else
                    pdashed = New Pen(LineColor)
                End If
                pdashed.DashStyle = Drawing2D.DashStyle.DashDot
                pdashed.Width = ExtendLineWidthPixels
                If Type = DimensionLineType.Linear Then
                    g.DrawLine(pdashed, ParrayF(0), ParrayF(2))
                    g.DrawLine(pdashed, ParrayF(1), ParrayF(3))

                Else

                    Dim radius As Double = Math.Sqrt(Math.Pow(ParrayF_Ellipse(0).X - ParrayF_Ellipse(2).X, 2) + _
                                                     Math.Pow(ParrayF_Ellipse(0).Y - ParrayF_Ellipse(2).Y, 2))
                    Dim rectanglef As RectangleF = New RectangleF(ParrayF_Ellipse(1).X, ParrayF_Ellipse(1).Y - 2 * radius, _
                                                                  2 * radius, 2 * radius)

                    If rectanglef.Width > 0 And rectanglef.Height > 0 Then
                        ' DrawArc measures angles clockwise in device space, so the segment's
                        ' start angle and sweep are negated.
                        g.DrawArc(pdashed, rectanglef, -seg.theta1, -seg.TotalAngle)
                    End If
                End If
            End If


            ' The end always gets the arrow choice; only Linear lines get a start arrow, because a
            ' Radial start gets a filled dot instead.
            Dim p As Pen = New Pen(LineColorToUse, PenWidthPixels)


            If showEndArrow Then
                p.EndCap = Drawing2D.LineCap.ArrowAnchor
                p.CustomEndCap = New Drawing2D.AdjustableArrowCap(capSize, capSize, True)
            Else
                p.EndCap = Drawing2D.LineCap.NoAnchor
            End If

            If Type = DimensionLineType.Linear Then
                If showStartArrow Then
                    p.StartCap = Drawing2D.LineCap.ArrowAnchor
                    p.CustomStartCap = New Drawing2D.AdjustableArrowCap(capSize, capSize, True)
                Else
                    p.StartCap = Drawing2D.LineCap.NoAnchor
                End If
            End If

            ' Text centres on the midpoint of the drawn ends in pixels, unless the short Radial
            ' case moves it.
            Dim xmid_textCenterRelativeToDimStart As Single = (ParrayF(2).X + ParrayF(3).X) / 2
            Dim ymid_textCenterRelativeToDimStart As Single = (ParrayF(2).Y + ParrayF(3).Y) / 2

            ' Short case: the measured length on screen is under 6 * capSize and both arrows are
            ' on. For example, with capSize 5 and lengthPixels 20, the fraction is 20/20 = 1. Each
            ' Linear stub then runs 4 * capSize = 20 px outward from its end, with the arrow tip
            ' at the end pointing inward, and no line is drawn between the ends.
            If lengthPixels < 6 * capSize And showStartArrow And showEndArrow Then
                Select Case Type
                    ' 2 LINEAR DIM LINE ARROWS GIVEN TEXT SIZE IS LESS THAN DOUBLE(ARROW SIZE) PLUS THE GAP INCREMENT, WHICH WE SET AT 6 * the capSize
                    Case DimensionLineType.Linear
                        'SHORTEN THE ARROWS
                        'THIS IS TO INCREMENT THE LENGTH OF THE START DIM LINE CAP FROM THE DIMLINESTART CLICK
                        'FRACTION MULTIPLIED BY THE DIMENSION IN QUESTION
                        Dim fractionOfLengthForEachDirection As Double = (4 * capSize) / lengthPixels
                        Dim p_StartLine As Pen = CType(p.Clone, Pen)
                        p_StartLine.EndCap = Drawing2D.LineCap.NoAnchor
                        Dim P_ShortenedAlongDimLine As PointF = New PointF
                        P_ShortenedAlongDimLine.X = ParrayF(2).X + (-fractionOfLengthForEachDirection) * (ParrayF(3).X - ParrayF(2).X)
                        P_ShortenedAlongDimLine.Y = ParrayF(2).Y + (-fractionOfLengthForEachDirection) * (ParrayF(3).Y - ParrayF(2).Y)
                        g.DrawLine(p_StartLine, ParrayF(2), P_ShortenedAlongDimLine)

                        'THIS IS TO REDUCE THE LENGTH OF THE END DIM LINE CAP FROM THE DIMLINEEND CLICK
                        'FRACTION MULTIPLIED BY THE DIMENSION IN QUESTION
                        Dim p_EndLine As Pen = CType(p.Clone, Pen)
                        p_EndLine.EndCap = Drawing2D.LineCap.NoAnchor
                        P_ShortenedAlongDimLine.X = ParrayF(2).X + (1 + fractionOfLengthForEachDirection) * (ParrayF(3).X - ParrayF(2).X)
                        P_ShortenedAlongDimLine.Y = ParrayF(2).Y + (1 + fractionOfLengthForEachDirection) * (ParrayF(3).Y - ParrayF(2).Y)
                        g.DrawLine(p_EndLine, ParrayF(3), P_ShortenedAlongDimLine)
                        ' NO RADIAL LINE SO WE NEED TO ADJUST CENTER PLACE TO SHORTEN FROM THE END ARROW INSTEAD OF CENTER IF THERE IS A RADIUS LINE
                    Case DimensionLineType.Radial
                        ' Radial draws one line from a point pushed back past the start by the
                        ' fraction of the drawn vector, out to the end arrow. The dot and the text
                        ' centre move with that new start.
                        Dim fractionOfLengthForEachDirection As Double = (4 * capSize) / lengthPixels
                        Dim p_StartLine As Pen = CType(p.Clone, Pen)
                        Dim P_ShortenedAlongDimLine As PointF = New PointF
                        P_ShortenedAlongDimLine.X = ParrayF(2).X + (-fractionOfLengthForEachDirection) * (ParrayF(3).X - ParrayF(2).X)
                        P_ShortenedAlongDimLine.Y = ParrayF(2).Y + (-fractionOfLengthForEachDirection) * (ParrayF(3).Y - ParrayF(2).Y)
                        g.DrawLine(p_StartLine, P_ShortenedAlongDimLine, ParrayF(3))

                        g.FillEllipse(New SolidBrush(LineColorToUse), P_ShortenedAlongDimLine.X - 1.5F * p.Width, P_ShortenedAlongDimLine.Y - 1.5F * p.Width, _
                                      3 * p.Width, 3 * p.Width)

                        xmid_textCenterRelativeToDimStart = (P_ShortenedAlongDimLine.X + ParrayF(3).X) / 2
                        ymid_textCenterRelativeToDimStart = (P_ShortenedAlongDimLine.Y + ParrayF(3).Y) / 2
                End Select

            Else
                ' Normal case: one line with its caps, plus the centre dot for Radial.
                g.DrawLine(p, ParrayF(2), ParrayF(3))


                If Type = DimensionLineType.Radial Then
                    g.FillEllipse(New SolidBrush(LineColorToUse), ParrayF(2).X - 1.5F * p.Width, ParrayF(2).Y - 1.5F * p.Width, _
                                  3 * p.Width, 3 * p.Width)
                End If
            End If


            Dim s As String = ""
            ' Numeric text is formatted by Number.ConvertToString; an empty string is not numeric
            ' and is drawn as it is.
            If IsNumeric(DimensionText) Then
                s = Number.ConvertToString(DimensionText)
            Else
                s = DimensionText
            End If
            Dim dSize As SizeF = g.MeasureString(s, Font)
            ' Moves the origin to the text centre so that the rotations below pivot there.
            g.TranslateTransform(xmid_textCenterRelativeToDimStart, ymid_textCenterRelativeToDimStart)

            Select Case text_rotation
                Case TextRotation.VerticalToDimLine
                    g.RotateTransform(-RotationDegrees)
                    g.RotateTransform(-angleDegStartToEnd + 90)
                    ' Over puts the text, ending textOffsetPixels before the centre, on the
                    ' negative side of the rotated frame; Below starts it textOffsetPixels past
                    ' the centre.
                    If text_placement = TextPlacement.OverDimLine Then
                        g.DrawString(s, Font, New SolidBrush(TextColorToUse), -dSize.Width - textOffsetPixels, -dSize.Height / 2)
                    Else
                        g.DrawString(s, Font, New SolidBrush(TextColorToUse), 0 + textOffsetPixels, -dSize.Height / 2)
                    End If
                    g.RotateTransform(angleDegStartToEnd - 90)
                    g.RotateTransform(RotationDegrees)
                Case TextRotation.AlignWithDimLine
                    g.RotateTransform(-RotationDegrees)
                    g.RotateTransform(-angleDegStartToEnd)


                    ' Text runs along the line; Over places it above the line by its height plus
                    ' the offset, and Below places it under.
                    If text_placement = TextPlacement.OverDimLine Then
                        g.DrawString(s, Font, New SolidBrush(TextColorToUse), -dSize.Width / 2, -dSize.Height - textOffsetPixels)
                    Else
                        g.DrawString(s, Font, New SolidBrush(TextColorToUse), -dSize.Width / 2, 0 + textOffsetPixels)
                    End If

                    g.RotateTransform(angleDegStartToEnd)
                    g.RotateTransform(RotationDegrees)

                ' The text box corners, padded by textOffsetPixels, are rotated into the line's
                ' frame. The code finds how far the box reaches across the line and shifts the
                ' text just clear of it. For example, with a horizontal line and 40 x 10 text at
                ' offset 2, the corners sit at y = ±7, so Over gives minPoint 7 and the text
                ' centre sits 7 px off the line. On steeper lines the width counts, so the shift
                ' grows.
                Case TextRotation.AlwaysHorizontal
                    Dim P_BL_DeviceOnly As Point = New Point(-dSize.Width / 2 - textOffsetPixels, dSize.Height / 2 + textOffsetPixels)
                    Dim P_BR_DeviceOnly As Point = New Point(dSize.Width / 2 + textOffsetPixels, dSize.Height / 2 + textOffsetPixels)
                    Dim P_TR_DeviceOnly As Point = New Point(dSize.Width / 2 + textOffsetPixels, -dSize.Height / 2 - textOffsetPixels)
                    Dim P_TL_DeviceOnly As Point = New Point(-dSize.Width / 2 - textOffsetPixels, -dSize.Height / 2 - textOffsetPixels)

                    P_BL_DeviceOnly = P_BL_DeviceOnly.RotateSystem(angle)
                    P_BR_DeviceOnly = P_BR_DeviceOnly.RotateSystem(angle)
                    P_TR_DeviceOnly = P_TR_DeviceOnly.RotateSystem(angle)
                    P_TL_DeviceOnly = P_TL_DeviceOnly.RotateSystem(angle)


                    Dim minPoint As Double = 0

                    If text_placement = TextPlacement.OverDimLine Then
                        If P_BL_DeviceOnly.y < 0 Then minPoint = Math.Max(minPoint, -P_BL_DeviceOnly.y)
                        If P_BR_DeviceOnly.y < 0 Then minPoint = Math.Max(minPoint, -P_BR_DeviceOnly.y)
                        If P_TR_DeviceOnly.y < 0 Then minPoint = Math.Max(minPoint, -P_TR_DeviceOnly.y)
                        If P_TL_DeviceOnly.y < 0 Then minPoint = Math.Max(minPoint, -P_TL_DeviceOnly.y)
                    Else
                        If P_BL_DeviceOnly.y > 0 Then minPoint = Math.Max(minPoint, P_BL_DeviceOnly.y)
                        If P_BR_DeviceOnly.y > 0 Then minPoint = Math.Max(minPoint, P_BR_DeviceOnly.y)
                        If P_TR_DeviceOnly.y > 0 Then minPoint = Math.Max(minPoint, P_TR_DeviceOnly.y)
                        If P_TL_DeviceOnly.y > 0 Then minPoint = Math.Max(minPoint, P_TL_DeviceOnly.y)
                    End If


                    ' Rotates into the line's frame, shifts along its normal, then rotates back,
                    ' so the text moves perpendicular to the line yet is drawn horizontally.
                    g.RotateTransform(-angleDegStartToEnd)
                    If text_placement = TextPlacement.OverDimLine Then
                        g.TranslateTransform(0, -minPoint)
                    Else
                        g.TranslateTransform(0, minPoint)
                    End If
                    g.RotateTransform(angleDegStartToEnd)

                    g.DrawString(s, Font, New SolidBrush(TextColorToUse), -dSize.Width / 2, -dSize.Height / 2)


            End Select

            g.Restore(gs)


        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Multiplies every coordinate and length by factor, as when the section's length unit
    ''' changes; a numeric text, the measured length, is multiplied with them.
    ''' </summary>
    Public Sub Scale(factor As Double)
        ' Only world values scale; the pixel widths, cap size and font are untouched.
        xStart *= factor : yStart *= factor : xEnd *= factor : yEnd *= factor
        Pstart_dimLine = Pstart_dimLine.Scale(factor)
        Pend_dimLine = Pend_dimLine.Scale(factor)
        extendDistance *= factor
        ' CStr and CDbl use the current culture; for example, "2.5" scaled by 1000 becomes "2500".
        If IsNumeric(DimensionText) Then DimensionText = CStr(CDbl(DimensionText) * factor)
    End Sub
    '------------------------------------------------------------------------------------
    'CLONE
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim dimLin As DimensionLine = New DimensionLine(xStart, yStart, xEnd, yEnd, DimensionText, LineColor, _
                                                        TextColor, SelectedLineColor, _
                                                        SelectedTextColor, PenWidthPixels, _
                                                        Font, capSize, Type, text_placement, text_rotation, _
                                                        ShowExtendLines, extendDistance, ExtendLineWidthPixels, 0)


        ' Copies the drawn ends over those the constructor set from the measured points, so the
        ' clone keeps this line's offset.
        dimLin.Pstart_dimLine = Pstart_dimLine.Clone

        dimLin.Pend_dimLine = Pend_dimLine.Clone

        dimLin.ExtendLineWidthPixels = ExtendLineWidthPixels

        ' Selection and arrow flags are not constructor parameters, so they are copied here.
        dimLin.Selected = Selected
        dimLin.showStartArrow = showStartArrow
        dimLin.showEndArrow = showEndArrow

        Return dimLin

    End Function

    ''' <summary>
    ''' Adds Type and DimensionText to the measured-point test of equals; colours, font, offsets and
    ''' drawn ends are not compared. A Nothing argument throws.
    ''' </summary>
    Public Function DeepEquals(v As DimensionLine) As Boolean Implements IDeepEquals(Of DimensionLine).DeepEquals
        Return v.Type = Type AndAlso v.xStart = xStart AndAlso v.xEnd = xEnd AndAlso _
                v.yStart = yStart AndAlso v.yEnd = yEnd AndAlso v.DimensionText = DimensionText
    End Function


End Class
