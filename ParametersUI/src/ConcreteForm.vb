' Edits the concrete materials of one section through WinForms data binding on concreteList, while
' keeping allMaterialsList and the material positions stored on Figures in step. Load binds every
' edit control to the current item of concreteList. Adding, deleting and library import each
' change both lists and then call UpdateListBoxDataBindings, which re-sorts both lists by NameUI
' and rebinds the two list boxes. Figures hold positions into allMaterialsList, so its ListChanged
' handler shifts or remaps them, using the OLD_allMaterialsList snapshot taken just before
' sorting. GetErrors checks the current item, and ErrorProvider1.Changed turns buttons on or off
' from the result.
Imports System.ComponentModel
Imports Parameters
Imports GeneralTools

Public Class ConcreteForm

    ''' <summary>
    ''' When not empty at Load, the concrete material with this NameUI is selected; otherwise the
    ''' first item is.
    ''' </summary>
    Public matNameToShow As String = ""
    ''' <summary>
    ''' When True, Load disables the editing group and the add, delete, library and Button4 buttons,
    ''' and the ListChanged and ErrorProvider1 handlers keep them disabled.
    ''' </summary>
    Public Locked As Boolean = False
    Public Units As Units

    Public WithEvents concreteList As SortableBindingList(Of ConcreteMaterial)    'This list contains the materials defined in the current section.
    Public WithEvents allMaterialsList As SortableBindingList(Of MaterialBaseClass)   'This list contains ALL active materials.

    ''' <summary>
    ''' Each figure's MaterialIndexProperty is a position in allMaterialsList, with values below
    ''' zero meaning no material; allMaterialsList_ListChanged keeps these positions pointing at the
    ''' same materials.
    ''' </summary>
    Public Figures As List(Of GeometricEntities.IFigure)
    Public ReinforcedConcreteRegulation As Parameters.ReinforcedConcreteRegulation

    ''' <summary>
    ''' Copy of allMaterialsList in its order before the last sort, so that on a Reset an old
    ''' position can be turned into a name and looked up again.
    ''' </summary>
    Private OLD_allMaterialsList As List(Of MaterialBaseClass)

#Region "Form's events"

    Private Sub ConcreteForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing without an explicit result counts as Cancel, so a caller only sees OK when it
        ' was set on purpose.
        If Me.DialogResult = Windows.Forms.DialogResult.None Then Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ConcreteForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Locked Then
            Me.GroupBox1.Enabled = False
            Me.Button1.Enabled = False
            Me.Button2.Enabled = False
            Me.Button4.Enabled = False
            Me.Button6.Enabled = False
        End If

        ' Owner drawing hands the look of the all-materials list to ListBox2_DrawItem.
        ListBox2.DrawMode = DrawMode.OwnerDrawFixed

        UpdateListBoxDataBindings()

        Me.NotesTextBox.DataBindings.Clear()
        ' All bindings use concreteList as their source, so they share one position in the
        ' BindingContext and show whichever item ListBox1 selects.
        Me.NotesTextBox.DataBindings.Add(New Binding("Text", Me.concreteList, "Notes", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.TextBox4.DataBindings.Clear()
        Me.TextBox4.DataBindings.Add(New Binding("Text", Me.concreteList, "NameUI", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.Label7.DataBindings.Clear()
        Me.Label7.DataBindings.Add("BackColor", Me.concreteList, "Color", True, DataSourceUpdateMode.OnPropertyChanged)
        Me.CheckBox2.DataBindings.Clear()
        Me.CheckBox2.DataBindings.Add(New Binding("Checked", Me.concreteList, "Confined", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox1.DataBindings.Clear()
        Me.CheckBox1.DataBindings.Add(New Binding("Checked", Me.concreteList, "UserDefinedElasticityModulus", True, DataSourceUpdateMode.OnPropertyChanged))

        ' The Format handler only shapes the number shown in the box; text typed back is parsed by
        ' the default binding conversion.
        Dim fc_formatHandler As ConvertEventHandler = AddressOf Me.FormatDoubleValue
        Dim fc_Binding As New Binding("Text", Me.concreteList, "fc", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler fc_Binding.Format, fc_formatHandler
        Me.TextBox1.DataBindings.Clear()
        Me.TextBox1.DataBindings.Add(fc_Binding)

        Dim Emat_formatHandler As ConvertEventHandler = AddressOf Me.FormatDoubleValue
        Dim Emat_Binding As New Binding("Text", Me.concreteList, "Euser", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler Emat_Binding.Format, Emat_formatHandler
        Me.TextBox3.DataBindings.Clear()
        Me.TextBox3.DataBindings.Add(Emat_Binding)

        ' Runs before a selection is made, so it sees whatever position the binding starts at.
        GetErrors()
        Me.Label10.Text = Units.Stress_string
        Me.Label12.Text = Units.ElastisityModulus_string

        If matNameToShow <> "" Then
            ListBox1.SelectedIndex = Me.concreteList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass)).Find("NameUI", False), matNameToShow)
        Else
            If ListBox1.Items.Count > 0 Then ListBox1.SelectedIndex = 0
        End If
    End Sub

    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.Click
        If ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' BindingContext writes the new BackColor back to the material's Color property
            ' through the binding on Label7.
            Label7.BackColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub concreteList_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles concreteList.ListChanged
        GetErrors()
        If concreteList.Count = 0 Then
            ErrorProvider1.Clear()
        End If
        ' The editing group and delete button need at least one concrete material and an unlocked
        ' form.
        Me.GroupBox1.Enabled = concreteList.Count > 0 And Not Locked
        Me.Button2.Enabled = concreteList.Count > 0 And Not Locked
    End Sub

    Private Sub allMaterialsList_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles allMaterialsList.ListChanged

        ' After a Reset, any position may have moved. Each figure's old position is read in
        ' OLD_allMaterialsList to get the material name, and that name is found again in the new
        ' order.
        If e.ListChangedType = System.ComponentModel.ListChangedType.Reset Then
            For Each F As GeometricEntities.IFigure In Me.Figures
                If F.MaterialIndexProperty > -1 Then
                    Dim matTag As Integer = Me.allMaterialsList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass)).Find("NameUI", False), Me.OLD_allMaterialsList(F.MaterialIndexProperty).NameUI)
                    F.MaterialIndexProperty = matTag
                End If
            Next
        ElseIf e.ListChangedType = System.ComponentModel.ListChangedType.ItemAdded Then
            Dim counter As Integer = 0
            For Each F As GeometricEntities.IFigure In Me.Figures
                ' An item inserted at NewIndex pushes later items down one place. For example,
                ' with NewIndex 2, a figure at 2 moves to 3 and a figure at 1 stays put.
                If F.MaterialIndexProperty >= e.NewIndex Then
                    F.MaterialIndexProperty += 1
                End If
                counter += 1
            Next
        ElseIf e.ListChangedType = System.ComponentModel.ListChangedType.ItemDeleted Then
            Dim counter As Integer = 0
            For Each F As GeometricEntities.IFigure In Me.Figures
                ' Removing an item pulls later items up one place. For example, with NewIndex 2, a
                ' figure at 3 moves to 2. Button2 refuses to delete a material marked
                ' AssignedToEntity.
                If F.MaterialIndexProperty >= e.NewIndex Then
                    F.MaterialIndexProperty -= 1
                End If
                counter += 1
            Next
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' The modulus label, unit label and text box are shown only when the user supplies the
        ' modulus.
        Me.Label12.Visible = Me.CheckBox1.Checked
        Me.Label3.Visible = Me.CheckBox1.Checked
        Me.TextBox3.Visible = Me.CheckBox1.Checked
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        GetErrors()
    End Sub

    Private Sub ListBox2_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox2.DrawItem
        e.DrawBackground()
        If e.Index <> -1 Then
            ' A selected row is painted with the list's normal background, so the selection is not
            ' highlighted.
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                Using bg As New SolidBrush(ListBox2.BackColor)
                    e.Graphics.FillRectangle(bg, e.Bounds)
                End Using
            End If
            Using br As New SolidBrush(Color.Black)
                e.Graphics.DrawString(ListBox2.GetItemText(ListBox2.Items(e.Index)), e.Font, br, e.Bounds)
            End Using
            e.DrawFocusRectangle()
        End If
    End Sub

#End Region

#Region "Button's events"

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Add new concrete material.
        Dim newMaterial As New Parameters.ConcreteMaterial
        ' Only used when nothing is selected; otherwise the whole material is replaced below by a
        ' clone of the selected one, units included.
        newMaterial.units = Me.Units.Clone
        'If the concreteList has at least one element...
        If Me.concreteList.Count > 0 Then
            'Check if an item is selected in the listbox.
            If Me.BindingContext(Me.concreteList).Position > -1 Then
                ' A new material starts as a copy of the selected one, so its properties are
                ' inherited and only the fields reset below differ.
                newMaterial = CType(Me.BindingContext(Me.concreteList).Current, ConcreteMaterial).Clone()
            End If
        End If
        ' The name is made unique against every material, not only the concrete ones.
        newMaterial.NameUI = Tools.FindNextAvailableName(materialNames(), "Concrete ")
        newMaterial.Regulation = "None"
        ' A copied default or assigned material would otherwise carry flags that block its
        ' deletion.
        newMaterial.IsDefault = False
        newMaterial.AssignedToEntity = False
        Me.concreteList.Add(newMaterial)
        ' The same object goes into both lists; the ItemAdded event on allMaterialsList shifts
        ' figure positions at or after the new index.
        Me.allMaterialsList.Add(newMaterial)
        UpdateListBoxDataBindings()
        ' Sorting changed the order, so the new item is found by name rather than by position.
        ListBox1.SelectedIndex = Me.concreteList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(ConcreteMaterial)).Find("NameUI", False), newMaterial.NameUI)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        'Delete selected concrete material. If no material is selected, do nothing.
        If MessageBox.Show("Are you sure, do you want to delete current material?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub
        ' ListBox1 is bound to concreteList, so its selected index is also the position in
        ' concreteList.
        Dim index As Integer = Me.ListBox1.SelectedIndex
        If index > -1 Then
            With Me.concreteList(index)
                If .IsDefault Then
                    MessageBox.Show("Current material property cannot be deleted, since it is a default material!", "Cannot delete material", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf .AssignedToEntity Then
                    MessageBox.Show("Current material property cannot be deleted, since it has been assigned to a part of the section!", "Cannot delete material", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End With
            ' The two lists are ordered differently, so the item is found in allMaterialsList by
            ' name; GetErrors flags duplicate names, which keeps this match to one material.
            Dim matTag As Integer = Me.allMaterialsList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass)).Find("NameUI", False), Me.concreteList(index).NameUI)
            If matTag > -1 Then Me.allMaterialsList.RemoveAt(matTag)
            Me.concreteList.RemoveAt(index)
            UpdateListBoxDataBindings()
            ' The same slot is kept selected, or the previous one if the last item went. With
            ' three items, deleting index 2 leaves two items and selects 1; deleting the only item
            ' selects -1.
            If index < ListBox1.Items.Count Then
                ListBox1.SelectedIndex = index
            Else
                ListBox1.SelectedIndex = index - 1
            End If
        End If
    End Sub

    Private Sub TextBox4_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox4.Validating
        ' Keeps focus in the name box while its error is set, so the user cannot leave an empty or
        ' duplicate name.
        If ErrorProvider1.GetError(TextBox4).Length > 0 Then e.Cancel = True
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        ' The name is committed at this point, so the lists are re-sorted to put it in its place.
        UpdateListBoxDataBindings()
    End Sub

    Private Sub ErrorProvider1_Changed(ByVal sender As Object, ByVal hasErrors As Boolean) Handles ErrorProvider1.Changed
        Me.Button4.Enabled = Not ErrorProvider1.HasErrors() And Not Locked
        Me.Button1.Enabled = Not ErrorProvider1.HasErrors() And Not Locked
        ' The list is locked whatever Locked says, so the selection cannot move away from an item
        ' that still has errors.
        Me.ListBox1.Enabled = Not ErrorProvider1.HasErrors()
    End Sub

    Private Sub FormatDoubleValue(ByVal sender As Object, ByVal cevent As ConvertEventArgs)
        If cevent.DesiredType Is GetType(String) Then
            ' Applies only when formatting for display; values going to the material are left as
            ' they are.
            cevent.Value = NumberFormatter.Number.ConvertToString(CDbl(cevent.Value))
        End If
    End Sub

#End Region

#Region "Functions and Subs"

    Private Sub UpdateListBoxDataBindings()
        Dim str As String = ""
        ' The current name is kept because after sorting the same position may hold a different
        ' material.
        If Me.BindingContext(Me.concreteList).Position > -1 Then str = CType(Me.BindingContext(Me.concreteList).Current, ConcreteMaterial).NameUI
        Me.concreteList.Sort(TypeDescriptor.GetProperties(GetType(ConcreteMaterial)).Find("NameUI", False), System.ComponentModel.ListSortDirection.Ascending)
        ' Clearing DataSource before assigning it again makes the list box reload items in the new
        ' sorted order.
        Me.ListBox1.DataSource = Nothing
        Me.ListBox1.DisplayMember = "NameUI"
        Me.ListBox1.DataSource = Me.concreteList
        Me.ListBox1.SelectedIndex = Me.concreteList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(OtherMaterial)).Find("NameUI", False), str)
        ' Must be taken before the sort below, because allMaterialsList_ListChanged reads old
        ' positions from it on Reset.
        Me.OLD_allMaterialsList = New List(Of MaterialBaseClass)(allMaterialsList)
        Me.allMaterialsList.Sort(TypeDescriptor.GetProperties(GetType(MaterialBaseClass)).Find("NameUI", False), System.ComponentModel.ListSortDirection.Ascending)
        Me.ListBox2.DataSource = Nothing
        Me.ListBox2.DisplayMember = "NameUI"
        Me.ListBox2.DataSource = Me.allMaterialsList
    End Sub

    Private Sub GetErrors()
        ' Does nothing when there is no current item, so ErrorProvider1 keeps its errors until
        ' concreteList_ListChanged clears them on an empty list.
        If Me.BindingContext(Me.concreteList).Position <> -1 Then
            Me.ErrorProvider1.Clear()
            If Me.TextBox4.Text = "" Then ' check empty name error
                ErrorProvider1.SetError(Me.TextBox4, "A material name should be specified.")
            Else  'check if there another material with the same name, which is an error
                ' The current material's own name is in the list, so a count above 1 means another
                ' material shares it.
                Dim counter = Me.materialNames.FindAll(Function(otherName As String) otherName = Me.TextBox4.Text).Count
                If counter > 1 Then
                    ErrorProvider1.SetError(Me.TextBox4, "A material with the same name has already been defined.")
                End If
            End If
            'check if concrete strength is > 0
            If IsNumeric(Me.TextBox1.Text) Then
                ' Text that is not numeric is not flagged here; only numbers at or below zero are.
                If CDbl(Me.TextBox1.Text) <= 0 Then
                    ErrorProvider1.SetError(Me.TextBox1, "Characteristic compressive strength should be greater than zero.")
                End If
            End If
            'check if elasticity modulus is > 0
            If Me.CheckBox1.Checked And IsNumeric(Me.TextBox3.Text) Then
                If CDbl(Me.TextBox3.Text) <= 0 Then
                    ErrorProvider1.SetError(Me.TextBox3, "Elasticity modulus should be greater than zero.")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Names of all materials, in the current order of allMaterialsList.
    ''' </summary>
    Private Function materialNames() As List(Of String)
        Dim lstMatNames As New List(Of String)
        For Each mat In allMaterialsList
            lstMatNames.Add(mat.NameUI)
        Next
        Return lstMatNames
    End Function

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim library As New ConcreteLibraryForm
        library.Units = Me.Units

        If library.ShowDialog() = DialogResult.OK Then
            Dim lastSelectedMaterial As String = ""
            ' Either every material in the library's current list is imported, or only those whose
            ' grid rows are selected.
            If library.insertAllConcreteMaterials Then
                For Each mat In library.currentList.concMats
                    Dim matClone As ConcreteMaterial = mat.Clone

                    ' A name already used by any material gets a "-" suffix; all material names are
                    ' checked here.
                    If materialNames().Contains(matClone.NameUI) Then
                        ' The names are read again each time round, so materials added earlier in
                        ' the same import also count when a free name is picked.
                        matClone.NameUI = Tools.FindNextAvailableName(materialNames(), matClone.NameUI & "-")
                    End If
                    lastSelectedMaterial = matClone.NameUI
                    Me.concreteList.Add(matClone)
                    Me.allMaterialsList.Add(matClone)
                Next
            ElseIf library.insertSelectedMaterials Then
                Dim counter As Integer = 0
                ' counter ties each grid row to the concMats item at the same position, so rows
                ' must be in the same order as concMats.
                For Each row As DataGridViewRow In library.DataGridView1.Rows
                    If row.Selected Then
                        Dim matClone As ConcreteMaterial = library.currentList.concMats(counter).Clone

                        If materialNames().Contains(matClone.NameUI) Then matClone.NameUI = Tools.FindNextAvailableName(materialNames(), matClone.NameUI & "-")
                        lastSelectedMaterial = matClone.NameUI
                        Me.concreteList.Add(matClone)
                        Me.allMaterialsList.Add(matClone)
                    End If
                    counter += 1
                Next
            End If
            UpdateListBoxDataBindings()
            ' The last imported material is selected, found by name after sorting.
            Me.ListBox1.SelectedIndex = Me.concreteList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(ConcreteMaterial)).Find("NameUI", False), lastSelectedMaterial)
        End If
    End Sub

#End Region


#Region "Help"
    Private Sub ConcreteForm_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        HelpRequest()
        ' Cancelling the event stops the default help-button behaviour once the help file has been
        ' opened.
        e.Cancel = True
    End Sub

    Private Sub ConcreteForm_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        HelpRequest()
    End Sub

    Private Sub HelpRequest()
        ' Opens the concrete form topic in the help file that sits in the application's startup
        ' folder.
        Help.ShowHelp(Me, Application.StartupPath & "\CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "concreteform.htm")
    End Sub
#End Region

End Class
