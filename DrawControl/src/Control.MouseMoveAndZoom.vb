' Mouse input and zoom handling for the drawing control. Mouse moves refresh the snap position
' and, depending on which operation is active, pan the view window VO, drag moved or copied
' figures, or rebuild a mirror preview. Mouse-up ends panning, and the wheel calls ZoomIn or
' ZoomOut. FullZoom fits VO around the figures, the result diagrams and the dimension lines, while
' ZoomIn and ZoomOut shrink or grow VO by a fixed pixel step. Each change to VO or to the figures
' is followed by Refresh so the control redraws with the new state.
Imports Section.FillFactory
Imports Parameters
Imports System.ComponentModel
Imports Section
Imports Geometry
Imports GeometricEntities.Figure.TextString
Imports NumberFormatter
Imports GeneralTools.AutoCAD

Partial Public Class Control
    Inherits System.Windows.Forms.UserControl


    Private Sub UserControl1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ' The control is redrawn only when the device position actually changes, so repeated
        ' events at the same pixel cause no extra repaint.
        If CurrentSnapPointDevice.x <> e.X Or CurrentSnapPointDevice.y <> e.Y Then
            Dim PreviousPoint As New Point(CurrentSnapPointDevice.x, CurrentSnapPointDevice.y)
            CurrentSnapPointDevice.x = e.X
            CurrentSnapPointDevice.y = e.Y
            Me.Refresh()   'Redraw control
        End If


        ' The window is shifted against the offset from the pan start, so the drawing follows the
        ' cursor; for example, dx = 2 turns an x range of 0..10 into -2..8.
        If PanViewStarted Then
            Dim dx = CurrentPoint.X - StartPointPanView.X
            Dim dy = CurrentPoint.Y - StartPointPanView.Y
            VO.xmin = VO.xmin - dx
            VO.xmax = VO.xmax - dx
            VO.ymin = VO.ymin - dy
            VO.ymax = VO.ymax - dy
            Me.Refresh()
        End If

        ' Each event translates the figures only by the motion since the previous event, because
        ' the starting point is reset to the current point afterwards; moving from x = 5 to 7 and
        ' then to 8 translates by 2 and then by 1.
        If MovePolygonStarted Then
            For Each p As GeometricEntities.IFigure In MovedPolygons
                Dim dx = CurrentPoint.X - MovePolygonStartingPoint.x
                Dim dy = CurrentPoint.Y - MovePolygonStartingPoint.y
                p.Translate(dx, dy)
            Next
            MovePolygonStartingPoint.x = CurrentPoint.X
            MovePolygonStartingPoint.y = CurrentPoint.Y
            Me.Refresh()
        End If

        ' Copies follow the cursor with the same incremental scheme as moved figures, using their
        ' own starting point.
        If CopyPolygonStarted Then

            For Each p As GeometricEntities.IFigure In CopiedPolygons
                Dim dx = CurrentPoint.X - CopyPolygonStartingPoint.x
                Dim dy = CurrentPoint.Y - CopyPolygonStartingPoint.y
                p.Translate(dx, dy)
            Next

            CopyPolygonStartingPoint.x = CurrentPoint.X
            CopyPolygonStartingPoint.y = CurrentPoint.Y
            Me.Refresh()
        End If

        ' The mirror preview needs both the mirror flag and a first axis point; the cursor
        ' supplies the second point on every move.
        If (Flags.MirrorSelectedPols And MirrorAxisP1Specified) Then
            Dim p2 As New Point(CurrentPoint.X, CurrentPoint.Y)
            Dim MirrorAxis As New GeometricEntities.SingleSegment(New Geometry.Segment(MirrorAxisP1, p2, Geometry.SegmentType.Straight, Nothing))
            ' A zero-length axis is skipped and the last preview is kept. Otherwise the preview is
            ' rebuilt from fresh clones, so the stored figures stay unchanged and mirrors do not
            ' pile up.
            If Not MirrorAxisP1.Equals(p2) Then
                MirroredPolygons.Clear()
                For Each i As Integer In SelectedPolygonIndeces
                    Dim fig As GeometricEntities.IFigure = CType(Section.GeometricData.Figures(i).Clone(), GeometricEntities.IFigure)
                    fig.Mirror(MirrorAxis)
                    MirroredPolygons.Add(fig)
                Next
            End If
            Me.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Only panning ends here; move, copy and mirror states are left as they are.
    ''' </summary>
    Private Sub Control_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If PanViewStarted Then
            PanViewStarted = False
            Flags.PanView = False
        End If
    End Sub

    ''' <summary>
    ''' Only the sign of Delta matters: positive zooms in, while zero or negative zooms out.
    ''' </summary>
    Private Sub UserControl1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If Parameters.zoomOnScroll Then
            If CSng(e.Delta / 100) > 0 Then Call ZoomIn() Else Call ZoomOut()
        End If
    End Sub

    ''' <summary>
    ''' Fits VO to the content and adds a margin. forceRefresh = False lets a caller set the window
    ''' without repainting.
    ''' </summary>
    Public Sub FullZoom(Optional forceRefresh As Boolean = True, Optional includeAxesStartPoint As Boolean = False)

        Dim View_Height, View_Width As Double
        Dim ymin As Double, xmax As Double, ymax As Double, xmin As Double

        ' The fallback window is 1 m square (±0.5 m), converted into the section's length unit.
        Dim DefaultHalfDim As Double = UnitsConverter.ConvertLength(0.5, UnitsEnums.Length.m, Section.Units.Length)
        ' VO starts from the default window before FindViewLimits runs, so any use of the window
        ' during that call does not depend on the previous zoom.
        VO.xmin = -DefaultHalfDim
        VO.xmax = DefaultHalfDim
        VO.ymin = -DefaultHalfDim
        VO.ymax = DefaultHalfDim

        ' The limits from FindViewLimits form the base box; every later step only widens it
        ' through Math.Max and Math.Min.
        FindViewLimits(0.0, xmin, xmax, ymin, ymax)
        ' With no figures the default box is used and the diagram, axis, contour and ruler extents
        ' are skipped, but dimension lines are still added below.
        If Section.GeometricData.Figures.Count = 0 Then
            xmin = -DefaultHalfDim
            xmax = DefaultHalfDim
            ymin = -DefaultHalfDim
            ymax = DefaultHalfDim
        Else
            ' The strain diagram corners are built in a frame aligned with the neutral axis and
            ' rotated by -theta into section coordinates before they widen the box.
            If Parameters.DrawStrainDiagram AndAlso Parameters.DeformedResultsToDraw IsNot Nothing Then
                Dim theta As Double = Parameters.DeformedResultsToDraw.NeutralAxisInfo.theta
                Dim end_first As New Point((max_xNA + VO.c1 + VO.c2 + VO.gap), min_yNA)
                end_first = end_first.RotateSystem(-theta)
                Dim end_last As New Point((x_end_StrainDiagram + VO.gap + LengthResultandsArrow), min_yNA)
                end_last = end_last.RotateSystem(-theta)
                Dim end_first_max As New Point((max_xNA + VO.c1 + VO.c2 + VO.gap), max_yNA)
                end_first_max = end_first_max.RotateSystem(-theta)
                Dim end_last_max As New Point((x_end_StrainDiagram + VO.gap + LengthResultandsArrow), max_yNA)
                end_last_max = end_last_max.RotateSystem(-theta)

                Dim x_limit_nA As New Point(min_xNA - VO.c1 - TextExtend_NA, yna)
                x_limit_nA = x_limit_nA.RotateSystem(-theta)
                Dim p1 As New Point(min_xNA - VO.c1, min_yNA)
                p1 = p1.RotateSystem(-theta)
                Dim p2 As New Point(min_xNA - VO.c1, max_yNA)
                p2 = p2.RotateSystem(-theta)

                xmax = Math.Max(xmax, end_first.x)
                xmin = Math.Min(xmin, end_first.x)
                ymax = Math.Max(ymax, end_first.y)
                ymin = Math.Min(ymin, end_first.y)

                xmax = Math.Max(xmax, end_last.x)
                xmin = Math.Min(xmin, end_last.x)
                ymax = Math.Max(ymax, end_last.y)
                ymin = Math.Min(ymin, end_last.y)

                xmax = Math.Max(xmax, end_first_max.x)
                xmin = Math.Min(xmin, end_first_max.x)
                ymax = Math.Max(ymax, end_first_max.y)
                ymin = Math.Min(ymin, end_first_max.y)

                xmax = Math.Max(xmax, end_last_max.x)
                xmin = Math.Min(xmin, end_last_max.x)
                ymax = Math.Max(ymax, end_last_max.y)
                ymin = Math.Min(ymin, end_last_max.y)

                ' The label extent on the neutral axis counts only when the axis crosses the
                ' section.
                If Not NA_OutsideOfSection Then
                    xmax = Math.Max(xmax, x_limit_nA.x)
                    xmin = Math.Min(xmin, x_limit_nA.x)
                    ymax = Math.Max(ymax, x_limit_nA.y)
                    ymin = Math.Min(ymin, x_limit_nA.y)
                End If

                xmax = Math.Max(xmax, p1.x)
                xmin = Math.Min(xmin, p1.x)
                ymax = Math.Max(ymax, p1.y)
                ymin = Math.Min(ymin, p1.y)

                xmax = Math.Max(xmax, p2.x)
                xmin = Math.Min(xmin, p2.x)
                ymax = Math.Max(ymax, p2.y)
                ymin = Math.Min(ymin, p2.y)
            End If

            ' The box is widened by both ends of the drawn neutral-axis line and by the start of
            ' its label, all rotated the same way as the strain diagram.
            If Parameters.DrawNeutralAxis And Not NA_OutsideOfSection AndAlso Parameters.DeformedResultsToDraw IsNot Nothing Then

                Dim theta As Double = Parameters.DeformedResultsToDraw.NeutralAxisInfo.theta

                Dim p2 As New Point(min_xNA - VO.c1, yna)
                p2 = p2.RotateSystem(-theta)
                Dim p3 As New Point(max_xNA + VO.c1 + VO.c2, yna)
                p3 = p3.RotateSystem(-theta)
                Dim p6 As New Point(min_xNA - VO.c1 - TextExtend_NA, yna)
                p6 = p6.RotateSystem(-theta)

                xmax = Math.Max(xmax, p2.x)
                xmin = Math.Min(xmin, p2.x)
                ymax = Math.Max(ymax, p2.y)
                ymin = Math.Min(ymin, p2.y)

                xmax = Math.Max(xmax, p3.x)
                xmin = Math.Min(xmin, p3.x)
                ymax = Math.Max(ymax, p3.y)
                ymin = Math.Min(ymin, p3.y)

                xmax = Math.Max(xmax, p6.x)
                xmin = Math.Min(xmin, p6.x)
                ymax = Math.Max(ymax, p6.y)
                ymin = Math.Min(ymin, p6.y)


            End If

            ' Contour scale text widens only the right side, while ruler values widen all four
            ' sides.
            If sx <> 0 Then 'This condition is true only if a strain/stress or deformed shape has been drawn.
                If Parameters.ShowStressStrainContour Then
                    xmax = xmax + maximumContourScaleValueWidth
                End If
                If Parameters.DrawRuler Then
                    xmax = xmax + MaximumWidthVerticalRulerValues
                    xmin = xmin - MaximumWidthVerticalRulerValues
                    ymax = ymax + MaximumHeightHorizontalRulerValues
                    ymin = ymin - MaximumHeightHorizontalRulerValues
                End If
            End If
        End If
        ' Both endpoints of every dimension line are included, even when there are no figures.
        If Parameters.showDimensionLines Then 'this is to customize the visualization of the image when a dimension line of great size is drawn
            For Each d As GeometricEntities.DimensionLine In Section.GeometricData.DimensionLines
                xmax = Math.Max(xmax, d.GetSegment_DimensionLine.P1.x)
                xmin = Math.Min(xmin, d.GetSegment_DimensionLine.P1.x)
                ymax = Math.Max(ymax, d.GetSegment_DimensionLine.P1.y)
                ymin = Math.Min(ymin, d.GetSegment_DimensionLine.P1.y)
                xmax = Math.Max(xmax, d.GetSegment_DimensionLine.P2.x)
                xmin = Math.Min(xmin, d.GetSegment_DimensionLine.P2.x)
                ymax = Math.Max(ymax, d.GetSegment_DimensionLine.P2.y)
                ymin = Math.Min(ymin, d.GetSegment_DimensionLine.P2.y)
            Next
        End If

        ' When both bounds are exactly zero on either axis, the box has no extent there, so the
        ' default window is used instead.
        If (xmax = 0 And xmin = 0) Or (ymax = 0 And ymin = 0) Then
            xmin = -DefaultHalfDim
            xmax = DefaultHalfDim
            ymin = -DefaultHalfDim
            ymax = DefaultHalfDim
        End If

        ' This keeps the origin visible, for example to show where the axes start.
        If includeAxesStartPoint Then
            xmin = Math.Min(xmin, 0)
            xmax = Math.Max(xmax, 0)
            ymin = Math.Min(ymin, 0)
            ymax = Math.Max(ymax, 0)
        End If

        View_Width = xmax - xmin
        View_Height = ymax - ymin

        Dim viewMargin As Double

        ' Each side gets the same margin, 1/30 of the larger extent; width 3 and height 1.5 give a
        ' margin of 0.1.
        viewMargin = Math.Max(View_Width / 30, View_Height / 30)

        VO.ymax = ymax + viewMargin
        VO.ymin = ymin - viewMargin
        VO.xmax = xmax + viewMargin
        VO.xmin = xmin - viewMargin

        If forceRefresh Then
            Me.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Widens the window by ZoomStep_pixels on each side. Nothing happens unless the window is at
    ''' least 5 pixels wide and 5 pixels high in world units.
    ''' </summary>
    Sub ZoomOut()
        Dim view_width = VO.xmax - VO.xmin
        Dim view_height = VO.ymax - VO.ymin
        If view_width >= PixelsToWorldHorizontal(5) And view_height >= PixelsToWorldVertical(5) Then
            VO.xmin = VO.xmin - PixelsToWorldHorizontal(ZoomStep_pixels)
            VO.xmax = VO.xmax + PixelsToWorldHorizontal(ZoomStep_pixels)
            ' The vertical step is scaled by sx/sy, so with equal scale factors both axes change
            ' by the same world amount.
            VO.ymax = VO.ymax + PixelsToWorldVertical(ZoomStep_pixels) * (sx / sy)
            VO.ymin = VO.ymin - PixelsToWorldVertical(ZoomStep_pixels) * (sx / sy)

            Me.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Narrows the window by one step on each side, but only if min stays below max on both axes
    ''' afterwards, so the window never collapses or inverts.
    ''' </summary>
    Sub ZoomIn()


        If VO.xmin + PixelsToWorldHorizontal(ZoomStep_pixels) < VO.xmax - PixelsToWorldHorizontal(ZoomStep_pixels) AndAlso _
              VO.ymin + PixelsToWorldVertical(ZoomStep_pixels) < VO.ymax - PixelsToWorldVertical(ZoomStep_pixels) Then
            VO.xmin = VO.xmin + PixelsToWorldHorizontal(ZoomStep_pixels)
            VO.xmax = VO.xmax - PixelsToWorldHorizontal(ZoomStep_pixels)
            ' The vertical shrink uses the same sx/sy scaling as ZoomOut, so a zoom in followed by
            ' a zoom out restores the window when the scales are unchanged.
            VO.ymax = VO.ymax - PixelsToWorldVertical(ZoomStep_pixels) * (sx / sy)
            VO.ymin = VO.ymin + PixelsToWorldVertical(ZoomStep_pixels) * (sx / sy)
            Me.Refresh()
        End If

    End Sub

End Class
