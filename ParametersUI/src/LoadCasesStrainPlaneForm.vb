' Lets the user edit a list of strain-plane load cases in a grid bound directly to the caller's
' LoadCases list. Each load case has a strain e0, a curvature, a neutral axis angle and the name
' of an analysis parameter set. Because of the binding, additions, deletions, edits and pastes
' change that list in place. The caller fills the public fields before showing the form, and Load
' then builds five columns in a fixed order; the paste and assign code depend on those column
' indexes. Grid events keep the buttons in step with the duplicate-name check and the selection,
' and OK is refused when the rectangular concrete block check in FormClosing finds a matching load
' case.
Imports System.ComponentModel
Imports Parameters.DataGridTools

Public Class LoadCasesStrainPlaneForm

#Region "Properties and variables"

    ' Properties
    Public lcNameToShow As String = ""
    ''' <summary>
    ''' Must be set before the form loads, because LoadCasesStrainPlaneForm_Load reads Units,
    ''' LoadCases, AnalysisParams and LoadsApplicationPoint. An empty lcNameToShow means nothing is
    ''' preselected.
    ''' </summary>
    Public Units As Parameters.Units
    ''' <summary>
    ''' Set as the grid's data source. SetDataGridViewValue indexes this list with the grid row
    ''' index of the cell being pasted into.
    ''' </summary>
    Public LoadCases As GeneralTools.SortableBindingList(Of Parameters.LoadCaseStrainPlane)
    ''' <summary>
    ''' Supplies the items of the Analysis Parameters combo column and the name lookups in
    ''' FormClosing, paste and assign. Pasting into new rows reads its first item, so it needs at
    ''' least one set for that path.
    ''' </summary>
    Public AnalysisParams As GeneralTools.SortableBindingList(Of Parameters.AnalysisParameters)

    ' Show/hide additional message
    Public hasConcreteAndConcreteRegDefined As Boolean = False
    ''' <summary>
    ''' Only changes the e0 column tooltip and the Label1 text. Each of the three handled values
    ''' gets its own wording; any other value leaves both unset.
    ''' </summary>
    Public LoadsApplicationPoint As Parameters.CalculationParameters.Loads_Application_Point

    ' Names of all load cases
    Private ReadOnly Property GetLoadCaseNames() As List(Of String)
        Get
            ' A new list is built on every read, so duplicate checks and next-name searches see
            ' rows added a moment before.
            Dim lcNames As New List(Of String)
            For Each loadCase As Parameters.Loadcase In Me.LoadCases
                lcNames.Add(loadCase.Name)
            Next
            Return lcNames
        End Get
    End Property

#End Region

#Region "Buttons hovering"

    ' Shared tooltip for the buttons
    Private ReadOnly btnToolTip As New ToolTip

    ' Input button hovering help
    Private Sub Button1_MouseHover(sender As Object, e As System.EventArgs) Handles Button1.MouseHover
        ' Hover handlers attach their text to the single shared ToolTip the first time the pointer
        ' rests on each button.
        Me.btnToolTip.SetToolTip(DirectCast(sender, Button), "Add new load case")
    End Sub

    Private Sub Button2_MouseHover(sender As Object, e As System.EventArgs) Handles Button2.MouseHover
        Me.btnToolTip.SetToolTip(DirectCast(sender, Button), "Delete current load case")
    End Sub

    Private Sub Button8_MouseHover(sender As Object, e As System.EventArgs) Handles Button8.MouseHover
        Me.btnToolTip.SetToolTip(DirectCast(sender, Button), "Assign Analysis Parameters to multiple load cases")
    End Sub

    Private Sub Button6_MouseHover(sender As Object, e As System.EventArgs) Handles Button6.MouseHover
        Me.btnToolTip.SetToolTip(DirectCast(sender, Button), "Copy selected values")
    End Sub

    Private Sub Button7_MouseHover(sender As Object, e As System.EventArgs) Handles Button7.MouseHover
        Me.btnToolTip.SetToolTip(DirectCast(sender, Button), "Copy all values")
    End Sub

    Private Sub Button5_MouseHover(sender As Object, e As System.EventArgs) Handles Button5.MouseHover
        Me.btnToolTip.SetToolTip(DirectCast(sender, Button), "Paste values")
    End Sub

    Private Sub LoadCasesStrainPlaneForm_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        ' The shared ToolTip is created by this form, so it is disposed together with the form.
        Me.btnToolTip.Dispose()
    End Sub

    Private Sub Button4_MouseHover(sender As Object, e As System.EventArgs) Handles Button4.MouseHover
        Me.btnToolTip.SetToolTip(DirectCast(sender, Button), "Accept load cases and close")
    End Sub

#End Region

#Region "Form load/close events"

    Private Sub LoadCasesStrainPlaneForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Closing by the title bar leaves DialogResult at None. Mapping it to Cancel gives the
        ' caller a definite result and skips the OK-only check below.
        If Me.DialogResult = Windows.Forms.DialogResult.None Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If

        ' Check if a rectangular block for concrete is assigned for strain/plane analysis
        If hasConcreteAndConcreteRegDefined = True And Me.DialogResult = Windows.Forms.DialogResult.OK Then

            ' Collects the failing load case names as a comma-separated list. Each load case's set
            ' is found by matching AnalysisParamsName against the Name property of AnalysisParams.
            Dim name As String = ""

            ' Check which load cases have a rectangular concrete block
            For Each lc In Me.LoadCases

                ' If a Rectangular concrete block has been assigned, ask to change the selection
                If Me.AnalysisParams(Me.AnalysisParams.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Parameters.AnalysisParameters))("Name"), lc.AnalysisParamsName)).AnalysisParams_ConcreteData.CurveType_Compression = Parameters.AnalysisParameters_ConcreteData.ConcreteCurve_CompressionPart.Type1_Rectangular Then
                    name = name & lc.Name & ", "
                End If
            Next

            ' Drops the separator after the last name, e.g. "lc 1, lc 3, " becomes "lc 1, lc 3".
            If name.EndsWith(", ") Then
                name = name.Remove(name.Length - 2, 2)
            End If

            If name <> "" Then
                ' Show error
                MessageBox.Show("Load case(s) " & name & " have been assigned with a rectangular concrete stress/strain block, which is not valid for strain/plane analysis! Please change the corresponding analysis parameters set.", "Cannot use assigned analysis parameters", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                ' Cancelling keeps the form open with the grid intact, so the user can pick
                ' another analysis parameter set and press OK again.
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub LoadCasesStrainPlaneForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Change data grid view style - appearance
        Me.LoadCasesDataGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.LoadCasesDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        ' Only the five columns added below are shown. Their order fixes the indexes 0 to 4: Name,
        ' e0, phi, theta, then the analysis parameter set. Paste and SetDataGridViewValue rely on
        ' these indexes.
        Me.LoadCasesDataGridView.AutoGenerateColumns = False
        Me.LoadCasesDataGridView.AutoSize = True

        ' Add columns to Grid view

        ' Name
        Dim LcNameColumn As New System.Windows.Forms.DataGridViewTextBoxColumn
        With LcNameColumn
            .DataPropertyName = "Name"
            .HeaderText = "Name"
            ' Name is the only sortable column; the four value columns keep the list order.
            .SortMode = DataGridViewColumnSortMode.Automatic
        End With
        Me.LoadCasesDataGridView.Columns.Add(LcNameColumn)

        ' Strain
        Dim TxtCol As New DataGridViewTextBoxColumn
        With TxtCol
            .DataPropertyName = "e0"
            .HeaderText = "e0"
            Select Case Me.LoadsApplicationPoint
                Case Parameters.CalculationParameters.Loads_Application_Point.AxesOrigin
                    .ToolTipText = "Strain at origin (positive value means tension!)"
                Case Parameters.CalculationParameters.Loads_Application_Point.Centroid
                    .ToolTipText = "Strain at centroid (positive value means tension!)"
                Case Parameters.CalculationParameters.Loads_Application_Point.PlasticCenter
                    .ToolTipText = "Strain at plastic center (positive value means tension!)"
            End Select
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        Me.LoadCasesDataGridView.Columns.Add(TxtCol)

        ' Curvature
        Dim TxtCol1 As New DataGridViewTextBoxColumn
        With TxtCol1
            .DataPropertyName = "phi"
            ' The header takes its curvature unit text from the Units object, so Units must be set
            ' before Load runs.
            .HeaderText = "Curvature [" & Me.Units.Curvature_string & "]"
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        Me.LoadCasesDataGridView.Columns.Add(TxtCol1)

        ' Neutral axis angle
        Dim TxtCol2 As New DataGridViewTextBoxColumn
        With TxtCol2
            .DataPropertyName = "theta"
            .HeaderText = "NA angle [rad]"
            .ToolTipText = "Neutral axis angle in rad measure counter-clockwise"
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        Me.LoadCasesDataGridView.Columns.Add(TxtCol2)

        ' Analysis parameters
        Dim Cbx As New DataGridViewComboBoxColumn
        With Cbx
            ' The combo lists every analysis parameter set by its Name and writes the chosen name
            ' into the load case's AnalysisParamsName property.
            .DataSource = Me.AnalysisParams
            .DisplayMember = "Name"
            .HeaderText = "Analysis Parameters"
            .DataPropertyName = "AnalysisParamsName"
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        Me.LoadCasesDataGridView.Columns.Add(Cbx)

        ' Set binding list as data source
        Me.LoadCasesDataGridView.DataSource = Me.LoadCases

        Me.LoadCasesDataGridView.ShowCellErrors = True

        ' Disable or enable buttons
        EnableDisableButtons()

        ' Center buttons OK and Cancel
        GeneralTools.Tools.CenterButtonsOnControl(Me, Me.Button4, Me.Button3)

        ' Show and select the wanted load case 
        If Me.lcNameToShow <> "" Then
            Me.LoadCasesDataGridView.ClearSelection()

            ' The position found in LoadCases is used directly as the grid row index, since the
            ' grid is bound to that list.
            Dim indx As Integer = Me.LoadCases.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Parameters.Loadcase))("Name"), Me.lcNameToShow)
            Me.LoadCasesDataGridView.Rows(indx).Selected = True

        End If

        ' Informative message about application point
        Select Case Me.LoadsApplicationPoint
            Case Parameters.CalculationParameters.Loads_Application_Point.AxesOrigin
                Me.Label1.Text = "e0 strain is applied to the axes origin." & ControlChars.NewLine & "Use Analysis -> Calculation parameters menu to change."
            Case Parameters.CalculationParameters.Loads_Application_Point.Centroid
                Me.Label1.Text = "e0 strain is applied to the geometric centroid of the cross section." & ControlChars.NewLine & "Use Analysis -> Calculation parameters menu to change."
            Case Parameters.CalculationParameters.Loads_Application_Point.PlasticCenter
                Me.Label1.Text = "e0 strain is applied to the plastic center of the cross section." & ControlChars.NewLine & "Use Analysis -> Calculation parameters menu to change."
        End Select

    End Sub

#End Region

#Region "DataGridView events"

    Private Sub LoadCasesDataGridView_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles LoadCasesDataGridView.CellFormatting

        ' Double values are shown through NumberFormatter. Any other value type falls through to
        ' the grid's default formatting.
        If TypeOf e.Value Is Double Then

            If IsNumeric(e.Value) = True Then
                e.Value = NumberFormatter.Number.ConvertToString(CDbl(e.Value))
                e.FormattingApplied = True
            Else
                e.FormattingApplied = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Add and OK follow the result of the duplicate name check on column 0. Mono's grid raises
    ''' CellValidated before it writes the cell's value, so the check runs again once it is written.
    ''' </summary>
    Private Sub LoadCasesDataGridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles LoadCasesDataGridView.CellValidated, LoadCasesDataGridView.CellValueChanged

        ' Check for same names
        If CheckForSameNames(0, Me.LoadCasesDataGridView, Me.GetLoadCaseNames, True) = True Then
            Me.Button1.Enabled = True
            Me.Button4.Enabled = True
        Else
            Me.Button1.Enabled = False
            Me.Button4.Enabled = False
        End If

    End Sub

    Private Sub LoadCasesDataGridView_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles LoadCasesDataGridView.EditingControlShowing
        ' Mono's grid opens the combo on its first item; the cell's value is selected instead.
        Dim combo As ComboBox = TryCast(e.Control, ComboBox)
        ' Selects the entry whose text equals the cell's shown value. FindStringExact returns -1
        ' when no entry matches, and that leaves the combo with no selection.
        If combo IsNot Nothing Then combo.SelectedIndex = combo.FindStringExact(Convert.ToString(LoadCasesDataGridView.CurrentCell.FormattedValue))
    End Sub

    Private Sub LoadCasesDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles LoadCasesDataGridView.DataError
        ' A value the grid cannot convert or commit is dropped without raising an exception.
        e.ThrowException = False
    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        ' Paste clipboard
        PasteClipboard()
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        ' Copy only selected cells to clipboard
        GeneralTools.Tools.CopyClipboard(Me.LoadCasesDataGridView, False)
    End Sub

    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        ' Copy all cells to clipboard
        GeneralTools.Tools.CopyClipboard(Me.LoadCasesDataGridView, True)
    End Sub

    Private Sub LoadCasesDataGridView_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadCasesDataGridView.SelectionChanged
        ' Copy follows the selection here, while EnableDisableButtons sets it from the row count
        ' after an add or delete.
        Me.Button6.Enabled = Me.LoadCasesDataGridView.SelectedCells.Count > 0          ' Enable copy
    End Sub

    Private Sub LoadCasesDataGridView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LoadCasesDataGridView.KeyDown

        ' Ctrl+C copies only the selected cells, the same as Button6. Ctrl+V runs the same paste
        ' as Button5.
        If e.Control Then

            Select Case e.KeyCode
                Case Keys.C
                    GeneralTools.Tools.CopyClipboard(Me.LoadCasesDataGridView, False)
                Case Keys.V
                    PasteClipboard()
            End Select
        End If
    End Sub

#End Region

#Region "Button click events"

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        ' Create a new load case 
        Dim tmpLoadCase As New Parameters.LoadCaseStrainPlane

        ' Assign analysis parameter set
        tmpLoadCase.AnalysisParamsName = "SLS"

        ' Find next available name of load case
        tmpLoadCase.Name = GeneralTools.Tools.FindNextAvailableName(Me.GetLoadCaseNames, "lc ")

        ' Add loadcase to the list
        Me.LoadCases.Add(tmpLoadCase)
        Me.LoadCasesDataGridView.ClearSelection()
        ' Scrolls to the last grid row and selects only that row, which is where Add appended the
        ' new load case.
        Me.LoadCasesDataGridView.FirstDisplayedScrollingRowIndex = Me.LoadCasesDataGridView.RowCount - 1
        Me.LoadCasesDataGridView.Rows(Me.LoadCasesDataGridView.RowCount - 1).Selected = True

        ' Disable or enable buttons
        EnableDisableButtons()

    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click

        ' Verify deletion
        If MessageBox.Show("Are you sure, do you want to delete the selected load case(s)?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
            Return
        Else
            ' Get selected indexes
            Dim selectedRowIndexes As List(Of Integer) = New List(Of Integer)
            ' Counts rows already removed. Each RemoveAt shifts every later item up by one place.
            Dim indexCounter As Integer

            ' Get selected indexes from selected cells
            Dim dgvc As DataGridViewCell
            ' A user may select whole rows or single cells, so row indexes are gathered from both
            ' collections. Each index is kept only once.
            For Each dgvc In Me.LoadCasesDataGridView.SelectedCells
                If selectedRowIndexes.Contains(dgvc.RowIndex) = False Then
                    selectedRowIndexes.Add(dgvc.RowIndex)
                End If
            Next

            ' Get selected indexes from selected rows
            Dim dgvr As DataGridViewRow
            For Each dgvr In Me.LoadCasesDataGridView.SelectedRows
                If selectedRowIndexes.Contains(dgvr.Index) = False Then
                    selectedRowIndexes.Add(dgvr.Index)
                End If
            Next

            ' Sort indexes
            selectedRowIndexes.Sort()

            'Remove selectedRowIndexes items
            indexCounter = 0
            For Each index As Integer In selectedRowIndexes
                ' With the ascending sort, selected rows 1, 3 and 4 become RemoveAt(1),
                ' RemoveAt(2) and RemoveAt(2), which removes the right three items.
                Me.LoadCases.RemoveAt(index - indexCounter)
                indexCounter = indexCounter + 1
            Next

        End If

        ' Disable or enable buttons
        EnableDisableButtons()

    End Sub

    Private Sub PasteClipboard()

        ' Finds the bounding rectangle of the selection. With nothing selected the bounds stay at
        ' their extremes and the check loops below do not run.
        Dim MinCol As Integer = Integer.MaxValue
        Dim MaxCol As Integer = Integer.MinValue
        Dim MinRow As Integer = Integer.MaxValue
        Dim MaxRow As Integer = Integer.MinValue

        For Each dgvCell As DataGridViewCell In Me.LoadCasesDataGridView.SelectedCells
            MinCol = Math.Min(MinCol, dgvCell.ColumnIndex)
            MinRow = Math.Min(MinRow, dgvCell.RowIndex)
            MaxCol = Math.Max(MaxCol, dgvCell.ColumnIndex)
            MaxRow = Math.Max(MaxRow, dgvCell.RowIndex)
        Next

        ' Check selected cells
        Dim tmpSelectedCellsOK As Boolean = True
        ' Every cell inside the rectangle must be selected. An L-shaped selection over rows 0 to 1
        ' and columns 0 to 1 that misses cell (1,1) fails here.
        For ir As Integer = MinRow To MaxRow
            For ic As Integer = MinCol To MaxCol
                If Me.LoadCasesDataGridView(ic, ir).Selected = False Then
                    tmpSelectedCellsOK = False
                End If
            Next
        Next

        If tmpSelectedCellsOK = False Then
            MessageBox.Show("This selection for pasting cell values is not valid.", "Invalid selection", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
            Return
        End If

        ' Get clipboard rows
        Dim rows() As String = Clipboard.GetText().Split(ControlChars.Lf)

        If rows(rows.Length - 1) = "" Then
            ' Removes that final empty line. An empty clipboard becomes a zero-length array, which
            ' reaches the invalid-selection message.
            ReDim Preserve rows(rows.Length - 2)
        End If

        ' Get the cells from each row
        Dim rowsCells = New List(Of String)
        For Each row In rows
            ' remove cr at end of line
            If row.EndsWith(ControlChars.Cr) Then
                rowsCells.Add(row.Remove(row.Length - 1, 1))
            Else
                rowsCells.Add(row)
            End If
        Next

        ' Get cells per row
        Dim rowListStringParts As List(Of List(Of String)) = New System.Collections.Generic.List(Of List(Of String))
        For Each cells As String In rowsCells
            Dim cellsToParts As String() = cells.Split(ControlChars.Tab)
            Dim parts As List(Of String) = New System.Collections.Generic.List(Of String)

            For Each cell As String In cellsToParts

                parts.Add(cell)
            Next
            rowListStringParts.Add(parts)
        Next

        ' Cells of a later line beyond the first line's width are ignored
        For Each tmpParts As List(Of String) In rowListStringParts
            ' The first line sets the width. If line one has 2 cells and line two has 4, cells 3
            ' and 4 of line two are dropped; shorter lines are not padded.
            If tmpParts.Count > rowListStringParts(0).Count Then tmpParts.RemoveRange(rowListStringParts(0).Count, tmpParts.Count - rowListStringParts(0).Count)
        Next

        ' Paste clipboard

        ' Check rows to be pasted
        If Me.LoadCasesDataGridView.SelectedCells.Count > 0 AndAlso rowListStringParts.Count > 0 AndAlso ((MaxRow - MinRow + 1 = rowListStringParts.Count) And (MaxCol - MinCol + 1 = rowListStringParts(0).Count)) Then

            ' A copied range of cells is pasted to a selected range of cells

            ' Get selected rows and combine values
            Dim IndxRow As Integer
            IndxRow = MinRow
            For Each tmpList As List(Of String) In rowListStringParts

                ' Check columns to be pasted
                Dim IndxCol As Integer
                IndxCol = MinCol
                For Each tmpStringValue As String In tmpList
                    ' Set value                        
                    SetDataGridViewValue(Me.LoadCasesDataGridView(IndxCol, IndxRow), tmpStringValue)
                    IndxCol = IndxCol + 1
                Next
                IndxRow = IndxRow + 1
            Next

        ElseIf rowListStringParts.Count > 0 AndAlso rowListStringParts(0).Count = Me.LoadCasesDataGridView.ColumnCount Then

            ' Paste values in new rows - add rows to datagrid and paste

            Dim IndxRow As Integer
            ' Starts at the current row count, so the first line lands on the load case added in
            ' this loop.
            IndxRow = Me.LoadCasesDataGridView.RowCount()

            For Each tmpList As List(Of String) In rowListStringParts

                Dim tmpLc As New Parameters.LoadCaseStrainPlane

                ' Add a new load case from clipboard
                tmpLc.AnalysisParamsName = Me.AnalysisParams(0).Name

                ' Each new load case gets a generated name; column 0 of the pasted line then
                ' overwrites it through SetDataGridViewValue.
                tmpLc.Name = GeneralTools.Tools.FindNextAvailableName(Me.GetLoadCaseNames, "lc ")
                Me.LoadCases.Add(tmpLc)

                ' Check columns to be pasted
                Dim IndxCol As Integer = 0

                For Each tmpStringValue As String In tmpList

                    'Set value                        
                    SetDataGridViewValue(Me.LoadCasesDataGridView(IndxCol, IndxRow), tmpStringValue)
                    IndxCol = IndxCol + 1
                Next

                ' Next row
                IndxRow = IndxRow + 1
            Next

        Else
            MessageBox.Show("This selection for pasting cell values is not valid.", "Invalid selection", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
            Return
        End If

        ' Redraws the grid so values written straight into the load case objects appear.
        Me.LoadCasesDataGridView.Refresh()

    End Sub

    Private Sub CopyClipboard()

        ' Copy to clipboard
        Dim dataObj As DataObject = Me.LoadCasesDataGridView.GetClipboardContent

        If dataObj IsNot Nothing Then
            Clipboard.SetDataObject(dataObj)
        End If
    End Sub

    Private Sub SetDataGridViewValue(ByVal cell As DataGridViewCell, ByVal val As String)

        ' Column 4 is the analysis parameter combo. Its text is accepted only when it exactly
        ' matches the Name of an existing set.
        If cell.ColumnIndex = 4 Then

            ' Check analysis parameter set name
            Dim tmpStrExists As Boolean = False
            For Each item In Me.AnalysisParams
                If item.Name = val Then
                    tmpStrExists = True
                End If
            Next

            If tmpStrExists = True Then
                ' Set value
                Me.LoadCases(cell.RowIndex).AnalysisParamsName = val
            Else
                ' An unknown set name is skipped without a message, and the row keeps its previous
                ' set.
                Return

            End If

        Else
            ' Set value
            GeneralTools.Tools.SetCellText(cell, val)
        End If

    End Sub

#End Region

#Region "Other private functions"


    Private Sub EnableDisableButtons()

        ' Enable or disable buttons 
        If Me.LoadCasesDataGridView.Rows.Count = 0 Then
            Me.Button2.Enabled = False            ' Delete
            Me.Button6.Enabled = False            ' Copy
            Me.Button8.Enabled = False
        Else
            Me.Button2.Enabled = True             ' Delete
            Me.Button6.Enabled = True             ' Copy
            Me.Button8.Enabled = True
        End If

    End Sub

#End Region

#Region "Analysis parameters"

    Private Sub Button8_Click(sender As Object, e As System.EventArgs) Handles Button8.Click

        ' The dialog gets the same list of analysis parameter sets. It returns the chosen set name
        ' and whether to apply it to the selected load cases only.
        Dim assignForm As New AssignAnalysisParamsForm
        assignForm.analysisParams = Me.AnalysisParams
        If assignForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Get selected indexes
            Dim selectedRowIndexes As List(Of Integer) = New List(Of Integer)
            Dim indexCounter As Integer
            Dim dgvc As DataGridViewCell
            ' Get selected indexes from selected cells
            For Each dgvc In Me.LoadCasesDataGridView.SelectedCells
                If selectedRowIndexes.Contains(dgvc.RowIndex) = False Then
                    selectedRowIndexes.Add(dgvc.RowIndex)
                End If
            Next
            ' Get selected indexes from selected rows
            Dim dgvr As DataGridViewRow
            For Each dgvr In Me.LoadCasesDataGridView.SelectedRows
                If selectedRowIndexes.Contains(dgvr.Index) = False Then
                    selectedRowIndexes.Add(dgvr.Index)
                End If
            Next
            ' Sort indexes
            selectedRowIndexes.Sort()

            If assignForm.assignToSelectedLoadCasesOnly = True Then
                For Each index As Integer In selectedRowIndexes
                    ' Each selected row is matched to its load case by the name in column 0, not
                    ' by the row index.
                    Dim lcName As String = Me.LoadCasesDataGridView(0, index).Value
                    Dim posInList As Integer = Me.LoadCases.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Parameters.LoadCaseStrainPlane))("Name"), lcName)
                    Me.LoadCases(posInList).AnalysisParamsName = assignForm.analysisParamsSetNameToAssign
                Next
            Else
                ' Assigns the chosen set to every load case, whatever the selection.
                For Each lc In Me.LoadCases
                    lc.AnalysisParamsName = assignForm.analysisParamsSetNameToAssign
                Next
            End If
            Me.LoadCasesDataGridView.Refresh()
        End If
    End Sub

#End Region

#Region "Help"

    Private Sub LoadCasesStrainPlaneForm_HelpButtonClicked(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        HelpRequest()
        ' Cancelling the event stops the default context help mode and shows the help file
        ' directly.
        e.Cancel = True
    End Sub

    Private Sub LoadCasesStrainPlaneForm_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        HelpRequest()
    End Sub

    Private Sub HelpRequest()
        ' The help file is looked for in the application's start-up folder and opened at this
        ' form's topic page.
        Help.ShowHelp(Me, Application.StartupPath & "\" & "CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "lcstrainplainform.htm")
    End Sub

#End Region

End Class
