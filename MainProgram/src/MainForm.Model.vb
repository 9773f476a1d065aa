Imports GeneralTools
Imports GeometricEntities
Imports Parameters
Imports ParametersUI

''' <summary>
''' The model data menus: materials, rebars, design code, analysis parameters and load cases. Each
''' dialog edits copies of the section's data and figures; OK applies them, Cancel drops them.
''' </summary>
Partial Public Class MainForm

    ''' <summary>
    ''' Each label in these lists, with "..." added, opens EditModel with that label as the kind, so
    ''' the labels must match the Case strings in ModelDialog; a "-" entry becomes a separator.
    ''' </summary>
    Private Sub BuildModelMenus()
        Dim materials = AddMenu("&Materials")
        For Each kind In {"Concrete", "Reinforcement", "Rebars", "-", "Linear", "Bilinear", "Trilinear", "Parabolic", "General", "-", "Materials library"}
            ' The label is copied into a local variable so each lambda keeps its own value.
            Dim k = kind
            If k = "-" Then materials.DropDownItems.Add(New ToolStripSeparator) Else AddItem(materials, k & "...", Sub() EditModel(k))
        Next

        Dim code = AddMenu("&Code")
        AddItem(code, "Design code...", Sub() EditModel("Design code"))
        AddItem(code, "Analysis parameters...", Sub() EditModel("Analysis parameters"))

        Dim loadCases = AddMenu("&Load cases")
        ' "Deformed state", "Reinforcement check" and "Reinforcement design" have no Case of their
        ' own and reach the shared form through Case Else.
        For Each kind In {"Interaction (code based)", "Interaction (general)", "Moment-curvature", "Deformed state", "Reinforcement check", "Reinforcement design", "Strain plane"}
            Dim k = kind
            AddItem(loadCases, k & "...", Sub() EditModel(k))
        Next
    End Sub

    Private Sub EditModel(kind As String)
        ' The dialog works on a clone of the model data and on a list of cloned figures, never on
        ' the section's own objects.
        Dim data = _Section.ParametersData.Clone
        Dim figs = _Section.GeometricData.Figures.Select(Function(f) CType(f.Clone, IFigure)).ToList
        Using dlg = ModelDialog(kind, data, figs)
            ' On Cancel the method returns before ApplyModelData, so the copies and every edit
            ' made to them are dropped.
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            ' ReadBack runs inside the Using block because it reads the dialog's properties before
            ' the dialog is disposed.
            ReadBack(dlg, data, figs)
        End Using
        ApplyModelData(data, figs)
    End Sub

    ''' <summary>
    ''' The dialog for one kind of model data, set up on the given copies as the menu opens it.
    ''' </summary>
    Public Function ModelDialog(kind As String, data As ModelData, figs As List(Of IFigure)) As Form
        ' The units are cloned, so a dialog that changes them does not change the section's.
        Dim units = _Section.Units.Clone
        Dim locked = _Section.modelIsLocked()
        Dim all = data.Materials.GetAllMaterials
        For Each m In all
            ' A material counts as assigned only when some figure's index points at that very
            ' object (compared with Is). An index outside 0 to Count - 1, such as -1, counts as no
            ' material.
            m.AssignedToEntity = figs.Any(Function(f) f.MaterialIndexProperty >= 0 AndAlso f.MaterialIndexProperty < all.Count AndAlso all(f.MaterialIndexProperty) Is m)
        Next
        Dim mats = data.Materials
        Select Case kind
            Case "Concrete"
                ' The lists handed to the forms belong to the cloned data, so edits made in place
                ' land in the copy that ApplyModelData later stores.
                Return New ConcreteForm With {.Units = units, .Locked = locked, .concreteList = mats.ConcreteMaterials, .allMaterialsList = all, .Figures = figs, .ReinforcedConcreteRegulation = data.RCRegulation}
            Case "Reinforcement"
                Return New ReinforcementForm With {.Units = units, .Locked = locked, .reinforcementList = mats.ReinforcementMaterials, .allMaterialsList = all, .Figures = figs, .analysisParams = data.AnalysisParams}
            Case "Rebars"
                Return New ReinforcementRebarForm With {.Units = units, .Locked = locked, .ReinforcementRebars = data.ReinforcementRebars, .figures = figs}
            Case "Linear"
                Return New OtherMaterialLinearForm With {.Units = units, .Locked = locked, .OtherMaterialsLinear = mats.MaterialsLinear, .allMaterialsList = all, .otherMaterialsGeneral = mats.MaterialsGeneral, .analysisParameters = data.AnalysisParams, .Figures = figs, .vo = _Section.UserViewOptions}
            Case "Bilinear"
                Return New OtherMaterialBilinearForm With {.Units = units, .Locked = locked, .OtherMaterialsBilinear = mats.MaterialsBilinear, .allMaterialsList = all, .otherMaterialsGeneral = mats.MaterialsGeneral, .analysisParameters = data.AnalysisParams, .Figures = figs, .vo = _Section.UserViewOptions}
            Case "Trilinear"
                Return New OtherMaterialTrilinearForm With {.Units = units, .Locked = locked, .OtherMaterialsTrilinear = mats.MaterialsTrilinear, .allMaterialsList = all, .otherMaterialsGeneral = mats.MaterialsGeneral, .analysisParameters = data.AnalysisParams, .Figures = figs, .vo = _Section.UserViewOptions}
            Case "Parabolic"
                Return New OtherMaterialParabolicForm With {.Units = units, .Locked = locked, .OtherMaterialsParabolic = mats.MaterialsParabolic, .allMaterialsList = all, .otherMaterialsGeneral = mats.MaterialsGeneral, .analysisParameters = data.AnalysisParams, .Figures = figs, .vo = _Section.UserViewOptions}
            Case "General"
                Return New OtherMaterialGeneralForm With {.Units = units, .Locked = locked, .OtherMaterials = mats.MaterialsGeneral, .allMaterialsList = all, .analysisParameters = data.AnalysisParams, .Figures = figs, .vo = _Section.UserViewOptions}
            Case "Materials library"
                ' The library file is read from the folder of the running executable.
                Return New MaterialsLibraryForm With {.Units = units, .MaterialsListFile = IO.Path.Combine(Application.StartupPath, "MaterialsList.dat")}
            Case "Design code"
                ' The form gets a clone of the regulation, so ReadBack can compare its type with
                ' the one still in data before replacing it.
                Return New RCRegulationForm With {.Locked = locked, .Regulation = data.RCRegulation.Clone, .allMaterialsList = all}
            Case "Analysis parameters"
                ' Only the OtherMaterial entries of the combined list are passed, in their
                ' combined order.
                Dim others As New SortableBindingList(Of OtherMaterial)
                For Each m In all.OfType(Of OtherMaterial)
                    others.Add(m)
                Next
                Return New AnalysisParametersForm With {.Units = units, .Locked = locked, .RCCRegulation = data.RCRegulation, .list_AnalysisParams = data.AnalysisParams,
                    .LoadCases = data.LoadCases, .otherMaterials = others, .reinMaterials = mats.ReinforcementMaterials,
                    .analysisParamsForInertiaCalcName = If(data.AnalysisParamsForInertiaCalculations?.Name, ""),
                    .minFc_concrete = If(mats.ConcreteMaterials.Count > 0, mats.ConcreteMaterials.Min(Function(c) c.fc), 0),
                    .hasConcreteAndConcreteRegDefined = HasConcreteAndCode(data)}
            Case "Interaction (code based)", "Interaction (general)"
                Return New LoadCasesInteractionForm With {.Units = units, .axesConvention = _Section.UserViewOptions.AxesConvention,
                    .LoadCases = If(kind = "Interaction (general)", data.LoadCases.LoadCasesInteractionGeneral, data.LoadCases.LoadCasesInteractionRCcodeBased),
                    .AnalysisParams = data.AnalysisParams, .LoadsApplicationPoint = data.CalculationParams.LoadsApplicationPoint}
            Case "Moment-curvature"
                Return New LoadCasesMomentCurvatureForm With {.Units = units, .axesConvention = _Section.UserViewOptions.AxesConvention, .LoadCases = data.LoadCases.LoadCasesMomentCurvature,
                    .AnalysisParams = data.AnalysisParams, .LoadsApplicationPoint = data.CalculationParams.LoadsApplicationPoint, .hasConcreteAndConcreteRegDefined = HasConcreteAndCode(data)}
            Case "Strain plane"
                Return New LoadCasesStrainPlaneForm With {.Units = units, .LoadCases = data.LoadCases.LoadCasesStrainPlane,
                    .AnalysisParams = data.AnalysisParams, .LoadsApplicationPoint = data.CalculationParams.LoadsApplicationPoint, .hasConcreteAndConcreteRegDefined = HasConcreteAndCode(data)}
            Case Else
                ' Deformed state, reinforcement check and reinforcement design share the N-My-Mz form.
                Return New LoadCasesNMMForm With {.Units = units, .axesConvention = _Section.UserViewOptions.AxesConvention,
                    .LoadCases = If(kind = "Deformed state", data.LoadCases.LoadCasesDeformed, If(kind = "Reinforcement check", data.LoadCases.LoadCasesReinforcementCheck, data.LoadCases.LoadCasesReinforcementDesign)),
                    .AnalysisParams = data.AnalysisParams, .LoadsApplicationPoint = data.CalculationParams.LoadsApplicationPoint, .hasConcreteAndConcreteRegDefined = HasConcreteAndCode(data),
                    .isDeformed = (kind = "Deformed state"), .isReinfCheck = (kind = "Reinforcement check")}
        End Select
    End Function

    Private Shared Function HasConcreteAndCode(data As ModelData) As Boolean
        ' True only when at least one concrete material exists, a regulation object is set and its
        ' Regulation is not None.
        Return data.Materials.ConcreteMaterials.Count > 0 AndAlso data.RCRegulation IsNot Nothing AndAlso data.RCRegulation.Regulation <> ReinforcedConcreteCode.None
    End Function

    ''' <summary>
    ''' Takes from a closed dialog what it hands back other than its in-place edits of the copies.
    ''' </summary>
    Private Sub ReadBack(dlg As Form, data As ModelData, figs As List(Of IFigure))
        ' Only these three forms hand back something extra; every other form has already edited
        ' the copies in place.
        If TypeOf dlg Is RCRegulationForm Then
            Dim code = DirectCast(dlg, RCRegulationForm).Regulation
            ' The parameter sets are replaced only when the regulation's runtime type changes.
            ' Choosing the same code class with other settings keeps the existing sets.
            If code.GetType IsNot data.RCRegulation.GetType Then ReplaceParameterSets(data, code)
            data.RCRegulation = code
        ElseIf TypeOf dlg Is AnalysisParametersForm Then
            Dim name = DirectCast(dlg, AnalysisParametersForm).analysisParamsForInertiaCalcName
            ' The inertia set is found by name among the sets; with no match it is set to Nothing.
            data.AnalysisParamsForInertiaCalculations = data.AnalysisParams.FirstOrDefault(Function(a) a.Name = name)
        ElseIf TypeOf dlg Is MaterialsLibraryForm Then
            Dim library = DirectCast(dlg, MaterialsLibraryForm)
            ' Selected rows are mapped by row index into currentList.Mats, so the grid's rows are
            ' relied on to keep the list's order.
            Dim chosen = If(library.insertAllMaterials, library.currentList.Mats,
                            library.DataGridView1.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) library.currentList.Mats(r.Index)).ToList)
            InsertOtherMaterials(data, figs, chosen)
        End If
    End Sub

    ''' <summary>
    ''' A parameter set belongs to one code, so a new code gets fresh sets of the same names with
    ''' that code's default values; with no code the sets go.
    ''' </summary>
    Private Sub ReplaceParameterSets(data As ModelData, code As ReinforcedConcreteRegulation)
        ' The set type is looked up by name: "Parameters.ANP_" followed by the regulation's type
        ' name with its first four characters removed. A type named ABCD_Name would map to
        ' Parameters.ANP_Name.
        Dim setType = GetType(AnalysisParameters).Assembly.GetType("Parameters.ANP_" & code.GetType.Name.Substring(4))
        Dim minFc = If(data.Materials.ConcreteMaterials.Count > 0, data.Materials.ConcreteMaterials.Min(Function(c) c.fc), 0)
        ' The inertia set's name is kept before the list is cleared, so the choice can be moved to
        ' the new set of that name.
        Dim inertiaName = data.AnalysisParamsForInertiaCalculations?.Name
        Dim oldSets = data.AnalysisParams.ToList
        data.AnalysisParams.Clear()
        data.AnalysisParamsForInertiaCalculations = Nothing
        ' If the assembly has no type of that name, the list stays empty and no inertia set
        ' remains.
        If setType Is Nothing Then Return
        For Each old In oldSets
            ' The set is created through a constructor taking the old set's name and the code,
            ' found at run time; a set type without such a constructor makes Activator throw.
            Dim s = DirectCast(Activator.CreateInstance(setType, old.Name, code), AnalysisParameters)
            s.ApplyDefaultValues(code.Regulation, minFc, _Section.Units)
            ' The old set's entries for other materials are carried over, so per-material settings
            ' survive the change of code.
            s.AnalysisParams_OtherMaterial.AddRange(old.AnalysisParams_OtherMaterial)
            data.AnalysisParams.Add(s)
            If old.Name = inertiaName Then data.AnalysisParamsForInertiaCalculations = s
        Next
    End Sub

    ''' <summary>
    ''' Adds library materials under unused names to their typed lists, with an entry in every
    ''' parameter set, and keeps each figure on its material.
    ''' </summary>
    Private Sub InsertOtherMaterials(data As ModelData, figs As List(Of IFigure), chosen As IEnumerable(Of OtherMaterial))
        ' The combined list is captured before any insert, because adding to the typed lists can
        ' shift the combined indices that figures use.
        Dim before = data.Materials.GetAllMaterials
        ' Each figure's material is remembered by object; Nothing means the figure had no valid
        ' index.
        Dim used = figs.Select(Function(f) If(f.MaterialIndexProperty >= 0 AndAlso f.MaterialIndexProperty < before.Count, before(f.MaterialIndexProperty), Nothing)).ToList
        For Each m In chosen.ToList
            Dim mat = m
            ' The names are read again on each pass, so two library materials with the same name
            ' also end up with different names.
            Dim names = data.Materials.GetAllMaterials.Select(Function(x) x.NameUI).ToList
            If names.Contains(mat.NameUI) Then mat.NameUI = Tools.FindNextAvailableName(names, mat.NameUI & " ")
            ' Each material goes to the list of its type; anything that is none of the four listed
            ' types goes to the general list.
            If TypeOf mat Is LinearMaterial Then
                data.Materials.MaterialsLinear.Add(DirectCast(mat, LinearMaterial))
            ElseIf TypeOf mat Is BilinearMaterial Then
                data.Materials.MaterialsBilinear.Add(DirectCast(mat, BilinearMaterial))
            ElseIf TypeOf mat Is TrilinearMaterial Then
                data.Materials.MaterialsTrilinear.Add(DirectCast(mat, TrilinearMaterial))
            ElseIf TypeOf mat Is ParabolicMaterial Then
                data.Materials.MaterialsParabolic.Add(DirectCast(mat, ParabolicMaterial))
            Else
                data.Materials.MaterialsGeneral.Add(mat)
            End If
            For Each s In data.AnalysisParams
                ' Each parameter set gets one entry for the material, keyed by its name after any
                ' renaming.
                s.AnalysisParams_OtherMaterial.Add(New AnalysisParametersOtherMaterial With {.MaterialName = mat.NameUI})
            Next
        Next
        Dim after = data.Materials.GetAllMaterials
        For i = 0 To figs.Count - 1
            ' Indices are moved to where each remembered material now sits. If an inserted
            ' material lands before a figure's material at index 3, the figure gets index 4;
            ' figures with no material keep their index.
            If used(i) IsNot Nothing Then figs(i).MaterialIndexProperty = after.IndexOf(used(i))
        Next
    End Sub

    ''' <summary>
    ''' Hands edited copies to the section: the model data replaces the section's, and each figure
    ''' takes the material index its copy was given.
    ''' </summary>
    Public Sub ApplyModelData(data As ModelData, figs As List(Of IFigure))
        ' The section's model data is replaced by the edited copy as a whole.
        _Section.ParametersData = data
        For i = 0 To figs.Count - 1
            ' Only the material index is copied back from the figure clones. The clones are
            ' matched to the section's figures by position, so the two lists are relied on to keep
            ' the same count and order.
            _Section.GeometricData.Figures(i).MaterialIndexProperty = figs(i).MaterialIndexProperty
        Next
        MarkChanged()
        DrawingControl.Refresh()
    End Sub

End Class
