' Runs the control's side of the floating shape-input forms and its context menus. For
' segment-from-polyline input, Flags_ShowSegmentFromPolylineForm creates an empty
' SegmentFromPolyline in PolygonBeingInserted, opens the form and binds it. Edits to the direction
' radios, thickness or points are pushed into that figure, ApplyChanges runs and the view is
' repainted. On close, OK validates the figure and then either commits an edited figure or adds a
' new one, while Cancel restores the saved initial values or leaves insert mode. The other shape
' forms' "use current point" events pass the control's stored points to the matching Specify
' method, and SetButtonVisibility_InputForms enables each form's point prompts in picking order.
' The menu handlers mostly set Flags modes, zoom, delete, or edit labels and dimension lines in
' Section.GeometricData.
Option Strict On
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Math
Imports GeneralTools
Imports GeometricEntities
Imports Geometry
Imports Parameters
Imports Results
Imports System.Linq
Imports System.ComponentModel
Partial Public Class Control
    Inherits System.Windows.Forms.UserControl

#Region "Form interfaces"

#Region "SegmentFromPlygonPolygon form interfaces"
    ''' <summary>
    ''' Must run after InputFormSegmentFromPolylineForm exists and PolygonBeingInserted holds a
    ''' SegmentFromPolyline, because the first statement casts that figure and binds the grid to its
    ''' Pts. The radio buttons and the thickness box bind to InputFormSegmentFromPolylineData with
    ''' OnPropertyChanged, so each edit reaches the data object at once and raises the
    ''' PropertyChanged handler further down.
    ''' </summary>
    Private Sub AddInputFormSegmentFromPolylineFormDataBindings()
        'DataGRin
        InputFormSegmentFromPolylineForm.DataGridView2.DataSource = DirectCast(PolygonBeingInserted, SegmentFromPolyline).Pts
        ' The headers take the form "<axis name> [<length unit>]", built from the current axes
        ' convention and units. Columns 0 and 1 must already exist, generated from the point type
        ' bound above, or the indexing throws.
        InputFormSegmentFromPolylineForm.DataGridView2.Columns(0).HeaderText = Section.UserViewOptions.AxesConvention.getHorAxisName & " [" & Section.Units.Length_string & "]"
        InputFormSegmentFromPolylineForm.DataGridView2.Columns(1).HeaderText = Section.UserViewOptions.AxesConvention.getVerAxisName & " [" & Section.Units.Length_string & "]"


        'RadioButton1
        InputFormSegmentFromPolylineForm.RadioButton1.DataBindings.Add(New Binding("Checked",
          InputFormSegmentFromPolylineData, "Up", True, DataSourceUpdateMode.OnPropertyChanged))

        'RadioButton2
        InputFormSegmentFromPolylineForm.RadioButton2.DataBindings.Add(New Binding("Checked",
         InputFormSegmentFromPolylineData, "Center", True, DataSourceUpdateMode.OnPropertyChanged))

        'RadioButton3
        InputFormSegmentFromPolylineForm.RadioButton3.DataBindings.Add(New Binding("Checked",
         InputFormSegmentFromPolylineData, "Down", True, DataSourceUpdateMode.OnPropertyChanged))


        'TextBox1
        Dim myBinding As New Binding("Text",
            InputFormSegmentFromPolylineData, "Thickness", True, DataSourceUpdateMode.OnPropertyChanged)
        ' FormatDoubleValue controls how Thickness is shown in the box. The Parse handler ignores
        ' its arguments and only asks for a repaint whenever typed text is pushed back toward
        ' Thickness.
        AddHandler myBinding.Format,
            AddressOf FormatDoubleValue
        AddHandler myBinding.Parse,
            Sub() ForceRepaint()
        InputFormSegmentFromPolylineForm.TextBox1.DataBindings.Add(myBinding)


        'ComboBox1
        InputFormSegmentFromPolylineForm.ComboBox1.DataSource = Section.ParametersData.Materials.GetMaterialsNonReinforcement()
        ' The list shows each material by its NameUI. Only non-reinforcement materials are offered
        ' here.
        InputFormSegmentFromPolylineForm.ComboBox1.DisplayMember = "NameUI"
        ' The default selection is the first concrete material, found by NameUI in the
        ' non-reinforcement list. This requires at least one concrete material, or Item(0) throws.
        ' Flags_ShowSegmentFromPolylineForm may replace this selection with lastMaterialused right
        ' after binding.
        Dim InitialMaterialName As String = Section.ParametersData.Materials.ConcreteMaterials.Item(0).NameUI
        InputFormSegmentFromPolylineForm.ComboBox1.SelectedIndex =
          Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(Of MaterialBaseClass)(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), InitialMaterialName)

    End Sub

    ''' <summary>
    ''' The form's own cancel event ends the action the same way the cancel items in the context
    ''' menus do.
    ''' </summary>
    Private Sub InputFormSegmentFromPolylineForm_cancelAction() Handles InputFormSegmentFromPolylineForm.cancelAction
        CancelAction()
    End Sub

    ''' <summary>
    ''' Validates on OK and cancels the close when a check fails, so the form stays open with
    ''' PolygonBeingInserted intact for correction. An accepted OK either commits the figure under
    ''' modification or adds the new one. A Cancel result undoes the edit or leaves insert mode.
    ''' </summary>
    Private Sub InputFormSegmentFromPolylinePolygonForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles InputFormSegmentFromPolylineForm.FormClosing
        'Accept changes
        Dim MyPolygon As SegmentFromPolyline = DirectCast(PolygonBeingInserted, SegmentFromPolyline)
        ' With no figure in progress there is nothing to accept or undo, so the close is allowed
        ' as is.
        If MyPolygon Is Nothing Then
            e.Cancel = False
            Exit Sub
        End If
        ' The duplicate scan runs first, but its result is only reported after the thickness check
        ' in the chain below.
        If InputFormSegmentFromPolylineForm.DialogResult = DialogResult.OK Then
            'find dublicates
            Dim DublicateExists As Boolean = False
            ' These counters track the list positions of p1 and p2, which the inner test needs to
            ' recognize the first/last pair.
            Dim iPoint = 0
            Dim jPoint = 0
            ' The points are compared pairwise, giving n² comparisons for n points. The scan stops
            ' at the first point that has a second equal point.
            For Each p1 In MyPolygon.Pts
                Dim sum = 0
                jPoint = 0
                For Each p2 In MyPolygon.Pts
                    ' Each point always matches itself once, so a sum above 1 means a second equal
                    ' point. With more than two points, the pair formed by the first and last point
                    ' is excluded, so a closed
                    ' outline may repeat its start at its end. Example: A, B, A gives A a sum of 1
                    ' and passes; A, B, B gives B a sum of 2 and is rejected.
                    If p1.Equals(p2) And Not (MyPolygon.Pts.Count > 2 And ((iPoint = 0 And jPoint = MyPolygon.Pts.Count - 1) Or
                                              (jPoint = 0 And iPoint = MyPolygon.Pts.Count - 1))) Then sum = sum + 1
                    jPoint = jPoint + 1
                Next
                ' A sum of 2 or more means p1 equals some other entry in the list, apart from the
                ' allowed first/last pair.
                If sum > 1 Then
                    DublicateExists = True
                    Exit For
                End If
                If DublicateExists Then Exit For
                iPoint = iPoint + 1
            Next

            ' The checks form an ElseIf chain, so only the first failing rule is reported.
            ' Example: a thickness of 0 together with a repeated point shows only the thickness
            ' message.
            If MyPolygon.Thickness <= 0 Then
                MessageBox.Show("Thickness should be greater than zero, please check!", "Polygon definition",
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Cancelling the close keeps both the form and the preview figure, so the user can
                ' fix the value and press OK again.
                e.Cancel = True
            ElseIf DublicateExists Then
                'a dublicate exist
                MessageBox.Show("Dublicate points have been found, please check!", "Polygon definition",
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
            ElseIf (MyPolygon.Pts.Count < 2) Then
                'at least 2 edges have been specified
                MessageBox.Show("At least 2 edges should be defined!", "Polygon definition",
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Example: a single point passes the duplicate scan with a sum of 1 but is stopped
                ' here. An empty list is stopped here too.
                e.Cancel = True
            ElseIf MyPolygon.GetIntersectionsBetweenSegments().Count > 0 Then
                'overlaping edges
                MessageBox.Show("There are overlapping edges in the defined polygon, please proceed to correction of edge coordinates!",
                    "Overlaping edges", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Any intersection found between the figure's own segments blocks acceptance,
                ' however many are reported.
                e.Cancel = True

            ElseIf ModifyingSpecificFigure Then
                ' The modify branch commits through the figure's ApplyChanges and then sets its
                ' material index from the form.
                DirectCast(FigureBeingModified, SegmentFromPolyline).ApplyChanges()

                'Material index property
                If InputFormSegmentFromPolylineForm.CheckBoxHole.Checked Then
                    FigureBeingModified.MaterialIndexProperty = -1 ' it is a hole
                Else
                    ' This index is looked up in GetAllMaterials, not in the non-reinforcement
                    ' list that fills the combo box. The stored value is therefore a position in
                    ' the full material list, matched by NameUI.
                    FigureBeingModified.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(
                                                                    TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), DirectCast(InputFormSegmentFromPolylineForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                End If

                'Sort figures when finished with modification
                SortFigures(Section.GeometricData.Figures)
                ' Re-sorting can change the figure order, so the intersection points between
                ' polygons are recomputed over the whole sorted list.
                IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)

                ' Setting this to False raises ModifyingFigureStartedorEnded through the property
                ' and keeps the existing backup. Only setting it to True takes a new snapshot.
                ModifyingSpecificFigure = False
                PolygonBeingInserted = Nothing
                ' PossibleModelChange is raised here only for the modify path. The insert path
                ' goes through AddSegmentFromPolylinePolygon.
                RaiseEvent PossibleModelChange()
            Else
                ' A new figure is added only when every check above has passed and no specific
                ' figure is being modified.
                AddSegmentFromPolylinePolygon(MyPolygon)
            End If
            ' update lastMaterialused
            lastMaterialused = DirectCast(InputFormSegmentFromPolylineForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI

            ' This is reached only after an accepted OK. The material name stored just above is
            ' what Flags_ShowSegmentFromPolylineForm reselects the next time the form opens.
            Me.Refresh()
        ElseIf InputFormSegmentFromPolylineForm.DialogResult = DialogResult.Cancel Then
            ' Cancelling an edit copies Pts, Direction, Thickness and MaterialIndexProperty back
            ' from FigureBeingModified_Initial onto the figure being modified.
            If ModifyingSpecificFigure Then
                CType(FigureBeingModified, SegmentFromPolyline).Pts = CType(FigureBeingModified_Initial, SegmentFromPolyline).Pts
                CType(FigureBeingModified, SegmentFromPolyline).Direction = CType(FigureBeingModified_Initial, SegmentFromPolyline).Direction
                CType(FigureBeingModified, SegmentFromPolyline).Thickness = CType(FigureBeingModified_Initial, SegmentFromPolyline).Thickness
                FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                ' ApplyChanges runs after the restore, so the figure's shape is rebuilt from the
                ' restored values rather than the edited ones.
                DirectCast(FigureBeingModified, SegmentFromPolyline).ApplyChanges()
                ModifyingSpecificFigure = False
            Else
                ' Cancelling during insertion only clears the insert flag, so no figure is added.
                Flags.InsertSegmentFromPolyline = False
            End If
            ' Both cancel paths drop the preview figure before repainting.
            PolygonBeingInserted = Nothing
            Me.Refresh()
        Else
            ' Any other dialog result closes the form without touching PolygonBeingInserted, the
            ' flags or the figures.
            e.Cancel = False
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Runs on every property change of the data object, whatever its name. Direction comes from
    ''' the Up and Center flags, with Down as the fallback when neither is set. Example: Up = False
    ''' and Center = False gives Down. Thickness is then copied, the figure rebuilt with
    ''' ApplyChanges and the view repainted.
    ''' </summary>
    Private Sub InputFormSegmentFromPolylineForm_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles InputFormSegmentFromPolylineData.PropertyChanged
        If InputFormSegmentFromPolylineData.Up Then
            DirectCast(PolygonBeingInserted, SegmentFromPolyline).Direction = SegmentFromPolyline.SegmentFromPolylineDirection.Up
        ElseIf InputFormSegmentFromPolylineData.Center Then
            DirectCast(PolygonBeingInserted, SegmentFromPolyline).Direction = SegmentFromPolyline.SegmentFromPolylineDirection.Center
        Else
            DirectCast(PolygonBeingInserted, SegmentFromPolyline).Direction = SegmentFromPolyline.SegmentFromPolylineDirection.Down
        End If
        DirectCast(PolygonBeingInserted, SegmentFromPolyline).Thickness = InputFormSegmentFromPolylineData.Thickness
        DirectCast(PolygonBeingInserted, SegmentFromPolyline).ApplyChanges()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' The form's Changes event reruns the same update as the PropertyChanged handler above, so the
    ''' two bodies must stay in step when either is changed.
    ''' </summary>
    Private Sub InputFormSegmentFromPolylineForm_Changes() Handles InputFormSegmentFromPolylineForm.Changes
        If InputFormSegmentFromPolylineData.Up Then
            DirectCast(PolygonBeingInserted, SegmentFromPolyline).Direction = SegmentFromPolyline.SegmentFromPolylineDirection.Up
        ElseIf InputFormSegmentFromPolylineData.Center Then
            DirectCast(PolygonBeingInserted, SegmentFromPolyline).Direction = SegmentFromPolyline.SegmentFromPolylineDirection.Center
        Else
            DirectCast(PolygonBeingInserted, SegmentFromPolyline).Direction = SegmentFromPolyline.SegmentFromPolylineDirection.Down
        End If
        DirectCast(PolygonBeingInserted, SegmentFromPolyline).Thickness = InputFormSegmentFromPolylineData.Thickness
        DirectCast(PolygonBeingInserted, SegmentFromPolyline).ApplyChanges()
        Me.Refresh()
    End Sub


    ''' <summary>
    ''' Each call starts from an empty point list with Center direction and a brand new form, so
    ''' nothing carries over from a previous polyline except lastMaterialused. The bindings are
    ''' added after Show and after PolygonBeingInserted is set, because the binding method casts
    ''' that figure.
    ''' </summary>
    Private Sub Flags_ShowSegmentFromPolylineForm() Handles Flags.ShowSegmentFromPolylineForm
        'show the input form
        Dim myPoints As BindingList(Of Geometry.Point) = New BindingList(Of Geometry.Point)
        PolygonBeingInserted = New SegmentFromPolyline(myPoints, SegmentFromPolyline.SegmentFromPolylineDirection.Center)

        InputFormSegmentFromPolylineForm = New SegmentFromPolylineForm
        ' Lock state, units and axes convention are copied from Section when the form opens. Later
        ' changes to Section are not pushed to an open form here.
        InputFormSegmentFromPolylineForm.Locked = Section.modelIsLocked
        InputFormSegmentFromPolylineForm.units = Section.Units
        InputFormSegmentFromPolylineForm.axesConvcention = Section.UserViewOptions.AxesConvention
        InputFormSegmentFromPolylineForm.Show(Me)
        AddInputFormSegmentFromPolylineFormDataBindings()

        'Set lastMaterialUsed
        Dim MyIndex As Integer = Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(Of MaterialBaseClass)(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), lastMaterialused)
        ' FindIndexByProperty yields -1 when lastMaterialused is not among the non-reinforcement
        ' materials. In that case the first-concrete default chosen during binding stays selected.
        If MyIndex > -1 Then
            InputFormSegmentFromPolylineForm.ComboBox1.SelectedIndex = MyIndex
        End If
    End Sub


    ''' <summary>
    ''' This cancel item ends the current action through CancelAction, the same as the other cancel
    ''' items.
    ''' </summary>
    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        CancelAction()
    End Sub

    ''' <summary>
    ''' This item only closes its own menu and changes no state.
    ''' </summary>
    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        GeneralContextMenuStrip.Close()
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        GeneralContextMenuStrip2.Close()
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem5.Click
        CancelAction()
    End Sub

    ''' <summary>
    ''' Steps back one picked point for the current arc-type insertion. For a double arc, the latest
    ''' of Point3, Point2 and Point1 is cleared. Example: with center, Point1 and Point2 specified,
    ''' only Point2 is cleared. centerPoint is never cleared here.
    ''' </summary>
    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click
        If Flags.InsertArc Then
            Point1Specified = False
        ElseIf Flags.InsertDoubleArc Then
            If Point3Specified Then
                Point3Specified = False
            ElseIf Point2Specified Then
                Point2Specified = False
            ElseIf Point1Specified Then
                Point1Specified = False
            End If
        ElseIf Flags.InsertDonought Then
            If Point1Specified Then
                Point1Specified = False
            End If
        End If
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' In arc, double-arc or donut mode, the undo item is enabled only when both the center and
    ''' Point1 are specified. In any other mode its Enabled state is left as it was.
    ''' </summary>
    Private Sub GeneralContextMenuStrip2_Opened(ByVal sender As Object, ByVal e As EventArgs) Handles GeneralContextMenuStrip2.Opened
        If Flags.InsertArc Or Flags.InsertDoubleArc Or Flags.InsertDonought Then
            ToolStripMenuItem9.Enabled = centerPointSpecified And Point1Specified
        End If
    End Sub

    ''' <summary>
    ''' ToolStripMenuItem37 is disabled while the model is locked and enabled otherwise.
    ''' </summary>
    Private Sub ContextMenuStrip2_Opened(ByVal sender As Object, ByVal e As EventArgs) Handles ContextMenuStrip2.Opened
        ToolStripMenuItem37.Enabled = Not Section.modelIsLocked
    End Sub

    ''' <summary>
    ''' Each "use current point" handler like this one passes the control's stored Point1, Point2,
    ''' Point3 or centerPoint to the Specify method of that shape. It only does so while the
    ''' matching insert flag is set and ignores the request otherwise.
    ''' </summary>
    Private Sub InputFormRectangleForm_UseCurrentPoint1() Handles InputFormRectangleForm.UseCurrentPoint1
        If Flags.InsertRectangle Then
            SpecifyFirstPoint_Rectangle(Point1)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormRectangleForm_UseCurrentPoint2() Handles InputFormRectangleForm.UseCurrentPoint2
        If Flags.InsertRectangle Then
            SpecifySecondPoint_Rectangle(Point2)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormRectangle2Form_UseCurrentCenterPoint() Handles InputFormRectangle2Form.UseCurrentCenterPoint
        If Flags.InsertRectangle2 Then
            SpecifyCenterPoint_Rectangle2(centerPoint)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormInscribedPolygonForm_UseCurrentCenterPoint() Handles InputFormInscribedPolygonForm.UseCurrentCenterPoint
        If Flags.InsertInscribedPolygon Then
            SpecifyCenter_InscribedPolygon(centerPoint)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormInscribedPolygonForm_UseCurrentPoint1() Handles InputFormInscribedPolygonForm.UseCurrentPoint1
        If Flags.InsertInscribedPolygon Then
            ' The inscribed polygon's second point also needs the side count taken from the form's
            ' data object.
            SpecifyOtherPoint_InscribedPolygon(Point1, InputFormInscribedPolygonData.sidesNr)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormCircleForm_UseCurrentCenterPoint() Handles InputFormCircleForm.UseCurrentCenterPoint
        If Flags.InsertCircle Then
            SpecifyCenter_Circle(centerPoint)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormCircleForm_UseCurrentPoint1() Handles InputFormCircleForm.UseCurrentPoint1
        If Flags.InsertCircle Then
            SpecifyOtherPoint_Circle(Point1)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormInvertedArcForm_UseCurrentCenterPoint() Handles InputFormInvertedArcForm.UseCurrentCenterPoint
        If Flags.InsertInvertedArc Then
            SpecifyCenter_InvertedArc(centerPoint)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormInvertedArcForm_UseCurrentPoint1() Handles InputFormInvertedArcForm.UseCurrentPoint1
        If Flags.InsertInvertedArc Then
            SpecifyPoint1_InvertedArc(Point1)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormArcForm_UseCurrentCenterPoint() Handles InputFormArcForm.UseCurrentCenterPoint
        If Flags.InsertArc Then
            SpecifyCenter_Arc(centerPoint)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormArcForm_UseCurrentPoint1() Handles InputFormArcForm.UseCurrentPoint1
        If Flags.InsertArc Then
            SpecifyPoint1_Arc(Point1)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormArcForm_UseCurrentPoint2() Handles InputFormArcForm.UseCurrentPoint2
        If Flags.InsertArc Then
            SpecifyPoint2_Arc(Point2)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormDonoughtForm_UseCurrentCenterPoint() Handles InputFormDonoughtForm.UseCurrentCenterPoint
        If Flags.InsertDonought Then
            SpecifyCenter_Donought(centerPoint)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormDonoughtForm_UseCurrentPoint1() Handles InputFormDonoughtForm.UseCurrentPoint1
        If Flags.InsertDonought Then
            SpecifyPoint1_Donought(Point1)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormDonoughtForm_UseCurrentPoint2() Handles InputFormDonoughtForm.UseCurrentPoint2
        If Flags.InsertDonought Then
            SpecifyPoint2_Donought(Point2)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormDoubleArcForm_UseCurrentCenterPoint() Handles InputFormDoubleArcForm.UseCurrentCenterPoint
        If Flags.InsertDoubleArc Then
            SpecifyCenter_DoubleArc(centerPoint)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormDoubleArcForm_UseCurrentPoint1() Handles InputFormDoubleArcForm.UseCurrentPoint1
        If Flags.InsertDoubleArc Then
            SpecifyPoint1_DoubleArc(Point1)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormDoubleArcForm_UseCurrentPoint2() Handles InputFormDoubleArcForm.UseCurrentPoint2
        If Flags.InsertDoubleArc Then
            SpecifyPoint2_DoubleArc(Point2)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormDoubleArcForm_UseCurrentPoint3() Handles InputFormDoubleArcForm.UseCurrentPoint3
        If Flags.InsertDoubleArc Then
            SpecifyPoint3_DoubleArc(Point3)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormCircle2Form_UseCurrentCenterPoint() Handles InputFormCircle2Form.UseCurrentCenterPoint
        If Flags.InsertCircle2 Then
            SpecifyCenterPoint_Circle2(centerPoint)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormReinforcementRebarForm_UseCurrentCenterPoint() Handles InputFormSingleReinforcementBarForm.UseCurrentCenterPoint
        If Flags.InsertSingleReinforcementBar Then
            SpecifyCenterPoint_SingleReinforcementBar(centerPoint)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormReinforcementLineForm_UseCurrentPoint1() Handles InputFormReinforcementLineForm.UseCurrentPoint1
        If Flags.InsertReinforcementLine Then
            SpecifyFirstPoint_ReinforcementLine(Point1)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormReinforcementLineForm_UseCurrentPoint2() Handles InputFormReinforcementLineForm.UseCurrentPoint2
        If Flags.InsertReinforcementLine Then
            SpecifySecondPoint_ReinforcementLine(Point2)
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Point1 is used as the circle's center point here, and Point2 as its other point in the next
    ''' handler.
    ''' </summary>
    Private Sub InputFormReinforcementCircleForm_UseCurrentPoint1() Handles InputFormReinforcementCircleForm.UseCurrentPoint1
        If Flags.InsertReinforcementCircle Then
            SpecifyCenterPoint_ReinforcementCircle(Point1)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormReinforcementCircleForm_UseCurrentPoint2() Handles InputFormReinforcementCircleForm.UseCurrentPoint2
        If Flags.InsertReinforcementCircle Then
            SpecifyOtherPoint_ReinforcementCircle(Point2)
            Me.Refresh()
        End If
    End Sub


    Private Sub InputFormReinforcementRectangleForm_UseCurrentPoint1() Handles InputFormReinforcementRectangleForm.UseCurrentPoint1
        If Flags.InsertReinforcementRectangle Then
            SpecifyFirstPoint_ReinforcementRectangle(Point1)
            Me.Refresh()
        End If
    End Sub

    Private Sub InputFormReinforcementRectangleForm_UseCurrentPoint2() Handles InputFormReinforcementRectangleForm.UseCurrentPoint2
        If Flags.InsertReinforcementRectangle Then
            SpecifyOtherPoint_ReinforcementRectangle(Point2)
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Each prompt is enabled only when its point is still missing, its shape's insert flag is set
    ''' and all earlier points are specified. That allows at most one enabled prompt per form.
    ''' Example for an arc: with the center specified and Point1 not, only Point1Label gets True.
    ''' Forms that are Nothing are skipped.
    ''' </summary>
    Private Sub SetButtonVisibility_InputForms()
        If InputFormRectangleForm IsNot Nothing Then
            With InputFormRectangleForm
                .Point1Label(Not Point1Specified And Flags.InsertRectangle)
                .Point2Label(Not Point2Specified And Flags.InsertRectangle And Point1Specified)
            End With
        End If
        If InputFormRectangle2Form IsNot Nothing Then
            With InputFormRectangle2Form
                .CenterPointLabel(Not centerPointSpecified And Flags.InsertRectangle2)
            End With
        End If
        If InputFormInscribedPolygonForm IsNot Nothing Then
            With InputFormInscribedPolygonForm
                .CenterPointLabel(Not centerPointSpecified And Flags.InsertInscribedPolygon)
                .Point1Label(Not Point1Specified And Flags.InsertInscribedPolygon And centerPointSpecified)
            End With
        End If
        If InputFormCircleForm IsNot Nothing Then
            With InputFormCircleForm
                .CenterPointLabel(Not centerPointSpecified And Flags.InsertCircle)
                .Point1Label(Not Point1Specified And Flags.InsertCircle And centerPointSpecified)
            End With
        End If
        If InputFormArcForm IsNot Nothing Then
            With InputFormArcForm
                .CenterPointLabel(Not centerPointSpecified And Flags.InsertArc)
                .Point1Label(Not Point1Specified And Flags.InsertArc And centerPointSpecified)
                .Point2Label(Not Point2Specified And Flags.InsertArc And centerPointSpecified And Point1Specified)
            End With
        End If

        If InputFormDoubleArcForm IsNot Nothing Then
            With InputFormDoubleArcForm
                .CenterPointLabel(Not centerPointSpecified And Flags.InsertDoubleArc)
                .Point1Label(Not Point1Specified And Flags.InsertDoubleArc And centerPointSpecified)
                .Point2Label(Not Point2Specified And Flags.InsertDoubleArc And centerPointSpecified And Point1Specified)
                .Point3Label(Not Point3Specified And Flags.InsertDoubleArc And centerPointSpecified And Point1Specified And Point2Specified)
            End With
        End If
        If InputFormDonoughtForm IsNot Nothing Then
            With InputFormDonoughtForm
                .CenterPointLabel(Not centerPointSpecified And Flags.InsertDonought)
                .Point1Label(Not Point1Specified And Flags.InsertDonought And centerPointSpecified)
                .Point2Label(Not Point2Specified And Flags.InsertDonought And centerPointSpecified And Point1Specified)
            End With
        End If
        If InputFormInvertedArcForm IsNot Nothing Then
            With InputFormInvertedArcForm
                .CenterPointLabel(Not centerPointSpecified And Flags.InsertInvertedArc)
                .Point1Label(Not Point1Specified And Flags.InsertInvertedArc And centerPointSpecified)
            End With
        End If

        If InputFormCircle2Form IsNot Nothing Then
            With InputFormCircle2Form
                .CenterPointLabel(Not centerPointSpecified And Flags.InsertCircle2)
            End With
        End If

        If InputFormSingleReinforcementBarForm IsNot Nothing Then
            With InputFormSingleReinforcementBarForm
                .CenterPointLabel(Not centerPointSpecified And Flags.InsertSingleReinforcementBar)
            End With
        End If
        If InputFormReinforcementLineForm IsNot Nothing Then
            With InputFormReinforcementLineForm
                .Point1Label(Not Point1Specified And Flags.InsertReinforcementLine)
                .Point2Label(Not Point2Specified And Flags.InsertReinforcementLine And Point1Specified)
            End With
        End If
        If InputFormReinforcementCircleForm IsNot Nothing Then
            With InputFormReinforcementCircleForm
                .Point1Label(Not Point1Specified And Flags.InsertReinforcementCircle)
                .Point2Label(Not Point2Specified And Flags.InsertReinforcementCircle And Point1Specified)
            End With
        End If
        If InputFormReinforcementRectangleForm IsNot Nothing Then
            With InputFormReinforcementRectangleForm
                .Point1Label(Not Point1Specified And Flags.InsertReinforcementRectangle)
                .Point2Label(Not Point2Specified And Flags.InsertReinforcementRectangle And Point1Specified)
            End With
        End If
    End Sub
#End Region

#End Region

#Region "Context Menu Events"

    Private Sub ToolStripMenuItem10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem10.Click
        'close context menu
        CancelAction()
    End Sub

    Private Sub ToolStripMenuItem11_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem11.Click
        'close context menu
        GeneralContextMenuStrip3.Close()
    End Sub

    Private Sub ActionContextMenuStrip_Opened(ByVal sender As Object, ByVal e As EventArgs) Handles ActionContextMenuStrip.Opened
        ' Move, copy, rotate, mirror and replicate need at least one selected polygon, plus
        ' canModify and an unlocked model.
        ToolStripMenuItem12.Enabled = (SelectedPolygonIndeces.Count > 0) And Parameters.canModify And Not Section.modelIsLocked
        ToolStripMenuItem13.Enabled = (SelectedPolygonIndeces.Count > 0) And Parameters.canModify And Not Section.modelIsLocked
        RotateToolStripMenuItem.Enabled = (SelectedPolygonIndeces.Count > 0) And Parameters.canModify And Not Section.modelIsLocked
        MirrorToolStripMenuItem.Enabled = (SelectedPolygonIndeces.Count > 0) And Parameters.canModify And Not Section.modelIsLocked
        ToolStripMenuItem27.Enabled = (SelectedPolygonIndeces.Count > 0) And Parameters.canModify And Not Section.modelIsLocked
        ' Delete is also enabled when only labels or dimension lines are selected.
        ToolStripMenuItem21.Enabled = ((SelectedPolygonIndeces.Count > 0) Or (SelectedLabels.Count > 0) Or (SelectedDimensionLines.Count > 0)) And Parameters.canModify And Not Section.modelIsLocked
    End Sub

    Private Sub ToolStripMenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem16.Click
        ' Like the other mode items below, this only sets a flag in Flags and does no geometry
        ' work itself.
        Flags.DrawBoxedSelection = True
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllToolStripMenuItem.Click
        SelectAll()
    End Sub

    Private Sub ClearSelectionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearSelectionToolStripMenuItem.Click
        ClearSelection()
    End Sub

    Private Sub ToolStripMenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem12.Click
        Flags.MoveSelectedPols = True
    End Sub

    Private Sub ToolStripMenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem13.Click
        Flags.CopySelectedPols = True
    End Sub

    Private Sub RotateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RotateToolStripMenuItem.Click
        Flags.RotateSelectedPols = True
    End Sub

    Private Sub MirrorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MirrorToolStripMenuItem.Click
        Flags.MirrorSelectedPols = True
    End Sub

    Private Sub ToolStripMenuItem27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem27.Click
        Flags.ReplicatePolygons = True
    End Sub

    ''' <summary>
    ''' Each zoom and pan handler also serves a second menu item, so both menus act the same way.
    ''' </summary>
    Private Sub ZoomInToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomInToolStripMenuItem.Click, ToolStripMenuItem54.Click
        ZoomIn()
    End Sub

    Private Sub ZoomOutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomOutToolStripMenuItem.Click, ToolStripMenuItem55.Click
        ZoomOut()
    End Sub

    Private Sub ZoomWindowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomWindowToolStripMenuItem.Click, ToolStripMenuItem56.Click
        Flags.ZoomWindow = True
    End Sub

    Private Sub FullZoomToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FullZoomToolStripMenuItem.Click, ToolStripMenuItem57.Click
        FullZoom(True, False)
    End Sub

    Private Sub PanViewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanViewToolStripMenuItem.Click, ToolStripMenuItem58.Click
        Flags.PanView = True
    End Sub

    Private Sub ToolStripMenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem21.Click
        ' Deletion of the current selection goes through DeleteSelected with False.
        DeleteSelected(False)
    End Sub

    Private Sub CloseToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseToolStripMenuItem1.Click
        'close context menu
        ActionContextMenuStrip.Close()
    End Sub

    Private Sub ToolStripMenuItem59_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem59.Click
        'close short context menu
        ShortActionContextMenuStrip.Close()
    End Sub


#Region "Dimension lines Context Menu Events"

    ''' <summary>
    ''' The line is removed at the index held in DimLineIndexProperties. An index outside the list
    ''' throws.
    ''' </summary>
    Private Sub ToolStripMenuItem45_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem45.Click
        'remove dimension line
        Section.GeometricData.DimensionLines.RemoveAt(DimLineIndexProperties)
        RaiseEvent PossibleModelChange()
    End Sub

    ''' <summary>
    ''' Saves the dimension line's current placement, then moves it at once to follow CurrentPoint.
    ''' Flags.ModifyDimLine is set and cleared within this call, while ModifyingDimensionLine stays
    ''' True afterwards.
    ''' </summary>
    Private Sub ToolStripMenuItem38_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem38.Click ' RepositionDimensionLine
        'reposition dimension line
        Flags.ModifyDimLine = True
        RaiseEvent ShowUserInfo("Specify placement of selected dimension line")
        DimensionLineBeingModified = Section.GeometricData.DimensionLines(DimLineIndexProperties)

        ' Radial lines are placed by their end point, saved as separate x and y values. Other
        ' types are placed by extendDistance.
        If DimensionLineBeingModified.Type = GeometricEntities.DimensionLine.DimensionLineType.Radial Then
            'RadialDistance
            previousP2ForRadialDistanceX = DimensionLineBeingModified.Pend_dimLine.x
            previousP2ForRadialDistanceY = DimensionLineBeingModified.Pend_dimLine.y
        Else
            previousExtendDistance = DimensionLineBeingModified.extendDistance
        End If

        If DimensionLineBeingModified.Type = GeometricEntities.DimensionLine.DimensionLineType.Radial Then
            ' The returned end point is copied into a fresh Point before being assigned to
            ' Pend_dimLine.
            Dim newP2 As Geometry.Point = DimensionLineBeingModified.GetNewEndingPointForSpecifiedOtherPoint(New Geometry.Point(CurrentPoint.X, CurrentPoint.Y))
            DimensionLineBeingModified.Pend_dimLine = New Geometry.Point(newP2.x, newP2.y)
        Else
            ' For non-radial lines, the extend distance is derived from CurrentPoint taken as a
            ' third point.
            DimensionLineBeingModified.extendDistance = DimensionLineBeingModified.GetExtendDistanceForThirdPoint(New Geometry.Point(CurrentPoint.X, CurrentPoint.Y))
        End If

        ModifyingDimensionLine = True
        Flags.ModifyDimLine = False
    End Sub
#End Region

#Region "Label Context Menu Events"

    Private Sub ToolStripMenuItem44_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem44.Click
        'remove label
        Section.GeometricData.Labels.RemoveAt(LabelIndexProperties)
        RaiseEvent PossibleModelChange()
    End Sub

    ''' <summary>
    ''' Opens a modal LabelForm in modifying mode on the label at LabelIndexProperties. Only an OK
    ''' result triggers the repaint and PossibleModelChange.
    ''' </summary>
    Private Sub ToolStripMenuItem39_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem39.Click ' ModifyLabel
        LabelBeingModified = Section.GeometricData.Labels(LabelIndexProperties)
        Dim newform As New LabelForm
        newform.Modifying = True
        newform.Label = LabelBeingModified
        Dim someResult As Windows.Forms.DialogResult = newform.ShowDialog(Me)
        If someResult = DialogResult.OK Then
            Me.Refresh()
            RaiseEvent PossibleModelChange()
        End If
    End Sub

    Private Sub ToolStripMenuItem43_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem43.Click
        LabelBeingModified = Section.GeometricData.Labels(LabelIndexProperties)
        ' A clone of the center point is kept as the initial location, so later moves of the label
        ' do not change the saved value.
        InitialLabelLocation_Label = LabelBeingModified.LabelCenterPoint.Clone
        ModifyingLabelLocation_Label = True
    End Sub

    Private Sub ToolStripMenuItem42_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem42.Click
        LabelBeingModified = Section.GeometricData.Labels(LabelIndexProperties)
        ' The arrow point is cloned for the same reason before arrow repositioning starts.
        InitialArrowLocation_Label = LabelBeingModified.ArrowPoint.Clone
        ModifyingArrowLocation_Label = True
    End Sub

#End Region

#Region "Short Context Menu Events"

    'SHORT ACTION CONTEXT MENU
    Private Sub ToolStripMenuItem20_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem20.Click, ToolStripMenuItem36.Click, ToolStripMenuItem40.Click, ToolStripMenuItem41.Click
        'close context menu
        DirectCast(CType(sender, System.Windows.Forms.ToolStripMenuItem).Owner, System.Windows.Forms.ContextMenuStrip).Close()
    End Sub

#End Region

#End Region '----------------------------------------------------------------------

    ''' <summary>
    ''' Setting this to True clears backupFigures and refills it with a clone of every figure in
    ''' Section.GeometricData. Setting it to False leaves the backup as it is.
    ''' ModifyingFigureStartedorEnded is raised on every set, even when the value does not change.
    ''' Example: setting True twice takes the snapshot twice.
    ''' </summary>
    Public Property ModifyingSpecificFigure As Boolean
        Get
            Return _ModifyingSpecificFigure
        End Get
        Set(value As Boolean)
            _ModifyingSpecificFigure = value
            If value Then
                'keep a backup of the figures
                backupFigures.Clear()
                For Each fig As IFigure In Section.GeometricData.Figures
                    ' Each clone is cast back to IFigure, so a figure whose Clone returns another
                    ' type makes this cast throw.
                    backupFigures.Add(DirectCast(fig.Clone(), IFigure))
                Next
            End If
            RaiseEvent ModifyingFigureStartedorEnded()
        End Set
    End Property

End Class
