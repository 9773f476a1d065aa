' Provides a dialog for editing a list of trilinear materials. ListBox1, the text boxes and the
' check boxes all follow one shared position, `BindingContext(OtherMaterialsTrilinear)`, so
' picking a material re-binds every field to it. Each edit is written straight to the material,
' which raises ListChanged. That handler rebuilds the curve, redraws the ZedGraph plot and re-runs
' `GetErrors`, and `ErrorProvider1` then enables or disables the buttons. Adds, deletes, renames
' and sorts are also applied to `allMaterialsList`, to each figure's material index and to every
' analysis parameter set. The caller must set `Units`, the lists, `Figures` and `vo` before the
' form loads.
Imports System.ComponentModel
Imports GeneralTools
Imports Parameters

Public Class OtherMaterialTrilinearForm
    ''' <summary>
    ''' When not empty at load time, the material whose NameUI matches is selected; otherwise the
    ''' first material is selected.
    ''' </summary>
    Public matNameToShow As String = ""
    ''' <summary>
    ''' Must be set before the form loads. It disables the editing controls there, and it is also
    ''' combined with the error state whenever buttons are re-enabled later.
    ''' </summary>
    Public Locked As Boolean = False

    Public Units As Units
    ''' <summary>
    ''' Declared WithEvents so that both structural changes and per-property edits coming from the
    ''' bindings reach `OtherMaterialsTrilinear_ListChanged`.
    ''' </summary>
    Public WithEvents OtherMaterialsTrilinear As SortableBindingList(Of TrilinearMaterial)
    ''' <summary>
    ''' Holds every material, of any type. Figures refer to materials by their index in this list,
    ''' so `allMaterialsList_ListChanged` must keep those indices in step.
    ''' </summary>
    Public WithEvents allMaterialsList As SortableBindingList(Of MaterialBaseClass)
    Public otherMaterialsGeneral As SortableBindingList(Of OtherMaterial)
    Public analysisParameters As SortableBindingList(Of AnalysisParameters)
    ''' <summary>
    ''' The material whose curve is plotted. `CursorValueEvent` reads its segments, so it is
    ''' replaced with the current trilinear material each time the selection or the list changes.
    ''' </summary>
    Private materialToDraw As New OtherMaterial
    ''' <summary>
    ''' Runs parallel to `OtherMaterialsTrilinear`. Each entry is the position of that material's
    ''' entry in the first analysis set's AnalysisParams_OtherMaterial list, or -1 if there is none.
    ''' It is rebuilt on every non-ItemChanged list change.
    ''' </summary>
    Private analysisParametersIndeces As List(Of Integer)

    Public Figures As List(Of GeometricEntities.IFigure)
    ''' <summary>
    ''' A copy of `allMaterialsList` in its order before the last sort. The Reset handler uses it to
    ''' turn a figure's old index back into a name.
    ''' </summary>
    Private OLD_allMaterialsList As List(Of MaterialBaseClass)
    Public vo As Section.UserViewOptions

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' The string this handler returns is what the graph control shows beside the cursor.
        AddHandler ZedGraphControl1.CursorValueEvent, AddressOf CursorValueEvent
    End Sub

    ''' <summary>
    ''' Closing the form with the window's close box leaves DialogResult at None, so it is turned
    ''' into Cancel and the caller sees a cancelled dialog.
    ''' </summary>
    Private Sub OtherMaterialTrilinearForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = DialogResult.None Then
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub
    ''' <summary>
    ''' The order of steps matters here. `UpdateListBoxDataBindings` sorts the list and binds
    ''' ListBox1 first, then every field is bound to the same list, so all of them share one
    ''' currency manager and follow ListBox1's selection.
    ''' </summary>
    Private Sub OtherMaterialTrilinearForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Locked Then
            Me.GroupBox2.Enabled = False
            Me.Button1.Enabled = False
            Me.Button2.Enabled = False
            Me.Button5.Enabled = False
            Me.Button4.Enabled = False
        End If
        ' Painting of ListBox2's items is handed to `ListBox2_DrawItem`.
        Me.ListBox2.DrawMode = DrawMode.OwnerDrawFixed

        Call UpdateListBoxDataBindings()

        Me.NotesTextBox.DataBindings.Clear()
        ' OnPropertyChanged writes each keystroke into the material at once. That raises
        ' ItemChanged, which redraws the curve and re-validates while the user types.
        Me.NotesTextBox.DataBindings.Add(New Binding("Text", Me.OtherMaterialsTrilinear, "Notes", True, DataSourceUpdateMode.OnPropertyChanged))

        Me.TextBox4.DataBindings.Clear()
        Me.TextBox4.DataBindings.Add(New Binding("Text", Me.OtherMaterialsTrilinear, "NameUI", True, DataSourceUpdateMode.OnPropertyChanged))

        Me.Label15.DataBindings.Clear()
        Me.Label15.DataBindings.Add("BackColor", Me.OtherMaterialsTrilinear, "Color", True, DataSourceUpdateMode.OnPropertyChanged)


        ' Once these bindings push their values, the CheckedChanged handlers below enable or
        ' disable the matching strain and modulus boxes.
        Me.CheckBox1.DataBindings.Add(New Binding("Checked", Me.OtherMaterialsTrilinear, "isSymmetric", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox2.DataBindings.Add(New Binding("Checked", Me.OtherMaterialsTrilinear, "canTakeTension", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox3.DataBindings.Add(New Binding("Checked", Me.OtherMaterialsTrilinear, "canTakeCompression", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox4.DataBindings.Add(New Binding("Checked", Me.OtherMaterialsTrilinear, "AllowStrainsOutsideCurve", True, DataSourceUpdateMode.OnPropertyChanged))

        ' Every numeric field gets the same Format handler, which shows the bound Double through
        ' NumberFormatter. Parsing back to a number is left to the binding's default conversion.
        Dim datbind_E1pos As New Binding("Text", Me.OtherMaterialsTrilinear, "E1_pos", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler datbind_E1pos.Format, AddressOf FormatDoubleValue
        Me.TextBox1.DataBindings.Clear()
        Me.TextBox1.DataBindings.Add(datbind_E1pos)

        Dim datbind_ey1 As New Binding("Text", Me.OtherMaterialsTrilinear, "ey1_pos", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler datbind_ey1.Format, AddressOf FormatDoubleValue
        Me.TextBox7.DataBindings.Clear()
        Me.TextBox7.DataBindings.Add(datbind_ey1)

        Dim datbind_E2 As New Binding("Text", Me.OtherMaterialsTrilinear, "E2_pos", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler datbind_E2.Format, AddressOf FormatDoubleValue
        Me.TextBox6.DataBindings.Clear()
        Me.TextBox6.DataBindings.Add(datbind_E2)

        Dim datbind_ey2 As New Binding("Text", Me.OtherMaterialsTrilinear, "ey2_pos", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler datbind_ey2.Format, AddressOf FormatDoubleValue
        Me.TextBox5.DataBindings.Clear()
        Me.TextBox5.DataBindings.Add(datbind_ey2)

        Dim datbind_E3 As New Binding("Text", Me.OtherMaterialsTrilinear, "E3_pos", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler datbind_E3.Format, AddressOf FormatDoubleValue
        Me.TextBox13.DataBindings.Clear()
        Me.TextBox13.DataBindings.Add(datbind_E3)

        Dim datbind_emax As New Binding("Text", Me.OtherMaterialsTrilinear, "emax", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler datbind_emax.Format, AddressOf FormatDoubleValue
        Me.TextBox2.DataBindings.Clear()
        Me.TextBox2.DataBindings.Add(datbind_emax)

        ' compression
        Dim datbind_E1neg As New Binding("Text", Me.OtherMaterialsTrilinear, "E1_neg", True, DataSourceUpdateMode.OnPropertyChanged)
        ' These are the compression-side fields, bound like the tension-side fields above them.
        AddHandler datbind_E1neg.Format, AddressOf FormatDoubleValue
        Me.TextBox11.DataBindings.Clear()
        Me.TextBox11.DataBindings.Add(datbind_E1neg)

        Dim datbind_ey1neg As New Binding("Text", Me.OtherMaterialsTrilinear, "ey1_neg", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler datbind_ey1neg.Format, AddressOf FormatDoubleValue
        Me.TextBox8.DataBindings.Clear()
        Me.TextBox8.DataBindings.Add(datbind_ey1neg)

        Dim datbind_E2neg As New Binding("Text", Me.OtherMaterialsTrilinear, "E2_neg", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler datbind_E2neg.Format, AddressOf FormatDoubleValue
        Me.TextBox9.DataBindings.Clear()
        Me.TextBox9.DataBindings.Add(datbind_E2neg)

        Dim datbind_ey2neg As New Binding("Text", Me.OtherMaterialsTrilinear, "ey2_neg", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler datbind_ey2neg.Format, AddressOf FormatDoubleValue
        Me.TextBox3.DataBindings.Clear()
        Me.TextBox3.DataBindings.Add(datbind_ey2neg)

        Dim datbind_E3neg As New Binding("Text", Me.OtherMaterialsTrilinear, "E3_neg", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler datbind_E3neg.Format, AddressOf FormatDoubleValue
        Me.TextBox12.DataBindings.Clear()
        Me.TextBox12.DataBindings.Add(datbind_E3neg)

        Dim datbind_eminneg As New Binding("Text", Me.OtherMaterialsTrilinear, "emin", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler datbind_eminneg.Format, AddressOf FormatDoubleValue
        Me.TextBox10.DataBindings.Clear()
        Me.TextBox10.DataBindings.Add(datbind_eminneg)

        ' Runs once after all bindings exist, so the checks read text boxes that already hold the
        ' current material's values.
        Call GetErrors()


        ' All six modulus fields show the same elasticity-modulus unit text.
        Me.Label18.Text = Units.ElastisityModulus_string
        Me.Label19.Text = Units.ElastisityModulus_string
        Me.Label20.Text = Units.ElastisityModulus_string
        Me.Label21.Text = Units.ElastisityModulus_string
        Me.Label22.Text = Units.ElastisityModulus_string
        Me.Label23.Text = Units.ElastisityModulus_string
        Call Tools.CenterButtonsOnControl(Me, Me.Button4, Me.Button3)

        ' The material is looked up by NameUI over `MaterialBaseClass`'s property descriptor.
        ' Setting SelectedIndex moves the shared position, which re-binds every field.
        If Not matNameToShow = "" Then
            ListBox1.SelectedIndex = OtherMaterialsTrilinear.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), matNameToShow)
        ElseIf Me.ListBox1.Items.Count > 0 Then
            Me.ListBox1.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The BackColor binding uses OnPropertyChanged, so the color picked here is written back to
    ''' the current material's Color property.
    ''' </summary>
    Private Sub Label15_Click(sender As Object, e As EventArgs) Handles Label15.Click
        'Process if the user clicks
        'OK on the dialog
        If (ColorDialog1.ShowDialog() = DialogResult.OK) Then
            'Assign the new color to the label background
            Me.Label15.BackColor = ColorDialog1.Color
        End If
    End Sub
    ''' <summary>
    ''' A symmetric material has no compression inputs of its own, so those boxes and both
    ''' capability check boxes are greyed out. `CheckBox3_CheckedChanged` sets the same six boxes,
    ''' so whichever of the two handlers runs last decides whether they are enabled.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        Me.TextBox11.Enabled = Not Me.CheckBox1.Checked
        Me.TextBox8.Enabled = Not Me.CheckBox1.Checked
        Me.TextBox9.Enabled = Not Me.CheckBox1.Checked
        Me.TextBox3.Enabled = Not Me.CheckBox1.Checked
        Me.TextBox12.Enabled = Not Me.CheckBox1.Checked
        Me.TextBox10.Enabled = Not Me.CheckBox1.Checked
        Me.CheckBox2.Enabled = Not Me.CheckBox1.Checked
        Me.CheckBox3.Enabled = Not Me.CheckBox1.Checked
    End Sub
    ''' <summary>
    ''' The tension inputs are editable only while the material can take tension.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        Me.TextBox1.Enabled = Me.CheckBox2.Checked
        Me.TextBox7.Enabled = Me.CheckBox2.Checked
        Me.TextBox6.Enabled = Me.CheckBox2.Checked
        Me.TextBox5.Enabled = Me.CheckBox2.Checked
        Me.TextBox13.Enabled = Me.CheckBox2.Checked
        Me.TextBox2.Enabled = Me.CheckBox2.Checked
    End Sub
    ''' <summary>
    ''' The compression inputs are editable only while the material can take compression.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        Me.TextBox11.Enabled = Me.CheckBox3.Checked
        Me.TextBox8.Enabled = Me.CheckBox3.Checked
        Me.TextBox9.Enabled = Me.CheckBox3.Checked
        Me.TextBox3.Enabled = Me.CheckBox3.Checked
        Me.TextBox12.Enabled = Me.CheckBox3.Checked
        Me.TextBox10.Enabled = Me.CheckBox3.Checked
    End Sub

    ''' <summary>
    ''' Does not rebuild the index map on a plain ItemChanged, because an edit does not change the
    ''' list's order or count; any other change type does rebuild it. The position check skips the
    ''' redraw while the list is empty, or while the position is briefly out of range during an add
    ''' or remove.
    ''' </summary>
    Private Sub OtherMaterialsTrilinear_ListChanged(sender As Object, e As ListChangedEventArgs) Handles OtherMaterialsTrilinear.ListChanged
        If Not e.ListChangedType = ListChangedType.ItemChanged Then
            Call FindAnalysisParametersIndeces()
        End If

        ' do nothing if there is an index error
        If Me.BindingContext(OtherMaterialsTrilinear).Position > -1 And _
            Me.BindingContext(OtherMaterialsTrilinear).Position <= OtherMaterialsTrilinear.Count - 1 Then

            ' The stress-strain curve is regenerated from the new parameters before drawing, so
            ' both the plot and the cursor readout use up-to-date segments.
            Dim OtherMat As TrilinearMaterial = Me.BindingContext(Me.OtherMaterialsTrilinear).Current
            OtherMat.CreateStressStrainCurve()

            materialToDraw = OtherMat
            Call DrawGraph()

            Call GetErrors()

            ' The rename is passed on only when the NameUI property itself changed. Entries in the
            ' analysis sets are matched by name, so without this step they would lose their link
            ' to the material.
            If e.PropertyDescriptor Is TypeDescriptor.GetProperties(GetType(TrilinearMaterial))("NameUI") Then
                For Each anP As AnalysisParameters In analysisParameters
                    ' The index comes from the first analysis set's map and is applied to every
                    ' set. Each set's AnalysisParams_OtherMaterial list must therefore keep the
                    ' materials in the same order.
                    Dim index As Integer = analysisParametersIndeces(Me.BindingContext(OtherMaterialsTrilinear).Position)
                    Dim othAnp As AnalysisParametersOtherMaterial = anP.AnalysisParams_OtherMaterial(index)
                    othAnp.MaterialName = OtherMat.NameUI
                Next
            End If
        End If

        ' With no materials left, old error marks are cleared so that none remain on fields that
        ' now have nothing to describe.
        If Me.OtherMaterialsTrilinear.Count = 0 Then
            ErrorProvider1.Clear()
        End If
        ' The editing group, Delete and Convert are usable only when a material exists and the
        ' form is not locked.
        Me.GroupBox2.Enabled = Me.OtherMaterialsTrilinear.Count > 0 And Not Me.Locked
        Me.Button2.Enabled = Me.OtherMaterialsTrilinear.Count > 0 And Not Me.Locked
        Me.Button5.Enabled = Me.OtherMaterialsTrilinear.Count > 0 And Not Me.Locked
    End Sub
    ''' <summary>
    ''' Keeps each figure's MaterialIndexProperty pointing at the same material while
    ''' `allMaterialsList` changes. A value of -1 means the figure has no material and is left
    ''' alone.
    ''' </summary>
    Private Sub allMaterialsList_ListChanged(sender As Object, e As ListChangedEventArgs) Handles allMaterialsList.ListChanged
        If e.ListChangedType = ListChangedType.Reset Then
            ' After a reset, such as a re-sort, the old index is resolved to a name through the
            ' snapshot, and that name is looked up again. Example: a figure at index 2, where the
            ' old list is [A, C, B], refers to B. If the list is now [A, B, C], the figure becomes
            ' 1.
            For Each ent As GeometricEntities.IFigure In Figures
                If ent.MaterialIndexProperty > -1 Then
                    Dim otherMatIndex As Integer = allMaterialsList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), OLD_allMaterialsList(ent.MaterialIndexProperty).NameUI)
                    ent.MaterialIndexProperty = otherMatIndex
                End If
            Next
        ElseIf e.ListChangedType = ListChangedType.ItemAdded Then
            ' If newIndex has changed then reasign new indeces
            Dim counter As Integer = 0
            ' An insert shifts every index at or after the insertion point up by one. Example:
            ' adding at NewIndex 1 turns a figure's 1 into 2 and its 3 into 4, while 0 and -1 stay
            ' as they are.
            For Each ent As GeometricEntities.IFigure In Figures
                If ent.MaterialIndexProperty >= e.NewIndex Then
                    ent.MaterialIndexProperty += 1
                End If
                counter += 1
            Next
        ElseIf e.ListChangedType = ListChangedType.ItemDeleted Then
            ' If newIndex has changed then reasign new indeces
            Dim counter As Integer = 0
            ' A removal shifts every index at or after the removed position down by one. Example:
            ' removing index 1 turns a figure's 3 into 2.
            For Each ent As GeometricEntities.IFigure In Figures
                If ent.MaterialIndexProperty >= e.NewIndex Then
                    ent.MaterialIndexProperty -= 1
                End If
                counter += 1
            Next
        End If
    End Sub
    ''' <summary>
    ''' ListBox1 shares the binding position, so Position already points to the newly selected
    ''' material when this runs. The curve is rebuilt, redrawn and re-validated for it.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        If Me.BindingContext(OtherMaterialsTrilinear).Position > -1 And _
           Me.BindingContext(OtherMaterialsTrilinear).Position <= OtherMaterialsTrilinear.Count - 1 Then
            Dim OtherMat As TrilinearMaterial = Me.BindingContext(Me.OtherMaterialsTrilinear).Current
            OtherMat.CreateStressStrainCurve()

            materialToDraw = OtherMat
            Call DrawGraph()

            Call GetErrors()
        End If
    End Sub
    ''' <summary>
    ''' Selected rows are filled with the list's ordinary background and the text is always black,
    ''' so ListBox2 never shows a selection highlight and acts as a plain list of all material
    ''' names.
    ''' </summary>
    Private Sub ListBox2_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox2.DrawItem
        ' Draw the background of the ListBox control for each item. 
        e.DrawBackground()
        If e.Index <> -1 Then
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                Using backBrush As New SolidBrush(ListBox2.BackColor)
                    e.Graphics.FillRectangle(backBrush, e.Bounds)
                End Using
            End If
            Using brush As New SolidBrush(Color.Black)
                e.Graphics.DrawString(ListBox2.GetItemText(ListBox2.Items(e.Index)), e.Font, brush, e.Bounds)
            End Using
            e.DrawFocusRectangle()
        End If
    End Sub

    ''' <summary>
    ''' The new material starts either as a fresh material with its own copy of the units, or as a
    ''' clone of the current one. The flags are reset afterwards because a clone copies them.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim OtherMat As New TrilinearMaterial
        OtherMat.units = Units.Clone
        If Me.OtherMaterialsTrilinear.Count > 0 Then
            If Me.BindingContext(OtherMaterialsTrilinear).Position > -1 Then
                OtherMat = CType(Me.BindingContext(OtherMaterialsTrilinear).Current, TrilinearMaterial).Clone
            End If
        End If

        ' Every material's name, not just the trilinear ones, is passed in, so the generated name
        ' is checked against the whole material list.
        OtherMat.NameUI = Tools.FindNextAvailableName((Me.materialNames), "Trilinear Material ")
        OtherMat.AssignedToEntity = False
        OtherMat.IsDefault = False

        ' Each analysis set gets a new entry named after the material, which keeps the by-name
        ' link used by `FindAnalysisParametersIndeces`.
        For Each anP As AnalysisParameters In Me.analysisParameters
            Dim index As Integer = anP.AnalysisParams_OtherMaterial.FindIndex(
                Function(otherAnP As AnalysisParametersOtherMaterial) otherAnP.MaterialName = OtherMat.NameUI)
            Dim otherMatAnP As New AnalysisParametersOtherMaterial
            otherMatAnP.MaterialName = OtherMat.NameUI
            anP.AnalysisParams_OtherMaterial.Add(otherMatAnP)
        Next
        ' Both adds raise ListChanged. The first rebuilds the index map, and the second shifts
        ' figure indices at or after the insertion point.
        Me.OtherMaterialsTrilinear.Add(OtherMat)
        Me.allMaterialsList.Add(OtherMat)
        ' The list is re-sorted, which can move the new material, so it is selected by name rather
        ' than by its position at insertion.
        Call UpdateListBoxDataBindings()

        Me.ListBox1.SelectedIndex = OtherMaterialsTrilinear.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(TrilinearMaterial))("NameUI"), OtherMat.NameUI)
    End Sub
    ''' <summary>
    ''' Deletion is refused for a default material and for one already assigned to a part of the
    ''' section. Otherwise the material is removed from the combined list, from every analysis set
    ''' and from the trilinear list.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If MessageBox.Show("Are you sure, do you want to delete current material?", _
                           "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
            = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        Dim SelectedIndexInListBox As Integer = Me.ListBox1.SelectedIndex
        If Not SelectedIndexInListBox > -1 Then
            Exit Sub
        End If

        ' ListBox1 is bound directly to `OtherMaterialsTrilinear`, so its selected index is also
        ' an index into that list.
        Dim OtherMat As TrilinearMaterial = Me.OtherMaterialsTrilinear(SelectedIndexInListBox)
        If OtherMat.IsDefault Then
            System.Windows.Forms.MessageBox.Show("Current material property cannot be deleted, since it is a default material!", "Cannot delete material", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        ElseIf OtherMat.AssignedToEntity Then
            System.Windows.Forms.MessageBox.Show("Current material property cannot be deleted, since it has been assigned to a part of the section!", "Cannot delete material", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The material is found by name, because its position in the combined list differs from
        ' its position in the trilinear list.
        Dim otherMatIndex As Integer = allMaterialsList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), Me.OtherMaterialsTrilinear(SelectedIndexInListBox).NameUI)
        If otherMatIndex > -1 Then
            allMaterialsList.RemoveAt(otherMatIndex)
        End If


        For Each anP As AnalysisParameters In analysisParameters
            ' The map is read before `OtherMaterialsTrilinear.RemoveAt`. That removal raises
            ' ListChanged, which rebuilds the map for the shortened list, so the old positions
            ' would no longer line up.
            Dim index As Integer = analysisParametersIndeces(SelectedIndexInListBox)
            anP.AnalysisParams_OtherMaterial.RemoveAt(index)
        Next

        Me.OtherMaterialsTrilinear.RemoveAt(SelectedIndexInListBox)

        Call UpdateListBoxDataBindings()
        ' The same row is selected again, which is now the next item. When the last row was
        ' deleted, the previous row is selected instead. Example: with 3 items, deleting index 2
        ' selects 1; deleting the only item selects -1.
        If SelectedIndexInListBox < Me.ListBox1.Items.Count Then
            Me.ListBox1.SelectedIndex = SelectedIndexInListBox
        Else
            Me.ListBox1.SelectedIndex = SelectedIndexInListBox - 1
        End If
    End Sub
    ''' <summary>
    ''' While the name box carries an error, focus is kept in it so the user cannot move on with an
    ''' empty or duplicate name.
    ''' </summary>
    Private Sub TextBox4_Validating(sender As Object, e As CancelEventArgs) Handles TextBox4.Validating
        If Me.ErrorProvider1.GetError(Me.TextBox4).Length > 0 Then
            ' Cancel the Validating event.
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' A valid new name can change the alphabetical order, so both lists are re-sorted and rebound.
    ''' The selection is restored by name.
    ''' </summary>
    Private Sub TextBox4_Validated(sender As Object, e As EventArgs) Handles TextBox4.Validated
        Call UpdateListBoxDataBindings()
    End Sub
    ''' <summary>
    ''' Any error disables these buttons and ListBox1, so the user cannot switch away from, or add
    ''' alongside, a material that has invalid input.
    ''' </summary>
    Private Sub ErrorProvider1_Changed(sender As Object, hasErrros As Boolean) Handles ErrorProvider1.Changed
        Me.Button4.Enabled = Not Me.ErrorProvider1.HasErrors And Not Me.Locked
        Me.Button1.Enabled = Not Me.ErrorProvider1.HasErrors And Not Me.Locked
        Me.Button5.Enabled = Not Me.ErrorProvider1.HasErrors And Not Me.Locked
        Me.ListBox1.Enabled = Not Me.ErrorProvider1.HasErrors
    End Sub
    ''' <summary>
    ''' Replaces the current trilinear material with an OtherMaterial that holds its generated
    ''' segments. The curve is regenerated first so that the segments match the current parameters.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        If MessageBox.Show("Current material will be converted to general material, continue?", "Confirm conversion to editable custom defined material", MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
            = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        Dim OtherMat As TrilinearMaterial = Me.BindingContext(Me.OtherMaterialsTrilinear).Current
        OtherMat.CreateStressStrainCurve()

        Dim newMaterial As New OtherMaterial
        newMaterial.units = Me.Units
        newMaterial.NameUI = OtherMat.NameUI
        newMaterial.AllowStrainsOutsideCurve = OtherMat.AllowStrainsOutsideCurve
        newMaterial.Color = OtherMat.Color
        newMaterial.Type = OtherMat.Type
        newMaterial.AssignedToEntity = OtherMat.AssignedToEntity
        ' The DirectCast works because a TrilinearMaterial is an OtherMaterial. Its Segments are
        ' the curve just built by `CreateStressStrainCurve`.
        newMaterial.Segments = New BindingList(Of Material_Segment)(DirectCast(OtherMat, OtherMaterial).Segments)
        newMaterial.CreateStressStrainCurve()

        Dim selecedIndex As Integer = Me.ListBox1.SelectedIndex
        ' Removing the material raises ListChanged, which rebuilds the index map and redraws the
        ' next current material.
        Me.OtherMaterialsTrilinear.RemoveAt(selecedIndex)

        Call UpdateListBoxDataBindings()
        ' The neighbouring row is selected the same way as after a delete.
        If selecedIndex < Me.ListBox1.Items.Count Then
            Me.ListBox1.SelectedIndex = selecedIndex
        Else
            Me.ListBox1.SelectedIndex = selecedIndex - 1
        End If

        Me.otherMaterialsGeneral.Add(newMaterial)
    End Sub

#Region "Helpers"
    ''' <summary>
    ''' Plots `materialToDraw` on the graph control using the form's units and view options.
    ''' </summary>
    Private Sub DrawGraph()
        Dim g As New UIDataCreator.MaterialDataCreator(Me.Units)
        g.vo = Me.vo
        Call g.otherMaterial(Me.materialToDraw, Me.ZedGraphControl1, False, "", 0, 0)


    End Sub

    ''' <summary>
    ''' Turns the mouse position into a strain, evaluates the curve's stress at that strain, and
    ''' draws dashed guide lines from both axes to the point. It returns "strain, stress unit" for
    ''' the control to show, or an empty string when the strain lies outside the curve.
    ''' </summary>
    Private Function CursorValueEvent(ByVal sender As Object, ByVal pane As ZedGraph.GraphPane,
                              ByVal mousePt As Point) As String
        If materialToDraw.Segments.Count = 0 Then Return ""

        Dim xValue, yValue As Double
        ' Converts the pixel position into axis-scale values, giving xValue as strain and yValue
        ' as stress.
        Me.ZedGraphControl1.GraphPane.ReverseTransform(mousePt, xValue, yValue)
        Dim cursorLocation As New ZedGraph.Location(xValue, yValue, ZedGraph.CoordType.AxisXYScale)
        cursorLocation.Transform(Me.ZedGraphControl1.GraphPane)

        Dim f As Double
        For Each seg As Material_Segment In materialToDraw.Segments
            ' Segment bounds are inclusive, so at a point shared by two segments the earlier
            ' segment in the list is used.
            If xValue >= seg.eStart And xValue <= seg.eEnd Then
                Select Case seg.Type
                    ' A Constant segment keeps the stress at sStart.
                    Case Material_Segment.SegmentType.Constant
                        f = seg.sStart
                    Case Material_Segment.SegmentType.Linear
                        ' Linear interpolation. Example: eStart 0, eEnd 0.002, sStart 0 and sEnd
                        ' 400 give f = 200 at x = 0.001.
                        f = seg.sStart + (seg.sEnd - seg.sStart) / (seg.eEnd - seg.eStart) * (xValue - seg.eStart)
                    ' A parabola is fitted through the start point, the end point and the
                    ' segment's third point (e3, s3), then evaluated at x.
                    Case Material_Segment.SegmentType.Quadratic
                        Dim A, B, C As Double
                        Call Geometry.Tools.FitToQuadraticCurve(seg.eStart, seg.sStart,
                                                                seg.eEnd, seg.sEnd,
                                                                seg.e3, seg.s3,
                                                                A, B, C)
                        f = A * xValue ^ 2 + B * xValue + C

                    ' A cubic is fitted through four points: start, end, (e3, s3) and (e4, s4).
                    Case Material_Segment.SegmentType.Cubic
                        Dim A, B, C, d As Double
                        Call Geometry.Tools.FitToCubicCurve(seg.eStart, seg.sStart,
                                                            seg.eEnd, seg.sEnd,
                                                            seg.e3, seg.s3, seg.e4, seg.s4,
                                                            A, B, C, d)
                        f = A * xValue ^ 3 + B * xValue ^ 2 + C * xValue + d
                End Select
                Dim loc1_Object, Loc2_Object As ZedGraph.Location
                loc1_Object = New ZedGraph.Location(xValue, yValue, ZedGraph.CoordType.AxisXYScale)
                Loc2_Object = New ZedGraph.Location(xValue, f, ZedGraph.CoordType.AxisXYScale)
                Dim loc1pt As PointF = loc1_Object.Transform(Me.ZedGraphControl1.GraphPane)
                Dim loc2pt As PointF = Loc2_Object.Transform(Me.ZedGraphControl1.GraphPane)
                Dim d1 As Double = Math.Abs(loc2pt.Y - loc1pt.Y)
                Exit For
            End If
        Next
        ' Previous guide lines are removed on every mouse move, so only the current pair is shown.
        Me.ZedGraphControl1.GraphPane.GraphObjList.Clear()
        ' The guides and readout appear only between the first segment's start strain and the last
        ' segment's end strain.
        If xValue >= Me.materialToDraw.Segments(0).eStart And _
           xValue <= Me.materialToDraw.Segments(Me.materialToDraw.Segments.Count - 1).eEnd Then
            Dim minX As Double = Me.ZedGraphControl1.GraphPane.XAxis.Scale.Min
            Dim minY As Double = Me.ZedGraphControl1.GraphPane.YAxis.Scale.Min

            Dim aObj1 As ZedGraph.LineObj
            ' With an arrowhead size of 0 these arrow objects draw as plain lines. The first line
            ' runs up from the y-axis minimum to the curve point, and the second runs across from
            ' the x-axis minimum to it.
            aObj1 = New ZedGraph.ArrowObj(Color.Black, 0.0F, xValue, minY, xValue, f)
            aObj1.Line.Style = System.Drawing.Drawing2D.DashStyle.Dash
            Me.ZedGraphControl1.GraphPane.GraphObjList.Add(aObj1)

            Dim aObj2 As ZedGraph.LineObj
            aObj2 = New ZedGraph.ArrowObj(Color.Black, 0.0F, minX, f, xValue, f)
            aObj2.Line.Style = System.Drawing.Drawing2D.DashStyle.Dash
            Me.ZedGraphControl1.GraphPane.GraphObjList.Add(aObj2)
            Me.ZedGraphControl1.Invalidate()
            Me.ZedGraphControl1.Refresh()

            Return (NumberFormatter.Number.ConvertToString(xValue) & ", " &
                    NumberFormatter.Number.ConvertToString(f) & " " &
                    Units.Stress_string)
        Else
            Me.ZedGraphControl1.Refresh()
            Return ""
        End If

    End Function
    ''' <summary>
    ''' Affects display only: when a bound value is being turned into text, the Double is formatted
    ''' through NumberFormatter. Conversions to any other type pass through unchanged.
    ''' </summary>
    Private Sub FormatDoubleValue(ByVal sender As Object, ByVal cevent As System.Windows.Forms.ConvertEventArgs)
        If cevent.DesiredType Is GetType(String) Then
            cevent.Value = NumberFormatter.Number.ConvertToString(CDbl(cevent.Value))
        End If
    End Sub
    ''' <summary>
    ''' Re-sorts both lists and rebinds their list boxes while keeping the same trilinear material
    ''' selected, found by name. It must run after any rename, add or delete so that the lists stay
    ''' alphabetical.
    ''' </summary>
    Private Sub UpdateListBoxDataBindings()
        Dim selectedMaterialName As String = ""
        If Me.BindingContext(OtherMaterialsTrilinear).Position > -1 Then
            ' Reading Current as OtherMaterial works for trilinear items, because
            ' TrilinearMaterial is an OtherMaterial.
            Dim selectedMaterial As OtherMaterial = Me.BindingContext(Me.OtherMaterialsTrilinear).Current
            selectedMaterialName = selectedMaterial.NameUI
        End If
        Me.OtherMaterialsTrilinear.Sort(TypeDescriptor.GetProperties(GetType(TrilinearMaterial))("NameUI"), ListSortDirection.Ascending)
        ' Clearing DataSource before assigning it again forces the list box to re-read the newly
        ' sorted list.
        Me.ListBox1.DataSource = Nothing
        Me.ListBox1.DisplayMember = "NameUI"
        Me.ListBox1.DataSource = Me.OtherMaterialsTrilinear
        Me.ListBox1.SelectedIndex = OtherMaterialsTrilinear.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(OtherMaterial))("NameUI"), selectedMaterialName)

        ' The snapshot must be taken before the sort, because the sort's reset notification uses
        ' it to remap figure indices.
        OLD_allMaterialsList = New List(Of MaterialBaseClass)(Me.allMaterialsList)
        allMaterialsList.Sort(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), ListSortDirection.Ascending)
        Me.ListBox2.DataSource = Nothing
        Me.ListBox2.DisplayMember = "NameUI"
        Me.ListBox2.DataSource = Me.allMaterialsList
    End Sub
    ''' <summary>
    ''' Re-evaluates every rule from the text box contents after clearing old marks. When nothing is
    ''' selected it returns early and leaves existing marks as they are. Non-numeric text passes
    ''' through each numeric check because every check is guarded by IsNumeric.
    ''' </summary>
    Private Sub GetErrors()
        If Not Me.BindingContext(OtherMaterialsTrilinear).Position <> -1 Then Exit Sub
        Me.ErrorProvider1.Clear()
        If Me.TextBox4.Text = "" Then
            Me.ErrorProvider1.SetError((Me.TextBox4), "A material name should be specified.")
        ElseIf Me.materialNames().FindAll(Function(otherName As String) otherName = Me.TextBox4.Text).Count > 1 Then
            Me.ErrorProvider1.SetError((Me.TextBox4), "A material with the same name has already been defined.")
        End If

        Dim currentMaterial As TrilinearMaterial = Me.BindingContext(Me.OtherMaterialsTrilinear).Current
        ' Tension rules: E1, ey1, ey2 and emax must not be negative; ey1 ≤ ey2 ≤ emax; emax ≤ 1;
        ' and emax must differ from emin. Example: ey1 0.002 with ey2 0.001 marks both fields.
        If currentMaterial.canTakeTension Then
            If IsNumeric(Me.TextBox1.Text) AndAlso CDbl(Me.TextBox1.Text) < 0 Then
                Me.ErrorProvider1.SetError((Me.TextBox1), "Elasticity modulus should be positive.")
            End If
            If IsNumeric(Me.TextBox7.Text) AndAlso CDbl(Me.TextBox7.Text) < 0 Then
                Me.ErrorProvider1.SetError((Me.TextBox7), "Strain should be positive.")
            End If
            If IsNumeric(Me.TextBox5.Text) AndAlso CDbl(Me.TextBox5.Text) < 0 Then
                Me.ErrorProvider1.SetError((Me.TextBox5), "Strain should be positive.")
            End If
            If IsNumeric(Me.TextBox2.Text) AndAlso CDbl(Me.TextBox2.Text) < 0 Then
                Me.ErrorProvider1.SetError((Me.TextBox2), "Strain should be positive.")
            End If
            If IsNumeric(Me.TextBox5.Text) And IsNumeric(Me.TextBox7.Text) Then
                If CDbl(Me.TextBox5.Text) < CDbl(Me.TextBox7.Text) Then
                    Me.ErrorProvider1.SetError((Me.TextBox7), "ey2 should be greater than ey1.")
                    Me.ErrorProvider1.SetError((Me.TextBox5), "ey2 should be greater than ey1.")
                End If
            End If
            If IsNumeric(Me.TextBox2.Text) And IsNumeric(Me.TextBox5.Text) Then
                If CDbl(Me.TextBox2.Text) < CDbl(Me.TextBox5.Text) Then
                    Me.ErrorProvider1.SetError((Me.TextBox5), "ey max should be greater than ey2.")
                    Me.ErrorProvider1.SetError((Me.TextBox2), "ey max should be greater than ey2.")
                End If
            End If
            ' This check reads the compression-side emin box even when compression is switched
            ' off.
            If IsNumeric(Me.TextBox2.Text) AndAlso IsNumeric(Me.TextBox10.Text) AndAlso CDbl(Me.TextBox2.Text) = CDbl(Me.TextBox10.Text) Then
                Me.ErrorProvider1.SetError((Me.TextBox2), "Minimum and maximum strains cannot be equal.")
            End If
            If IsNumeric(Me.TextBox2.Text) AndAlso CDbl(Me.TextBox2.Text) > 1.0 Then
                Me.ErrorProvider1.SetError((Me.TextBox2), "Maximum strain cannot be greater than 1.0.")
            End If
        End If

        ' Compression rules mirror the tension rules with the signs reversed: strains must not be
        ' positive, emin ≤ ey2 ≤ ey1, and emin ≥ -1. They apply only to a non-symmetric material
        ' that can take compression.
        If Not currentMaterial.isSymmetric And currentMaterial.canTakeCompression Then
            If IsNumeric(Me.TextBox11.Text) AndAlso CDbl(Me.TextBox11.Text) < 0 Then
                Me.ErrorProvider1.SetError((Me.TextBox11), "Elasticity modulus should be positive.")
            End If
            If IsNumeric(Me.TextBox8.Text) AndAlso CDbl(Me.TextBox8.Text) > 0 Then
                Me.ErrorProvider1.SetError((Me.TextBox8), "Strain should be negative.")
            End If
            If IsNumeric(Me.TextBox3.Text) AndAlso CDbl(Me.TextBox3.Text) > 0 Then
                Me.ErrorProvider1.SetError((Me.TextBox3), "Strain should be negative.")
            End If
            If IsNumeric(Me.TextBox10.Text) AndAlso CDbl(Me.TextBox10.Text) > 0 Then
                Me.ErrorProvider1.SetError((Me.TextBox10), "Strain should be negative.")
            End If
            If IsNumeric(Me.TextBox3.Text) And IsNumeric(Me.TextBox8.Text) Then
                If CDbl(Me.TextBox3.Text) > CDbl(Me.TextBox8.Text) Then
                    Me.ErrorProvider1.SetError((Me.TextBox8), "ey2 should be less than ey1.")
                    Me.ErrorProvider1.SetError((Me.TextBox3), "ey2 should be less than ey1.")
                End If
            End If
            If IsNumeric(Me.TextBox10.Text) And IsNumeric(Me.TextBox3.Text) Then
                If CDbl(Me.TextBox10.Text) > CDbl(Me.TextBox3.Text) Then
                    Me.ErrorProvider1.SetError((Me.TextBox3), "ey min should be less than ey2.")
                    Me.ErrorProvider1.SetError((Me.TextBox10), "ey min should be less than ey2.")
                End If
            End If
            If IsNumeric(Me.TextBox2.Text) AndAlso IsNumeric(Me.TextBox10.Text) AndAlso CDbl(Me.TextBox2.Text) = CDbl(Me.TextBox10.Text) Then
                Me.ErrorProvider1.SetError((Me.TextBox10), "Minimum and maximum strains cannot be equal.")
            End If
            If IsNumeric(Me.TextBox10.Text) AndAlso CDbl(Me.TextBox10.Text) < -1.0 Then
                Me.ErrorProvider1.SetError((Me.TextBox10), "Minimum strain cannot be less than -1.0.")
            End If
        End If

        ' Both check boxes are marked when neither tension nor compression is allowed, because
        ' such a material could carry no stress.
        If Not (Me.CheckBox2.Checked Or Me.CheckBox3.Checked) Then
            Me.ErrorProvider1.SetError((Me.CheckBox2), "Material should be able to resist tension or compression stresses.")
            Me.ErrorProvider1.SetError((Me.CheckBox3), "Material should be able to resist tension or compression stresses.")
        End If

    End Sub

    ''' <summary>
    ''' Collects the NameUI of every material in the combined list, including the one being edited.
    ''' </summary>
    Private Function materialNames() As List(Of String)
        Dim returnList As New List(Of String)
        For Each mat As MaterialBaseClass In allMaterialsList
            returnList.Add(mat.NameUI)
        Next
        Return returnList
    End Function
    ''' <summary>
    ''' Builds the map by matching names against the first analysis set only; the result is -1 when
    ''' there is no set or no match. Example: trilinear materials [A, B] and first-set entries [X,
    ''' B, A] give [2, 1].
    ''' </summary>
    Private Sub FindAnalysisParametersIndeces()
        analysisParametersIndeces = New List(Of Integer)

        For Each OtherMat As TrilinearMaterial In Me.OtherMaterialsTrilinear
            Dim index As Integer = -1
            If analysisParameters.Count > 0 Then
                index = analysisParameters(0).AnalysisParams_OtherMaterial.FindIndex(
                    Function(anp As AnalysisParametersOtherMaterial) anp.MaterialName = OtherMat.NameUI)
            End If
            analysisParametersIndeces.Add(index)
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Cancelling the event stops the form from entering its built-in help-cursor mode and opens
    ''' the help file instead.
    ''' </summary>
    Private Sub OtherMaterialTrilinearForm_HelpButtonClicked(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        Call HelpRequest()
        e.Cancel = True
    End Sub
    Private Sub OtherMaterialTrilinearForm_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Call HelpRequest()
    End Sub
    Private Sub HelpRequest()
        ' Opens a fixed topic in the compiled help file located in the application's startup
        ' folder.
        Help.ShowHelp(Me, Application.StartupPath & "\" & "CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "trilinearmaterialsform.htm")
    End Sub


End Class
