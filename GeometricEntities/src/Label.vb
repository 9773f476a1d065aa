' Draws a text label in a box sized in pixels around a world-space centre point, with an arrow
' from a world-space anchor to the nearest midpoint of the box's sides. Draw measures the text,
' builds the box in device pixels, and stores the box's world extent in private fields. HitTest
' and DiagonalSegment read those fields, so they reflect the last Draw and are all zero before the
' first one. Scale, Clone, equals and DeepEquals work on the two points and, for DeepEquals, the
' text.
Imports System.Drawing
Imports GeneralTools
Imports Geometry
Imports Point = Geometry.Point

<Serializable()> _
Public Class Label
    Implements ICloneable
    Implements IDeepEquals(Of Label)

    Public LineColor As Color
    Public SelectedLineColor As Color
    Public TextColor As Color
    Public SelectedTextColor As Color
    Public LabelText As String
    ''' <summary>
    ''' World point the arrow's tip sits on; it stays Nothing until a caller sets it.
    ''' </summary>
    Public ArrowPoint As Point
    ''' <summary>
    ''' World point the text and its box are centred on.
    ''' </summary>
    Public LabelCenterPoint As Point
    Public Font As Font
    ''' <summary>
    ''' Arrow cap size and box padding, both in pixels.
    ''' </summary>
    Public capSize As Integer = 6
    Public textOffsetToBox As Integer = 0
    Public Selected As Boolean = False

    ''' <summary>
    ''' World-space extent of the box from the last Draw; a label with empty text keeps its previous
    ''' extent.
    ''' </summary>
    Private xmin As Double
    Private xmax As Double
    Private ymin As Double
    Private ymax As Double

    ''' <summary>
    ''' Creates a new label with the given text, colours and font
    ''' </summary>
    Public Sub New(_LabelText As String, _LineColor As Color, _TextColor As Color, _
                   _SelectedLineColor As Color, _SelectedTextColor As Color, _
                   _Font As Font)
        LabelText = _LabelText
        LineColor = _LineColor
        SelectedLineColor = _SelectedLineColor
        TextColor = _TextColor
        SelectedTextColor = _SelectedTextColor
        Font = _Font
    End Sub
    ''' <summary>
    ''' Compares only the two points, not the text or colours; a Nothing argument or a Nothing
    ''' ArrowPoint throws.
    ''' </summary>
    Public Overrides Function equals(ByVal obj As Object) As Boolean
        If obj.GetType Is GetType(Label) Then
            Dim other As Label = DirectCast(obj, Label)
            Return (ArrowPoint.equals(other.ArrowPoint) And _
                    LabelCenterPoint.equals(other.LabelCenterPoint))
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Inclusive test against the stored box; when it fails, the function ends without a Return and
    ''' yields VB's default of False. It needs xmin ≤ xmax and ymin ≤ ymax, which holds when the
    ''' world transform maps the device lower-left corner to world lower-left.
    ''' </summary>
    Public Function HitTest(p As Point) As Boolean
        If p.x >= xmin And p.x <= xmax And _
           p.y >= ymin And p.y <= ymax Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Runs corner to corner across the stored box.
    ''' </summary>
    Public Function DiagonalSegment() As Segment
        Return New Segment(New Point(xmin, ymin), New Point(xmax, ymax), SegmentType.Straight, Nothing)
    End Function
    Public Sub Draw(g As Graphics)
        Try
            Dim LineColorToUse As Color
            Dim TextColorToUse As Color
            If Selected = True Then
                LineColorToUse = SelectedLineColor
                TextColorToUse = SelectedTextColor
            Else
                LineColorToUse = LineColor
                TextColorToUse = TextColor
            End If
            ' Empty text draws nothing and leaves the stored extent unchanged.
            If LabelText = "" Then Exit Sub

            Dim ParrayF() As PointF = New PointF(1) {}
            ParrayF(0) = New PointF(ArrowPoint.x, ArrowPoint.y)
            ParrayF(1) = New PointF(LabelCenterPoint.x, LabelCenterPoint.y)
            ' The Transform property returns a copy, so only the array is mapped: slot 0 is the
            ' arrow tip and slot 1 is the centre, both in pixels.
            g.Transform.TransformPoints(ParrayF)

            ' Measured without the world transform, as DimensionLine does: under Mono's libgdiplus a
            ' measure through the model's scale breaks the Graphics for all later drawing.
            Dim gsMeasure As Drawing2D.GraphicsState = g.Save
            g.ResetTransform()
            Dim textSize As SizeF = g.MeasureString(LabelText, Font)
            g.Restore(gsMeasure)
            ' Corners in device pixels, where y grows downward: P1 bottom-left, P2 bottom-right,
            ' P3 top-right, P4 top-left, each padded by textOffsetToBox.
            Dim P1_LabelSurroundBox_DeviceOnly As Point _
                = New Point(ParrayF(1).X - textSize.Width / 2 - textOffsetToBox, ParrayF(1).Y + textSize.Height / 2 + textOffsetToBox)
            Dim P2_LabelSurroundBox_DeviceOnly As Point _
                = New Point(ParrayF(1).X + textSize.Width / 2 + textOffsetToBox, ParrayF(1).Y + textSize.Height / 2 + textOffsetToBox)
            Dim P3_LabelSurroundBox_DeviceOnly As Point _
                = New Point(ParrayF(1).X + textSize.Width / 2 + textOffsetToBox, ParrayF(1).Y - textSize.Height / 2 - textOffsetToBox)
            Dim P4_LabelSurroundBox_DeviceOnly As Point _
                = New Point(ParrayF(1).X - textSize.Width / 2 - textOffsetToBox, ParrayF(1).Y - textSize.Height / 2 - textOffsetToBox)


            ' Side midpoints south, east, north and west, the candidate ends for the arrow.
            Dim P_S_DeviceOnly As Point = New Point(ParrayF(1).X, ParrayF(1).Y + textSize.Height / 2 + textOffsetToBox)
            Dim P_E_DeviceOnly As Point = New Point(ParrayF(1).X + textSize.Width / 2 + textOffsetToBox, ParrayF(1).Y)
            Dim P_N_DeviceOnly As Point = New Point(ParrayF(1).X, ParrayF(1).Y - textSize.Height / 2 - textOffsetToBox)
            Dim P_W_DeviceOnly As Point = New Point(ParrayF(1).X - textSize.Width / 2 - textOffsetToBox, ParrayF(1).Y)

            Dim Parray() As PointF = New PointF(1) {}
            Parray(0) = New PointF(P1_LabelSurroundBox_DeviceOnly.x, P1_LabelSurroundBox_DeviceOnly.y)
            Parray(1) = New PointF(P3_LabelSurroundBox_DeviceOnly.x, P3_LabelSurroundBox_DeviceOnly.y)
            ' The copy is inverted, which leaves g unchanged, to map the bottom-left and top-right
            ' corners back to world units for HitTest.
            With g.Transform : .Invert() : .TransformPoints(Parray) : End With
            xmin = Parray(0).X
            xmax = Parray(1).X
            ymin = Parray(0).Y
            ymax = Parray(1).Y


            ' Picks the midpoint nearest the arrow tip; a tie keeps the earlier side in the order
            ' S, E, N, W. For example, a tip straight above the box on screen picks N.
            Dim P_ArrowPoint As Point = New Point(ParrayF(0).X, ParrayF(0).Y)
            Dim P_Line_end As Point
            Dim shortestDistance As Double = Tools.DistanceBetweenPoints(P_ArrowPoint, P_S_DeviceOnly)
            P_Line_end = P_S_DeviceOnly
            Dim checkDistance As Double
            checkDistance = Tools.DistanceBetweenPoints(P_ArrowPoint, P_E_DeviceOnly)
            If checkDistance < shortestDistance Then
                shortestDistance = checkDistance
                P_Line_end = P_E_DeviceOnly
            End If
            checkDistance = Tools.DistanceBetweenPoints(P_ArrowPoint, P_N_DeviceOnly)
            If checkDistance < shortestDistance Then
                shortestDistance = checkDistance
                P_Line_end = P_N_DeviceOnly
            End If
            checkDistance = Tools.DistanceBetweenPoints(P_ArrowPoint, P_W_DeviceOnly)
            If checkDistance < shortestDistance Then
                shortestDistance = checkDistance
                P_Line_end = P_W_DeviceOnly
            End If

            ' Reset so the box, arrow and text are drawn in pixels and keep their size under zoom.
            Dim gs As Drawing2D.GraphicsState
            gs = g.Save
            g.ResetTransform()

            g.DrawLine(New Pen(LineColorToUse, 1), _
                       CSng(P1_LabelSurroundBox_DeviceOnly.x), CSng(P1_LabelSurroundBox_DeviceOnly.y), _
                       CSng(P2_LabelSurroundBox_DeviceOnly.x), CSng(P2_LabelSurroundBox_DeviceOnly.y))
            g.DrawLine(New Pen(LineColorToUse, 1), _
                       CSng(P2_LabelSurroundBox_DeviceOnly.x), CSng(P2_LabelSurroundBox_DeviceOnly.y), _
                       CSng(P3_LabelSurroundBox_DeviceOnly.x), CSng(P3_LabelSurroundBox_DeviceOnly.y))
            g.DrawLine(New Pen(LineColorToUse, 1), _
                       CSng(P3_LabelSurroundBox_DeviceOnly.x), CSng(P3_LabelSurroundBox_DeviceOnly.y), _
                       CSng(P4_LabelSurroundBox_DeviceOnly.x), CSng(P4_LabelSurroundBox_DeviceOnly.y))
            g.DrawLine(New Pen(LineColorToUse, 1), _
                       CSng(P4_LabelSurroundBox_DeviceOnly.x), CSng(P4_LabelSurroundBox_DeviceOnly.y), _
                       CSng(P1_LabelSurroundBox_DeviceOnly.x), CSng(P1_LabelSurroundBox_DeviceOnly.y))

            ' The arrow cap is on the start, because the line runs from the tip to the box; False
            ' makes an open arrowhead.
            Dim p As Pen = New Pen(LineColorToUse, 1)
            p.StartCap = Drawing2D.LineCap.ArrowAnchor
            p.CustomStartCap = New Drawing2D.AdjustableArrowCap(capSize, capSize, False)
            'use below to display arrow (DEVICE)
            If HitTest(ArrowPoint) = False Then
                g.DrawLine(p, ParrayF(0).X, ParrayF(0).Y, CSng(P_Line_end.x), CSng(P_Line_end.y))
            End If
            ' Text is centred on the centre point using the size measured above.
            g.DrawString(LabelText, Font, New SolidBrush(TextColorToUse), ParrayF(1).X - textSize.Width / 2, _
                         ParrayF(1).Y - textSize.Height / 2)
            g.Restore(gs)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Multiplies both points by factor, as when the section's length unit changes.
    ''' </summary>
    Public Sub Scale(factor As Double)
        ' The stored box extent is not scaled and stays stale until the next Draw.
        ArrowPoint = ArrowPoint.Scale(factor)
        LabelCenterPoint = LabelCenterPoint.Scale(factor)
    End Sub
    '------------------------------------------------------------------------------------
    'CLONE
    Public Function Clone() As Object Implements ICloneable.Clone

        ' capSize, textOffsetToBox and Selected are not passed, so the clone starts with 6, 0 and
        ' False.
        Dim lab As Label = New Label(LabelText, LineColor, TextColor, _
                                     SelectedLineColor, SelectedTextColor, _
                                     Font)
        lab.ArrowPoint = ArrowPoint.Clone
        lab.LabelCenterPoint = LabelCenterPoint.Clone

        Return lab
    End Function

    ''' <summary>
    ''' A point that is Nothing on both labels counts as equal, and Nothing on only one counts as
    ''' different. Otherwise Point.equals decides, and the text must also match.
    ''' </summary>
    Public Function DeepEquals(v As Label) As Boolean Implements IDeepEquals(Of Label).DeepEquals
        Dim nodesAreSame1 As Boolean
        Dim nodesAreSame2 As Boolean
        If v.ArrowPoint Is Nothing And ArrowPoint Is Nothing Then
            nodesAreSame1 = True
        ElseIf (v.ArrowPoint Is Nothing Or ArrowPoint Is Nothing) Then
            nodesAreSame1 = False
        Else
            nodesAreSame1 = v.ArrowPoint.equals(ArrowPoint)
        End If

        If v.LabelCenterPoint Is Nothing And LabelCenterPoint Is Nothing Then
            nodesAreSame2 = True
        ElseIf v.LabelCenterPoint Is Nothing Or LabelCenterPoint Is Nothing Then
            nodesAreSame2 = False
        Else
            nodesAreSame2 = v.LabelCenterPoint.equals(LabelCenterPoint)
        End If

        Return nodesAreSame1 AndAlso nodesAreSame2 = True AndAlso v.LabelText = LabelText
    End Function
End Class
