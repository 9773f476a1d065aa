' Keyboard input and cancellation for the drawing control. KeyDown handles keys from the control
' and from several input forms. Delete removes the selection, and Ctrl+A selects everything.
' Escape either steps back one input of the running insertion or cancels it through CancelAction.
' It also puts a dimension line or label that is being dragged back where it started. Enter
' finishes a point polygon or polyline segment through EnterClickedActionStarted, which checks the
' shape, assigns its material, adds it to the figures and raises PossibleModelChange. Each input
' form's cancelAction event routes to CancelAction, which clears the active mode flag and its
' point state, then closes any visible input form whose mode flag is off.
Imports System.ComponentModel
Imports Parameters
Imports Section
Imports Geometry
Imports GeometricEntities

Partial Public Class Control
    Inherits System.Windows.Forms.UserControl

#Region "DimensionLinePoints"
#End Region


#Region "otherGlobalVariables"
    ''' <summary>
    ''' The list of polygons that are moved - this is cloned at the beggining of the moving
    ''' </summary>

    'Not cloned - holds the state of the polygons as they are moved


    'Label


#End Region


#Region "Units Management"

#End Region


#Region "Actions"


#End Region

#Region "control"

    ''' <summary>
    ''' Raised only after EnterClickedActionStarted has added a finished polygon or segment to the
    ''' figures, sorted them and refreshed the intersections and snap points.
    ''' </summary>
    Public Event PossibleModelChange As PossibleModelChangeEventHandler
    ''' <summary>
    ''' Raised with an empty string at the end of every CancelAction call, so listeners clear any
    ''' instruction text shown for the cancelled action.
    ''' </summary>
    Public Event ShowUserInfo As ShowUserInfoEventHandler
    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind this form's cancelAction and KeyDown events
    ''' to the control's own handlers.
    ''' </summary>
    Dim WithEvents InputFormArcForm As ArcForm


#End Region

    ''' <summary>
    ''' The mouse-up arguments go through MouseSnap before the base class raises MouseUp, so
    ''' subscribers get the snapped position rather than the raw cursor position.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(MouseSnap(e))
    End Sub

    ''' <summary>
    ''' Every form's cancel event calls the same CancelAction. That method clears whichever mode
    ''' flag it meets first in its fixed order, not necessarily the one tied to the form that raised
    ''' the event.
    ''' </summary>
    Private Sub InputFormArcForm_cancelAction() Handles InputFormArcForm.cancelAction
        CancelAction()
    End Sub

    Dim WithEvents InputFormDoubleArcForm As DoubleArcForm

    Private Sub InputFormDoubleArcForm_cancelAction() Handles InputFormDoubleArcForm.cancelAction
        CancelAction()
    End Sub

    ''' <summary>
    ''' This form is not listed in the KeyDown Handles clause and has no cancel handler in this
    ''' file. CancelAction still closes it when InsertDonought is off.
    ''' </summary>
    Dim WithEvents InputFormDonoughtForm As DonoughtForm


    Dim WithEvents InputFormInscribedPolygonForm As InscribedPolygonForm

    Private Sub InputFormInscribedPolygonForm_cancelAction() Handles InputFormInscribedPolygonForm.cancelAction
        CancelAction()
    End Sub

    ''' <summary>
    ''' Same routing as the other forms: a cancel from the Circle2 form resets state through the
    ''' shared CancelAction.
    ''' </summary>
    Private Sub InputFormCircle2Form_cancelAction() Handles InputFormCircle2Form.cancelAction
        CancelAction()
    End Sub

    Private Sub InputFormRectangle2Form_cancelAction() Handles InputFormRectangle2Form.cancelAction
        CancelAction()
    End Sub
    ''' <summary>
    ''' Listens to the control and to six input forms, so Delete, Escape, Enter and Ctrl+A still
    ''' work while one of those forms has focus. Every key press ends with a full Refresh.
    ''' </summary>
    Private Sub Control_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, InputFormArcForm.KeyDown, InputFormDoubleArcForm.KeyDown, InputFormInscribedPolygonForm.KeyDown, InputFormCircle2Form.KeyDown, InputFormReinforcementLineForm.KeyDown, InputFormRectangle2Form.KeyDown

        ' When the model is locked, DeleteSelected(True) runs regardless of canModify. When it is
        ' not locked, DeleteSelected(False) runs only if canModify is True. Otherwise Delete does
        ' nothing.
        If e.KeyCode = Keys.Delete Then
            If Me.Section.modelIsLocked() Then
                DeleteSelected(True)
            ElseIf (Me.Parameters.canModify = True) Then
                DeleteSelected(False)


            End If

        ElseIf e.KeyCode = Keys.Escape Then
            ' During an action, Escape undoes one step or cancels the action. With no action
            ' running, it only clears the selection.
            If ActionStarted = True Then
                EscapeClickedActionStarted()
            Else    'deselect all if no action is taking place
                ClearSelection()
            End If

            ' Runs after the branch above, so one Escape can both step back an action and restore
            ' a dimension line drag. Radial lines get their end point back from the stored X and
            ' Y. Other line types get their extendDistance back.
            If ModifyingDimensionLine Then
                If DimensionLineBeingModified.Type = GeometricEntities.DimensionLine.DimensionLineType.Radial Then
                    DimensionLineBeingModified.Pend_dimLine.x = previousP2ForRadialDistanceX
                    DimensionLineBeingModified.Pend_dimLine.y = previousP2ForRadialDistanceY
                Else
                    DimensionLineBeingModified.extendDistance = previousExtendDistance
                End If
                ' Both the flag and the local state are cleared, and the reference is dropped, so
                ' later mouse moves no longer edit the line.
                Me.Flags.ModifyDimLine = False
                ModifyingDimensionLine = False
                DimensionLineBeingModified = Nothing

            ElseIf ModifyingArrowLocation_Label = True Then
                ' Label arrow and label position are restored from points captured when the drag
                ' began. Only one of the two is restored per Escape, and arrow editing is checked
                ' first.
                LabelBeingModified.ArrowPoint = InitialArrowLocation_Label.Clone
                ModifyingArrowLocation_Label = False

            ElseIf ModifyingLabelLocation_Label = True Then
                LabelBeingModified.LabelCenterPoint = InitialLabelLocation_Label.Clone
                ModifyingLabelLocation_Label = False
            End If

        ElseIf e.KeyCode = System.Windows.Forms.Keys.Return Then
            ' Enter finishes only an in-progress PointPolygon or SegmentFromPolyline with more
            ' than two points. For example, with two points clicked, Enter is ignored and drawing
            ' continues. Other figure types ignore Enter here.
            If ActionStarted AndAlso (Not PolygonBeingInserted Is Nothing) Then
                If TypeOf PolygonBeingInserted Is GeometricEntities.PointPolygon Then

                    If CType(PolygonBeingInserted, GeometricEntities.PointPolygon).Pts.Count > 2 Then
                        EnterClickedActionStarted()

                    End If


                ElseIf TypeOf PolygonBeingInserted Is GeometricEntities.SegmentFromPolyline Then
                    If CType(PolygonBeingInserted, GeometricEntities.SegmentFromPolyline).Pts.Count > 2 Then
                        EnterClickedActionStarted()

                    End If


                End If
            End If
        End If

        ' The Ctrl state is kept in a field because pressing A arrives as a separate KeyDown. The
        ' field is set here and cleared by Control_KeyUp.
        If e.KeyCode = System.Windows.Forms.Keys.ControlKey Then
            'control pressed
            bControlkeyIsPressed = True
        End If

        ' With Ctrl still held from an earlier KeyDown, this A press selects every figure.
        If bControlkeyIsPressed = True And e.KeyCode = System.Windows.Forms.Keys.A Then
            SelectAll()
        End If

        ' Redraws after any key so restored drags, removed points and selection changes show at
        ' once.
        Me.Refresh()

    End Sub
    Private Sub Control_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Only the control's own KeyUp is handled, so the Ctrl flag is cleared only when the
        ' control receives the release.
        If e.KeyCode = System.Windows.Forms.Keys.ControlKey Then
            'control pressed
            bControlkeyIsPressed = False
        End If
    End Sub

    Private Sub Control_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Sets the arrow cursor when the control loads.
        Me.Cursor = System.Windows.Forms.Cursors.Arrow

    End Sub

    ''' <summary>
    ''' The ElseIf chain resets only the first mode flag found set, together with the point and
    ''' preview state of that mode. The second half then closes each visible input form whose flag
    ''' is now False, including forms of other modes whose flags were already off.
    ''' </summary>
    Public Sub CancelAction()


        ' Donought insertion tracks a center and two points, so all three are reset and the
        ' preview figure is dropped.
        If Me.Flags.InsertDonought = True Then
            Me.Flags.InsertDonought = False
            centerPointSpecified = False
            Point1Specified = False
            Point2Specified = False
            PolygonBeingInserted = Nothing
        ElseIf Me.Flags.InsertDoubleArc Then
            ' Double arc tracks up to three points plus LastGoodPoint, and all of them are reset
            ' here.
            Me.Flags.InsertDoubleArc = False

            centerPointSpecified = False
            Point1Specified = False
            Point2Specified = False
            Point3Specified = False
            LastGoodPoint = Nothing

            PolygonBeingInserted = Nothing
        ElseIf Me.Flags.InsertCircle = True Then
            Me.Flags.InsertCircle = False

            centerPointSpecified = False

            PolygonBeingInserted = Nothing

        ElseIf Me.Flags.InsertPolygon = True Then
            Me.Flags.InsertPolygon = False
            PolygonBeingInserted = Nothing


        ElseIf Me.Flags.InsertRectangle = True Then
            Me.Flags.InsertRectangle = False
            PolygonBeingInserted = Nothing

        ElseIf Me.Flags.InsertRectangle2 = True Then
            ' Only the flag is cleared for Rectangle2. PolygonBeingInserted and the point flags
            ' are left as they are.
            Me.Flags.InsertRectangle2 = False


        ElseIf Me.Flags.InsertInscribedPolygon = True Then
            Me.Flags.InsertInscribedPolygon = False
            centerPointSpecified = False
            PolygonBeingInserted = Nothing


        ElseIf Me.Flags.InsertArc = True Then
            Me.Flags.InsertArc = False
            centerPointSpecified = False
            Point1Specified = False
            Point2Specified = False

            LastGoodPoint = Nothing
            PolygonBeingInserted = Nothing

        ElseIf Me.Flags.InsertInvertedArc = True Then
            Me.Flags.InsertInvertedArc = False
            centerPointSpecified = False
            Point1Specified = False

            PolygonBeingInserted = Nothing


        ElseIf Me.Flags.InsertSegmentFromPolyline = True Then
            Me.Flags.InsertSegmentFromPolyline = False
            PolygonBeingInserted = Nothing


        ElseIf Me.Flags.MoveSelectedPols = True Then
            ' Moving works on the figures themselves, and their pre-move state is held in
            ' MovedPolygons_initialState. Cancelling clears the moved list and adds clones of that
            ' saved state back into the figures, so the shapes return to where they were.
            BasePointSpecified = False
            MovePolygonStarted = False
            Me.Flags.MoveSelectedPols = False
            Me.MovedPolygons.Clear()
            'Add the figures that are in the original state copy list (before clearning the list)
            'in the figures list, because I moved the figures from the figures list to the original state copy
            'list
            For Each figure In MovedPolygons_initialState
                ' Each re-added figure is followed by a sort and a full intersection recheck.
                ' After the loop, both reflect every restored figure. If the saved list is empty,
                ' nothing is added or rechecked.
                Me.Section.GeometricData.Figures.Add(CType(figure.Clone(), IFigure))
                SortFigures(Me.Section.GeometricData.Figures)
                IntersectionPoints = IntersectionCheckBetweenPolygons(Me.Section.GeometricData.Figures)
            Next

            'Clear the list of original state
            Me.MovedPolygons_initialState.Clear()
        ElseIf Me.Flags.CopySelectedPols = True Then

            ' Unlike the move branch, nothing is added back to the figures. Only the working copy
            ' list and the base point state are cleared.
            BasePointSpecified = False

            CopyPolygonStarted = False
            Me.Flags.CopySelectedPols = False
            Me.CopiedPolygons.Clear()


        ElseIf Me.Flags.RotateSelectedPols = True Then
            ' Rotate and mirror each discard their working list and the two points that define the
            ' rotation or the mirror axis.
            Me.Flags.RotateSelectedPols = False
            Me.RotatedPolygons.Clear()

            RotationCenterSpecified = False
            RotationPoint1Specified = False

        ElseIf Me.Flags.MirrorSelectedPols = True Then
            Me.Flags.MirrorSelectedPols = False
            Me.MirroredPolygons.Clear()

            MirrorAxisP1Specified = False
            MirrorAxisP2Specified = False


        ElseIf Me.Flags.InsertCustomDimensionLine_Linear = True Then
            ' Linear and radial dimension lines share the same three point flags, so both branches
            ' reset all three.
            Me.Flags.InsertCustomDimensionLine_Linear = False
            FirstPointSpecified_dimLine = False
            SecondPointSpecified_dimLine = False
            ThirdPointSpecified_dimLine = False
        ElseIf Me.Flags.InsertCustomDimensionLine_Radial = True Then
            Me.Flags.InsertCustomDimensionLine_Radial = False
            FirstPointSpecified_dimLine = False
            SecondPointSpecified_dimLine = False
            ThirdPointSpecified_dimLine = False
        ElseIf Me.Flags.InsertLabel = True Then
            Me.Flags.InsertLabel = False
            FirstPointSpecified_label = False

        ElseIf Me.Flags.InsertCircle2 = True Then
            Me.Flags.InsertCircle2 = False
        ElseIf Me.Flags.InsertSingleReinforcementBar = True Then
            Me.Flags.InsertSingleReinforcementBar = False

        ElseIf Me.Flags.InsertReinforcementLine Then
            Me.Flags.InsertReinforcementLine = False
            Point1Specified = False
            Point2Specified = False
            PolygonBeingInserted = Nothing

        ElseIf Me.Flags.InsertReinforcementCircle Then
            Me.Flags.InsertReinforcementCircle = False
            Point1Specified = False
            Point2Specified = False
            PolygonBeingInserted = Nothing

        ElseIf Me.Flags.InsertReinforcementRectangle Then
            Me.Flags.InsertReinforcementRectangle = False
            Point1Specified = False
            Point2Specified = False

            PolygonBeingInserted = Nothing

        End If

        ' Each close block checks the flag, a non-null form and Visible in that order. A form that
        ' was never created or is already hidden is skipped, and each actual close is followed by
        ' its own Refresh.
        If Me.Flags.InsertReinforcementLine = False Then
            If InputFormReinforcementLineForm IsNot Nothing Then
                If InputFormReinforcementLineForm.Visible = True Then
                    InputFormReinforcementLineForm.Close()
                    Me.Refresh()
                End If
            End If
        End If

        If Me.Flags.InsertReinforcementCircle = False Then
            If InputFormReinforcementCircleForm IsNot Nothing Then
                If InputFormReinforcementCircleForm.Visible = True Then
                    InputFormReinforcementCircleForm.Close()
                    Me.Refresh()
                End If
            End If
        End If

        If Me.Flags.InsertReinforcementRectangle = False Then
            If InputFormReinforcementRectangleForm IsNot Nothing Then
                If InputFormReinforcementRectangleForm.Visible = True Then
                    InputFormReinforcementRectangleForm.Close()
                    Me.Refresh()
                End If
            End If
        End If

        If Me.Flags.InsertCircle2 = False Then
            If InputFormCircle2Form IsNot Nothing Then
                If InputFormCircle2Form.Visible = True Then
                    InputFormCircle2Form.Close()
                    Me.Refresh()
                End If
            End If
        End If
        If Me.Flags.InsertSingleReinforcementBar = False Then
            If InputFormSingleReinforcementBarForm IsNot Nothing Then
                If InputFormSingleReinforcementBarForm.Visible = True Then
                    InputFormSingleReinforcementBarForm.Close()
                    Me.Refresh()
                End If
            End If
        End If

        If Me.Flags.InsertInscribedPolygon = False Then
            If InputFormInscribedPolygonForm IsNot Nothing Then
                If InputFormInscribedPolygonForm.Visible = True Then
                    InputFormInscribedPolygonForm.Close()
                    Me.Refresh()
                End If
            End If
        End If

        If Me.Flags.InsertArc = False Then
            If InputFormArcForm IsNot Nothing Then
                If InputFormArcForm.Visible = True Then
                    InputFormArcForm.Close()
                    Me.Refresh()
                End If
            End If
        End If

        If Me.Flags.InsertCircle = False Then
            If InputFormCircleForm IsNot Nothing Then
                If InputFormCircleForm.Visible = True Then
                    InputFormCircleForm.Close()
                    Me.Refresh()
                End If
            End If
        End If

        If Me.Flags.InsertInvertedArc = False Then
            If InputFormInvertedArcForm IsNot Nothing Then
                If InputFormInvertedArcForm.Visible = True Then
                    InputFormInvertedArcForm.Close()
                    Me.Refresh()
                End If
            End If
        End If

        If Me.Flags.InsertDonought = False Then
            If InputFormDonoughtForm IsNot Nothing Then
                If InputFormDonoughtForm.Visible = True Then
                    InputFormDonoughtForm.Close()
                    Me.Refresh()
                End If
            End If
        End If

        If Me.Flags.InsertDoubleArc = False Then
            If InputFormDoubleArcForm IsNot Nothing Then
                If InputFormDoubleArcForm.Visible = True Then
                    InputFormDoubleArcForm.Close()
                    Me.Refresh()
                End If
            End If
        End If

        If Me.Flags.InsertRectangle = False Then
            If InputFormRectangleForm IsNot Nothing Then
                If InputFormRectangleForm.Visible = True Then
                    InputFormRectangleForm.Close()
                    Me.Refresh()
                End If
            End If
        End If

        If Me.Flags.InsertRectangle2 = False Then
            If InputFormRectangle2Form IsNot Nothing Then
                If InputFormRectangle2Form.Visible = True Then
                    InputFormRectangle2Form.Close()
                    Me.Refresh()
                End If
            End If
        End If
        If Me.Flags.InsertPolygon = False Then
            If InputFormPointPolygonForm IsNot Nothing Then
                If InputFormPointPolygonForm.Visible = True Then
                    InputFormPointPolygonForm.Close()
                    Me.Refresh()
                End If
            End If
        End If
        If Me.Flags.InsertSegmentFromPolyline = False Then
            If InputFormSegmentFromPolylineForm IsNot Nothing Then
                If InputFormSegmentFromPolylineForm.Visible = True Then
                    InputFormSegmentFromPolylineForm.Close()
                    Me.Refresh()
                End If
            End If
        End If

        ' The status text is cleared even when no mode flag was set and nothing else changed.
        RaiseEvent ShowUserInfo("")


    End Sub

    ''' <summary>
    ''' Undoes the last input of the running insertion where that mode supports stepping back;
    ''' otherwise it cancels the whole action.
    ''' </summary>
    Public Sub EscapeClickedActionStarted()
        If Me.Flags.InsertPolygon Then
            ' The implicit conversion relies on PolygonBeingInserted holding a PointPolygon
            ' whenever InsertPolygon is set.
            Dim pol As PointPolygon = PolygonBeingInserted
            ' Removes the last clicked point and recomputes the polygon. For example, four points
            ' become three. With one or no points left, the insertion is cancelled instead. The
            ' inner test repeats the outer one.
            If pol.Pts.Count > 1 Then
                If pol.Pts.Count > 1 Then
                    pol.Pts.RemoveAt(pol.Pts.Count - 1)
                    pol.ApplyChanges()

                    Me.Refresh()
                End If
            Else
                CancelAction()
            End If
        ElseIf Me.Flags.InsertRectangle Then
            CancelAction()
        ElseIf Me.Flags.InsertInscribedPolygon Then
            CancelAction()
        ElseIf Me.Flags.InsertCircle Then
            CancelAction()
        ElseIf Me.Flags.InsertArc Then
            ' Arc: the first Escape after point 1 unsets it, and the next Escape cancels the arc.
            If Point1Specified = False Then
                CancelAction()
            Else
                Point1Specified = False

                Me.Refresh()
            End If
        ElseIf Me.Flags.InsertDoubleArc Then
            If Point1Specified = False Then
                CancelAction()
            Else
                ' Double arc steps back from the newest point. If both points are set, the first
                ' Escape clears Point2, the second clears Point1 and the third cancels.
                If Point2Specified Then
                    Point2Specified = False
                ElseIf Point1Specified Then
                    Point1Specified = False
                End If

                Me.Refresh()

            End If
        ElseIf Me.Flags.InsertDonought Then
            ' Donought works like the arc, but it redraws in both branches, including after a
            ' cancel.
            If Point1Specified = False Then
                CancelAction()
            Else
                Point1Specified = False

            End If
            Me.Refresh()
        ElseIf Me.Flags.InsertInvertedArc Then
            CancelAction()

        ElseIf Me.Flags.InsertSegmentFromPolyline Then
            ' Same step-back rule as the point polygon, applied to the polyline segment being
            ' drawn.
            Dim pol As SegmentFromPolyline = PolygonBeingInserted
            If pol.Pts.Count > 1 Then
                If pol.Pts.Count > 1 Then
                    pol.Pts.RemoveAt(pol.Pts.Count - 1)
                    pol.ApplyChanges()

                    Me.Refresh()
                End If
            Else
                CancelAction()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits the figure being drawn only if it is a valid shape. A rejected shape leaves the
    ''' insertion running, so the user can keep editing.
    ''' </summary>
    Private Sub EnterClickedActionStarted()
        If Me.Flags.InsertPolygon Then
            Dim pol As PointPolygon = PolygonBeingInserted

            ' Rejected if its own segments cross or its area is not above ZeroDist squared, which
            ' discards flat shapes made of collinear points. And evaluates both tests every time.
            If pol.GetIntersectionsBetweenSegments(False).Count = 0 And pol.Area > Math.Pow(Geometry.GeometricParameters.ZeroDist, 2) Then

                ' A hole is marked by material index -1. Otherwise the index is found by matching
                ' the NameUI property of each material against the NameUI of the combo box
                ' selection.
                If Me.InputFormPointPolygonForm.CheckBoxHole.Checked Then
                    pol.MaterialIndexProperty = -1
                Else
                    pol.MaterialIndexProperty = Me.Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.MaterialBaseClass)).Item("NameUI"), CType(Me.InputFormPointPolygonForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI)
                End If

                ' After the add, the figures are re-sorted, so the new polygon's place in the list
                ' is set by SortFigures, not by insertion order.
                Me.Section.GeometricData.Figures.Add(pol)

                SortFigures(Me.Section.GeometricData.Figures)
                ' The selected material's name is read even when the hole box is checked, so the
                ' combo box needs a selection for this line to succeed.
                lastMaterialused = CType(Me.InputFormPointPolygonForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI


                PolygonBeingInserted = Nothing

                Me.Flags.InsertPolygon = False

                Me.InputFormPointPolygonForm.Close()
                ' Intersections and snap points are rebuilt after the add, so the new polygon's
                ' vertices and crossings can be snapped to right away.
                IntersectionPoints = IntersectionCheckBetweenPolygons(Me.Section.GeometricData.Figures)

                FillAdditionalSnapPointsAndMidPointsToSnap()

                Me.Refresh()


                RaiseEvent PossibleModelChange()

            End If

        ElseIf Me.Flags.InsertSegmentFromPolyline Then
            Dim pol As SegmentFromPolyline = PolygonBeingInserted

            ' Same acceptance rule as the point polygon, but GetIntersectionsBetweenSegments is
            ' called with its default argument.
            If pol.GetIntersectionsBetweenSegments().Count = 0 And pol.Area > Math.Pow(Geometry.GeometricParameters.ZeroDist, 2) Then

                If Me.InputFormSegmentFromPolylineForm.CheckBoxHole.Checked Then
                    pol.MaterialIndexProperty = -1
                Else
                    pol.MaterialIndexProperty = Me.Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.MaterialBaseClass)).Item("NameUI"), CType(Me.InputFormSegmentFromPolylineForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI)
                End If

                Me.Section.GeometricData.Figures.Add(pol)
                SortFigures(Me.Section.GeometricData.Figures)
                Me.Flags.InsertSegmentFromPolyline = False

                Me.InputFormSegmentFromPolylineForm.Close()
                ' The material name is read from the segment form after Close, which reverses the
                ' order used in the polygon branch.
                lastMaterialused = CType(Me.InputFormSegmentFromPolylineForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI

                PolygonBeingInserted = Nothing

                IntersectionPoints = IntersectionCheckBetweenPolygons(Me.Section.GeometricData.Figures)
                FillAdditionalSnapPointsAndMidPointsToSnap()

                Me.Refresh()


                ' Tells listeners the model may have changed now that the segment is part of the
                ' figures.
                RaiseEvent PossibleModelChange()

            End If

        End If

    End Sub

    Public Sub ShowPropertiesForPolygon(ByVal polygonIndex As Integer)

        ' The index is stored before calling the ToolStripMenuItem19 click handler directly with
        ' new EventArgs, as if that item had been clicked.
        PolygonIndexProperties = polygonIndex
        ToolStripMenuItem19_Click(Me, New EventArgs)


    End Sub

End Class
