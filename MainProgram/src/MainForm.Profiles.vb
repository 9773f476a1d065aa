Partial Public Class MainForm

    ''' <summary>
    ''' The separator and the catalogue entry go at the end of the Draw menu, after the dimension
    ''' tools. Index -1 tells ShowProfileForm to add a new figure instead of replacing one.
    ''' </summary>
    Private Sub BuildProfileMenu(draw As ToolStripMenuItem)
        draw.DropDownItems.Add(New ToolStripSeparator)
        AddItem(draw, "Steel profile from catalogue...", Sub() ShowProfileForm(-1))
    End Sub

    ''' <summary>The control raises this for figures it has no dialog of its own for.</summary>
    Private Sub DrawingControl_ShowSectionForm(sectionIndex As Integer) Handles DrawingControl.ShowSectionForm
        ' ProfileType gives 0 for every figure that is not one of the six profile polygons. Only
        ' profile figures open the catalogue dialog here; any other figure gets no dialog from
        ' this handler.
        If ProfileForm.ProfileType(_Section.GeometricData.Figures(sectionIndex)) <> 0 Then ShowProfileForm(sectionIndex)
    End Sub

    ''' <summary>
    ''' Inserts a catalogue profile, or with index 0 or more replaces the profile figure at that
    ''' index.
    ''' </summary>
    Private Sub ShowProfileForm(index As Integer)
        ' A locked model is refused before the dialog is even built, so the catalogue is not
        ' loaded and the figure list stays as it is.
        If _Section.modelIsLocked() Then
            MessageBox.Show(Me, "The model is locked while results exist. Unlock it (Analysis menu) to change it.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' A running drawing tool is cancelled first, so its half-done input cannot act on the
        ' figure list changed below.
        If DrawingControl.ActionStarted Then DrawingControl.CancelAction()
        Dim figures = _Section.GeometricData.Figures
        Using dlg As New ProfileForm(_Section, IO.Path.Combine(Application.StartupPath, "Euro.Pro"))
            If index >= 0 Then dlg.Preselect(figures(index))
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            ' Replacing keeps the figure at its index, and inserting appends it. A cancelled
            ' dialog has already returned, so the section is not marked changed.
            If index >= 0 Then figures(index) = dlg.Figure Else figures.Add(dlg.Figure)
        End Using
        ' After an edit, the figures are sorted and the snap points and polygon intersections are
        ' rebuilt, so snapping and the overlap data follow the new list before the redraw.
        DrawingControl.SortFigures(figures)
        DrawingControl.FillAdditionalSnapPointsAndMidPointsToSnap()
        DrawingControl.IntersectionPoints = DrawingControl.IntersectionCheckBetweenPolygons(figures)
        MarkChanged()
        DrawingControl.Refresh()
    End Sub

End Class
