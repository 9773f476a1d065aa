Imports System.ComponentModel
Imports Xunit
Imports GeneralTools
Imports Parameters
Imports ParametersUI

''' <summary>
''' Drives the parameter dialogs directly, without the main form. Each test sets a form's inputs as
''' properties, shows it, and acts through designer controls found by name with Ctl. A modal window
''' opened by a click would block the test thread, so Answer starts a timer before the click; the
''' modal window's own message loop keeps that timer ticking, and each tick answers one new form.
''' The Using around Answer disposes the timer once the click returns. The assertions read the lists
''' passed in, which the forms edit in place.
''' </summary>
Public Class ParametersUITests

    ''' <summary>
    ''' Answers the modal dialogs (message boxes, library forms) that a click opens: each tick the
    ''' first form opened since and not one of the test's own forms is handed to answer, once.
    ''' </summary>
    Friend Shared Function Answer(ownForms As Form(), answerForm As Action(Of Form)) As Timer
        ' Every 50 ms tick looks for at most one new form to answer.
        Dim t As New Timer With {.Interval = 50}
        ' Forms already open are seeded into the set, so Add returns False for them and they are
        ' never answered.
        Dim answered As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)) ' left open by earlier tests
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   ' Add returns True only the first time a form is seen, so each
                                   ' form is answered once; Visible skips forms that exist but
                                   ' have not been shown yet.
                                   If Not ownForms.Contains(f) AndAlso f.Visible AndAlso answered.Add(f) Then
                                       answerForm(f)
                                       ' A second dialog opened by answering the first one waits
                                       ' for the next tick.
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        ' The caller must dispose the timer, or it goes on answering forms opened by later tests.
        Return t
    End Function

    ''' <summary>
    ''' Clicks the message box button giving result, or sets the result when no button has it.
    ''' </summary>
    Private Shared Sub Click(f As Form, result As DialogResult)
        ' AllControls also searches nested containers, so buttons inside panels are found.
        Dim b = AllControls(f).OfType(Of Button).FirstOrDefault(Function(x) x.DialogResult = result)
        ' Setting DialogResult on a modal form closes it with that result when no button carries
        ' it.
        If b IsNot Nothing Then b.PerformClick() Else f.DialogResult = result
    End Sub

    ''' <summary>
    ''' A designer control of the form, found by its name (the fields are Friend).
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        ' Searches all nested children; an empty result makes the (0) index throw.
        Return DirectCast(f.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        ' Depth first, each control comes before its own descendants.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    Private Shared Function NewConcreteForm(units As Units, ParamArray others As MaterialBaseClass()) As ConcreteForm
        ' The concrete gets its own clone of units, while the form gets the units object itself.
        Dim concrete As New ConcreteMaterial With {.units = units.Clone, .NameUI = "Concrete 1", .fc = 30}
        Dim frm As New ConcreteForm With {.Units = units, .Figures = New List(Of GeometricEntities.IFigure),
            .ReinforcedConcreteRegulation = New RCC_EUROCODE_2_2004,
            .concreteList = New SortableBindingList(Of ConcreteMaterial) From {concrete},
            .allMaterialsList = New SortableBindingList(Of MaterialBaseClass) From {concrete}}
        ' Extra materials go into allMaterialsList only, so they take part in name clashes without
        ' counting as concretes.
        For Each m In others
            frm.allMaterialsList.Add(m)
        Next
        Return frm
    End Function

    <Fact>
    Public Sub AddingConcreteGivesNameUnusedByAnyMaterial()
        ' A reinforcement already holds the name Concrete 2, so the add must skip it: the names in
        ' use are Concrete 1 and Concrete 2, which leaves Concrete 3.
        Dim steel As New ReinforcementMaterial With {.units = New Units, .NameUI = "Concrete 2"}
        Using frm = NewConcreteForm(New Units, steel)
            frm.Show()
            Ctl(Of Button)(frm, "Button1").PerformClick()
            Dim names = frm.allMaterialsList.Select(Function(m) m.NameUI).ToList()
            Assert.Equal(3, names.Count)
            Assert.Contains("Concrete 3", names)
            Assert.Equal(names.Count, names.Distinct().Count())
        End Using
    End Sub

    <Fact>
    Public Sub DeletingConcreteUsedByFigureIsRefused()
        Using frm = NewConcreteForm(New Units)
            ' The host marks the materials its figures use before showing the dialog.
            frm.concreteList(0).AssignedToEntity = True
            frm.Show()
            Dim boxes As New List(Of String)
            ' The first box, the deletion confirmation, is answered Yes and the second is answered
            ' OK; titles are kept in the order the boxes appeared.
            Using Answer({frm}, Sub(f)
                                    boxes.Add(f.Text)
                                    Click(f, If(boxes.Count = 1, DialogResult.Yes, DialogResult.OK))
                                End Sub)
                Ctl(Of Button)(frm, "Button2").PerformClick()
            End Using
            Assert.Equal({"Confirm deletion", "Cannot delete material"}, boxes.ToArray())
            ' The refused material stays in both lists.
            Assert.Single(frm.concreteList)
            Assert.Single(frm.allMaterialsList)
        End Using
    End Sub

    <Fact>
    Public Sub ConcreteLibraryInsertsMaterialsInSectionUnits()
        Dim us As New Units
        us.Set_US_Units()
        Using frm = NewConcreteForm(us)
            frm.Show()
            Using Answer({frm}, Sub(f)
                                    Ctl(Of ComboBox)(f, "ComboBox1").SelectedIndex = 5 ' US set, already in ksi
                                    Ctl(Of Button)(f, "Button1").PerformClick()
                                End Sub)
                ' Button6 opens the materials library, which Answer handles by choosing a set and
                ' clicking Button1.
                Ctl(Of Button)(frm, "Button6").PerformClick()
            End Using
            Dim inserted = frm.concreteList.First(Function(m) m.NameUI = "Conc3000/NW")
            ' The library concrete arrives with fc 3.0 and units equal to the section's US units.
            Assert.Equal(3.0, inserted.fc)
            Assert.True(inserted.units.DeepEquals(us))
        End Using
    End Sub

    <Fact>
    Public Sub LibraryConcreteNamedLikeAnotherMaterialIsRenamed()
        Dim us As New Units
        us.Set_US_Units()
        ' The library concrete's name is already taken by a reinforcement, so inserting it must
        ' not produce a second material with that name.
        Dim steel As New ReinforcementMaterial With {.units = us.Clone, .NameUI = "Conc3000/NW"}
        Using frm = NewConcreteForm(us, steel)
            frm.Show()
            Using Answer({frm}, Sub(f)
                                    Ctl(Of ComboBox)(f, "ComboBox1").SelectedIndex = 5
                                    Ctl(Of Button)(f, "Button1").PerformClick()
                                End Sub)
                Ctl(Of Button)(frm, "Button6").PerformClick()
            End Using
            Dim names = frm.allMaterialsList.Select(Function(m) m.NameUI).ToList()
            Assert.Equal(names.Count, names.Distinct().Count())
        End Using
    End Sub

    <Fact>
    Public Sub MaterialsLibraryReadsEachSetOnceAndRefusesAMalformedNumber()
        Dim file = IO.Path.GetTempFileName()
        ' A file describing one set, Metals, with one material; lines(3) holds that material's
        ' values.
        Dim lines = {"#START OF MATERIALS DEFINITION", "#MATERIAL LIST:Metals", "Aluminium" & vbTab & "1" & vbTab & "Metric",
                     "true" & vbTab & "true" & vbTab & "true" & vbTab & "69" & vbTab & "0.0035" & vbTab & "69" & vbTab & "-0.0035", "#END OF MATERIAL LIST"}
        Try
            IO.File.WriteAllLines(file, lines)
            Using frm As New MaterialsLibraryForm With {.Units = New Units, .MaterialsListFile = file}
                frm.readMaterialList()
                ' Reading twice still leaves one set, so a repeated read replaces the sets instead
                ' of appending to them.
                frm.readMaterialList()
                Assert.Single(frm.materialSets)
                ' The leading x makes the first number of that pair unparsable.
                lines(3) = lines(3).Replace("69" & vbTab & "0.0035", "x69" & vbTab & "0.0035")
                IO.File.WriteAllLines(file, lines)
                ' ThrowsAny accepts FormatException or any exception derived from it.
                Assert.ThrowsAny(Of FormatException)(Sub() frm.readMaterialList())
            End Using
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>
    ''' The sets ULS, SLS and Set A of code, with the code's default values.
    ''' </summary>
    Private Shared Function ThreeDefaultSets(code As RCC_EUROCODE_2_2004) As SortableBindingList(Of AnalysisParameters)
        Dim params As New SortableBindingList(Of AnalysisParameters)
        For Each name In {"ULS", "SLS", "Set A"}
            Dim p As New ANP_EUROCODE_2_2004(name, code)
            ' Every set gets the code's defaults for strength 30, so ULS and Set A share gama_c
            ' 1.5 while SLS gets 1.0.
            p.ApplyDefaultValues(code.Regulation, 30, New Units)
            params.Add(p)
        Next
        Return params
    End Function

    <Fact>
    Public Sub RenamingParameterSetRenamesItInEveryLoadCase()
        Dim code As New RCC_EUROCODE_2_2004
        Dim params = ThreeDefaultSets(code)
        Dim cases As New LoadCasesCollection
        ' Set A is used by three cases across two collections; the moment-curvature cases refer to
        ' ULS and SLS.
        cases.LoadCasesDeformed.Add(New LoadCaseNMM With {.Name = "LC1", .AnalysisParamsName = "Set A"})
        cases.LoadCasesDeformed.Add(New LoadCaseNMM With {.Name = "LC2", .AnalysisParamsName = "Set A"})
        cases.LoadCasesStrainPlane.Add(New LoadCaseStrainPlane With {.Name = "LC3", .AnalysisParamsName = "Set A"})
        cases.LoadCasesMomentCurvature.Add(New LoadCaseMomentCurvature With {.Name = "LC4", .AnalysisParamsName = "ULS"})
        cases.LoadCasesMomentCurvature.Add(New LoadCaseMomentCurvature With {.Name = "LC5", .AnalysisParamsName = "SLS"})

        ' anpNameToShow opens the form on Set A, so TextBox1 edits Set A's name.
        Using frm As New AnalysisParametersForm With {.list_AnalysisParams = params, .RCCRegulation = code, .Units = New Units, .LoadCases = cases, .anpNameToShow = "Set A"}
            frm.Show()
            ' Typed key by key, the name passes through the name of the set "SLS".
            For Each name In {"S", "SL", "SLS", "SLSx"}
                Ctl(Of TextBox)(frm, "TextBox1").Text = name
            Next
        End Using

        ' The name passes through "SLS", which clashes with an existing set, yet every Set A case
        ' ends up as SLSx.
        Assert.Equal({"SLSx", "SLSx"}, cases.LoadCasesDeformed.Select(Function(lc) lc.AnalysisParamsName).ToArray())
        Assert.Equal("SLSx", cases.LoadCasesStrainPlane(0).AnalysisParamsName)
        ' The SLS case keeps "SLS", so the clash along the way did not rename cases of other sets.
        Assert.Equal({"ULS", "SLS"}, cases.LoadCasesMomentCurvature.Select(Function(lc) lc.AnalysisParamsName).ToArray())
    End Sub

    <Fact>
    Public Sub SwitchingParameterSetsKeepsEachSetsValues()
        Dim code As New RCC_EUROCODE_2_2004
        Dim params = ThreeDefaultSets(code)
        ' Reads gama_c from the list objects themselves, not from the form's text boxes.
        Dim gammaC = Function(name As String) DirectCast(params.First(Function(p) p.Name = name), ANP_EUROCODE_2_2004).gama_c

        Using frm As New AnalysisParametersForm With {.list_AnalysisParams = params, .RCCRegulation = code, .Units = New Units, .LoadCases = New LoadCasesCollection}
            frm.Show()
            Dim sets = Ctl(Of ComboBox)(frm, "ComboBox1")
            Dim gammaCBox = Ctl(Of TextBox)(frm, "TextBox19")
            ' The form opens on ULS, the first set, so 1.7 is typed into ULS.
            gammaCBox.Text = "1.7"
            For Each name In {"SLS", "Set A", "ULS"}
                sets.SelectedIndex = sets.FindStringExact(name)
            Next
            ' Visiting SLS and Set A and coming back to ULS stores ULS's 1.7 and leaves SLS at 1.0
            ' and Set A at 1.5.
            Assert.Equal({1.7, 1.0, 1.5}, {gammaC("ULS"), gammaC("SLS"), gammaC("Set A")})

            Ctl(Of Button)(frm, "Button5").PerformClick() ' Default values
            ' Default values put the ULS default of 1.5 back into the box.
            Assert.Equal("1.5", gammaCBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PastedRowsBecomeLoadCasesWithTheirNumbers()
        Dim code As New RCC_EUROCODE_2_2004
        Dim cases As New SortableBindingList(Of LoadCaseStrainPlane)
        Using frm As New LoadCasesStrainPlaneForm With {.Units = New Units, .LoadCases = cases,
                .AnalysisParams = New SortableBindingList(Of AnalysisParameters) From {New ANP_EUROCODE_2_2004("ULS", code)}}
            frm.Show()
            ' The last line's extra cell lies beyond the first line's width and is ignored.
            Clipboard.SetText(String.Join(vbCrLf, {"LC1", "LC2"}.Select(Function(lc, i) String.Join(vbTab, {lc, CStr(0.001 * (i + 1)), "0.5", "0.2", "ULS"}))) & vbTab & "x")
            Ctl(Of Button)(frm, "Button5").PerformClick() ' Paste
        End Using
        ' Each pasted row became a load case, in row order.
        Assert.Equal({0.001, 0.002}, cases.Select(Function(lc) lc.e0).ToArray())
    End Sub

    <Fact>
    Public Sub PastedEmptyLineLeavesItsCellAsItWas()
        Dim code As New RCC_EUROCODE_2_2004
        Dim cases As New SortableBindingList(Of LoadCaseMomentCurvature) From {
            New LoadCaseMomentCurvature With {.Name = "LC1", .AnalysisParamsName = "ULS", .CustomAngle = 10},
            New LoadCaseMomentCurvature With {.Name = "LC2", .AnalysisParamsName = "ULS", .CustomAngle = 20}}
        Using frm As New LoadCasesMomentCurvatureForm With {.Units = New Units, .axesConvention = New GeneralTools.AxesConvention, .LoadCases = cases,
                .AnalysisParams = New SortableBindingList(Of AnalysisParameters) From {New ANP_EUROCODE_2_2004("ULS", code)}}
            frm.Show()
            Dim grid = Ctl(Of DataGridView)(frm, "LoadCasesDataGridView")
            grid.ClearSelection()
            ' Column 2 of rows 0 and 1 is selected; column 2 is CustomAngle.
            grid(2, 0).Selected = True
            grid(2, 1).Selected = True
            Clipboard.SetText("30" & vbLf & vbLf) ' LF line ends, second line empty
            Ctl(Of Button)(frm, "Button5").PerformClick() ' Paste
        End Using
        ' Row 0 takes 30 from the first line, and row 1 keeps its 20 because its line is empty.
        Assert.Equal({30.0, 20.0}, cases.Select(Function(lc) lc.CustomAngle).ToArray())
    End Sub

    <Fact>
    Public Sub PastingEmptyClipboardSaysSelectionIsInvalid()
        Dim code As New RCC_EUROCODE_2_2004
        Dim cases As New SortableBindingList(Of LoadCaseInteraction) From {New LoadCaseInteraction With {.Name = "LC1", .AnalysisParamsName = "ULS"}}
        Using frm As New LoadCasesInteractionForm With {.Units = New Units, .axesConvention = New GeneralTools.AxesConvention, .LoadCases = cases,
                .AnalysisParams = New SortableBindingList(Of AnalysisParameters) From {New ANP_EUROCODE_2_2004("ULS", code)}}
            frm.Show()
            ' With nothing to paste, the form must show the "Invalid selection" box once.
            Clipboard.Clear()
            Dim boxes As New List(Of String)
            Using Answer({frm}, Sub(f)
                                    boxes.Add(f.Text)
                                    Click(f, DialogResult.OK)
                                End Sub)
                Ctl(Of Button)(frm, "Button5").PerformClick() ' Paste
            End Using
            Assert.Equal({"Invalid selection"}, boxes.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub InteractionTypeComboOpensOnTheCasesType()
        Dim code As New RCC_EUROCODE_2_2004
        Dim cases As New SortableBindingList(Of LoadCaseInteraction) From {
            New LoadCaseInteraction With {.Name = "LC1", .AnalysisParamsName = "ULS", .Type = LoadCaseInteraction.InteractionType.NMz}}
        Using frm As New LoadCasesInteractionForm With {.Units = New Units, .axesConvention = New GeneralTools.AxesConvention, .LoadCases = cases,
                .AnalysisParams = New SortableBindingList(Of AnalysisParameters) From {New ANP_EUROCODE_2_2004("ULS", code)}}
            frm.Show()
            Dim grid = Ctl(Of DataGridView)(frm, "LoadCasesDataGridView")
            Dim typeText = grid(1, 0).Value
            grid.CurrentCell = grid(1, 0)
            grid.BeginEdit(True)
            grid.EndEdit()
            ' Entering and leaving the edit without choosing anything must keep the text shown
            ' before the edit.
            Assert.Equal(typeText, grid(1, 0).Value)
            ' The case's Type must also still be NMz.
            Assert.Equal(LoadCaseInteraction.InteractionType.NMz, cases(0).Type)
        End Using
    End Sub

    <Fact>
    Public Sub DesignCodeDialogShowsOkAndCancelBelowItsGroups()
        Using frm As New RCRegulationForm With {.Regulation = New RCC_EUROCODE_2_2004}
            frm.Show()
            Dim ok = Ctl(Of Button)(frm, "Button1")
            ' GroupBox7's Bottom is measured inside FlowLayoutPanel1, so adding the panel's Top
            ' puts it in form coordinates; the OK button must start at or below it.
            Assert.True(ok.Top >= Ctl(Of Control)(frm, "FlowLayoutPanel1").Top + Ctl(Of Control)(frm, "GroupBox7").Bottom)
            ' Button2 must end within the form's client area.
            Assert.True(Ctl(Of Button)(frm, "Button2").Bottom <= frm.ClientSize.Height)
        End Using
    End Sub

    <Fact>
    Public Sub DuplicateLoadCaseNameDisablesOk()
        Dim code As New RCC_EUROCODE_2_2004
        Dim cases As New SortableBindingList(Of LoadCaseStrainPlane) From {
            New LoadCaseStrainPlane With {.Name = "LC1", .AnalysisParamsName = "ULS"},
            New LoadCaseStrainPlane With {.Name = "LC2", .AnalysisParamsName = "ULS"}}
        Using frm As New LoadCasesStrainPlaneForm With {.Units = New Units, .LoadCases = cases,
                .AnalysisParams = New SortableBindingList(Of AnalysisParameters) From {New ANP_EUROCODE_2_2004("ULS", code)}}
            frm.Show()
            Dim grid = Ctl(Of DataGridView)(frm, "LoadCasesDataGridView")
            grid.CurrentCell = grid(0, 1)
            ' Row 1 takes row 0's name, LC1.
            grid.CurrentCell.Value = "LC1"
            grid.BeginEdit(True)
            ' Moving to row 0 ends the edit begun above, which runs the name check.
            grid.CurrentCell = grid(0, 0)
            Assert.False(Ctl(Of Button)(frm, "Button4").Enabled)

            grid.CurrentCell = grid(0, 1)
            ' LC3 is unique, so the same sequence must enable Button4 again.
            grid.CurrentCell.Value = "LC3"
            grid.BeginEdit(True)
            grid.CurrentCell = grid(0, 0)
            Assert.True(Ctl(Of Button)(frm, "Button4").Enabled)
        End Using
    End Sub

End Class
