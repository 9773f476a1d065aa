' Drives the reinforcement-circle input form of the drawing control and the two point clicks that
' start a reinforcement rectangle. Opening the form creates it, binds its fields to the shared
' Point1, Point2 and InputFormReinforcementCircleData, and preselects the last used material. On
' closing, the input is validated and then committed either to the figure being edited (when
' ModifyingSpecificFigure is set) or as a new figure built from PolygonBeingInserted. After a
' commit, figures are sorted, snap and intersection points are rebuilt and PossibleModelChange is
' raised. The point fields, their Specified flags and the modify flag are shared state, so each
' path resets them once it finishes.
Option Explicit On
Imports System.ComponentModel
Imports GeometricEntities
Imports Geometry.GeometricParameters
Imports GeometricEntities.DimensionLine

Partial Public Class Control
    Inherits System.Windows.Forms.UserControl

#Region "Fields"

    ' used to compare the figure being modified with the previous one in order to know if it makes sense to add a Redo/Undo action to the list

    'inputForm Reinforcement Circle

    'inputForm Reinforcement Rectangle

#End Region

#Region "Methods"

    ''' <summary>
    ''' A new form is created on every request and shown modeless with the control as owner, so its
    ''' FormClosing and cancelAction events come back to the handlers below. Lock state, units and
    ''' axes convention are set before Show so the form opens with them.
    ''' </summary>
    Private Sub Flags_ShowReinforcementCircleForm() Handles Flags.ShowReinforcementCircleForm

        InputFormReinforcementCircleForm = New ReinforcementCircleForm
        InputFormReinforcementCircleForm.Locked = Section.modelIsLocked
        InputFormReinforcementCircleForm.units = Section.Units
        InputFormReinforcementCircleForm.axesConvcention = Section.UserViewOptions.AxesConvention
        InputFormReinforcementCircleForm.Show(Me)

        'ADD DATA BINDINGS
        AddInputFormReinforcementCircleFormDataBindings()

        'Select last material used
        Dim indexLastUsedMaterial As Integer = Section.ParametersData.Materials.ReinforcementMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.MaterialBaseClass))("NameUI"), lastMaterialused_reinf)
        ' The last used reinforcement material is looked up by its display name; a result of -1
        ' means no match, and the combo keeps its default selection. The index is taken in
        ' ReinforcementMaterials, the same list bound as ComboBox1's data source.
        If indexLastUsedMaterial > -1 Then
            InputFormReinforcementCircleForm.ComboBox1.SelectedIndex = indexLastUsedMaterial
        End If

    End Sub

    ''' <summary>
    ''' Every binding uses OnPropertyChanged, so the bound objects update on each edit rather than
    ''' on leaving the field. Changes to InputFormReinforcementCircleData trigger a Refresh through
    ''' its PropertyChanged handler, and the coordinate and numeric fields also go through
    ''' ForceRepaint, which keeps the on-canvas preview in step with typing.
    ''' </summary>
    Private Sub AddInputFormReinforcementCircleFormDataBindings()

        'set data sources
        InputFormReinforcementCircleForm.ComboBox2.DataSource = Section.ParametersData.ReinforcementRebars
        ' Rebars are shown by Name, the same property the closing handler uses to find the chosen
        ' rebar in ReinforcementRebars again.
        InputFormReinforcementCircleForm.ComboBox2.DisplayMember = "Name"

        'InputFormReinforcementCircle
        Dim bindingRebarNr As New Binding("Text", InputFormReinforcementCircleData, "RebarNr", True, DataSourceUpdateMode.OnPropertyChanged)
        ' Rebar count text goes through ParseRebarCount before it reaches RebarNr.
        AddHandler bindingRebarNr.Parse, AddressOf ParseRebarCount
        InputFormReinforcementCircleForm.TextBox3.DataBindings.Add(bindingRebarNr)
        ' The two radio buttons are bound to a pair of opposite properties, so choosing one sets
        ' the data object's flag through whichever property matches.
        InputFormReinforcementCircleForm.RadioButton1.DataBindings.Add(New Binding("Checked", InputFormReinforcementCircleData, "InsertRebarLineOnTop", True, DataSourceUpdateMode.OnPropertyChanged))
        InputFormReinforcementCircleForm.RadioButton2.DataBindings.Add(New Binding("Checked", InputFormReinforcementCircleData, "NotInsertRebarLineOnTop", True, DataSourceUpdateMode.OnPropertyChanged))
        InputFormReinforcementCircleForm.CheckBox1.DataBindings.Add(New Binding("Checked", InputFormReinforcementCircleData, "SplitToSingleCircles", True, DataSourceUpdateMode.OnPropertyChanged))
        InputFormReinforcementCircleForm.CheckBox2.DataBindings.Add(New Binding("Checked", InputFormReinforcementCircleData, "KeepConstantDuringDesign", True, DataSourceUpdateMode.OnPropertyChanged))

        ' Point1 and Point2 are the shared point fields that the canvas clicks also write. These
        ' bindings let typed coordinates and clicked points edit the same objects, and
        ' FormatDoubleValue controls how the numbers appear in the boxes.
        Dim binding1 As New Binding("Text", Point1, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding1.Format, AddressOf FormatDoubleValue
        AddHandler binding1.Parse, AddressOf ForceRepaint
        InputFormReinforcementCircleForm.TextBox10.DataBindings.Add(binding1)

        Dim binding2 As New Binding("Text", Point1, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding2.Format, AddressOf FormatDoubleValue
        AddHandler binding2.Parse, AddressOf ForceRepaint
        InputFormReinforcementCircleForm.TextBox9.DataBindings.Add(binding2)

        Dim binding01 As New Binding("Text", Point2, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding01.Format, AddressOf FormatDoubleValue
        AddHandler binding01.Parse, AddressOf ForceRepaint
        InputFormReinforcementCircleForm.TextBox7.DataBindings.Add(binding01)

        Dim binding02 As New Binding("Text", Point2, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding02.Format, AddressOf FormatDoubleValue
        AddHandler binding02.Parse, AddressOf ForceRepaint
        InputFormReinforcementCircleForm.TextBox8.DataBindings.Add(binding02)

        Dim binding0 As New Binding("Text", InputFormReinforcementCircleData, "OffsetToRebarCenter", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding0.Format, AddressOf FormatDoubleValue
        AddHandler binding0.Parse, AddressOf ForceRepaint
        InputFormReinforcementCircleForm.TextBox5.DataBindings.Add(binding0)

        Dim binding8 As New Binding("Text", InputFormReinforcementCircleData, "GrowFactor", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding8.Format, AddressOf FormatDoubleValue
        AddHandler binding8.Parse, AddressOf ForceRepaint
        InputFormReinforcementCircleForm.TextBox6.DataBindings.Add(binding8)

        ' SelectedItem is bound after ComboBox2 has its data source, so the bound Rebar resolves
        ' to an item of ReinforcementRebars.
        InputFormReinforcementCircleForm.ComboBox2.DataBindings.Add(New Binding("SelectedItem", InputFormReinforcementCircleData, "Rebar", True, DataSourceUpdateMode.OnPropertyChanged))
        ' The material combo lists only reinforcement materials. The closing handler turns the
        ' selection back into an index in the combined material list.
        InputFormReinforcementCircleForm.ComboBox1.DataSource = Section.ParametersData.Materials.ReinforcementMaterials
        InputFormReinforcementCircleForm.ComboBox1.DisplayMember = "NameUI"
    End Sub

    ''' <summary>
    ''' The handler has two modes. In edit mode it writes into the existing figure at
    ''' PolygonIndexProperties. In insert mode it builds on PolygonBeingInserted. Setting e.Cancel
    ''' keeps the form open so the user can correct the input.
    ''' </summary>
    Private Sub InputFormReinforcementCircleForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles InputFormReinforcementCircleForm.FormClosing

        If ModifyingSpecificFigure Then

            If InputFormReinforcementCircleForm.DialogResult = DialogResult.OK Then
                ' CType only casts the reference, so circle and FigureBeingModified are the same
                ' object; every assignment below edits that figure in place.
                Dim circle = CType(FigureBeingModified, ReinforcementCircle)
                circle.Units = Section.Units.Clone

                ' Each failed check in edit mode restores the figure from a clone of
                ' FigureBeingModified_Initial and puts it back into Figures, discarding edits
                ' already pushed through the live bindings, and then keeps the form open.
                If Geometry.Tools.DistanceBetweenPoints(Point1, Point2) < ZeroDist Then
                    MessageBox.Show("Radius cannot be zero!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    FigureBeingModified = CType(FigureBeingModified_Initial, ReinforcementCircle).Clone
                    ' The material index is copied explicitly so the restored figure keeps the
                    ' original material, whatever Clone carries over.
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                    Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                    Exit Sub
                End If

                If InputFormReinforcementCircleData.RebarNr < 2 Then
                    MessageBox.Show("Rebar count should be greater than 2!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    FigureBeingModified = CType(FigureBeingModified_Initial, ReinforcementCircle).Clone
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                    Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                    Exit Sub
                End If

                ' The grow factor only matters when the circle may change during design, so it is
                ' checked only when KeepConstantDuringDesign is off.
                If (Not InputFormReinforcementCircleData.KeepConstantDuringDesign) AndAlso InputFormReinforcementCircleData.GrowFactor <= 0 Then
                    MessageBox.Show("Grow factor should be positive!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    FigureBeingModified = CType(FigureBeingModified_Initial, ReinforcementCircle).Clone
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                    Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                    Exit Sub
                End If

                ' The rebar is looked up again by name so the circle refers to the instance held
                ' in ReinforcementRebars.
                circle.Rebar = Section.ParametersData.ReinforcementRebars(Section.ParametersData.ReinforcementRebars.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.ReinforcementRebar))("Name"), CType(InputFormReinforcementCircleForm.ComboBox2.SelectedItem, Global.Parameters.ReinforcementRebar).Name))
                circle.DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                ' The unscaled diameter is a pixel setting turned into world units at the current
                ' horizontal scale, so it depends on the zoom at the moment of the commit.
                circle.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)
                circle.InsertRebarLineOnTop = InputFormReinforcementCircleData.InsertRebarLineOnTop
                circle.OffsetToRebarCenter = InputFormReinforcementCircleData.OffsetToRebarCenter
                circle.RebarNr = InputFormReinforcementCircleData.RebarNr
                circle.KeepConstantDuringDesign = InputFormReinforcementCircleData.KeepConstantDuringDesign
                circle.GrowFactor = InputFormReinforcementCircleData.GrowFactor
                ' MaterialIndexProperty indexes GetAllMaterials, not the reinforcement-only combo
                ' list, so the selection is matched by NameUI. For example, if two other materials
                ' come before the chosen one in the combined list, combo index 0 becomes material
                ' index 2.
                Dim materialIndex As Integer = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.MaterialBaseClass))("NameUI"), CType(InputFormReinforcementCircleForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI)
                circle.MaterialIndexProperty = materialIndex

                ' The points are cloned because Point1 and Point2 are reset to zero below, and the
                ' figure must not share those objects.
                CType(FigureBeingModified, ReinforcementCircle).PointCenter = Point1.Clone
                CType(FigureBeingModified, ReinforcementCircle).PointOther = Point2.Clone

                ' When splitting, the composite figure is removed and each rebar circle in
                ' circle.Circles is appended on its own with the same material index. The
                ' composite itself is then no longer in the model.
                If InputFormReinforcementCircleData.SplitToSingleCircles Then
                    Section.GeometricData.Figures.RemoveAt(PolygonIndexProperties)
                    For Each circlei In circle.Circles
                        circlei.MaterialIndexProperty = materialIndex
                        Section.GeometricData.Figures.Add(circlei)
                    Next
                End If

                ' This is the rebuild order after any commit: sort the figures, refresh the snap
                ' points, recompute the overlaps, then notify listeners.
                SortFigures(Section.GeometricData.Figures)
                FillAdditionalSnapPointsAndMidPointsToSnap()
                IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                RaiseEvent PossibleModelChange()
                Point1.x = 0
                Point1.y = 0
                Point2.x = 0
                Point2.y = 0
                ModifyingSpecificFigure = False
                ' The material is remembered by display name so the next form opens with it
                ' preselected.
                lastMaterialused_reinf = CType(InputFormReinforcementCircleForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI
                Refresh()

            ElseIf InputFormReinforcementCircleForm.DialogResult = DialogResult.Cancel Then
                ' Cancel in edit mode restores the figure saved at the start of editing. Any other
                ' dialog result leaves the figure and ModifyingSpecificFigure unchanged.
                FigureBeingModified = CType(FigureBeingModified_Initial, ReinforcementCircle).Clone
                FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                ModifyingSpecificFigure = False

            End If
        Else
            ' Insert mode requires both points to have been confirmed through the form's point
            ' buttons or the canvas. The checks below mirror the edit-mode rules, but have no
            ' figure to restore.
            If InputFormReinforcementCircleForm.DialogResult = DialogResult.OK Then

                'Geometrical check
                If Not (Point1Specified And Point2Specified) Then
                    ' Clearing DialogResult before cancelling lets the form stay open without an
                    ' OK result being recorded.
                    InputFormReinforcementCircleForm.DialogResult = Nothing
                    MessageBox.Show("2 Points should be specified in order to define the reinforcement circle! Please make sure you have clicked on the corresponding small buttons on the right of the coordinates to use the provided values.", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Exit Sub
                End If

                If Geometry.Tools.DistanceBetweenPoints(Point1, Point2) < ZeroDist Then
                    InputFormReinforcementCircleForm.DialogResult = Nothing
                    MessageBox.Show("Radius cannot be zero!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Exit Sub
                End If

                If InputFormReinforcementCircleData.RebarNr < 2 Then
                    InputFormReinforcementCircleForm.DialogResult = Nothing
                    MessageBox.Show("Rebar count should be greater than 2!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Exit Sub
                End If

                If (Not InputFormReinforcementCircleData.KeepConstantDuringDesign) AndAlso InputFormReinforcementCircleData.GrowFactor <= 0 Then
                    InputFormReinforcementCircleForm.DialogResult = Nothing
                    MessageBox.Show("Grow factor should be positive!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Exit Sub
                End If

                ' PolygonBeingInserted must hold a ReinforcementCircle when the insert flag is
                ' set, otherwise the cast fails. Its properties are filled from the form data, as
                ' in edit mode.
                If Flags.InsertReinforcementCircle And Point1Specified And Point2Specified Then
                    'insert Reinforcement Circle
                    Dim circle = CType(PolygonBeingInserted, ReinforcementCircle)
                    circle.Units = Section.Units.Clone
                    circle.DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                    circle.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)
                    circle.InsertRebarLineOnTop = InputFormReinforcementCircleData.InsertRebarLineOnTop
                    circle.OffsetToRebarCenter = InputFormReinforcementCircleData.OffsetToRebarCenter
                    circle.RebarNr = InputFormReinforcementCircleData.RebarNr
                    circle.Rebar = Section.ParametersData.ReinforcementRebars(Section.ParametersData.ReinforcementRebars.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.ReinforcementRebar))("Name"), CType(InputFormReinforcementCircleForm.ComboBox2.SelectedItem, Global.Parameters.ReinforcementRebar).Name))
                    circle.KeepConstantDuringDesign = InputFormReinforcementCircleData.KeepConstantDuringDesign
                    circle.GrowFactor = InputFormReinforcementCircleData.GrowFactor
                    Dim materialIndex As Integer = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.MaterialBaseClass))("NameUI"), CType(InputFormReinforcementCircleForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI)
                    circle.MaterialIndexProperty = materialIndex

                    If InputFormReinforcementCircleData.SplitToSingleCircles Then
                        For Each circlei In circle.Circles
                            circlei.MaterialIndexProperty = materialIndex
                            Section.GeometricData.Figures.Add(circlei)
                        Next
                    Else
                        ' A clone is added because PolygonBeingInserted is cleared just below and
                        ' stays the preview object until then.
                        Section.GeometricData.Figures.Add(CType(PolygonBeingInserted, ReinforcementCircle).Clone)
                    End If

                    ' Overlaps do not block insertion. The figures are still added, and
                    ' InvalidPolygonInserted only warns the user.
                    Dim overlapPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                    Dim intersect As Boolean = (overlapPoints.Count > 0)

                    PolygonBeingInserted = Nothing
                    SortFigures(Section.GeometricData.Figures)

                    If intersect Then
                        'user notice
                        RaiseEvent InvalidPolygonInserted()
                    End If
                End If

                ' Without a second point the form stays open. Otherwise the same sort, snap,
                ' intersection and notify sequence as in edit mode runs.
                If Flags.InsertReinforcementCircle And (Not Point2Specified) Then
                    e.Cancel = True
                    Exit Sub
                Else
                    SortFigures(Section.GeometricData.Figures)
                    FillAdditionalSnapPointsAndMidPointsToSnap()

                    IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                    RaiseEvent PossibleModelChange()
                    lastMaterialused_reinf = CType(InputFormReinforcementCircleForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI
                End If
            Else
                ' Any non-OK close in insert mode clears the status message.
                RaiseEvent ShowUserInfo("")
            End If
            ' Each insert-mode close that gets this far resets the insert flag and both point
            ' flags, so the next insertion starts from the first click.
            Flags.InsertReinforcementCircle = False
            Point1Specified = False
            Point2Specified = False
            Refresh()
            RaiseEvent reinforcementInserted()

        End If
    End Sub

    ''' <summary>
    ''' The form's cancel request is forwarded to the control's general CancelAction.
    ''' </summary>
    Private Sub InputFormReinforcementCircleForm_cancelAction() Handles InputFormReinforcementCircleForm.cancelAction
        Me.CancelAction()
    End Sub

    ''' <summary>
    ''' Every change to the bound form data redraws the canvas, which drives the live preview.
    ''' </summary>
    Private Sub InputFormReinforcementCircleData_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles InputFormReinforcementCircleData.PropertyChanged
        Refresh()
    End Sub

    ''' <summary>
    ''' Draws the circle through its own Draw method. When there are rebars, it adds the dashed or
    ''' dotted rebar line and, if drawDimLines is set, dimension lines for the radius and the
    ''' offset.
    ''' </summary>
    Private Sub Draw_A_ReinforcementCircle_With_DimLines(g As Graphics, reinfCircle As ReinforcementCircle, pen As Pen, brush As Brush, drawDimLines As Boolean)

        With reinfCircle

            .Draw(g, pen, brush)

            Dim cDimLine As Circle = Nothing
            If .Circles.Count > 0 Then
                If drawDimLines Then
                    ' draw dim line of the radius, and of the offset from the center
                    Dim angle = 360 / .RebarNr
                    Dim cFirst As Circle = CType(.Circles(0).Clone, Circle)
                    cFirst.Rotate(.PointCenter, angle / 2)
                    ' cDimLine is a helper circle at PointOther, turned back by half a step. Only
                    ' its center is used, as the end point of the offset dimension line.
                    cDimLine = New Circle(.PointOther, .Rebar.Diameter, .Units)
                    cDimLine.Rotate(.PointCenter, -angle / 2)
                    ' The radius dimension runs from the center to the rotated first rebar center
                    ' and is labelled with the radius of the rebar line (ParallelSegment), not of
                    ' the outer circle.
                    Dim dimlineRadius As New GeometricEntities.DimensionLine(.PointCenter.x, .PointCenter.y, cFirst.Center.x, cFirst.Center.y, NumberFormatter.Number.ConvertToString(.ParallelSegment.Seg.Radius), Color.Orange, Color.OrangeRed, Color.Orange, Color.OrangeRed, 1, New Font("Arial", 9), 3, DimensionLineType.Linear, TextPlacement.OverDimLine, TextRotation.AlignWithDimLine, False, PixelsToWorldVertical(10), 0, 0)
                    dimlineRadius.Draw(g, 0)
                End If

                'draw parallel line with pen pattern
                Dim penParallelSegment As New Pen(PenPolygonEdge.Color, 0.00000000000000000001)
                ' A selected circle gets a dashed line of width 2; otherwise the rebar line is
                ' dotted at the near-zero width set above.
                If reinfCircle.Selected Then
                    penParallelSegment.DashStyle = Drawing2D.DashStyle.Dash
                    penParallelSegment.Width = 2
                Else
                    penParallelSegment.DashStyle = Drawing2D.DashStyle.Dot
                End If
                .ParallelSegment.Draw(g, penParallelSegment)

                ' The offset dimension needs cDimLine, which is set only when drawDimLines is
                ' true, so both conditions must hold. With a zero offset, the rebar line and the
                ' outer circle coincide and nothing more is drawn.
                If drawDimLines AndAlso .OffsetToRebarCenter <> 0 Then
                    ' draw an arrow to show the parallel line
                    Dim arrow = New Geometry.Segment(.PointOther, .PointOther, Geometry.SegmentType.Straight, .PointCenter)
                    Dim sSegment = New SingleSegment(arrow)
                    sSegment.Draw(g, penParallelSegment)

                    'draw dim line for the offset
                    Dim dist As Double
                    ' The label gives back the outer circle radius from the rebar line radius. For
                    ' example, a rebar line radius of 95 with an offset of 5 shows 100 when rebars
                    ' are on top, and a radius of 105 with an offset of 5 shows 100 when they are
                    ' not.
                    If .InsertRebarLineOnTop Then
                        dist = .ParallelSegment.Seg.Radius - .OffsetToRebarCenter
                    Else
                        dist = .ParallelSegment.Seg.Radius + .OffsetToRebarCenter
                    End If

                    Dim dimlineOffset As New GeometricEntities.DimensionLine(.PointCenter.x, .PointCenter.y, cDimLine.Center.x, cDimLine.Center.y, NumberFormatter.Number.ConvertToString(dist), Color.Orange, Color.OrangeRed, Color.Orange, Color.OrangeRed, 1, New Font("Arial", 9), 3, DimensionLineType.Linear, TextPlacement.OverDimLine, TextRotation.AlignWithDimLine, False, PixelsToWorldVertical(10), 0, 0)
                    dimlineOffset.Draw(g, 0)
                End If

            End If
        End With

    End Sub

    ''' <summary>
    ''' First click of a reinforcement rectangle: stores the point, marks it as given and refreshes
    ''' the snap points so help points based on it can be used for the second click.
    ''' </summary>
    Private Sub SpecifyFirstPoint_ReinforcementRectangle(p As Geometry.Point)

        Point1.x = p.x
        Point1.y = p.y
        Point1Specified = True
        FillAdditionalSnapPointsAndMidPointsToSnap()
        RaiseEvent ShowUserInfo("Inserting Reinforcement Rectangle: Specify opposite point (you can use the help points defined by the given cover distance)")
        Exit Sub

    End Sub

    ''' <summary>
    ''' Second click: stores the opposite corner and creates the preview rectangle from the rebar
    ''' and material chosen in the rectangle form, so that form must be open with items selected.
    ''' </summary>
    Private Sub SpecifyOtherPoint_ReinforcementRectangle(p As Geometry.Point)

        Point2.x = p.x
        Point2.y = p.y
        Point2Specified = True
        FillAdditionalSnapPointsAndMidPointsToSnap()

        'create PolygonBeingInserted according to the selected input type
        Dim selectedReinforcementRebarType As Global.Parameters.ReinforcementRebar = CType(InputFormReinforcementRectangleForm.ComboBox2.SelectedItem, Global.Parameters.ReinforcementRebar)
        PolygonBeingInserted = New ReinforcementRectangle(Point1, Point2, selectedReinforcementRebarType, Section.Units)
        PolygonBeingInserted.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.MaterialBaseClass))("NameUI"), CType(InputFormReinforcementRectangleForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI)

        ' update the data in dataform
        If Not Point1.Equals(Point2) Then
            ' Form parameters are copied and the user is prompted only when the two corners
            ' differ. For coinciding points the rectangle keeps only the values passed to its
            ' constructor and the material index.
            With CType(PolygonBeingInserted, ReinforcementRectangle)
                .DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                .UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)
                .InsertRebarLineOnTop = InputFormReinforcementRectangleData.InsertRebarLineOnTop
                .OffsetToRebarCenter = InputFormReinforcementRectangleData.OffsetToRebarCenter
                .RebarNrHorizontal = InputFormReinforcementRectangleData.RebarNrHorizontal
                .RebarNrVertical = InputFormReinforcementRectangleData.RebarNrVertical
            End With

            'user notice
            RaiseEvent ShowUserInfo("Inserting Reinforcement Rectangle: Specify reinforcement parameters")
        End If

    End Sub

#End Region

End Class
