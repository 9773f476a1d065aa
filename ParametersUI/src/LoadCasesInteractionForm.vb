' Shows a list of interaction load cases in a grid so the user can add, delete, rename, copy,
' paste and configure them, writing every edit straight into the shared LoadCases list. Columns 0
' and 2 are bound to each case's Name and AnalysisParamsName, while column 1 is an unbound combo
' whose text LoadValues rebuilds from each case's Type. Edits in column 1 flow back through
' InteractionType_SelectedIndexChanged or SetDataGridViewValue. Because of that, LoadValues must
' run again after any binding change, sort, addition or paste. The caller sets the public fields
' before showing the form, then reads DialogResult and the edited list after it closes.
Imports GeneralTools
Imports Parameters
Imports Parameters.CalculationParameters
Imports Parameters.DataGridTools
Imports System.ComponentModel

Public Class LoadCasesInteractionForm

    ''' <summary>
    ''' Name of a load case to select when the form loads; the empty string means nothing is
    ''' preselected.
    ''' </summary>
    Public lcNameToShow As String = ""
    ''' <summary>
    ''' Handed on to the options dialog opened from column 3.
    ''' </summary>
    Public Units As Units
    ''' <summary>
    ''' Supplies the horizontal and vertical axis names used in every interaction-type text in the
    ''' grid.
    ''' </summary>
    Public axesConvention As AxesConvention
    ''' <summary>
    ''' Edited in place: each grid row index is used directly as an index into this list.
    ''' </summary>
    Public LoadCases As SortableBindingList(Of LoadCaseInteraction)
    Public AnalysisParams As SortableBindingList(Of AnalysisParameters)
    ''' <summary>
    ''' Only chooses which explanatory text Label1 shows on load.
    ''' </summary>
    Public LoadsApplicationPoint As Loads_Application_Point
    ''' <summary>
    ''' One tooltip object is shared by all hover handlers and is disposed together with the form.
    ''' </summary>
    Private ReadOnly buttonsToolTip As New ToolTip()

    ''' <summary>
    ''' Names in list order, used both for the duplicate-name check and for picking the next free
    ''' default name.
    ''' </summary>
    Private ReadOnly Property GetLoadCaseNames() As List(Of String)
        Get
            Dim names As New List(Of String)
            For Each lc As Loadcase In LoadCases
                names.Add(lc.Name)
            Next
            Return names
        End Get
    End Property

    Private Sub Button1_MouseHover(sender As Object, e As EventArgs) Handles Button1.MouseHover
        buttonsToolTip.SetToolTip(CType(sender, Button), "Add new load case")
    End Sub

    Private Sub Button2_MouseHover(sender As Object, e As EventArgs) Handles Button2.MouseHover
        buttonsToolTip.SetToolTip(CType(sender, Button), "Delete current load case")
    End Sub

    Private Sub Button8_MouseHover(sender As Object, e As EventArgs) Handles Button8.MouseHover
        buttonsToolTip.SetToolTip(CType(sender, Button), "Assign Analysis Parameters to multiple load cases")
    End Sub

    Private Sub Button6_MouseHover(sender As Object, e As EventArgs) Handles Button6.MouseHover
        buttonsToolTip.SetToolTip(CType(sender, Button), "Copy selected values")
    End Sub

    Private Sub Button7_MouseHover(sender As Object, e As EventArgs) Handles Button7.MouseHover
        buttonsToolTip.SetToolTip(CType(sender, Button), "Copy all values")
    End Sub

    Private Sub Button5_MouseHover(sender As Object, e As EventArgs) Handles Button5.MouseHover
        buttonsToolTip.SetToolTip(CType(sender, Button), "Paste values")
    End Sub

    Private Sub LoadCasesInteractionForm_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        buttonsToolTip.Dispose()
    End Sub

    Private Sub LoadCasesInteractionForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = DialogResult.None Then
            ' If user clicks the [X] button to close the form (instead of Cancel button)...
            ' ...set the DialogResult to Cancel.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub LoadCasesInteractionForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Columns are built by hand because AutoGenerateColumns is off, so the column indices 0 to
        ' 3 used throughout the form follow the order of the Add calls below.
        Me.LoadCasesDataGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.LoadCasesDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        Me.LoadCasesDataGridView.AutoGenerateColumns = False
        Me.LoadCasesDataGridView.AutoSize = True

        Dim col1 As New DataGridViewTextBoxColumn() With {.DataPropertyName = "Name", .HeaderText = "Name", .SortMode = DataGridViewColumnSortMode.Automatic}
        Me.LoadCasesDataGridView.Columns.Add(col1)

        ' These texts must match LoadValues and SetDataGridViewValue exactly. Their order maps
        ' index 0, 1, 2 to MyMz, NMy, NMz in InteractionType_SelectedIndexChanged.
        Dim laNames() As String = {"Moment about " + Me.axesConvention.getHorAxisName + " - Moment about " + Me.axesConvention.getVerAxisName, "Axial force - Moment about " + Me.axesConvention.getHorAxisName, "Axial force - Moment about " + Me.axesConvention.getVerAxisName}
        ' This combo column has no DataPropertyName, so it is not bound to Type; its cell text is
        ' filled by LoadValues instead.
        Dim col2 As New DataGridViewComboBoxColumn() With {.DataSource = laNames, _
                                            .HeaderText = "Interaction type", _
                                            .SortMode = DataGridViewColumnSortMode.NotSortable, _
                                            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill, _
                                            .Resizable = DataGridViewTriState.False}
        Me.LoadCasesDataGridView.Columns.Add(col2)

        ' Bound to AnalysisParamsName and offers the Name of each AnalysisParameters set, so
        ' choosing an entry writes that name into the load case.
        Dim apDS As New DataGridViewComboBoxColumn() With {.DataSource = Me.AnalysisParams, _
                                            .DisplayMember = "Name", _
                                            .HeaderText = "Analysis Parameters", _
                                            .DataPropertyName = "AnalysisParamsName", _
                                            .SortMode = DataGridViewColumnSortMode.NotSortable}
        Me.LoadCasesDataGridView.Columns.Add(apDS)

        Dim col3 As New DataGridViewButtonColumn() With {.Text = "Options...", .HeaderText = "Options"}
        Me.LoadCasesDataGridView.Columns.Add(col3)
        ' Makes every button cell show "Options..." instead of a cell value.
        col3.UseColumnTextForButtonValue = True

        ' Setting the data source raises DataSourceChanged, which runs LoadValues to fill column
        ' 1.
        Me.LoadCasesDataGridView.DataSource = Me.LoadCases
        Me.LoadCasesDataGridView.ShowCellErrors = True

        Me.EnableDisableButtons()
        Tools.CenterButtonsOnControl(Me, Me.Button4, Me.Button3)

        ' The matching row is found in the list by its Name property, and its index is used as the
        ' grid row index.
        If Me.lcNameToShow <> "" Then
            LoadCasesDataGridView.ClearSelection()
            Dim index As Integer = Me.LoadCases.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Loadcase))("Name"), Me.lcNameToShow)
            LoadCasesDataGridView.Rows(index).Selected = True
        End If

        ' Any other application-point value leaves Label1 with its designer text.
        Select Case Me.LoadsApplicationPoint
            Case Loads_Application_Point.AxesOrigin
                Me.Label1.Text = "Loads are reported at the axes origin." & vbCrLf & "Use Analysis -> Calculation parameters menu to change."
            Case Loads_Application_Point.Centroid
                Me.Label1.Text = "Loads are reported at the geometric centroid of the cross section." & vbCrLf & "Use Analysis -> Calculation parameters menu to change."
            Case Loads_Application_Point.PlasticCenter
                Me.Label1.Text = "Loads are reported at the plastic center of the cross section." & vbCrLf & "Use Analysis -> Calculation parameters menu to change."
        End Select
    End Sub

    ''' <summary>
    ''' Clicking column 3 opens the options dialog for that row, never the header row at index -1.
    ''' </summary>
    Private Sub LoadCasesDataGridView_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles LoadCasesDataGridView.CellClick
        ' Edit options of the Interaction surface
        If e.RowIndex > -1 And e.ColumnIndex = 3 Then
            Dim frm As New OptionsInteractionForm With {.Units = Me.Units, .axesConvention = Me.axesConvention}
            ' The dialog edits the live load case, so a clone is taken first; on Cancel a fresh
            ' clone of that backup replaces the list item, which discards the dialog's changes.
            Dim bak As LoadCaseInteraction = LoadCases(e.RowIndex).Clone
            frm.loadCase = LoadCases(e.RowIndex)
            If frm.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
                LoadCases(e.RowIndex) = bak.Clone
            End If
        End If
    End Sub

    Private Sub LoadCasesDataGridView_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles LoadCasesDataGridView.CellFormatting
        ' Double values are shown through the shared number formatter rather than the grid's
        ' default format.
        If TypeOf (e.Value) Is Double Then
            If IsNumeric(e.Value) Then
                e.Value = NumberFormatter.Number.ConvertToString(CDbl(e.Value))
                e.FormattingApplied = True
            Else
                e.FormattingApplied = False
            End If
        End If
        ' The row bound check keeps rows past the end of the list, such as the grid's new-row
        ' line, from reaching GetToolTipText.
        If e.ColumnIndex = 3 And e.RowIndex > -1 And e.RowIndex < Me.LoadCases.Count Then
            LoadCasesDataGridView.Item(3, e.RowIndex).ToolTipText = GetToolTipText(Me.LoadCases(e.RowIndex))
        End If
    End Sub

    Private Sub LoadCasesDataGridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles LoadCasesDataGridView.CellValidated, LoadCasesDataGridView.CellValueChanged
        ' Add and OK stay disabled while column 0 holds duplicate names. Mono's grid raises
        ' CellValidated before it writes the cell's value, so the check runs again once it is written.
        Dim namesOK As Boolean = CheckForSameNames(0, LoadCasesDataGridView, GetLoadCaseNames, True)
        Button1.Enabled = namesOK
        Button4.Enabled = namesOK
    End Sub

    Private Sub LoadCasesDataGridView_DataSourceChanged(sender As Object, e As EventArgs) Handles LoadCasesDataGridView.DataSourceChanged
        LoadValues()
    End Sub

    ''' <summary>
    ''' The grid reuses its editing combo for columns 1 and 2, so the type handler is detached every
    ''' time and attached again only for column 1. That keeps column 2 choices from changing Type
    ''' and stops handlers from stacking up over repeated edits.
    ''' </summary>
    Private Sub LoadCasesDataGridView_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles LoadCasesDataGridView.EditingControlShowing
        Dim combo As ComboBox = TryCast(e.Control, ComboBox)
        If combo IsNot Nothing Then
            RemoveHandler combo.SelectedIndexChanged, AddressOf Me.InteractionType_SelectedIndexChanged
            ' Mono's grid opens the combo on its first item; the cell's value is selected instead.
            combo.SelectedIndex = combo.FindStringExact(Convert.ToString(LoadCasesDataGridView.CurrentCell.FormattedValue))
            If Me.LoadCasesDataGridView.CurrentCell.ColumnIndex = 1 Then ' Target column: 1
                ' Add an event handler to handle the SelectedIndexChanged event.
                AddHandler combo.SelectedIndexChanged, AddressOf Me.InteractionType_SelectedIndexChanged
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps the combo position to a Type on the current row's load case: 0 gives MyMz, 1 gives NMy,
    ''' and 2 or any higher index gives NMz.
    ''' </summary>
    Private Sub InteractionType_SelectedIndexChanged(sender As Object, e As EventArgs)

        Dim index As Integer = CType(sender, ComboBox).SelectedIndex
        ' SelectedIndex is -1 when the combo has no selection, and in that case the load case is
        ' left unchanged.
        If index < 0 Then
            Exit Sub
        End If
        If index = 0 Then
            Me.LoadCases(Me.LoadCasesDataGridView.CurrentRow.Index).Type = LoadCaseInteraction.InteractionType.MyMz
        ElseIf index = 1 Then
            Me.LoadCases(Me.LoadCasesDataGridView.CurrentRow.Index).Type = LoadCaseInteraction.InteractionType.NMy
        Else
            Me.LoadCases(Me.LoadCasesDataGridView.CurrentRow.Index).Type = LoadCaseInteraction.InteractionType.NMz
        End If

    End Sub

    Private Sub LoadCasesDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles LoadCasesDataGridView.DataError
        ' Grid data errors, such as a combo cell value missing from its list, are suppressed
        ' instead of being thrown.
        e.ThrowException = False
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        PasteClipboard()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Tools.CopyClipboard(Me.LoadCasesDataGridView, False)
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Tools.CopyClipboard(Me.LoadCasesDataGridView, True)
    End Sub

    Private Sub LoadCasesDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles LoadCasesDataGridView.SelectionChanged
        ' Copy-selected is only useful when at least one cell is selected.
        Button6.Enabled = LoadCasesDataGridView.SelectedCells.Count > 0
    End Sub

    Private Sub LoadCasesDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles LoadCasesDataGridView.KeyDown
        ' Ctrl+C copies only the selected cells, as Button6 does; Ctrl+V pastes, as Button5 does.
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.C
                    Tools.CopyClipboard(LoadCasesDataGridView, False)
                Case Keys.V
                    PasteClipboard()
            End Select
        End If
    End Sub

    Private Sub LoadCasesDataGridView_Sorted(sender As Object, e As EventArgs) Handles LoadCasesDataGridView.Sorted
        ' Sorting reorders the rows, so the unbound type texts in column 1 must be rewritten for
        ' their new rows.
        LoadValues()
    End Sub

    ''' <summary>
    ''' Writes each case's type text into column 1 of the row at the same index, then reruns the
    ''' duplicate-name check. An empty list writes nothing.
    ''' </summary>
    Private Sub LoadValues()

        Dim count As Integer = LoadCases.Count()

        ' The loop runs from 1 to count and uses i - 1 for indexing, so it covers indices 0 to
        ' count - 1.
        For i As Integer = 1 To count
            Select Case LoadCases(i - 1).Type
                Case LoadCaseInteraction.InteractionType.MyMz
                    Me.LoadCasesDataGridView.Item(1, i - 1).Value = "Moment about " + Me.axesConvention.getHorAxisName + " - Moment about " + Me.axesConvention.getVerAxisName
                Case LoadCaseInteraction.InteractionType.NMy
                    Me.LoadCasesDataGridView.Item(1, i - 1).Value = "Axial force - Moment about " + Me.axesConvention.getHorAxisName
                Case LoadCaseInteraction.InteractionType.NMz
                    Me.LoadCasesDataGridView.Item(1, i - 1).Value = "Axial force - Moment about " + Me.axesConvention.getVerAxisName
            End Select
        Next

        CheckForSameNames(0, LoadCasesDataGridView, GetLoadCaseNames, True)
    End Sub

    ''' <summary>
    ''' Adds a case with the "ULS" parameter-set name and the next free name beginning with "lc ".
    ''' It then fills its type text and scrolls to the new last row, which becomes the only selected
    ''' row.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' add new load case
        Dim lc As New LoadCaseInteraction()

        lc.AnalysisParamsName = "ULS"
        lc.Name = Tools.FindNextAvailableName(Me.GetLoadCaseNames, "lc ")

        LoadCases.Add(lc)
        LoadValues()
        LoadCasesDataGridView.ClearSelection()
        LoadCasesDataGridView.FirstDisplayedScrollingRowIndex = LoadCasesDataGridView.RowCount - 1
        LoadCasesDataGridView.Rows(LoadCasesDataGridView.RowCount - 1).Selected = True

        EnableDisableButtons()
    End Sub

    ''' <summary>
    ''' A row counts as selected if any of its cells or the whole row is selected; each row appears
    ''' only once in the list.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        If MessageBox.Show("Are you sure, do you want to delete the selected load case(s)?", _
                                               "Confirm deletion", _
                                                MessageBoxButtons.YesNo, _
                                                MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        Dim toDelete As New List(Of Integer)
        For Each cell As DataGridViewCell In Me.LoadCasesDataGridView.SelectedCells
            If Not toDelete.Contains(cell.RowIndex) Then
                toDelete.Add(cell.RowIndex)
            End If
        Next
        For Each row As DataGridViewRow In Me.LoadCasesDataGridView.SelectedRows
            If Not toDelete.Contains(row.Index) Then
                toDelete.Add(row.Index)
            End If
        Next

        ' Indices are removed in ascending order, and each removal moves later rows up by one, so
        ' k is subtracted from each index. For example, rows 1, 3 and 4 become RemoveAt(1),
        ' RemoveAt(2) and RemoveAt(2).
        toDelete.Sort()

        Dim k As Integer = 0
        For Each i As Integer In toDelete
            LoadCases.RemoveAt(i - k)
            k += 1
        Next

        ' Deleting the last case disables Delete, Copy-selected and Assign.
        EnableDisableButtons()

    End Sub

    ''' <summary>
    ''' Builds the hover text for the Options button. NoVariation gives an empty string, which shows
    ''' no tooltip, and a variation that is neither axial force nor reinforcement ratio gives just
    ''' "Analysis for ".
    ''' </summary>
    Private Function GetToolTipText(ByVal lCase As LoadCaseInteraction) As String

        With lCase
            If .Variation = LoadCaseInteraction.ValueToVary.NoVariation Then
                Return ""
            Else
                Dim st As String = "Analysis for "
                If .Variation = LoadCaseInteraction.ValueToVary.AxialForce Then
                    st &= "axial force values: "
                    ' Values are listed from the last index down to the first, separated by commas
                    ' and ending with a period. For example, axial forces {10, 20, 30} give
                    ' "Analysis for axial force values: 30, 20, 10." in the formatter's notation.
                    For i As Integer = .AxialForceValues.Count - 1 To 0 Step -1
                        Dim val As Double = .AxialForceValues(i)
                        st &= NumberFormatter.Number.ConvertToString(val)
                        If i = 0 Then
                            st &= "."
                        Else
                            st &= ", "
                        End If
                    Next
                ElseIf .Variation = LoadCaseInteraction.ValueToVary.ReinforcementRatio Then
                    st &= "reinforcement ratio values: "
                    For i As Integer = .ReinforcementRatioValues.Count - 1 To 0 Step -1
                        Dim val As Double = .ReinforcementRatioValues(i)
                        st &= NumberFormatter.Number.ConvertToString(val)
                        If i = 0 Then
                            st &= "."
                        Else
                            st &= ", "
                        End If
                    Next
                End If
                Return st
            End If
        End With
    End Function

    ''' <summary>
    ''' Pastes tab-separated clipboard text. If the text's block matches the selected rectangle in
    ''' size, it overwrites those cells; if it is as wide as the whole grid, it appends one new load
    ''' case per line; anything else shows an error message.
    ''' </summary>
    Private Sub PasteClipboard()

        Dim minCol As Integer = Integer.MaxValue
        Dim maxCol As Integer = Integer.MinValue
        Dim minRow As Integer = Integer.MaxValue
        Dim maxRow As Integer = Integer.MinValue

        ' Finds the bounding rectangle of the selection. With nothing selected the minimums stay
        ' at MaxValue and the maximums at MinValue, so the range check below loops zero times.
        For Each cell As DataGridViewCell In Me.LoadCasesDataGridView.SelectedCells
            minCol = Math.Min(minCol, cell.ColumnIndex)
            minRow = Math.Min(minRow, cell.RowIndex)
            maxCol = Math.Max(maxCol, cell.ColumnIndex)
            maxRow = Math.Max(maxRow, cell.RowIndex)
        Next

        Dim rangeIsSelected As Boolean = True
        ' A paste target must be a full rectangle: a selection with gaps inside its bounding box
        ' is rejected.
        For r As Integer = minRow To maxRow
            For c As Integer = minCol To maxCol
                If Not Me.LoadCasesDataGridView.Item(c, r).Selected Then
                    rangeIsSelected = False
                End If
            Next
        Next

        If Not rangeIsSelected Then
            MessageBox.Show("This selection for pasting cell values is not valid.", "Invalid selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim clipboardText As String = System.Windows.Forms.Clipboard.GetText()
        ' Lines are split on line feed and any trailing carriage return is removed, so both LF and
        ' CRLF text work. A trailing newline leaves an empty last element, which is dropped; empty
        ' clipboard text therefore ends with no lines at all.
        Dim lines As String() = clipboardText.Split(Chr(10)) ' new lines
        If lines(lines.Length - 1) = "" Then
            ReDim Preserve lines(lines.Length - 2)
        End If

        Dim valuesStringList As New List(Of String)
        For Each line As String In lines
            If line.Length > 0 AndAlso line(line.Length - 1) = Chr(13) Then ' return symbol
                valuesStringList.Add(line.Remove(line.Length - 1, 1))
            Else
                valuesStringList.Add(line)
            End If
        Next

        Dim allValuesList As New List(Of List(Of String))

        For Each row As String In valuesStringList
            Dim columns As String() = row.Split(Chr(9)) ' tabulation (of excel columns)
            ' add this line to the list "allValues". Each line is a a list of the cells
            Dim cells As New List(Of String)
            For Each col As String In columns
                cells.Add(col)
            Next
            allValuesList.Add(cells)
        Next
        ' Cells of a later line beyond the first line's width are ignored
        For Each cells As List(Of String) In allValuesList
            If cells.Count > allValuesList(0).Count Then cells.RemoveRange(allValuesList(0).Count, cells.Count - allValuesList(0).Count)
        Next

        ' For example, with a 2×2 selection, the text "a\tb\r\nc\td\r\n" gives two lines of two
        ' cells each, so a, b, c and d are written row by row starting at the top-left selected
        ' cell.
        If Me.LoadCasesDataGridView.SelectedCells.Count > 0 AndAlso allValuesList.Count > 0 AndAlso (maxRow - minRow + 1 = allValuesList.Count) AndAlso (maxCol - minCol + 1 = allValuesList(0).Count) Then
            Dim r As Integer = minRow
            For Each line As List(Of String) In allValuesList
                Dim c As Integer = minCol
                For Each val As String In line
                    SetDataGridViewValue(Me.LoadCasesDataGridView.Item(c, r), val)
                    c += 1
                Next
                r += 1
            Next


        ElseIf allValuesList.Count > 0 AndAlso allValuesList(0).Count = Me.LoadCasesDataGridView.ColumnCount Then
            ' New rows start at the current row count, the index the first appended case will
            ' take.
            Dim r As Integer = Me.LoadCasesDataGridView.RowCount
            For Each line As List(Of String) In allValuesList
                ' paste in new load cases
                Dim lc As New LoadCaseInteraction()
                ' New cases take the first analysis parameter set's name, so this branch needs
                ' AnalysisParams to hold at least one set.
                lc.AnalysisParamsName = Me.AnalysisParams(0).Name
                lc.Name = Tools.FindNextAvailableName(Me.GetLoadCaseNames, "lc ")
                LoadCases.Add(lc)
                ' The case is added and its type text loaded before its cells are written, so the
                ' row exists in the grid when SetDataGridViewValue addresses it.
                LoadValues()
                Dim col As Integer = 0

                For Each val As String In line
                    SetDataGridViewValue(Me.LoadCasesDataGridView.Item(col, r), val)
                    col += 1
                Next
                r += 1
            Next

        Else
            MessageBox.Show("This selection for pasting cell values is not valid.", "Invalid selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        LoadCasesDataGridView.Refresh()

    End Sub

    ''' <summary>
    ''' Routes one pasted value by column. Column 1 text must match one of the three type texts
    ''' exactly, or Type is left unchanged. Column 2 is accepted only if an analysis parameter set
    ''' has that exact name. Any other column goes through Tools.SetCellText.
    ''' </summary>
    Private Sub SetDataGridViewValue(ByVal cell As DataGridViewCell, ByVal val As String)
        If cell.ColumnIndex = 1 Then ' Interaction Type column
            If val = "Moment about " + Me.axesConvention.getHorAxisName + " - Moment about " + Me.axesConvention.getVerAxisName Then
                LoadCases(cell.RowIndex).Type = LoadCaseInteraction.InteractionType.MyMz
            ElseIf val = "Axial force - Moment about " + Me.axesConvention.getHorAxisName Then
                LoadCases(cell.RowIndex).Type = LoadCaseInteraction.InteractionType.NMy
            ElseIf val = "Axial force - Moment about " + Me.axesConvention.getVerAxisName Then
                LoadCases(cell.RowIndex).Type = LoadCaseInteraction.InteractionType.NMz
            End If
            ' Rewrites column 1 from the cases' Types, so a text that matched no type is replaced
            ' by the case's current type text.
            LoadValues()
        ElseIf cell.ColumnIndex = 2 Then ' Analysis parameters column
            Dim foundParams As Boolean = False
            For Each lc As AnalysisParameters In Me.AnalysisParams
                If lc.Name = val Then
                    foundParams = True
                End If
            Next
            If foundParams Then
                LoadCases(cell.RowIndex).AnalysisParamsName = val
            End If
        Else
            Tools.SetCellText(cell, val)
        End If
    End Sub

    Private Sub EnableDisableButtons()
        ' Delete, Copy-selected and Assign need at least one row; Copy-selected is also updated on
        ' each selection change.
        Button2.Enabled = LoadCasesDataGridView.Rows.Count > 0
        Button6.Enabled = LoadCasesDataGridView.Rows.Count > 0
        Button8.Enabled = LoadCasesDataGridView.Rows.Count > 0
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click

        Dim frm As New AssignAnalysisParamsForm()
        frm.analysisParams = Me.AnalysisParams
        ' The rest runs only when the assign dialog returns OK; any other result assigns nothing.
        If frm.ShowDialog = DialogResult.OK Then

            ' Assign set of Analysis Parameters to load cases

            ' Step 1: Make a list that contains the selected rows and one cell per row

            Dim selectedRows As New List(Of Integer)
            For Each cell As DataGridViewCell In Me.LoadCasesDataGridView.SelectedCells
                If Not selectedRows.Contains(cell.RowIndex) Then
                    selectedRows.Add(cell.RowIndex)
                End If
            Next
            For Each row As DataGridViewRow In Me.LoadCasesDataGridView.SelectedRows
                If Not selectedRows.Contains(row.Index) Then
                    selectedRows.Add(row.Index)
                End If
            Next
            selectedRows.Sort()

            ' Step 2: Assign selected Analysis Parameters Set to the selected rows

            If frm.assignToSelectedLoadCasesOnly Then
                ' Selected rows only
                For Each dataGridRowIndex As Integer In selectedRows
                    ' The list index is found by the row's Name in column 0 rather than by using
                    ' the row index directly.
                    Dim lcName As String = CStr(LoadCasesDataGridView.Item(0, dataGridRowIndex).Value)
                    Dim lcIndex As Integer = LoadCases.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(LoadCaseInteraction))("Name"), lcName)
                    CType(LoadCases(lcIndex), LoadCaseInteraction).AnalysisParamsName = frm.analysisParamsSetNameToAssign
                Next
            Else
                ' All!
                For Each lc As Loadcase In LoadCases
                    ' Here every load case gets the chosen set, whatever is selected.
                    lc.AnalysisParamsName = frm.analysisParamsSetNameToAssign
                Next
            End If
            ' Redraws the grid so the new parameter-set names appear in column 2.
            LoadCasesDataGridView.Refresh()
        End If


    End Sub

    Private Sub LoadCasesInteractionForm_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        HelpRequest()
        ' Cancelling stops the form's default help-button handling once the help topic has been
        ' opened.
        e.Cancel = True
    End Sub

    Private Sub LoadCasesInteractionForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        HelpRequest()
    End Sub

    Private Sub HelpRequest()
        ' Opens the help topic for this form from the compiled help file in the application's
        ' startup folder.
        System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & "\CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "lcinteractionform.htm")
    End Sub

End Class
