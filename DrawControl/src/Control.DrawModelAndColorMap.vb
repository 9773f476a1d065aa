' Deletes selected entities, rebuilds the snap candidate points, and renders the section model
' with an optional stress contour, colour scale, highlighted points, reinforcement numbers,
' dimension lines and labels. Stress colouring has three steps: CreateColorMap builds a 64-entry
' ARGB table in cmap, FillColorsForDividedPols stores one colour per divided polygon in colors in
' enumeration order, and AddColor maps a stress linearly onto the table. DrawModel calls these
' lazily, so cmap must exist before AddColor runs and colors must stay aligned with
' Section.DividedPolgygons. After removing figures, DeleteSelected refreshes the snap lists and
' IntersectionPoints. DrawModel also moves the dimension line or label being edited to
' CurrentPoint while drawing.
Option Explicit On
Imports GeometricEntities
Imports NumberFormatter

Partial Public Class Control
    Inherits UserControl


#Region "Fields - Drawing"


#End Region

#Region "Fields - Snapping"

#End Region

#Region "Methods - Public Do"


    ''' <summary>
    ''' Removes all selected (and erasable) polygons, label or dimension lines
    ''' </summary>
    Public Sub DeleteSelected(Optional onlyDimLinesAndLables As Boolean = False)

        ' When deletion is disabled the method returns before raising PossibleModelChange or
        ' refreshing, so nothing changes at all.
        If Not Me.Parameters.CanDelete Then Return


        Dim i As Integer
        Dim cntr As Integer

        ' With onlyDimLinesAndLables set, figures are kept, and the selection, snap points and
        ' intersection points are left untouched further down.
        If Not onlyDimLinesAndLables Then

            ' Indices are collected first and removed afterwards, so the collection is not
            ' modified while For Each is enumerating it.
            Dim IndecesList As New List(Of Integer)

            i = 0
            For Each figure As IFigure In Section.GeometricData.Figures
                If figure.Selected Then
                    IndecesList.Add(i)
                End If
                i += 1
            Next

            ' Indices are ascending, and each earlier removal shifts later items down by one,
            ' hence index minus cntr; e.g. selected 1,3,4 in five items removes at 1, then 2, then
            ' 2, leaving items 0 and 2.
            cntr = 0
            For Each index As Integer In IndecesList
                i = index
                Section.GeometricData.Figures.RemoveAt(i - cntr)
                cntr += 1
            Next


        End If


        ' Dimension lines use the same two-pass, shifted-index removal as figures, and this runs
        ' even when onlyDimLinesAndLables is set.
        Dim IndecesList_DimLines As New List(Of Integer)


        i = 0
        For Each Dimension As DimensionLine In Section.GeometricData.DimensionLines
            If Dimension.Selected Then
                IndecesList_DimLines.Add(i)
            End If
            i += 1
        Next

        cntr = 0
        For Each index As Integer In IndecesList_DimLines
            i = index
            Section.GeometricData.DimensionLines.RemoveAt(i - cntr)
            cntr += 1
        Next


        ' Labels are removed the same way; the order of the three passes does not matter because
        ' each works on its own list.
        Dim IndecesList_Labels As New List(Of Integer)

        i = 0
        For Each lbl As GeometricEntities.Label In Section.GeometricData.Labels
            If lbl.Selected Then
                IndecesList_Labels.Add(i)
            End If
            i += 1
        Next

        cntr = 0
        For Each index As Integer In IndecesList_Labels
            i = index
            Section.GeometricData.Labels.RemoveAt(i - cntr)
            cntr += 1
        Next


        ' Snap points and intersections depend only on figures, so they are rebuilt only when
        ' figures may have been removed.
        If Not onlyDimLinesAndLables Then
            'Unselect the items
            ClearSelection()

            'Redefine IntersectionPoints, AdditionalSnapPoints and MidPointsToSnap
            FillAdditionalSnapPointsAndMidPointsToSnap()

            'Get the intersection points
            Me.IntersectionPoints = IntersectionCheckBetweenPolygons(Me.Section.GeometricData.Figures)

        End If

        'Do not modify the line below. It is invoked also in other parts of the source code.
        RaiseEvent PossibleModelChange()

        'Redraw everything
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Used to add points for grid snapping
    ''' </summary>
    Public Sub FillAdditionalSnapPointsAndMidPointsToSnap()

        'Clear list
        MidPointsToSnap.Clear()
        ' Both lists are rebuilt from scratch on every call, so stale points from deleted or moved
        ' figures cannot remain.
        AdditionalSnapPoints.Clear()


        ' A local copy is used so the polygon still being inserted also contributes snap points
        ' without being added to the section's figures.
        Dim figures As New List(Of IFigure)

        For Each fig In Me.Section.GeometricData.Figures
            figures.Add(fig)
        Next
        If Not PolygonBeingInserted Is Nothing Then figures.Add(PolygonBeingInserted)

        ' Add all polygons
        For Each Fig As IFigure In figures

            'Calculate MidPointsToSnap
            If TypeOf Fig Is GeometricEntities.SegmentFromPolyline Then
                ' For a polyline segment the midpoint is taken on the straight chord from the
                ' first segment's P1 to the last segment's P2, not along the path; e.g. P1 (0,0)
                ' and last P2 (4,2) give (2,1).
                If Fig.EdgeSegments.Count > 0 Then
                    Dim Segment As New Geometry.Segment(New Geometry.Point(Fig.EdgeSegments.Item(0).P1.x, Fig.EdgeSegments.Item(0).P1.y), New Geometry.Point(Fig.EdgeSegments.Item(Fig.EdgeSegments.Count - 1).P2.x, Fig.EdgeSegments.Item(Fig.EdgeSegments.Count - 1).P2.y))
                    MidPointsToSnap.Add(Segment.GetPointRelativeToLength(0.5))
                End If
            End If


            ' Every edge segment of every figure passes through the checks below, so per-figure
            ' points added without an IndexOf check appear once per segment.
            For Each Segment In Fig.EdgeSegments

                Dim s As New Geometry.Point(Segment.P1.x, Segment.P1.y)
                Dim p As New Geometry.Point(Segment.P2.x, Segment.P2.y)

                Dim Center As Geometry.Point = Nothing
                ' Center stays Nothing for straight segments and is only used in the arc branch
                ' below.
                If Segment.Type = Geometry.SegmentType.CircleArc Then Center = New Geometry.Point(Segment.ArcCenter.x, Segment.ArcCenter.y)

                'Add arc center
                If Segment.Type = Geometry.SegmentType.CircleArc Then
                    ' IndexOf relies on the point type's equality, so an arc centre shared by
                    ' several arcs is added only once.
                    If AdditionalSnapPoints.IndexOf(Center) < 0 Then AdditionalSnapPoints.Add(Center)
                End If


                'Add center for point polygons
                If TypeOf Fig Is GeometricEntities.PointPolygon Then
                    ' Centres of inscribed point polygons are added without the
                    ' IndexOf check, once per edge segment of the figure.
                    Dim pop As GeometricEntities.PointPolygon = Fig
                    If pop.Type = PointPolygon.PointPolygonType.Inscribed Then AdditionalSnapPoints.Add(pop.CenterPoint)
                End If

                'Add center for reinforcement circles
                If TypeOf Fig Is GeometricEntities.ReinforcementCircle Then
                    Dim ReinfCirc As ReinforcementCircle = Fig
                    ' Like the point-polygon centre, the reinforcement circle centre has no
                    ' duplicate check and is added once per edge segment.
                    AdditionalSnapPoints.Add(ReinfCirc.PointCenter)
                End If

                ' Circles and reinforcement figures give no endpoint or midpoint snaps; only
                ' centres added above can come from them.
                If TypeOf Fig Is GeometricEntities.Circle Or TypeOf Fig Is GeometricEntities.ReinforcementLine Or TypeOf Fig Is GeometricEntities.ReinforcementCircle Or TypeOf Fig Is GeometricEntities.ReinforcementRectangle Then
                    'Nothing
                Else

                    'End points
                    If AdditionalSnapPoints.IndexOf(s) < 0 Then AdditionalSnapPoints.Add(s)
                    ' Endpoints are deduplicated, so shared vertices of adjacent segments appear
                    ' once, while midpoints below have no duplicate check.
                    If AdditionalSnapPoints.IndexOf(p) < 0 Then AdditionalSnapPoints.Add(p)

                    'Mid point
                    If Geometry.Tools.DistanceBetweenPoints(s, p) > Geometry.GeometricParameters.ZeroDist Then MidPointsToSnap.Add(Segment.GetPointRelativeToLength(0.5))

                End If


            Next

        Next

    End Sub

    ''' <summary>
    ''' Computes one contour colour per divided polygon, in the same order DrawModel enumerates
    ''' them, from the stress at an approximate centre point.
    ''' </summary>
    Public Sub FillColorsForDividedPols()
        ' Without deformed results there is no stress range, so colors keeps whatever it held
        ' before.
        If Parameters.DeformedResultsToDraw Is Nothing Then Exit Sub

        ' ReDim discards previous colours and sizes the array to the current polygon count, which
        ' DrawModel compares against to decide whether to refill.
        ReDim colors(Section.DividedPolgygons.Count - 1)
        ' AddColor reads cmap, so the table must be built before the loop.
        If cmap Is Nothing Then CreateColorMap()


        Dim COGx As Double
        Dim COGy As Double
        Dim Npoints As Integer

        Dim i As Integer = 1 ' index to feel 'colors' array

        ' The centre is the average of segment start points plus one arc midpoint per arc, not an
        ' area centroid; e.g. a square (0,0),(2,0),(2,2),(0,2) of straight segments gives (1,1).
        For Each Polygon In Section.DividedPolgygons


            COGx = 0
            COGy = 0
            Npoints = 0


            Dim g As New Drawing2D.GraphicsPath() ' Create a graphics path

            For Each Segment In Polygon.Segments
                COGx += Segment.P1.x
                COGy += Segment.P1.y
                Npoints += 1
                If Segment.Type = Geometry.SegmentType.CircleArc Then
                    COGx += Segment.GetPointRelativeToLength(0.5).x
                    COGy += Segment.GetPointRelativeToLength(0.5).y
                    Npoints += 1
                End If
            Next

            COGx = COGx / Npoints
            COGy = COGy / Npoints

            Dim StrainX As Double
            Dim Stress As Double

            ' The Stress value obtained from this call is what determines the polygon's colour;
            ' StrainX is not used here.
            Me.CalculateStressStrainAtPoint(COGx, COGy, StrainX, Stress, Polygon)

            ' i starts at 1, so i - 1 fills the zero-based array from index 0 in enumeration
            ' order.
            Me.colors(i - 1) = AddColor(Stress, Parameters.DeformedResultsToDraw.MinStress, Parameters.DeformedResultsToDraw.MaxStress)

            i += 1

        Next

    End Sub

    ''' <summary>
    ''' Draws every layer in a fixed order, so later layers paint over earlier ones: figures,
    ''' arc-centre dots, CL polygons, the contour fill and scale, the neutral axis, highlighted
    ''' points, reinforcement numbers, dimension lines and labels.
    ''' </summary>
    Public Sub DrawModel(g As System.Drawing.Graphics)

        Try

            ' While a specific figure is being modified only backupFigures are drawn; otherwise
            ' the rotate, move, copy and mirror previews are drawn before the section's own
            ' figures.
            If ModifyingSpecificFigure Then
                DrawPolygons(g, backupFigures)
            Else
                DrawPolygons(g, RotatedPolygons)
                DrawPolygons(g, MovedPolygons)
                DrawPolygons(g, CopiedPolygons)
                DrawPolygons(g, MirroredPolygons)
                DrawPolygons(g, Me.Section.GeometricData.Figures)
            End If

            If Parameters.MarkArcCenters Then DrawDotsAtArcCenters(g, Me.Section.GeometricData.Figures)


            DrawCLPolygons(g, Me.Section.CLPolgygons)


            ' Draw stress strain contour
            If Me.Parameters.ShowStressStrainContour AndAlso Me.Parameters.DeformedResultsToDraw IsNot Nothing Then

                ' The colour table is built on first use.
                If Me.cmap Is Nothing Then CreateColorMap()


                Dim dp As Results.DeformedResults = Me.Parameters.DeformedResultsToDraw


                ' colors is refilled only when missing or sized for a different number of divided
                ' polygons.
                If Me.colors Is Nothing OrElse Not (Me.colors.GetLength(0) = Me.Section.DividedPolgygons.Count) Then 'The array "colors" is equal to nothing when is also equal to "Me.cmap".
                    FillColorsForDividedPols()
                End If

                Dim cntr As Integer = 0
                For Each Polygon In Me.Section.DividedPolgygons

                    ' cntr counts polygons from 1, so cntr - 1 picks the colour stored for the
                    ' same polygon by FillColorsForDividedPols.
                    cntr += 1

                    If cntr = cntr Then

                        Dim g2 As New Drawing2D.GraphicsPath() ' Create a graphics path

                        For Each Segment In Polygon.Segments


                            If Segment.Type = Geometry.SegmentType.CircleArc Then


                                Dim center As New PointF(Segment.ArcCenter.x, Segment.ArcCenter.y)

                                Dim r As Double = Geometry.Tools.DistanceBetweenPoints(Segment.ArcCenter, Segment.P1)
                                ' The arc is drawn on the bounding square of its full circle, with
                                ' the radius taken from ArcCenter to P1.
                                Dim rect As New RectangleF(Segment.ArcCenter.x - r, Segment.ArcCenter.y - r, 2 * r, 2 * r)

                                ' theta1 and TotalAngle are passed as the GDI+ start and sweep
                                ' angles, which AddArc takes in degrees.
                                g2.AddArc(rect, Segment.theta1, Segment.TotalAngle)

                            Else

                                g2.AddLine(CSng(Segment.P1.x), CSng(Segment.P1.y), CSng(Segment.P2.x), CSng(Segment.P2.y))

                            End If

                        Next


                        Dim polygonBrush As New System.Drawing.SolidBrush(Me.colors(cntr - 1))
                        g.FillPath(polygonBrush, g2) ' Fill the path

                    End If


                Next
                'Scale and write values of strains

                'write values of scale
                Dim mypen As New Pen(Color.Black, PixelsToWorldVertical(1))
                Dim mybrush As New SolidBrush(Color.Black)

                Dim minStress As Double = dp.MinStress
                Dim maxStress As Double = dp.MaxStress

                ' The vertical scale bar is split into 63 equal stress bands; e.g. stresses 0 to
                ' 63 give bands one unit wide.
                Dim deltaStress As Single = CSng((maxStress - minStress) / 63)

                Dim dx As Double = PixelsToWorldHorizontal(20)
                Dim dysca As Double = PixelsToWorldHorizontal(30)

                ' The bar sits 30 pixels in from the right and bottom edges of the view and is 20
                ' pixels wide, with pixel sizes converted to world units so it keeps a fixed
                ' screen size at any zoom.
                Dim Xsca As Double = VO.xmax - dx - dysca
                Dim Ysca As Double = VO.ymin + dysca
                Dim dy As Double = VO.ymax - VO.ymin - 2 * dysca

                For i As Integer = 1 To 63
                    'create array of points
                    Dim Z As Double = (minStress + (i - 1) * deltaStress + (minStress + i * deltaStress)) / 2
                    mybrush = New SolidBrush(Me.AddColor(Z, minStress, maxStress))

                    ' Band i spans from Ysca plus (i - 1) sixty-thirds of dy up to the next band,
                    ' so the 63 bands exactly fill height dy.
                    Dim y0 As Double = (Ysca + CDbl((i - 1)) * dy / 63)
                    Dim y1 As Double = (y0 + dy / 63)

                    Dim pnts(3) As PointF
                    pnts(0) = New PointF(Xsca, y0)
                    pnts(1) = New PointF(Xsca + dx, y0)
                    pnts(2) = New PointF(Xsca + dx, y1)
                    pnts(3) = New PointF(Xsca, y1)

                    g.FillPolygon(mybrush, pnts)
                Next

                ' The outline is drawn after the bands so it stays visible over their edges.
                g.DrawRectangle(mypen, CSng(Xsca), CSng(Ysca), CSng(dx), CSng(dy))

                ' write stresses

                Me.maximumContourScaleValueWidth = 0

                Dim TextHeight As Single = Me.Width
                Dim ys As Single = Ysca
                ' Nine ticks at steps of dy / 8 run from Ysca to Ysca + dy, so the labels run from
                ' minStress to maxStress; e.g. -10 to 30 gives -10, -5, 0 and so on up to 30.
                For i As Integer = 1 To 8 + 1

                    'Draw small segments at the side
                    g.DrawLine(mypen, CSng(Xsca), ys, CSng(Xsca + dx / 8), ys)
                    'Draw small segments at the other side
                    g.DrawLine(mypen, CSng(Xsca + dx - dx / 8), ys, CSng(Xsca + dx), ys)

                    ' The label value is linear in the tick position: the fraction of bar height
                    ' times the stress range, plus minStress.
                    Dim str As String = Number.ConvertToString((ys - Ysca) / dy * (maxStress - minStress) + minStress)
                    Dim fnt As New Font("Arial", 8)
                    Dim sz As SizeF = MeasureText(g, str, fnt)
                    ' The widest label width from this draw is kept, having been reset to 0 before
                    ' the loop.
                    Me.maximumContourScaleValueWidth = Math.Max(Me.maximumContourScaleValueWidth, sz.Width)
                    ' The label's lower right corner is placed so that it ends at the bar and is
                    ' centred on the tick.
                    DrawText(g, str, fnt.FontFamily, fnt.Style, fnt.Size, Color.Black, New PointF(Xsca, ys - sz.Height / 2), 0)
                    ' ys is a Single, so each tick position is accumulated in single precision.
                    ys += dy / 8

                Next

            End If


            ' Draw neutral axis
            DrawNeutralAxisAndStressStrainCurve(g)

            ' Each highlighted point gets a blue circle whose radius is half the configured
            ' diameter, rounded by CInt.
            For Each p In Me.Parameters.PointsToHighlight

                ' do not check below for BorderColor. This was introduced because borderColor = Nothing was assigned also when the input data had BorderColor = empty.
                If Not Me.Parameters.PointToHighLightFillBrush Is Nothing AndAlso p.Equals(Me.Parameters.PointToHighLightFillBrush) Then
                    DrawCircleAroundPoint(g, p, New Pen(Color.Blue), CInt(Me.Parameters.CircleDiameterAboutHighlightedPoints / 2), True, True, New SolidBrush(Color.Red))
                Else
                    DrawCircleAroundPoint(g, p, New Pen(Color.Blue), CInt(Me.Parameters.CircleDiameterAboutHighlightedPoints / 2), True, False, Nothing)
                End If

                'Draw "CG" string above the CG
                If p.Equals(Me.Parameters.PointToWriteCentroid) Then
                    ' The text "CG" is written at the point that equals PointToWriteCentroid.
                    DrawText(g, "CG", New FontFamily("Arial"), FontStyle.Bold, 8, Me.CentroidTextColor, New PointF(p.x, p.y), 0)
                End If
            Next

            'Draw reinforcement numbers
            Dim reinfNumber As Integer = 1
            ' reinfNumber runs across all figures in Figures order, one number per bar, so the
            ' numbering depends on figure order.
            If Me.Parameters.showReinforcementNumber Then
                For Each Fig As IFigure In Me.Section.GeometricData.Figures

                    If TypeOf Fig Is GeometricEntities.Circle Then
                        Dim r As GeometricEntities.Circle = DirectCast(Fig, GeometricEntities.Circle)
                        ' Plain circles are numbered only when flagged as reinforcement.
                        If r.IsReinforcement Then
                            Dim ReinforcementDiameter As Double
                            If r.DrawReinforcementScaled Then
                                ' For a scaled circle its drawn diameter is already in length
                                ' units, so no conversion is needed.
                                ReinforcementDiameter = r.Diameter
                            Else
                                ReinforcementDiameter = r.UnscaledReinforcementDiameter
                            End If
                            ' Each number is placed half a diameter right of and above the bar
                            ' centre in x and y, so it sits beside the drawn bar.
                            DrawText(g, reinfNumber, Me.ReinforcementNumberFont.FontFamily, Me.ReinforcementNumberFont.Style, Me.ReinforcementNumberFont.Size, Me.ReinforcementNumberColor, New PointF(r.Center.x + ReinforcementDiameter / 2, r.Center.y + ReinforcementDiameter / 2), 0)
                            reinfNumber += 1
                        End If

                    ElseIf TypeOf Fig Is GeometricEntities.ReinforcementLine Then
                        Dim l As GeometricEntities.ReinforcementLine = DirectCast(Fig, GeometricEntities.ReinforcementLine)
                        Dim ReinforcementDiameter As Double
                        If l.DrawReinforcementScaled Then
                            ' Line, circle and rectangle reinforcement convert the rebar diameter
                            ' from rebar-diameter units to length units before offsetting.
                            ReinforcementDiameter = Global.Parameters.UnitsConverter.ConvertLength(l.Rebar.Diameter, Me.Section.Units.RebarDiameter, Me.Section.Units.Length)
                        Else
                            ReinforcementDiameter = l.UnscaledReinforcementDiameter
                        End If
                        ' Each bar circle of the line gets its own consecutive number.
                        For Each c As GeometricEntities.Circle In l.Circles
                            DrawText(g, reinfNumber, Me.ReinforcementNumberFont.FontFamily, Me.ReinforcementNumberFont.Style, Me.ReinforcementNumberFont.Size, Me.ReinforcementNumberColor, New PointF(c.Center.x + ReinforcementDiameter / 2, c.Center.y + ReinforcementDiameter / 2), 0)
                            reinfNumber += 1
                        Next

                    ElseIf TypeOf Fig Is GeometricEntities.ReinforcementCircle Then
                        Dim r As GeometricEntities.ReinforcementCircle = DirectCast(Fig, GeometricEntities.ReinforcementCircle)
                        Dim ReinforcementDiameter As Double
                        If r.DrawReinforcementScaled Then
                            ReinforcementDiameter = Global.Parameters.UnitsConverter.ConvertLength(r.Rebar.Diameter, Me.Section.Units.RebarDiameter, Me.Section.Units.Length)
                        Else
                            ReinforcementDiameter = r.UnscaledReinforcementDiameter
                        End If
                        ' Each bar circle of the reinforcement circle is numbered consecutively,
                        ' like a reinforcement line.
                        For Each c As GeometricEntities.Circle In r.Circles
                            DrawText(g, reinfNumber, Me.ReinforcementNumberFont.FontFamily, Me.ReinforcementNumberFont.Style, Me.ReinforcementNumberFont.Size, Me.ReinforcementNumberColor, New PointF(c.Center.x + ReinforcementDiameter / 2, c.Center.y + ReinforcementDiameter / 2), 0)
                            reinfNumber += 1
                        Next

                    ElseIf TypeOf Fig Is GeometricEntities.ReinforcementRectangle Then
                        Dim r As GeometricEntities.ReinforcementRectangle = DirectCast(Fig, GeometricEntities.ReinforcementRectangle)
                        Dim ReinforcementDiameter As Double
                        Dim CornerReinforcementDiameter As Double
                        If r.DrawReinforcementScaled Then
                            ReinforcementDiameter = Global.Parameters.UnitsConverter.ConvertLength(r.Rebar.Diameter, Me.Section.Units.RebarDiameter, Me.Section.Units.Length)
                            ' The corner diameter is only set when corner bars exist; otherwise it
                            ' stays 0 and is never used below.
                            If r.PlaceRebarsAtCorners Then CornerReinforcementDiameter = Global.Parameters.UnitsConverter.ConvertLength(r.cornerRebar.Diameter, Me.Section.Units.RebarDiameter, Me.Section.Units.Length)
                        Else
                            ReinforcementDiameter = r.UnscaledReinforcementDiameter
                            ' In unscaled mode, corner bars and other bars share the same offset
                            ' diameter.
                            CornerReinforcementDiameter = r.UnscaledReinforcementDiameter
                        End If

                        Dim cntr As Integer = 1

                        For Each c As GeometricEntities.Circle In r.Circles

                            ' With corner bars, the first four circles in r.Circles are treated as
                            ' corners and offset by the corner diameter.
                            If cntr <= 4 And r.PlaceRebarsAtCorners Then
                                DrawText(g, reinfNumber, Me.ReinforcementNumberFont.FontFamily, Me.ReinforcementNumberFont.Style, Me.ReinforcementNumberFont.Size, Me.ReinforcementNumberColor, New PointF(c.Center.x + CornerReinforcementDiameter / 2, c.Center.y + CornerReinforcementDiameter / 2), 0)
                            Else
                                DrawText(g, reinfNumber, Me.ReinforcementNumberFont.FontFamily, Me.ReinforcementNumberFont.Style, Me.ReinforcementNumberFont.Size, Me.ReinforcementNumberColor, New PointF(c.Center.x + ReinforcementDiameter / 2, c.Center.y + ReinforcementDiameter / 2), 0)
                            End If

                            cntr += 1
                            reinfNumber += 1

                        Next
                    End If
                Next
            End If


            ' Draw dimensionLines
            If Me.Parameters.showDimensionLines Then

                ' The dimension line being edited is moved to follow CurrentPoint during drawing,
                ' so each repaint shows the current mouse position.
                If Not DimensionLineBeingModified Is Nothing Then

                    If DimensionLineBeingModified.Type = DimensionLine.DimensionLineType.Radial Then
                        ' A radial line gets a new end point from CurrentPoint; other types get a
                        ' new extension distance, treating CurrentPoint as the third point.
                        Dim PEnd As Geometry.Point = DimensionLineBeingModified.GetNewEndingPointForSpecifiedOtherPoint(New Geometry.Point(Me.CurrentPoint.X, Me.CurrentPoint.Y))
                        DimensionLineBeingModified.Pend_dimLine = New Geometry.Point(PEnd.x, PEnd.y)
                    Else
                        DimensionLineBeingModified.extendDistance = DimensionLineBeingModified.GetExtendDistanceForThirdPoint(New Geometry.Point(Me.CurrentPoint.X, Me.CurrentPoint.Y))
                    End If
                    ' Drawing sets ModifyingDimensionLine, so the flag becomes True on any repaint
                    ' while a line is being modified.
                    Me.ModifyingDimensionLine = True
                End If


                For Each dimLine In Me.Section.GeometricData.DimensionLines
                    dimLine.Draw(g, 0.0)
                Next

            End If

            ' Draw labels
            If Parameters.showLabels Then
                For Each lbl In Me.Section.GeometricData.Labels

                    ' The label being moved takes CurrentPoint as either its centre or its arrow
                    ' point, depending on which modify flag is set.
                    If Me.ModifyingLabelLocation_Label Then
                        If lbl.Equals(Me.LabelBeingModified) Then lbl.LabelCenterPoint = New Geometry.Point(Me.CurrentPoint.X, Me.CurrentPoint.Y)
                    ElseIf Me.ModifyingArrowLocation_Label Then
                        If lbl.Equals(Me.LabelBeingModified) Then lbl.ArrowPoint = New Geometry.Point(Me.CurrentPoint.X, Me.CurrentPoint.Y)
                    End If

                    lbl.Draw(g)
                Next

            End If


        Catch ex As Exception
            ' Any exception stops the remaining layers of this draw, and a warning message is
            ' printed instead of the exception propagating to the paint caller.
            Dim x As New ExceptionsHandler
            x.PrintWarningMessage(x.searchMessage(9))

        End Try
    End Sub

    ''' <summary>
    ''' Builds a 64 by 4 table of alpha, red, green and blue that runs from dark blue through cyan
    ''' and yellow to dark red; index 0 is (255, 0, 0, 143) and index 63 is (255, 128, 0, 0).
    ''' </summary>
    Public Sub CreateColorMap()
        Dim ncolors As Integer = 64
        Dim nbits As Integer = 255
        ReDim cmap(ncolors - 1, 3)

        ' With 64 colours, ncolor1 is 16, the length of each rising or falling ramp.
        Dim ncolor1 As Integer = CInt(System.Math.Ceiling(ncolors / 4))

        Dim incr As Integer = 0
        ' calculate number of dimensions for maps
        Const nmaps As Integer = 3 ' Red, Blue, Green
        Dim Values(ncolors - 1, nmaps - 1) As Single
        ' range has 3 * 16 - 1 = 47 entries: a 16-step rise 1/16 to 1, then a plateau at 1, then a
        ' 16-step fall back to 1/16.
        Dim range(3 * ncolor1 - 2) As Single
        Dim ll(range.Length - 1) As Integer
        Dim cc(range.Length - 1) As Integer
        Dim rr(range.Length - 1) As Integer
        ' incr only matters when ncolors mod 4 is 1; with 64 it stays 0.
        If (ncolors Mod 4 = 1) Then incr = 1
        For i As Integer = 0 To range.Length - 1
            If i < ncolor1 Then
                range(i) = CSng(i + 1) / ncolor1
            ElseIf i >= ncolor1 AndAlso i < 2 * ncolor1 - 1 Then
                range(i) = 1
            ElseIf i >= 2 * ncolor1 - 1 Then
                range(i) = CSng((3 * ncolor1 - 1 - i)) / ncolor1
            End If

            ' The green ramp starts at index 8 (cc is 8 to 54), red is shifted 16 later (24 to 70)
            ' and blue 16 earlier (-8 to 38).
            cc(i) = CInt(System.Math.Ceiling(ncolor1 / 2)) - incr + i
            ll(i) = cc(i) + ncolor1
            rr(i) = cc(i) - ncolor1
        Next
        Dim ict As Integer = 0

        For i As Integer = 0 To rr.Length - 1
            ' ict counts the positive blue offsets, 38 here, and aligns blue's truncated ramp so
            ' index 0 reads range(8), 9/16.
            If rr(i) > 0 Then ict += 1
        Next
        For i As Integer = 0 To ncolors - 1
            For j As Integer = 0 To ll.Length - 1
                ' Red is set only where ll lands inside the table, so red rises from index 24 and
                ' ends at 0.5 at index 63.
                If i = ll(j) AndAlso ll(j) < ncolors Then Values(i, 0) = range(i - ll(0))
            Next
            For j As Integer = 0 To cc.Length - 1
                If i = cc(j) AndAlso cc(j) < ncolors Then Values(i, 1) = range(i - cc(0))
            Next
            For j As Integer = 0 To rr.Length - 1
                ' Blue starts partway up its ramp at index 0 and falls to 1/16 at index 38; higher
                ' indices keep blue at 0.
                If i = rr(j) AndAlso rr(j) >= 0 Then Values(i, 2) = range(range.Length - 1 - ict + i)
            Next
        Next


        For i As Integer = 0 To ncolors - 1
            cmap(i, 0) = nbits ' Alpha color
            For j As Integer = 0 To nmaps - 1
                ' Fractions are scaled to 0 to 255; e.g. 9/16 gives CInt(143.4375) = 143.
                Dim bb As Integer = CInt(Values(i, j) * 255)
                cmap(i, j + 1) = bb ' add other colors
            Next
        Next

    End Sub

    ''' <summary>
    ''' Maps Z linearly from [zmin, zmax] onto colour levels 1 to nColors and clamps outside values;
    ''' cmap must already be built.
    ''' </summary>
    Private Function AddColor(ByVal Z As Double, ByVal zmin As Double, ByVal zmax As Double) As Color
        Dim clevel As Integer
        Dim nColors As Integer = cmap.GetLength(0)

        If zmin = zmax Then
            ' Equal bounds would divide by zero, so every value gets the first colour.
            clevel = 1
        Else
            ' Z = zmin gives level 1 and Z = zmax gives nColors; e.g. zmin 0, zmax 10, Z 5 gives
            ' (320 + 5) / 10 = 32.5, which CInt rounds to 32.
            clevel = CInt((nColors * (Z - zmin) + (zmax - Z)) / (zmax - zmin))

        End If
        If clevel < 1 Then
            clevel = 1
        End If
        If clevel > nColors Then
            clevel = nColors
        End If


        ' Level is one-based while cmap rows are zero-based, hence clevel - 1; the columns give
        ' alpha, red, green, blue in FromArgb order.
        Return Color.FromArgb(cmap(clevel - 1, 0), cmap(clevel - 1, 1), cmap(clevel - 1, 2), cmap(clevel - 1, 3))

    End Function

#End Region


#Region "Methods - Public Query"

    ''' <summary>
    ''' Finds consistent viewing window such that the surrounding box of the model fits best inside the control and preserves the aspect ratio
    ''' </summary>
    ''' <param name="_xmin">xmin</param>
    ''' <param name="_xmax">xmax</param>
    ''' <param name="_ymin">ymin</param>
    ''' <param name="_ymax">ymax</param>
    Public Sub FindViewLimits(systemRotationRad As Double, ByRef _xmin As Double, ByRef _xmax As Double, ByRef _ymin As Double, ByRef _ymax As Double)
        ' The limits are computed entirely by the section and returned through the ByRef
        ' arguments.
        Me.Section.FindViewLimits(systemRotationRad, _xmin, _xmax, _ymin, _ymax)
    End Sub
#End Region

End Class
