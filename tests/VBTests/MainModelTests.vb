Imports System.ComponentModel
Imports GeometricEntities
Imports Xunit
Imports P = Geometry.Point

''' <summary>
''' Drives the main form's model dialogs the way a user would. Each test clones the section's
''' parameter data, and in one test its figures, then opens f.ModelDialog for a dialog kind on those
''' copies and clicks designer buttons found by name. Afterwards it either checks the copies or
''' hands them back through ApplyModelData. The live section changes only at ApplyModelData, so any
''' assertion made before that call is about the copies. Dialogs are shown with Show rather than
''' modally, so the test thread can keep clicking while they are open.
''' </summary>
Public Class MainModelTests

    <Fact>
    Public Sub ApplyingConcreteEditsReplacesTheListAndKeepsFiguresOnTheirMaterial()
        Using f As New MainProgram.MainForm()
            ' A 0.3 by 0.5 rectangle whose material is picked by its index into the name-ordered
            ' list returned by GetAllMaterials.
            Dim figure As New PointPolygon(New BindingList(Of P) From {New P(0, 0), New P(0.3, 0), New P(0.3, 0.5), New P(0, 0.5)}, PointPolygon.PointPolygonType.Rectangle)
            figure.MaterialIndexProperty = 1 ' "Reinforcement 1", after "Concrete 1"
            f.Section.GeometricData.Figures.Add(figure)
            Dim data = f.Section.ParametersData.Clone
            ' The dialog gets its own clones of the figures, so any index changes it makes land on
            ' figs and not on the section's figures.
            Dim figs = f.Section.GeometricData.Figures.Select(Function(x) CType(x.Clone, IFigure)).ToList
            Using dlg = f.ModelDialog("Concrete", data, figs)
                dlg.Show()
                ' The dialog's add button inserts "Concrete 2", which sorts before "Reinforcement 1".
                DirectCast(dlg.Controls.Find("Button1", True)(0), Button).PerformClick()
            End Using
            ' After the add the name-ordered list reads Concrete 1, Concrete 2, Reinforcement 1.
            ' The last assertion passes only if applying the data has moved the original figure's
            ' index from 1 to 2, so that it still names its reinforcement.
            f.ApplyModelData(data, figs)
            ' The concrete list object itself is taken over from the edited copy rather than
            ' copied into the section's existing list.
            Assert.Same(data.Materials.ConcreteMaterials, f.Section.ParametersData.Materials.ConcreteMaterials)
            ' The section's own Concrete 1 plus the Concrete 2 added in the dialog.
            Assert.Equal(2, f.Section.ParametersData.Materials.ConcreteMaterials.Count)
            Assert.Equal("Reinforcement 1", f.Section.ParametersData.Materials.GetAllMaterials(figure.MaterialIndexProperty).NameUI)
        End Using
    End Sub

    <Fact>
    Public Sub AddingFirstOtherMaterialOfEachTypeGivesItAnEntryInEveryParameterSet()
        Using f As New MainProgram.MainForm()
            For Each kind In {"Linear", "Bilinear", "Trilinear", "Parabolic", "General"}
                ' Every kind works on a fresh clone, so the OtherMaterial that Single finds
                ' afterwards is the one this pass added.
                Dim data = f.Section.ParametersData.Clone
                Using dlg = f.ModelDialog(kind, data, New List(Of IFigure))
                    dlg.Show()
                    ' The general dialog's "Add new" is Button5; the others' is Button1.
                    DirectCast(dlg.Controls.Find(If(kind = "General", "Button5", "Button1"), True)(0), Button).PerformClick()
                End Using
                Dim added = data.Materials.GetAllMaterials.OfType(Of Parameters.OtherMaterial).Single
                ' Every analysis parameter set must gain exactly one other-material entry, named
                ' after the new material.
                Assert.All(data.AnalysisParams, Sub(s) Assert.Equal(added.NameUI, s.AnalysisParams_OtherMaterial.Single.MaterialName))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub GeneralMaterialPastesExcelTextIntoSelectedCells()
        Using f As New MainProgram.MainForm()
            Dim data = f.Section.ParametersData.Clone
            Using dlg = f.ModelDialog("General", data, New List(Of IFigure))
                dlg.Show()
                ' Finds a designer button anywhere in the dialog's nested controls.
                Dim button = Function(name As String) DirectCast(dlg.Controls.Find(name, True)(0), Button)
                button("Button5").PerformClick() ' new material
                button("Button1").PerformClick() ' one segment
                Dim grid = DirectCast(dlg.Controls.Find("DataGridView1", True)(0), DataGridView)
                ' Clearing the selection first makes cell (0, 0) the only paste target.
                grid.ClearSelection()
                grid(0, 0).Selected = True
                Clipboard.SetText("Quadratic" & vbCrLf) ' as Excel copies a cell
                button("Button10").PerformClick() ' paste
                ' The text pasted into column 0 becomes the segment's Type, with the copied line
                ' end left behind.
                Assert.Equal(Parameters.Material_Segment.SegmentType.Quadratic, data.Materials.MaterialsGeneral.Single.Segments.Single.Type)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub GeneralMaterialChecksFollowEachCellEditAndTheDialogCloses()
        Using f As New MainProgram.MainForm()
            Dim data = f.Section.ParametersData.Clone
            Using dlg = f.ModelDialog("General", data, New List(Of IFigure))
                dlg.Show()
                Dim button = Function(name As String) DirectCast(dlg.Controls.Find(name, True)(0), Button)
                button("Button5").PerformClick() ' new material
                button("Button1").PerformClick() ' segment from (0, 0) to (0, 0)
                Dim grid = DirectCast(dlg.Controls.Find("DataGridView1", True)(0), DataGridView)
                ' Making the cell current before writing it sends the value through the same
                ' current-cell path that the dialog's checks listen to.
                grid.CurrentCell = grid(3, 0)
                grid.CurrentCell.Value = 0.002
                ' With 0.002 written in column 3 the segment no longer runs from (0, 0) to (0, 0),
                ' and Button8 is enabled after this single edit, without the cell being left.
                Assert.True(button("Button8").Enabled)
                grid.CurrentCell = grid(2, 0)
                grid.CurrentCell.Value = 5.0 ' stress at zero strain
                ' A nonzero stress at zero strain fails the dialog's checks and disables Button8
                ' again.
                Assert.False(button("Button8").Enabled)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LoadCaseDialogsCheckNamesOnceTheNameIsWritten()
        Using f As New MainProgram.MainForm()
            For Each kind In {"Reinforcement check", "Interaction (general)", "Moment-curvature", "Strain plane"}
                Using dlg = f.ModelDialog(kind, f.Section.ParametersData.Clone, New List(Of IFigure))
                    dlg.Show()
                    Dim button = Function(name As String) DirectCast(dlg.Controls.Find(name, True)(0), Button)
                    ' Two clicks add two load cases, filling rows 0 and 1 of the grid.
                    button("Button1").PerformClick()
                    button("Button1").PerformClick()
                    Dim grid = DirectCast(dlg.Controls.Find("LoadCasesDataGridView", True)(0), DataGridView)
                    ' Written as Mono's grid commits a typed name: after CellValidated, no cell left.
                    grid(0, 1).Value = grid(0, 0).Value
                    ' A name copied from row 0 is a duplicate and must disable Button4; kind is
                    ' passed as the message so a failure names the dialog.
                    Assert.False(button("Button4").Enabled, kind)
                    grid(0, 1).Value = "renamed"
                    ' A unique name must re-enable Button4 without any further cell change.
                    Assert.True(button("Button4").Enabled, kind)
                End Using
            Next
        End Using
    End Sub

    <Fact>
    Public Sub NMMLoadCaseDialogIsTitledByItsKind()
        Using f As New MainProgram.MainForm()
            Dim titles As New List(Of String)
            ' The same kind of load case dialog opens for each of these kinds, and only its title
            ' depends on the kind passed in.
            For Each kind In {"Deformed state", "Reinforcement check", "Reinforcement design"}
                Using dlg = f.ModelDialog(kind, f.Section.ParametersData.Clone, New List(Of IFigure))
                    dlg.Show()
                    titles.Add(dlg.Text)
                End Using
            Next
            Assert.Equal({"Load cases for deformed configuration", "Load cases for reinforcement check", "Load cases for reinforcement design"}, titles)
        End Using
    End Sub

End Class
