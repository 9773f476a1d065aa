Imports System.IO

Partial Public Class MainForm

    ''' <summary>
    ''' Builds the Analysis menu. Each analysis item calls its runner again through RunAnalysis on
    ''' every click, then opens that analysis's own view of the results.
    ''' </summary>
    Private Sub BuildAnalysisMenu()
        Dim analysis = AddMenu("&Analysis")
        AddItem(analysis, "Section properties", AddressOf ShowSectionProperties)
        ' Both interaction items share one handler. The flag chooses the code-based or the general
        ' run, and the matching list of load cases for the results form.
        AddItem(analysis, "Interaction (code based)", Sub() ShowInteraction(True))
        AddItem(analysis, "Interaction (general)", Sub() ShowInteraction(False))
        AddItem(analysis, "Moment-curvature", AddressOf ShowMomentCurvature)
        AddItem(analysis, "Deformed state", AddressOf ShowDeformed)
        AddItem(analysis, "Strain plane", AddressOf ShowStrainPlane)
        AddItem(analysis, "Reinforcement check", AddressOf ShowReinforcementCheck)
        AddItem(analysis, "Reinforcement design", AddressOf ShowReinforcementDesign)
        analysis.DropDownItems.Add(New ToolStripSeparator)
        AddItem(analysis, "Calculation parameters...", AddressOf EditCalculationParameters)
        ' Ctrl+U is the keyboard shortcut for dropping every result at once.
        AddItem(analysis, "Unlock model (clear results)", AddressOf UnlockModel, Keys.Control Or Keys.U)
        AddItem(analysis, "Write report images...", AddressOf WriteReportImagesToFolder)
    End Sub

    ''' <summary>
    ''' The load application point and the solver's tolerances, named by the load case dialogs.
    ''' </summary>
    Private Sub EditCalculationParameters()
        ' The grid edits a clone, so cancelling the grid leaves the section's own parameter object
        ' untouched.
        Dim calc = _Section.ParametersData.CalculationParams.Clone
        ' Even after OK, nothing is stored while the model is locked, so edits made to a locked
        ' model are dropped without a message.
        If Not EditInGrid("Calculation parameters", {"Calculation parameters"}, {calc}) OrElse _Section.modelIsLocked() Then Return
        _Section.ParametersData.CalculationParams = calc
        MarkChanged()
    End Sub

    ''' <summary>
    ''' Runs one analysis of the section; the driver's message, when it could not run, is shown
    ''' and False returned.
    ''' </summary>
    Private Function RunAnalysis(run As Func(Of Global.Section.SectionAnalysisRunner, String)) As Boolean
        ' A drawing action that is still in progress is cancelled before the runner works on the
        ' section.
        If DrawingControl.ActionStarted Then DrawingControl.CancelAction()
        Dim msg As String
        ' The cursor is put back in Finally, so an exception from the runner still restores it;
        ' the exception itself goes on to the caller.
        Cursor = Cursors.WaitCursor
        Try
            msg = run(New Global.Section.SectionAnalysisRunner(_Section))
        Finally
            Cursor = Cursors.Default
        End Try
        ' An empty string from the runner means the analysis ran. Any other text is its reason for
        ' not running; it is shown as information, and the caller then shows no result.
        If msg <> "" Then
            MessageBox.Show(Me, msg, Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        DrawingControl.Refresh()
        Return True
    End Function

    ''' <summary>
    ''' Index of the load case to show: the only one, or the one picked from a list; -1 when the
    ''' list is cancelled.
    ''' </summary>
    Private Function PickLoadCase(title As String, names As List(Of String)) As Integer
        ' With no names this returns -1, the same as a cancelled list, so callers simply return.
        ' With one name it returns 0 without showing a list.
        If names.Count <= 1 Then Return names.Count - 1
        Using dlg As New Form With {.Text = title, .Size = New Size(300, 300), .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .MaximizeBox = False}
            Dim box As New ListBox With {.Dock = DockStyle.Fill}
            box.Items.AddRange(names.ToArray)
            ' The first case is preselected, so pressing Show without clicking gives index 0.
            box.SelectedIndex = 0
            Dim ok As New Button With {.Text = "Show", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            ' Setting DialogResult on a modal form closes it, so a double-click acts like the Show
            ' button.
            AddHandler box.DoubleClick, Sub() dlg.DialogResult = DialogResult.OK
            dlg.Controls.Add(box)
            dlg.Controls.Add(ok)
            dlg.AcceptButton = ok
            ' The list has no cancel button; closing the window gives a result other than OK,
            ' which returns -1.
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return -1
            Return box.SelectedIndex
        End Using
    End Function

    Public Sub ShowSectionProperties()
        If Not RunAnalysis(Function(r) r.RunInertia()) Then Return
        ' Any deformed state is taken off the drawing, so only the section properties overlay is
        ' drawn.
        DrawingControl.Parameters.DeformedResultsToDraw = Nothing
        DrawingControl.Parameters.DrawInertiaResults = True
        DrawingControl.Refresh()
        ' The results form gets a clone of the drawing options, so its own settings do not change
        ' the main drawing.
        Dim f As New ResultsUI.InertiaDataResultsForm With {.Section = _Section, .Parameters = DrawingControl.Parameters.Clone}
        f.Show(Me)
    End Sub

    Private Sub ShowInteraction(codeBased As Boolean)
        If Not RunAnalysis(Function(r) If(codeBased, r.RunInteractionRCcodeBased(), r.RunInteractionGeneral())) Then Return
        Dim cases = _Section.ParametersData.LoadCases
        Dim f As New ResultsUI.InteractionResultsForm With {.Section = _Section, .codeBased = codeBased,
            .loadCases = If(codeBased, cases.LoadCasesInteractionRCcodeBased, cases.LoadCasesInteractionGeneral)}
        f.Show(Me)
    End Sub

    Private Sub ShowMomentCurvature()
        If Not RunAnalysis(Function(r) r.RunMomentCurvature()) Then Return
        Dim f As New MomentCurvatureForm(_Section)
        f.Show(Me)
    End Sub

    Public Sub ShowDeformed()
        If Not RunAnalysis(Function(r) r.RunDeformed()) Then Return
        ' The result is read with the same index as the picked load case, so DeformedResults is
        ' relied on to keep the order of LoadCasesDeformed.
        Dim cases = _Section.ParametersData.LoadCases.LoadCasesDeformed
        Dim i = PickLoadCase("Deformed state", cases.Select(Function(c) c.Name).ToList)
        If i < 0 Then Return
        Dim res = _Section.Results.DeformedResults(i)
        ShowOnDrawing(res)
        ' For example, a case named "LC2" whose solve failed reads "LC2: no equilibrium was found
        ' for the loads."; a solved case shows only its name.
        InfoLabel.Text = cases(i).Name & If(res.CouldNotFindEquilibrium, ": no equilibrium was found for the loads.", "")
    End Sub

    Private Sub ShowStrainPlane()
        If Not RunAnalysis(Function(r) r.RunStrainPlane()) Then Return
        Dim cases = _Section.ParametersData.LoadCases.LoadCasesStrainPlane
        Dim i = PickLoadCase("Strain plane", cases.Select(Function(c) c.Name).ToList)
        If i < 0 Then Return
        Dim lc = cases(i)
        ' As with the deformed state, StrainPlaneResults is indexed by the picked load case's
        ' position.
        Dim res = _Section.Results.StrainPlaneResults(i)
        ' The strain plane result is turned into a deformed state from its e0_Origin and the load
        ' case's phi and theta, so it can be drawn through the same path as a deformed state.
        ShowOnDrawing(res.GetDeformedResults(res.e0_Origin, lc.phi, lc.theta))
        Dim u = _Section.Units
        ' The readout shows N with the force unit, then the two moments named by the axes
        ' convention, sharing the moment unit written after the second; all three numbers go
        ' through the shared formatter.
        InfoLabel.Text = String.Format("{0}: N = {1} [{2}]   M{3} = {4}   M{5} = {6} [{7}]", lc.Name, NumberFormatter.Number.ConvertToString(res.N), u.Force_string,
                                       _Section.UserViewOptions.AxesConvention.getHorAxisName(), NumberFormatter.Number.ConvertToString(res._My),
                                       _Section.UserViewOptions.AxesConvention.getVerAxisName(), NumberFormatter.Number.ConvertToString(res.Mz), u.Moment_string)
    End Sub

    ''' <summary>
    ''' Shows a strain state on the drawing: the section cut into cells for the stress contour
    ''' (before the results, whose setter colours the cells), the strain diagram and the readout of
    ''' strain and stress under the pointer. The view is zoomed after a paint, as the report images
    ''' are, since FullZoom takes the strain diagram's extent from the last paint.
    ''' </summary>
    Private Sub ShowOnDrawing(res As Global.Results.DeformedResults)
        ' The cells are rebuilt from the current geometry each time, so a strain state is never
        ' drawn over cells from an older shape.
        _Section.DividedPolgygons = DivideSection()
        With DrawingControl.Parameters
            ' The section properties overlay is switched off, so only the strain state is drawn.
            .DrawInertiaResults = False
            .ShowStressStrainContour = True
            .ShowCurrentStrainStress = True
            .DeformedResultsToDraw = res
        End With
        DrawingControl.Refresh()
        DrawingControl.FullZoom()
    End Sub

    ''' <summary>
    ''' Cells of the section's figures for the stress contour, each with the material of the figure
    ''' it lies in; about 60 cells across the larger extent of the section.
    ''' </summary>
    Private Function DivideSection() As List(Of Geometry.Polygon)
        Dim cells As New List(Of Geometry.Polygon)
        Dim xmin, xmax, ymin, ymax As Double
        _Section.FindViewLimits(0, xmin, xmax, ymin, ymax)
        ' The cell size is one sixtieth of the larger extent. For example, a section 600 wide and
        ' 400 high gives cells at most 10 across, about 60 along the width and 40 along the
        ' height.
        Dim size = Math.Max(xmax - xmin, ymax - ymin) / 60
        ' A section with no extent gives size 0 or less, and the empty list is returned rather
        ' than dividing with a zero spacing.
        If size <= 0 Then Return cells
        ' The spacings are set on the type, not on an instance, so they stay in effect for every
        ' later Divide call until they are set again.
        Geometry.CLPolygonDividor.MaxDist_x = size
        Geometry.CLPolygonDividor.MaxDist_y = size
        Dim creator As New Geometry.CLPolygonsCreatorHoles
        ' Both the non-reinforcement and the reinforcement polygons are added, so the cells cover
        ' the bars as well as the rest of the section.
        creator.Polygons.AddRange(_Section.GeometricData.PolygonsForCLCreatorHoles_NonReinforcement)
        creator.Polygons.AddRange(_Section.GeometricData.PolygonsForCLCreatorHoles_Reinforcement)
        creator.Create(0)
        ' If the creator produced no polygons, an empty list is returned, and the drawing gets no
        ' contour cells.
        If creator.CLPolygons Is Nothing Then Return cells
        For Each strip In creator.CLPolygons
            ' Each polygon from the creator is cut into cells no larger than the spacing set
            ' above.
            cells.AddRange(Geometry.CLPolygonDividor.Divide(strip))
        Next
        Return cells
    End Function

    Private Sub ShowReinforcementCheck()
        If Not RunAnalysis(Function(r) r.RunReinforcementCheck()) Then Return
        Dim res = _Section.Results.ReinforcementCheckResults
        ' Each row holds its values in the order of the headers. Flags become "Yes" or "No" here,
        ' while the Double values are formatted later by ShowTable.
        Dim rows = res.ResultsPerLoadCase.ConvertAll(Function(r) New Object() {r.LoadCaseName, r.Ratio, If(r.adequate, "Yes", "No"), r.x, If(r.outside_axial_force_limits, "Yes", "No")})
        ShowTable("Reinforcement check", {"Load case", "Ratio", "Adequate", "x [" & _Section.Units.Length_string & "]", "Outside axial force limits"}, rows,
                  String.Format("Placed reinforcement ratio {0}   (limits {1} to {2})", Fmt(res.RatioPlaced), Fmt(res.MinRatio), Fmt(res.MaxRatio)))
    End Sub

    Private Sub ShowReinforcementDesign()
        If Not RunAnalysis(Function(r) r.RunReinforcementDesign()) Then Return
        Dim res = _Section.Results.ReinforcementDesignResults
        Dim u = _Section.Units
        ' Lists become one cell each, joined by "; ". For example, needed areas 1.5 and 2 become
        ' "1.5; 2", and each placed bar becomes its name with its diameter in brackets.
        Dim rows = res.ResultsPerLoadCase.ConvertAll(Function(r) New Object() {r.LoadCaseName, r.reinforcementRatioNeeded, r.reinforcementRatioNeededConsideringMinReinfRatio,
            r.reinforcementRatioPlaced, If(r.adequate, "Yes", "No"), r.x, String.Join("; ", r.NeededReinforcementAreas.ConvertAll(AddressOf Fmt)),
            String.Join("; ", r.PlacedReinforcements.ConvertAll(Function(b) b.Name & " (" & Fmt(b.Diameter) & ")"))})
        ShowTable("Reinforcement design", {"Load case", "Ratio needed", "Ratio needed (with minimum)", "Ratio placed", "Adequate", "x [" & u.Length_string & "]",
                  "Needed bar areas [" & u.RebarArea_string & "]", "Placed bars (diameter [" & u.RebarDiameter_string & "])"}, rows,
                  String.Format("Reinforcement ratio limits {0} to {1}", Fmt(res.MinRatio), Fmt(res.MaxRatio)))
    End Sub

    Private Shared Function Fmt(v As Double) As String
        ' Every number in the tables, footers and labels goes through this one formatter, so they
        ' all read alike.
        Return NumberFormatter.Number.ConvertToString(v)
    End Function

    ''' <summary>
    ''' A plain read-only window with one row per load case and a line of totals below.
    ''' </summary>
    Private Sub ShowTable(title As String, headers As String(), rows As List(Of Object()), footer As String)
        ' The window is modeless and owned by the main form, so it is not in a Using block; it is
        ' disposed when the user closes it.
        Dim f As New Form With {.Text = title, .Size = New Size(800, 350), .StartPosition = FormStartPosition.CenterParent}
        Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells}
        For Each h In headers
            ' Each header is used as both the column name and its header text.
            grid.Columns.Add(h, h)
        Next
        For Each r In rows
            ' Only boxed Double values are formatted. Strings and any other types go into the cell
            ' as they are.
            grid.Rows.Add(r.Select(Function(v) If(TypeOf v Is Double, Fmt(CDbl(v)), v)).ToArray)
        Next
        f.Controls.Add(grid)
        f.Controls.Add(New System.Windows.Forms.Label With {.Text = footer, .Dock = DockStyle.Bottom, .Height = 24, .TextAlign = ContentAlignment.MiddleLeft})
        f.Show(Me)
    End Sub

    ''' <summary>
    ''' Clears all results, which unlocks the model, and takes them off the drawing.
    ''' </summary>
    Public Sub UnlockModel()
        ' The whole results collection is replaced with a new, empty one.
        _Section.Results = New Global.Results.ResultsCollection
        ' The drawing is then cleared, so nothing on screen still refers to the dropped results.
        ClearResultsView()
    End Sub

    ''' <summary>
    ''' Takes results off the drawing: the deformed state, the section properties and the cells of
    ''' the contour with its scale.
    ''' </summary>
    Private Sub ClearResultsView()
        ' The cells are set to an empty list rather than Nothing.
        _Section.DividedPolgygons = New List(Of Geometry.Polygon)
        DrawingControl.Parameters.DeformedResultsToDraw = Nothing
        DrawingControl.Parameters.DrawInertiaResults = False
        DrawingControl.Parameters.ShowStressStrainContour = False
        InfoLabel.Text = ""
        StressStrainLabel.Text = ""
        DrawingControl.Refresh()
    End Sub

#Region "Report images"

    ''' <summary>
    ''' Eight colours are used in turn. A ninth curve starts again at blue.
    ''' </summary>
    Private Shared ReadOnly CurveColors As Color() = {Color.Blue, Color.Red, Color.Green, Color.DarkOrange, Color.Purple, Color.Brown, Color.Teal, Color.Magenta}

    ''' <summary>
    ''' Gives each curve that has no colour yet one of its own, so the charts can draw it.
    ''' </summary>
    Friend Shared Sub SetCurveColors(res As Global.Results.MomentForce_CurvatureStrainResults)
        For i = 0 To res.values.Count - 1
            ' Only curves without a colour are given one, picked by position. For example, the
            ' tenth curve (i = 9) gets 9 Mod 8 = 1, which is red.
            If res.values(i).color.IsEmpty Then res.values(i).color = CurveColors(i Mod CurveColors.Length)
        Next
    End Sub

    Private Shared Sub SetCurveColors(res As Global.Results.InteractionResults)
        ' Either list may be Nothing and is then skipped. Each list is coloured on its own, so the
        ' indices start again at 0 for valuesMM.
        If res.valuesPMM IsNot Nothing Then
            For i = 0 To res.valuesPMM.Count - 1
                If res.valuesPMM(i).color.IsEmpty Then res.valuesPMM(i).color = CurveColors(i Mod CurveColors.Length)
            Next
        End If
        If res.valuesMM IsNot Nothing Then
            For i = 0 To res.valuesMM.Count - 1
                If res.valuesMM(i).color.IsEmpty Then res.valuesMM(i).color = CurveColors(i Mod CurveColors.Length)
            Next
        End If
    End Sub

    Private Sub WriteReportImagesToFolder()
        ' The browser opens at the current file's folder. With no file, the path is empty and the
        ' dialog's default folder is used.
        Using dlg As New FolderBrowserDialog With {.Description = "Folder for the report images", .SelectedPath = If(currentFile = "", "", Path.GetDirectoryName(currentFile))}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim written = WriteReportImages(dlg.SelectedPath)
            ' The count is the number of paths the method handed out; the files on disk are not
            ' checked.
            MessageBox.Show(Me, written.Count & " images written to " & dlg.SelectedPath, Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Using
    End Sub

    ''' <summary>
    ''' Writes the report images into folder: the model, the other materials' curves and one image
    ''' (two for strain states) per existing result. Returns the files written.
    ''' </summary>
    Public Function WriteReportImages(folder As String) As List(Of String)
        ' Every image is 800 by 600.
        Const W As Integer = 800, H As Integer = 600
        Dim files As New List(Of String)
        ' Each call both builds the path and records it, so the returned list holds every path
        ' handed to a creator, in order.
        Dim name = Function(n As String)
                       Dim p = Path.Combine(folder, n & ".jpg")
                       files.Add(p)
                       Return p
                   End Function
        Dim s = _Section
        Dim results = s.Results
        Dim cases = s.ParametersData.LoadCases
        ' The base options are a clone of the on-screen options with every result overlay turned
        ' off. The images therefore start from the plain model, and the screen settings are not
        ' touched.
        Dim baseParams = DrawingControl.Parameters.Clone
        baseParams.DeformedResultsToDraw = Nothing
        baseParams.DrawInertiaResults = False
        baseParams.ShowStressStrainContour = False
        baseParams.ShowCurrentStrainStress = False

        ' The creators draw on copies of the section.
        Dim model As New UIDataCreator.ModelDataCreator(s.Clone) With {.MainFormParameters = baseParams.Clone}
        model.Model(False, True, True, name("Model"), W, H)

        Dim mat As New UIDataCreator.MaterialDataCreator(s.Units) With {.vo = s.UserViewOptions}
        ' k counts only OtherMaterial entries, so the files are Material_1, Material_2 and so on,
        ' in the order GetAllMaterials returns them.
        Dim k = 0
        For Each m In s.ParametersData.Materials.GetAllMaterials
            If TypeOf m Is Global.Parameters.OtherMaterial Then
                k += 1
                mat.otherMaterial(DirectCast(m, Global.Parameters.OtherMaterial), Nothing, True, name("Material_" & k), W, H)
            End If
        Next

        If results.InertiaResults IsNot Nothing Then
            Dim inertia As New UIDataCreator.InertiaDataCreator(s.Clone) With {.InertiaParameters = baseParams.Clone}
            ' The overlay is turned on in the creator's own clone, so baseParams stays without it
            ' for the images that follow.
            inertia.InertiaParameters.DrawInertiaResults = True
            inertia.Inertia(name("SectionProperties"), W, H)
        End If

        ' Both interaction kinds share one loop; the flag picks the load case list, the result
        ' list and the file prefix.
        For Each codeBased In {True, False}
            Dim list = If(codeBased, cases.LoadCasesInteractionRCcodeBased, cases.LoadCasesInteractionGeneral)
            Dim resList = If(codeBased, results.ResultsInteractionRCcodeBased, results.ResultsInteractionGeneral)
            For i = 0 To list.Count - 1
                Dim lc = list(i)
                ' Results are matched to load cases by name, not by index. The file number follows
                ' the load case's position, so if case 2 of 3 has no result, only _1 and _3 are
                ' written.
                Dim res = resList.Find(Function(r) r.LoadCaseName = lc.Name)
                If res Is Nothing Then Continue For
                SetCurveColors(res)
                ' Unlike the model, section properties and strain state creators, the interaction
                ' and moment-curvature creators are given the section itself, not a clone.
                Dim creator As New UIDataCreator.InteractionDataCreator(s) With {.RCCode = s.ParametersData.RCRegulation}
                creator.Interaction(codeBased, lc, res, Nothing, True, name(If(codeBased, "InteractionCodeBased_", "InteractionGeneral_") & (i + 1)), W, H)
            Next
        Next

        For i = 0 To cases.LoadCasesMomentCurvature.Count - 1
            Dim lc = cases.LoadCasesMomentCurvature(i)
            Dim res = results.ResultsMomentCurvature.Find(Function(r) r.LoadCaseName = lc.Name)
            If res Is Nothing Then Continue For
            SetCurveColors(res)
            Dim creator As New UIDataCreator.MomentCurvatureDataCreator(s)
            creator.MomentCurvature(lc, res, True, Nothing, True, name("MomentCurvature_" & (i + 1)), W, H)
        Next

        ' The cells are computed once and shared by every deformed and strain plane image, and
        ' only when at least one such result exists.
        If results.DeformedResults.Count > 0 OrElse results.StrainPlaneResults.Count > 0 Then
            Dim cells = DivideSection()
            ' The "_a" image of each state uses the base options, and the "_b" image uses these
            ' options with the stress contour on.
            Dim contour = baseParams.Clone
            contour.ShowStressStrainContour = True
            For i = 0 To cases.LoadCasesDeformed.Count - 1
                Dim lc = cases.LoadCasesDeformed(i)
                Dim res = results.DeformedResults.Find(Function(r) r.LoadCaseName = lc.Name)
                If res Is Nothing Then Continue For
                Dim creator As New UIDataCreator.DeformedDataCreator(s.Clone) With {.Deformed1Parameters = baseParams.Clone, .Deformed2Parameters = contour.Clone, .DividedPols = cells}
                creator.Deformed(lc, res, name("Deformed_" & (i + 1) & "_a"), name("Deformed_" & (i + 1) & "_b"), W, H)
            Next
            For i = 0 To cases.LoadCasesStrainPlane.Count - 1
                Dim lc = cases.LoadCasesStrainPlane(i)
                Dim res = results.StrainPlaneResults.Find(Function(r) r.LoadCaseName = lc.Name)
                If res Is Nothing Then Continue For
                Dim creator As New UIDataCreator.StrainPlaneDataCreator(s.Clone) With {.StrainPlane1Parameters = baseParams.Clone, .StrainPlane2Parameters = contour.Clone, .DividedPols = cells}
                creator.StrainPlane(lc, res, name("StrainPlane_" & (i + 1) & "_a"), name("StrainPlane_" & (i + 1) & "_b"), W, H)
            Next
        End If
        Return files
    End Function

#End Region

End Class
