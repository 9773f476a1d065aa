' Edits moment-curvature load cases in a grid bound to the caller's LoadCases list, which is
' changed in place. The caller fills the public fields (LoadCases, AnalysisParams, axesConvention,
' Units and the others) before showing the form, and the Load handler builds the grid's columns
' from them. The curvature-type column has no data property. LoadValues writes its text from each
' case's Type after binding, sorting, adding or pasting, and edits reach Type through the combo's
' SelectedIndexChanged handler or SetDataGridViewValue. Closing with OK is refused when concrete
' is defined and any case's analysis parameters set uses a rectangular compression block.
Imports System.ComponentModel
Imports GeneralTools
Imports Parameters

Public Class LoadCasesMomentCurvatureForm

    ''' <summary>
    ''' Name of a load case to select when the form loads; left empty, no row is preselected.
    ''' </summary>
    Public lcNameToShow As String = ""

    Public Units As Parameters.Units
    Public axesConvention As AxesConvention

    Public LoadCases As SortableBindingList(Of LoadCaseMomentCurvature)
    Public AnalysisParams As SortableBindingList(Of AnalysisParameters)

    ''' <summary>
    ''' When True, FormClosing checks each case's analysis parameters set before accepting OK.
    ''' </summary>
    Public hasConcreteAndConcreteRegDefined As Boolean = False
    Public LoadsApplicationPoint As Parameters.CalculationParameters.Loads_Application_Point

    ''' <summary>
    ''' A single tooltip serves all the button hover handlers and is disposed with the form.
    ''' </summary>
    Private ReadOnly hoverToolTip As New ToolTip()

    ''' <summary>
    ''' Names in list order, used for the duplicate-name check and to pick the next free name for
    ''' new cases.
    ''' </summary>
    Private ReadOnly Property GetLoadCaseNames As List(Of String)
        Get
            Dim names As New List(Of String)
            For Each lc As Loadcase In LoadCases
                names.Add(lc.Name)
            Next
            Return names
        End Get
    End Property

#Region "form mouse Hovering Events"
    Private Sub Button1_MouseHover(sender As Object, e As EventArgs) Handles Button1.MouseHover
        hoverToolTip.SetToolTip(CType(sender, Button), "Add new load case")
    End Sub

    Private Sub Button2_MouseHover(sender As Object, e As EventArgs) Handles Button2.MouseHover
        hoverToolTip.SetToolTip(CType(sender, Button), "Delete current load case")
    End Sub

    Private Sub Button8_MouseHover(sender As Object, e As EventArgs) Handles Button8.MouseHover
        hoverToolTip.SetToolTip(CType(sender, Button), "Assign Analysis Parameters to multiple load cases")
    End Sub

    Private Sub Button6_MouseHover(sender As Object, e As EventArgs) Handles Button6.MouseHover
        hoverToolTip.SetToolTip(CType(sender, Button), "Copy selected values")
    End Sub

    Private Sub Button7_MouseHover(sender As Object, e As EventArgs) Handles Button7.MouseHover
        hoverToolTip.SetToolTip(CType(sender, Button), "Copy all values")
    End Sub

    Private Sub Button5_MouseHover(sender As Object, e As EventArgs) Handles Button5.MouseHover
        hoverToolTip.SetToolTip(CType(sender, Button), "Paste values")
    End Sub
#End Region

#Region "form events"

    Private Sub LoadCasesMomentCurvatureForm_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        hoverToolTip.Dispose()
    End Sub

    Private Sub LoadCasesMomentCurvatureForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing through the window's close box leaves DialogResult at None, so it is treated as
        ' Cancel and the parameters check below runs only for OK.
        If DialogResult = Windows.Forms.DialogResult.None Then DialogResult = Windows.Forms.DialogResult.Cancel
        If hasConcreteAndConcreteRegDefined And DialogResult = Windows.Forms.DialogResult.OK Then
            Dim loadCasesWithRectBlockStress As String = ""
            For Each lc As LoadCaseMomentCurvature In LoadCases
                ' Finds the parameters set that the case names, so its concrete compression curve
                ' type can be checked.
                Dim index As Integer = AnalysisParams.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(AnalysisParameters))("Name"), lc.AnalysisParamsName)
                If AnalysisParams(index).AnalysisParams_ConcreteData.CurveType_Compression = AnalysisParameters_ConcreteData.ConcreteCurve_CompressionPart.Type1_Rectangular Then
                    loadCasesWithRectBlockStress &= lc.Name & ", "
                End If
            Next
            ' Drops the trailing separator, so "lc 1, lc 2, " becomes "lc 1, lc 2" for the
            ' message.
            If loadCasesWithRectBlockStress.EndsWith(", ") Then loadCasesWithRectBlockStress = loadCasesWithRectBlockStress.Remove(loadCasesWithRectBlockStress.Length - 2, 2)
            If loadCasesWithRectBlockStress <> "" Then
                MessageBox.Show("Load case(s) " & loadCasesWithRectBlockStress & " have been assigned with a rectangular concrete stress/strain block, which is not valid for moment curvature analysis! Please change the corresponding analysis parameters set.",
                                "Cannot use assigned analysis parameters", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Cancelling the close keeps the dialog open so the user can pick another
                ' parameters set.
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub LoadCasesMomentCurvatureForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        LoadCasesDataGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        LoadCasesDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        ' Columns are built by hand, so only the five added below appear, in this order: name,
        ' type, angle, parameters, options.
        LoadCasesDataGridView.AutoGenerateColumns = False
        LoadCasesDataGridView.AutoSize = True

        Dim nameColumn As New DataGridViewTextBoxColumn
        nameColumn.DataPropertyName = "Name"
        nameColumn.HeaderText = "Name"
        nameColumn.SortMode = DataGridViewColumnSortMode.Automatic

        LoadCasesDataGridView.Columns.Add(nameColumn)

        ' The order of these choices matters. MomentCurvatureType_SelectedIndexChanged maps index
        ' 0 to Axial, 1 to AboutY and 2 to AboutZ.
        Dim choices As String() = {"Axial force", "Moment about " & axesConvention.getHorAxisName(), "Moment about " & axesConvention.getVerAxisName()}

        ' Create the combo box column.
        Dim dataGridViewColumnComboBox As New DataGridViewComboBoxColumn()
        ' This column has no DataPropertyName, so its value is not bound to the load case and must
        ' be written by LoadValues.
        dataGridViewColumnComboBox.DataSource = choices
        dataGridViewColumnComboBox.HeaderText = "Moment curvature type"
        dataGridViewColumnComboBox.SortMode = DataGridViewColumnSortMode.NotSortable
        dataGridViewColumnComboBox.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dataGridViewColumnComboBox.Resizable = DataGridViewTriState.False

        ' Add the combo box column to the DataGridView
        LoadCasesDataGridView.Columns.Add(dataGridViewColumnComboBox)

        Dim angColumn As New DataGridViewTextBoxColumn
        angColumn.DataPropertyName = "CustomAngle"
        angColumn.HeaderText = "Custom Angle [deg]"
        angColumn.SortMode = DataGridViewColumnSortMode.NotSortable

        LoadCasesDataGridView.Columns.Add(angColumn)

        Dim dataGridViewColumnApp As New DataGridViewComboBoxColumn()
        ' The combo lists the parameter sets by Name, and the cell is bound to the case's
        ' AnalysisParamsName.
        dataGridViewColumnApp.DataSource = AnalysisParams
        dataGridViewColumnApp.DisplayMember = "Name"
        dataGridViewColumnApp.HeaderText = "Analysis Parameters"
        dataGridViewColumnApp.DataPropertyName = "AnalysisParamsName"
        dataGridViewColumnApp.SortMode = DataGridViewColumnSortMode.NotSortable
        ' Add the combo box column to the DataGridView
        LoadCasesDataGridView.Columns.Add(dataGridViewColumnApp)

        ' Create a button column.
        Dim ButtonColumn As New DataGridViewButtonColumn()

        ButtonColumn.Text = "Options..."

        ' Add the button column to the control.
        ButtonColumn.HeaderText = "Options"
        LoadCasesDataGridView.Columns.Add(ButtonColumn)
        ' Every cell in this column shows the column's Text; CellClick reacts to column 4 to open
        ' the options dialog.
        ButtonColumn.UseColumnTextForButtonValue = True

        ' Binding raises DataSourceChanged, which runs LoadValues to fill the type column.
        LoadCasesDataGridView.DataSource = LoadCases
        LoadCasesDataGridView.ShowCellErrors = True

        EnableDisableButtons()

        Tools.CenterButtonsOnControl(Me, Button4, Button3)

        If lcNameToShow <> "" Then
            LoadCasesDataGridView.ClearSelection()
            ' Locates the row whose case has the requested name and selects it.
            Dim index As Integer = LoadCases.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Loadcase))("Name"), lcNameToShow)
            LoadCasesDataGridView.Rows(index).Selected = True
        End If

        ' The label explains where loads are reported, depending on the loads application point
        ' from the calculation parameters.
        Select Case LoadsApplicationPoint
            Case Parameters.CalculationParameters.Loads_Application_Point.AxesOrigin
                Label1.Text = "Loads are reported at the axes origin." & vbNewLine &
                              "Use Analysis -> Calculation parameters menu to change."
            Case Parameters.CalculationParameters.Loads_Application_Point.Centroid
                Label1.Text = "Loads are reported at the geometric centroid of the cross section." & vbNewLine &
                              "Use Analysis -> Calculation parameters menu to change."
            Case Parameters.CalculationParameters.Loads_Application_Point.PlasticCenter
                Label1.Text = "Loads are reported at the plastic center of the cross section." & vbNewLine &
                              "Use Analysis -> Calculation parameters menu to change."
        End Select

    End Sub
#End Region

#Region "Grid events"
    Private Sub LoadCasesDataGridView_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LoadCasesDataGridView.CellClick
        ' Column 4 is the options button column; header clicks (row -1) are ignored.
        If e.RowIndex > -1 And e.ColumnIndex = 4 Then
            Dim optionForm As New OptionsMomentCurvatureForm With {.Units = Me.Units, .axesConvention = Me.axesConvention}
            ' The options form edits the live case, so a clone is kept beforehand to undo those
            ' edits.
            Dim clonedValue As LoadCaseMomentCurvature = DirectCast(LoadCases(e.RowIndex).Clone(), LoadCaseMomentCurvature)

            optionForm.loadCase = LoadCases(e.RowIndex)
            If optionForm.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                ' On Cancel the list element is replaced by a copy of the snapshot, discarding
                ' anything the dialog changed.
                LoadCases(e.RowIndex) = DirectCast(clonedValue.Clone(), LoadCaseMomentCurvature)
            End If
        End If
    End Sub

    Private Sub LoadCasesDataGridView_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles LoadCasesDataGridView.CellFormatting
        ' Double cells are shown through the shared number formatter instead of the default
        ' conversion.
        If TypeOf e.Value Is Double Then
            If IsNumeric(e.Value) Then
                e.Value = NumberFormatter.Number.ConvertToString(CDbl(e.Value))
                e.FormattingApplied = True
            Else
                e.FormattingApplied = False
            End If
        End If
        ' The options cell's tooltip lists the values being varied; the count check skips rows
        ' that have no case behind them.
        If e.ColumnIndex = 4 And e.RowIndex > -1 And e.RowIndex < LoadCases.Count Then
            LoadCasesDataGridView(4, e.RowIndex).ToolTipText = GetToolTipText(LoadCases(e.RowIndex))
        End If
    End Sub

    Private Sub LoadCasesDataGridView_CellValidated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LoadCasesDataGridView.CellValidated, LoadCasesDataGridView.CellValueChanged
        ' With duplicate names in column 0, Add and OK stay disabled until the names are unique
        ' again. Mono's grid raises CellValidated before it writes the cell's value, so the check
        ' runs again once the value is written.
        Dim formIsValid = DataGridTools.CheckForSameNames(0, LoadCasesDataGridView, GetLoadCaseNames, True)
        Button1.Enabled = formIsValid
        Button4.Enabled = formIsValid
    End Sub

    Private Sub LoadCasesDataGridView_DataSourceChanged(sender As Object, e As EventArgs) Handles LoadCasesDataGridView.DataSourceChanged
        LoadValues()
    End Sub
    ''' <summary>
    ''' The grid reuses its editing controls, so the type handler is first detached from any combo
    ''' so that it is never attached twice.
    ''' </summary>
    Private Sub LoadCasesDataGridView_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles LoadCasesDataGridView.EditingControlShowing
        If TypeOf e.Control Is ComboBox Then
            RemoveHandler DirectCast(e.Control, ComboBox).SelectedIndexChanged, AddressOf MomentCurvatureType_SelectedIndexChanged
            ' Mono's grid opens the combo on its first item; the cell's value is selected instead.
            DirectCast(e.Control, ComboBox).SelectedIndex = DirectCast(e.Control, ComboBox).FindStringExact(Convert.ToString(LoadCasesDataGridView.CurrentCell.FormattedValue))
        End If
        'Referencing the ComboBox Cell
        If LoadCasesDataGridView.CurrentCell.ColumnIndex = 1 Then
            If TypeOf e.Control Is ComboBox Then
                AddHandler DirectCast(e.Control, ComboBox).SelectedIndexChanged, AddressOf MomentCurvatureType_SelectedIndexChanged
            End If
        End If
    End Sub

    ''' <summary>
    ''' Because the type column is unbound, the selection is written straight to the current row's
    ''' case, using the order of the choices array; an index of -1 (no selection) changes nothing.
    ''' </summary>
    Private Sub MomentCurvatureType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim selectedIndex As Integer = DirectCast(sender, ComboBox).SelectedIndex
        If selectedIndex >= 0 Then
            If selectedIndex = 0 Then
                LoadCases(LoadCasesDataGridView.CurrentRow.Index).Type = LoadCaseMomentCurvature.MomentCurvatureType.Axial
            ElseIf selectedIndex = 1 Then
                LoadCases(LoadCasesDataGridView.CurrentRow.Index).Type = LoadCaseMomentCurvature.MomentCurvatureType.AboutY
            Else
                LoadCases(LoadCasesDataGridView.CurrentRow.Index).Type = LoadCaseMomentCurvature.MomentCurvatureType.AboutZ
            End If
        End If
    End Sub

    Private Sub LoadCasesDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles LoadCasesDataGridView.DataError
        ' Errors raised by the grid while reading or writing cells are not rethrown as exceptions.
        e.ThrowException = False
    End Sub

#End Region

#Region "clipboard related functions and events"

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        PasteClipboard()
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        Tools.CopyClipboard(LoadCasesDataGridView, False)
    End Sub

    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        Tools.CopyClipboard(LoadCasesDataGridView, True)
    End Sub

    Private Sub LoadCasesDataGridView_SelectionChanged(sender As System.Object, e As System.EventArgs) Handles LoadCasesDataGridView.SelectionChanged
        ' Copying the selection needs at least one selected cell.
        Button6.Enabled = LoadCasesDataGridView.SelectedCells.Count > 0
    End Sub
    Private Sub LoadCasesDataGridView_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles LoadCasesDataGridView.KeyDown
        ' Ctrl+C copies the selected cells and Ctrl+V pastes, the same as Button6 and Button5.
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.C
                    Tools.CopyClipboard(LoadCasesDataGridView, False)
                Case Keys.V
                    PasteClipboard()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' After a sort the unbound type cells no longer match their rows, so their text is rewritten
    ''' from the cases.
    ''' </summary>
    Private Sub LoadCasesDataGridView_Sorted(sender As Object, e As EventArgs) Handles LoadCasesDataGridView.Sorted
        LoadValues()
    End Sub

#End Region

#Region "private footprints"
    ''' <summary>
    ''' Fills the type column from each case's Type, assuming grid row i shows LoadCases(i). An
    ''' empty list leaves the grid untouched.
    ''' </summary>
    Private Sub LoadValues()
        Dim rcount As Integer = LoadCases.Count
        For r As Integer = 1 To rcount
            Select Case LoadCases(r - 1).Type
                Case LoadCaseMomentCurvature.MomentCurvatureType.AboutY
                    LoadCasesDataGridView(1, r - 1).Value = "Moment about " & axesConvention.getHorAxisName()
                Case LoadCaseMomentCurvature.MomentCurvatureType.AboutZ
                    LoadCasesDataGridView(1, r - 1).Value = "Moment about " & axesConvention.getVerAxisName()
                Case LoadCaseMomentCurvature.MomentCurvatureType.Axial
                    LoadCasesDataGridView(1, r - 1).Value = "Axial force"
            End Select
        Next

        Dim formIsValid = DataGridTools.CheckForSameNames(0, LoadCasesDataGridView, GetLoadCaseNames, True)
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' New cases get the "SLS" parameters set name and the next free name starting with "lc ".
        Dim lc As New LoadCaseMomentCurvature()
        lc.AnalysisParamsName = "SLS"
        lc.Name = Tools.FindNextAvailableName(GetLoadCaseNames, "lc ")
        LoadCases.Add(lc)

        ' The new row's type cell is empty until LoadValues writes it.
        LoadValues()

        LoadCasesDataGridView.ClearSelection()
        ' Scrolls to the appended last row and selects it alone.
        LoadCasesDataGridView.FirstDisplayedScrollingRowIndex = LoadCasesDataGridView.RowCount - 1
        LoadCasesDataGridView.Rows(LoadCasesDataGridView.RowCount - 1).Selected = True

        EnableDisableButtons()
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        If MessageBox.Show("Are you sure, do you want to delete the selected load case(s)?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub

        Dim indexesToDelete As New List(Of Integer)

        ' Rows are collected from both selected cells and whole selected rows, without duplicates.
        For Each cell As DataGridViewCell In LoadCasesDataGridView.SelectedCells
            If Not indexesToDelete.Contains(cell.RowIndex) Then indexesToDelete.Add(cell.RowIndex)
        Next
        For Each row As DataGridViewRow In LoadCasesDataGridView.SelectedRows
            If Not indexesToDelete.Contains(row.Index) Then indexesToDelete.Add(row.Index)
        Next
        ' With ascending indexes, each removal shifts later rows up by one. For selected rows 1
        ' and 3, RemoveAt(1) runs and then RemoveAt(3 - 1 = 2), which is the former row 3.
        indexesToDelete.Sort()

        Dim decrement As Integer = 0
        For Each i As Integer In indexesToDelete
            LoadCases.RemoveAt(i - decrement)
            decrement += 1
        Next

        EnableDisableButtons()
    End Sub

    ''' <summary>
    ''' Returns an empty tooltip when nothing varies. Otherwise it lists the varied values from the
    ''' last index to the first, comma separated and ending with a period. For AxialForceValues of
    ''' 10, 20, 30 the values appear as 30, 20, 10.
    ''' </summary>
    Private Function GetToolTipText(lCase As LoadCaseMomentCurvature) As String
        With lCase
            If .Variation = LoadCaseMomentCurvature.ValueToVary.NoVariation Then
                GetToolTipText = ""
            Else
                Dim ToolTipText As String = "Analysis for "
                If .Variation = LoadCaseMomentCurvature.ValueToVary.AxialForce Then
                    ToolTipText &= "axial force values: "
                    For ff As Integer = .AxialForceValues.Count - 1 To 0 Step -1
                        Dim val As Double = .AxialForceValues(ff)
                        ToolTipText &= NumberFormatter.Number.ConvertToString(val)
                        If ff = 0 Then
                            ToolTipText &= "."
                        Else
                            ToolTipText &= ", "
                        End If
                    Next
                ElseIf .Variation = LoadCaseMomentCurvature.ValueToVary.ReinforcementRatio Then
                    ToolTipText &= "reinforcement ratio values: "
                    For ff As Integer = .ReinforcementRatioValues.Count - 1 To 0 Step -1
                        Dim val As Double = .ReinforcementRatioValues(ff)
                        ToolTipText &= NumberFormatter.Number.ConvertToString(val)
                        If ff = 0 Then
                            ToolTipText &= "."
                        Else
                            ToolTipText &= ", "
                        End If
                    Next
                End If
                GetToolTipText = ToolTipText
            End If
        End With
    End Function

    Private Sub PasteClipboard()
        ' Finds the bounding box of the selected cells. With no selection the minimums stay above
        ' the maximums, so the checks below run no iterations.
        Dim minCol As Integer = Integer.MaxValue
        Dim maxCol As Integer = Integer.MinValue
        Dim minRow As Integer = Integer.MaxValue
        Dim maxRow As Integer = Integer.MinValue
        For Each cell As DataGridViewCell In Me.LoadCasesDataGridView.SelectedCells
            minCol = Math.Min(minCol, cell.ColumnIndex)
            minRow = Math.Min(minRow, cell.RowIndex)
            maxCol = Math.Max(maxCol, cell.ColumnIndex)
            maxRow = Math.Max(maxRow, cell.RowIndex)
        Next
        Dim rangeSelected As Boolean = True
        For ii As Integer = minRow To maxRow
            For jj As Integer = minCol To maxCol
                ' The selection must be a full rectangle. Selecting only cells (0,0) and (1,1)
                ' gives a 2x2 box with two unselected cells, so the paste is refused.
                If Not Me.LoadCasesDataGridView(jj, ii).Selected Then
                    rangeSelected = False
                End If
            Next
        Next
        If rangeSelected = False Then
            MessageBox.Show("This selection for pasting cell values is not valid.", "Invalid selection", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End If

        ' Lines are split on LF, and a trailing empty piece left by a final line break is dropped.
        ' An empty clipboard yields no lines and ends in the invalid-selection message.
        Dim clipboardArray() As String = Clipboard.GetText.Split(Chr(10))
        If clipboardArray(clipboardArray.Length - 1) = "" Then
            ReDim Preserve clipboardArray(clipboardArray.Length - 2)
        End If
        Dim clipboardRows As New List(Of String)
        For Each line As String In clipboardArray
            ' Strips the CR left from CRLF line endings.
            If line.Length > 0 AndAlso line(line.Length - 1) = vbCr Then
                clipboardRows.Add(line.Remove(line.Length - 1, 1))
            Else
                clipboardRows.Add(line)
            End If
        Next

        Dim clipboardValues As New List(Of List(Of String))
        For Each row As String In clipboardRows
            ' Cells within a line are tab separated.
            Dim lines() As String = row.Split(Chr(9))
            Dim rowValues As New List(Of String)
            For Each line As String In lines
                rowValues.Add(line)
            Next
            clipboardValues.Add(rowValues)
        Next
        ' Cells of a later line beyond the first line's width are ignored.
        For Each rowValues As List(Of String) In clipboardValues
            If rowValues.Count > clipboardValues(0).Count Then rowValues.RemoveRange(clipboardValues(0).Count, rowValues.Count - clipboardValues(0).Count)
        Next

        ' The first case pastes over the selection when its size matches the clipboard. For a
        ' 2-row by 3-column selection, the text "a\tb\tc\r\nd\te\tf\r\n" gives 2 lines of 3 values
        ' and fills the selection cell by cell.
        If Me.LoadCasesDataGridView.SelectedCells.Count > 0 AndAlso
            clipboardValues.Count > 0 AndAlso
            (maxRow - minRow + 1 = clipboardValues.Count And maxCol - minCol + 1 = clipboardValues(0).Count) Then

            Dim startRow As Integer = minRow
            For Each rowAr As List(Of String) In clipboardValues
                Dim startCol As Integer = minCol
                For Each val As String In rowAr
                    SetDataGridViewValue(Me.LoadCasesDataGridView(startCol, startRow), val)
                    startCol += 1
                Next
                startRow += 1
            Next

        ElseIf clipboardValues.Count > 0 AndAlso clipboardValues(0).Count = Me.LoadCasesDataGridView.ColumnCount Then

            ' The row count before adding is the index of the first appended row.
            Dim startRow As Integer = LoadCasesDataGridView.RowCount
            For Each rowAr As List(Of String) In clipboardValues
                Dim lc As New LoadCaseMomentCurvature()
                ' Appended cases take the first parameters set and a fresh name, which the pasted
                ' values may then overwrite.
                lc.AnalysisParamsName = AnalysisParams(0).Name
                lc.Name = Tools.FindNextAvailableName(GetLoadCaseNames, "lc ")

                LoadCases.Add(lc)
                ' Writes the new row's type text before the pasted values are set.
                LoadValues()
                Dim startCol As Integer = 0
                For Each val As String In rowAr
                    SetDataGridViewValue(Me.LoadCasesDataGridView(startCol, startRow), val)
                    startCol += 1
                Next
                startRow += 1
            Next
        Else
            MessageBox.Show("This selection for pasting cell values is not valid.", "Invalid selection", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End If

        LoadCasesDataGridView.Refresh()
    End Sub

    Private Sub SetDataGridViewValue(cell As DataGridViewCell, val As String)
        ' Type text is matched against the same labels used by LoadValues. Text that matches none
        ' leaves Type unchanged, and LoadValues then restores the displayed label.
        If cell.ColumnIndex = 1 Then
            If val = "Axial force" Then
                LoadCases(cell.RowIndex).Type = LoadCaseMomentCurvature.MomentCurvatureType.Axial
            ElseIf val = "Moment about " & axesConvention.getHorAxisName() Then
                LoadCases(cell.RowIndex).Type = LoadCaseMomentCurvature.MomentCurvatureType.AboutY
            ElseIf val = "Moment about " & axesConvention.getVerAxisName() Then
                LoadCases(cell.RowIndex).Type = LoadCaseMomentCurvature.MomentCurvatureType.AboutZ
            End If
            LoadValues()
        ElseIf cell.ColumnIndex = 3 Then
            ' Only the name of an existing analysis parameters set is accepted; anything else is
            ' ignored.
            Dim found As Boolean = False
            For Each a As AnalysisParameters In AnalysisParams
                If a.Name = val Then
                    found = True
                End If
            Next
            If found Then
                CType(LoadCases(cell.RowIndex), Loadcase).AnalysisParamsName = val
            End If
        Else
            ' Other columns go through the cell, converted to the property type. Text that does
            ' not convert is ignored.
            Tools.SetCellText(cell, val)
        End If
    End Sub

#End Region

    Private Sub EnableDisableButtons()
        ' Delete, copy-selected and assign-parameters need at least one row.
        Button2.Enabled = LoadCasesDataGridView.Rows.Count > 0
        Button6.Enabled = LoadCasesDataGridView.Rows.Count > 0
        Button8.Enabled = LoadCasesDataGridView.Rows.Count > 0
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim assignForm As New AssignAnalysisParamsForm
        ' The assign form receives the same parameter sets that the grid's combo column shows.
        assignForm.analysisParams = AnalysisParams
        If assignForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' find selection - rows and cells
            Dim indexesSelected As New List(Of Integer)

            ' Rows are gathered from selected cells and whole selected rows, without duplicates.
            For Each cell As DataGridViewCell In LoadCasesDataGridView.SelectedCells
                If Not indexesSelected.Contains(cell.RowIndex) Then indexesSelected.Add(cell.RowIndex)
            Next
            For Each row As DataGridViewRow In LoadCasesDataGridView.SelectedRows
                If Not indexesSelected.Contains(row.Index) Then indexesSelected.Add(row.Index)
            Next
            indexesSelected.Sort()

            If assignForm.assignToSelectedLoadCasesOnly Then
                ' Assign values to selected rows only
                For Each i In indexesSelected
                    ' Each selected case is found by the name shown in column 0 rather than by row
                    ' position.
                    Dim lcName As String = CType(LoadCasesDataGridView(0, i).Value, String)
                    Dim lcIndex As Integer = LoadCases.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(LoadCaseMomentCurvature))("Name"), lcName)
                    LoadCases(lcIndex).AnalysisParamsName = assignForm.analysisParamsSetNameToAssign

                Next
            Else
                ' Assign "AnalysisParams" values to all load cases
                For Each lc In LoadCases
                    lc.AnalysisParamsName = assignForm.analysisParamsSetNameToAssign
                Next
            End If
            ' Redraws the grid so the parameters column shows the new assignments.
            LoadCasesDataGridView.Refresh()
        End If
    End Sub

#Region "Form Help events"

    Private Sub LoadCasesMomentCurvatureForm_HelpButtonClicked(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        HelpRequest()
        ' Cancelling stops the form from entering its question-mark help mode; the help file opens
        ' directly instead.
        e.Cancel = True
    End Sub

    Private Sub LoadCasesMomentCurvatureForm_HelpRequested(sender As System.Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        HelpRequest()
    End Sub
    Private Sub HelpRequest()
        ' Opens this form's topic in the compiled help file in the application's startup folder.
        Help.ShowHelp(Me, Application.StartupPath & "\" & "CrossSectionAnalysisDesign.chm", _
            HelpNavigator.Topic, "lcmomentcurvatureform.htm")
    End Sub

#End Region

End Class
