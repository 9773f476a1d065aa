' Holds the drawing control's working state and routes mouse input through a snapping step. The
' constructor sets up tool flags, point buffers, figure lists, input-form data, pens, colors,
' fonts and ruler settings. It then calls InitializeComponent and switches on user-painted,
' double-buffered redraws. OnMouseMove and OnMouseDown pass their arguments through MouseSnap,
' which turns the pixel position into a world point and moves it to a nearby node or a grid point,
' or leaves it where it is. MouseSnap stores that point in CurrentPoint, raises MouseCoordinates
' and gives the base class new event arguments at the snapped pixel position. The Selected...
' properties read Section.GeometricData and return the positions of selected items.
Partial Public Class Control
    Inherits UserControl

    'Conditionally Show Form Items
    Private WithEvents InputFormInvertedArcForm As InvertedArcForm = New InvertedArcForm()
    ''' <summary>
    ''' This field and InputFormDoubleArcData are two separate instances of the same data type, so
    ''' values entered for one command do not carry over to the other.
    ''' </summary>
    Private WithEvents InputFormInvertedArcData As DoubleArcFormData = New DoubleArcFormData()

    Private WithEvents InputFormInscribedPolygonData As InscribedPolygonFormData = New InscribedPolygonFormData()

    Private WithEvents InputFormArcData As ArcFormData = New ArcFormData()

    Private WithEvents InputFormDoubleArcData As DoubleArcFormData = New DoubleArcFormData()

    'Intersection Data
    Private _IntersectionPoints As List(Of Geometry.Point) = New List(Of Geometry.Point)

    ''' <summary>
    ''' Only assigning a new list repaints the control; adding to or clearing the returned list in
    ''' place does not call Refresh.
    ''' </summary>
    Public Property IntersectionPoints As List(Of Geometry.Point)
        Get
            Return _IntersectionPoints
        End Get
        Set(value As List(Of Geometry.Point))
            _IntersectionPoints = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Returns positions in the enumeration order of Figures, for example selection flags False,
    ''' True, True give {1, 2}. The list is empty when nothing is selected and is a snapshot that
    ''' goes stale if Figures is reordered.
    ''' </summary>
    Public ReadOnly Property SelectedPolygonIndeces As List(Of Integer)
        Get
            Dim indices As New List(Of Integer)
            Dim index As Integer = 0
            For Each figure As GeometricEntities.IFigure In Me.Section.GeometricData.Figures
                If figure.Selected Then
                    indices.Add(index)
                End If
                index += 1
            Next
            Return indices
        End Get
    End Property

    ''' <summary>
    ''' Same scan as SelectedPolygonIndeces, but over Labels; the result holds positions in that
    ''' list.
    ''' </summary>
    Public ReadOnly Property SelectedLabels As List(Of Integer)
        Get
            Dim indices As New List(Of Integer)
            Dim index As Integer = 0
            For Each lbl As GeometricEntities.Label In Me.Section.GeometricData.Labels
                If lbl.Selected Then
                    indices.Add(index)
                End If
                index += 1
            Next
            Return indices
        End Get
    End Property

    ''' <summary>
    ''' Same scan over DimensionLines; the result holds positions in that list and is empty when
    ''' none is selected.
    ''' </summary>
    Public ReadOnly Property SelectedDimensionLines As List(Of Integer)
        Get
            Dim indices As New List(Of Integer)
            Dim index As Integer = 0
            For Each dimLine As GeometricEntities.DimensionLine In Me.Section.GeometricData.DimensionLines
                If dimLine.Selected Then
                    indices.Add(index)
                End If
                index += 1
            Next
            Return indices
        End Get
    End Property

    Public Sub New()
        lastMaterialused = ""
        lastMaterialused_reinf = ""
        ' _Section must exist before the form-data objects further down, because they are built
        ' from Me.Section.Units.
        _Section = New Section.Section()
        VO = New ViewOptions()
        Me.Parameters = New Parameters()
        Me.Flags = New Flags()
        NA_OutsideOfSection = False
        FirstPointSpecified_dimLine = False
        SecondPointSpecified_dimLine = False
        ThirdPointSpecified_dimLine = False
        FirstPoint_dimLine = New Geometry.Point()
        SecondPoint_dimLine = New Geometry.Point()
        ThirdPoint_dimLine = New Geometry.Point()
        _centerPointSpecified = False
        centerPoint = New Geometry.Point()
        _Point1Specified = False
        Point1 = New Geometry.Point()
        _Point2Specified = False
        Point2 = New Geometry.Point()
        _Point3Specified = False
        Point3 = New Geometry.Point()
        LastGoodPoint = Nothing
        MovedPolygons_initialState = New List(Of GeometricEntities.IFigure)
        MovedPolygons = New List(Of GeometricEntities.IFigure)
        CopiedPolygons = New List(Of GeometricEntities.IFigure)
        MirroredPolygons = New List(Of GeometricEntities.IFigure)
        RotatedPolygons = New List(Of GeometricEntities.IFigure)
        ModifyingDimensionLine = False
        DimensionLineBeingModified = Nothing
        previousExtendDistance = 0.0
        LabelBeingModified = Nothing
        ModifyingLabelLocation_Label = False
        ModifyingArrowLocation_Label = False
        FirstPointSpecified_label = False
        ' These constructors read the section's units now, so they start with the units of the
        ' section created above.
        InputFormSegmentFromPolylineData = New SegmentFromPolylineFormData(Me.Section.Units)
        InputFormRectangle2Data = New Rectangle2FormData(Me.Section.Units)
        InputFormReinforcementLineData = New ReinforcementLineFormData(Me.Section.Units)
        InputFormReinforcementCircleData = New ReinforcementCircleFormData()
        InputFormReinforcementRectangleData = New ReinforcementRectangleFormData()
        InputFormCircle2Data = New Circle2FormData(Me.Section.Units)
        InputFormSingleReinforcementBarData = New SingleReinforcementBarFormData()
        coincidentFigures = New List(Of GeometricEntities.IFigure)
        ' A near-zero width makes GDI+ draw these lines at its thinnest, however the drawing is
        ' scaled.
        PenZoomWindow = New Pen(Color.Black, 1.0E-20F)
        PenSelection = New Pen(Color.Black, 1.0E-20F)
        PenCurrentPoint = New Pen(Color.Blue, 2.0F)
        PenMidPoint = New Pen(Color.DarkGreen, 2.0F)
        PenAxes = New Pen(Color.DarkRed)
        HelpPointsColor = Color.Red
        PenGrid = New Pen(Color.LightGray, 1.0E-20F)
        PenPolygonEdge = New Pen(Color.Black, 1.0E-20F)
        PenCLPolygonEdge = New Pen(Color.Violet, 1.0E-20F)
        PenLinePerpendicularToSnapedLine = New Pen(Color.Blue, 1.0E-20F)
        ResultantsColor = Color.DarkGreen
        ReinforcementHelpLinesColor = Color.DarkGreen
        ArcDotsColor = Color.DarkBlue
        BackgroundColor1 = Color.LightCyan
        BackgroundColor2 = Color.White
        Transparent = True
        CentroidAxesColor = Color.BlueViolet
        PrincipalAxesColor = Color.DarkOliveGreen
        InertiaEllipseColor = Color.Blue
        PrincipalSystemAngleColor = Color.Green
        CrossColor = Color.DarkKhaki
        IntersectionColor = Color.Red
        RulerColor = Color.Blue
        RulerUnitsColor = Color.Coral
        CentroidTextColor = Color.Blue
        ReinforcementNumberColor = Color.OrangeRed
        NAColor = Color.DarkOliveGreen
        StrainDiagramColor1 = Color.Red
        StrainDiagramColor2 = Color.DarkRed
        SelectionColor = Color.DarkRed
        CurrentStressStrainColor = Color.DarkCyan
        InputGeometryPointsColor = Color.Green
        LabelLineColor = Color.SteelBlue
        LabelSelectedLineColor = Color.DarkBlue
        LabelTextColor = Color.Blue
        LabelSelectedTextColor = Color.DarkBlue
        ResultsDims1LineColor = Color.Blue
        ResultsDims1TextColor = Color.DarkBlue
        ResultsDims2LineColor = Color.DarkOrange
        ResultsDims2TextColor = Color.DarkGreen
        ResultsDims3LineColor = Color.DarkMagenta
        ResultsDims3TextColor = Color.DarkMagenta
        DimLineColor = Color.Green
        DimLineTextColor = Color.Green
        SelectedDimLineColor = Color.DarkRed
        SelectedDimLineTextColor = Color.DarkRed
        CurrentSnapPointDevice = New Geometry.Point()
        SnapCircle_Radius_pixels = 4
        MidPointsToSnap = New List(Of Geometry.Point)
        AdditionalSnapPoints = New List(Of Geometry.Point)
        SnapPointsReinforcementHelpLines = New List(Of Geometry.Point)
        ZoomStep_pixels = 50
        PanViewStarted = False
        BasePointSpecified = False
        MovePolygonStarted = False
        MovePolygonStartingPoint = New Geometry.Point()
        RotationCenterSpecified = False
        RotationPoint1Specified = False
        MirrorAxisP1Specified = False
        MirrorAxisP2Specified = False
        CopyPolygonStarted = False
        CopyPolygonStartingPoint = New Geometry.Point()
        LinePerpendicularToSnapedLine = Nothing
        bFoundLineToSnapTo = False
        StartPointRubber = New PointF()
        CurrentPoint = New PointF()
        CurrentPointNoSnap = New PointF()
        StrainAxis = New Geometry.Segment(New Geometry.Point(0, 0), New Geometry.Point(0, 0))
        RulerSubDivisions = 5
        RulerOffsetPixels = 2
        RulerMajorLinePixels = 8
        RulerMinorLinePixels = 4
        ReinforcementNumberFont = New Font("Arial", 7.0F, FontStyle.Bold)
        RulerUnitsFont = New Font("Tahoma", 7.0F)
        DimensionLineTextFont = New Font("Arial", 8.0F)
        LabelTextFont = New Font("Arial", 9.0F)
        InertiaTextFont = New Font("Arial", 9.0F)
        bControlkeyIsPressed = False
        colors = Nothing
        cmap = Nothing
        backupFigures = New List(Of GeometricEntities.IFigure)
        _ModifyingSpecificFigure = False
        replForm = New ReplicatePolygonsForm()

        InitializeComponent()

        ' ResizeRedraw repaints on every resize, and the other three styles make painting go to an
        ' off-screen buffer to cut flicker; UpdateStyles applies them at once.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.UpdateStyles()
    End Sub

    ''' <summary>
    ''' Converts the cursor to world coordinates and picks the point a click should use. A node
    ''' within 13 pixels wins first, then the grid point if grid snapping is allowed in the current
    ''' mode, and otherwise the raw point is used. It returns event arguments moved to that point's
    ''' pixel position.
    ''' </summary>
    Protected Function MouseSnap(e As MouseEventArgs) As MouseEventArgs
        Dim snappedArgs As MouseEventArgs
        Dim snapX, snapY, remainderX, remainderY As Single
        Dim worldPoint As PointF = TransformToWorld(New PointF(CSng(e.X), CSng(e.Y)))
        ' The raw world position is stored before any snapping, so code that needs the true cursor
        ' can read it even when CurrentPoint is snapped.
        CurrentPointNoSnap = worldPoint
        Dim snapPoints As List(Of Geometry.Point)
        Dim foundSnap As Boolean
        Dim devicePoint As System.Drawing.Point

        ' Panning, box selection and zoom window use the raw position and return the original
        ' coordinates unchanged; MouseCoordinates is not raised on this path.
        If Me.Flags.PanView Or Me.Flags.DrawBoxedSelection Or Me.Flags.ZoomWindow Then
            CurrentPoint = worldPoint
            snappedArgs = New MouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta)
        Else
            ' The candidate list is rebuilt on every call, so changes to help points or dimension
            ' lines count at once.
            snapPoints = New List(Of Geometry.Point)
            snapPoints.AddRange(AdditionalSnapPoints)
            snapPoints.AddRange(Me.Section.HelpPoints)
            If Me.Parameters.SnapToMidPoints And Not Me.Flags.SingleSelection And Not Me.Flags.InsertLabel Then
                snapPoints.AddRange(MidPointsToSnap)
            End If
            ' Reinforcement help-line points are candidates only while one of the four
            ' reinforcement insert commands is active.
            If Me.Flags.InsertSingleReinforcementBar Or Me.Flags.InsertReinforcementLine Or Me.Flags.InsertReinforcementCircle Or Me.Flags.InsertReinforcementRectangle Then
                snapPoints.AddRange(SnapPointsReinforcementHelpLines)
            End If
            ' Each dimension line adds four candidates: its two line ends and its two measured
            ' start and end points.
            If Me.Flags.InsertCustomDimensionLine_Linear Or Me.Flags.InsertCustomDimensionLine_Radial Then
                For Each dimLine As GeometricEntities.DimensionLine In Me.Section.GeometricData.DimensionLines
                    snapPoints.Add(dimLine.Pstart_dimLine)
                    snapPoints.Add(dimLine.Pend_dimLine)
                    snapPoints.Add(New Geometry.Point(dimLine.xStart, dimLine.yStart))
                    snapPoints.Add(New Geometry.Point(dimLine.xEnd, dimLine.yEnd))
                Next
            End If

            foundSnap = False
            If Me.Parameters.SnapToNodes And Not Me.Flags.PanView And Not Me.Flags.SingleSelection And Not Me.Flags.InsertLabel AndAlso snapPoints IsNot Nothing Then
                ' The tolerance is 13 pixels, turned into world units separately for each axis, so
                ' the test area is a box, not a circle. The loop does not stop at a match, so when
                ' several points qualify the last one in list order wins.
                For Each snapPoint As Geometry.Point In snapPoints
                    If Math.Abs(worldPoint.X - snapPoint.x) < PixelsToWorldHorizontal(13.0F) And Math.Abs(worldPoint.Y - snapPoint.y) < PixelsToWorldVertical(13.0F) Then
                        snapX = CSng(snapPoint.x)
                        snapY = CSng(snapPoint.y)
                        CurrentPoint = New PointF(CSng(snapPoint.x), CSng(snapPoint.y))
                        foundSnap = True
                    End If
                Next
            End If

            ' Grid snapping is turned off in selection, label, dimension-line and reinforcement
            ' modes, so those modes snap only to nodes or use the raw point.
            If Me.Parameters.SnapToGrid And Not Me.Flags.PanView And Not Me.Flags.SingleSelection And Not Me.Flags.InsertLabel And Not Me.Flags.InsertCustomDimensionLine_Linear And Not Me.Flags.InsertCustomDimensionLine_Radial And Not Me.Flags.InsertSingleReinforcementBar And Not Me.Flags.InsertReinforcementLine And Not Me.Flags.InsertReinforcementCircle And Not Me.Flags.InsertReinforcementRectangle And Not Me.Flags.ModifyDimLine Then
                ' A node snap takes priority; the grid is used only when no node lay within
                ' tolerance.
                If Not foundSnap Then
                    ' VB's Mod keeps the sign of the dividend, so negative coordinates give
                    ' negative remainders, and the branches below round each sign away from zero.
                    remainderX = CSng(worldPoint.X Mod VO.grid_dist_cur)
                    remainderY = CSng(worldPoint.Y Mod VO.grid_dist_cur)
                    snapX = CSng((worldPoint.X - remainderX) / VO.grid_dist_cur)
                    snapY = CSng((worldPoint.Y - remainderY) / VO.grid_dist_cur)
                    ' Example with grid 10: X = 27 gives remainder 7 and quotient 2; 7 > 5 makes
                    ' it 3, so X snaps to 30. X = -27 snaps to -30. X = 25 is not more than half a
                    ' step, so it snaps to 20.
                    If remainderX > 0 Then
                        If remainderX > VO.grid_dist_cur / 2 Then
                            snapX += 1
                        End If
                    ElseIf -remainderX > VO.grid_dist_cur / 2 Then
                        snapX -= 1
                    End If
                    If remainderY > 0 Then
                        If remainderY > VO.grid_dist_cur / 2 Then
                            snapY += 1
                        End If
                    ElseIf -remainderY > VO.grid_dist_cur / 2 Then
                        snapY -= 1
                    End If
                    snapX = CSng(snapX * VO.grid_dist_cur)
                    snapY = CSng(snapY * VO.grid_dist_cur)
                    CurrentPoint = New PointF(snapX, snapY)
                End If
            ElseIf Not (Me.Parameters.SnapToNodes And foundSnap) Then
                CurrentPoint = New PointF(worldPoint.X, worldPoint.Y)
                snapX = worldPoint.X
                snapY = worldPoint.Y
            End If

            ' Reset on every call, so the flag only reports the position just handled.
            bFoundLineToSnapTo = False
            ' Runs only when deformed results exist, because the neutral-axis angle below comes
            ' from them.
            If Me.Parameters.SnapToSpecifiedLines And Not Me.Flags.PanView And Not Me.Flags.InsertLabel AndAlso Me.Parameters.DeformedResultsToDraw IsNot Nothing Then
                ' The sum of the absolute view bounds gives a length larger than the visible area.
                ' For example, bounds -10, 30, -5, 15 give 60; this is used as a distance limit
                ' and as the half-length of the perpendicular segment.
                Dim extent As Double = Math.Abs(VO.xmin) + Math.Abs(VO.xmax) + Math.Abs(VO.ymin) + Math.Abs(VO.ymax)
                If Geometry.Tools.DistanceBetweenPointAndLine(New Geometry.Point(CDbl(CurrentPoint.X), CDbl(CurrentPoint.Y)), StrainAxis.P1, StrainAxis.P2) < extent Then
                    ' When both strain-axis points share an x value, the perpendicular is built as
                    ' a horizontal segment at the cursor's height.
                    If StrainAxis.xEquals Then
                        LinePerpendicularToSnapedLine = New Geometry.Segment(New Geometry.Point(StrainAxis.P1.x - extent, CDbl(CurrentPoint.Y)), New Geometry.Point(StrainAxis.P1.x + extent, CDbl(CurrentPoint.Y)))
                    ElseIf StrainAxis.yEquals Then
                        LinePerpendicularToSnapedLine = New Geometry.Segment(New Geometry.Point(CDbl(CurrentPoint.X), StrainAxis.P1.y - extent), New Geometry.Point(CDbl(CurrentPoint.X), StrainAxis.P1.y + extent))
                    Else
                        Dim xStart As Double = -extent
                        Dim xEnd As Double = extent
                        ' The negative reciprocal of lamda gives the slope of the line through
                        ' CurrentPoint. For example, lamda 2 gives slope -0.5, and a cursor at (4,
                        ' 6) gives intercept 8.
                        Dim slope As Double = -1 / StrainAxis.lamda
                        Dim intercept As Double = CurrentPoint.Y - slope * CurrentPoint.X
                        LinePerpendicularToSnapedLine = New Geometry.Segment(New Geometry.Point(xStart, slope * xStart + intercept), New Geometry.Point(xEnd, slope * xEnd + intercept))
                    End If
                    Dim intersectionPoint As Geometry.Point = New Geometry.Point()
                    Dim secondIntersectionPoint As Geometry.Point = Nothing
                    Dim linesParallel As Boolean
                    Dim linesCoincident As Boolean
                    Geometry.Tools.SegmentLineIntersection(StrainAxis, LinePerpendicularToSnapedLine, intersectionPoint, secondIntersectionPoint, linesParallel, True, True, False, linesCoincident)
                    Dim theta As Double = Me.Parameters.DeformedResultsToDraw.NeutralAxisInfo.theta
                    ' The cursor is rotated by the neutral-axis angle so that its x can be
                    ' compared with the strain-diagram range in that rotated system.
                    Dim rotatedPoint As Geometry.Point = New Geometry.Point(CDbl(CurrentPoint.X), CDbl(CurrentPoint.Y)).RotateSystem(theta)
                    ' The flag is set only when an intersection point exists and the rotated x
                    ' lies strictly between min_xNA minus VO.c1 and x_end_StrainDiagram.
                    If intersectionPoint IsNot Nothing And rotatedPoint.x > min_xNA - VO.c1 And rotatedPoint.x < x_end_StrainDiagram Then
                        bFoundLineToSnapTo = True
                    End If
                End If
            End If

            ' Every branch above sets snapX and snapY, so listeners always get the snapped world
            ' coordinates, not the raw ones.
            RaiseEvent MouseCoordinates(snapX, snapY)

            ' The snapped world point is turned back into pixels so that base handlers and
            ' MouseMove or MouseDown subscribers see the snapped position; button, clicks and
            ' delta are kept.
            devicePoint = TransformToDevice(New PointF(snapX, snapY))
            snappedArgs = New MouseEventArgs(e.Button, e.Clicks, devicePoint.X, devicePoint.Y, e.Delta)
        End If
        Return snappedArgs
    End Function

    ''' <summary>
    ''' Subscribers to MouseMove_NoSnap get the unsnapped arguments before MouseSnap changes
    ''' CurrentPoint.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        RaiseEvent MouseMove_NoSnap(Me, e)
        MyBase.OnMouseMove(MouseSnap(e))
    End Sub

    ''' <summary>
    ''' Presses go through the same snapping as moves, so a click lands on the point the cursor
    ''' preview showed.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(MouseSnap(e))
    End Sub

End Class
