''' <summary>
''' Edits a list of reinforcement materials through bound text boxes and ListBox1, and mirrors every
''' add and delete into a combined list of all materials shown in ListBox2. Figures refer to
''' materials by integer position in that combined list, so its ListChanged handler shifts or remaps
''' those positions on each insert, delete or reset. Sorting happens in UpdateListBoxDataBindings,
''' which first snapshots the old order into OLD_allMaterialsList for that remapping. GetErrors
''' writes validation messages into ErrorProvider1, and its Changed event disables Accept, New and
''' list navigation while any message stands.
''' </summary>
Public Class ReinforcementForm

    ''' <summary>
    ''' When not empty at load, ListBox1 selects the reinforcement whose NameUI equals this value.
    ''' </summary>
    Public matNameToShow As String = "" ' Inserit this property to show specific item when form shows up (This is used by the DetailedMaterialsForm)
    ''' <summary>
    ''' Read at load and again whenever list or error state recomputes enable flags, so editing
    ''' buttons stay off while locked; Button6 is only switched off at load.
    ''' </summary>
    Public Locked As Boolean = False
    Public Units As Parameters.Units
    ''' <summary>
    ''' Materials created or imported here are added as the same object to both this list and
    ''' allMaterialsList.
    ''' </summary>
    Public WithEvents reinforcementList As GeneralTools.SortableBindingList(Of Parameters.ReinforcementMaterial)
    Public WithEvents allMaterialsList As GeneralTools.SortableBindingList(Of Parameters.MaterialBaseClass)
    ''' <summary>
    ''' Each figure's MaterialIndexProperty is a position in allMaterialsList; values below zero
    ''' mean no material is assigned.
    ''' </summary>
    Public Figures As List(Of GeometricEntities.IFigure)
    ''' <summary>
    ''' Every set here is checked against the yield strain of the current material in GetErrors.
    ''' </summary>
    Public analysisParams As GeneralTools.SortableBindingList(Of Parameters.AnalysisParameters)

    ''' <summary>
    ''' Copy of allMaterialsList taken just before it is sorted, so a Reset can turn each figure's
    ''' old position into a name and look that name up again.
    ''' </summary>
    Private OLD_allMaterialsList As List(Of Parameters.MaterialBaseClass)

    ''' <summary>
    ''' Closing without any button having set a result, such as from the title bar, is reported to
    ''' the caller as Cancel.
    ''' </summary>
    Private Sub ReinforcementForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Check DialogResult
        If Me.DialogResult = Windows.Forms.DialogResult.None Then Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Order matters: the list box is bound and sorted before the text bindings are made, and
    ''' GetErrors runs only after the text boxes hold the current item's values.
    ''' </summary>
    Private Sub ReinforcementForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Locked = True Then
            GroupBox2.Enabled = False
            Button1.Enabled = False ' Button New
            Button2.Enabled = False ' Button Delete
            Button4.Enabled = False ' Button Accept
            Button6.Enabled = False ' Button Load from library
        End If
        ' Set ListBox2 (cannot do that in designer)
        Me.ListBox2.DrawMode = DrawMode.OwnerDrawFixed
        ' Also takes the first OLD_allMaterialsList snapshot, which the Reset handler needs before
        ' any later sort.
        UpdateListBoxDataBindings()
        ' DataBinding stuff
        Me.NotesTextBox.DataBindings.Clear()
        ' Each binding writes back on every change of the control, so the current material updates
        ' while typing; Clear first keeps one binding per property.
        Me.NotesTextBox.DataBindings.Add(New Binding("Text", reinforcementList, "Notes", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.TextBox5.DataBindings.Clear()
        Me.TextBox5.DataBindings.Add(New Binding("Text", reinforcementList, "NameUI", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.Label2.DataBindings.Clear()
        ' Binding BackColor means a colour picked in Label2_Click reaches the current material's
        ' Color.
        Me.Label2.DataBindings.Add("BackColor", reinforcementList, "Color", True, DataSourceUpdateMode.OnPropertyChanged)
        ' fy goes through FormatDoubleValue for display, while text typed by the user is parsed
        ' back with the default conversion.
        Dim myBinding As New Binding("Text", reinforcementList, "fy", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding.Format, AddressOf FormatDoubleValue
        Me.TextBox7.DataBindings.Clear()
        Me.TextBox7.DataBindings.Add(myBinding)
        ' Get possible error data
        GetErrors()
        ' Set Units strings
        Me.Label10.Text = Units.Stress_string
        ' Select corresponding item in listbox
        If Me.matNameToShow <> "" Then
            ' Selects by NameUI because the list was just sorted and positions no longer match any
            ' order the caller knew.
            Me.ListBox1.SelectedIndex = Me.reinforcementList.FindIndexByProperty(ComponentModel.TypeDescriptor.GetProperties(GetType(Parameters.MaterialBaseClass))("NameUI"), Me.matNameToShow)
        End If
    End Sub

    Private Sub Label2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.Click
        ' The label's BackColor is bound, so setting it here stores the colour on the current
        ' material.
        If Me.ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.Label2.BackColor = Me.ColorDialog1.Color
        End If
    End Sub

    ''' <summary>
    ''' Revalidates after any change to the reinforcement list.
    ''' </summary>
    Private Sub ReinforcementList_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles reinforcementList.ListChanged
        GetErrors()
        ' With an empty list GetErrors exits before clearing, so stale messages must be cleared
        ' here.
        If Me.reinforcementList.Count = 0 Then
            Me.ErrorProvider1.Clear()
        End If
        ' The edit group and Delete button need at least one material and an unlocked form.
        Me.GroupBox2.Enabled = (Me.reinforcementList.Count > 0) And Me.Locked <> True
        Me.Button2.Enabled = (Me.reinforcementList.Count > 0) And Me.Locked <> True ' disabling the button Delete when counter = 0
    End Sub

    ' Handler for the allMaterialsList_ListChanged event
    Private Sub allMaterialsList_ListChanged(sender As Object, e As ComponentModel.ListChangedEventArgs) Handles allMaterialsList.ListChanged
        ' On Reset the order may be entirely different, so each figure's old position is mapped to
        ' a name through the snapshot and searched for in the new order; a figure at old position
        ' 2 holding "B" gets 0 if "B" now sorts first.
        If e.ListChangedType = ComponentModel.ListChangedType.Reset Then
            ' A change has occured in the list
            ' Find correct index of the material corresponding to each Figure (based on Name property)
            For Each myFig As GeometricEntities.IFigure In Me.Figures
                ' Only figures with an assigned material are remapped.
                If myFig.MaterialIndexProperty > -1 Then ' Something should be done only if current figure has assigned material
                    ' The figure holds de index of the corresponding material
                    Dim index As Integer = Me.allMaterialsList.FindIndexByProperty(ComponentModel.TypeDescriptor.GetProperties(GetType(Parameters.MaterialBaseClass))("NameUI"), Me.OLD_allMaterialsList.Item(myFig.MaterialIndexProperty).NameUI)
                    myFig.MaterialIndexProperty = index
                End If
            Next
        ElseIf e.ListChangedType = ComponentModel.ListChangedType.ItemAdded Then
            ' An item has been added to the list
            Dim counter As Integer = 0
            ' On insertion every position at or above the new index moves up by one; with a new
            ' item at 3, a figure at 3 becomes 4.
            For Each myFig As GeometricEntities.IFigure In Me.Figures
                If myFig.MaterialIndexProperty >= e.NewIndex Then
                    ' Update Figure's MaterialIndexProperty
                    myFig.MaterialIndexProperty += 1
                End If
                counter += 1
            Next
        ElseIf e.ListChangedType = ComponentModel.ListChangedType.ItemDeleted Then
            ' An item has been deleted from the list
            Dim counter As Integer = 0
            For Each myFig As GeometricEntities.IFigure In Me.Figures
                ' On deletion positions at or above the removed index move down by one; removing
                ' index 2 turns a figure at 5 into 4.
                If myFig.MaterialIndexProperty >= e.NewIndex Then
                    ' Update Figure's MaterialIndexProperty
                    myFig.MaterialIndexProperty -= 1
                End If
                counter += 1
            Next
        End If
    End Sub

    ' Handler for the ListBox1_SelectedIndexChanged event
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' A new selection changes the current item, so its fields are revalidated.
        GetErrors()
    End Sub

    ''' <summary>
    ''' Owner-drawn so a selected row is repainted in the normal background, leaving ListBox2
    ''' without a visible highlight; DrawMode is set in the Load handler.
    ''' </summary>
    Private Sub ListBox2_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox2.DrawItem
        e.DrawBackground()
        ' An index of -1 arrives when there is nothing to draw, such as an empty list.
        If e.Index = -1 Then Exit Sub
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            Using bgBrush As New SolidBrush(Me.ListBox2.BackColor)
                e.Graphics.FillRectangle(bgBrush, e.Bounds)
            End Using
        End If

        ' Draw the string
        Using br As New SolidBrush(Drawing.Color.Black)
            e.Graphics.DrawString(Me.ListBox2.GetItemText(Me.ListBox2.Items(e.Index)), e.Font, br, e.Bounds)
        End Using

        ' Draw the focus rectangle
        e.DrawFocusRectangle()
    End Sub

    ''' <summary>
    ''' Creates a new material as a clone of the current reinforcement when one is selected,
    ''' otherwise a default one with a copy of the form's units; the copy is always non-default and
    ''' unassigned.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Cloning a material, if one is selected
        Dim currentMat As New Parameters.ReinforcementMaterial
        currentMat.units = Units.Clone
        If Me.reinforcementList.Count > 0 Then
            If Me.BindingContext(Me.reinforcementList).Position > -1 Then
                currentMat = CType(Me.BindingContext(Me.reinforcementList).Current, Parameters.ReinforcementMaterial).Clone
            End If
        End If
        ' The name is chosen against all material names, not only reinforcement ones, so it cannot
        ' clash with any material in the section.
        currentMat.NameUI = GeneralTools.Tools.FindNextAvailableName(materialNames, "Reinforcement ")
        currentMat.Regulation = "None"
        currentMat.IsDefault = False
        currentMat.AssignedToEntity = False
        Me.reinforcementList.Add(currentMat)
        ' This Add raises ItemAdded on allMaterialsList, so figure positions shift before the
        ' following sort remaps them again.
        Me.allMaterialsList.Add(currentMat)
        UpdateListBoxDataBindings()
        ' Positions change with the sort, so the new material is found again by name.
        Me.ListBox1.SelectedIndex = Me.reinforcementList.FindIndexByProperty(ComponentModel.TypeDescriptor.GetProperties(GetType(Parameters.ReinforcementMaterial))("NameUI"), currentMat.NameUI)
    End Sub

    ''' <summary>
    ''' Default materials and materials assigned to a part of the section are refused; anything else
    ''' is removed from both lists.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If MessageBox.Show("Are you sure, do you want to delete current material?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub ' Do nothing...
        Dim indexToDelete As Integer = Me.ListBox1.SelectedIndex
        If indexToDelete > -1 Then
            Dim currentMat As Parameters.ReinforcementMaterial = Me.reinforcementList.Item(indexToDelete)
            If currentMat.IsDefault Then
                MessageBox.Show("Current material property cannot be deleted, since it is a default material!", "Cannot delete material", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub ' Do nothing...
            ElseIf currentMat.AssignedToEntity Then
                MessageBox.Show("Current material property cannot be deleted, since it has been assigned to a part of the section!", "Cannot delete material", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub ' Do nothing...
            Else
                ' The two lists have different orders, so the same material is located in
                ' allMaterialsList by its name.
                Dim indexOfMaterialToDelete As Integer = Me.allMaterialsList.FindIndexByProperty(ComponentModel.TypeDescriptor.GetProperties(GetType(Parameters.MaterialBaseClass))("NameUI"), Me.reinforcementList.Item(indexToDelete).NameUI)
                If indexOfMaterialToDelete > -1 Then
                    ' Removing here raises ItemDeleted, which shifts figure positions above this
                    ' one down.
                    Me.allMaterialsList.RemoveAt(indexOfMaterialToDelete)
                End If
                Me.reinforcementList.RemoveAt(indexToDelete)
                UpdateListBoxDataBindings()
                ' Keeps the same position selected, or the previous one when the last row was
                ' removed; deleting index 2 of three rows selects index 1.
                If indexToDelete < Me.ListBox1.Items.Count Then
                    Me.ListBox1.SelectedIndex = indexToDelete
                Else
                    Me.ListBox1.SelectedIndex = indexToDelete - 1
                End If
            End If
            currentMat = Nothing
        End If
    End Sub

    ''' <summary>
    ''' While the name box carries an error, focus cannot leave it, so the user cannot move to
    ''' another material with a missing or duplicate name.
    ''' </summary>
    Private Sub TextBox5_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox5.Validating
        If Me.ErrorProvider1.GetError(Me.TextBox5).Length > 0 Then
            e.Cancel = True
        End If
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        ' A changed name can change the sort order, so both lists are sorted and rebound.
        UpdateListBoxDataBindings()
    End Sub

    Private Sub ErrorProvider1_Changed(ByVal sender As Object, ByVal hasErrros As Boolean) Handles ErrorProvider1.Changed
        ' Any error disables Accept, New and ListBox1, so the current material must be fixed
        ' before leaving it.
        Me.Button4.Enabled = (Not Me.ErrorProvider1.HasErrors) And Me.Locked <> True
        Me.Button1.Enabled = (Not Me.ErrorProvider1.HasErrors) And Me.Locked <> True
        Me.ListBox1.Enabled = (Not Me.ErrorProvider1.HasErrors)
    End Sub

    ''' <summary>
    ''' Only the conversion to display text is changed; other target types pass through untouched.
    ''' </summary>
    Private Sub FormatDoubleValue(ByVal sender As Object, ByVal cevent As System.Windows.Forms.ConvertEventArgs)
        If cevent.DesiredType Is GetType(String) Then
            cevent.Value = NumberFormatter.Number.ConvertToString(CDbl(cevent.Value))
        End If
    End Sub

    ''' <summary>
    ''' Remembers the current material's name, sorts and rebinds both list boxes, then reselects
    ''' that material by name.
    ''' </summary>
    Private Sub UpdateListBoxDataBindings()
        ' Rebinding the ListBox in case of addition/deletion of new parameters
        Dim NameOfMaterialCurrentlySelected As String = ""
        If Me.BindingContext(reinforcementList).Position > -1 Then
            NameOfMaterialCurrentlySelected = CType(Me.BindingContext(reinforcementList).Current, Parameters.ReinforcementMaterial).NameUI
        End If
        ' Sorting the reinforcementList
        Me.reinforcementList.Sort(ComponentModel.TypeDescriptor.GetProperties(GetType(Parameters.ReinforcementMaterial))("NameUI"), ComponentModel.ListSortDirection.Ascending)
        ' The binding of reinforcementList list of ListBox1 (DisplayMember should remain as is, not resetting it on the fly!
        Me.ListBox1.DataSource = Nothing
        ' DisplayMember is set between clearing and reassigning DataSource.
        Me.ListBox1.DisplayMember = "NameUI" ' Solves the problem with the tooltip
        Me.ListBox1.DataSource = Me.reinforcementList
        Me.ListBox1.SelectedIndex = Me.reinforcementList.FindIndexByProperty(ComponentModel.TypeDescriptor.GetProperties(GetType(Parameters.OtherMaterial))("NameUI"), NameOfMaterialCurrentlySelected)

        ' Rebinding the ListBox in case of addition/deletion of new parameters (the same thing with listbox2 in order to keep the allMaterialsList in the correct order)
        ' making a copy of old ordering
        Me.OLD_allMaterialsList = New List(Of Parameters.MaterialBaseClass)(Me.allMaterialsList)
        ' Sorting the allMaterialsList
        Me.allMaterialsList.Sort(ComponentModel.TypeDescriptor.GetProperties(GetType(Parameters.MaterialBaseClass))("NameUI"), ComponentModel.ListSortDirection.Ascending)
        ' The binding of our list of ListBox2 (DisplayMember should remain as is, not resetting it on the fly!
        Me.ListBox2.DataSource = Nothing
        Me.ListBox2.DisplayMember = "NameUI" ' Solves the problem with the tooltip
        Me.ListBox2.DataSource = Me.allMaterialsList
    End Sub

    ''' <summary>
    ''' Clears all messages and rebuilds them for the current material; with no current item nothing
    ''' is changed.
    ''' </summary>
    Private Sub GetErrors()
        If Me.BindingContext(Me.reinforcementList).Position = -1 Then Exit Sub
        ' Reading possible error messages...
        ' first, cleaning the container from old messages
        Me.ErrorProvider1.Clear()
        If Me.TextBox5.Text = "" Then
            Me.ErrorProvider1.SetError(Me.TextBox5, "A material name should be specified.")
        ElseIf Me.materialNames.FindAll(Function(otherName As String) otherName = Me.TextBox5.Text).Count > 1 Then
            Me.ErrorProvider1.SetError(Me.TextBox5, "A material with the same name has already been defined.")
        End If
        ' A yield stress that is not numeric sets no message here.
        If IsNumeric(Me.TextBox7.Text) Then
            ' Exit Sub also skips the strain check, since a non-positive fy makes it meaningless.
            If CDbl(Me.TextBox7.Text) <= 0 Then Me.ErrorProvider1.SetError(Me.TextBox7, "Yield stress should be greater than zero.") : Exit Sub
            ' Checking ultimate strain input in Analysis Parameters (material yield stain should not be greater than this value!)
            Dim errStr As String = ""
            For Each currAnalysisParam As Parameters.AnalysisParameters In Me.analysisParams
                Dim Es As Double = currAnalysisParam.AnalysisParams_ReinforcementData.E
                Dim Esu As Double = currAnalysisParam.AnalysisParams_ReinforcementData.esu ' The ultimate strain
                Dim myFy As Double = CDbl(Me.TextBox7.Text)
                Dim Es_value As Double = Parameters.UnitsConverter.ConvertStress(Es, Me.Units.ElastisityModulus, Parameters.UnitsEnums.getStress_MPa)
                ' Yield strain is fy divided by Es, both converted to MPa; with fy 500 and Es
                ' 200000 the strain is 0.0025, so a set with esu 0.002 is listed.
                If Parameters.UnitsConverter.ConvertStress(myFy, Me.Units.Stress, Parameters.UnitsEnums.getStress_MPa) / Es_value >= Esu Then
                    errStr = errStr & currAnalysisParam.Name & ", " ' The material yield strain is greater than the ultimate strain defined in Analysis Parameters
                End If
            Next
            If errStr <> "" Then
                ' Drops the trailing ", " left by the loop.
                errStr = errStr.Remove(errStr.Length - 2, 2)
                Me.ErrorProvider1.SetError(Me.TextBox7, "Calculated yield strain value should be less than ultimate strain defined in Analysis Parameters. This condition is not satisfied for the following Analysis Parameters Set(s): " & errStr)
            End If
        Else
            Exit Sub ' Do nothing...
        End If
    End Sub

    ''' <summary>
    ''' Names of every material in the section, reinforcement or not, in allMaterialsList order.
    ''' </summary>
    Private Function materialNames() As List(Of String)
        Dim matNames As New List(Of String)
        For Each mat As Parameters.MaterialBaseClass In Me.allMaterialsList
            matNames.Add(mat.NameUI)
        Next
        Return matNames
    End Function

    ''' <summary>
    ''' Imports materials from the library form as clones, either all of them or only the selected
    ''' grid rows, then sorts and selects the last one inserted.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim reinfLibForm As New ReinforcementLibraryForm
        reinfLibForm.Units = Me.Units
        If reinfLibForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim insertedMaterialName As String = ""
            If reinfLibForm.insertAllReinforcementMaterials Then
                For Each mat As Parameters.ReinforcementMaterial In reinfLibForm.currentList.reinfMats
                    Dim myMat As Parameters.ReinforcementMaterial = mat.Clone
                    ' A name clash is checked against all material names in this section. A
                    ' clash gets a "-" suffix name.
                    If Me.materialNames.Contains(myMat.NameUI) Then
                        ' A clashing name gets the next free name built on the original name plus
                        ' "-".
                        myMat.NameUI = GeneralTools.Tools.FindNextAvailableName(materialNames, myMat.NameUI & "-")
                    End If
                    insertedMaterialName = myMat.NameUI
                    Me.reinforcementList.Add(myMat)
                    Me.allMaterialsList.Add(myMat)
                Next
            ElseIf reinfLibForm.insertSelectedMaterials Then
                Dim counter As Integer = 0
                ' counter pairs each grid row with the reinfMats entry at the same position, so
                ' the grid rows must follow the list's order.
                For Each row As DataGridViewRow In reinfLibForm.DataGridView1.Rows
                    If row.Selected = True Then
                        Dim myMat As Parameters.ReinforcementMaterial = reinfLibForm.currentList.reinfMats.Item(counter).Clone
                        If Me.materialNames.Contains(myMat.NameUI) Then
                            myMat.NameUI = GeneralTools.Tools.FindNextAvailableName(materialNames, myMat.NameUI & "-")
                        End If
                        insertedMaterialName = myMat.NameUI
                        Me.reinforcementList.Add(myMat)
                        Me.allMaterialsList.Add(myMat)
                    End If
                    counter += 1
                Next
            End If
            UpdateListBoxDataBindings()
            ' If nothing was inserted the name searched for is empty.
            Me.ListBox1.SelectedIndex = Me.reinforcementList.FindIndexByProperty(ComponentModel.TypeDescriptor.GetProperties(GetType(Parameters.ReinforcementMaterial))("NameUI"), insertedMaterialName)
        End If
    End Sub

    Private Sub ReinforcementForm_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        HelpRequest()
        ' Cancelling keeps the form from entering its help cursor mode after the help file opens.
        e.Cancel = True
    End Sub

    Private Sub ReinforcementForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        HelpRequest()
    End Sub

    Private Sub HelpRequest()
        ' Opens the reinforcement topic of the help file stored beside the executable.
        Help.ShowHelp(Me, Application.StartupPath & "\CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "reinforcementform.htm")
    End Sub
End Class
