' Edits a collection of user-defined materials, each described by a stress-strain curve made of
' segments. The segments are shown in a grid and plotted in a ZedGraph chart. Selecting a material
' in ListBox1 makes it currentMaterial and rebinds the grid to its segments; most edits then call
' ChangeTypes, DrawGraph and GetErrors in turn, to lock unused columns, redraw the curve and
' re-validate. Adding, removing or renaming a material must keep three shared structures in step:
' allMaterialsList, the name-linked entries in each AnalysisParameters, and the material indices
' held by Figures. Locked and any ErrorProvider error disable parts of the editing controls.
Imports Parameters
Imports GeneralTools
Imports UIDataCreator
Imports NumberFormatter

Public Class OtherMaterialGeneralForm

    ''' <summary>
    ''' Name of the material to select when the form loads; an empty string selects the first item
    ''' instead.
    ''' </summary>
    Public matNameToShow As String = ""
    ''' <summary>
    ''' Read in Load, ErrorProvider1_Changed, OtherMaterials_ListChanged and EnableDisableButtons,
    ''' so it must be set before the form is shown to take full effect.
    ''' </summary>
    Public Locked As Boolean = False

    ''' <summary>
    ''' Cloned into each new material, used in the stress column headers and cursor text, and passed
    ''' to the graph data creator.
    ''' </summary>
    Public Units As Units

    ''' <summary>
    ''' Declared WithEvents so its ListChanged handler can rebuild the analysis-parameter index map
    ''' and carry renames into the analysis parameters.
    ''' </summary>
    Public WithEvents OtherMaterials As SortableBindingList(Of OtherMaterial)
    ''' <summary>
    ''' Holds materials of every kind; Figures refer to it by position, so its ListChanged handler
    ''' remaps those positions when it is sorted or changed.
    ''' </summary>
    Public WithEvents allMaterialsList As SortableBindingList(Of MaterialBaseClass)

    ''' <summary>
    ''' Each entry keeps an AnalysisParams_OtherMaterial list whose items are linked to materials
    ''' only by MaterialName.
    ''' </summary>
    Public analysisParameters As SortableBindingList(Of AnalysisParameters)
    ''' <summary>
    ''' Starts as an empty material so SetupGrid can bind the grid before anything is selected;
    ''' after that it is the item chosen in ListBox1.
    ''' </summary>
    Dim currentMaterial As New OtherMaterial
    ''' <summary>
    ''' For each position in OtherMaterials, holds the index of the matching entry in the first
    ''' AnalysisParameters' list, or -1. The same index is applied to every AnalysisParameters, so
    ''' their lists are expected to share one order.
    ''' </summary>
    Dim analysisParametersIndeces As List(Of Integer)

    ''' <summary>
    ''' Each figure's MaterialIndexProperty is a position in allMaterialsList; -1 means it has no
    ''' material.
    ''' </summary>
    Public Figures As List(Of GeometricEntities.IFigure)
    ''' <summary>
    ''' Copy of allMaterialsList taken just before it is sorted, so the Reset handler can look up
    ''' which material a figure's old index named.
    ''' </summary>
    Dim OLD_allMaterialsList As List(Of MaterialBaseClass)

    Public vo As Section.UserViewOptions

    ''' <summary>
    ''' One tooltip shared by all hover handlers and disposed when the form is disposed.
    ''' </summary>
    Dim buttonToolTip As New ToolTip

#Region " Constructors / Destructors"

    Public Sub New()

        InitializeComponent()
        ' ZedGraph calls CursorValueEvent as the mouse moves and shows the string it returns.
        AddHandler ZedGraphControl1.CursorValueEvent, AddressOf CursorValueEvent

    End Sub

#End Region

#Region " Procedures - Form "

    Private Sub OtherMaterialGeneralForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Closing with the window's close box leaves DialogResult at None; mapping that to Cancel
        ' tells the caller the edits were not confirmed.
        If DialogResult = DialogResult.None Then DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub
    Private Sub OtherMaterialGeneralForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A locked form can still be browsed and copied from, but the material group, Button8 and
        ' the add and delete buttons stay disabled.
        If Locked Then

            GroupBox3.Enabled = False
            Button8.Enabled = False

            Button5.Enabled = False
            Button6.Enabled = False

        End If

        ' Owner drawing routes ListBox2 painting through ListBox2_DrawItem.
        ListBox2.DrawMode = DrawMode.OwnerDrawFixed

        ' Sorts both lists and takes the first OLD_allMaterialsList snapshot before any controls
        ' are bound.
        UpdateListBoxDataBindings()

        ' The grid columns must exist before ChangeTypes and GetErrors address cells by column
        ' position.
        SetupGrid()

        ' These bindings and ListBox1 share the CurrencyManager of OtherMaterials, so choosing a
        ' material in the list switches every bound editor. OnPropertyChanged writes each
        ' keystroke back at once, which makes ListChanged and GetErrors react while typing.
        NotesTextBox.DataBindings.Clear()
        NotesTextBox.DataBindings.Add(New Binding("Text", OtherMaterials, "Notes", True, DataSourceUpdateMode.OnPropertyChanged))
        TextBox1.DataBindings.Add("Text", OtherMaterials, "NameUI", True, DataSourceUpdateMode.OnPropertyChanged)
        Label1.DataBindings.Add("BackColor", OtherMaterials, "Color", True, DataSourceUpdateMode.OnPropertyChanged)
        CheckBox4.DataBindings.Add(New Binding("Checked", OtherMaterials, "AllowStrainsOutsideCurve", True, DataSourceUpdateMode.OnPropertyChanged))

        ListBox1.DataSource = OtherMaterials
        ListBox1.DisplayMember = "NameUI"

        ' Without this, the ErrorText that GetErrors sets on cells would not be drawn.
        DataGridView1.ShowCellErrors = True

        EnableDisableButtons()
        GetErrors()

        Tools.CenterButtonsOnControl(Me, Button8, Button7)

        ' Setting SelectedIndex raises ListBox1_SelectedIndexChanged, which loads the chosen
        ' material into the grid and graph.
        If Not matNameToShow = "" Then
            ListBox1.SelectedIndex = OtherMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), matNameToShow)
        Else
            If ListBox1.Items.Count > 0 Then
                ListBox1.SelectedIndex = 0
            End If
        End If

    End Sub

#End Region

#Region " Procedures - Segment (Grid)"

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Deletes every segment whose row has at least one selected cell.
        If MessageBox.Show("Are you sure, do you want to delete the selected stress/strain curve segment(s)?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub

        ' Cell selection and full-row selection are gathered separately and deduplicated, so each
        ' row is removed only once.
        Dim indeces As New List(Of Integer)

        For Each cell As DataGridViewCell In DataGridView1.SelectedCells

            If Not indeces.Contains(cell.RowIndex) Then indeces.Add(cell.RowIndex)

        Next
        For Each row As DataGridViewRow In DataGridView1.SelectedRows

            If Not indeces.Contains(row.Index) Then indeces.Add(row.Index)

        Next

        ' Sorting ascending and subtracting numRemoved accounts for later rows shifting up after
        ' each removal. With rows 1 and 3 selected, row 1 is removed first, then index 3-1=2,
        ' which holds the segment that was row 3.
        indeces.Sort()
        Dim numRemoved As Integer = 0
        For Each index As Integer In indeces

            currentMaterial.Segments.RemoveAt(index - numRemoved)
            numRemoved += 1

        Next

        DrawGraph()
        GetErrors()

    End Sub
    ''' <summary>
    ''' Appends a Linear segment seeded with the last segment's ending strain and stress, or with
    ''' zeros when there are no segments, so it can continue the curve.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim lastStart As Double = 0
        Dim lastEnd As Double = 0

        If currentMaterial.Segments.Count > 0 Then

            lastStart = currentMaterial.Segments(currentMaterial.Segments.Count - 1).eEnd
            lastEnd = currentMaterial.Segments(currentMaterial.Segments.Count - 1).sEnd

        End If

        currentMaterial.Segments.Add(New Material_Segment(Parameters.Material_Segment.SegmentType.Linear, lastStart, lastEnd, 0, 0, 0, 0, 0, 0))

        ' Applies read-only and grey styling to the new row according to its type.
        ChangeTypes()

        DataGridView1.ClearSelection()
        ' Scrolls to the new row and selects it, which raises SelectionChanged and refreshes the
        ' button states.
        DataGridView1.FirstDisplayedScrollingRowIndex = DataGridView1.RowCount - 1
        DataGridView1.Rows(DataGridView1.RowCount - 1).Selected = True

        DrawGraph()
        GetErrors()

    End Sub
    ''' <summary>
    ''' Handles both dirty-state and value-changed events. An edited start point is copied to the
    ''' previous row's end point, and an edited end point to the next row's start point, which keeps
    ''' the continuity that GetErrors checks. The copy reads the bound segment, so it takes effect
    ''' once the cell value is committed. Example: setting row 0's ending strain to 0.003 also sets
    ''' row 1's starting strain to 0.003.
    ''' </summary>
    Private Sub DataGridView1_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.CurrentCellDirtyStateChanged, DataGridView1.CellValueChanged

        Dim rowIndex As Integer = DataGridView1.CurrentCell.RowIndex
        Dim columnIndex As Integer = DataGridView1.CurrentCell.ColumnIndex

        ' Columns follow SetupGrid: 0 type, 1 starting strain, 2 starting stress, 3 ending strain,
        ' 4 ending stress. A type change re-applies column locking straight away, because
        ' ChangeTypes reads the editor text while the cell is still being edited.
        If columnIndex = 0 Then

            ChangeTypes()

        ElseIf columnIndex = 1 Then

            ' The first row has no previous segment to update.
            If rowIndex > 0 Then

                currentMaterial.Segments(rowIndex - 1).eEnd = currentMaterial.Segments(rowIndex).eStart

            End If

        ElseIf columnIndex = 2 Then

            If rowIndex > 0 Then

                currentMaterial.Segments(rowIndex - 1).sEnd = currentMaterial.Segments(rowIndex).sStart

            End If

        ElseIf columnIndex = 3 Then

            ' The last row has no following segment to update.
            If rowIndex < currentMaterial.Segments.Count - 1 Then

                currentMaterial.Segments(rowIndex + 1).eStart = currentMaterial.Segments(rowIndex).eEnd

            End If

        ElseIf columnIndex = 4 Then

            If rowIndex < currentMaterial.Segments.Count - 1 Then

                currentMaterial.Segments(rowIndex + 1).sStart = currentMaterial.Segments(rowIndex).sEnd

            End If

        End If

        DrawGraph()
        GetErrors()

    End Sub

    ''' <summary>
    ''' Only Double values are reformatted through Number.ConvertToString; the type combo column
    ''' keeps its default display.
    ''' </summary>
    Private Sub DataGridView1_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting

        If TypeOf e.Value Is Double Then

            If IsNumeric(e.Value) Then

                e.Value = Number.ConvertToString(CDbl(e.Value))
                e.FormattingApplied = True

            Else

                e.FormattingApplied = False

            End If

        End If

    End Sub
    ''' <summary>
    ''' Text that cannot be converted, such as letters typed into a strain cell, is replaced by 0
    ''' and the grid's default error dialog is not shown.
    ''' </summary>
    Private Sub DataGridView1_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError

        DataGridView1(e.ColumnIndex, e.RowIndex).Value = 0

    End Sub

    Private Sub DataGridView1_RowsRemoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DataGridView1.RowsRemoved

        ' Rows are also removed while the form is being torn down; drawing is skipped then.
        If Not Disposing Then DrawGraph()

    End Sub
    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.SelectionChanged

        EnableDisableButtons()

    End Sub

    ''' <summary>
    ''' Swaps the selected segment with the one above it. EnableDisableButtons enables this button
    ''' only when exactly one row is selected and it is not the first. The moved row is reselected
    ''' so repeated clicks keep moving it. Continuity is not adjusted; GetErrors reports any break.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Dim selectedRowIndex As Integer = DataGridView1.SelectedRows(0).Index

        Dim segment As Material_Segment

        segment = currentMaterial.Segments(selectedRowIndex - 1)
        currentMaterial.Segments(selectedRowIndex - 1) = currentMaterial.Segments(selectedRowIndex)
        currentMaterial.Segments(selectedRowIndex) = segment

        DataGridView1.ClearSelection()
        DataGridView1.FirstDisplayedScrollingRowIndex = selectedRowIndex - 1
        DataGridView1.Rows(selectedRowIndex - 1).Selected = True

        ChangeTypes()

        DrawGraph()
        GetErrors()

    End Sub
    ''' <summary>
    ''' Mirror of Button3_Click, swapping the selected segment with the one below; it is enabled
    ''' only when the selected row is not the last.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Dim selectedRowIndex As Integer = DataGridView1.SelectedRows(0).Index

        Dim segment As Material_Segment

        segment = currentMaterial.Segments(selectedRowIndex + 1)
        currentMaterial.Segments(selectedRowIndex + 1) = currentMaterial.Segments(selectedRowIndex)
        currentMaterial.Segments(selectedRowIndex) = segment

        DataGridView1.ClearSelection()
        DataGridView1.FirstDisplayedScrollingRowIndex = selectedRowIndex + 1
        DataGridView1.Rows(selectedRowIndex + 1).Selected = True

        ChangeTypes()

        DrawGraph()
        GetErrors()

    End Sub

#End Region

#Region " Procedures - OtherMaterials (DataBindings)"

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

        ' The index is -1 while UpdateListBoxDataBindings has the DataSource detached, and the
        ' list may be empty after a deletion; both cases leave the grid unchanged.
        If OtherMaterials.Count > 0 Then

            If ListBox1.SelectedIndex > -1 Then

                currentMaterial = OtherMaterials(ListBox1.SelectedIndex)
                ' Rebinding the grid to the chosen material's segments is what the segment editors
                ' act on, through currentMaterial.
                DataGridView1.DataSource = currentMaterial.Segments

                ChangeTypes()

                DrawGraph()

                GetErrors()

            End If

        End If

    End Sub
    ''' <summary>
    ''' The new BackColor flows back to the current material's Color through the binding set up in
    ''' Load.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then

            Label1.BackColor = ColorDialog1.Color

        End If

    End Sub
    Private Sub OtherMaterials_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles OtherMaterials.ListChanged

        ' Adds, removes, moves and resets can shift positions, so the position-to-entry map is
        ' rebuilt. ItemChanged is skipped because positions stay the same, and a rename updates
        ' the linked entry's name below, so the name lookup stays valid.
        If Not e.ListChangedType = ListChangedType.ItemChanged Then

            FindAnalysisParametersIndeces()

        End If

        ' Cleared first; GetErrors then sets again whatever errors still apply.
        ErrorProvider1.Clear()

        ' Guards against a stale Position left over after an item was removed.
        If BindingContext(OtherMaterials).Position > -1 And BindingContext(OtherMaterials).Position <= OtherMaterials.Count - 1 Then

            GetErrors()

            Dim selectedMaterial As OtherMaterial = BindingContext(OtherMaterials).Current

            ' Only a rename is propagated. The new name is written into each AnalysisParameters
            ' entry at the mapped index, so renaming "Material 2" keeps its analysis settings
            ' linked.
            If e.PropertyDescriptor Is TypeDescriptor.GetProperties(GetType(OtherMaterial))("NameUI") Then

                For Each aP As Parameters.AnalysisParameters In analysisParameters

                    Dim index As Integer = analysisParametersIndeces(BindingContext(OtherMaterials).Position)

                    aP.AnalysisParams_OtherMaterial(index).MaterialName = selectedMaterial.NameUI

                Next

            End If

        End If

        ' Needed because GetErrors does nothing when Position is -1, so errors from the removed
        ' item would otherwise remain.
        If OtherMaterials.Count = 0 Then

            'clear errors when the last item has been deleted
            ErrorProvider1.Clear()

        End If

        GroupBox3.Enabled = OtherMaterials.Count > 0 And Not Locked
        Button6.Enabled = OtherMaterials.Count > 0 And Not Locked

    End Sub

    ''' <summary>
    ''' Keeps every figure pointing at the same material when allMaterialsList changes shape. On
    ''' Reset, each figure's old index is resolved to a name through OLD_allMaterialsList and then
    ''' looked up again. Example: a figure at 0 in [B, A] points to B, and after sorting to [A, B]
    ''' it gets index 1.
    ''' </summary>
    Private Sub allMaterialsList_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles allMaterialsList.ListChanged

        If e.ListChangedType = ListChangedType.Reset Then

            For Each _figure As GeometricEntities.IFigure In Figures

                If _figure.MaterialIndexProperty > -1 Then

                    Dim newIndex As Integer = allMaterialsList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), OLD_allMaterialsList(_figure.MaterialIndexProperty).NameUI)

                    _figure.MaterialIndexProperty = newIndex

                End If

            Next

        ElseIf e.ListChangedType = ComponentModel.ListChangedType.ItemAdded Then

            Dim i As Integer = 0

            For Each _figure As GeometricEntities.IFigure In Figures

                If _figure.MaterialIndexProperty >= e.NewIndex Then

                    _figure.MaterialIndexProperty += 1

                End If

                i += 1

            Next

        ElseIf e.ListChangedType = ComponentModel.ListChangedType.ItemDeleted Then

            Dim i As Integer = 0

            For Each _figure As GeometricEntities.IFigure In Figures

                If _figure.MaterialIndexProperty >= e.NewIndex Then

                    _figure.MaterialIndexProperty -= 1

                End If

                i += 1

            Next

        End If

    End Sub
    ''' <summary>
    ''' Selected items are repainted with the normal background colour and all text is drawn in
    ''' black, so selection is not shown highlighted in this list.
    ''' </summary>
    Private Sub ListBox2_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox2.DrawItem

        e.DrawBackground()

        If e.Index <> -1 Then

            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then

                Using backBrush As New SolidBrush(ListBox2.BackColor)
                    e.Graphics.FillRectangle(backBrush, e.Bounds)
                End Using

            End If

            If e.Index > -1 Then

                Using textBrush As New SolidBrush(Color.Black)

                    e.Graphics.DrawString(ListBox2.GetItemText(ListBox2.Items(e.Index)), e.Font, textBrush, e.Bounds)

                End Using

            End If

            e.DrawFocusRectangle()

        End If

    End Sub

#End Region

#Region " Procedures - OtherMaterials (Buttons)"

    ''' <summary>
    ''' Creates a material with cloned units and a default colour; if a material is selected, a
    ''' clone of it is used instead, copying its curve and settings.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Dim otherMat As New OtherMaterial

        otherMat.units = Units.Clone
        otherMat.Color = System.Drawing.Color.DarkKhaki

        If OtherMaterials.Count > 0 Then

            If BindingContext(OtherMaterials).Position > -1 Then

                Dim currentmat As OtherMaterial = BindingContext(OtherMaterials).Current
                otherMat = currentmat.Clone

            End If

        End If

        ' A new unique name is chosen from the names of all materials with the "Material " prefix.
        ' The copy starts unassigned and not marked as default.
        otherMat.NameUI = Tools.FindNextAvailableName(materialNames, "Material ")
        otherMat.AssignedToEntity = False
        otherMat.IsDefault = False

        ' An entry for the new name is added to every AnalysisParameters before the material joins
        ' OtherMaterials. The ListChanged rebuild of the index map that follows then finds it.
        For Each aP As AnalysisParameters In analysisParameters
            Dim index As Integer = aP.AnalysisParams_OtherMaterial.FindIndex(Function(otherAnP As Parameters.AnalysisParametersOtherMaterial) otherAnP.MaterialName = otherMat.NameUI)
            Dim ap_otherMat As New AnalysisParametersOtherMaterial
            ap_otherMat.MaterialName = otherMat.NameUI
            aP.AnalysisParams_OtherMaterial.Add(ap_otherMat)

        Next

        OtherMaterials.Add(otherMat)

        ' Appending to allMaterialsList raises ItemAdded, whose handler shifts figure indices at
        ' or after the new position.
        allMaterialsList.Add(otherMat)

        ChangeTypes()
        EnableDisableButtons()

        ' Re-sorts both lists and takes a new snapshot, then selects the new material by name
        ' because sorting may have moved it.
        UpdateListBoxDataBindings()

        ListBox1.SelectedIndex = OtherMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(OtherMaterial))("NameUI"), otherMat.NameUI)

    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        If MessageBox.Show("Are you sure, do you want to delete current material?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub

        'Find the selected material
        Dim selectedMaterialIndex As Integer = ListBox1.SelectedIndex

        If selectedMaterialIndex <= -1 Then Exit Sub

        ' Materials flagged AssignedToEntity are refused, with a message.
        If OtherMaterials(selectedMaterialIndex).AssignedToEntity Then

            MessageBox.Show("Current material property cannot be deleted, since it has been assigned to a part of the section!", "Cannot delete material", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End If
        ' Removal from allMaterialsList is matched by name, because its order differs from that of
        ' OtherMaterials.
        Dim allMatNameindex As Integer = allMaterialsList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), OtherMaterials(selectedMaterialIndex).NameUI)

        'Remove the selected material
        If allMatNameindex > -1 Then

            allMaterialsList.RemoveAt(allMatNameindex)

        End If
        ' The analysis entries are removed while analysisParametersIndeces still matches the old
        ' positions. Removing from OtherMaterials afterwards triggers the map rebuild.
        For Each aP As AnalysisParameters In analysisParameters

            aP.AnalysisParams_OtherMaterial.RemoveAt(analysisParametersIndeces(selectedMaterialIndex))

        Next

        OtherMaterials.RemoveAt(selectedMaterialIndex)

        ' Reselects the same position, or the previous one when the last item was deleted.
        ' Deleting index 2 of three selects index 1; deleting the only item selects -1.
        UpdateListBoxDataBindings()

        If selectedMaterialIndex < ListBox1.Items.Count Then

            ListBox1.SelectedIndex = selectedMaterialIndex

        Else

            ListBox1.SelectedIndex = selectedMaterialIndex - 1

        End If

        ' With no material left, the grid rows are removed one by one so nothing of the deleted
        ' material remains visible.
        If OtherMaterials.Count = 0 Then

            While DataGridView1.Rows.Count > 0

                DataGridView1.Rows.RemoveAt(0)

            End While

        End If

        DrawGraph()
        EnableDisableButtons()

    End Sub

#End Region

#Region " Procedures - Name"

    Private Sub TextBox1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox1.Validating

        ' Keeps focus in the name box while its error (empty or duplicate name) is set.
        If ErrorProvider1.GetError(TextBox1).Length > 0 Then e.Cancel = True

    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated

        ' Re-sorts both lists once the name is accepted, because the name is the sort key.
        UpdateListBoxDataBindings()

    End Sub
    ''' <summary>
    ''' While any error is shown, confirming, adding a material and switching materials are blocked,
    ''' so the user cannot leave an invalid material behind. ListBox1 ignores Locked so browsing is
    ''' still possible.
    ''' </summary>
    Private Sub ErrorProvider1_Changed(ByVal sender As Object, ByVal hasErrros As Boolean) Handles ErrorProvider1.Changed

        Button8.Enabled = Not ErrorProvider1.HasErrors() And Not Locked
        Button5.Enabled = Not ErrorProvider1.HasErrors() And Not Locked
        ListBox1.Enabled = Not ErrorProvider1.HasErrors()

    End Sub

#End Region

#Region " Procedures - Copy / Paste"

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click

        ' The False argument copies the selected cells, matching the "Copy selected values"
        ' tooltip; Button11 passes True for "Copy all values".
        Tools.CopyClipboard(DataGridView1, False)

    End Sub
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click

        Tools.CopyClipboard(DataGridView1, True)

    End Sub
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        ' Pasting may set segment types, so row locking and validation are refreshed afterwards.
        PasteClipboard()
        ChangeTypes()
        GetErrors()

    End Sub
    ''' <summary>
    ''' Ctrl+C copies the selection and Ctrl+V pastes, the same as Button9 and Button10 but without
    ''' the follow-up refresh calls.
    ''' </summary>
    Private Sub DataGridView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown

        If e.Control Then

            Select Case e.KeyCode

                Case Keys.C
                    Tools.CopyClipboard(DataGridView1, False)

                Case Keys.V
                    PasteClipboard()

            End Select

        End If

    End Sub

#End Region

#Region " Functions"

    ''' <summary>
    ''' Builds a fresh creator on each call and renders currentMaterial into the chart, using the
    ''' current view options.
    ''' </summary>
    Private Sub DrawGraph()

        Dim dC As New MaterialDataCreator(Units)
        dC.vo = vo

        dC.otherMaterial(currentMaterial, ZedGraphControl1, False, "", 0, 0)

    End Sub
    ''' <summary>
    ''' Turns the mouse position into the string ZedGraph displays. The pixel is converted to strain
    ''' x, the first segment whose strain range contains x is found, and its stress y2 is evaluated
    ''' by segment type. Dashed guide lines are drawn from both axes to the curve point. Linear
    ''' example: from (0, 0) to (0.002, 400), x = 0.001 gives 0 + 400/0.002 × 0.001 = 200.
    ''' </summary>
    Private Function CursorValueEvent(ByVal sender As Object, ByVal pane As ZedGraph.GraphPane, ByVal mousePt As System.Drawing.Point) As String

        ' Returns early so the range check below never reads Segments(0) of an empty list.
        If currentMaterial.Segments.Count = 0 Then

            Return ""

        End If

        Dim x, y As Double

        ZedGraphControl1.GraphPane.ReverseTransform(mousePt, x, y)

        Dim sch As New ZedGraph.Location(x, y, ZedGraph.CoordType.AxisXYScale)
        sch.Transform(ZedGraphControl1.GraphPane)

        Dim y2 As Double

        For Each segment As Material_Segment In currentMaterial.Segments

            If x >= segment.eStart And x <= segment.eEnd Then

                Select Case segment.Type

                    Case Material_Segment.SegmentType.Constant
                        y2 = segment.sStart

                    Case Material_Segment.SegmentType.Linear
                        y2 = segment.sStart + (segment.sEnd - segment.sStart) / (segment.eEnd - segment.eStart) * (x - segment.eStart)

                    Case Material_Segment.SegmentType.Quadratic

                        Dim a1, b1, c1 As Double
                        ' Quadratic and cubic coefficients come from fitting a curve through the
                        ' segment's start, end and extra points, the same as in GetErrors.
                        Geometry.Tools.FitToQuadraticCurve(segment.eStart, segment.sStart, segment.eEnd, segment.sEnd, segment.e3, segment.s3, a1, b1, c1)

                        y2 = a1 * x ^ 2 + b1 * x + c1

                    Case Material_Segment.SegmentType.Cubic

                        Dim a1, b1, c1, d1 As Double
                        Geometry.Tools.FitToCubicCurve(segment.eStart, segment.sStart, segment.eEnd, segment.sEnd, segment.e3, segment.s3, segment.e4, segment.s4, a1, b1, c1, d1)

                        y2 = a1 * x ^ 3 + b1 * x ^ 2 + c1 * x + d1

                End Select

                Dim nn1 As New ZedGraph.Location(x, y, ZedGraph.CoordType.AxisXYScale)
                Dim nn2 As New ZedGraph.Location(x, y2, ZedGraph.CoordType.AxisXYScale)
                Dim p1, p2 As System.Drawing.PointF

                p1 = nn1.Transform(ZedGraphControl1.GraphPane)
                p2 = nn2.Transform(ZedGraphControl1.GraphPane)

                Dim dy As Single = Math.Abs(p2.Y - p1.Y)

                ' Exit For makes the earlier segment win where one segment's end equals the next
                ' one's start.
                Exit For

            End If

        Next

        ' Guide lines from the previous mouse position are removed on every call.
        ZedGraphControl1.GraphPane.GraphObjList.Clear()

        ' Checks against the whole curve's strain range. If x falls in a gap between segments, no
        ' segment matches and y2 keeps its default of 0.
        If x >= currentMaterial.Segments(0).eStart And x <= currentMaterial.Segments(currentMaterial.Segments.Count - 1).eEnd Then

            Dim xAxisMinimum As Double = ZedGraphControl1.GraphPane.XAxis.Scale.Min
            Dim yAxisMinimum As Double = ZedGraphControl1.GraphPane.YAxis.Scale.Min

            Dim l1 As ZedGraph.LineObj = New ZedGraph.ArrowObj(Drawing.Color.Black, 0, x, yAxisMinimum, x, y2)
            l1.Line.Style = Drawing2D.DashStyle.Dash
            ZedGraphControl1.GraphPane.GraphObjList.Add(l1)

            Dim l2 As ZedGraph.LineObj = New ZedGraph.ArrowObj(Drawing.Color.Black, 0, xAxisMinimum, y2, x, y2)
            l2.Line.Style = Drawing2D.DashStyle.Dash
            ZedGraphControl1.GraphPane.GraphObjList.Add(l2)

            ZedGraphControl1.Invalidate()
            ZedGraphControl1.Refresh()

            Return Number.ConvertToString(x) + ", " + Number.ConvertToString(y2) + " " + Units.Stress_string

        Else

            ZedGraphControl1.Refresh()
            Return ""

        End If

    End Function

    ''' <summary>
    ''' Paste has two modes, both needing a rectangular selection. A block the same size as the
    ''' selection overwrites those cells; full-width rows are appended as new segments. Example:
    ''' selecting rows 2 to 3 of columns 1 to 2 needs all four cells selected and a clipboard of two
    ''' rows with two tab-separated values each.
    ''' </summary>
    Private Sub PasteClipboard()

        Dim minColumn As Integer = Integer.MaxValue
        Dim maxColumn As Integer = Integer.MinValue
        Dim minRow As Integer = Integer.MaxValue
        Dim maxRow As Integer = Integer.MinValue

        ' With nothing selected the bounds stay at their extremes, so the validity loops run zero
        ' times and only the append mode can apply.
        For Each cell As DataGridViewCell In DataGridView1.SelectedCells

            minColumn = Math.Min(minColumn, cell.ColumnIndex)
            minRow = Math.Min(minRow, cell.RowIndex)
            maxColumn = Math.Max(maxColumn, cell.ColumnIndex)
            maxRow = Math.Max(maxRow, cell.RowIndex)

        Next

        Dim isSelectionValid As Boolean = True

        For row As Integer = minRow To maxRow

            For col As Integer = minColumn To maxColumn

                If Not DataGridView1(col, row).Selected Then isSelectionValid = False

            Next

        Next

        If Not isSelectionValid Then

            MessageBox.Show("This selection for pasting cell values is not valid.", "Invalid selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End If

        ' Text from spreadsheets ends with a line break, which leaves an empty last element. That
        ' element is dropped, and the CR of CRLF endings is removed from each row.
        Dim rows As String() = Clipboard.GetText.Split(vbLf)

        If rows(rows.Length - 1) = "" Then ReDim Preserve rows(rows.Length - 2)

        Dim rows2 As New List(Of String)

        For Each _row As String In rows

            If _row.EndsWith(vbCr) Then

                rows2.Add(_row.Remove(_row.Length - 1, 1))

            Else

                rows2.Add(_row)

            End If

        Next

        Dim rows3 As New List(Of List(Of String))

        For Each _row As String In rows2

            Dim _cells As String() = _row.Split(vbTab)
            Dim _cells3 As New List(Of String)

            For Each cell As String In _cells

                _cells3.Add(cell)

            Next

            rows3.Add(_cells3)

        Next

        ' Overwrite mode: the clipboard's row count and first-row column count must equal the
        ' selection's height and width.
        If DataGridView1.SelectedCells.Count > 0 AndAlso rows3.Count > 0 AndAlso maxRow - minRow + 1 = rows3.Count AndAlso maxColumn - minColumn + 1 = rows3(0).Count Then

            Dim counterRow As Integer = minRow

            For Each row_ As List(Of String) In rows3

                Dim counterCol As Integer = minColumn

                For Each val As String In row_

                    SetDataGridViewValue(DataGridView1(counterCol, counterRow), val)

                    counterCol += 1

                Next

                counterRow += 1

            Next

        ElseIf rows3.Count > 0 AndAlso rows3(0).Count = DataGridView1.ColumnCount Then

            ' New rows start at the current row count, because each Segments.Add gives the bound
            ' grid one more row at the end.
            Dim counterRow As Integer = DataGridView1.RowCount

            For Each row_ As List(Of String) In rows3

                currentMaterial.Segments.Add(New Material_Segment)

                Dim counterCol As Integer = 0

                For Each val As String In row_

                    SetDataGridViewValue(DataGridView1(counterCol, counterRow), val)

                    counterCol += 1

                Next

                counterRow += 1

            Next

        Else

            MessageBox.Show("This selection for pasting cell values is not valid.", "Invalid selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End If

        DataGridView1.Refresh()

    End Sub
    ''' <summary>
    ''' Type text is mapped directly onto the segment's enum; unrecognised text leaves the type
    ''' unchanged. Other columns receive the raw string, which the binding converts, and text that
    ''' cannot be converted ends up as 0 through DataGridView1_DataError.
    ''' </summary>
    Private Sub SetDataGridViewValue(ByVal cell As DataGridViewCell, ByVal val As String)

        If cell.ColumnIndex = 0 Then

            If val = "Constant" Then

                currentMaterial.Segments(cell.RowIndex).Type = Material_Segment.SegmentType.Constant

            ElseIf val = "Linear" Then

                currentMaterial.Segments(cell.RowIndex).Type = Material_Segment.SegmentType.Linear

            ElseIf val = "Quadratic" Then

                currentMaterial.Segments(cell.RowIndex).Type = Material_Segment.SegmentType.Quadratic

            ElseIf val = "Cubic" Then

                currentMaterial.Segments(cell.RowIndex).Type = Material_Segment.SegmentType.Cubic

            End If

        Else

            cell.Value = val

        End If

    End Sub

    ''' <summary>
    ''' Remembers the selected name and detaches ListBox1 while sorting, then rebinds and selects
    ''' the same material by name at its new position.
    ''' </summary>
    Private Sub UpdateListBoxDataBindings()

        Dim selectedMaterialName As String = ""

        If BindingContext(OtherMaterials).Position > -1 Then

            selectedMaterialName = CType(BindingContext(OtherMaterials).Current, OtherMaterial).NameUI

        End If

        ListBox1.DataSource = Nothing
        OtherMaterials.Sort(TypeDescriptor.GetProperties(GetType(OtherMaterial))("NameUI"), System.ComponentModel.ListSortDirection.Ascending)
        ListBox1.DisplayMember = "NameUI"
        ListBox1.DataSource = OtherMaterials

        ListBox1.SelectedIndex = OtherMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(OtherMaterial))("NameUI"), selectedMaterialName)

        ' The snapshot must be taken before the sort so the Reset handler can map old figure
        ' indices to names.
        OLD_allMaterialsList = New List(Of MaterialBaseClass)(allMaterialsList)

        allMaterialsList.Sort(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), System.ComponentModel.ListSortDirection.Ascending)

        ListBox2.DataSource = Nothing
        ListBox2.DisplayMember = "NameUI"
        ListBox2.DataSource = allMaterialsList

    End Sub

    ''' <summary>
    ''' Column order is fixed (type, then start, end, third and fourth point as strain/stress
    ''' pairs). Other methods address cells by these positions, so reordering the columns here
    ''' breaks them. AutoGenerateColumns is off so binding adds no extra columns.
    ''' </summary>
    Private Sub SetupGrid()

        DataGridView1.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        DataGridView1.AutoGenerateColumns = False
        DataGridView1.Columns.Clear()

        Dim column0 As New DataGridViewComboBoxColumn

        ' The combo lists the SegmentType enum values, so the cell value is the enum itself.
        column0.DataSource = System.Enum.GetValues(GetType(Material_Segment.SegmentType))
        column0.DataPropertyName = "Type"
        column0.HeaderText = "Segment type"
        DataGridView1.Columns.Add(column0)

        Dim column1 As New DataGridViewTextBoxColumn

        column1.DataPropertyName = "eStart"
        column1.HeaderText = "Starting strain"
        DataGridView1.Columns.Add(column1)

        Dim column2 As New DataGridViewTextBoxColumn

        column2.DataPropertyName = "sStart"
        column2.HeaderText = "Starting stress [" + Units.Stress_string + "]"
        DataGridView1.Columns.Add(column2)

        Dim column3 As New DataGridViewTextBoxColumn

        column3.DataPropertyName = "eEnd"
        column3.HeaderText = "Ending strain"
        DataGridView1.Columns.Add(column3)

        Dim column4 As New DataGridViewTextBoxColumn

        column4.DataPropertyName = "sEnd"
        column4.HeaderText = "Ending stress [" + Units.Stress_string + "]"
        DataGridView1.Columns.Add(column4)

        Dim column5 As New DataGridViewTextBoxColumn

        column5.DataPropertyName = "e3"
        column5.HeaderText = "Third point strain"
        DataGridView1.Columns.Add(column5)

        Dim column6 As New DataGridViewTextBoxColumn

        column6.DataPropertyName = "s3"
        column6.HeaderText = "Third point stress [" + Units.Stress_string + "]"
        DataGridView1.Columns.Add(column6)

        Dim column7 As New DataGridViewTextBoxColumn

        column7.DataPropertyName = "e4"
        column7.HeaderText = "Fourth point strain"
        DataGridView1.Columns.Add(column7)

        Dim column8 As New DataGridViewTextBoxColumn

        column8.DataPropertyName = "s4"
        column8.HeaderText = "Fourth point stress [" + Units.Stress_string + "]"
        DataGridView1.Columns.Add(column8)

        DataGridView1.DataSource = currentMaterial.Segments

    End Sub

    ''' <summary>
    ''' Move up needs exactly one selected row that is not the first, and move down one that is not
    ''' the last. Copy-all needs at least one row; delete and paste also respect Locked.
    ''' </summary>
    Private Sub EnableDisableButtons()

        Button1.Enabled = OtherMaterials.Count > 0

        Button2.Enabled = (OtherMaterials.Count > 0 AndAlso DataGridView1.SelectedCells.Count > 0)
        Button3.Enabled = (OtherMaterials.Count > 0 AndAlso DataGridView1.SelectedRows.Count = 1 AndAlso DataGridView1.SelectedRows(0).Index > 0)
        Button4.Enabled = (OtherMaterials.Count > 0 AndAlso DataGridView1.SelectedRows.Count = 1 AndAlso DataGridView1.SelectedRows(0).Index < DataGridView1.Rows.Count - 1)

        Button6.Enabled = OtherMaterials.Count > 0 And ListBox1.SelectedIndex > -1 And Not Locked

        Button9.Enabled = OtherMaterials.Count > 0 And ListBox1.SelectedIndex > -1 And DataGridView1.SelectedCells.Count > 0
        Button11.Enabled = OtherMaterials.Count > 0 And ListBox1.SelectedIndex > -1 And DataGridView1.Rows.Count > 0
        Button10.Enabled = OtherMaterials.Count > 0 And ListBox1.SelectedIndex > -1 And Not Locked

    End Sub

    ''' <summary>
    ''' For each row, takes the type from the cell value, or from the editor text while the cell is
    ''' being edited. It writes that type to the segment, then makes the columns the type does not
    ''' use read-only and grey. Constant uses only the start point plus the ending strain; Linear
    ''' adds the ending stress; Quadratic adds the third point; Cubic uses all columns. Example: a
    ''' Quadratic row locks and greys columns 7 and 8.
    ''' </summary>
    Private Sub ChangeTypes()

        For i As Integer = 0 To DataGridView1.Rows.Count - 1

            Dim col As Integer = -1
            Dim j As Integer = 0

            ' Looks for the column bound to "Type"; with SetupGrid's layout this is column 0.
            For Each column As DataGridViewColumn In DataGridView1.Columns

                If column.DataPropertyName = "Type" Then

                    col = j
                    Exit For

                End If

                j += 1

            Next

            col = j

            Dim _isConstant As Boolean = DataGridView1(col, i).Value = Material_Segment.SegmentType.Constant
            Dim _isLinear As Boolean = DataGridView1(col, i).Value = Material_Segment.SegmentType.Linear
            Dim _isQuadratic As Boolean = DataGridView1(col, i).Value = Material_Segment.SegmentType.Quadratic
            Dim _isCubic As Boolean = DataGridView1(col, i).Value = Material_Segment.SegmentType.Cubic

            If DataGridView1(col, i).IsInEditMode Then

                _isConstant = DataGridView1(col, i).EditedFormattedValue = "Constant"
                _isLinear = DataGridView1(col, i).EditedFormattedValue = "Linear"
                _isQuadratic = DataGridView1(col, i).EditedFormattedValue = "Quadratic"
                _isCubic = DataGridView1(col, i).EditedFormattedValue = "Cubic"

            End If

            If _isConstant Then

                currentMaterial.Segments(i).Type = Material_Segment.SegmentType.Constant

            ElseIf _isLinear Then

                currentMaterial.Segments(i).Type = Material_Segment.SegmentType.Linear

            ElseIf _isQuadratic Then

                currentMaterial.Segments(i).Type = Material_Segment.SegmentType.Quadratic

            ElseIf _isCubic Then

                currentMaterial.Segments(i).Type = Material_Segment.SegmentType.Cubic

            End If

            DataGridView1(4, i).ReadOnly = _isConstant
            DataGridView1(5, i).ReadOnly = _isConstant Or _isLinear
            DataGridView1(6, i).ReadOnly = _isConstant Or _isLinear
            DataGridView1(7, i).ReadOnly = _isConstant Or _isLinear Or _isQuadratic
            DataGridView1(8, i).ReadOnly = _isConstant Or _isLinear Or _isQuadratic

            ' Styles are reset first so a row changed from Constant to Cubic loses its previous
            ' grey colouring.
            For j = 1 To 8

                DataGridView1(j, i).Style.BackColor = Nothing
                DataGridView1(j, i).Style.ForeColor = Nothing
                DataGridView1(j, i).Style.SelectionBackColor = Nothing
                DataGridView1(j, i).Style.SelectionForeColor = Nothing

            Next

            If _isConstant Then

                DataGridView1(4, i).Style.BackColor = Color.LightGray
                DataGridView1(4, i).Style.ForeColor = Color.DarkGray

            End If
            If _isConstant Or _isLinear Then

                DataGridView1(5, i).Style.BackColor = Color.LightGray
                DataGridView1(5, i).Style.ForeColor = Color.DarkGray
                DataGridView1(6, i).Style.BackColor = Color.LightGray
                DataGridView1(6, i).Style.ForeColor = Color.DarkGray

            End If
            If _isConstant Or _isLinear Or _isQuadratic Then

                DataGridView1(7, i).Style.BackColor = Color.LightGray
                DataGridView1(7, i).Style.ForeColor = Color.DarkGray
                DataGridView1(8, i).Style.BackColor = Color.LightGray
                DataGridView1(8, i).Style.ForeColor = Color.DarkGray

            End If

        Next

    End Sub

    ''' <summary>
    ''' Runs only while a material is selected and rebuilds all error marks. The name must be
    ''' non-empty and must appear only once among all material names; a count above 1 is used
    ''' because the current material is itself in that list.
    ''' </summary>
    Private Sub GetErrors()

        If Not BindingContext(OtherMaterials).Position = -1 Then

            ErrorProvider1.Clear()

            If TextBox1.Text = "" Then

                ErrorProvider1.SetError(TextBox1, "A material name should be specified.")

            ElseIf materialNames.FindAll(Function(otherName As String) otherName = TextBox1.Text).Count > 1 Then

                ErrorProvider1.SetError(TextBox1, "A material with the same name has already been defined.")

            End If

            ErrorProvider1.SetIconAlignment(GroupBox1, ErrorIconAlignment.TopLeft)

            ' The curve must have segments, and its stress at zero strain must be within 1e-6 of
            ' zero. Every segment containing strain 0 is evaluated and the last one wins; if none
            ' contains 0, y0 stays 0 and no error is raised. Example: Linear from (-0.002, -400)
            ' to (0.002, 400) fits a = 200000, b = 0, so y0 = 0.
            If currentMaterial.Segments.Count = 0 Then

                ErrorProvider1.SetError(GroupBox1, "Stress-strain curve segments should be inserted.")

            Else

                Dim y0 As Double = 0
                Dim x As Double = 0

                For Each segment As Material_Segment In currentMaterial.Segments

                    If segment.eStart <= x And x <= segment.eEnd Then

                        Select Case segment.Type

                            Case Material_Segment.SegmentType.Constant
                                y0 = segment.sStart

                            Case Material_Segment.SegmentType.Linear

                                Dim a, b As Double
                                Geometry.Tools.FitToLinearCurve(segment.eStart, segment.sStart, segment.eEnd, segment.sEnd, a, b)
                                y0 = a * x + b

                            Case Material_Segment.SegmentType.Quadratic

                                Dim a, b, c As Double
                                Geometry.Tools.FitToQuadraticCurve(segment.eStart, segment.sStart, segment.eEnd, segment.sEnd, segment.e3, segment.s3, a, b, c)
                                y0 = a * x * x + b * x + c

                            Case Material_Segment.SegmentType.Cubic

                                Dim a, b, c, d As Double
                                Geometry.Tools.FitToCubicCurve(segment.eStart, segment.sStart, segment.eEnd, segment.sEnd, segment.e3, segment.s3, segment.e4, segment.s4, a, b, c, d)
                                y0 = a * x * x * x + b * x * x + c * x + d

                        End Select

                    End If

                Next

                If Math.Abs(y0) > 0.000001 Then ErrorProvider1.SetError(GroupBox1, "Stress at zero strain should be zero.")

            End If

            ' Neighbouring segments must meet exactly, compared as equal doubles; the loop starts
            ' at 1 because the first row has no predecessor.
            For i As Integer = 1 To currentMaterial.Segments.Count - 1

                Dim previousSegment As Material_Segment = currentMaterial.Segments(i - 1)
                Dim currentSegment As Material_Segment = currentMaterial.Segments(i)

                DataGridView1(1, i).ErrorText = ""
                DataGridView1(2, i).ErrorText = ""

                If currentSegment.eStart <> previousSegment.eEnd Then

                    DataGridView1(1, i).ErrorText = "Strain should be equal to the last segment's ending strain."
                    ErrorProvider1.SetError(GroupBox1, "Errors in cell values.")

                End If
                If currentSegment.sStart <> previousSegment.sEnd Then

                    DataGridView1(2, i).ErrorText = "Stress should be equal to the last segment's ending stress."
                    ErrorProvider1.SetError(GroupBox1, "Errors in cell values.")

                End If

            Next

            ' Checks each segment: strain must increase within it, and the sign of stress must
            ' match the sign of strain at each end, with zero allowed on either side. The curve
            ' must also start at or above -1 and end at or below 1.
            Dim counter As Integer = 0

            For Each segment As Material_Segment In currentMaterial.Segments

                If counter = 0 Then

                    ' The first row's start cells are cleared here because the continuity loop
                    ' above never visits row 0.
                    DataGridView1(1, counter).ErrorText = ""
                    DataGridView1(2, counter).ErrorText = ""

                End If
                DataGridView1(3, counter).ErrorText = ""
                DataGridView1(4, counter).ErrorText = ""

                If segment.eStart >= segment.eEnd Then

                    DataGridView1(1, counter).ErrorText = "Ending strain of segment should be greater than starting."
                    DataGridView1(3, counter).ErrorText = "Ending strain of segment should be greater than starting."
                    ErrorProvider1.SetError(GroupBox1, "Errors in cell values.")

                End If
                If segment.eStart < 0 And segment.sStart > 0 Then

                    DataGridView1(2, counter).ErrorText = "Stress should be negative."
                    ErrorProvider1.SetError(GroupBox1, "Errors in cell values.")

                End If
                If segment.eStart > 0 And segment.sStart < 0 Then

                    DataGridView1(2, counter).ErrorText = "Stress should be positive."
                    ErrorProvider1.SetError(GroupBox1, "Errors in cell values.")

                End If
                If segment.eEnd < 0 And segment.sEnd > 0 Then

                    DataGridView1(4, counter).ErrorText = "Stress should be negative."
                    ErrorProvider1.SetError(GroupBox1, "Errors in cell values.")

                End If
                If segment.eEnd > 0 And segment.sEnd < 0 Then

                    DataGridView1(4, counter).ErrorText = "Stress should be positive."
                    ErrorProvider1.SetError(GroupBox1, "Errors in cell values.")

                End If
                If counter = 0 AndAlso segment.eStart < -1 Then

                    DataGridView1(1, counter).ErrorText = "Minimum strain cannot be less than -1.0."
                    ErrorProvider1.SetError(GroupBox1, "Errors in cell values.")

                End If
                If counter = currentMaterial.Segments.Count - 1 AndAlso segment.eEnd > 1 Then

                    DataGridView1(3, counter).ErrorText = "Maximum strain cannot be greater than 1.0."
                    ErrorProvider1.SetError(GroupBox1, "Errors in cell values.")

                End If

                counter += 1

            Next

        End If

    End Sub

    ''' <summary>
    ''' Duplicates are kept so GetErrors can detect a repeated name by counting.
    ''' </summary>
    Private Function materialNames() As List(Of String)

        Dim aM As New List(Of String)

        For Each mat As Parameters.MaterialBaseClass In allMaterialsList

            aM.Add(mat.NameUI)

        Next

        Return aM

    End Function

    ''' <summary>
    ''' Index matches are looked up by name in the first AnalysisParameters only; the result is -1
    ''' when there are no analysis parameters or no matching entry.
    ''' </summary>
    Private Sub FindAnalysisParametersIndeces()

        analysisParametersIndeces = New List(Of Integer)

        For Each otherMat As OtherMaterial In OtherMaterials

            Dim index As Integer = -1

            If analysisParameters.Count > 0 Then index = analysisParameters(0).AnalysisParams_OtherMaterial.FindIndex(Function(anp As Parameters.AnalysisParametersOtherMaterial) anp.MaterialName = otherMat.NameUI)

            analysisParametersIndeces.Add(index)

        Next

    End Sub

#End Region

#Region " ToolTip controls"

    Private Sub OtherMaterialGeneralForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        buttonToolTip.Dispose()

    End Sub
    ''' <summary>
    ''' Each tooltip is attached on the first hover, using the one shared ToolTip.
    ''' </summary>
    Private Sub Button1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.MouseHover

        buttonToolTip.SetToolTip(CType(sender, Button), "Add new segment")

    End Sub
    Private Sub Button2_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.MouseHover

        buttonToolTip.SetToolTip(CType(sender, Button), "Delete selected segments")

    End Sub

    Private Sub Button10_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.MouseHover

        buttonToolTip.SetToolTip(CType(sender, Button), "Paste values")

    End Sub
    Private Sub Button9_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.MouseHover

        buttonToolTip.SetToolTip(CType(sender, Button), "Copy selected values")

    End Sub
    Private Sub Button11_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.MouseHover

        buttonToolTip.SetToolTip(CType(sender, Button), "Copy all values")

    End Sub

    Private Sub Button3_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.MouseHover

        buttonToolTip.SetToolTip(CType(sender, Button), "Move Up")

    End Sub
    Private Sub Button4_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.MouseHover

        buttonToolTip.SetToolTip(CType(sender, Button), "Move Down")

    End Sub

#End Region

#Region " HelpProvider Functions"

    ''' <summary>
    ''' Cancelling stops the form from entering the help-cursor mode after the title-bar help button
    ''' is clicked.
    ''' </summary>
    Private Sub OtherMaterialGeneralForm_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.HelpButtonClicked

        HelpRequest()
        e.Cancel = True

    End Sub
    Private Sub OtherMaterialGeneralForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested

        HelpRequest()

    End Sub

    ''' <summary>
    ''' Opens the compiled help file in the application's startup folder at this form's topic; F1
    ''' and the help button both come here.
    ''' </summary>
    Private Sub HelpRequest()

        Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & "\" & "CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "customdefinedmaterialsform.htm")

    End Sub

#End Region

End Class
