' Renders one frame of the section drawing onto the given Graphics. It paints a gradient
' background, fits the world extents in VO to the control by widening one axis, and builds a
' world-to-pixel matrix with y pointing up. It then draws layers in a fixed order, so later ones
' sit on top: grid, model, results and principal-axis overlays, then live previews for whichever
' Flags mode is active, which track CurrentPoint and the Point1/Point2/centerPoint stage flags.
' Marks of a fixed pixel size are drawn by saving the transform, switching to identity or device
' coordinates and restoring it afterwards. The pass also writes shared state (VO limits,
' VO.grid_dist_cur, RotatedPolygons, LastGoodPoint, rectCameraImage and the cursor) and raises
' hover and stress-strain events.
Imports Geometry
Imports Parameters

Partial Public Class Control
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' We redraw the control based on the various settings
    ''' </summary>
    Public Sub RePaint(ByVal g As Graphics)
        ' Every step sits inside one Try with an empty Catch. An exception anywhere, for example a
        ' combo box on an input form with nothing selected, stops the remaining layers from being
        ' drawn without any message, and the frame shows only what was painted before the failure.
        Try
            ' CurrentPointRe is a Geometry.Point built from the pointer position and is used by
            ' the preview code below. In the arc modes it can be replaced by LastGoodPoint, and
            ' that replacement then holds for every later block in this same pass.
            Dim CurrentPointRe As New Geometry.Point(CurrentPoint.X, CurrentPoint.Y)

            '' Initialize g by setting background color

            g.Clear(BackgroundColor2)

            ' Clear first fills everything with the second colour. A 45 degree linear gradient
            ' from BackgroundColor1 to BackgroundColor2 then covers the client area; both calls
            ' run before any transform is set, so they work in plain pixels.
            g.FillRectangle(New Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
                                BackgroundColor1, BackgroundColor2, 45!), Me.ClientRectangle)

            '' Set SmoothingMode to AntiAlias
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            ' Holds the world-to-pixel mapping. It is built in full below but is only assigned to
            ' g after the snap marker is drawn, because that marker uses device coordinates.
            Dim MatTransform_Local As New Drawing2D.Matrix()

            '' We should find the new scale for the drawing,where the whole model can be displayed

            sx = (Me.ClientRectangle.Width) / (VO.xmax - VO.xmin)
            ' sx and sy are pixels per world unit, horizontally and vertically, for the current
            ' view limits. Each one on its own would fit the whole extent along its own axis.
            sy = (Me.ClientRectangle.Height) / (VO.ymax - VO.ymin)

            ' message, f and sizef_s are shared by the snapped-line strain readout and the pointer
            ' stress-strain readout further down.
            Dim message As String
            Dim f As Font
            Dim sizef_s As SizeF

            Dim scale_drawing_minimum As Double ' This scale is the minimum (sx or sy)
            ' Using the smaller scale on both axes keeps the full extent visible with equal units,
            ' and the axis that had room to spare gets its limits widened by the same amount on
            ' both sides. Example: a client area of 800 x 400 px (taking Width and Height equal to
            ' the client size) with x and y ranges of 0..100 gives sx = 8 and sy = 4. sx becomes
            ' 4, delta_x = 800 / 4 - 100 = 100, and the x limits become -50..150.
            scale_drawing_minimum = Math.Min(sx, sy)

            ' When sx and sy are equal, this first branch runs and the y limits are the ones
            ' adjusted.
            If scale_drawing_minimum = sx Then
                ' we change the top and bottom margins of the screen ( so that
                ' the global geometry is visible in the control)
                sy = sx
                Dim delta_y As Double ' Distance that we have to extend the screen (in the top and bottom)

                ' The limits in VO are changed in place and kept between repaints, so the next
                ' pass starts from these widened values. If the size is unchanged and Height
                ' matches the client height, delta comes out about zero, and rounding to 7
                ' decimals drops floating residue below that size. This line uses the control's
                ' outer Height, while sy came from the client rectangle height.
                delta_y = Math.Round(Me.Height / sy - (VO.ymax - VO.ymin), 7)
                VO.ymax = VO.ymax + delta_y / 2
                VO.ymin = VO.ymin - delta_y / 2

            ElseIf scale_drawing_minimum = sy Then
                ' sy is now the common scale for both axes.
                sx = sy
                Dim delta_x As Double ' Distance that we have to extend the screen (on the left and right)
                ' This mirrors the vertical case: the view grows by delta_x / 2 on each side,
                ' using the control's outer Width.
                delta_x = Math.Round(Me.Width / sx - (VO.xmax - VO.xmin), 7)
                VO.xmax = VO.xmax + delta_x / 2
                VO.xmin = VO.xmin - delta_x / 2
            End If

            'Set up the mapping from global coordinate system to the coordinate system of the pannel
            '(Meaning, we translate and scale to specified viewing area)

            MatTransform_Local.Scale(sx, -sy)
            ' Matrix.Scale and Translate prepend by default, so a world point is shifted first and
            ' scaled second: (x, y) maps to (sx * (x - xmin), sy * (ymax - y)). That puts xmin at
            ' the left edge and ymax at the top edge, and makes world y grow upward. With xmin =
            ' -50, ymax = 100 and sx = sy = 4, world (0, 0) lands on pixel (200, 400).
            MatTransform_Local.Translate(-VO.xmin, -VO.ymax)

            '-------------------- GRID ---------------------------------------------------------

            If WorldToPixelsHorizontal(VO.grid_dist_cur) < 7 Then
                ' Only one adjustment happens per repaint. A current grid step under 7 px doubles;
                ' otherwise a base step wider than 7 px restores the base; otherwise a current
                ' step of 14 px or more halves. With a linear conversion, a step of 3 px becomes 6
                ' px on this pass and 12 px on the next, where it stays because 12 lies between 7
                ' and 14.
                VO.grid_dist_cur *= 2
            ElseIf WorldToPixelsHorizontal(VO.grid_dist) > 7 Then
                VO.grid_dist_cur = VO.grid_dist
            ElseIf WorldToPixelsHorizontal(VO.grid_dist_cur) >= 14 Then
                VO.grid_dist_cur /= 2
            End If

            '' Draw circle on current point ''

            If Parameters.DrawCircleOnCurrentPoint Then
                ' The snap marker is drawn before g.Transform is set, so CurrentSnapPointDevice
                ' and SnapCircle_Radius_pixels are in pixels and the marker keeps its size at any
                ' zoom. A pointer that sits on an entry of MidPointsToSnap gets a triangle instead
                ' of a circle.
                If MidPointsToSnap.Contains(New Geometry.Point(CurrentPoint.X, CurrentPoint.Y)) Then

                    ' PtF(2) declares three elements, indices 0 to 2. They are two upper corners
                    ' at plus and minus the radius, and an apex one radius below the point, since
                    ' device y grows downward. With radius 5 at (100, 100), the corners are (95,
                    ' 95), (105, 95) and (100, 105).
                    Dim PtF(2) As PointF
                    PtF(0) = New PointF(CurrentSnapPointDevice.x - SnapCircle_Radius_pixels, _
                                        CurrentSnapPointDevice.y - SnapCircle_Radius_pixels)

                    PtF(1) = New PointF(CurrentSnapPointDevice.x + SnapCircle_Radius_pixels, _
                                        CurrentSnapPointDevice.y - SnapCircle_Radius_pixels)

                    PtF(2) = New PointF(CurrentSnapPointDevice.x, _
                                        CurrentSnapPointDevice.y + SnapCircle_Radius_pixels)

                    g.DrawPolygon(PenMidPoint, PtF)

                Else
                    DrawCircleAroundPoint(g, CurrentSnapPointDevice, PenCurrentPoint, SnapCircle_Radius_pixels, False, False, Nothing)
                End If
            End If

            '' At this point, the device coordinate system is considered to coincide
            '' with the world coordinate system  (0,0 is center of panel)

            '' Set the graphics object transformation matrix to matTransform
            '' This takes coordinates from the global coordinate system and 

            g.Transform = MatTransform_Local

            '' DRAWING HAPPENS HERE ''
            If Parameters.DrawGrid Then
                ' From here on, coordinates are in world units through MatTransform_Local. Layers
                ' are painted in the order of the code, so the grid and ruler lie under the model,
                ' and the previews further down lie over it.
                DrawGrid(g)
            End If

            If Parameters.DrawRuler Then
                DrawRuler(g)
            End If

            ' DrawModel runs on every pass, whatever the Parameters switches say.
            DrawModel(g)

            ' Help lines appear for any of the four reinforcement insert modes; Or evaluates all
            ' four flags.
            If Flags.InsertReinforcementLine Or Flags.InsertReinforcementCircle Or Flags.InsertReinforcementRectangle Or Flags.InsertSingleReinforcementBar Then
                DrawReinforcementHelpLines(g)
            End If

            ' Intersection points are given in world units here and are marked with dark red
            ' circles of radius 4.
            If IntersectionPoints IsNot Nothing Then

                For Each pt As Geometry.Point In IntersectionPoints
                    ' draw circle around centroid
                    DrawCircleAroundPoint(g, pt, Pens.DarkRed, 4, True, False, Nothing)
                Next

            End If

            ' Each help point is drawn as a fixed cross. The world transform is saved and replaced
            ' by identity, the origin is moved to the point's pixel position from
            ' TransformToDevice, and the transform is restored after the two lines, so the cross
            ' size does not follow the zoom.
            If Parameters.showHelpPoints Then
                For Each hp As Geometry.Point In Section.HelpPoints
                    ' Graphics.Transform returns a copy of the matrix, so this saved object is not
                    ' touched by the TranslateTransform below and can be put back at the end of
                    ' the iteration.
                    Dim old_matTransform As Drawing2D.Matrix = g.Transform.Clone()
                    g.Transform = New Drawing2D.Matrix()
                    Dim locPtDrawingDev As Drawing.Point = TransformToDevice(New PointF(hp.x, hp.y))
                    g.TranslateTransform(locPtDrawingDev.X, locPtDrawingDev.Y)

                    Const crossSize As Integer = 4
                    ' A new 1 px pen in HelpPointsColor is created for each help point. The cross
                    ' arms reach crossSize pixels each way from the point, giving an 8 px cross.
                    Dim pen As New Pen(HelpPointsColor, 1)

                    g.DrawLine(pen, crossSize, 0, -crossSize, 0)
                    g.DrawLine(pen, 0, crossSize, 0, -crossSize)

                    g.Transform = old_matTransform.Clone
                Next
            End If

            '' Draw axes
            If Parameters.DrawAxes Then
                ' Global axes are drawn at the world origin with no rotation. They are labelled
                ' with the axis names of the current convention and given a length of 50.
                DrawAxes(g, New PointF(0, 0), 0, PenAxes, _
                Section.UserViewOptions.AxesConvention.getHorAxisName, Section.UserViewOptions.AxesConvention.getVerAxisName, New SolidBrush(PenAxes.Color), 50, False)

            End If

            ' This block overlays the section properties: centroid axes, principal axes, the
            ' inertia ellipse with its two principal moments, a "C" mark and the principal angle.
            ' Nothing here runs until InertiaResults exists.
            If Section.Results.InertiaResults IsNot Nothing Then
                Dim Inertia As Results.InertiaData = Section.Results.InertiaResults

                ' The Centroid check guards the x and y reads below. And evaluates both operands,
                ' which is harmless because Inertia is known to be non-null here.
                If Parameters.DrawInertiaResults And Inertia.Centroid IsNot Nothing Then
                    ' The centroid is in world units. It is used both for the axes drawn under the
                    ' world transform and for the conversion to device pixels further down.
                    Dim x As Double = Section.Results.InertiaResults.Centroid.x
                    Dim y As Double = Section.Results.InertiaResults.Centroid.y
                    ' PrincipalAngle is treated as degrees: it goes straight into RotateTransform,
                    ' and it is converted with / 180 * PI for Sin and Cos further down.
                    Dim theta As Double = Section.Results.InertiaResults.PrincipalAngle

                    Dim xmin As Double
                    Dim xmax As Double
                    Dim ymin As Double
                    Dim ymax As Double

                    ' FindViewLimits fills the four limits through ByRef arguments. The larger of
                    ' the two spans sets the length of both axis pairs, so they follow the model's
                    ' size on screen rather than the window shape.
                    FindViewLimits(0, xmin, xmax, ymin, ymax)
                    Dim x_dif As Double = xmax - xmin 'this is the x length of totalSegments
                    Dim y_dif As Double = ymax - ymin

                    ' Example: if the larger span measures 700 px on screen, ln7 = 100 px for the
                    ' centroid axes and ln4 = 175 px for the principal axes.
                    Dim length As Double = Math.Max(x_dif, y_dif)

                    '' We divide the total length into 7 (this is somewhat arbitrary though)
                    Dim ln7 As Integer = Math.Round(WorldToPixelsHorizontal(length) / 7!)

                    '' We divide the total length by 4  (this also a bit arbitrary)
                    Dim ln4 As Integer = Math.Round(WorldToPixelsHorizontal(length) / 4!)

                    '%%%%%%%%%%%%%%%% DRAW AXES - ORIGIN AT CENTROID %%%%%%%%%%%%%%%"

                    '' Draw global axes at centroid
                    DrawAxes(g, New PointF(x, y), 0, New Pen(CentroidAxesColor, 1.0E-20F), _
                        Section.UserViewOptions.AxesConvention.getHorAxisName & ",c", Section.UserViewOptions.AxesConvention.getVerAxisName & ",c", _
                        New SolidBrush(CentroidAxesColor), ln7, False)

                    '' Draw principal axes at centroid
                    DrawAxes(g, New PointF(x, y), theta, New Pen(PrincipalAxesColor, 1.0E-20F), _
                    Section.UserViewOptions.AxesConvention.getHorAxisName & "'", Section.UserViewOptions.AxesConvention.getVerAxisName & "'", _
                    New SolidBrush(PrincipalAxesColor), ln4, False)


                    ' The ellipse and moment texts are laid out in pixels. The transform is saved,
                    ' reset to identity, moved to the centroid's pixel position and rotated by
                    ' -theta. With device y pointing down, a negative GDI+ angle turns
                    ' counterclockwise on screen, which matches a positive angle in the y-up world
                    ' view.
                    Dim old_matTransform2 As Drawing2D.Matrix = g.Transform.Clone()
                    ' Reset transformation matrix
                    ' -   because we want to use absolute screen coordinates
                    g.Transform = New Drawing2D.Matrix()         ' after this, axes are aligned with screen

                    '' We want to translate InertiaResults.Centroid to screen coordinates (pixels)
                    Dim CentDevice As Drawing.Point = TransformToDevice(New PointF(x, y))
                    ' TranslateTransform prepends, so from here on local (0, 0) is the centroid
                    ' pixel and the rotation that follows turns about it.
                    g.TranslateTransform(CentDevice.X, CentDevice.Y)

                    '' Draw principal moments of intertia


                    g.RotateTransform(-theta)

                    ' The ellipse is sized from the window, not from the section: the larger
                    ' semi-axis is one eighth of the shorter client side, so an 800 x 400 area
                    ' gives 50 px.
                    Dim shorterSideOfTotalPolyRectangle_pixels As Integer = _
                        Math.Min(Me.ClientRectangle.Height, Me.ClientRectangle.Width)

                    ' Assigning the quotient to an Integer rounds it, so 403 / 8 = 50.375 becomes
                    ' 50.
                    Dim divisionOfSectionDimension_pixels As Integer = shorterSideOfTotalPolyRectangle_pixels / 8

                    '' 'y_pixels'  is the radius of the inertia ellipse along local y axis
                    Dim y_pixels As Single
                    '' 'z_pixels' is the radius of the inertia ellipse along local z axis
                    Dim z_pixels As Single

                    ' The larger principal moment gets the full radius and the other is scaled by
                    ' the ratio of the moments, so the ellipse shape shows their proportion.
                    ' Example: Iy = 200, Iz = 50 and 50 px give y_pixels = 50 and z_pixels = 12.5.
                    ' Equal moments take the Else branch and draw a circle.
                    If Inertia.Iy_principal > Inertia.Iz_principal Then
                        y_pixels = divisionOfSectionDimension_pixels
                        z_pixels = divisionOfSectionDimension_pixels * Inertia.Iz_principal / Inertia.Iy_principal
                    Else
                        z_pixels = divisionOfSectionDimension_pixels
                        y_pixels = divisionOfSectionDimension_pixels * Inertia.Iy_principal / Inertia.Iz_principal
                    End If


                    'draw inertia ellipse
                    g.DrawEllipse(New Pen(InertiaEllipseColor), -y_pixels, -z_pixels, 2 * y_pixels, 2 * z_pixels)

                    'text of inertia lato y (=Iy_principal + middle segment of top of ellipse)

                    Dim text1 As String

                    ' Iy is written starting at the right end of the local horizontal semi-axis.
                    ' This is in the rotated frame, so the text turns with the principal axes.
                    text1 = NumberFormatter.Number.ConvertToString(Inertia.Iy_principal)


                    Dim textsizeIy As SizeF = g.MeasureString(text1, InertiaTextFont)
                    g.DrawString(text1, InertiaTextFont, New SolidBrush(InertiaEllipseColor), y_pixels, 0)

                    'text of inertia lato z (=Iz_principal + middle upper segment of ellipse)

                    Dim text2 As String

                    text2 = NumberFormatter.Number.ConvertToString(Inertia.Iz_principal)


                    Dim textsizeIz As SizeF = g.MeasureString(text2, InertiaTextFont)
                    ' Iz is centred horizontally over the ellipse, with the bottom edge of the
                    ' text resting on the top of the ellipse at -z_pixels.
                    g.DrawString(text2, InertiaTextFont, New SolidBrush(InertiaEllipseColor), -textsizeIz.Width / 2, -z_pixels - textsizeIz.Height)

                    ' Undoing the rotation keeps the centroid translation, so the "C" mark stands
                    ' upright. It is placed left of the centroid with a 5 px gap, centred
                    ' vertically, in a bold font 2 points larger than InertiaTextFont.
                    g.RotateTransform(theta)

                    Dim theTextSizeC As SizeF = g.MeasureString("C", New Font(InertiaTextFont.FontFamily, InertiaTextFont.Size + 2, FontStyle.Bold))
                    g.DrawString("C", New Font(InertiaTextFont.FontFamily, InertiaTextFont.Size + 2, FontStyle.Bold), _
                                     New SolidBrush(CentroidAxesColor), -theTextSizeC.Width - 5, -theTextSizeC.Height / 2)

                    'Draw principal axes system
                    If Math.Round(theta, 2) <> 0 Then
                        ' The angle arc is skipped when theta rounds to 0.00. It has a radius of
                        ' 25 px, starts at -theta and sweeps theta, running in screen angles from
                        ' the principal axis back to the horizontal.
                        g.DrawArc(New Pen(PrincipalSystemAngleColor, 1.0E-20F), -25, -25, 50, 50, CSng(-theta), CSng(theta))

                        Dim pt_Theta As PointF
                        ' The angle text sits 30 px from the centroid along the bisector of the
                        ' arc; the y term is negated because device y grows downward. For theta =
                        ' 30 the point is about (28.98, -7.76).
                        pt_Theta = New PointF(30 * Math.Cos(theta / 2# / 180 * Math.PI), -30 * Math.Sin(theta / 2# / 180 * Math.PI))
                        Dim sizeThetaText As SizeF
                        ' Math.Round gives a Double that is turned into text implicitly, so 30.456
                        ' is shown as 30.46.
                        Dim thetaString As String = Math.Round(theta, 2)
                        sizeThetaText = g.MeasureString(thetaString, InertiaTextFont)
                        ' The text is pulled back by sin(theta / 2) times half its width and
                        ' raised by the same factor times half its height on top of being centred
                        ' on its height. This moves the label further from the arc as the bisector
                        ' tilts.
                        g.DrawString(thetaString, InertiaTextFont, New SolidBrush(PrincipalSystemAngleColor), (pt_Theta.X - Math.Sin(theta / 2# / 180 * Math.PI) * sizeThetaText.Width / 2), (pt_Theta.Y - sizeThetaText.Height / 2 - Math.Sin(theta / 2# / 180 * Math.PI) * sizeThetaText.Height / 2))
                        ' A small "o" is written right after the number as a degree sign, in a
                        ' font 4 points smaller. If InertiaTextFont.Size is 4 or less, the Font
                        ' constructor throws and the outer Catch ends the pass.
                        g.DrawString("o", New Font(InertiaTextFont.FontFamily, InertiaTextFont.Size - 4), New SolidBrush(PrincipalSystemAngleColor), (pt_Theta.X - Math.Sin(theta / 2# / 180 * Math.PI) * sizeThetaText.Width / 2 + sizeThetaText.Width), (pt_Theta.Y - sizeThetaText.Height / 2 - Math.Sin(theta / 2# / 180 * Math.PI) * sizeThetaText.Height / 2))

                    End If

                    ' Restores the world transform saved at the start of this block, so the later
                    ' layers draw in world units again.
                    g.Transform = old_matTransform2.Clone 'Go back to previous transformation matrix

                End If
                ' Only clears the local reference; Section.Results.InertiaResults is left as it
                ' is.
                Inertia = Nothing
            End If


            'DRAW CROSS ON CURRENT POINT
            If Parameters.DrawCrossOnCurrentPoint Then
                ' A near-zero pen width makes GDI+ draw the thinnest possible line, whatever the
                ' world scale. The two dashed lines run across the full view limits and cross at
                ' the pointer.
                Dim penCross As New Pen(CrossColor, 1.0E-20F)
                penCross.DashStyle = Drawing2D.DashStyle.Dash
                g.DrawLine(penCross, VO.xmin, CurrentPoint.Y, VO.xmax, CurrentPoint.Y)
                g.DrawLine(penCross, CurrentPoint.X, VO.ymin, CurrentPoint.X, VO.ymax)
            End If

            ' The texts in this font are measured and drawn in pixels (MeasureText, DrawText).
            f = New Drawing.Font("Tahoma", 9)

            ' drawing line perpendicular to selected line
            '''''''''''''''''''''''''''''''''''''''''''
            '''''''''''''' STRESS STRAIN DIAGRAM ''''''''''''''''''''
            '''''''''''''''''''''''''''''''''''''''''''

            If bFoundLineToSnapTo And Parameters.DrawLinePerpendicularToSnapedLine And _
            (Not PanViewStarted) And (Not Flags.ZoomWindow) And (Not Flags.DrawBoxedSelection) Then
                ' This readout needs a snapped line, the option switched on, and no pan, zoom
                ' window or boxed selection in progress. DeformedResultsToDraw must then be set;
                ' its NeutralAxisInfo supplies theta, e0 and phi.
                Dim deformedRes As Results.DeformedResults = Parameters.DeformedResultsToDraw
                ' use only local y coordinate
                Dim locPt As Geometry.Point = CurrentPointRe.RotateSystem(deformedRes.NeutralAxisInfo.theta)
                ' triplet holds two points (indices 0 and 1), so DrawLines draws one segment,
                ' perpendicular to the snapped line, in world units.
                Dim triplet(1) As Drawing.PointF
                triplet(0) = New Drawing.PointF(LinePerpendicularToSnapedLine.P1.x, LinePerpendicularToSnapedLine.P1.y)
                triplet(1) = New Drawing.PointF(LinePerpendicularToSnapedLine.P2.x, LinePerpendicularToSnapedLine.P2.y)
                g.DrawLines(PenLinePerpendicularToSnapedLine, triplet)

                ' We save old matTransform:
                Dim oldMatTransform As Drawing2D.Matrix = g.Transform.Clone()

                g.Transform.Reset()
                ' NeutralAxisInfo.theta is in radians, unlike PrincipalAngle above. It is
                ' converted to degrees here for RotateTransform and again for the text angle.
                g.RotateTransform(deformedRes.NeutralAxisInfo.theta / Math.PI * 180) ' Now moHorizontal and moVertical (global axes) are not aligned with the principle axes

                Dim locPt_y As Double = locPt.y
                ' Only the copy used in the strain formula is converted to consistent units;
                ' locPt_y itself, in section units, still positions the text below.
                Dim locPt_y_drawing As Double = UnitsConverter.ConvertLength(locPt_y, Section.Units.Length, Section.consistentUnits.Length)
                Dim curvature As Double = UnitsConverter.ConvertCurvature(deformedRes.NeutralAxisInfo.phi, Section.Units.Moment_Length, Section.consistentUnits.Moment_Length)
                ' Strain at the pointer follows a linear distribution: e0 plus the curvature times
                ' the pointer's distance across the neutral axis, after both values are converted
                ' to consistent units. Example: e0 = -0.001, a curvature of 0.00002 and a local y
                ' of 50 give -0.001 + 0.001 = 0.
                Dim strainAtPoint As Double = deformedRes.NeutralAxisInfo.e0 + curvature * locPt_y_drawing

                'We estimate that max_xNA corresponds to the length of the x axis moment diagram
                ' The text sits above the diagram at x = max_xNA + c1 + c2 + gap + scaleNA * strain.
                message = NumberFormatter.Number.ConvertToString(strainAtPoint)

                ' The label is shifted right by its own measured width only when the strain is
                ' positive; zero or negative strain adds nothing.
                sizef_s = MeasureText(g, message, f)

                DrawText(g, message, f.FontFamily, f.Style, f.Size, StrainDiagramColor1,
                         New PointF(max_xNA + VO.c1 + VO.c2 + VO.gap + scaleNA * strainAtPoint + If(strainAtPoint > 0, sizef_s.Width, 0), locPt_y),
                         deformedRes.NeutralAxisInfo.theta / Math.PI * 180)

                ' Restores the transform cloned before the rotation, so later layers are not drawn
                ' rotated.
                g.Transform = oldMatTransform.Clone() 'Go back to previous transformation matrix
            End If

            If Parameters.ShowCurrentStrainStress Then

                Dim strain, stress As Double

                ' The readouts and the event happen only when the calculation reports success. The
                ' strain line sits above the pointer and the stress line just below it, both
                ' starting at the pointer.
                If CalculateStressStrainAtPoint(CurrentPoint.X, CurrentPoint.Y, strain, stress, Nothing) Then

                    message = "Strain: " & NumberFormatter.Number.ConvertToString(strain)
                    sizef_s = MeasureText(g, message, f)
                    DrawText(g, message, f.FontFamily, f.Style, f.Size, CurrentStressStrainColor, New PointF(CurrentPoint.X + sizef_s.Width, CurrentPoint.Y), 0)

                    message = "Stress: " & NumberFormatter.Number.ConvertToString(stress) & " " _
                    & Section.Units.Stress_string
                    sizef_s = MeasureText(g, message, f)
                    ' The stress line is offset by the measured height of its own text and ends
                    ' with the section's stress unit string.
                    DrawText(g, message, f.FontFamily, f.Style, f.Size, CurrentStressStrainColor, New PointF(CurrentPoint.X + sizef_s.Width, CurrentPoint.Y - sizef_s.Height), 0)

                    ' The event passes stress before strain, the reverse of the order in which the
                    ' values are shown, and it fires on every repaint where the calculation
                    ' succeeds.
                    RaiseEvent CurrentPointStressStrain(stress, strain)

                End If

            End If


            '____________________________________

            '       ROTATION SELECTION
            '____________________________________

            '' POLYGON ROTATION
            If Flags.RotateSelectedPols And RotationCenterSpecified Then
                ' Before a first rotation point exists, only the line from the rotation centre to
                ' the pointer is drawn. After that, the rotation angle is the total angle of a
                ' circular arc about RotationCenter, from RotationPoint1 to the point that
                ' CalculateP2Arc derives from the pointer.
                If RotationPoint1Specified Then
                    Dim currentPoint_local As New Geometry.Point(CurrentPoint.X, CurrentPoint.Y)
                    Dim lenCurrentToRotCenter As Double = DistanceBetweenPoints(currentPoint_local, RotationCenter)

                    Dim secLocal As New Geometry.Segment(RotationPoint1, CalculateP2Arc(RotationPoint1, currentPoint_local, RotationCenter), Geometry.SegmentType.CircleArc, RotationCenter)
                    ' theta is the arc's TotalAngle and goes straight into IFigure.Rotate, with
                    ' the same centre.
                    Dim theta As Double = secLocal.TotalAngle

                    ' Reset rotated polygons. Fill rotatedPolygons with the selected polygons.
                    RotatedPolygons.Clear()
                    ' RotatedPolygons is emptied and refilled on each repaint, so it always
                    ' reflects the current pointer. listCheck stops a polygon index that appears
                    ' more than once in SelectedPolygonIndeces from being rotated and added twice.
                    Dim listCheck As New List(Of Integer)
                    Dim cnt As Integer = 0
                    For Each polIndex As Integer In SelectedPolygonIndeces

                        If Not listCheck.Contains(polIndex) Then
                            ' Each figure is fetched from Section.GeometricData.Figures by its
                            ' index and cloned, and Rotate is applied to the clone.
                            Dim pol As GeometricEntities.IFigure = Section.GeometricData.Figures(polIndex).Clone
                            pol.Rotate(RotationCenter, theta)
                            RotatedPolygons.Add(pol)

                            listCheck.Add(polIndex)
                            cnt += 1
                        End If
                    Next

                    ' Two lines show the reference direction to RotationPoint1 and the current
                    ' direction to the pointer.
                    DrawXLine(g, RotationCenter, New Geometry.Point(RotationPoint1.x, RotationPoint1.y))
                    DrawXLine(g, RotationCenter, New Geometry.Point(CurrentPoint.X, CurrentPoint.Y))


                Else
                    DrawXLine(g, RotationCenter, New Geometry.Point(CurrentPoint.X, CurrentPoint.Y))
                End If
            End If

            '' POLYGON MIRROR AREA AROUND AXIS
            If Flags.MirrorSelectedPols And MirrorAxisP1Specified Then
                ' While mirroring, once the first axis point is set, the candidate axis is drawn
                ' from that point to the pointer.
                DrawXLine(g, MirrorAxisP1, New Geometry.Point(CurrentPoint.X, CurrentPoint.Y))
            End If

            ' DRAW CIRCLE
            '============

            If Flags.InsertCircle2 Then

                ' The circle preview is centred on the fixed centre point once one is set, and
                ' otherwise on the pointer. In both cases it is shifted by the offsets from the
                ' circle input form, and its diameter also comes from that form.
                Dim ptCenterCircle As Geometry.Point

                If centerPointSpecified Then
                    ptCenterCircle = New Geometry.Point(centerPoint.x + InputFormCircle2Data.CenterPointOffsetDx, centerPoint.y + InputFormCircle2Data.CenterPointOffsetDy)
                Else
                    ptCenterCircle = New Geometry.Point(CurrentPoint.X + InputFormCircle2Data.CenterPointOffsetDx, CurrentPoint.Y + InputFormCircle2Data.CenterPointOffsetDy)
                End If

                Dim c As New GeometricEntities.Circle(ptCenterCircle, InputFormCircle2Data.Diameter, Section.Units)
                ' Drawn with PenPolygonEdge and a transparent brush, so only the outline shows.
                c.Draw(g, PenPolygonEdge, Brushes.Transparent)
            End If

            ' DRAW SINGLE REINFORCEMENT
            '========================
            If Flags.InsertSingleReinforcementBar Then

                ' Same choice of centre as the circle preview, using the offsets from the single
                ' bar form.
                Dim ptCenterBar As Geometry.Point

                If centerPointSpecified Then
                    ptCenterBar = New Geometry.Point(centerPoint.x + InputFormSingleReinforcementBarData.CenterPointOffsetDx, centerPoint.y + InputFormSingleReinforcementBarData.CenterPointOffsetDy)
                Else
                    ptCenterBar = New Geometry.Point(CurrentPoint.X + InputFormSingleReinforcementBarData.CenterPointOffsetDx, CurrentPoint.Y + InputFormSingleReinforcementBarData.CenterPointOffsetDy)
                End If

                ' The bar diameter is taken from the rebar selected in ComboBox2 of the input
                ' form. With nothing selected, DirectCast yields Nothing and reading Diameter
                ' throws, which the outer Catch absorbs.
                Dim rebar As New GeometricEntities.Circle(ptCenterBar, (DirectCast(InputFormSingleReinforcementBarForm.ComboBox2.SelectedItem, ReinforcementRebar)).Diameter, Section.Units)
                rebar.Rebar.Diameter = (DirectCast(InputFormSingleReinforcementBarForm.ComboBox2.SelectedItem, ReinforcementRebar)).Diameter
                ' IsReinforcement is the same flag the hover text checks further down to call a
                ' circle a rebar rather than a circle.
                rebar.IsReinforcement = True
                rebar.DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                ' The unscaled diameter is a pixel size turned into world units, so a bar drawn
                ' unscaled keeps the same size on screen at any zoom.
                rebar.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)
                rebar.Draw(g, PenPolygonEdge, Brushes.Transparent)
            End If
            '' RUBBER PARTS
            '================
            If Flags.RubberStarted Then
                ' Both rubber rectangles are reduced to the smaller corner plus a positive width
                ' and height, whatever the drag direction. Example: start (10, 5) and pointer (4,
                ' 8) give x = 4, y = 5, width 6 and height 3.
                If Flags.DrawBoxedSelection Then
                    '' DRAWING A SELECTION RECTANGLE ''

                    Dim rectx As Single
                    Dim recty As Single
                    Dim rectwidth As Single
                    Dim rectheight As Single

                    rectx = Math.Min(StartPointRubber.X, CurrentPoint.X)
                    recty = Math.Min(StartPointRubber.Y, CurrentPoint.Y)
                    rectwidth = Math.Max(StartPointRubber.X, CurrentPoint.X) - rectx
                    rectheight = Math.Max(StartPointRubber.Y, CurrentPoint.Y) - recty

                    ' Dragging to the right draws a solid outline and dragging to the left a
                    ' dashed 4-3 one. The style is written into the shared PenSelection, so each
                    ' pass sets it again.
                    If CurrentPoint.X > StartPointRubber.X Then
                        PenSelection.DashStyle = Drawing2D.DashStyle.Solid
                    Else
                        PenSelection.DashStyle = Drawing2D.DashStyle.Dash
                        PenSelection.DashPattern = New Single() {4, 3}
                    End If

                    ' An OutOfMemoryException from DrawRectangle is caught here so the rest of the
                    ' pass still runs; other exceptions fall to the outer Catch.
                    Try
                        g.DrawRectangle(PenSelection, rectx, recty, rectwidth, rectheight)

                    Catch err As OutOfMemoryException
                        Dim n As Integer = 0
                    End Try

                End If

                If Flags.ZoomWindow Then
                    Dim rectx As Single
                    Dim recty As Single
                    Dim rectwidth As Single
                    Dim rectheight As Single

                    rectx = Math.Min(StartPointRubber.X, CurrentPoint.X)
                    recty = Math.Min(StartPointRubber.Y, CurrentPoint.Y)
                    rectwidth = Math.Max(StartPointRubber.X, CurrentPoint.X) - rectx
                    ' Same reduction to the smaller corner as for the selection rectangle.
                    rectheight = Math.Max(StartPointRubber.Y, CurrentPoint.Y) - recty

                    PenZoomWindow.DashStyle = Drawing2D.DashStyle.Dot
                    ' DashOffset is given in world units converted from 50 px, because the pen
                    ' draws under the world transform.
                    PenZoomWindow.DashOffset = PixelsToWorldHorizontal(50)

                    Try
                        g.DrawRectangle(PenZoomWindow, rectx, recty, rectwidth, rectheight)
                    Catch err As OutOfMemoryException
                        Dim n As Integer = 0
                    End Try

                End If

            End If

            ' The linear dimension preview has two stages. With only the first point, a temporary
            ' line runs to the pointer and shows their distance. Once the second point is fixed,
            ' the measured length is taken between the two stored points, and the pointer only
            ' sets how far the line is pushed out, through GetExtendDistanceForThirdPoint.
            If Flags.InsertCustomDimensionLine_Linear Then
                If FirstPointSpecified_dimLine And Not SecondPointSpecified_dimLine Then

                    ' Create a temp dimension line
                    Dim tempDimLine As GeometricEntities.DimensionLine = _
                    New GeometricEntities.DimensionLine(FirstPoint_dimLine.x, FirstPoint_dimLine.y, CurrentPoint.X, CurrentPoint.Y, _
                    DistanceBetweenPoints(New Geometry.Point(FirstPoint_dimLine.x, FirstPoint_dimLine.y), New Geometry.Point(CurrentPoint.X, CurrentPoint.Y)), _
                    DimLineColor, DimLineTextColor, SelectedDimLineColor, SelectedDimLineTextColor, 1, DimensionLineTextFont, 4, _
                    GeometricEntities.DimensionLine.DimensionLineType.Linear, GeometricEntities.DimensionLine.TextPlacement.OverDimLine, GeometricEntities.DimensionLine.TextRotation.AlignWithDimLine, True, 0, 1, 0)

                    tempDimLine.Draw(g, 0)


                ElseIf SecondPointSpecified_dimLine Then

                    Dim dl As New GeometricEntities.DimensionLine(FirstPoint_dimLine.x, FirstPoint_dimLine.y, _
                    SecondPoint_dimLine.x, SecondPoint_dimLine.y, _
                    DistanceBetweenPoints(New Geometry.Point(FirstPoint_dimLine.x, FirstPoint_dimLine.y), _
                        New Geometry.Point(SecondPoint_dimLine.x, SecondPoint_dimLine.y)), _
                         DimLineColor, DimLineTextColor, SelectedDimLineColor, SelectedDimLineTextColor, _
                         1, DimensionLineTextFont, 4, _
                         GeometricEntities.DimensionLine.DimensionLineType.Linear, _
                           GeometricEntities.DimensionLine.TextPlacement.OverDimLine, _
                         GeometricEntities.DimensionLine.TextRotation.AlignWithDimLine, True, 0, 1, 0)

                    dl.extendDistance = dl.GetExtendDistanceForThirdPoint(New Geometry.Point(CurrentPoint.X, CurrentPoint.Y))
                    dl.Draw(g, 0)

                End If
            End If

            ' The radial dimension preview has the same two stages. After the second point, the
            ' pointer sets a new end for the dimension line, and a dash-dot arc about the start
            ' point links the stored end to that new end.
            If Flags.InsertCustomDimensionLine_Radial Then
                If FirstPointSpecified_dimLine And Not SecondPointSpecified_dimLine Then
                    'Draw TEMP DIMESION LINE !!

                    ' Create a temp dimension line
                    Dim tempDimLine As GeometricEntities.DimensionLine = _
                    New GeometricEntities.DimensionLine(FirstPoint_dimLine.x, FirstPoint_dimLine.y, CurrentPoint.X, CurrentPoint.Y, _
                    (DistanceBetweenPoints(New Geometry.Point(FirstPoint_dimLine.x, FirstPoint_dimLine.y), New Geometry.Point(CurrentPoint.X, CurrentPoint.Y))), _
                    DimLineColor, DimLineTextColor, SelectedDimLineColor, SelectedDimLineTextColor, 1, DimensionLineTextFont, 4, _
                    GeometricEntities.DimensionLine.DimensionLineType.Radial, GeometricEntities.DimensionLine.TextPlacement.OverDimLine, GeometricEntities.DimensionLine.TextRotation.AlignWithDimLine, True, 0, 1, 0)


                    tempDimLine.Draw(g, 0)

                ElseIf SecondPointSpecified_dimLine Then
                    'Draw TEMP DIMESION LINE !!
                    Dim dl As New GeometricEntities.DimensionLine(FirstPoint_dimLine.x, FirstPoint_dimLine.y, _
                    SecondPoint_dimLine.x, SecondPoint_dimLine.y, _
                    DistanceBetweenPoints(New Geometry.Point(FirstPoint_dimLine.x, FirstPoint_dimLine.y), _
                        New Geometry.Point(SecondPoint_dimLine.x, SecondPoint_dimLine.y)), _
                         DimLineColor, DimLineTextColor, SelectedDimLineColor, SelectedDimLineTextColor, _
                         1, DimensionLineTextFont, 4, _
                         GeometricEntities.DimensionLine.DimensionLineType.Radial, _
                            GeometricEntities.DimensionLine.TextPlacement.OverDimLine, _
                            GeometricEntities.DimensionLine.TextRotation.AlignWithDimLine, True, 0, 1, 0)

                    With dl
                        .GetNewEndingPointForSpecifiedOtherPoint(New Geometry.Point(CurrentPoint.X, CurrentPoint.Y))
                        ' The new end derived from the pointer is stored in Pend_dimLine. TempSeg
                        ' is the circular arc about (xStart, yStart) from (xEnd, yEnd) to that
                        ' end.
                        .Pend_dimLine = .GetNewEndingPointForSpecifiedOtherPoint(New Geometry.Point(CurrentPoint.X, CurrentPoint.Y))
                        Dim TempSeg As New Geometry.Segment(New Geometry.Point(.xEnd, .yEnd), .Pend_dimLine, Geometry.SegmentType.CircleArc, _
                                               New Geometry.Point(.xStart, .yStart))

                        Dim PenLine3 As New Pen(.LineColor)
                        ' PenLine3 uses the dimension line's colour with a dash-dot style, and
                        ' serves only for the extension arc.
                        PenLine3.DashStyle = Drawing2D.DashStyle.DashDot

                        'Draw the dimension line
                        dl.Draw(g, 0)

                        'Draw the extension arc
                        If TempSeg.TotalAngle < 360 Then
                            ' No arc is drawn once its total angle reaches 360. Arcs of 180 or
                            ' more are drawn with their endpoints swapped, from P2 back to P1
                            ' about the same centre, instead of as TempSeg itself.
                            If TempSeg.TotalAngle < 180 Then
                                Dim tempFigure As New GeometricEntities.SingleSegment(TempSeg)
                                tempFigure.Draw(g, PenLine3)
                            Else
                                Dim TempSeg2 As New Geometry.Segment(TempSeg.P2, TempSeg.P1, _
                                                                   Geometry.SegmentType.CircleArc, TempSeg.ArcCenter)

                                Dim tempFigure As New GeometricEntities.SingleSegment(TempSeg2)
                                tempFigure.Draw(g, PenLine3)
                            End If
                        End If
                    End With

                End If
            End If

            ' Label preview: the arrow tip stays on the first point clicked, and the label body
            ' follows the pointer with the fixed text "User label".
            If Flags.InsertLabel AndAlso FirstPointSpecified_label Then
                Dim lab As GeometricEntities.Label
                lab = New GeometricEntities.Label("User label", LabelLineColor, LabelTextColor, LabelSelectedLineColor, LabelSelectedTextColor, LabelTextFont)

                lab.ArrowPoint = FirstPoint_label.Clone()
                lab.LabelCenterPoint = New Geometry.Point(CurrentPoint.X, CurrentPoint.Y)
                lab.Draw(g)

            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '  Insert drawing reinforcement lines
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            If Flags.InsertReinforcementLine AndAlso Point1Specified Then


                ' Until the second point is fixed, the pointer acts as the end of the line, so the
                ' preview stretches with the mouse.
                Dim p2 As Geometry.Point = Nothing

                If Point2Specified Then
                    p2 = Point2
                Else
                    p2 = CurrentPointRe
                End If

                ' The rebar comes from ComboBox2 and the material from ComboBox1 of the line input
                ' form. The material index is found by matching the selected material's NameUI
                ' against the NameUI property of all materials.
                Dim curRebar As ReinforcementRebar = DirectCast(InputFormReinforcementLineForm.ComboBox2.SelectedItem, ReinforcementRebar)
                Dim par As New GeometricEntities.ReinforcementLine(Point1, p2, curRebar, Section.Units)
                par.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(System.ComponentModel.TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), _
                    ((DirectCast(InputFormReinforcementLineForm.ComboBox1.SelectedItem, MaterialBaseClass)).NameUI))
                ' The remaining settings are copied from the line form's data object, so the
                ' preview reflects the form's current spacing, bar count and end distances.
                par.DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                par.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)
                par.InsertRebarLineOnTop = InputFormReinforcementLineData.InsertRebarLineOnTop
                par.OffsetToRebarCenter = InputFormReinforcementLineData.OffsetToRebarCenter
                par.RebarDistance = InputFormReinforcementLineData.RebarDistance
                par.RebarNr = InputFormReinforcementLineData.RebarNr
                par.RebarNrIsGiven = InputFormReinforcementLineData.RebarNrIsGiven
                par.s1Distance = InputFormReinforcementLineData.s1Distance
                par.s2Distance = InputFormReinforcementLineData.s2Distance


                ' Drawn with a transparent brush, so only the outlines and bars show.
                Draw_A_ReinforcementLine_With_DimLines(g, par, PenPolygonEdge, New SolidBrush(Color.Transparent), True)


            End If

            'insert drawing reinforcement circles
            If Flags.InsertReinforcementCircle AndAlso Point1Specified Then

                ' The circle pattern uses the same two-stage end point. Its rebar and material
                ' come from the circle form, and only the on-top flag, the centre offset and the
                ' bar count are copied here.
                Dim p2 As Geometry.Point

                If Point2Specified Then
                    p2 = Point2
                Else
                    p2 = CurrentPointRe
                End If

                Dim curRebar As ReinforcementRebar = DirectCast(InputFormReinforcementCircleForm.ComboBox2.SelectedItem, ReinforcementRebar)
                Dim par As New GeometricEntities.ReinforcementCircle(Point1, p2, _
                    curRebar, Section.Units)

                par.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(System.ComponentModel.TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), _
                    ((DirectCast(InputFormReinforcementCircleForm.ComboBox1.SelectedItem, MaterialBaseClass)).NameUI))
                par.DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                par.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)
                par.InsertRebarLineOnTop = InputFormReinforcementCircleData.InsertRebarLineOnTop
                par.OffsetToRebarCenter = InputFormReinforcementCircleData.OffsetToRebarCenter
                par.RebarNr = InputFormReinforcementCircleData.RebarNr


                Draw_A_ReinforcementCircle_With_DimLines(g, par, PenPolygonEdge, New SolidBrush(Color.Transparent), True)

            End If


            'insert drawing reinforcement rectangle
            If Flags.InsertReinforcementRectangle AndAlso Point1Specified Then

                Dim p2 As Geometry.Point

                If Point2Specified Then
                    p2 = Point2
                Else
                    p2 = CurrentPointRe
                End If

                ' The rectangle pattern takes two rebars: ComboBox2 supplies the one passed to the
                ' constructor and ComboBox3 supplies cornerRebar.
                Dim curRebar As ReinforcementRebar = DirectCast(InputFormReinforcementRectangleForm.ComboBox2.SelectedItem, ReinforcementRebar)
                Dim cornerRebar As ReinforcementRebar = DirectCast(InputFormReinforcementRectangleForm.ComboBox3.SelectedItem, ReinforcementRebar)
                Dim par As New GeometricEntities.ReinforcementRectangle(Point1, p2, curRebar, Section.Units)
                par.cornerRebar = cornerRebar

                par.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(System.ComponentModel.TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), _
                    (DirectCast(InputFormReinforcementRectangleForm.ComboBox1.SelectedItem, MaterialBaseClass)).NameUI)
                par.DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                par.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)
                par.InsertRebarLineOnTop = InputFormReinforcementRectangleData.InsertRebarLineOnTop
                par.OffsetToRebarCenter = InputFormReinforcementRectangleData.OffsetToRebarCenter
                ' Bar counts are set separately for each direction, together with the
                ' PlaceRebarsAtCorners choice.
                par.RebarNrHorizontal = InputFormReinforcementRectangleData.RebarNrHorizontal
                par.RebarNrVertical = InputFormReinforcementRectangleData.RebarNrVertical
                par.PlaceRebarsAtCorners = InputFormReinforcementRectangleData.PlaceRebarsAtCorners

                Draw_A_ReinforcementRectangle_With_DimLines(g, par, PenPolygonEdge, New SolidBrush(Color.Transparent), True)

            End If


            ' Draw general polygon (multiple sides)
            If Flags.InsertPolygon AndAlso PolygonBeingInserted IsNot Nothing Then

                'PolygonBeingInserted is a temporary polygon that changes each time a segment is added to it.
                'This method copies it and completes it by attaching segments to current soft pointer position
                Dim a As GeometricEntities.PointPolygon = PolygonBeingInserted.Clone()
                ' Dashed last segments are switched on for this clone only. The pointer is then
                ' appended as a provisional last vertex, and ApplyChanges is called before
                ' drawing.
                a.DrawLastSegmentsWithDash = True
                a.Pts.Add(CurrentPointRe)
                a.ApplyChanges()

                a.Draw(g, PenPolygonEdge, New SolidBrush(Color.Transparent))

                ' Points where the provisional outline crosses itself are marked with small
                ' circles in IntersectionColor.
                Dim pointsIntersections As List(Of Geometry.Point) = a.GetIntersectionsBetweenSegments(True)
                For Each intPoint As Geometry.Point In pointsIntersections
                    DrawCircleAroundPoint(g, intPoint, New Pen(IntersectionColor), 3, True, False, Nothing)
                Next

                ' Mark end and start of polygon with a circle
                DrawCircleAroundPoint(g, a.Pts(0), New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                ' After the append, index 0 is the first vertex and index Count - 2 is the last
                ' vertex fixed by the user. The guard skips the second marker while the pointer is
                ' the only point.
                If a.Pts.Count >= 2 Then
                    DrawCircleAroundPoint(g, a.Pts(a.Pts.Count - 2), New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                End If
            End If

            ' Draw general SegmentFromPolyline
            If Flags.InsertSegmentFromPolyline AndAlso PolygonBeingInserted IsNot Nothing Then

                'PolygonBeingInserted is a temporary polygon that changes each time a segment is added to it.
                'This method copies it and completes it by attaching segments to current soft pointer position

                Dim a As GeometricEntities.SegmentFromPolyline = PolygonBeingInserted.Clone()

                ' Same preview as for polygons, but without dashed last segments, and
                ' GetIntersectionsBetweenSegments is called without the True argument.
                a.Pts.Add(CurrentPointRe)
                a.ApplyChanges()

                a.Draw(g, PenPolygonEdge, New SolidBrush(Color.Transparent))

                Dim pointsIntersections As List(Of Geometry.Point) = a.GetIntersectionsBetweenSegments()
                For Each intPoint As Geometry.Point In pointsIntersections
                    DrawCircleAroundPoint(g, intPoint, New Pen(IntersectionColor), 3, True, False, Nothing)
                Next

                ' Mark end and start of polygon with a circle
                DrawCircleAroundPoint(g, a.Pts(0), New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                If a.Pts.Count >= 2 Then
                    DrawCircleAroundPoint(g, a.Pts(a.Pts.Count - 2), New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                End If
            End If

            ' DRAW RECTANGLE
            '=============

            If Flags.InsertRectangle AndAlso PolygonBeingInserted IsNot Nothing Then

                'PolygonBeingInserted is a temporary polygon that changes each time a segment is added to it.
                'This method copies it and completes it by attaching segments to current soft pointer position
                Dim a As GeometricEntities.PointPolygon = PolygonBeingInserted.Clone()

                ' The pointer becomes the opposite corner of the rectangle; the start point and
                ' the pointer are marked.
                SpecifySecondPoint_Rectangle(a, CurrentPointRe)

                a.Draw(g, PenPolygonEdge, New SolidBrush(Color.Transparent))

                'Mark end and start of rectangle with a circle
                DrawCircleAroundPoint(g, a.Pts(0), New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                DrawCircleAroundPoint(g, CurrentPointRe, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
            End If

            ' Rectangle by dimensions: it is centred on the fixed centre point once one is set,
            ' and otherwise on the pointer, with length and width taken from the input form.
            If Flags.InsertRectangle2 Then
                Dim RectangleCenter As Geometry.Point

                If centerPointSpecified Then
                    RectangleCenter = New Geometry.Point(centerPoint.x, centerPoint.y)
                Else
                    RectangleCenter = New Geometry.Point(CurrentPoint.X, CurrentPoint.Y)
                End If

                Dim p As GeometricEntities.PointPolygon = CreateRectangle2(RectangleCenter, InputFormRectangle2Data.length, InputFormRectangle2Data.width)

                p.Draw(g, PenPolygonEdge, Brushes.Transparent)
            End If

            ' Nothing is drawn until the centre is fixed. After that, the pointer is passed as the
            ' second point and the form supplies sidesNr.
            If Flags.InsertInscribedPolygon Then

                If centerPointSpecified Then
                    ' Since an inscribed polygon is PositiveClosedPolygon, because it derives from it, method Draw will work fine
                    ' Otherwise, re-write according to example above (rectangle).

                    Dim p As GeometricEntities.PointPolygon = CreateInscribedPolygon(centerPoint, CurrentPointRe, InputFormInscribedPolygonData.sidesNr)

                    p.Draw(g, PenPolygonEdge, New SolidBrush(Color.Transparent))

                    'Mark center and current point with a circle
                    DrawCircleAroundPoint(g, centerPoint, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                    DrawCircleAroundPoint(g, CurrentPointRe, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                End If

            End If


            ' The diameter is twice the centre-to-pointer distance: centre (0, 0) and pointer (3,
            ' 4) give a circle of diameter 10.
            If Flags.InsertCircle Then
                If centerPointSpecified Then
                    Dim c As New GeometricEntities.Circle(centerPoint, 2 * DistanceBetweenPoints(centerPoint, CurrentPointRe), Section.Units)
                    c.Draw(g, PenPolygonEdge, New SolidBrush(Color.Transparent))

                    'Mark center and current point with a circle
                    DrawCircleAroundPoint(g, centerPoint, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                    DrawCircleAroundPoint(g, CurrentPointRe, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                End If
            End If

            ' DRAW ARC
            '============

            If Flags.InsertArc Then
                ' Arc input has three stages. With only the centre, a straight radius line runs to
                ' the pointer. With Point1 also set, the arc runs from Point1 to the point that
                ' CalculateP2Arc derives from the pointer. Once Point2 is set, nothing is drawn
                ' here.
                If centerPointSpecified Then

                    'If arc polygon has P1Arc and P2Arc specified, draw arc segment
                    If Point1Specified = False And Point2Specified = False Then
                        Dim sg As New Geometry.Segment(centerPoint, CurrentPointRe, Geometry.SegmentType.Straight, Nothing)
                        Dim figure As New GeometricEntities.SingleSegment(sg)
                        ' SingleSegment wraps the straight segment so it can be drawn with a pen
                        ' alone.
                        figure.Draw(g, PenPolygonEdge)

                        DrawCircleAroundPoint(g, centerPoint, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                        DrawCircleAroundPoint(g, CurrentPointRe, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                    ElseIf Point1Specified = True And Point2Specified = False Then

                        'make sure that the center of the arc is not on top of current point (it is until there is a second point specified
                        'because then we cant estimate the radius)
                        If CurrentPointRe.Equals(centerPoint) Then CurrentPointRe = LastGoodPoint Else LastGoodPoint = CurrentPointRe.Clone

                        ' A pointer on the centre is replaced by LastGoodPoint, which can still be
                        ' Nothing if no other position has been seen, hence this guard. At any
                        ' other position, LastGoodPoint is refreshed with a clone.
                        If CurrentPointRe IsNot Nothing Then
                            'An arc is always defined with 5 points (first point and 2 pairs of 2 points used to define 2 seperate arcs
                            '(each arc is defined by its first point and its final point)
                            Dim P2Arc As Geometry.Point = CalculateP2Arc(Point1, CurrentPointRe, centerPoint)
                            Dim Arca As GeometricEntities.ArcPolygon
                            ' The direction follows the arc form's CounterClockWise setting.
                            If InputFormArcData.CounterClockWise Then
                                Arca = New GeometricEntities.ArcPolygon(centerPoint, Point1, P2Arc, GeometricEntities.ArcPolygon.ArcPolygonType.Sector, GeometricEntities.ArcPolygon.ArcDirection.counterclockwise)
                            Else
                                Arca = New GeometricEntities.ArcPolygon(centerPoint, Point1, P2Arc, GeometricEntities.ArcPolygon.ArcPolygonType.Sector, GeometricEntities.ArcPolygon.ArcDirection.clockwise)
                            End If

                            ' The form's choice overrides the Sector type given to the
                            ' constructor, so the preview closes either as a circle segment or as
                            ' a sector.
                            If InputFormArcData.ArcTypeIsCircleSegment Then
                                Arca.Type = GeometricEntities.ArcPolygon.ArcPolygonType.Segment
                            Else
                                Arca.Type = GeometricEntities.ArcPolygon.ArcPolygonType.Sector
                            End If

                            Arca.Draw(g, PenPolygonEdge, New SolidBrush(Color.Transparent))

                            'Mark center and end points of the arc with a circle
                            DrawCircleAroundPoint(g, centerPoint, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                            DrawCircleAroundPoint(g, Arca.Point1, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                            DrawCircleAroundPoint(g, Arca.Point2, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                        End If

                    End If

                End If
            End If

            ' DRAW INVERTED ARC
            '============

            If Flags.InsertInvertedArc Then
                ' Skipped while the pointer coincides with the centre. Otherwise the fillet is
                ' built from the centre and the pointer, in the direction chosen on its form.
                If centerPointSpecified Then
                    If Not (CurrentPointRe.Equals(centerPoint)) Then

                        Dim Arca As GeometricEntities.InvertedArcPolygon
                        If InputFormInvertedArcData.CounterClockWise Then
                            Arca = New GeometricEntities.InvertedArcPolygon(centerPoint, CurrentPointRe, GeometricEntities.InvertedArcPolygon.InvertedArcDirection.counterclockwise)
                        Else
                            Arca = New GeometricEntities.InvertedArcPolygon(centerPoint, CurrentPointRe, GeometricEntities.InvertedArcPolygon.InvertedArcDirection.clockwise)
                        End If
                        Arca.Draw(g, PenPolygonEdge, New SolidBrush(Color.Transparent))

                        'Mark center and current point with a circle
                        DrawCircleAroundPoint(g, centerPoint, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                        DrawCircleAroundPoint(g, CurrentPointRe, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)

                    End If
                End If
            End If


            ' DRAW DOUBLE ARC
            '============

            'An arc is always defined with 5 points (first point and 2 pairs of 2 points used to define 2 seperate arcs
            '(each arc is defined by its first point and its final point)

            If Flags.InsertDoubleArc Then

                ' Double arc adds a third stage to the arc sequence: after Point1 and Point2 fix
                ' the inner arc, the pointer sets the outer radius.
                If centerPointSpecified Then

                    'If arc polygon has P1Arc and P2Arc specified, draw arc segment
                    If Point1Specified = False And Point2Specified = False Then
                        Dim sg As New Geometry.Segment(centerPoint, CurrentPointRe, Geometry.SegmentType.Straight, Nothing)
                        Dim figure As New GeometricEntities.SingleSegment(sg)
                        figure.Draw(g, PenPolygonEdge)

                        DrawCircleAroundPoint(g, centerPoint, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                        DrawCircleAroundPoint(g, CurrentPointRe, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                    ElseIf Point1Specified = True And Point2Specified = False Then

                        'make sure that the center of the arc is not on top of current point (it is until there is a second point specified
                        'because then we cant estimate the radius)
                        If CurrentPointRe.Equals(centerPoint) Then CurrentPointRe = LastGoodPoint Else LastGoodPoint = CurrentPointRe.Clone

                        If CurrentPointRe IsNot Nothing Then
                            'An arc is always defined with 5 points (first point and 2 pairs of 2 points used to define 2 seperate arcs
                            '(each arc is defined by its first point and its final point)
                            Dim P2Arc As Geometry.Point = CalculateP2Arc(Point1, CurrentPointRe, centerPoint)
                            Dim Arca As GeometricEntities.ArcPolygon
                            If InputFormDoubleArcData.CounterClockWise Then
                                Arca = New GeometricEntities.ArcPolygon(centerPoint, Point1, P2Arc, GeometricEntities.ArcPolygon.ArcPolygonType.Sector, GeometricEntities.ArcPolygon.ArcDirection.counterclockwise)
                            Else
                                Arca = New GeometricEntities.ArcPolygon(centerPoint, Point1, P2Arc, GeometricEntities.ArcPolygon.ArcPolygonType.Sector, GeometricEntities.ArcPolygon.ArcDirection.clockwise)
                            End If
                            ' Unlike the single arc, the type is left as Sector here.
                            Arca.Draw(g, PenPolygonEdge, New SolidBrush(Color.Transparent))

                            'Mark center and end points of the arc with a circle
                            DrawCircleAroundPoint(g, centerPoint, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                            DrawCircleAroundPoint(g, Arca.Point1, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                            DrawCircleAroundPoint(g, Arca.Point2, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                        End If

                    ElseIf Point1Specified = True And Point2Specified = True And Point3Specified = False Then

                        ' maxradius is the outer radius at the pointer, and scaleFactor is its
                        ' ratio to the inner radius. Nothing is drawn while the two radii differ
                        ' by ZeroDist or less. Example: an inner radius of 2 with the pointer at
                        ' distance 5 gives a scaleFactor of 2.5, which is passed to
                        ' FindNewP2AfterScale for both Point1 and Point2.
                        Dim maxradius As Double = DistanceBetweenPoints(CurrentPointRe, centerPoint)
                        If Math.Abs(maxradius - DistanceBetweenPoints(centerPoint, Point1)) > GeometricParameters.ZeroDist Then
                            Dim scaleFactor As Double = maxradius / DistanceBetweenPoints(centerPoint, Point1)

                            Dim TransformedP2 As Geometry.Point = FindNewP2AfterScale(centerPoint, Point1, scaleFactor)

                            Dim TransformedP4 As Geometry.Point = FindNewP2AfterScale(centerPoint, Point2, scaleFactor)

                            Dim Arca As GeometricEntities.DoubleArcPolygon
                            If InputFormDoubleArcData.CounterClockWise Then
                                Arca = New GeometricEntities.DoubleArcPolygon(centerPoint, Point1, Point2, TransformedP2, TransformedP4, GeometricEntities.DoubleArcPolygon.ArcDirection.counterclockwise)
                            Else
                                Arca = New GeometricEntities.DoubleArcPolygon(centerPoint, Point1, Point2, TransformedP2, TransformedP4, GeometricEntities.DoubleArcPolygon.ArcDirection.clockwise)
                            End If

                            Arca.Draw(g, PenPolygonEdge, New SolidBrush(Color.Transparent))

                            ''Mark center and corner points with a circle
                            DrawCircleAroundPoint(g, centerPoint, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                            ' The four corner points, A to D, of the double arc are marked.
                            DrawCircleAroundPoint(g, Arca.DoubleArcPointA, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                            DrawCircleAroundPoint(g, Arca.DoubleArcPointB, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                            DrawCircleAroundPoint(g, Arca.DoubleArcPointC, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                            DrawCircleAroundPoint(g, Arca.DoubleArcPointD, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)

                        End If

                    End If

                End If
            End If


            ' DRAW DONOUGHT
            '===========

            ' Specify circle center:
            If Flags.InsertDonought Then
                ' Donut input: before Point1, a two-point polygon shows the radius line; after it,
                ' the pointer sets the second radius.
                If centerPointSpecified Then

                    'If arc polygon has P1Arc and P2Arc specified, draw arc segment
                    If Point1Specified = False Then
                        Dim lstPoints As New System.ComponentModel.BindingList(Of Geometry.Point)
                        lstPoints.Add(centerPoint)
                        lstPoints.Add(CurrentPointRe)
                        Dim figure As New GeometricEntities.PointPolygon(lstPoints, GeometricEntities.PointPolygon.PointPolygonType.Polygon)
                        ' The polygon is built from a two-entry BindingList and typed as a plain
                        ' Polygon.
                        figure.Draw(g, PenPolygonEdge, New SolidBrush(Color.Transparent))

                        DrawCircleAroundPoint(g, centerPoint, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                        DrawCircleAroundPoint(g, CurrentPointRe, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)

                    ElseIf Point1Specified = True And Point2Specified = False Then

                        Dim maxradius As Double = DistanceBetweenPoints(CurrentPointRe, centerPoint)
                        ' Same radius check and scaling as for the double arc; nothing is drawn
                        ' while the pointer lies on the first radius.
                        If Math.Abs(maxradius - DistanceBetweenPoints(centerPoint, Point1)) > GeometricParameters.ZeroDist Then
                            Dim scaleFactor As Double = maxradius / DistanceBetweenPoints(centerPoint, Point1)

                            Dim TransformedP2 As Geometry.Point = FindNewP2AfterScale(centerPoint, Point1, scaleFactor)

                            ' Point1 and its scaled counterpart are each passed twice, and the
                            ' direction here is always counterclockwise, unlike the double arc.
                            Dim Donought As GeometricEntities.DoubleArcPolygon = New GeometricEntities.DoubleArcPolygon(centerPoint, Point1, Point1, TransformedP2, TransformedP2, GeometricEntities.DoubleArcPolygon.ArcDirection.counterclockwise)  'Donoght is a DoubleArcPolygon with same points P1-P2arc and P3=P4
                            '    ''for donought all P3=P1 and P4=P2
                            Donought.Draw(g, PenPolygonEdge, New SolidBrush(Color.Transparent))

                            ''Mark center and radius points with a circle
                            DrawCircleAroundPoint(g, centerPoint, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                            DrawCircleAroundPoint(g, Donought.DoubleArcPointA, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                            DrawCircleAroundPoint(g, Donought.DoubleArcPointC, New Pen(InputGeometryPointsColor), 5, True, False, Nothing)
                        End If


                    End If

                End If
            End If

            ' The camera image is drawn in pixels: the graphics state is saved, the transform is
            ' cleared, and the state is restored afterwards. Its rectangle sits at the right, left
            ' of the vertical ruler values and major ticks, and moves further left by the contour
            ' scale width plus 20 px when the contour is shown.
            If Parameters.showCameraImage Then

                Dim state As Drawing2D.GraphicsState = g.Save()
                g.ResetTransform()

                Dim imgCamera As Bitmap = My.Resources.cam
                Dim correctWidth As Integer = 0
                If Parameters.ShowStressStrainContour Then
                    correctWidth = WorldToPixelsHorizontal(maximumContourScaleValueWidth) + 20
                End If

                ' The top edge sits below the height of the horizontal ruler's values plus its
                ' major tick length, both in pixels. The rectangle is kept in the field
                ' rectCameraImage.
                rectCameraImage = New Rectangle(Me.Width - imgCamera.Width - WorldToPixelsHorizontal(MaximumWidthVerticalRulerValues) - RulerMajorLinePixels - correctWidth, _
                                                WorldToPixelsVertical(MaximumHeightHorizontalRulerValues) + RulerMajorLinePixels, _
                                                imgCamera.Width, imgCamera.Height)

                g.DrawImage(imgCamera, rectCameraImage.Left, rectCameraImage.Top)

                g.Restore(state)
            End If

            ' The cursor is reset on each pass and only changed below when the pointer is over
            ' something selectable or a dimension line is being modified.
            Me.Cursor = Cursors.Default

            ' We check if the mouse it placed over a polygon (in which case, we can change the color of the polygon and add more information on lower left)
            If Flags.SingleSelection And Parameters.canSelect Then
                ' Three hit tests run on the pointer: polygons, dimension lines within a 10 px
                ' tolerance converted to world units, and labels. A value above -1 counts as a
                ' hit.
                Dim index_mouseOverPoly As Integer = Section.GeometricData.HitTestPolygon(New Geometry.Point(CurrentPoint.X, CurrentPoint.Y), False)

                ' This calls the hit test routine for all the dimension lines in the section
                Dim indexOfHitDimensionLine As Integer = Section.GeometricData.HitTestDimensionLine(New Geometry.Point(CurrentPoint.X, CurrentPoint.Y), PixelsToWorldHorizontal(10))

                ' This calls the hit test routine for all the labels in the section (selection procedure for labels is completely different)
                Dim indexOfHitLabel As Integer = Section.GeometricData.HitTestLabel(New Geometry.Point(CurrentPoint.X, CurrentPoint.Y))

                ' A dimension line or label hit cancels the polygon hit, so polygons come last in
                ' priority.
                If indexOfHitDimensionLine > -1 Or indexOfHitLabel > -1 Then
                    index_mouseOverPoly = -1 ' lower precedence
                End If

                ' With no action in progress, any hit, or an arrow being moved, shows a hand.
                ' During an action, only a dimension-line hit in dimension-line edit mode does.
                If Not ActionStarted Then
                    If index_mouseOverPoly > -1 Or indexOfHitDimensionLine > -1 Or indexOfHitLabel > -1 Or ModifyingArrowLocation_Label Then
                        Cursor = Cursors.Hand
                    Else
                        Cursor = Cursors.Default
                    End If
                Else
                    If Flags.ModifyDimLine = True Then
                        If indexOfHitDimensionLine > -1 Then
                            Cursor = Cursors.Hand
                        End If
                    End If
                End If

                ' typeName becomes the hover text. The TypeOf tests run in order and the first
                ' match wins, so a figure class that derives from one tested earlier reports the
                ' earlier name.
                Dim typeName As String = ""
                If index_mouseOverPoly > -1 Then
                    Dim pol As GeometricEntities.IFigure = Section.GeometricData.Figures(index_mouseOverPoly)
                    Dim is_rebar As Boolean = False

                    If TypeOf pol Is GeometricEntities.Circle Then

                        If CType(pol, GeometricEntities.Circle).IsReinforcement Then
                            typeName = "rebar"
                            ' is_rebar is handed to the MouseOnPolygon event, so listeners can
                            ' tell bars from solid shapes.
                            is_rebar = True
                        Else
                            typeName = "circle"
                        End If

                    ElseIf TypeOf pol Is GeometricEntities.ReinforcementLine Then
                        typeName = "rebar line"
                        is_rebar = True
                    ElseIf TypeOf pol Is GeometricEntities.ReinforcementCircle Then
                        typeName = "rebar circle"
                        is_rebar = True
                    ElseIf TypeOf pol Is GeometricEntities.ReinforcementRectangle Then
                        typeName = "rebar rectangle"
                        is_rebar = True
                    ElseIf TypeOf pol Is GeometricEntities.ArcPolygon Then
                        typeName = "arc"
                    ElseIf TypeOf pol Is GeometricEntities.CHSPolygon Then
                        typeName = "CHS section"
                    ElseIf TypeOf pol Is GeometricEntities.DoubleArcPolygon Then
                        ' this is either a donut or a double arc polygon
                        Dim doubleArcPol As GeometricEntities.DoubleArcPolygon = CType(pol, GeometricEntities.DoubleArcPolygon)
                        ' A double arc whose points A and B are further apart than ZeroDist is
                        ' called a donut segment; otherwise it is a full donut.
                        If DistanceBetweenPoints(doubleArcPol.DoubleArcPointA, doubleArcPol.DoubleArcPointB) > GeometricParameters.ZeroDist Then
                            typeName = "donut segment"
                        Else
                            typeName = "donut"
                        End If


                    ElseIf TypeOf pol Is GeometricEntities.HPolygon Then
                        typeName = "H section"
                    ElseIf TypeOf pol Is GeometricEntities.InvertedArcPolygon Then
                        typeName = "fillet"
                    ElseIf TypeOf pol Is GeometricEntities.LPolygon Then
                        typeName = "L section"
                    ElseIf TypeOf pol Is GeometricEntities.PointPolygon Then

                        ' this is either a polygon, a rectangle or an inscribed polygon
                        Dim pointPol As GeometricEntities.PointPolygon = CType(pol, GeometricEntities.PointPolygon)
                        ' A PointPolygon is named by its Type. A rectangle is further named by
                        ' whether two opposite points or its dimensions defined it.
                        If pointPol.Type = GeometricEntities.PointPolygon.PointPolygonType.Inscribed Then
                            typeName = "inscribed polygon"
                        ElseIf pointPol.Type = GeometricEntities.PointPolygon.PointPolygonType.Rectangle Then
                            If pointPol.RectangleSpecifiedUsing2Point Then
                                typeName = "rectangle (opposite pts)"
                            Else
                                typeName = "rectangle (dims)"
                            End If
                        Else
                            typeName = "polygon"
                        End If

                    ElseIf TypeOf pol Is GeometricEntities.RHSPolygon Then
                        typeName = "RHS section"
                    ElseIf TypeOf pol Is GeometricEntities.SegmentFromPolyline Then
                        typeName = "polygon (offset)"
                    ElseIf TypeOf pol Is GeometricEntities.TPolygon Then
                        typeName = "T section"
                    ElseIf TypeOf pol Is GeometricEntities.UPolygon Then
                        typeName = "U section"
                    End If

                    ' A material index of -1 adds the hole marker to the text.
                    If pol.MaterialIndexProperty = -1 Then
                        typeName = typeName & " (hole)"
                    End If

                    ' In selection mode, exactly one of the four hover events is raised per pass.
                    ' A dimension line or label that is being edited falls through to
                    ' MouseOnNothing.
                    RaiseEvent MouseOnPolygon(is_rebar)

                ElseIf indexOfHitDimensionLine > -1 And (Not ModifyingDimensionLine) Then
                    typeName = "dim line"

                    RaiseEvent MouseOnDimLine()

                ElseIf indexOfHitLabel > -1 And (Not ModifyingArrowLocation_Label) And (Not ModifyingLabelLocation_Label) Then
                    typeName = "label"

                    RaiseEvent MouseOnLabel()

                Else
                    RaiseEvent MouseOnNothing()
                End If

                ' The lock notice is joined to the type with a comma when both exist, e.g.
                ' "circle, Model is locked-> Ctrl+U to unlock".
                Dim modelIsLockedString As String = ""
                If Section.modelIsLocked Then
                    modelIsLockedString = "Model is locked" & "-> " & "Ctrl+U to unlock"
                    If typeName <> "" Then
                        modelIsLockedString = ", " & modelIsLockedString
                    End If
                End If

                ' Write string to screen
                Dim stringToPrint As String = typeName & modelIsLockedString
                If stringToPrint <> "" Then
                    ' The hover text is drawn at the pointer in underlined 8-point Courier New,
                    ' still under the world transform.
                    DrawText(g, stringToPrint, New FontFamily("Courier New"), FontStyle.Underline, 8, Color.DarkBlue, CurrentPoint, 0)
                End If

            Else
                ' Outside selection mode, the hand cursor appears only while a dimension line is
                ' being modified.
                If Flags.ModifyDimLine = True Then
                    Cursor = Cursors.Hand
                End If
            End If
        Catch
        End Try

    End Sub


End Class
