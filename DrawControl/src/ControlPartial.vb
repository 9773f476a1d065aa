' Draws reinforcement rectangles with their dimension lines and drives the dialogs that insert or
' edit circles and that set up a single reinforcement bar. A click handler stores the picked point
' in the shared centerPoint object and sets centerPointSpecified. The dialog text boxes are bound
' to that object and to a data object that holds offsets, diameter and similar values, so edits in
' the dialog feed the control and trigger repaints. When the circle dialog closes, its handler
' either writes the values back into the figure being modified or builds a new Circle at the
' center plus the offsets, adds it to the section figures, re-sorts them and reruns the
' intersection checks.
Option Explicit On

Imports GeneralTools
Imports GeometricEntities
Imports System.Windows.Forms
Imports Geometry
Imports NumberFormatter
Imports Parameters
Imports Section
Imports System.ComponentModel

Partial Public Class Control
    Inherits System.Windows.Forms.UserControl

#Region "Fields"

#End Region 'Fields

#Region "Properties"

#Region "Containers"

#End Region 'Containers

#End Region 'Properties

#Region "Methods"

#Region "Drawing"
    ''' <summary>
    ''' Draws the rectangle itself, then, only when it holds circles, its parallel segments and
    ''' optional dimension lines. Items 1 and 2 of ParallelSegment are read as the width and height
    ''' segments, so both indices must exist.
    ''' </summary>
    Private Sub Draw_A_ReinforcementRectangle_With_DimLines(ByVal g As Graphics, ByVal reinfRect As ReinforcementRectangle, ByVal pen As Pen, ByVal Brush As Brush, ByVal drawDimLines As Boolean)
        With reinfRect
            ' Draw Main Figure
            .Draw(g, pen, Brush)

            'Draw dimension lines
            If .Circles.Count > 0 Then
                If drawDimLines Then
                    ' The length is the Euclidean distance between the segment ends; for P1=(0,0)
                    ' and P2=(3,4) it is Sqrt(9+16)=5, and that number becomes the label text.
                    Dim width As Double = Math.Sqrt((.ParallelSegment(1).Seg.P1.x - .ParallelSegment(1).Seg.P2.x) ^ 2 + (.ParallelSegment(1).Seg.P1.y - .ParallelSegment(1).Seg.P2.y) ^ 2)
                    ' The label sits over the line and is offset by 10 pixels converted to world
                    ' units with a negative sign, while the height line below uses the positive
                    ' offset.
                    Dim dimlineX As New DimensionLine(.ParallelSegment(1).Seg.P1.x, .ParallelSegment(1).Seg.P1.y, .ParallelSegment(1).Seg.P2.x, .ParallelSegment(1).Seg.P2.y, Number.ConvertToString(width), Color.Orange, Color.OrangeRed, Color.Orange, Color.OrangeRed, 1.0, New Font("Arial", 9), 3, DimensionLine.DimensionLineType.Linear, DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlignWithDimLine, False, -PixelsToWorldVertical(10), 0.0, 0)
                    dimlineX.Draw(g, 0.0)

                    Dim height As Double = Math.Sqrt((.ParallelSegment(2).Seg.P1.x - .ParallelSegment(2).Seg.P2.x) ^ 2 + (.ParallelSegment(2).Seg.P1.y - .ParallelSegment(2).Seg.P2.y) ^ 2)
                    Dim dimlineY As New DimensionLine(.ParallelSegment(2).Seg.P1.x, .ParallelSegment(2).Seg.P1.y, .ParallelSegment(2).Seg.P2.x, .ParallelSegment(2).Seg.P2.y, Number.ConvertToString(height), Color.Orange, Color.OrangeRed, Color.Orange, Color.OrangeRed, 1.0, New Font("Arial", 9), 3, DimensionLine.DimensionLineType.Linear, DimensionLine.TextPlacement.BelowDimLine, DimensionLine.TextRotation.AlignWithDimLine, False, PixelsToWorldVertical(10), 0.0, 0)
                    dimlineY.Draw(g, 0.0)
                End If

                ' A near-zero width makes GDI+ draw the thinnest line regardless of the world
                ' scaling applied to the Graphics.
                Dim pen2 As New Pen(PenPolygonEdge.Color, 1.0E-20F)

                ' A selected rectangle draws its parallel segments dashed and wider, and an
                ' unselected one draws them dotted.
                If reinfRect.Selected Then
                    pen2.DashStyle = Drawing2D.DashStyle.Dash
                    pen2.Width = 2
                Else
                    pen2.DashStyle = Drawing2D.DashStyle.Dot
                End If

                For Each seg In .ParallelSegment
                    seg.Draw(g, pen2)
                Next 'seg

                ' When the rebar center is offset from the rectangle corners, the outer rectangle
                ' from Point1 and Point2 is drawn and the offset is dimensioned. Min and Max make
                ' the corner order irrelevant: Point1=(5,0) and Point2=(0,3) both give the box
                ' (0,0)-(5,3).
                If drawDimLines AndAlso .OffsetToRebarCenter <> 0 Then
                    'Draw dimension lines for center line
                    Dim seg1 As New SingleSegment(New Segment(New Point(Math.Min(.Point1.x, .Point2.x), Math.Max(.Point1.y, .Point2.y)), New Point(Math.Max(.Point1.x, .Point2.x), Math.Max(.Point1.y, .Point2.y)), Geometry.SegmentType.Straight, Nothing))
                    seg1.Draw(g, pen2)
                    Dim seg2 As New SingleSegment(New Segment(New Point(Math.Min(.Point1.x, .Point2.x), Math.Min(.Point1.y, .Point2.y)), New Point(Math.Max(.Point1.x, .Point2.x), Math.Min(.Point1.y, .Point2.y)), Geometry.SegmentType.Straight, Nothing))
                    seg2.Draw(g, pen2)
                    Dim seg3 As New SingleSegment(New Segment(New Point(Math.Min(.Point1.x, .Point2.x), Math.Min(.Point1.y, .Point2.y)), New Point(Math.Min(.Point1.x, .Point2.x), Math.Max(.Point1.y, .Point2.y)), Geometry.SegmentType.Straight, Nothing))
                    seg3.Draw(g, pen2)
                    Dim seg4 As New SingleSegment(New Segment(New Point(Math.Max(.Point1.x, .Point2.x), Math.Min(.Point1.y, .Point2.y)), New Point(Math.Max(.Point1.x, .Point2.x), Math.Max(.Point1.y, .Point2.y)), Geometry.SegmentType.Straight, Nothing))
                    seg4.Draw(g, pen2)

                    ' Horizontal offset runs from the end of the width segment to the outer right
                    ' edge at the width segment's height; Abs keeps the label positive when
                    ' OffsetToRebarCenter is negative.
                    Dim offsetX As New DimensionLine(.ParallelSegment(1).Seg.P2.x, .ParallelSegment(1).Seg.P1.y, Math.Max(.Point1.x, .Point2.x), .ParallelSegment(1).Seg.P1.y, Number.ConvertToString(Math.Abs(.OffsetToRebarCenter)), Color.Orange, Color.OrangeRed, Color.Orange, Color.OrangeRed, 1.0, New Font("Arial", 9), 3, DimensionLine.DimensionLineType.Linear, DimensionLine.TextPlacement.OverDimLine, DimensionLine.TextRotation.AlignWithDimLine, False, -PixelsToWorldVertical(10), 0.0, 0)
                    offsetX.Draw(g, 0.0)

                    ' Vertical offset runs from the outer bottom edge up to the start of the
                    ' height segment at that segment's x.
                    Dim offsetY As New DimensionLine(.ParallelSegment(2).Seg.P1.x, Math.Min(.Point1.y, .Point2.y), .ParallelSegment(2).Seg.P1.x, .ParallelSegment(2).Seg.P1.y, Number.ConvertToString(Math.Abs(.OffsetToRebarCenter)), Color.Orange, Color.OrangeRed, Color.Orange, Color.OrangeRed, 1.0, New Font("Arial", 9), 3, DimensionLine.DimensionLineType.Linear, DimensionLine.TextPlacement.BelowDimLine, DimensionLine.TextRotation.AlignWithDimLine, False, PixelsToWorldVertical(10), 0.0, 0)
                    offsetY.Draw(g, 0.0)
                End If
            End If
        End With 'reinfRect
    End Sub

#End Region 'Drawing

#Region "Special Figures, Rebars and Arrays of Rebars"

#Region "Circle2"

    ''' <summary>
    ''' When insert circle is activated, the draw control is notified about the center point that 
    ''' has been chosen by the user
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    Private Sub SpecifyCenterPoint_Circle2(ByVal p As Point)
        ' The fields of the existing centerPoint object are written, not a new object assigned,
        ' because the dialog bindings keep a reference to this object and would stop seeing
        ' updates if it were replaced.
        centerPoint.x = p.x
        centerPoint.y = p.y
        centerPointSpecified = True

        ' Snap points are refreshed so the chosen center point can be snapped to while the dialog
        ' stays open.
        Me.FillAdditionalSnapPointsAndMidPointsToSnap()

        RaiseEvent ShowUserInfo("Inserting Circle: Specify offsets, diameter and material")
    End Sub

    ''' <summary>
    ''' Each numeric box shows its value through FormatDoubleValue, and ForceRepaint runs when text
    ''' is parsed back; with OnPropertyChanged the source is updated on every edit, so the preview
    ''' follows typing.
    ''' </summary>
    Private Sub AddInputFormCircle2FormDataBindings()
        Dim dataBinding As Binding

        dataBinding = New Binding("Text", Me.centerPoint, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler dataBinding.Format, AddressOf FormatDoubleValue
        AddHandler dataBinding.Parse, AddressOf ForceRepaint
        InputFormCircle2Form.TextBox5.DataBindings.Add(dataBinding)

        dataBinding = New Binding("Text", Me.centerPoint, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler dataBinding.Format, AddressOf FormatDoubleValue
        AddHandler dataBinding.Parse, AddressOf ForceRepaint
        InputFormCircle2Form.TextBox4.DataBindings.Add(dataBinding)

        ' The diameter binding has no Format or Parse handler, so it uses default formatting and
        ' does not go through ForceRepaint.
        InputFormCircle2Form.TextBox3.DataBindings.Add(New Binding("Text", InputFormCircle2Data, "Diameter", True, DataSourceUpdateMode.OnPropertyChanged))

        dataBinding = New Binding("Text", Me.InputFormCircle2Data, "CenterPointOffsetDx", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler dataBinding.Format, AddressOf FormatDoubleValue
        AddHandler dataBinding.Parse, AddressOf ForceRepaint
        InputFormCircle2Form.TextBox1.DataBindings.Add(dataBinding)

        dataBinding = New Binding("Text", Me.InputFormCircle2Data, "CenterPointOffsetDy", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler dataBinding.Format, AddressOf FormatDoubleValue
        AddHandler dataBinding.Parse, AddressOf ForceRepaint
        InputFormCircle2Form.TextBox2.DataBindings.Add(dataBinding)

        ' The list holds only non-reinforcement materials, and the default selection is the first
        ' concrete material, found by its NameUI in that same list; ConcreteMaterials must
        ' therefore contain at least one item.
        InputFormCircle2Form.ComboBox1.DataSource = Me.Section.ParametersData.Materials.GetMaterialsNonReinforcement
        InputFormCircle2Form.ComboBox1.DisplayMember = "NameUI"
        Dim _selectedMaterial As String = Me.Section.ParametersData.Materials.ConcreteMaterials.Item(0).NameUI
        InputFormCircle2Form.ComboBox1.SelectedIndex = Me.Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), _selectedMaterial)
    End Sub

    ''' <summary>
    ''' Handles both editing an existing circle and inserting a new one; setting e.Cancel keeps the
    ''' dialog open so the user can correct the data.
    ''' </summary>
    Private Sub InputFormCircle2Form_FormClosing(sender As Object, e As FormClosingEventArgs) Handles InputFormCircle2Form.FormClosing
        If ModifyingSpecificFigure Then
            '      Editing an existing figure

            If InputFormCircle2Form.DialogResult = DialogResult.OK Then
                ' In edit mode FigureBeingModified must hold a Circle, or this cast fails.
                Dim _circle As Circle = CType(FigureBeingModified, Circle)

                ' Any entered diameter below the ZeroDist tolerance is rejected, including zero
                ' and negative values.
                If Me.InputFormCircle2Data.Diameter < GeometricParameters.ZeroDist Then
                    MessageBox.Show("Rebar diameter should be greater than zero!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    ' The figure is restored from the initial clone before exiting, so changes
                    ' previewed while the dialog was open are discarded; the material index is
                    ' copied explicitly and the restored figure is put back at
                    ' PolygonIndexProperties in the figure list.
                    e.Cancel = True

                    'Copy the previous situation
                    FigureBeingModified = CType(FigureBeingModified_Initial, Circle).Clone
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                    Section.GeometricData.Figures.Item(PolygonIndexProperties) = FigureBeingModified
                    Exit Sub
                End If

                _circle.Diameter = Me.InputFormCircle2Data.Diameter
                _circle.DrawReinforcementScaled = Me.Parameters.ShowReinforcementsWithScale
                ' The fixed on-screen rebar size in pixels is converted to world units at the
                ' current zoom.
                _circle.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Me.Parameters.UnscaledReinforcementDiameterPixels)

                ' The final center is the stored point plus the offsets; a center of (10,20) with
                ' Dx=2 and Dy=-3 gives (12,17).
                CType(FigureBeingModified, Circle).Center = New Point(centerPoint.x + InputFormCircle2Data.CenterPointOffsetDx, centerPoint.y + InputFormCircle2Data.CenterPointOffsetDy)

                If InputFormCircle2Form.CheckBoxHole.Checked Then
                    ' A material index of -1 marks the circle as a hole instead of a material.
                    FigureBeingModified.MaterialIndexProperty = -1 'Hole
                Else
                    ' The index is looked up by NameUI in the full material list, not in the
                    ' non-reinforcement list that fills the combo box, so it is a position in
                    ' GetAllMaterials.
                    FigureBeingModified.MaterialIndexProperty = Me.Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), DirectCast(InputFormCircle2Form.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                End If

                ' After a change, snap points, figure order and intersection points are recomputed
                ' before listeners are told the model may have changed.
                Me.FillAdditionalSnapPointsAndMidPointsToSnap()
                Me.SortFigures(Section.GeometricData.Figures)
                Me.IntersectionPoints = Me.IntersectionCheckBetweenPolygons(Me.Section.GeometricData.Figures)
                RaiseEvent PossibleModelChange()

                ' The shared center point is zeroed so the next dialog starts from the origin.
                Me.centerPoint.x = 0
                Me.centerPoint.y = 0
                ModifyingSpecificFigure = False
                ' The material name is kept so the next dialog preselects it when it is found in
                ' the list.
                Me.lastMaterialused = CType(InputFormCircle2Form.ComboBox1.SelectedItem, MaterialBaseClass).NameUI

                Me.Refresh()
            ElseIf InputFormCircle2Form.DialogResult = DialogResult.Cancel Then
                'Copy the previous situation
                FigureBeingModified = CType(FigureBeingModified_Initial, Circle).Clone
                FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                Section.GeometricData.Figures.Item(PolygonIndexProperties) = FigureBeingModified

                ModifyingSpecificFigure = False
            End If
        Else
            '      Inserting a new figure

            If InputFormCircle2Form.DialogResult = DialogResult.OK Then
                'Check data
                If InputFormCircle2Data.Diameter < GeometricParameters.ZeroDist Then
                    ' DialogResult is reset to None together with e.Cancel so the dialog stays
                    ' open with the entered values.
                    InputFormCircle2Form.DialogResult = DialogResult.None
                    MessageBox.Show("Rebar diameter should be greater than zero!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    e.Cancel = True
                    Exit Sub
                End If

                ' Without a clicked center point no circle is inserted and the dialog stays open.
                If Not centerPointSpecified Then
                    MessageBox.Show("Center Point should be specified! Please make sure you have clicked on the corresponding small button on the right of the coordinates to use the provided values.", "Rectangle definition", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    e.Cancel = True
                    Exit Sub
                End If

                If Me.Flags.InsertCircle2 And centerPointSpecified Then
                    'Insert reinforcement
                    Dim _centerPoint As New Point(centerPoint.x + InputFormCircle2Data.CenterPointOffsetDx, centerPoint.y + InputFormCircle2Data.CenterPointOffsetDy)
                    ' The circle is created at the offset center and gets the section's units.
                    Dim cir As New Circle(_centerPoint, InputFormCircle2Data.Diameter, Section.Units)
                    cir.specifiedUsing2Points = False

                    If InputFormCircle2Form.CheckBoxHole.Checked Then
                        cir.MaterialIndexProperty = -1 'Hole
                    Else
                        cir.MaterialIndexProperty = Me.Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), DirectCast(InputFormCircle2Form.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                    End If

                    ' The circle is added before the intersection check so that it takes part in
                    ' the check.
                    Me.Section.GeometricData.Figures.Add(cir)

                    'Check for intersections 
                    Dim _intersectionPoints As List(Of Point) = IntersectionCheckBetweenPolygons(Me.Section.GeometricData.Figures)
                    Dim _thereIsIntersection As Boolean = _intersectionPoints.Count > 0

                    PolygonBeingInserted = Nothing
                    Me.SortFigures(Section.GeometricData.Figures)

                    ' An intersecting circle stays in the figure list; only the
                    ' InvalidPolygonInserted event is raised.
                    If _thereIsIntersection Then
                        RaiseEvent InvalidPolygonInserted()
                    End If
                End If

                If Me.Flags.InsertCircle2 And Not centerPointSpecified Then
                    e.Cancel = True
                    Exit Sub
                End If

                Me.FillAdditionalSnapPointsAndMidPointsToSnap()
                Me.IntersectionPoints = IntersectionCheckBetweenPolygons(Me.Section.GeometricData.Figures)
                RaiseEvent PossibleModelChange()

                Me.lastMaterialused = CType(InputFormCircle2Form.ComboBox1.SelectedItem, MaterialBaseClass).NameUI
            End If 'InputFormCircle2Form.DialogResult = Windows.Forms.DialogResult.OK Then

            ' The insert flag and the point flag are cleared for both OK and Cancel, but not on
            ' the paths above that set e.Cancel and exit early.
            Me.Flags.InsertCircle2 = False
            centerPointSpecified = False

            Me.Refresh()
        End If 'ModifyingSpecificFigure
    End Sub

    ''' <summary>
    ''' Any change reported by the circle dialog data repaints the control so the preview follows.
    ''' </summary>
    Private Sub InputFormCircle2Data_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles InputFormCircle2Data.PropertyChanged
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' A new dialog is created each time and shown without blocking, with this control as owner;
    ''' bindings are added after Show, and the last-used material then overrides the default
    ''' concrete selection.
    ''' </summary>
    Private Sub Flags_ShowCircle2Form() Handles Flags.ShowCircle2Form
        InputFormCircle2Form = New Circle2Form

        'Set units 
        InputFormCircle2Form.Locked = Me.Section.modelIsLocked
        InputFormCircle2Form.units = Me.Section.Units
        InputFormCircle2Form.axesConvcention = Me.Section.UserViewOptions.AxesConvention

        InputFormCircle2Form.Show(Me) 'non-modal with parent (prevents from hiding when minimizing)

        'Set data bindings
        AddInputFormCircle2FormDataBindings()

        Dim indexLastUsedMaterial As Integer = Me.Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), Me.lastMaterialused)
        ' FindIndexByProperty yields -1 when the remembered name is not in the list, and the
        ' default selection is kept.
        If indexLastUsedMaterial > -1 Then InputFormCircle2Form.ComboBox1.SelectedIndex = indexLastUsedMaterial
    End Sub

#End Region 'Circle2

#Region "SingleReinforcementBar"

    ''' <summary>
    ''' Works like the circle version: it writes into the bound centerPoint object, sets the flag
    ''' and refreshes snap points.
    ''' </summary>
    Private Sub SpecifyCenterPoint_SingleReinforcementBar(ByVal p As Point)
        centerPoint.x = p.x
        centerPoint.y = p.y
        centerPointSpecified = True

        Me.FillAdditionalSnapPointsAndMidPointsToSnap()

        RaiseEvent ShowUserInfo("Inserting Rebar: Specify offsets, rebar property etc.")
    End Sub

    ''' <summary>
    ''' Binds the bar dialog to the shared center point and to the bar data object in the same way
    ''' as the circle dialog.
    ''' </summary>
    Private Sub AddInputFormSingleReinforcementBarFormDataBindings()
        Dim dataBinding As Binding

        ' The rebar list is assigned before the SelectedItem binding below so that the bound Rebar
        ' value can be found among the combo items.
        InputFormSingleReinforcementBarForm.ComboBox2.DataSource = Me.Section.ParametersData.ReinforcementRebars
        InputFormSingleReinforcementBarForm.ComboBox2.DisplayMember = "Name"

        dataBinding = New Binding("Text", Me.centerPoint, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler dataBinding.Format, AddressOf FormatDoubleValue
        AddHandler dataBinding.Parse, AddressOf ForceRepaint
        InputFormSingleReinforcementBarForm.TextBox5.DataBindings.Add(dataBinding)

        dataBinding = New Binding("Text", Me.centerPoint, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler dataBinding.Format, AddressOf FormatDoubleValue
        AddHandler dataBinding.Parse, AddressOf ForceRepaint
        InputFormSingleReinforcementBarForm.TextBox4.DataBindings.Add(dataBinding)

        InputFormSingleReinforcementBarForm.ComboBox2.DataBindings.Add(New Binding("SelectedItem", Me.InputFormSingleReinforcementBarData, "Rebar", True, DataSourceUpdateMode.OnPropertyChanged))
        ' The check box writes KeepConstantDuringDesign straight into the bar data on every
        ' change.
        InputFormSingleReinforcementBarForm.CheckBox2.DataBindings.Add(New Binding("Checked", Me.InputFormSingleReinforcementBarData, "KeepConstantDuringDesign", True, DataSourceUpdateMode.OnPropertyChanged))

        dataBinding = New Binding("Text", Me.InputFormSingleReinforcementBarData, "CenterPointOffsetDx", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler dataBinding.Format, AddressOf FormatDoubleValue
        AddHandler dataBinding.Parse, AddressOf ForceRepaint
        InputFormSingleReinforcementBarForm.TextBox1.DataBindings.Add(dataBinding)

        dataBinding = New Binding("Text", Me.InputFormSingleReinforcementBarData, "CenterPointOffsetDy", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler dataBinding.Format, AddressOf FormatDoubleValue
        AddHandler dataBinding.Parse, AddressOf ForceRepaint
        InputFormSingleReinforcementBarForm.TextBox2.DataBindings.Add(dataBinding)

        ' GrowFactor uses the same formatting and repaint handlers as the offsets.
        dataBinding = New Binding("Text", Me.InputFormSingleReinforcementBarData, "GrowFactor", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler dataBinding.Format, AddressOf FormatDoubleValue
        AddHandler dataBinding.Parse, AddressOf ForceRepaint
        InputFormSingleReinforcementBarForm.TextBox6.DataBindings.Add(dataBinding)

        ' The material combo lists only reinforcement materials and has no binding, so its
        ' selection is not written into the bar data.
        InputFormSingleReinforcementBarForm.ComboBox1.DataSource = Me.Section.ParametersData.Materials.ReinforcementMaterials
        InputFormSingleReinforcementBarForm.ComboBox1.DisplayMember = "NameUI"
    End Sub

#End Region 'SingleReinforcementBar

#End Region

#End Region 'Methods

End Class
