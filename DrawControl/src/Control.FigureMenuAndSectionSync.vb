' Handles the figure context-menu commands and keeps the drawing control in step with the
' section's view options and units. Each menu handler first marks the figure at
' PolygonIndexProperties as selected and raises SelectionChanged, then either sets a mode flag on
' Flags or deletes the selection at once. When Flags raises ShowReplicatePolygonsForm, a dialog
' receives the section's figures and selected indices, and on OK the drawing aids are rebuilt.
' View-option changes are copied into control fields, pens and every reinforcement, label and
' dimension entity, and unit changes convert the view lengths stored in VO from the old units to
' the new ones.
#Region "Imports"

Imports System.ComponentModel
Imports System.Math

#End Region ' Imports

Partial Public Class Control
    Inherits UserControl

#Region "Variables"

#Region "Public Graphics Definitions"

    'Labels & Dimension lines

#End Region 'Public Graphics Definitions

#End Region ' Variables

#Region "Events"

#End Region ' Events

        ''' <summary>
        ''' Handles two menu items. The figure at PolygonIndexProperties is selected before the
        ''' count check, and -1 means no figure, so that part is skipped. Move mode is set only when
        ''' SelectedPolygonIndeces is not empty; otherwise the click has no effect beyond the
        ''' possible SelectionChanged event.
        ''' </summary>
        Private Sub ToolStripMenuItem22_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem22.Click, ToolStripMenuItem30.Click
            If PolygonIndexProperties > -1 Then
                Section.GeometricData.Figures(PolygonIndexProperties).Selected = True
                RaiseEvent SelectionChanged()
            End If
            If SelectedPolygonIndeces.Count > 0 Then Flags.MoveSelectedPols = True
        End Sub

        ''' <summary>
        ''' Follows the move handler's steps, but sets copy mode on Flags when the selection is not
        ''' empty.
        ''' </summary>
        Private Sub ToolStripMenuItem23_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem23.Click, ToolStripMenuItem31.Click
            If PolygonIndexProperties > -1 Then
                Section.GeometricData.Figures(PolygonIndexProperties).Selected = True
                RaiseEvent SelectionChanged()
            End If
            If SelectedPolygonIndeces.Count > 0 Then Flags.CopySelectedPols = True
        End Sub

        ''' <summary>
        ''' Follows the same steps and sets rotate mode. The rotation itself runs elsewhere, driven
        ''' by the flag.
        ''' </summary>
        Private Sub ToolStripMenuItem25_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem25.Click, ToolStripMenuItem32.Click
            If PolygonIndexProperties > -1 Then
                Section.GeometricData.Figures(PolygonIndexProperties).Selected = True
                RaiseEvent SelectionChanged()
            End If
            If SelectedPolygonIndeces.Count > 0 Then Flags.RotateSelectedPols = True
        End Sub

        ''' <summary>
        ''' Follows the same steps and sets mirror mode for the selected polygons.
        ''' </summary>
        Private Sub ToolStripMenuItem26_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem26.Click, ToolStripMenuItem33.Click
            If PolygonIndexProperties > -1 Then
                Section.GeometricData.Figures(PolygonIndexProperties).Selected = True
                RaiseEvent SelectionChanged()
            End If
            If SelectedPolygonIndeces.Count > 0 Then Flags.MirrorSelectedPols = True
        End Sub

        ''' <summary>
        ''' Sets ReplicatePolygons on Flags when the selection is not empty. The flag is cleared
        ''' again at the end of Flags_ShowReplicatePolygonsForm.
        ''' </summary>
        Private Sub ToolStripMenuItem28_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem28.Click, ToolStripMenuItem34.Click
            If PolygonIndexProperties > -1 Then
                Section.GeometricData.Figures(PolygonIndexProperties).Selected = True
                RaiseEvent SelectionChanged()
            End If
            If SelectedPolygonIndeces.Count > 0 Then
                Flags.ReplicatePolygons = True
            End If
        End Sub

        ''' <summary>
        ''' Unlike the other menu handlers, this one sets no mode and deletes the selected figures
        ''' at once through DeleteSelected.
        ''' </summary>
        Private Sub ToolStripMenuItem24_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem24.Click, ToolStripMenuItem35.Click
            If PolygonIndexProperties > -1 Then
                Section.GeometricData.Figures(PolygonIndexProperties).Selected = True
                RaiseEvent SelectionChanged()
            End If
            If SelectedPolygonIndeces.Count > 0 Then
                DeleteSelected(False)
            End If
        End Sub


        ''' <summary>
        ''' Gives the dialog the section's figure list, the selected indices, the units and the axes
        ''' convention. On OK it rebuilds everything that depends on the figure list.
        ''' ReplicatePolygons is reset after both OK and cancel, so the mode never stays active once
        ''' the dialog closes.
        ''' </summary>
        Private Sub Flags_ShowReplicatePolygonsForm() Handles Flags.ShowReplicatePolygonsForm
            replForm.Figures = Section.GeometricData.Figures
            replForm.FigureIndecesToReplicate = SelectedPolygonIndeces
            replForm.units = Section.Units
            replForm.axesConvcention = Section.UserViewOptions.AxesConvention
            If replForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The selection is cleared before SortFigures reorders the list, so no selection
                ' is left pointing at positions the sort may change.
                ClearSelection()
                SortFigures(Section.GeometricData.Figures)
                FillAdditionalSnapPointsAndMidPointsToSnap()
                Me.Refresh()
                ' Intersection points are recomputed after the repaint from the sorted list.
                ' PossibleModelChange is raised last, so listeners see the finished state.
                IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                RaiseEvent PossibleModelChange()
            End If
            Flags.ReplicatePolygons = False
        End Sub


        ''' <summary>
        ''' Replaces the reinforcement group at PolygonIndexProperties with its individual circles.
        ''' Each circle first takes the group's material index so it keeps the group's material, and
        ''' is then appended to the end of the figure list.
        ''' </summary>
        Private Sub ToolStripMenuItem37_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem37.Click
            Dim fig As GeometricEntities.IFigure = Section.GeometricData.Figures(PolygonIndexProperties)
            If TypeOf fig Is GeometricEntities.ReinforcementLine Then
                For Each circle As GeometricEntities.Circle In DirectCast(fig, GeometricEntities.ReinforcementLine).Circles
                    circle.MaterialIndexProperty = fig.MaterialIndexProperty
                    Section.GeometricData.Figures.Add(circle)
                Next
            ElseIf TypeOf fig Is GeometricEntities.ReinforcementCircle Then
                For Each circle As GeometricEntities.Circle In DirectCast(fig, GeometricEntities.ReinforcementCircle).Circles
                    circle.MaterialIndexProperty = fig.MaterialIndexProperty
                    Section.GeometricData.Figures.Add(circle)
                Next
            ElseIf TypeOf fig Is GeometricEntities.ReinforcementRectangle Then
                For Each circle As GeometricEntities.Circle In DirectCast(fig, GeometricEntities.ReinforcementRectangle).Circles
                    circle.MaterialIndexProperty = fig.MaterialIndexProperty
                    Section.GeometricData.Figures.Add(circle)
                Next
            End If
            ' The circles were appended after the group's position, so PolygonIndexProperties
            ' still points at the group when it is removed here.
            Section.GeometricData.Figures.RemoveAt(PolygonIndexProperties)
            RaiseEvent PossibleModelChange()
        End Sub

    ''' <summary>
    ''' Runs when the section reports changed view options. Syncing comes before Refresh, so the
    ''' repaint already uses the new colors, fonts and reinforcement settings.
    ''' </summary>
    Private Sub _Section_UserVOChanged() Handles _Section.UserViewOptionsChanged
        SyncWithSectionUserVO()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Copies the section's UserViewOptions into Parameters, into the control's font, color and pen
    ''' fields, and into every entity that draws itself. Parameters is written first because the
    ''' figure loop reads from it. The unscaled diameter is kept in pixels but stored on each figure
    ''' in world units through PixelsToWorldHorizontal, so the value depends on the zoom at the
    ''' moment of the sync.
    ''' </summary>
    Private Sub SyncWithSectionUserVO()
        Parameters.ShowReinforcementsWithScale = Section.UserViewOptions.ShowReinforcementWithScale
        Parameters.UnscaledReinforcementDiameterPixels = Section.UserViewOptions.UnscaledReinforcementDiameterPixels
        'Update Figures because of the parameters above
        For Each fig In Section.GeometricData.Figures
            ' The reinforcement line, circle and rectangle types and Circle get the same two
            ' settings. Each branch casts to its own type because the properties are set through
            ' that type.
            If TypeOf fig Is GeometricEntities.ReinforcementLine Then
                DirectCast(fig, GeometricEntities.ReinforcementLine).DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                DirectCast(fig, GeometricEntities.ReinforcementLine).UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)
            ElseIf TypeOf fig Is GeometricEntities.ReinforcementCircle Then
                DirectCast(fig, GeometricEntities.ReinforcementCircle).DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                DirectCast(fig, GeometricEntities.ReinforcementCircle).UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)
            ElseIf TypeOf fig Is GeometricEntities.ReinforcementRectangle Then
                DirectCast(fig, GeometricEntities.ReinforcementRectangle).DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                DirectCast(fig, GeometricEntities.ReinforcementRectangle).UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)
            ElseIf TypeOf fig Is GeometricEntities.Circle Then
                DirectCast(fig, GeometricEntities.Circle).DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                DirectCast(fig, GeometricEntities.Circle).UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)
            End If
        Next fig
        ' The remaining settings are copied into control fields. Pens keep their existing objects
        ' and only their Color changes.
        ZoomStep_pixels = Section.UserViewOptions.ZoomStep_pixels
        SnapCircle_Radius_pixels = Section.UserViewOptions.SnapCircleRadiusPixels
        ReinforcementNumberFont = Section.UserViewOptions.ReinforcementNumberFont
        RulerUnitsFont = Section.UserViewOptions.RulerUnitsFont
        DimensionLineTextFont = Section.UserViewOptions.DimensionLineTextFont
        LabelTextFont = Section.UserViewOptions.LabelTextFont
        InertiaTextFont = Section.UserViewOptions.InertiaTextFont
        InputGeometryPointsColor = Section.UserViewOptions.InputGeometryPointsColor
        PenCurrentPoint.Color = Section.UserViewOptions.CurrentPointColor
        CrossColor = Section.UserViewOptions.CrossColor
        IntersectionColor = Section.UserViewOptions.IntersectionColor
        PenMidPoint.Color = Section.UserViewOptions.MidPointsColor
        PenAxes.Color = Section.UserViewOptions.AxesColor
        PenGrid.Color = Section.UserViewOptions.GridColor
        RulerColor = Section.UserViewOptions.RulerColor
        RulerUnitsColor = Section.UserViewOptions.RulerUnitsColor
        PenPolygonEdge.Color = Section.UserViewOptions.EdgeFigureColor
        ResultantsColor = Section.UserViewOptions.ResultantsColor
        NAColor = Section.UserViewOptions.NAColor
        ReinforcementHelpLinesColor = Section.UserViewOptions.cover_Color
        ArcDotsColor = Section.UserViewOptions.arcCenters_Color
        HelpPointsColor = Section.UserViewOptions.HelpPointsColor
        BackgroundColor1 = Section.UserViewOptions.BackgroundColor1
        BackgroundColor2 = Section.UserViewOptions.BackgroundColor2
        CentroidAxesColor = Section.UserViewOptions.CentroidAxesColor
        CentroidTextColor = Section.UserViewOptions.CentroidTextColor
        PrincipalAxesColor = Section.UserViewOptions.PrincipalAxesColor
        InertiaEllipseColor = Section.UserViewOptions.InertiaEllipseColor
        PrincipalSystemAngleColor = Section.UserViewOptions.PrincipalSystemAngleColor
        ReinforcementNumberColor = Section.UserViewOptions.ReinforcementNumberColor
        SelectionColor = Section.UserViewOptions.SelectionColor
        CurrentStressStrainColor = Section.UserViewOptions.CurrentStressStrainColor
        LabelLineColor = Section.UserViewOptions.LabelLineColor
        LabelSelectedLineColor = Section.UserViewOptions.LabelSelectedLineColor
        LabelTextColor = Section.UserViewOptions.LabelTextColor
        LabelSelectedTextColor = Section.UserViewOptions.LabelSelectedTextColor
        DimLineColor = Section.UserViewOptions.DimLineColor
        SelectedDimLineColor = Section.UserViewOptions.SelectedDimLineColor
        DimLineTextColor = Section.UserViewOptions.DimLineTextColor
        SelectedDimLineTextColor = Section.UserViewOptions.SelectedDimLineTextColor
        ' Labels carry their own colors and font, so changing the control's fields alone would not
        ' restyle them. The font is cloned, so each label gets its own Font object instead of the
        ' one held by UserViewOptions.
        For Each label As GeometricEntities.Label In Section.GeometricData.Labels
            label.LineColor = Section.UserViewOptions.LabelLineColor
            label.SelectedLineColor = Section.UserViewOptions.LabelSelectedLineColor
            label.TextColor = Section.UserViewOptions.LabelTextColor
            label.SelectedTextColor = Section.UserViewOptions.LabelSelectedTextColor
            label.Font = CType(Section.UserViewOptions.LabelTextFont.Clone, Font)
        Next

        ' Dimension lines are restyled the same way, each getting its own clone of the
        ' dimension-line font.
        For Each dimLine As GeometricEntities.DimensionLine In Section.GeometricData.DimensionLines
            dimLine.LineColor = Section.UserViewOptions.DimLineColor
            dimLine.SelectedLineColor = Section.UserViewOptions.SelectedDimLineColor
            dimLine.TextColor = Section.UserViewOptions.DimLineTextColor
            dimLine.SelectedTextColor = Section.UserViewOptions.SelectedDimLineTextColor
            dimLine.Font = CType(Section.UserViewOptions.DimensionLineTextFont.Clone, Font)
        Next
    End Sub


    ''' <summary>
    ''' Runs when the section's units change. It does nothing when newUnits is Nothing. Otherwise
    ''' the input forms get the new units, and every length stored in VO is rescaled from oldUnits
    ''' to newUnits.
    ''' </summary>
    Private Sub _Section_UnitsChanged(oldUnits As Global.Parameters.Units, newUnits As Global.Parameters.Units) Handles _Section.UnitsChanged
        If newUnits Is Nothing Then
            Return
        End If
        InputFormSegmentFromPolylineData.Units = newUnits
        InputFormRectangle2Data.Units = newUnits
        InputFormReinforcementLineData.Units = newUnits
        InputFormCircle2Data.Units = newUnits

        ' Each length in VO is converted in place, so the view bounds, grid spacing, cover and
        ' scale values keep the same physical size. For example, if ConvertLength scales by the
        ' ratio of the units, an xmax of 50 in centimetres becomes 500 in millimetres.
        With VO
            .unitsLength = newUnits.Length
            .ReinforcementHelpLinesCover = Global.Parameters.UnitsConverter.ConvertLength(.ReinforcementHelpLinesCover, oldUnits.Length, newUnits.Length)
            .grid_dist = Global.Parameters.UnitsConverter.ConvertLength(.grid_dist, oldUnits.Length, newUnits.Length) 'For grid default scale
            .grid_dist_cur = Global.Parameters.UnitsConverter.ConvertLength(.grid_dist_cur, oldUnits.Length, newUnits.Length)
            .xmax = Global.Parameters.UnitsConverter.ConvertLength(.xmax, oldUnits.Length, newUnits.Length)
            .xmin = Global.Parameters.UnitsConverter.ConvertLength(.xmin, oldUnits.Length, newUnits.Length)
            .ymax = Global.Parameters.UnitsConverter.ConvertLength(.ymax, oldUnits.Length, newUnits.Length)
            .ymin = Global.Parameters.UnitsConverter.ConvertLength(.ymin, oldUnits.Length, newUnits.Length)
            .c1 = Global.Parameters.UnitsConverter.ConvertLength(.c1, oldUnits.Length, newUnits.Length)
            .c2 = Global.Parameters.UnitsConverter.ConvertLength(.c2, oldUnits.Length, newUnits.Length)
            .gap = Global.Parameters.UnitsConverter.ConvertLength(.gap, oldUnits.Length, newUnits.Length)
            .scaleNAparameter1 = Global.Parameters.UnitsConverter.ConvertLength(.scaleNAparameter1, oldUnits.Length, newUnits.Length)
            .scaleNAparameter2 = Global.Parameters.UnitsConverter.ConvertLength(.scaleNAparameter2, oldUnits.Length, newUnits.Length)
        End With ' VO
        ' Snap and intersection points are rebuilt after the unit change so they are expressed in
        ' the new units.
        FillAdditionalSnapPointsAndMidPointsToSnap()
        IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
        ' Raised only after VO and the snap and intersection data are updated, so handlers read
        ' values in the new units.
        RaiseEvent VOunitsChanged()
    End Sub


    ''' <summary>
    ''' Recomputes the colors of the divided polygons whenever Parameters changes which deformed
    ''' results are shown.
    ''' </summary>
    Private Sub Parameters_DeformedResultsToShowChanged() Handles Parameters.DeformedResultsToShowChanged
        FillColorsForDividedPols()
    End Sub

    ''' <summary>
    ''' Re-raises messages from Flags as the control's own ShowUserInfo event, so a host needs to
    ''' subscribe only to the control.
    ''' </summary>
    Private Sub Flags_ShowUserInfo(ByVal info As String) Handles Flags.ShowUserInfo
        RaiseEvent ShowUserInfo(info)
    End Sub

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    <DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The Finally block makes sure the base class is disposed even if disposing the components
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class ' Control
