' Handles each mouse press on the drawing control and sends it through a long chain of independent
' If blocks. Each block is keyed on the button and on a mode flag or state field set by earlier
' presses or by other parts of the control. The first blocks cover middle-button zoom and pan,
' right-button cancelling of edits in progress, and context menus chosen by hit-testing polygons,
' dimension lines and labels; starting a pan leaves the handler early. Later blocks advance
' multi-click workflows: click or rubber-box selection, window zoom, rotate, mirror, move, copy,
' and insertion of dimension lines, labels, polygons, circles, arcs and reinforcement. Each
' workflow stores clicked points in fields until its final click commits the result to
' Section.GeometricData, usually followed by re-sorting, snap point rebuilding, intersection
' checks and a PossibleModelChange event.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DrawControl.Tools
Imports DrawControl.Control
Imports Geometry
Imports GeometricEntities
Imports Microsoft.VisualBasic.ApplicationServices
Imports DrawControl.Layer

Partial Public Class Control
    Inherits System.Windows.Forms.UserControl

#Region "Event Handlers"
    ''' <summary>
    ''' The blocks below are not exclusive. After the early pan exit, one press can pass through
    ''' several of them, so their order matters whenever more than one flag or state field is set at
    ''' the same time.
    ''' </summary>
    Private Sub UserControl1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Copied before CurrentPoint is reassigned further down, so every workflow that uses
        ' clickPoint sees the position as it was when the press arrived, not the value recomputed
        ' from the event later in this handler.
        Dim clickPoint As New Point(CurrentPoint.X, CurrentPoint.Y)

        If e.Button = MouseButtons.Middle Then
            ' A middle double-click zooms to the full extent. A single middle press only arms
            ' panning, and only when panMiddleButton is enabled; the pan itself starts in the
            ' Flags.PanView block below.
            If e.Clicks = 2 Then
                FullZoom(True, False)
            Else
                If Parameters.panMiddleButton Then Flags.PanView = True
            End If

        End If

        If e.Button = MouseButtons.Right Then
            ' The right button first cancels whichever edit is in progress, in this priority:
            ' dimension line placement, then label arrow, then label position. Only when none of
            ' these is active does it go on to the context menus.
            If ModifyingDimensionLine Then
                'Restore the previous placement of the dimension line
                If DimensionLineBeingModified.Type = GeometricEntities.DimensionLine.DimensionLineType.Radial Then DimensionLineBeingModified.Pend_dimLine.x = previousP2ForRadialDistanceX : DimensionLineBeingModified.Pend_dimLine.y = previousP2ForRadialDistanceY Else DimensionLineBeingModified.extendDistance = previousExtendDistance
                Flags.ModifyDimLine = False
                ModifyingDimensionLine = False
                DimensionLineBeingModified = Nothing
                Refresh()

            ElseIf ModifyingArrowLocation_Label Then
                ' A right click discards the new arrow position by copying back the clone taken
                ' when the edit began. A left click, handled further down, ends the edit and keeps
                ' the current position instead.
                LabelBeingModified.ArrowPoint = InitialArrowLocation_Label.Clone
                ModifyingArrowLocation_Label = False
                Refresh()

            ElseIf ModifyingLabelLocation_Label Then
                ' Same undo for the label centre: the initial location clone is restored and the
                ' mode is cleared.
                LabelBeingModified.LabelCenterPoint = InitialLabelLocation_Label.Clone
                ModifyingLabelLocation_Label = False
                Refresh()

            ElseIf Parameters.canModify Then
                ' Context menus for items under the cursor are offered only when no action is
                ' running, so a right click during a tool does not open the item menus.
                If Not ActionStarted Then

                    ' All three hit tests use the same point and return -1 when nothing is hit.
                    ' The dimension line tolerance is 10 pixels converted to world units, so it
                    ' stays the same size on screen at any zoom.
                    PolygonIndexProperties = Me.Section.GeometricData.HitTestPolygon(New Point(CurrentPoint.X, CurrentPoint.Y), False)

                    DimLineIndexProperties = Me.Section.GeometricData.HitTestDimensionLine(New Point(CurrentPoint.X, CurrentPoint.Y), PixelsToWorldHorizontal(10.0F))
                    LabelIndexProperties = Me.Section.GeometricData.HitTestLabel(New Point(CurrentPoint.X, CurrentPoint.Y))

                    ' A dimension line or label lying over a polygon takes priority: the polygon
                    ' hit is dropped so that the dimension line or label menu is shown instead.
                    If DimLineIndexProperties > -1 Or LabelIndexProperties > -1 Then PolygonIndexProperties = -1

                    If PolygonIndexProperties > -1 Then

                        ' Item 19 is enabled only for the listed figure types and only when no
                        ' specific figure is being modified. Reinforcement figures and any type
                        ' not in the list get it disabled.
                        If Not ModifyingSpecificFigure AndAlso (TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is PointPolygon Or
                    TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is Circle Or
                    TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is GeometricEntities.ArcPolygon Or
                    TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is GeometricEntities.DoubleArcPolygon Or
                    TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is GeometricEntities.InvertedArcPolygon Or
                    TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is GeometricEntities.SegmentFromPolyline Or
                    TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is GeometricEntities.HPolygon Or
                    TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is GeometricEntities.CHSPolygon Or
                    TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is GeometricEntities.HPolygon Or
                    TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is GeometricEntities.LPolygon Or
                    TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is GeometricEntities.RHSPolygon Or
                    TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is GeometricEntities.TPolygon Or
                    TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is GeometricEntities.UPolygon) Then

                            ToolStripMenuItem19.Enabled = True
                        Else
                            ToolStripMenuItem19.Enabled = False
                        End If

                        ' This branch is only reached when canModify is true, so in practice these
                        ' items depend on whether the model is locked. Item 29 instead depends
                        ' only on whether a specific figure is being modified.
                        ToolStripMenuItem22.Enabled = Parameters.canModify And Not Section.modelIsLocked
                        ToolStripMenuItem23.Enabled = Parameters.canModify And Not Section.modelIsLocked
                        ToolStripMenuItem24.Enabled = Parameters.canModify And Not Section.modelIsLocked
                        ToolStripMenuItem25.Enabled = Parameters.canModify And Not Section.modelIsLocked
                        ToolStripMenuItem26.Enabled = Parameters.canModify And Not Section.modelIsLocked
                        ToolStripMenuItem28.Enabled = Parameters.canModify And Not Section.modelIsLocked
                        ToolStripMenuItem29.Enabled = Not ModifyingSpecificFigure
                        ToolStripMenuItem30.Enabled = Parameters.canModify And Not Section.modelIsLocked
                        ToolStripMenuItem31.Enabled = Parameters.canModify And Not Section.modelIsLocked
                        ToolStripMenuItem32.Enabled = Parameters.canModify And Not Section.modelIsLocked
                        ToolStripMenuItem33.Enabled = Parameters.canModify And Not Section.modelIsLocked
                        ToolStripMenuItem34.Enabled = Parameters.canModify And Not Section.modelIsLocked
                        ToolStripMenuItem35.Enabled = Parameters.canModify And Not Section.modelIsLocked

                        ' Reinforcement figures get their own menu; any other figure gets the
                        ' polygon menu. In both cases the menu is suppressed during an action or a
                        ' specific-figure modification.
                        If TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is ReinforcementLine Or
                        TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is ReinforcementCircle Or
                        TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is ReinforcementRectangle Then

                            If Not (ActionStarted Or ModifyingSpecificFigure) Then
                                ContextMenuStrip2.Show(Me, e.Location)
                            End If

                        Else
                            'Simple polygon
                            If Not (ActionStarted Or ModifyingSpecificFigure) Then
                                ContextMenuStrip1.Show(Me, e.Location)
                            End If
                        End If
                    ElseIf DimLineIndexProperties > -1 Then

                        'Dimension line
                        If Not (ActionStarted Or ModifyingSpecificFigure) Then
                            ContextMenuStrip3.Show(Me, e.Location)
                        End If

                    ElseIf LabelIndexProperties > -1 Then

                        'Label
                        If Not (ActionStarted Or ModifyingSpecificFigure) Then
                            ContextMenuStrip4.Show(Me, e.Location)
                        End If
                    ElseIf Parameters.canRightMouseClick Then

                        ' Nothing was hit. The short menu is shown even while an action runs,
                        ' while the long menu appears only when idle.
                        If Parameters.ShowShortActionContextMenuStrip Then
                            'Diplay the short context menu
                            ShortActionContextMenuStrip.Show(Me, e.Location)
                        ElseIf Not (ActionStarted Or ModifyingSpecificFigure) Then
                            'Diplay the long context menu
                            ActionContextMenuStrip.Show(Me, e.Location)
                        End If

                    End If

                End If

            ElseIf Parameters.canRightMouseClick Then

                ' Reached when modification is disabled: the same short or long menu choice is
                ' made as above, without any hit testing.
                If Parameters.ShowShortActionContextMenuStrip Then
                    'Diplay the short context menu
                    ShortActionContextMenuStrip.Show(Me, e.Location)
                ElseIf Not (ActionStarted Or ModifyingSpecificFigure) Then
                    'Diplay the long context menu
                    ActionContextMenuStrip.Show(Me, e.Location)
                End If
            End If
        End If

        ' A press during a running pan ends it. Panning therefore toggles: one press starts it and
        ' the next press stops it.
        If PanViewStarted Then
            PanViewStarted = False
            Flags.PanView = False
        End If

        ' Starting a pan records the unsnapped cursor position as the anchor and leaves the
        ' handler. No selection, tool or insertion logic below sees this press.
        If Flags.PanView Then

            PanViewStarted = True
            StartPointPanView = CurrentPointNoSnap
            Exit Sub

        Else

            If e.Button = MouseButtons.Left And Not ActionStarted Then

                ' The camera area is tested in device coordinates with strict comparisons, so a
                ' click exactly on its border does not start a capture.
                If Parameters.showCameraImage Then

                    'The following code snippet will capture a snapshoot of the window
                    If CurrentSnapPointDevice.x > rectCameraImage.Left And
                        CurrentSnapPointDevice.x < rectCameraImage.Right And
                        CurrentSnapPointDevice.y > rectCameraImage.Top And
                        CurrentSnapPointDevice.y < rectCameraImage.Bottom Then

                        SaveFileDialog1.Title = "Capture Picture of current window"
                        SaveFileDialog1.Filter = "JPeg Image|*.jpg|Bitmap Image|*.bmp|Gif Image|*.gif"
                        SaveFileDialog1.FileName = ""

                        ' FilterIndex is 1-based and follows the order of the filter string, so 1
                        ' is JPEG, 2 bitmap and 3 GIF. CreateSnapShot receives that index, and
                        ' cancelling the dialog does nothing.
                        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                            CreateSnapShot(SaveFileDialog1.FileName, True, SaveFileDialog1.FilterIndex)
                        End If

                    End If

                End If

            End If

            If e.Button = MouseButtons.Left Then

                Dim index As Integer = 0

                ' Finds the first highlighted point within half the configured circle diameter of
                ' the click. The diameter is in pixels and is converted to world units; a 12 pixel
                ' diameter gives a 6 pixel radius. Only the first match is stored, repainted and
                ' reported by its position in the list.
                For Each coord As Point In Me.Parameters.PointsToHighlight
                    If Geometry.Tools.DistanceBetweenPoints(clickPoint, coord) <= PixelsToWorldHorizontal(Me.Parameters.CircleDiameterAboutHighlightedPoints / 2) Then
                        Me.Parameters.PointToHighLightFillBrush = coord.Clone
                        Refresh()
                        RaiseEvent HighlightPointIndexClicked(index)
                        Exit For
                    End If
                    index += 1
                Next

            End If

            ' Picking a dimension line to reposition. The line under a left click is remembered,
            ' its placement is saved for right-click undo, and the placement is moved to the click
            ' at once. The flag is cleared and ModifyingDimensionLine is set, so the next left
            ' click commits the line and a right click restores it.
            If Flags.ModifyDimLine Then
                Dim dimLineIndex As Integer = Me.Section.GeometricData.HitTestDimensionLine(New Point(CurrentPoint.X, CurrentPoint.Y), PixelsToWorldHorizontal(10.0F))

                If dimLineIndex > -1 AndAlso e.Button = MouseButtons.Left Then
                    'Modify Dimension Line

                    DimensionLineBeingModified = Me.Section.GeometricData.DimensionLines(dimLineIndex)

                    'Keep current placement
                    If DimensionLineBeingModified.Type = GeometricEntities.DimensionLine.DimensionLineType.Radial Then
                        previousP2ForRadialDistanceX = DimensionLineBeingModified.Pend_dimLine.x
                        previousP2ForRadialDistanceY = DimensionLineBeingModified.Pend_dimLine.y
                    Else
                        previousExtendDistance = DimensionLineBeingModified.extendDistance
                    End If

                    ' Radial lines keep their placement as the end point of the leader, computed
                    ' from the click. Other types keep it as an extend distance derived from the
                    ' click.
                    If DimensionLineBeingModified.Type = GeometricEntities.DimensionLine.DimensionLineType.Radial Then
                        'Set the Pend_dimLine on the polygon from where the DimensionLine is extended (the corner ending of the Leader Line)
                        Dim pts As Geometry.Point = DimensionLineBeingModified.GetNewEndingPointForSpecifiedOtherPoint(New Point(CurrentPoint.X, CurrentPoint.Y))
                        DimensionLineBeingModified.Pend_dimLine = New Geometry.Point(pts.x, pts.y)
                    Else
                        DimensionLineBeingModified.extendDistance = DimensionLineBeingModified.GetExtendDistanceForThirdPoint(New Point(CurrentPoint.X, CurrentPoint.Y))
                    End If

                    RaiseEvent ShowUserInfo("Specify placement of selected dimension line")

                    ModifyingDimensionLine = True
                    Flags.ModifyDimLine = False
                Else
                    ' A miss, or any button other than left, leaves modify mode entirely without
                    ' changing any line.
                    Flags.ModifyDimLine = False
                    ModifyingDimensionLine = False
                    DimensionLineBeingModified = Nothing

                    Refresh()
                End If

            ElseIf e.Button = MouseButtons.Left Then

                ' Single selection toggles, so clicking a selected item deselects it. It is
                ' skipped while a dimension line or label is being repositioned, so the click that
                ' commits that edit does not also change the selection.
                If Flags.SingleSelection And Parameters.canSelect And Not ModifyingDimensionLine And Not ModifyingArrowLocation_Label And Not ModifyingLabelLocation_Label Then

                    Dim polIndex As Integer = Me.Section.GeometricData.HitTestPolygon(New Point(CurrentPoint.X, CurrentPoint.Y), False)
                    Dim dimLineIndex As Integer = Me.Section.GeometricData.HitTestDimensionLine(New Point(CurrentPoint.X, CurrentPoint.Y), PixelsToWorldHorizontal(10.0F))
                    Dim labelIndex As Integer = Me.Section.GeometricData.HitTestLabel(New Point(CurrentPoint.X, CurrentPoint.Y))

                    ' As with the right-click menus, a dimension line or label hit overrides a
                    ' polygon hit. A dimension line and a label hit at the same point are both
                    ' toggled, and each raises its own SelectionChanged.
                    If dimLineIndex > -1 Or labelIndex > -1 Then polIndex = -1

                    If polIndex > -1 Then
                        Me.Section.GeometricData.Figures(polIndex).Selected = Not Me.Section.GeometricData.Figures(polIndex).Selected
                        RaiseEvent SelectionChanged()
                    End If

                    If dimLineIndex > -1 Then
                        Me.Section.GeometricData.DimensionLines(dimLineIndex).Selected = Not Me.Section.GeometricData.DimensionLines(dimLineIndex).Selected
                        RaiseEvent SelectionChanged()
                    End If

                    If labelIndex > -1 Then
                        Me.Section.GeometricData.Labels(labelIndex).Selected = Not Me.Section.GeometricData.Labels(labelIndex).Selected
                        RaiseEvent SelectionChanged()
                    End If

                    Refresh()
                End If

                ' A left click ends label arrow or position editing and keeps the current
                ' location. Unlike the right-click branch, nothing is restored.
                If ModifyingArrowLocation_Label Then
                    ModifyingArrowLocation_Label = False
                End If

                If ModifyingLabelLocation_Label Then
                    ModifyingLabelLocation_Label = False
                End If

                ' Second left click of dimension line modification: the placement is kept,
                ' listeners are told the model may have changed, and the modification state is
                ' cleared.
                If ModifyingDimensionLine Then
                    RaiseEvent PossibleModelChange()

                    Flags.ModifyDimLine = False
                    ModifyingDimensionLine = False
                    DimensionLineBeingModified = Nothing
                End If
            End If

        End If

        ' Rotation is a three-click sequence: the centre, a base point distinct from the centre,
        ' and then the click that commits. A right click shows the general menu instead of
        ' advancing.
        If Flags.RotateSelectedPols Then
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip3.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then

                If RotationCenterSpecified Then

                    If RotationPoint1Specified Then
                        MirrorAxisP2Specified = True
                        RotationCenterSpecified = False
                        RotationPoint1Specified = False

                        Flags.RotateSelectedPols = False

                        ' Deleting before AddRange keeps the rotated figures out of reach of
                        ' DeleteSelected, since they are not yet in Figures at this point.
                        If Parameters.DeletedSourceObjectsAfterMirrorReplicate Then
                            DeleteSelected(False)
                        End If

                        ' Commit sequence shared by rotate, mirror, move and copy: add the new
                        ' figures, re-sort, rebuild snap points, clear selection, empty the
                        ' temporary list, recompute intersections and notify listeners.
                        Section.GeometricData.Figures.AddRange(RotatedPolygons)
                        SortFigures(Section.GeometricData.Figures)
                        FillAdditionalSnapPointsAndMidPointsToSnap()
                        ClearSelection()
                        RotatedPolygons.Clear()
                        IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                        RaiseEvent PossibleModelChange()
                    Else
                        ' A base point closer than ZeroDist to the centre is ignored, since it
                        ' gives no direction for the rotation. The user has to click again.
                        If Geometry.Tools.DistanceBetweenPoints(clickPoint, RotationCenter) > Geometry.GeometricParameters.ZeroDist Then
                            RotationPoint1 = clickPoint
                            RaiseEvent ShowUserInfo("Rotating: Specify end point of rotation")
                            RotationPoint1Specified = True
                        End If
                    End If

                Else

                    ' First click of the sequence: it fixes the centre and prompts for the base
                    ' point.
                    RotationCenter = clickPoint
                    RaiseEvent ShowUserInfo("Rotating: Specify base point of rotation")
                    RotationCenterSpecified = True

                End If

            End If
        End If

        ' Mirroring takes two clicks for the axis. The second is ignored if it equals the first,
        ' since a zero-length axis defines no line, and it commits otherwise.
        If Flags.MirrorSelectedPols Then
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip3.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then

                If MirrorAxisP1Specified Then

                    If Not CurrentPoint.Equals(MirrorAxisP1) Then

                        MirrorAxisP2Specified = True
                        MirrorAxisP1Specified = False
                        MirrorAxisP2Specified = False

                        Flags.MirrorSelectedPols = False

                        ' Uses the same parameter as rotation to decide whether the selected
                        ' source figures are removed before the mirrored ones are added.
                        If Parameters.DeletedSourceObjectsAfterMirrorReplicate Then
                            DeleteSelected(False)
                        End If

                        Section.GeometricData.Figures.AddRange(MirroredPolygons)
                        SortFigures(Section.GeometricData.Figures)
                        FillAdditionalSnapPointsAndMidPointsToSnap()
                        ClearSelection()
                        MirroredPolygons.Clear()
                        IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                        RaiseEvent PossibleModelChange()
                    End If
                Else

                    MirrorAxisP1 = clickPoint
                    RaiseEvent ShowUserInfo("Mirroring: Specify end point of the axis of symmetry")
                    MirrorAxisP1Specified = True

                End If

            End If
        End If

        ' MovePolygonStarted is tested before MoveSelectedPols in one If/ElseIf, so the click that
        ' sets the base point does not fall through and commit in the same press. The commit
        ' happens on the next left click.
        If MovePolygonStarted Then
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip3.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then

                ' Clones of the moved figures are added back, replacing the originals that were
                ' taken out of Figures when the move began.
                For Each poly As IFigure In MovedPolygons
                    Section.GeometricData.Figures.Add(poly.Clone)
                    SortFigures(Section.GeometricData.Figures)
                Next

                MovedPolygons.Clear()
                BasePointSpecified = False
                Flags.MoveSelectedPols = False
                MovePolygonStarted = False
                FillAdditionalSnapPointsAndMidPointsToSnap()
                ClearSelection()
                IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                RaiseEvent PossibleModelChange()
            End If
        ElseIf Flags.MoveSelectedPols Then
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip3.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then

                ' First click of a move: it stores the base point, clones the selected figures
                ' into MovedPolygons and MovedPolygons_initialState, and removes the originals
                ' from Figures.
                If Not BasePointSpecified Then
                    MovePolygonStartingPoint.x = CurrentPoint.X
                    MovePolygonStartingPoint.y = CurrentPoint.Y

                    RaiseEvent ShowUserInfo("Moving: Specify end point")
                    BasePointSpecified = True
                    MovePolygonStarted = True

                    MovedPolygons.Clear()
                    MovedPolygons_initialState.Clear()

                    Dim selectedPolyIndices As New List(Of Integer)

                    ' Indices are collected in a first pass because Figures cannot be changed
                    ' while a For Each is walking it.
                    Dim index As Integer = 0
                    For Each Pol As IFigure In Section.GeometricData.Figures
                        If Pol.Selected Then
                            MovedPolygons.Add(Pol.Clone)
                            MovedPolygons_initialState.Add(Pol.Clone)
                            selectedPolyIndices.Add(index)
                        End If
                        index += 1
                    Next

                    Dim offset As Integer = 0

                    'Delete the selected polygons (they are added back
                    For Each index In selectedPolyIndices
                        ' The indices are ascending, and each removal shifts later items down by
                        ' one, so the running offset corrects for that. For selected indices 2, 5
                        ' and 7, the removals happen at 2, 4 and 5.
                        Section.GeometricData.Figures.RemoveAt(index - offset)
                        offset += 1
                    Next

                End If

            End If
        End If

        ' Copy follows the same two-click pattern as move but never removes the originals. The
        ' second left click appends the clones as new figures.
        If CopyPolygonStarted Then
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip3.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then

                BasePointSpecified = False
                Flags.CopySelectedPols = False
                CopyPolygonStarted = False
                Section.GeometricData.Figures.AddRange(CopiedPolygons)
                SortFigures(Section.GeometricData.Figures)
                CopiedPolygons.Clear()
                FillAdditionalSnapPointsAndMidPointsToSnap()
                ClearSelection()
                IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                RaiseEvent PossibleModelChange()
            End If
        ElseIf Flags.CopySelectedPols Then
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip3.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then

                ' First left click: it snapshots clones of the selected figures and the base
                ' point. From then on CopyPolygonStarted routes the next click to the commit
                ' branch above.
                If Not BasePointSpecified Then
                    CopiedPolygons.Clear()
                    For Each Pol As IFigure In Section.GeometricData.Figures
                        If Pol.Selected Then
                            CopiedPolygons.Add(Pol.Clone)
                        End If
                    Next

                    CopyPolygonStartingPoint.x = CurrentPoint.X
                    CopyPolygonStartingPoint.y = CurrentPoint.Y

                    RaiseEvent ShowUserInfo("Copying: Specify end point")
                    BasePointSpecified = True
                    CopyPolygonStarted = True
                End If

            End If
        End If

        ' Box selection and window zoom share one rubber band. Each press flips RubberStarted, so
        ' the first press starts the box and the second press finishes it.
        If Flags.DrawBoxedSelection Or Flags.ZoomWindow Then
            Flags.RubberStarted = Not Flags.RubberStarted
        End If


        ' Runs only on the finishing press. Corners are normalised so the box works in any drag
        ' direction: start (5, 2) and end (1, 8) give Xmin 1, Xmax 5, Ymin 2 and Ymax 8.
        If Flags.DrawBoxedSelection And Not Flags.RubberStarted And Parameters.canSelect Then

            Dim Xmin As Single = Math.Min(StartPointRubber.X, CurrentPoint.X)
            Dim Xmax As Single = Math.Max(StartPointRubber.X, CurrentPoint.X)

            Dim Ymin As Single = Math.Min(StartPointRubber.Y, CurrentPoint.Y)
            Dim Ymax As Single = Math.Max(StartPointRubber.Y, CurrentPoint.Y)

            Dim binding As New BindingList(Of Point)
            binding.Add(New Point(Xmin, Ymin))
            binding.Add(New Point(Xmax, Ymin))
            binding.Add(New Point(Xmax, Ymax))
            binding.Add(New Point(Xmin, Ymax))

            Dim BoxedPolygon As New GeometricEntities.PointPolygon(binding, GeometricEntities.PointPolygon.PointPolygonType.Polygon)

            ' Dragging to the right selects only items wholly inside the box. Dragging to the left
            ' also selects items that cross its edges. In both cases selection only adds; nothing
            ' is deselected.
            If CurrentPoint.X > StartPointRubber.X Then

                For Each Pol As IFigure In Section.GeometricData.Figures
                    If Pol.FigureInsideFigure(BoxedPolygon) Then Pol.Selected = True
                Next

                For Each DimLine As GeometricEntities.DimensionLine In Section.GeometricData.DimensionLines
                    Dim DimLineSegment As Geometry.Segment = DimLine.GetSegment_DimensionLine
                    ' A dimension line counts as inside when both end points of its dimension
                    ' segment lie inside the box.
                    If BoxedPolygon.PointInside(DimLineSegment.P1) And BoxedPolygon.PointInside(DimLineSegment.P2) Then

                        DimLine.Selected = True

                    End If
                Next

                For Each lbl As GeometricEntities.Label In Section.GeometricData.Labels

                    ' Labels are tested by their diagonal segment, so both opposite corners must
                    ' be inside the box.
                    Dim ls As Geometry.Segment = lbl.DiagonalSegment

                    If BoxedPolygon.PointInside(ls.P1) And BoxedPolygon.PointInside(ls.P2) Then

                        lbl.Selected = True

                    End If
                Next

                Refresh()

            Else

                For Each Pol As IFigure In Section.GeometricData.Figures
                    If Pol.FigureInsideFigure(BoxedPolygon) Then Pol.Selected = True
                Next

                ' The four box edges used for the crossing test. Any edge of a figure that
                ' intersects any of them selects that figure.
                Dim boxBottom As New Geometry.Segment(New Point(Xmin, Ymin), New Point(Xmax, Ymin), Geometry.SegmentType.Straight, Nothing)
                Dim boxRight As New Geometry.Segment(New Point(Xmax, Ymin), New Point(Xmax, Ymax), Geometry.SegmentType.Straight, Nothing)
                Dim boxTop As New Geometry.Segment(New Point(Xmax, Ymax), New Point(Xmin, Ymax), Geometry.SegmentType.Straight, Nothing)
                Dim boxLeft As New Geometry.Segment(New Point(Xmin, Ymax), New Point(Xmin, Ymin), Geometry.SegmentType.Straight, Nothing)

                For Each Pol As IFigure In Section.GeometricData.Figures

                    For Each es As Geometry.Segment In Pol.EdgeSegments
                        Dim Px, Py As Geometry.Point
                        Dim AreCoincident As Boolean
                        Dim pointOnS1 As Boolean
                        If Geometry.Tools.SegmentLineIntersection(es, boxBottom, Px, Py, AreCoincident, True, True, False, pointOnS1) Or
                Geometry.Tools.SegmentLineIntersection(es, boxRight, Px, Py, AreCoincident, True, True, False, pointOnS1) Or
                Geometry.Tools.SegmentLineIntersection(es, boxTop, Px, Py, AreCoincident, True, True, False, pointOnS1) Or
                Geometry.Tools.SegmentLineIntersection(es, boxLeft, Px, Py, AreCoincident, True, True, False, pointOnS1) Then

                            ' Exit For leaves only the edge loop, so the search moves on to the
                            ' next figure once one crossing is found.
                            Pol.Selected = True : Exit For

                        End If
                    Next
                Next

                For Each DimLine As GeometricEntities.DimensionLine In Section.GeometricData.DimensionLines
                    Dim DimLineSegment As Geometry.Segment = DimLine.GetSegment_DimensionLine
                    If BoxedPolygon.PointInside(DimLineSegment.P1) And BoxedPolygon.PointInside(DimLineSegment.P2) Then

                        DimLine.Selected = True

                    End If
                Next

                ' Dimension lines that cross a box edge are selected as well, in addition to those
                ' wholly inside.
                For Each DimLine As GeometricEntities.DimensionLine In Section.GeometricData.DimensionLines
                    Dim DimLineSegment As Geometry.Segment = DimLine.GetSegment_DimensionLine
                    Dim Px, Py As Geometry.Point
                    Dim AreCoincident As Boolean
                    Dim pointOnS1 As Boolean
                    If Geometry.Tools.SegmentLineIntersection(DimLineSegment, boxBottom, Px, Py, AreCoincident, True, True, False, pointOnS1) Or
                    Geometry.Tools.SegmentLineIntersection(DimLineSegment, boxRight, Px, Py, AreCoincident, True, True, False, pointOnS1) Or
                    Geometry.Tools.SegmentLineIntersection(DimLineSegment, boxTop, Px, Py, AreCoincident, True, True, False, pointOnS1) Or
                    Geometry.Tools.SegmentLineIntersection(DimLineSegment, boxLeft, Px, Py, AreCoincident, True, True, False, pointOnS1) Then

                        DimLine.Selected = True

                    End If
                Next

                For Each lbl As GeometricEntities.Label In Section.GeometricData.Labels

                    Dim ls As Geometry.Segment = lbl.DiagonalSegment

                    If BoxedPolygon.PointInside(ls.P1) And BoxedPolygon.PointInside(ls.P2) Then

                        lbl.Selected = True

                    End If
                Next

                ' Labels whose diagonal crosses a box edge are selected too, matching the crossing
                ' rule used for figures and dimension lines.
                For Each lbl As GeometricEntities.Label In Section.GeometricData.Labels

                    Dim ls As Geometry.Segment = lbl.DiagonalSegment

                    Dim Px, Py As Geometry.Point
                    Dim AreCoincident As Boolean
                    Dim pointOnS1 As Boolean
                    If Geometry.Tools.SegmentLineIntersection(ls, boxBottom, Px, Py, AreCoincident, True, True, False, pointOnS1) Or
                    Geometry.Tools.SegmentLineIntersection(ls, boxRight, Px, Py, AreCoincident, True, True, False, pointOnS1) Or
                    Geometry.Tools.SegmentLineIntersection(ls, boxTop, Px, Py, AreCoincident, True, True, False, pointOnS1) Or
                    Geometry.Tools.SegmentLineIntersection(ls, boxLeft, Px, Py, AreCoincident, True, True, False, pointOnS1) Then

                        lbl.Selected = True

                    End If

                Next

                Refresh()

            End If

            ' Raised once for the whole box, even when no item was added, and the box selection
            ' mode then ends.
            RaiseEvent SelectionChanged()

            Flags.DrawBoxedSelection = False

        End If

        ' Window zoom on the finishing press: the normalised box corners are written into the
        ' xmin, xmax, ymin and ymax of VO, and Invalidate schedules a repaint.
        If Flags.ZoomWindow And Not Flags.RubberStarted Then

            Dim Xmin As Single = Math.Min(StartPointRubber.X, CurrentPoint.X)
            Dim Xmax As Single = Math.Max(StartPointRubber.X, CurrentPoint.X)

            Dim Ymin As Single = Math.Min(StartPointRubber.Y, CurrentPoint.Y)
            Dim Ymax As Single = Math.Max(StartPointRubber.Y, CurrentPoint.Y)

            VO.xmin = Xmin
            VO.xmax = Xmax
            VO.ymin = Ymin
            VO.ymax = Ymax

            Flags.ZoomWindow = False

            Invalidate()
        End If

        ' While the rubber band is active, the press becomes its anchor. Otherwise CurrentPoint is
        ' recomputed from the event's pixel position, except when grid snapping is on without pan
        ' or single selection, where it keeps its snapped value.
        If Flags.RubberStarted Then
            StartPointRubber = CurrentPoint
            CurrentPoint = StartPointRubber
        Else
            If Parameters.SnapToGrid And Not Flags.PanView And Not Flags.SingleSelection Then
                CurrentPoint = CurrentPoint
            Else
                CurrentPoint = TransformToWorld(New PointF(e.X, e.Y))
            End If
        End If


        ' A linear dimension line takes three left clicks: the two measured points, then the
        ' placement. A right click cancels at any stage.
        If Flags.InsertCustomDimensionLine_Linear Then

            If e.Button = MouseButtons.Right Then
                'Cancel current action
                CancelAction()
                RaiseEvent ActionCancelled()
                Refresh()

            ElseIf e.Button = MouseButtons.Left Then

                If Not FirstPointSpecified_dimLine Then

                    FirstPoint_dimLine = clickPoint
                    FirstPointSpecified_dimLine = True
                    RaiseEvent ShowUserInfo("Linear Dimension Line: Specify end point")
                ElseIf Not SecondPointSpecified_dimLine Then
                    SecondPoint_dimLine = clickPoint
                    SecondPointSpecified_dimLine = True
                    RaiseEvent ShowUserInfo("Linear Dimension Line: Specify dimension line placement")
                ElseIf Not ThirdPointSpecified_dimLine Then

                    ThirdPoint_dimLine = clickPoint
                    ThirdPointSpecified_dimLine = True

                    ' The measured value is the straight distance between the first two clicks;
                    ' for (0, 0) and (3, 4) it is 5. The third click becomes an extend distance on
                    ' the next line.
                    Dim DimLine As New GeometricEntities.DimensionLine(FirstPoint_dimLine.x, FirstPoint_dimLine.y, SecondPoint_dimLine.x, SecondPoint_dimLine.y, Geometry.Tools.DistanceBetweenPoints(New Point(FirstPoint_dimLine.x, FirstPoint_dimLine.y), New Point(SecondPoint_dimLine.x, SecondPoint_dimLine.y)), DimLineColor, DimLineTextColor, SelectedDimLineColor, SelectedDimLineTextColor, 1.0, DimensionLineTextFont, 4, DimensionLine.DimensionLineType.Linear, DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlwaysHorizontal, True, 0.0, 1.0, 0)
                    DimLine.extendDistance = DimLine.GetExtendDistanceForThirdPoint(New Point(ThirdPoint_dimLine.x, ThirdPoint_dimLine.y))

                    Me.Section.GeometricData.DimensionLines.Add(DimLine)
                    ' Resetting the three point flags lets the next insertion start from the first
                    ' click. The insert flag is also cleared, so the tool ends after one line.
                    FirstPointSpecified_dimLine = False
                    SecondPointSpecified_dimLine = False
                    ThirdPointSpecified_dimLine = False
                    RaiseEvent PossibleModelChange()
                    Flags.InsertCustomDimensionLine_Linear = False
                    Refresh()
                End If

            End If

        End If

        ' Radial dimension line: the same three-click order and the same point flags as the linear
        ' tool, but the third click sets the leader end point instead of an extend distance.
        If Flags.InsertCustomDimensionLine_Radial Then

            If e.Button = MouseButtons.Right Then
                'Cancel current action
                CancelAction()
                RaiseEvent ActionCancelled()
                Refresh()

            ElseIf e.Button = MouseButtons.Left Then

                If Not FirstPointSpecified_dimLine Then

                    FirstPoint_dimLine = clickPoint
                    FirstPointSpecified_dimLine = True
                    RaiseEvent ShowUserInfo("Radial Dimension Line: Specify end point")
                ElseIf Not SecondPointSpecified_dimLine Then
                    SecondPoint_dimLine = clickPoint
                    SecondPointSpecified_dimLine = True
                    RaiseEvent ShowUserInfo("Radial Dimension Line: Specify dimension line placement")
                ElseIf Not ThirdPointSpecified_dimLine Then

                    ThirdPoint_dimLine = clickPoint
                    ThirdPointSpecified_dimLine = True

                    Dim DimLine As New GeometricEntities.DimensionLine(FirstPoint_dimLine.x, FirstPoint_dimLine.y, SecondPoint_dimLine.x, SecondPoint_dimLine.y, Geometry.Tools.DistanceBetweenPoints(New Point(FirstPoint_dimLine.x, FirstPoint_dimLine.y), New Point(SecondPoint_dimLine.x, SecondPoint_dimLine.y)), DimLineColor, DimLineTextColor, SelectedDimLineColor, SelectedDimLineTextColor, 1.0, DimensionLineTextFont, 4, DimensionLine.DimensionLineType.Radial, DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlwaysHorizontal, True, 0.0, 1.0, 0)

                    ' clickPoint here is the third click, the same value stored in
                    ' ThirdPoint_dimLine.
                    Dim Pts As Geometry.Point = DimLine.GetNewEndingPointForSpecifiedOtherPoint(clickPoint)
                    DimLine.Pstart_dimLine = New Geometry.Point(DimLine.xStart, DimLine.yStart)
                    DimLine.Pend_dimLine = New Geometry.Point(Pts.x, Pts.y)

                    Me.Section.GeometricData.DimensionLines.Add(DimLine)
                    FirstPointSpecified_dimLine = False
                    SecondPointSpecified_dimLine = False
                    ThirdPointSpecified_dimLine = False
                    RaiseEvent PossibleModelChange()
                    Flags.InsertCustomDimensionLine_Radial = False
                    Refresh()
                End If

            End If

        End If

        ' Label insertion: the first left click fixes the arrow tip and the second fixes the label
        ' centre, after which a dialog edits the label.
        If Flags.InsertLabel Then

            If e.Button = MouseButtons.Right Then
                'Cancel current action
                CancelAction()
                RaiseEvent ActionCancelled()
                Refresh()

            ElseIf e.Button = MouseButtons.Left Then

                If Not FirstPointSpecified_label Then
                    FirstPoint_label = clickPoint
                    RaiseEvent ShowUserInfo("Label: Specify center point of label and containing text")
                    FirstPointSpecified_label = True
                Else

                    Dim lbl As New GeometricEntities.Label("User label", LabelLineColor, LabelTextColor, LabelSelectedLineColor, LabelSelectedTextColor, LabelTextFont)
                    lbl.ArrowPoint = FirstPoint_label.Clone
                    lbl.LabelCenterPoint = clickPoint.Clone

                    Dim inputForm As New LabelForm With {.Label = lbl}
                    ' The label is added only when the dialog returns OK. The dialog is disposed
                    ' and the tool ends either way.
                    If inputForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Me.Section.GeometricData.Labels.Add(lbl)
                        Refresh()
                        RaiseEvent PossibleModelChange()
                    End If
                    inputForm.Dispose()

                    FirstPointSpecified_label = False
                    Flags.InsertLabel = False
                    Refresh()

                End If

            End If

        End If

        ' PolygonBeingInserted must already be a non-null PointPolygon here, or the cast or the
        ' Pts access fails. An empty point list means this click is the first vertex.
        If Flags.InsertPolygon Then
            If e.Button = MouseButtons.Right Then
                PointPolygon_SegmentPolContextMenuStrip.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then
                If CType(PolygonBeingInserted, PointPolygon).Pts.Count = 0 Then
                    SpecifyFirstPoint_PointPolygon(clickPoint)
                Else
                    SpecifyNextPoint_PointPolygon(clickPoint)
                End If
            End If
        End If

        ' Same pattern for SegmentFromPolyline: the first point is handled separately when the
        ' point list is still empty.
        If Flags.InsertSegmentFromPolyline Then
            If e.Button = MouseButtons.Right Then
                PointPolygon_SegmentPolContextMenuStrip.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then
                If CType(PolygonBeingInserted, GeometricEntities.SegmentFromPolyline).Pts.Count = 0 Then
                    SpecifyFirstPoint_SegmentFromPolylinePolygon(clickPoint)
                Else
                    SpecifyNextPoint_SegmentFromPolylinePolygon(clickPoint)
                End If
            End If
        End If

        ' For rectangles, PolygonBeingInserted being Nothing marks the first corner, and the next
        ' click supplies the opposite corner.
        If Flags.InsertRectangle Then
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then
                If PolygonBeingInserted Is Nothing Then
                    SpecifyFirstPoint_Rectangle(clickPoint)
                Else
                    SpecifySecondPoint_Rectangle(clickPoint)
                End If
            End If
        End If

        ' Only the centre is taken by click. Once centerPointSpecified is set, further left clicks
        ' are ignored by this block.
        If Flags.InsertRectangle2 Then
            If e.Button = MouseButtons.Right Then
                'Cancel current action
                CancelAction()
                RaiseEvent ActionCancelled()
                Refresh()

            ElseIf e.Button = MouseButtons.Left Then
                If Not centerPointSpecified Then
                    SpecifyCenterPoint_Rectangle2(clickPoint)
                End If
            End If
        End If

        ' The second click uses the side count from the inscribed polygon input data and then
        ' closes that input form.
        If Flags.InsertInscribedPolygon Then
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then
                If Not centerPointSpecified Then
                    SpecifyCenter_InscribedPolygon(clickPoint)
                Else
                    SpecifyOtherPoint_InscribedPolygon(clickPoint, InputFormInscribedPolygonData.sidesNr)
                    InputFormInscribedPolygonForm.Close()
                End If
            End If
        End If

        ' Circle insertion takes two clicks: the centre, then a point that fixes the size.
        If Flags.InsertCircle Then
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then
                If Not centerPointSpecified Then
                    SpecifyCenter_Circle(clickPoint)
                Else
                    SpecifyOtherPoint_Circle(clickPoint)
                End If
            End If
        End If

        ' Arc insertion steps through the centre, the first point and the second point, using the
        ' shared centerPointSpecified and Point1Specified fields.
        If Flags.InsertArc Then
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip2.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then
                If Not centerPointSpecified Then
                    SpecifyCenter_Arc(clickPoint)
                ElseIf Not Point1Specified Then
                    SpecifyPoint1_Arc(clickPoint)
                Else
                    SpecifyPoint2_Arc(clickPoint)
                End If
            End If
        End If

        ' Inverted arc insertion takes the centre and then one more point.
        If Flags.InsertInvertedArc Then
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then
                If Not centerPointSpecified Then
                    SpecifyCenter_InvertedArc(clickPoint)
                Else
                    SpecifyPoint1_InvertedArc(clickPoint)
                End If
            End If
        End If

        ' Double arc insertion takes four clicks in order. Once Point3Specified is set, further
        ' left clicks do nothing in this block.
        If Flags.InsertDoubleArc Then
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip2.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then

                If Not centerPointSpecified Then
                    SpecifyCenter_DoubleArc(clickPoint)
                ElseIf Not Point1Specified Then
                    SpecifyPoint1_DoubleArc(clickPoint)
                ElseIf Not Point2Specified Then
                    SpecifyPoint2_DoubleArc(clickPoint)
                ElseIf Not Point3Specified Then
                    SpecifyPoint3_DoubleArc(clickPoint)
                End If
            End If
        End If

        ' Three clicks in order: the centre, then two points, each guarded by its own flag.
        If Flags.InsertDonought Then
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip2.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then

                If Not centerPointSpecified Then
                    SpecifyCenter_Donought(clickPoint)
                ElseIf Not Point1Specified Then
                    SpecifyPoint1_Donought(clickPoint)
                ElseIf Not Point2Specified Then
                    SpecifyPoint2_Donought(clickPoint)
                End If
            End If
        End If

        ' Only the centre is taken by click; later left clicks are ignored here once it is set.
        If Flags.InsertCircle2 Then
            If e.Button = MouseButtons.Right Then
                'Cancel current action
                CancelAction()
                RaiseEvent ActionCancelled()
                Refresh()

            ElseIf e.Button = MouseButtons.Left Then
                If Not centerPointSpecified Then
                    SpecifyCenterPoint_Circle2(clickPoint)
                End If
            End If
        End If

        ' A single reinforcement bar needs only its centre click. A right click cancels the tool.
        If Flags.InsertSingleReinforcementBar Then
            If e.Button = MouseButtons.Right Then
                'Cancel current action
                CancelAction()
                RaiseEvent ActionCancelled()
                Refresh()
            ElseIf e.Button = MouseButtons.Left Then
                If Not centerPointSpecified Then
                    SpecifyCenterPoint_SingleReinforcementBar(clickPoint)
                End If
            End If
        End If

        ' The reinforcement line takes two points, tracked by Point1Specified and Point2Specified.
        If Flags.InsertReinforcementLine Then
            'Reinforcement Line
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then
                If Not Point1Specified Then
                    SpecifyFirstPoint_ReinforcementLine(clickPoint)

                ElseIf Not Point2Specified Then
                    SpecifySecondPoint_ReinforcementLine(clickPoint)
                End If
            End If
        End If

        ' For the reinforcement circle, Point1Specified marks the centre and Point2Specified marks
        ' the point that sets the size.
        If Flags.InsertReinforcementCircle Then
            'Reinforcement Circle
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip.Show(Me, e.Location)

            ElseIf e.Button = MouseButtons.Left Then
                If Not Point1Specified Then
                    SpecifyCenterPoint_ReinforcementCircle(clickPoint)

                ElseIf Not Point2Specified Then
                    SpecifyOtherPoint_ReinforcementCircle(clickPoint)
                End If
            End If

        End If

        ' Each branch exits the handler. Since this is the last block, the exits only end the
        ' handler early and skip nothing else.
        If Flags.InsertReinforcementRectangle Then
            'Reinforcement Rectangle
            If e.Button = MouseButtons.Right Then
                GeneralContextMenuStrip.Show(Me, e.Location)
                Exit Sub
            ElseIf e.Button = MouseButtons.Left Then
                If Not Point1Specified Then
                    SpecifyFirstPoint_ReinforcementRectangle(clickPoint)
                    Exit Sub
                ElseIf Not Point2Specified Then
                    SpecifyOtherPoint_ReinforcementRectangle(clickPoint)
                    Exit Sub
                End If
            End If

        End If

    End Sub
#End Region


End Class
