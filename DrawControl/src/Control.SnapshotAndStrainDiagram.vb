Option Strict Off
Option Explicit On

Imports GeometricEntities
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Drawing.Imaging
Imports Geometry
Imports Results
Imports Parameters
Imports System.Windows.Forms
Imports NumberFormatter

''' <summary>
''' Provides functionality for drawing and interactively handling of cross sections
''' </summary>
''' <remarks></remarks>
Partial Public Class Control

    Inherits System.Windows.Forms.UserControl

  


#Region " API functions "

    Public Sub CreateSnapShot(ByVal fname As String, ByVal useCurrentParameters As Boolean, ByVal filter As Int32)

        ' -------------------------------------------------------
        ' Take a snapshot of current cross section drawing
        ' and save it to disk as an image file
        ' -------------------------------------------------------
        ' Avoid drawing and preparing stuff depending on the current mode or flags in order to save time
        Flags.Clear()
        ' Temporarily store all important parameters and show only graphics
        Dim ParTemp As Parameters = Me.Parameters.Clone
        Dim xminTemp, xmaxTemp, yminTemp, ymaxTemp As Double
        xminTemp = VO.xmin
        xmaxTemp = VO.xmax
        yminTemp = VO.ymin
        ymaxTemp = VO.ymax
        Dim color1Temp As Color = BackgroundColor1
        Dim color2Temp As Color = BackgroundColor2
        Dim TransparencyTemp As Boolean = Transparent

        Transparent = False 'it's important for all shapes to appear equally on the image
        ' With useCurrentParameters False, the image shows the whole section on a white background
        ' without grid, axes, cursor marks or highlighting.
        If useCurrentParameters = False Then
            FullZoom(False, False)
            ' set Current graphics parameters for the image which will be printed
            Parameters.DrawGrid = False
            Parameters.DrawCircleOnCurrentPoint = False
            Parameters.DrawGrid = False

            BackgroundColor1 = Color.White
            BackgroundColor2 = Color.White

            Parameters.DrawCrossOnCurrentPoint = False
            Parameters.DrawAxes = False
            Parameters.DrawLinePerpendicularToSnapedLine = False
            Parameters.highliteSelected = False
            Parameters.ShowCurrentStrainStress = False
        End If

        ' These settings apply in both modes. With useCurrentParameters True, the zoom, background
        ' and other overlays stay as they are on screen.
        Parameters.showCameraImage = False
        Parameters.canSelect = False
        Parameters.DrawCircleOnCurrentPoint = False
        Parameters.PointsToHighlight.Clear()

        ' Draw current section in a bitmap object
        Dim bmp As New Bitmap(Width, Height, PixelFormat.Format24bppRgb)
        ' The image has the control's pixel size and a 24-bit format with no alpha channel.
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.InterpolationMode = InterpolationMode.HighQualityBicubic

        Me.RePaint(g)
        g.Dispose()

        Dim bmpFormat As System.Drawing.Imaging.ImageFormat

        ' Save current screen drawing to disk as an image file
        If filter = 1 Then
            ' A filter of 1 selects JPEG, 2 selects BMP, and any other value selects GIF. The
            ' extension in fname is not matched against it.
            bmpFormat = ImageFormat.Jpeg
        ElseIf filter = 2 Then
            bmpFormat = ImageFormat.Bmp
        Else
            bmpFormat = ImageFormat.Gif
        End If

        Try
            ' A failed save only shows a message box, and execution then continues to the restore
            ' below. The control's state is reset whether or not the file was written.
            bmp.Save(fname, bmpFormat)
        Catch ex As Exception
            MessageBox.Show("Error saving picture to file! " & ex.Message, "Error saving picture", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        bmp.Dispose()

        ' Restore graphics parameters after taking the snapshot
        Me.Parameters = ParTemp.Clone
        ' Parameters is declared WithEvents, so the assignment just before this line moves its
        ' event handlers to the restored clone. View limits and colours are restored whether or
        ' not FullZoom ran.
        VO.xmin = xminTemp
        VO.xmax = xmaxTemp
        VO.ymin = yminTemp
        VO.ymax = ymaxTemp
        BackgroundColor1 = color1Temp
        BackgroundColor2 = color2Temp
        Transparent = TransparencyTemp

    End Sub

#End Region

#Region "-------------------HELPERS----------------------------"

    ''' <summary>
    ''' The list is a reference type, so the caller's list is reordered in place.
    ''' </summary>
    Public Sub SortFigures(ByVal Figs As List(Of GeometricEntities.IFigure))
        ' Sort a list of figures so that small Figures come first
        ' and larger figures come last in the list
        ' This is used to prevent one figure not covering a smaller one
        ' when drawing
        Dim n As Int32 = Figs.Count - 1
        ' This runs n + 2 passes of adjacent swaps. An empty or one-item list does no swaps
        ' because the inner loop never starts.
        For count As Int32 = -1 To n
            For j As Int32 = n To 1 Step -1
                ' A pair of neighbours is swapped only when the earlier figure's
                ' FigureInsideFigure test against the later one returns True. Unrelated neighbours
                ' are left where they are in that step.
                If Figs(j - 1).FigureInsideFigure(Figs(j)) = True Then
                    ' Every swapped position ends up holding what Clone returns, not the original
                    ' instance. References to the old entries kept elsewhere no longer point into
                    ' the list.
                    Dim tmp As GeometricEntities.IFigure = CType(Figs(j - 1).Clone, GeometricEntities.IFigure)
                    Figs(j - 1) = CType(Figs(j).Clone, GeometricEntities.IFigure)
                    Figs(j) = CType(tmp.Clone, GeometricEntities.IFigure)
                End If
            Next j
        Next count
    End Sub
    'SortFigures

#End Region

#Region "--------------------------DRAW----------------------------------------------"

    Public Sub DrawNeutralAxisAndStressStrainCurve(ByVal g As Graphics)
        Dim R As Results.DeformedResults = Parameters.DeformedResultsToDraw

        If R Is Nothing Then Exit Sub

        '==============================Plot e0,k0=================================================

        FindViewLimits(R.NeutralAxisInfo.theta, min_xNA, max_xNA, min_yNA, max_yNA)

        '============================ neutral axis info draw ======================================
        Dim oldTransform As Drawing2D.Matrix = g.Transform.Clone
        g.Transform.Reset()

        ' The angle of rotation is specified in the Theta member of the NeutralAxis structure. This
        ' is the angle between the positive x axis of the coordinate system where the Strains are
        ' calculated and the direction of the displacements.
        g.RotateTransform(CType((R.NeutralAxisInfo.theta / PI * 180), Single))

        ' Layout spacing is taken from the width of the rotated limits. Example: a width of 60
        ' gives c1 = c2 = 12, gap = 6, scaleNAparameter1 = 30, scaleNAparameter2 = 10 and an arrow
        ' length of 30, so the diagram starts at max_xNA + 30.
        VO.c1 = (max_xNA - min_xNA) / 5
        VO.c2 = (max_xNA - min_xNA) / 5
        VO.gap = (max_xNA - min_xNA) / 10
        VO.scaleNAparameter1 = (max_xNA - min_xNA) / 2
        VO.scaleNAparameter2 = (max_xNA - min_xNA) / 6

        LengthResultandsArrow = (max_xNA - min_xNA) / 2

        '============================ text of curvatures draw ======================================
        Dim fontCurvature As New Font("Tahoma", 8)
        ' The strain labels are measured and drawn in pixels (MeasureText, DrawText), so they keep
        ' their 8 point size at any zoom, as fontCurvature does for the dimension lines.
        Dim stringFontCurvature As New Font("Tahoma", 8)

        Dim stringTop, stringBot As String
        Dim max_y, min_y As Double
        max_y = UnitsConverter.ConvertLength(max_yNA, Me.Section.Units.Length, Me.Section.consistentUnits.Length)
        min_y = UnitsConverter.ConvertLength(min_yNA, Me.Section.Units.Length, Me.Section.consistentUnits.Length)

        'Convert units of deformations to Section Units
        Dim fi As Double = UnitsConverter.ConvertCurvature(R.NeutralAxisInfo.phi, Me.Section.Units.Moment_Length, Me.Section.consistentUnits.Moment_Length)

        ' The strain at the top and bottom limits is e0 + phi * y, with y and phi in consistent
        ' units so the product is a plain strain. Example: e0 = 0.001, phi = -0.0001 and y = 20
        ' and -20 give -0.001 at the top and 0.003 at the bottom.
        Me.topStrain = R.NeutralAxisInfo.e0 + fi * (max_y)
        Me.BotStrain = R.NeutralAxisInfo.e0 + fi * (min_y)

        ' Check whether NA is outside of the section limits
        ' If the value is True then the NA not shown and is not used for sizing
        If Me.topStrain = BotStrain Then
            yna = 0
        Else
            ' The zero-strain height comes from linear interpolation between the bottom and top
            ' strains, in section length units. Example: limits -20 to 20, bottom 0.003 and top
            ' -0.001 give yna = -20 - 40 * 0.003 / (-0.004) = 10.
            yna = min_yNA - (max_yNA - min_yNA) * BotStrain / (Me.topStrain - BotStrain)
        End If
        ' Equal strains have no zero crossing, and a crossing beyond the limits lies outside the
        ' section. In either case the axis, its dimensions and its label are skipped, and the
        ' resultant dimensions are measured from the section edges instead.
        NA_OutsideOfSection = Me.topStrain = Me.BotStrain Or Me.yna > max_yNA Or Me.yna < min_yNA


        '================================== StrainDiagram Draw============================================
        If Parameters.DrawStrainDiagram Then
            'Find Length that fits scale deformed section
            If Me.topStrain = 0 And Me.BotStrain = 0 Then
                ' With no strain at all there is nothing to scale, and 1 only avoids dividing by
                ' zero.
                scaleNA = 1
            Else
                ' When only one strain is zero, its quotient becomes positive infinity and Min
                ' picks the other. The top stroke never exceeds scaleNAparameter1 and the bottom
                ' stroke never exceeds scaleNAparameter2. Example: parameters 30 and 10, top
                ' -0.001 and bottom 0.003 give Min(30000, 3333.3) = 3333.3, which makes a bottom
                ' stroke of 10 and a top stroke of -3.33.
                scaleNA = Min(VO.scaleNAparameter1 / Abs(Me.topStrain), VO.scaleNAparameter2 / Abs(BotStrain))
            End If

            'Show bot Strain as tension or compression
            g.DrawLine(New Pen(Me.StrainDiagramColor1, Me.PixelsToWorldVertical(2)), _
                        CType(max_xNA + VO.c1 + VO.c2 + VO.gap, Single), CType(min_yNA, Single), _
                        CType(max_xNA + VO.c1 + VO.c2 + VO.gap + scaleNA * BotStrain, Single), CType(min_yNA, Single))

            If Not NA_OutsideOfSection Then '---------------------draw yna value

                Dim newFontDimensionsLinesyna As New Font("Tahoma", 7.5)

                Dim x1, y1, x2, y2 As Double
                x1 = min_xNA - VO.c1 / 2
                y1 = min_yNA
                x2 = min_xNA - VO.c1 / 2
                y2 = yna
                ' The two dimension lines split the height at the neutral axis: one runs from the
                ' bottom limit up to it, the other from it to the top limit.
                Dim DimensionStringyna As String = NumberFormatter.Number.ConvertToString(yna - min_yNA) & " " & Me.Section.Units.Length_string
                Dim dim_lineyna1 As DimensionLine
                dim_lineyna1 = New DimensionLine(x1, y1, x2, y2, DimensionStringyna, ResultsDims1LineColor, ResultsDims1TextColor, ResultsDims1LineColor, ResultsDims1TextColor, 1, newFontDimensionsLinesyna, 4, DimensionLine.DimensionLineType.Linear, DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlignWithDimLine, False, Me.PixelsToWorldHorizontal(10), 0, 0)
                dim_lineyna1.Draw(g, R.NeutralAxisInfo.theta / PI * 180.0#)

                x1 = min_xNA - VO.c1 / 2
                y1 = yna
                x2 = min_xNA - VO.c1 / 2
                y2 = max_yNA
                Dim dim_lineyna2 As DimensionLine
                DimensionStringyna = NumberFormatter.Number.ConvertToString(max_yNA - yna) & " " & Me.Section.Units.Length_string
                dim_lineyna2 = New DimensionLine(x1, y1, x2, y2, DimensionStringyna, ResultsDims1LineColor, ResultsDims1TextColor, ResultsDims1LineColor, ResultsDims1TextColor, 1, newFontDimensionsLinesyna, 4, DimensionLine.DimensionLineType.Linear, DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlignWithDimLine, False, Me.PixelsToWorldHorizontal(10), 0, 0)
                dim_lineyna2.Draw(g, R.NeutralAxisInfo.theta / PI * 180.0#)

            End If
            '--------------------------print strains values and tension or compression text -----------------------------
            ' Each label is centred on the middle of its stroke, turned with the neutral axis: the
            ' bottom label hangs below the bottom stroke and the top label sits above the top
            ' stroke. DrawText places the label's lower right corner.
            stringBot = NumberFormatter.Number.ConvertToString(BotStrain)
            If BotStrain > 0 Then
                stringBot = stringBot & " (tension)"
            ElseIf BotStrain < 0 Then
                stringBot = stringBot & " (compression)"
            End If
            stringSizeBot = MeasureText(g, stringBot, stringFontCurvature)
            DrawText(g, stringBot, stringFontCurvature.FontFamily, stringFontCurvature.Style, stringFontCurvature.Size, Me.StrainDiagramColor1,
                     New PointF(max_xNA + VO.c1 + VO.c2 + VO.gap + scaleNA * BotStrain / 2 + stringSizeBot.Width / 2, min_yNA - stringSizeBot.Height), R.NeutralAxisInfo.theta / PI * 180.0#)
            '-----------------------------------------------------------------------
            stringTop = NumberFormatter.Number.ConvertToString(topStrain)
            If topStrain > 0 Then
                stringTop = stringTop & " (tension)"
            ElseIf topStrain < 0 Then
                stringTop = stringTop & " (compression)"
            End If
            stringSizeTop = MeasureText(g, stringTop, stringFontCurvature)
            DrawText(g, stringTop, stringFontCurvature.FontFamily, stringFontCurvature.Style, stringFontCurvature.Size, Me.StrainDiagramColor1,
                     New PointF(max_xNA + VO.c1 + VO.c2 + VO.gap + scaleNA * topStrain / 2 + stringSizeTop.Width / 2, max_yNA), R.NeutralAxisInfo.theta / PI * 180.0#)
            '----------------------found max strain witdh-------------------------------
            't0 do not translate StrainDiagramColor witth use length(+) and gap
            If BotStrain > topStrain Then
                ' The right end of the diagram is the farther of two points: the end of the
                ' longest stroke, or the right edge of the label centred on the larger strain.
                ' Example: start 60, scale 3333.3, strains 0.003 and -0.001 and label width 12
                ' give Max(70, 65 + 6) = 71.
                x_end_StrainDiagram = Max(max_xNA + VO.c1 + VO.c2 + VO.gap + scaleNA * Max(BotStrain, topStrain), _
                        max_xNA + VO.c1 + VO.c2 + VO.gap + scaleNA * Max(BotStrain / 2, topStrain / 2) + stringSizeBot.Width / 2)
            Else
                x_end_StrainDiagram = Max(max_xNA + VO.c1 + VO.c2 + VO.gap + scaleNA * Max(BotStrain, topStrain), _
                       max_xNA + VO.c1 + VO.c2 + VO.gap + scaleNA * Max(BotStrain / 2, topStrain / 2) + stringSizeTop.Width / 2)
            End If

            If Not NA_OutsideOfSection Then
                ' x_end_StrainDiagram is assigned just above, so this line ends relative to the
                ' diagram drawn in this call.
                g.DrawLine(New Pen(Me.NAColor, Me.PixelsToWorldVertical(2)), _
                        CType(max_xNA + VO.c1 + VO.c2 / 2, Single), CType(Me.yna, Single), _
                        CType(Me.x_end_StrainDiagram + VO.gap + LengthResultandsArrow / 2 + VO.gap, Single), CType(yna, Single))
            End If

            'print 3 lines of StrainDiagramColor
            'Top to Bot StrainDiagramColor1
            g.DrawLine(New Pen(Me.StrainDiagramColor1, Me.PixelsToWorldVertical(2)), _
                    CType(max_xNA + VO.c1 + VO.c2 + VO.gap, Single), CType(max_yNA, Single), _
                    CType(max_xNA + VO.c1 + VO.c2 + VO.gap + scaleNA * topStrain, Single), CType(max_yNA, Single))

            'Bot to Top StrainDiagramColor1
            g.DrawLine(New Pen(Me.StrainDiagramColor1, Me.PixelsToWorldVertical(2)), _
                    CType(max_xNA + VO.c1 + VO.c2 + VO.gap + scaleNA * BotStrain, Single), CType(min_yNA, Single), _
                    CType(max_xNA + VO.c1 + VO.c2 + VO.gap + scaleNA * topStrain, Single), CType(max_yNA, Single))

            'from max to min  vertical StrainDiagramColor2
            g.DrawLine(New Pen(Me.StrainDiagramColor2, Me.PixelsToWorldVertical(2)), _
                        CType(max_xNA + VO.c1 + VO.c2 + VO.gap, Single), CType(min_yNA, Single), _
                        CType(max_xNA + VO.c1 + VO.c2 + VO.gap, Single), CType(max_yNA, Single))

            Dim newFontDimensionsLines As New Font(stringFontCurvature.FontFamily, Me.PixelsToWorldVertical(7), FontStyle.Regular)

            ' The diagram's vertical baseline is rotated back by -theta into section coordinates
            ' and kept in StrainAxis.
            Dim p1Rotated_Local_z_axis As Geometry.Point = (New Geometry.Point(max_xNA + VO.c1 + VO.c2 + VO.gap, min_yNA)).RotateSystem(-R.NeutralAxisInfo.theta)
            Dim p2Rotated_Local_z_axis As Geometry.Point = (New Geometry.Point(max_xNA + VO.c1 + VO.c2 + VO.gap, max_yNA)).RotateSystem(-R.NeutralAxisInfo.theta)

            StrainAxis = New Geometry.Segment(p1Rotated_Local_z_axis, p2Rotated_Local_z_axis)

            ' GDI+ draws a pen this thin as a one-pixel line, so the dashed guide lines keep the
            ' same thickness at every zoom level.
            Dim pNA As New Drawing.Pen(Me.NAColor, 1.0E-20)
            pNA.DashStyle = DashStyle.DashDot

            g.DrawLine(pNA, CType(min_xNA - VO.c1 , Single), CType(min_yNA, Single), _
                       CType(max_xNA + VO.c1 + VO.c2 + VO.gap + scaleNA * BotStrain, Single), CType(min_yNA, Single))

            g.DrawLine(pNA, CType(min_xNA - VO.c1 , Single), CType(max_yNA, Single), _
                      CType(max_xNA + VO.c1 + VO.c2 + VO.gap + scaleNA * topStrain, Single), CType(max_yNA, Single))

            ' This is the opposite rotation to StrainAxis: the current point is moved into the
            ' neutral-axis frame so it can be compared with the limits.
            Dim p_snap As Geometry.Point = (New Geometry.Point(CurrentPoint.X, CurrentPoint.Y)).RotateSystem(R.NeutralAxisInfo.theta)

            ' Dims to current point
            If p_snap.y >= min_yNA And p_snap.y <= max_yNA And _
            Me.Flags.PanView = False And Me.Flags.SingleSelection = False And Me.Flags.DrawBoxedSelection = False And Me.Flags.ZoomWindow = False And p_snap.x >= min_xNA - VO.c1 And p_snap.x <= x_end_StrainDiagram Then

                Dim dim_line1e0k0 As New DimensionLine(p_snap.x, min_yNA, p_snap.x, p_snap.y, NumberFormatter.Number.ConvertToString(p_snap.y - min_yNA) & " " & Me.Section.Units.Length_string, Me.ResultsDims2LineColor, Me.ResultsDims2TextColor, Me.ResultsDims2LineColor, Me.ResultsDims2TextColor, 1, fontCurvature, 5, DimensionLine.DimensionLineType.Linear, DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlignWithDimLine)
                dim_line1e0k0.Draw(g, R.NeutralAxisInfo.theta / PI * 180.0#)

                Dim dim_line2e0k0 As New DimensionLine(p_snap.x, p_snap.y, p_snap.x, max_yNA, NumberFormatter.Number.ConvertToString(max_yNA - p_snap.y) & " " & Me.Section.Units.Length_string, Me.ResultsDims2LineColor, Me.ResultsDims2TextColor, Me.ResultsDims2LineColor, Me.ResultsDims2TextColor, 1, fontCurvature, 5, DimensionLine.DimensionLineType.Linear, DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlignWithDimLine)
                dim_line2e0k0.Draw(g, R.NeutralAxisInfo.theta / PI * 180.0#)
                
            End If

            ' ====================== draw dims force T and C =======================
            Dim xDimForces As Double = Me.x_end_StrainDiagram + VO.gap
            Dim fUpper, yUpper, fLower, yLower As Double
            ' fUpper and yUpper hold whichever resultant has the larger z, and fLower and yLower
            ' hold the other. The arrow direction below comes from the sign of each force.
            If R.NeutralAxisInfo.z_T > R.NeutralAxisInfo.z_C Then
                fUpper = R.NeutralAxisInfo.Force_T
                yUpper = R.NeutralAxisInfo.z_T
                fLower = R.NeutralAxisInfo.Force_C
                yLower = R.NeutralAxisInfo.z_C
            Else
                fUpper = R.NeutralAxisInfo.Force_C
                yUpper = R.NeutralAxisInfo.z_C
                fLower = R.NeutralAxisInfo.Force_T
                yLower = R.NeutralAxisInfo.z_T
            End If

            ' A zero resultant draws nothing. The arrowheads show the sign: an end arrow for
            ' positive, a start arrow for negative.
            If fUpper <> 0 Then
                Dim newFontDimensionsCForces As New Font("Tahoma", 8)

                Dim dim_line_upper As New DimensionLine(xDimForces, yUpper, xDimForces + Me.LengthResultandsArrow, yUpper, _
                        NumberFormatter.Number.ConvertToString(Abs(fUpper)) & " " & Me.Section.Units.Force_string, Me.ResultantsColor, Me.ResultantsColor, Me.ResultantsColor, Me.ResultantsColor, 1, newFontDimensionsCForces, 4, DimensionLine.DimensionLineType.Linear, DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlignWithDimLine, _
                        False, 0, 0, 4)
                dim_line_upper.showStartArrow = (fUpper < 0)
                dim_line_upper.showEndArrow = (fUpper > 0)
                dim_line_upper.Draw(g, 180 * R.NeutralAxisInfo.theta / Math.PI)

                ' With no axis inside the section, short ticks mark the top and bottom limits and
                ' the resultant is dimensioned from both edges.
                If NA_OutsideOfSection Then
                    g.DrawLine(pNA, CType(xDimForces - VO.gap / 2, Single), CType(min_yNA, Single), _
                           CType(xDimForces + VO.gap / 2, Single), CType(min_yNA, Single))

                    g.DrawLine(pNA, CType(xDimForces - VO.gap / 2, Single), CType(max_yNA, Single), _
                           CType(xDimForces + VO.gap / 2, Single), CType(max_yNA, Single))

                    Dim newFontDimensionsCStress As New Font("Tahoma", 7.5)
                    Dim dim_line_A As New DimensionLine(xDimForces, min_yNA, xDimForces, yUpper, NumberFormatter.Number.ConvertToString(Abs(yUpper - min_yNA)) & " " & Me.Section.Units.Length_string, ResultsDims3LineColor, ResultsDims3TextColor, ResultsDims3LineColor, ResultsDims3TextColor, 1, newFontDimensionsCStress, 4, DimensionLine.DimensionLineType.Linear, DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlignWithDimLine)

                    dim_line_A.Draw(g, 180 * R.NeutralAxisInfo.theta / Math.PI)

                    Dim dim_line_B As New DimensionLine(xDimForces, yUpper, xDimForces, max_yNA, NumberFormatter.Number.ConvertToString(Abs(yUpper - max_yNA)) & " " & Me.Section.Units.Length_string, ResultsDims3LineColor, ResultsDims3TextColor, ResultsDims3LineColor, ResultsDims3TextColor, 1, newFontDimensionsCStress, 4, DimensionLine.DimensionLineType.Linear, DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlignWithDimLine)
                    dim_line_B.Draw(g, 180 * R.NeutralAxisInfo.theta / Math.PI)

                Else
                    ' This is skipped when the resultant lies exactly on the axis, since the
                    ' dimension would have zero length.
                    If Abs(yUpper - yna) > 0 Then
                        Dim newFontDimensionsCStressyna As New Font("Tahoma", 7.5)
                        Dim dim_line_yna1 As New DimensionLine(xDimForces + Me.LengthResultandsArrow / 2, yna, xDimForces + Me.LengthResultandsArrow / 2, _
                                    yUpper, NumberFormatter.Number.ConvertToString(Abs(yUpper - yna)) & " " & Me.Section.Units.Length_string, ResultsDims3LineColor, ResultsDims3TextColor, _
                                    ResultsDims3LineColor, ResultsDims3TextColor, 1, newFontDimensionsCStressyna, 4, DimensionLine.DimensionLineType.Linear, _
                                    DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlignWithDimLine)


                        dim_line_yna1.Draw(g, 180 * R.NeutralAxisInfo.theta / Math.PI)
                    End If
                End If
               
            End If

            If fLower <> 0 Then
                Dim newFontDimensionsCForces As New Font("Tahoma", 8)
                Dim dim_line_lower As New DimensionLine(xDimForces, yLower, xDimForces + Me.LengthResultandsArrow, yLower, NumberFormatter.Number.ConvertToString(Abs(fLower)) & " " & Me.Section.Units.Force_string, Me.ResultantsColor, Me.ResultantsColor, Me.ResultantsColor, Me.ResultantsColor, 1, newFontDimensionsCForces, 4, DimensionLine.DimensionLineType.Linear, DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlignWithDimLine, _
                        False, 0, 0, 4)
                dim_line_lower.showStartArrow = (fLower < 0)
                dim_line_lower.showEndArrow = (fLower > 0)
                dim_line_lower.Draw(g, 180 * R.NeutralAxisInfo.theta / Math.PI)

                If NA_OutsideOfSection = True Then
                    g.DrawLine(pNA, CType(xDimForces - VO.gap / 2, Single), CType(min_yNA, Single), _
                              CType(xDimForces + VO.gap / 2, Single), CType(min_yNA, Single))

                    g.DrawLine(pNA, CType(xDimForces - VO.gap / 2, Single), CType(max_yNA, Single), _
                             CType(xDimForces + VO.gap / 2, Single), CType(max_yNA, Single))

                    Dim newFontDimensionsCStressC As New Font("Tahoma", 7.5)
                    Dim dim_line_A As New DimensionLine(xDimForces, min_yNA, xDimForces, yLower, NumberFormatter.Number.ConvertToString(Abs(yLower - min_yNA)) & " " & Me.Section.Units.Length_string, Me.ResultsDims3LineColor, Me.ResultsDims3TextColor, Me.ResultsDims3LineColor, Me.ResultsDims3TextColor, 1, newFontDimensionsCStressC, 4, DimensionLine.DimensionLineType.Linear, DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlignWithDimLine)
                    dim_line_A.Draw(g, 180 * R.NeutralAxisInfo.theta / Math.PI)
                    Dim dim_line_B As New DimensionLine(xDimForces, yLower, xDimForces, max_yNA, NumberFormatter.Number.ConvertToString(Abs(yLower - max_yNA)) & " " & Me.Section.Units.Length_string, Me.ResultsDims3LineColor, Me.ResultsDims3TextColor, Me.ResultsDims3LineColor, Me.ResultsDims3TextColor, 1, newFontDimensionsCStressC, 4, DimensionLine.DimensionLineType.Linear, DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlignWithDimLine)
                    dim_line_B.Draw(g, 180 * R.NeutralAxisInfo.theta / Math.PI)

                ElseIf Abs(yLower - yna) > 0 And NA_OutsideOfSection = False Then
                    Dim newFontDimensionsCStressC As New Font("Tahoma", 7.5)
                    Dim dim_line_yna1 As New DimensionLine(xDimForces + Me.LengthResultandsArrow / 2, yLower, xDimForces + Me.LengthResultandsArrow / 2, _
                                yna, NumberFormatter.Number.ConvertToString(Abs(yLower - yna)) & " " & Me.Section.Units.Length_string, Me.ResultsDims3LineColor, Me.ResultsDims3TextColor, _
                                Me.ResultsDims3LineColor, Me.ResultsDims3TextColor, 1, newFontDimensionsCStressC, 4, DimensionLine.DimensionLineType.Linear, _
                                DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlignWithDimLine)
                    dim_line_yna1.Draw(g, 180 * R.NeutralAxisInfo.theta / Math.PI)
                End If
            End If
        End If


        'vvvvvvvvvvvvv_________---DrawYellowLineNA_--------vvvvvvvvvvvv
        If Parameters.DrawNeutralAxis Then

            Dim newFontDimensionsText As New Font("Tahoma", 7)

            ' Label the NA line as NA
            'Show NA if inside section
            If NA_OutsideOfSection = False Then
                '---------------------draw NA value
                'determine width of headline and y'value
                Dim headstr As String = "NA"
                Dim ynaStr As String = "y'=" & NumberFormatter.Number.ConvertToString(Me.yna)
                Dim head_width As SizeF = MeasureText(g, headstr, newFontDimensionsText)
                Dim ynaWidth As SizeF = MeasureText(g, ynaStr, newFontDimensionsText)
                ' The line is extended by the wider of the two strings, which leaves room for the
                ' y' value even though only "NA" is drawn.
                TextExtend_NA = Max(head_width.Width, ynaWidth.Width)
                ' The label ends at min_xNA - c1 - TextExtend_NA / 2 and sits just above the line.
                DrawText(g, headstr, newFontDimensionsText.FontFamily, newFontDimensionsText.Style, newFontDimensionsText.Size, Me.NAColor,
                         New PointF(min_xNA - VO.c1 - TextExtend_NA / 2, Me.yna), R.NeutralAxisInfo.theta / PI * 180.0#)
                g.DrawLine(New Pen(Me.NAColor, Me.PixelsToWorldVertical(2)), _
                            CType(min_xNA - VO.c1 - TextExtend_NA, Single), CType(Me.yna, Single), _
                            CType(max_xNA + VO.c1 + VO.c2 / 2, Single), CType(yna, Single))

            End If
        End If
        ''''----------------------end draw Neutral Axis--------------------------------


        g.Transform = oldTransform.Clone

    End Sub

    Private Sub DrawPolygons(ByVal g As Graphics, ByVal Pols As List(Of GeometricEntities.IFigure))
        ' Any exception leaves the loop silently, so figures after the one that failed are not
        ' drawn in this paint.
        Try
            Dim fillAlpha As Int32
            Dim c As Color
            Dim br As System.Drawing.Brush

            ' draw all polygons that make-up this cross section
            For Each Polygon As GeometricEntities.IFigure In Pols

                If TypeOf (Polygon) Is GeometricEntities.Circle Then
                    Dim C1 As GeometricEntities.Circle = Polygon
                    C1.DrawReinforcementScaled = If(Me.Parameters.ShowStressStrainContour, True, Me.Parameters.ShowReinforcementsWithScale)  ' When illustrating Strains/Stresses all reinforcement are shown with unscaled radius
                    ' The diameter is converted from pixels on every draw, so the unscaled
                    ' diameter stays the same size on screen at any zoom.
                    C1.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Me.Parameters.UnscaledReinforcementDiameterPixels) '   too important to adjust during runtime
                ElseIf TypeOf (Polygon) Is GeometricEntities.ReinforcementLine Then
                    Dim C1 As GeometricEntities.ReinforcementLine = Polygon
                    C1.DrawReinforcementScaled = If(Me.Parameters.ShowStressStrainContour, True, Me.Parameters.ShowReinforcementsWithScale)  ' When illustrating Strains/Stresses all reinforcement are shown with unscaled radius
                    C1.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Me.Parameters.UnscaledReinforcementDiameterPixels) '   too important to adjust during runtime
                ElseIf TypeOf (Polygon) Is GeometricEntities.ReinforcementCircle Then
                    Dim C1 As GeometricEntities.ReinforcementCircle = Polygon
                    C1.DrawReinforcementScaled = If(Me.Parameters.ShowStressStrainContour, True, Me.Parameters.ShowReinforcementsWithScale)  ' When illustrating Strains/Stresses all reinforcement are shown with unscaled radius
                    C1.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Me.Parameters.UnscaledReinforcementDiameterPixels) '   too important to adjust during runtime
                ElseIf TypeOf (Polygon) Is GeometricEntities.ReinforcementRectangle Then
                    Dim C1 As GeometricEntities.ReinforcementRectangle = Polygon
                    C1.DrawReinforcementScaled = If(Me.Parameters.ShowStressStrainContour, True, Me.Parameters.ShowReinforcementsWithScale)  ' When illustrating Strains/Stresses all reinforcement are shown with unscaled radius
                    C1.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Me.Parameters.UnscaledReinforcementDiameterPixels) '   too important to adjust during runtime
                End If


                ' transparency of fill color determined by cover or not cover
                fillAlpha = 255
                ' Fill alpha is 255, or 130 when Transparent is set. Material colours below use
                ' 150 instead.
                If Me.Transparent = True Then
                    fillAlpha = 130
                End If
                c = Color.FromArgb(fillAlpha, Color.AliceBlue)

                'if chosen all polygons color then the same for all
                If Me.Parameters.UseSpecificColorForAllPolygons Then
                    ' This colour is used as given, including its own alpha, and ignores
                    ' Transparent.
                    c = Me.Parameters.ColorForAllPolygons
                ElseIf Me.Section.ParametersData.Materials.GetAllMaterials.Count > 0 Then
                    ' Color all polygons according to their respective materials
                    ' or using a wrapping schema of colors if no material is specified to them
                    Dim materialAlpha As Int32 = 255
                    If Me.Transparent = True Then
                        materialAlpha = 150
                    End If
                    ' An index of -1 means no material, and any other value indexes
                    ' GetAllMaterials directly. When the material list is empty, the AliceBlue
                    ' default stays even for polygons that have an index.
                    If Polygon.MaterialIndexProperty > -1 Then
                        c = Color.FromArgb(materialAlpha, Me.Section.ParametersData.Materials.GetAllMaterials(Polygon.MaterialIndexProperty).Color)
                    Else
                        c = Color.FromArgb(materialAlpha, Color.WhiteSmoke)
                    End If
                End If

                If Polygon.MaterialIndexProperty > -1 Then
                    If Polygon.Selected = True And Me.Parameters.highliteSelected Then
                        ' SELECTED polygon with material
                        If (TypeOf (Polygon) Is GeometricEntities.Circle AndAlso CType(Polygon, GeometricEntities.Circle).IsReinforcement = True) Or TypeOf (Polygon) Is GeometricEntities.ReinforcementLine Or TypeOf (Polygon) Is GeometricEntities.ReinforcementCircle Or TypeOf (Polygon) Is GeometricEntities.ReinforcementRectangle Then
                            ' A Circle counts as reinforcement only when IsReinforcement is True.
                            ' Reinforcement gets a 50 percent hatch and other selected shapes a
                            ' diamond hatch, both in SelectionColor over the fill colour.
                            br = New HatchBrush(HatchStyle.Percent50, Me.SelectionColor, c)
                        Else
                            br = New HatchBrush(HatchStyle.OutlinedDiamond, Me.SelectionColor, c)
                        End If
                    Else
                        ' unselected polygon with material
                        br = New SolidBrush(c)
                    End If
                Else
                    If Polygon.Selected = True And Me.Parameters.highliteSelected Then
                        ' SELECTED polygon without material
                        br = New HatchBrush(HatchStyle.DarkDownwardDiagonal, Color.DarkGray, c)
                    Else
                        ' unselected polygon without material
                        br = New HatchBrush(HatchStyle.BackwardDiagonal, Color.LightGray, c)
                    End If
                End If

                ' All shapes have a Draw Method which knows how to draw them 
                ' provide a Brush and a Pen and the Draw method uses them accordingly
                ' 2 DimensionLine along with Shape 
                If TypeOf (Polygon) Is GeometricEntities.ReinforcementLine Then
                    ' Reinforcement figures are drawn through helpers that also add dimension
                    ' lines, and those helpers receive the Selected state.
                    Draw_A_ReinforcementLine_With_DimLines(g, CType(Polygon, GeometricEntities.ReinforcementLine), PenPolygonEdge, br, Polygon.Selected)

                ElseIf TypeOf (Polygon) Is GeometricEntities.ReinforcementCircle Then
                    Draw_A_ReinforcementCircle_With_DimLines(g, CType(Polygon, GeometricEntities.ReinforcementCircle), PenPolygonEdge, br, Polygon.Selected)
                ElseIf TypeOf (Polygon) Is GeometricEntities.ReinforcementRectangle Then
                    Draw_A_ReinforcementRectangle_With_DimLines(g, CType(Polygon, GeometricEntities.ReinforcementRectangle), PenPolygonEdge, br, Polygon.Selected)
                Else

                    Polygon.Draw(g, PenPolygonEdge, br)
                End If
                br.Dispose()


            Next

        Catch
            ' no exception handling needed
        End Try

    End Sub

#End Region

End Class
