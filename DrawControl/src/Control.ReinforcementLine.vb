' Handles the reinforcement line input form for the drawing control: it opens the form and
' restores the last reinforcement material, and on closing it validates the entered geometry.
' Valid input is then either applied to an existing figure being modified or used to finish a new
' line being inserted. Both paths then sort the figures list, rebuild snap and intersection points
' and raise model-change events. The paths share control-level state: Point1 and Point2 with their
' Specified flags, FigureBeingModified with its initial copy, PolygonBeingInserted,
' Flags.InsertReinforcementLine and lastMaterialused_reinf. The file also draws a reinforcement
' line with its guide segment and optional dimension lines, records the two points of a
' reinforcement circle, and clamps rebar counts typed as text.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Math
Imports Geometry
Imports Parameters
Imports GeneralTools
Imports GeometricEntities
Imports Section

Partial Public Class Control
    Inherits System.Windows.Forms.UserControl

#Region "Fields"

    ''' <summary>
    ''' One shared font for every dimension label drawn here, created once per type and reused on
    ''' each paint instead of being created and disposed per dimension line.
    ''' </summary>
    Private Shared ReadOnly reinfDimLineFont As New Font("Arial", 9.0F)

#End Region 'Fields
#Region "Events"

    ''' <summary>
    ''' Catches the value of the event FormClosing of the current form
    ''' </summary>    
    Private Sub InputFormReinforcementLineForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles InputFormReinforcementLineForm.FormClosing

        ' Two paths: editing a figure already in Section.GeometricData.Figures at
        ' PolygonIndexProperties, or inserting a new line. In the edit path each failed check
        ' cancels the close and puts a fresh clone of FigureBeingModified_Initial back into the
        ' list, with its material index copied explicitly, so the list shows the original geometry
        ' while the form stays open.
        If ModifyingSpecificFigure Then
            If InputFormReinforcementLineForm.DialogResult = DialogResult.OK Then
                Dim rebLine As ReinforcementLine = CType(FigureBeingModified, ReinforcementLine)
                ' The units are assigned before any check. On failure rebLine is dropped, because
                ' FigureBeingModified is replaced by the restored clone.
                rebLine.Units = Section.Units.Clone()

                ' Point1 and Point2 are the shared points the form edits; their distance is the
                ' full length of the rebar line.
                Dim dist As Double = DistanceBetweenPoints(Point1, Point2)
                If dist < GeometricParameters.ZeroDist Then
                    MessageBox.Show("Starting and ending points are coincident!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    FigureBeingModified = CType(CType(FigureBeingModified_Initial, ReinforcementLine).Clone(), IFigure)
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                    Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                    Exit Sub
                End If
                ' s1Distance and s2Distance are the free lengths at the two ends and must leave
                ' positive room between them. Example: dist 100, s1 40, s2 60 gives 100 >= 100, so
                ' the line is rejected.
                If InputFormReinforcementLineData.s1Distance + InputFormReinforcementLineData.s2Distance >= dist Then
                    MessageBox.Show("Rebar line geometry is invalid!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    FigureBeingModified = CType(CType(FigureBeingModified_Initial, ReinforcementLine).Clone(), IFigure)
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                    Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                    Exit Sub
                End If

                ' The rebar diameter is stored in rebar-diameter units and is converted to length
                ' units so it can be compared with RebarDistance, which is a length. Example: a
                ' diameter of 16 in millimetres becomes 1.6 when lengths are in centimetres.
                Dim rebarDiameter As Double = UnitsConverter.ConvertLength(CType(InputFormReinforcementLineForm.ComboBox2.SelectedItem, ReinforcementRebar).Diameter, Section.Units.RebarDiameter, Section.Units.Length)
                If InputFormReinforcementLineData.RebarDistance < rebarDiameter Then
                    MessageBox.Show("Rebar distance cannot be less than rebar diameter!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    FigureBeingModified = CType(CType(FigureBeingModified_Initial, ReinforcementLine).Clone(), IFigure)
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                    Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                    Exit Sub
                End If
                ' GrowFactor only matters when the line is not kept constant during design, so a
                ' non-positive value is accepted when KeepConstantDuringDesign is set.
                If Not InputFormReinforcementLineData.KeepConstantDuringDesign Then
                    If InputFormReinforcementLineData.GrowFactor <= 0.0 Then
                        MessageBox.Show("Grow factor should be positive!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True
                        FigureBeingModified = CType(CType(FigureBeingModified_Initial, ReinforcementLine).Clone(), IFigure)
                        FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                        Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                        Exit Sub
                    End If
                End If

                'Set Properties of reinforcement line
                rebLine.Rebar = Section.ParametersData.ReinforcementRebars(Section.ParametersData.ReinforcementRebars.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(ReinforcementRebar))("Name"), CType(InputFormReinforcementLineForm.ComboBox2.SelectedItem, ReinforcementRebar).Name))
                ' The unscaled diameter is converted from pixels to world units at the current
                ' zoom, so its world size reflects the view at the moment the form closes.
                rebLine.DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                rebLine.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)
                rebLine.InsertRebarLineOnTop = InputFormReinforcementLineData.InsertRebarLineOnTop
                rebLine.OffsetToRebarCenter = InputFormReinforcementLineData.OffsetToRebarCenter
                rebLine.RebarDistance = InputFormReinforcementLineData.RebarDistance
                rebLine.RebarNr = InputFormReinforcementLineData.RebarNr
                rebLine.RebarNrIsGiven = InputFormReinforcementLineData.RebarNrIsGiven
                rebLine.s1Distance = InputFormReinforcementLineData.s1Distance
                rebLine.s2Distance = InputFormReinforcementLineData.s2Distance
                rebLine.KeepConstantDuringDesign = InputFormReinforcementLineData.KeepConstantDuringDesign
                rebLine.GrowFactor = InputFormReinforcementLineData.GrowFactor
                ' The material is looked up by its NameUI across all materials, not only
                ' reinforcement materials. The resulting index is also given to split circles
                ' below.
                Dim mtIndex As Integer = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(InputFormReinforcementLineForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                rebLine.MaterialIndexProperty = mtIndex
                ' The figure gets clones because Point1 and Point2 are reset to zero in place
                ' further down; sharing those objects would collapse the stored line.
                CType(FigureBeingModified, ReinforcementLine).Point1 = Point1.Clone()
                CType(FigureBeingModified, ReinforcementLine).Point2 = Point2.Clone()

                ' Splitting removes the line at its index before appending its circles, so
                ' PolygonIndexProperties still points at the line when it is removed. Each circle
                ' receives the line's material index.
                If InputFormReinforcementLineData.SplitToSingleCircles Then
                    Section.GeometricData.Figures.RemoveAt(PolygonIndexProperties)
                    For Each c As Circle In rebLine.Circles
                        c.MaterialIndexProperty = mtIndex
                        Section.GeometricData.Figures.Add(c)
                    Next
                End If

                ' The figures list has changed, so after sorting, the snap points and intersection
                ' points derived from it are rebuilt and listeners are told the model may have
                ' changed.
                SortFigures(Section.GeometricData.Figures)

                FillAdditionalSnapPointsAndMidPointsToSnap()

                IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)

                RaiseEvent PossibleModelChange()

                ' The shared points are cleared in place so the next insertion or edit starts from
                ' the origin rather than from this line's points.
                Point1.x = 0.0
                Point1.y = 0.0
                Point2.x = 0.0
                Point2.y = 0.0

                ModifyingSpecificFigure = False

                'save last material used for reinforcement
                lastMaterialused_reinf = CType(InputFormReinforcementLineForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI

                ' Repaints so the modified or split figure shows immediately.
                Refresh()

            ElseIf InputFormReinforcementLineForm.DialogResult = DialogResult.Cancel Then
                ' Cancel discards all edits by putting a clone of the initial figure back at its
                ' index, as the failed checks do, but then ends edit mode.
                FigureBeingModified = CType(CType(FigureBeingModified_Initial, ReinforcementLine).Clone(), IFigure)
                FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified

                ModifyingSpecificFigure = False
            End If
        Else
            ' Insertion path. PolygonBeingInserted is the preview line that was built while the
            ' points were picked.
            If InputFormReinforcementLineForm.DialogResult = DialogResult.OK Then
                If Not (Point1Specified And Point2Specified) Then
                    ' DialogResult is cleared together with e.Cancel so the form stays open
                    ' without an OK result still pending.
                    InputFormReinforcementLineForm.DialogResult = DialogResult.None
                    MessageBox.Show("Starting and ending points of reinforcement line should be specified! Please make sure you have clicked on the corresponding small buttons on the right of the coordinates to use the provided values.", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Exit Sub
                End If

                ' Same length checks as the edit path, but nothing is restored, because nothing
                ' has been added to the figures list yet.
                Dim dist As Double = DistanceBetweenPoints(Point1, Point2)
                If dist < GeometricParameters.ZeroDist Then
                    MessageBox.Show("Starting and ending points are coincident!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Exit Sub
                End If
                If InputFormReinforcementLineData.s1Distance + InputFormReinforcementLineData.s2Distance >= dist Then
                    MessageBox.Show("Rebar line geometry is invalid!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Exit Sub
                End If

                Dim rebarDiameter As Double = UnitsConverter.ConvertLength(CType(InputFormReinforcementLineForm.ComboBox2.SelectedItem, ReinforcementRebar).Diameter, Section.Units.RebarDiameter, Section.Units.Length)
                If InputFormReinforcementLineData.RebarDistance < rebarDiameter Then
                    InputFormReinforcementLineForm.DialogResult = DialogResult.None
                    MessageBox.Show("Rebar distance cannot be less than rebar diameter!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Exit Sub
                End If
                If Not InputFormReinforcementLineData.KeepConstantDuringDesign Then
                    If InputFormReinforcementLineData.GrowFactor <= 0.0 Then
                        InputFormReinforcementLineForm.DialogResult = DialogResult.None
                        MessageBox.Show("Grow factor should be positive!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True
                        Exit Sub
                    End If
                End If

                ' Both points are known here, so the preview line receives the same settings as in
                ' the edit path before it is stored.
                If Flags.InsertReinforcementLine And Point1Specified And Point2Specified Then
                    Dim rebLine As ReinforcementLine = CType(PolygonBeingInserted, ReinforcementLine)
                    rebLine.Units = Section.Units.Clone()
                    rebLine.DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                    rebLine.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)
                    rebLine.InsertRebarLineOnTop = InputFormReinforcementLineData.InsertRebarLineOnTop
                    rebLine.OffsetToRebarCenter = InputFormReinforcementLineData.OffsetToRebarCenter
                    rebLine.RebarDistance = InputFormReinforcementLineData.RebarDistance
                    rebLine.RebarNr = InputFormReinforcementLineData.RebarNr
                    rebLine.RebarNrIsGiven = InputFormReinforcementLineData.RebarNrIsGiven
                    rebLine.s1Distance = InputFormReinforcementLineData.s1Distance
                    rebLine.s2Distance = InputFormReinforcementLineData.s2Distance
                    rebLine.Rebar = Section.ParametersData.ReinforcementRebars(Section.ParametersData.ReinforcementRebars.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(ReinforcementRebar))("Name"), CType(InputFormReinforcementLineForm.ComboBox2.SelectedItem, ReinforcementRebar).Name))
                    rebLine.KeepConstantDuringDesign = InputFormReinforcementLineData.KeepConstantDuringDesign
                    rebLine.GrowFactor = InputFormReinforcementLineData.GrowFactor
                    Dim mtIndex As Integer = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(InputFormReinforcementLineForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                    rebLine.MaterialIndexProperty = mtIndex

                    'Copy the line in the figures collection (as not selected)
                    If InputFormReinforcementLineData.SplitToSingleCircles Then
                        ' When split, only the generated circles enter the figures list and the
                        ' line itself is discarded.
                        For Each c As Circle In rebLine.Circles
                            c.MaterialIndexProperty = mtIndex
                            Section.GeometricData.Figures.Add(c)
                        Next
                    Else
                        ' A clone is stored, because PolygonBeingInserted is set to Nothing right
                        ' after and must not be the object kept in the list.
                        Section.GeometricData.Figures.Add(CType(CType(PolygonBeingInserted, ReinforcementLine).Clone(), IFigure))
                    End If
                    ' Intersections are counted right after the new figures are added. Any
                    ' intersection at all raises InvalidPolygonInserted once the list has been
                    ' sorted.
                    Dim invalidGeometryCreated = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures).Count > 0
                    PolygonBeingInserted = Nothing
                    SortFigures(Section.GeometricData.Figures)
                    If invalidGeometryCreated Then
                        RaiseEvent InvalidPolygonInserted()
                    End If
                End If

                ' Keeps the form open while insertion is still waiting for the end point.
                If Flags.InsertReinforcementLine And Not Point2Specified Then
                    e.Cancel = True
                    Exit Sub
                End If

                ' Rebuilds the derived data for any OK close of the insertion path, whether or not
                ' a line was added above.
                SortFigures(Section.GeometricData.Figures)
                FillAdditionalSnapPointsAndMidPointsToSnap()
                IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                RaiseEvent PossibleModelChange()

                'save last material used for reinforcement
                lastMaterialused_reinf = CType(InputFormReinforcementLineForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI
            End If

            ' Runs for every close that passes the checks above, including Cancel. It ends
            ' insertion mode, clears both point flags and raises reinforcementInserted even when
            ' nothing was added. The early Exit Sub branches skip it, so the picked points survive
            ' while the form stays open.
            Flags.InsertReinforcementLine = False
            Point1Specified = False
            Point2Specified = False
            Refresh()
            RaiseEvent reinforcementInserted()

            '"Insert ReinforcementLine" End

        End If
    End Sub
    ''' <summary>
    ''' Catches the value of the event cancelAction of the current form
    ''' </summary>    
    Private Sub InputFormReinforcementLineForm_cancelAction() Handles InputFormReinforcementLineForm.cancelAction
        ' Forwards the form's cancel request to the control's general CancelAction.
        CancelAction()
    End Sub

    Private Sub InputFormReinforcementLineData_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles InputFormReinforcementLineData.PropertyChanged
        ' Any change to the bound form data repaints the control, so the preview follows the
        ' values as they are typed.
        Refresh()
    End Sub

    Private Sub Flags_Action() Handles Flags.Action
        ' Relays the Flags object's Action event as the control's own Action event.
        RaiseEvent Action()
    End Sub

    Private Sub Flags_ShowReinforcementLineForm() Handles Flags.ShowReinforcementLineForm

        ' A new form is created on each request. It is shown modeless with the control as owner,
        ' and its data bindings are added only after Show.
        InputFormReinforcementLineForm = New ReinforcementLineForm
        InputFormReinforcementLineForm.Locked = Section.modelIsLocked()
        InputFormReinforcementLineForm.units = Section.Units
        InputFormReinforcementLineForm.axesConvcention = Section.UserViewOptions.AxesConvention
        InputFormReinforcementLineForm.Show(Me)

        AddInputFormReinforcementLineFormDataBindings()

        ' The index found in ReinforcementMaterials is used directly as ComboBox1's index, so the
        ' combo's items must be in the same order as that list.
        Dim i As Integer = Section.ParametersData.Materials.ReinforcementMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), lastMaterialused_reinf)
        ' FindIndexByProperty gives -1 when no material has the saved name, and the form's default
        ' selection is then left unchanged.
        If i > -1 Then
            InputFormReinforcementLineForm.ComboBox1.SelectedIndex = i
        End If

    End Sub

#End Region 'Events
#Region "Methods"

    '''<summary>
    ''' Draws a reinforcement line
    ''' </summary>
    Private Sub Draw_A_ReinforcementLine_With_DimLines(ByVal g As Graphics, ByVal reinfLine As ReinforcementLine, ByVal pen As Pen, ByVal Brush As Brush, drawDimLines As Boolean)

        ' Draws the figure itself through its own Draw. When it has circles, it can add dimension
        ' lines for s1, the rebar span and s2, then always draws the guide segment, and with
        ' dimension lines on it also draws the cover offset. The dimension lines are placed along
        ' ParallelSegment.
        With reinfLine

            'Draws circles and rotated textboxes
            .Draw(g, pen, Brush)

            ' With no circles, nothing beyond the figure's own Draw is painted.
            If .Circles.Count > 0 Then
                If drawDimLines Then
                    Dim lineLength As Double = DistanceBetweenPoints(.Point1, .Point2)
                    If .RebarNrIsGiven Then
                        ' With a given number of rebars, the span between the end distances is
                        ' divided into RebarNr - 1 gaps. Example: length 100, s1 10, s2 10,
                        ' RebarNr 5 gives spacing (100 - 10 - 10) / 4 = 20.
                        Dim rebarSpacing As Double = (lineLength - .s1Distance - .s2Distance) / (.RebarNr - 1)

                        ' t below is a fraction of the line length used to interpolate between the
                        ' ends of ParallelSegment. Example: s1 10 on length 100 gives t 0.1, so p1
                        ' = 0.9·P1 + 0.1·P2.
                        Dim numerator As Double = .s1Distance
                        Dim t As Double

                        ' p1 and p2 default to the segment ends, so when s1 or s2 is zero the span
                        ' dimension runs to that end.
                        Dim p1 As Point = .ParallelSegment.Seg.P1.Clone()
                        Dim p2 As Point = .ParallelSegment.Seg.P2.Clone()

                        If .s1Distance <> 0.0 Then
                            'Write s1Distance
                            t = (numerator + 0 * rebarSpacing) / lineLength

                            p1 = New Point((1.0 - t) * .ParallelSegment.Seg.P1.x + t * .ParallelSegment.Seg.P2.x,
                                           (1.0 - t) * .ParallelSegment.Seg.P1.y + t * .ParallelSegment.Seg.P2.y)
                            Dim d As New DimensionLine(
                                .ParallelSegment.Seg.P1.x, .ParallelSegment.Seg.P1.y,
                                p1.x, p1.y,
                                NumberFormatter.Number.ConvertToString(Abs(.s1Distance)),
                                Color.Orange, Color.OrangeRed,
                                Color.Orange, Color.OrangeRed,
                                1.0,
                                reinfDimLineFont,
                                3, DimensionLine.DimensionLineType.Linear,
                                DimensionLine.TextPlacement.OverDimLine,
                                DimensionLine.TextRotation.AlwaysHorizontal,
                                False,
                                PixelsToWorldVertical(10.0F), 0.0, 0)
                            d.Draw(g, 0.0)
                        End If

                        ' Here t = (s1 + (RebarNr - 1)·spacing) / length, which equals (length -
                        ' s2) / length. Example: (10 + 4·20) / 100 = 0.9, the position of the last
                        ' rebar.
                        If .s2Distance <> 0.0 Then
                            'Write s2Distance
                            t = (numerator + (.RebarNr - 1) * rebarSpacing) / lineLength
                            p2 = New Point((1.0 - t) * .ParallelSegment.Seg.P1.x + t * .ParallelSegment.Seg.P2.x,
                                           (1.0 - t) * .ParallelSegment.Seg.P1.y + t * .ParallelSegment.Seg.P2.y)
                            Dim d As New DimensionLine(
                                p2.x, p2.y,
                                .ParallelSegment.Seg.P2.x, .ParallelSegment.Seg.P2.y,
                                NumberFormatter.Number.ConvertToString(Abs(.s2Distance)),
                                Color.Orange, Color.OrangeRed,
                                Color.Orange, Color.OrangeRed,
                                1.0,
                                reinfDimLineFont,
                                3, DimensionLine.DimensionLineType.Linear,
                                DimensionLine.TextPlacement.OverDimLine,
                                DimensionLine.TextRotation.AlwaysHorizontal,
                                False,
                                PixelsToWorldVertical(10.0F), 0.0, 0)
                            d.Draw(g, 0.0)
                        End If

                        ' The span dimension runs from p1 to p2 and is labelled length - s1 - s2;
                        ' in the example above it is labelled 80.
                        If lineLength - .s1Distance - .s2Distance > 0.0 Then
                            Dim d = New DimensionLine(
                                    p1.x, p1.y,
                                    p2.x, p2.y,
                                    NumberFormatter.Number.ConvertToString(Abs(lineLength - .s1Distance - .s2Distance)),
                                    Color.Orange, Color.OrangeRed,
                                    Color.Orange, Color.OrangeRed,
                                    1.0,
                                    reinfDimLineFont,
                                    3, DimensionLine.DimensionLineType.Linear,
                                    DimensionLine.TextPlacement.OverDimLine,
                                    DimensionLine.TextRotation.AlwaysHorizontal,
                                    False,
                                    PixelsToWorldVertical(10.0F), 0.0, 0)
                            d.Draw(g, 0.0)
                        End If
                    Else
                        ' When the count follows from the spacing, the last rebar need not sit at
                        ' length - s2. The s2 and span dimensions therefore end at the last
                        ' circle's center instead of an interpolated point.
                        Dim lastCirclePoint As Point = .Circles(.Circles.Count - 1).Center

                        Dim t As Double

                        Dim p1 As Point = .ParallelSegment.Seg.P1.Clone()

                        ' For s1 the start point is interpolated exactly as in the given-count
                        ' branch.
                        If .s1Distance <> 0.0 Then
                            'Write s1Distance
                            t = (.s1Distance) / lineLength
                            p1 = New Point((1.0 - t) * .ParallelSegment.Seg.P1.x + t * .ParallelSegment.Seg.P2.x,
                                           (1.0 - t) * .ParallelSegment.Seg.P1.y + t * .ParallelSegment.Seg.P2.y)
                            Dim d As New DimensionLine(
                                .ParallelSegment.Seg.P1.x, .ParallelSegment.Seg.P1.y,
                                p1.x, p1.y,
                                NumberFormatter.Number.ConvertToString(Abs(.s1Distance)),
                                Color.Orange, Color.OrangeRed,
                                Color.Orange, Color.OrangeRed,
                                1.0,
                                reinfDimLineFont,
                                3, DimensionLine.DimensionLineType.Linear,
                                DimensionLine.TextPlacement.OverDimLine,
                                DimensionLine.TextRotation.AlwaysHorizontal,
                                False,
                                PixelsToWorldVertical(10.0F), 0.0, 0)
                            d.Draw(g, 0.0)
                        End If

                        ' The s2 dimension is drawn from the last circle's center to the segment
                        ' end, but its label shows s2Distance.
                        If .s2Distance <> 0.0 And lastCirclePoint IsNot Nothing Then
                            'Write s2Distance
                            Dim d As New DimensionLine(
                                lastCirclePoint.x, lastCirclePoint.y,
                                .ParallelSegment.Seg.P2.x, .ParallelSegment.Seg.P2.y,
                                NumberFormatter.Number.ConvertToString(Abs(.s2Distance)),
                                Color.Orange, Color.OrangeRed,
                                Color.Orange, Color.OrangeRed,
                                1.0,
                                reinfDimLineFont,
                                3, DimensionLine.DimensionLineType.Linear,
                                DimensionLine.TextPlacement.OverDimLine,
                                DimensionLine.TextRotation.AlwaysHorizontal,
                                False,
                                PixelsToWorldVertical(10.0F), 0.0, 0)
                            d.Draw(g, 0.0)
                        End If

                        ' The span dimension ends at the last circle's center, and its label is
                        ' still length - s1 - s2.
                        If lineLength - .s1Distance - .s2Distance > 0.0 Then
                            Dim d = New DimensionLine(
                                    p1.x, p1.y,
                                    lastCirclePoint.x, lastCirclePoint.y,
                                    NumberFormatter.Number.ConvertToString(Abs(lineLength - .s1Distance - .s2Distance)),
                                    Color.Orange, Color.OrangeRed,
                                    Color.Orange, Color.OrangeRed,
                                    1.0,
                                    reinfDimLineFont,
                                    3, DimensionLine.DimensionLineType.Linear,
                                    DimensionLine.TextPlacement.OverDimLine,
                                    DimensionLine.TextRotation.AlwaysHorizontal,
                                    False,
                                    PixelsToWorldVertical(10.0F), 0.0, 0)
                            d.Draw(g, 0.0)
                        End If
                    End If


                End If

                ' A near-zero width keeps the guide line as thin as the device allows under any
                ' world scaling. Selected lines get a 2-wide dash instead of a dot.
                Dim dPen = New Pen(PenPolygonEdge.Color, 0.00000000000000000001F)
                If reinfLine.Selected Then
                    dPen.DashStyle = Drawing2D.DashStyle.Dash
                    dPen.Width = 2.0F
                Else
                    dPen.DashStyle = Drawing2D.DashStyle.Dot
                End If

                Dim ps As SingleSegment
                ' The guide segment starts at the first circle's center when s1 is zero and ends
                ' at the last circle's center when s2 is zero. Otherwise it uses the corresponding
                ' end of ParallelSegment, and with both distances non-zero the whole
                ' ParallelSegment is used.
                If .s1Distance = 0 And .s2Distance = 0 Then
                    ps = New SingleSegment(New Segment(.Circles(0).Center, .Circles(.Circles.Count - 1).Center))
                ElseIf .s1Distance = 0 Then
                    ps = New SingleSegment(New Segment(.Circles(0).Center, .ParallelSegment.Seg.P2))
                ElseIf .s2Distance = 0 Then
                    ps = New SingleSegment(New Segment(.ParallelSegment.Seg.P1, .Circles(.Circles.Count - 1).Center))
                Else
                    ps = reinfLine.ParallelSegment
                End If

                ps.Draw(g, dPen)

                If drawDimLines Then

                    ' The cover offset is drawn as a second segment parallel to the guide, on the
                    ' opposite side when the rebar line is inserted on top, and a "c=" dimension
                    ' joins the two.
                    If reinfLine.OffsetToRebarCenter <> 0 Then
                        Dim signedOffset As Double
                        If reinfLine.InsertRebarLineOnTop Then
                            signedOffset = -reinfLine.OffsetToRebarCenter
                        Else
                            signedOffset = reinfLine.OffsetToRebarCenter
                        End If
                        Dim psNew As New SingleSegment(Tools.FindParallelSegmentAtDistance(ps.Seg, signedOffset))
                        psNew.Draw(g, dPen)

                        ' Both points are taken at two thirds of their segments, so the c
                        ' dimension crosses the gap between the parallel segments at the same
                        ' relative position.
                        Dim dimLinePointStart As Point = psNew.Seg.GetPointRelativeToLength(2.0 / 3.0)
                        Dim dimLinePointEnd As Point = ps.Seg.GetPointRelativeToLength(2.0 / 3.0)

                        Dim d As New DimensionLine(
                            dimLinePointStart.x, dimLinePointStart.y,
                            dimLinePointEnd.x, dimLinePointEnd.y,
                            "c=" & NumberFormatter.Number.ConvertToString(Abs(reinfLine.OffsetToRebarCenter)),
                            Color.Orange, Color.OrangeRed,
                            Color.Orange, Color.OrangeRed,
                            1.0,
                            reinfDimLineFont,
                            3, DimensionLine.DimensionLineType.Linear,
                            DimensionLine.TextPlacement.OverDimLine,
                            DimensionLine.TextRotation.AlwaysHorizontal,
                            False,
                            PixelsToWorldVertical(10.0F), 0.0, 0)
                        d.Draw(g, 0.0)
                    End If
                End If
                ' The guide pen is created for each call and disposed here. It is only created
                ' when the line has circles.
                dPen.Dispose()
            End If
        End With

    End Sub

    '''<summary>
    ''' Specifies the other point of a reinforcement circle
    ''' </summary>
    Private Sub SpecifyOtherPoint_ReinforcementCircle(ByVal p As Point)

        ' Sets the end point in place and rebuilds the snap points so the new point can be snapped
        ' to. A new preview circle is then built from both points and the rebar selected in the
        ' circle form.
        Point2.x = p.x
        Point2.y = p.y
        Point2Specified = True
        FillAdditionalSnapPointsAndMidPointsToSnap()

        Dim rebar As ReinforcementRebar = DirectCast(InputFormReinforcementCircleForm.ComboBox2.SelectedItem, ReinforcementRebar)
        PolygonBeingInserted = New ReinforcementCircle(Point1, Point2, rebar, Section.Units)
        ' The material is matched by NameUI across all materials, as for reinforcement lines.
        PolygonBeingInserted.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(InputFormReinforcementCircleForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)

        ' For coincident points the preview keeps its constructor defaults, and no prompt is
        ' raised.
        If Not Point1.Equals(Point2) Then
            With CType(PolygonBeingInserted, ReinforcementCircle)
                .DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                .UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)
                .InsertRebarLineOnTop = InputFormReinforcementCircleData.InsertRebarLineOnTop
                .OffsetToRebarCenter = InputFormReinforcementCircleData.OffsetToRebarCenter
                .RebarNr = InputFormReinforcementCircleData.RebarNr
                RaiseEvent ShowUserInfo("Inserting Reinforcement Line: Specify reinforcement parameters")
            End With
        End If

    End Sub

    '''<summary>
    ''' Specifies the center point of a reinforcement circle
    ''' </summary>
    Private Sub SpecifyCenterPoint_ReinforcementCircle(ByVal p As Point)

        ' Stores the center in the shared Point1 in place and marks it specified. The prompt then
        ' asks for the second point, which SpecifyOtherPoint_ReinforcementCircle handles.
        Point1.x = p.x
        Point1.y = p.y

        Point1Specified = True
        FillAdditionalSnapPointsAndMidPointsToSnap()
        RaiseEvent ShowUserInfo("Inserting Reinforcement Circle: Specify point on circle (you can use the help points defined by the given cover distance)")
    End Sub

    ''' <summary>
    ''' Allows number of rebars to be 0.
    ''' </summary>
    ''' <param name="o"></param>
    ''' <param name="e"></param>
    Private Sub ParseRebarCountAllowZero(o As Object, e As ConvertEventArgs)
        ' Clamps numeric text to the range 0 to 100 by rewriting the value as text; non-numeric
        ' values pass through unchanged. Example: "-3" becomes "0", "250" becomes "100", "7"
        ' stays. CInt rounds only for the range check, so "100.4" rounds to 100 and is kept as
        ' typed, and numeric text beyond the Integer range makes CInt throw.
        If IsNumeric(e.Value) Then
            Dim number As Integer = CInt(e.Value)
            If number < 0 Then
                e.Value = "0"
            ElseIf number > 100 Then
                e.Value = "100"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes sure that number of rebars is not less than 2.
    ''' </summary>
    ''' <param name="o"></param>
    ''' <param name="e"></param>
    Private Sub ParseRebarCount(o As Object, e As ConvertEventArgs)
        ' Same clamping as ParseRebarCountAllowZero, but the lower bound is 2. Example: "1" or "0"
        ' becomes "2" and "150" becomes "100".
        If IsNumeric(e.Value) Then
            Dim number As Integer = CInt(e.Value)
            If number <= 1 Then
                e.Value = "2"
            ElseIf number > 100 Then
                e.Value = "100"
            End If
        End If
    End Sub

#End Region 'Methods

End Class
