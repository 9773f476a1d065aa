Imports GeneralTools
Imports Parameters

''' <summary>
''' Dialog that edits the LoadCases list in place through data binding. The caller reads the list
''' and DialogResult after closing.
''' </summary>
Public Class LoadCasesNMMForm
    ''' <summary>
    ''' name of the load case to select in LoadCasesDataGridView after the form has been opened
    ''' </summary>
    ''' <remarks></remarks>
    Public lcNameToShow As String = ""
    ''' <summary>
    ''' the list of units in which for which the forces and moments have been entered
    ''' </summary>
    ''' <remarks></remarks>
    Public Units As Parameters.Units
    ''' <summary>
    ''' the convention of orientation of the two axes of the plane of the cross section
    ''' </summary>
    ''' <remarks></remarks>
    Public axesConvention As GeneralTools.AxesConvention
    ''' <summary>
    ''' the list of load cases saved in the SubSystem
    ''' </summary>
    ''' <remarks></remarks>
    Public LoadCases As GeneralTools.SortableBindingList(Of Parameters.LoadCaseNMM)
    ''' <summary>
    ''' the list of analysis parameters saved in the SubSystem
    ''' </summary>
    ''' <remarks></remarks>
    Public AnalysisParams As GeneralTools.SortableBindingList(Of Parameters.AnalysisParameters)
    ''' <summary>
    ''' shows if concrete data has been defined in this subsystem
    ''' </summary>
    ''' <remarks></remarks>
    Public hasConcreteAndConcreteRegDefined As Boolean = False
    ''' <summary>
    ''' shows if this form is called from a deformed-configuration design subsystem
    ''' </summary>
    ''' <remarks></remarks>
    Public isDeformed As Boolean = False
    ''' <summary>
    ''' shows if this form is called from a reinforcement check subsystem
    ''' </summary>
    ''' <remarks></remarks>
    Public isReinfCheck As Boolean = False
    ''' <summary>
    ''' get the point where the loads have been applied (ie at centroid, plastic center, or the axis origin)
    ''' </summary>
    ''' <remarks></remarks>
    Public LoadsApplicationPoint As Parameters.CalculationParameters.Loads_Application_Point
    Private ReadOnly hoverToolTip As New ToolTip()
    Private ReadOnly Property GetLoadCaseNames() As List(Of String)
        Get
            ' Current names, used for the duplicate check and for generating new names.
            Dim result As New List(Of String)
            For Each Loadcase As Parameters.Loadcase In Me.LoadCases
                result.Add(Loadcase.Name)
            Next
            Return result
        End Get
    End Property

    Private Sub Button1_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.MouseHover
        Me.hoverToolTip.SetToolTip(CType(sender, Button), "Add new load case")
    End Sub
    Private Sub Button2_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.MouseHover
        Me.hoverToolTip.SetToolTip(CType(sender, Button), "Delete current load case")
    End Sub
    Private Sub Button8_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.MouseHover
        Me.hoverToolTip.SetToolTip(CType(sender, Button), "Assign Analysis Parameters to multiple load cases")
    End Sub
    Private Sub Button6_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.MouseHover
        Me.hoverToolTip.SetToolTip(CType(sender, Button), "Copy selected values")
    End Sub
    Private Sub Button7_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles Button7.MouseHover
        Me.hoverToolTip.SetToolTip(CType(sender, Button), "Copy all values")
    End Sub
    Private Sub Button5_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.MouseHover
        Me.hoverToolTip.SetToolTip(CType(sender, Button), "Paste values")
    End Sub

    Private Sub LoadCasesNMMForm_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        Me.hoverToolTip.Dispose()
    End Sub

    Private Sub LoadCasesNMMForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing with the window's close button leaves DialogResult as None. It is treated as
        ' Cancel, so the check below runs only on OK.
        If Me.DialogResult = Windows.Forms.DialogResult.None Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If

        'check also if the analysis parameters of each load case have curve_type as rectangular, that is not valid for deformed configuration
        If (Me.isDeformed And Me.hasConcreteAndConcreteRegDefined And Me.DialogResult = Windows.Forms.DialogResult.OK) Then
            Dim msg As String = ""
            For Each Loadcase As Parameters.LoadCaseNMM In Me.LoadCases
                ' Each load case's set is found by name in AnalysisParams. Any rectangular
                ' compression curve blocks closing with OK.
                If Me.AnalysisParams(AnalysisParams.FindIndexByProperty(System.ComponentModel.TypeDescriptor.GetProperties(GetType(Parameters.AnalysisParameters))("Name"), Loadcase.AnalysisParamsName)).AnalysisParams_ConcreteData.CurveType_Compression = Parameters.AnalysisParameters_ConcreteData.ConcreteCurve_CompressionPart.Type1_Rectangular Then
                    'remember the load case name to be included in the alert msg to the user
                    msg = msg & Loadcase.Name & ", "
                End If
            Next
            ' Removes the separator after the last name, for example "lc 1, lc 2, " becomes "lc 1,
            ' lc 2".
            If msg.EndsWith(", ") Then
                msg = msg.Remove(msg.Length - 2, 2)
            End If

            If msg <> "" Then
                MessageBox.Show("Load case(s) " & msg & " have been assigned with a rectangular concrete stress/strain block, which is not valid for deformed configuration analysis! Please change the corresponding analysis parameters set.", "Cannot use assigned analysis parameters", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Cancelling keeps the dialog open so the user can change the sets, and OK must be
                ' pressed again.
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub LoadCasesNMMForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        'prepare the LoadCasesDataGridView
        Me.LoadCasesDataGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.LoadCasesDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' Only the five columns added below are shown, in this order. SetDataGridViewValue relies
        ' on the combo column being at index 4.
        Me.LoadCasesDataGridView.AutoGenerateColumns = False
        Me.LoadCasesDataGridView.AutoSize = True

        Dim nameColumn As New DataGridViewTextBoxColumn()
        nameColumn.DataPropertyName = "Name"
        nameColumn.HeaderText = "Name"
        nameColumn.SortMode = DataGridViewColumnSortMode.Automatic
        Me.LoadCasesDataGridView.Columns.Add(nameColumn)

        Dim NColumn As New DataGridViewTextBoxColumn()
        NColumn.DataPropertyName = "N"
        ' Headers use Units and axesConvention, so both must be set before the form loads.
        NColumn.HeaderText = "Axial force [" & Me.Units.Force_string & "]"
        NColumn.ToolTipText = "Positive value means tension!"
        NColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        Me.LoadCasesDataGridView.Columns.Add(NColumn)

        Dim MyColumn As New DataGridViewTextBoxColumn()
        MyColumn.DataPropertyName = "_My"
        MyColumn.HeaderText = "Moment about " & axesConvention.getHorAxisName() & " [" & Me.Units.Moment_string & "]"
        MyColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        Me.LoadCasesDataGridView.Columns.Add(MyColumn)

        Dim MzColumn As New DataGridViewTextBoxColumn()
        MzColumn.DataPropertyName = "Mz"
        MzColumn.HeaderText = "Moment about " & axesConvention.getVerAxisName() & " [" & Me.Units.Moment_string & "]"
        MzColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        Me.LoadCasesDataGridView.Columns.Add(MzColumn)

        ' The combo displays set names and binds to the load case's AnalysisParamsName string, not
        ' to the set object.
        Dim analysisParamColumn As New DataGridViewComboBoxColumn()
        analysisParamColumn.DataSource = Me.AnalysisParams
        analysisParamColumn.DisplayMember = "Name"
        analysisParamColumn.HeaderText = "Analysis Parameters"
        analysisParamColumn.DataPropertyName = "AnalysisParamsName"
        analysisParamColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        Me.LoadCasesDataGridView.Columns.Add(analysisParamColumn)

        Me.LoadCasesDataGridView.DataSource = LoadCases
        Me.LoadCasesDataGridView.ShowCellErrors = True

        Me.EnableDisableButtons()

        GeneralTools.Tools.CenterButtonsOnControl(Me, Me.Button4, Me.Button3)

        If lcNameToShow <> "" Then
            'select that load case in the DataGridView
            Me.LoadCasesDataGridView.ClearSelection()
            Dim lcIndex As Integer = Me.LoadCases.FindIndexByProperty(System.ComponentModel.TypeDescriptor.GetProperties(GetType(Parameters.Loadcase))("Name"), lcNameToShow)
            Me.LoadCasesDataGridView.Rows(lcIndex).Selected = True
        End If

        'put the label for aplication point of loads
        Select Case LoadsApplicationPoint
            Case CalculationParameters.Loads_Application_Point.AxesOrigin
                Me.Label1.Text = "Loads are applied to axes origin." & vbCrLf & "Use Analysis -> Calculation parameters menu to change."
            Case CalculationParameters.Loads_Application_Point.Centroid
                Me.Label1.Text = "Loads are applied to the geometric centroid of the cross section." & vbCrLf & "Use Analysis -> Calculation parameters menu to change."
            Case CalculationParameters.Loads_Application_Point.PlasticCenter
                Me.Label1.Text = "Loads are applied to the plastic center of the cross section." & vbCrLf & "Use Analysis -> Calculation parameters menu to change."
        End Select

        'the designer's title is the deformed configuration's; the other two kinds get their own, chosen as the help topic is
        If Not isDeformed Then Me.Text = If(isReinfCheck, "Load cases for reinforcement check", "Load cases for reinforcement design")

    End Sub

    Private Sub LoadCasesDataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles LoadCasesDataGridView.CellFormatting
        ' Only Double values get the number format; other values keep the grid's default
        ' formatting.
        If TypeOf e.Value Is Double Then
            If IsNumeric(e.Value) Then
                e.Value = NumberFormatter.Number.ConvertToString(CDbl(e.Value))
                e.FormattingApplied = True
            Else
                e.FormattingApplied = False
            End If
        End If
    End Sub

    Private Sub LoadCasesDataGridView_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LoadCasesDataGridView.CellValidated, LoadCasesDataGridView.CellValueChanged
        ' The result for column 0 enables or disables both Add and OK. Pasted or typed names are
        ' therefore checked before the dialog can be accepted. Mono's grid raises CellValidated
        ' before it writes the cell's value, so the check runs again once the value is written.
        Dim isFine As Boolean = Parameters.DataGridTools.CheckForSameNames(0, Me.LoadCasesDataGridView, Me.GetLoadCaseNames, True)
        Me.Button1.Enabled = isFine
        Me.Button4.Enabled = isFine
    End Sub

    Private Sub LoadCasesDataGridView_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles LoadCasesDataGridView.EditingControlShowing
        ' Mono's grid opens the combo on its first item; the cell's value is selected instead.
        Dim combo As ComboBox = TryCast(e.Control, ComboBox)
        If combo IsNot Nothing Then combo.SelectedIndex = combo.FindStringExact(Convert.ToString(Me.LoadCasesDataGridView.CurrentCell.FormattedValue))
    End Sub

    Private Sub LoadCasesDataGridView_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles LoadCasesDataGridView.DataError
        ' Stops the grid from showing its default exception dialog for conversion or combo value
        ' errors.
        e.ThrowException = False
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.PasteClipboard()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Tools.CopyClipboard(Me.LoadCasesDataGridView, False)
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Tools.CopyClipboard(Me.LoadCasesDataGridView, True)
    End Sub

    Private Sub LoadCasesDataGridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadCasesDataGridView.SelectionChanged
        ' Copying selected values needs at least one selected cell.
        Me.Button6.Enabled = Me.LoadCasesDataGridView.SelectedCells.Count > 0
    End Sub

    Private Sub LoadCasesDataGridView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LoadCasesDataGridView.KeyDown
        If e.Control Then ' Ctrl key is pressed.
            Select Case e.KeyCode
                Case Keys.C
                    Tools.CopyClipboard(Me.LoadCasesDataGridView, False)
                Case Keys.V
                    Me.PasteClipboard()
                    Exit Select
            End Select
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim newLC As New Parameters.LoadCaseNMM
        If Me.isDeformed Then
            ' New cases default to a fixed set name depending on the mode.
            newLC.AnalysisParamsName = "SLS"
        Else
            newLC.AnalysisParamsName = "ULS"
        End If
        newLC.Name = Tools.FindNextAvailableName(Me.GetLoadCaseNames, "lc ")
        Me.LoadCases.Add(newLC)
        Me.LoadCasesDataGridView.ClearSelection()
        ' Scrolls to the appended last row and selects it so the new case is visible.
        Me.LoadCasesDataGridView.FirstDisplayedScrollingRowIndex = Me.LoadCasesDataGridView.RowCount - 1
        Me.LoadCasesDataGridView.Rows(Me.LoadCasesDataGridView.RowCount - 1).Selected = True

        Me.EnableDisableButtons()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If MessageBox.Show("Are you sure, do you want to delete the selected load case(s)?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        'go through Selected Cells and/or Rows and create a list of indexes of load cases to be deleted  
        Dim lstIndexToDelete As New List(Of Integer)
        'first the selected cells
        For Each selectedCell As DataGridViewCell In Me.LoadCasesDataGridView.SelectedCells
            ' A row with several selected cells, or one also in SelectedRows, is listed once so it
            ' is removed only once.
            If Not lstIndexToDelete.Contains(selectedCell.RowIndex) Then
                lstIndexToDelete.Add(selectedCell.RowIndex)
            End If
        Next

        'then the selected rows 
        For Each selectedRow As DataGridViewRow In Me.LoadCasesDataGridView.SelectedRows
            If Not lstIndexToDelete.Contains(selectedRow.Index) Then
                lstIndexToDelete.Add(selectedRow.Index)
            End If
        Next
        ' The offset scheme only works on ascending indexes, and selection order from the grid is
        ' not sorted.
        lstIndexToDelete.Sort()
        Dim indexOffset As Integer = 0
        ' Removing a row shifts every later row up by one, so each earlier removal is subtracted.
        ' For selected rows 1, 3 and 4 this calls RemoveAt(1), RemoveAt(2), RemoveAt(2).
        For Each rowToDeleteIndex As Integer In lstIndexToDelete
            Me.LoadCases.RemoveAt(rowToDeleteIndex - indexOffset)
            indexOffset = indexOffset + 1
        Next

        Me.EnableDisableButtons()
    End Sub

    Private Sub PasteClipboard()
        'CELL VALUES
        'get the minimum and maximum rows and columns which are selected, thus we get the area in Me.LoadCasesDataGridView where the values should be pasted to

        Dim minCol As Integer = Integer.MaxValue
        ' With nothing selected the bounds keep their start values and the loops below do not run.
        ' The flag stays True, and only the append branch can apply.
        Dim maxCol As Integer = Integer.MinValue
        Dim minRow As Integer = Integer.MaxValue
        Dim maxRow As Integer = Integer.MinValue

        For Each selectedCell As DataGridViewCell In LoadCasesDataGridView.SelectedCells
            minCol = Math.Min(minCol, selectedCell.ColumnIndex)
            minRow = Math.Min(minRow, selectedCell.RowIndex)
            maxCol = Math.Max(maxCol, selectedCell.ColumnIndex)
            maxRow = Math.Max(maxRow, selectedCell.RowIndex)
        Next

        'firstly we check out if there is a complete row/s selection of the grid or a multiple cells selection inside the grid 
        'check if the selection is complete rows selection of the grid
        Dim isCompleteRowSelection As Boolean = True
        'go through all cells from Me.LoadCasesDataGridView which are in the seletion rectangle and check if they are selected
        For rowIndex As Integer = minRow To maxRow
            ' Any unselected cell inside the bounding rectangle rejects the paste, so the
            ' selection must be a filled rectangle. Whole rows are one case of it.
            For colIndex As Integer = minCol To maxCol
                If Not LoadCasesDataGridView(colIndex, rowIndex).Selected Then
                    'if the check enters here than the seletion rectangle has at least one cell unselected, and this isn't a complete rows selection, so we need multiple cells selection
                    'thus if this stays false then: case A) "Paste multi-cell selection in the DGV array"
                    isCompleteRowSelection = False
                End If
            Next
        Next

        If isCompleteRowSelection = False Then
            'case A) "Paste multi-cell selection in the DGV array"
            MessageBox.Show("This selection for pasting cell values is not valid.", "Invalid selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'if isCompleteRowSelection = True then
        'case B) Parsing clipboard and pasting in directly into the Table, that must be same size as the copied selection array

        'first, read in the clipboard contents. 
        'Then, split the contents into lines and the lines into cells using vbTab as the separator.
        Dim clipboardContentLines As String() = System.Windows.Forms.Clipboard.GetText().Split(vbLf)
        'Remove an extra empty string that is injected in all cases by the clipboard for some weird reason :(
        If clipboardContentLines(UBound(clipboardContentLines)) = "" Then
            ReDim Preserve clipboardContentLines(0 To UBound(clipboardContentLines) - 1)
        End If
        Dim Lines As New List(Of String)
        For Each line As String In clipboardContentLines
            ' Lines were split on LF only, so a trailing CR from CRLF text is stripped here. Both
            ' line-ending styles then give the same cell values.
            If line.Length > 0 AndAlso line(line.Length - 1) = vbCr Then
                Lines.Add(line.Remove(line.Length - 1, 1))
            Else
                Lines.Add(line)
            End If
        Next
        Dim values As New List(Of List(Of String))

        For Each line As String In Lines
            'Split each line into cells
            Dim cellValues As String() = line.Split(vbTab)
            Dim valuesList As New List(Of String)
            For Each v As String In cellValues
                valuesList.Add(v)
            Next
            values.Add(valuesList)
        Next
        'cells of a later line beyond the first line's width are ignored
        For Each valuesList As List(Of String) In values
            If valuesList.Count > values(0).Count Then valuesList.RemoveRange(values(0).Count, valuesList.Count - values(0).Count)
        Next

        'paste if  
        'A) there is a multi-cell selection in the DGV and
        'B1) the selection has the same dimensions as the clipboard content,  
        'B2) or else, if the clipboard rows have as many values as the grid has columns, they are added as new load cases
        If LoadCasesDataGridView.SelectedCells.Count > 0 AndAlso values.Count > 0 AndAlso
            ((maxRow - minRow + 1 = values.Count) And (maxCol - minCol + 1 = values(0).Count)) Then
            Dim paste_Row As Integer = minRow
            For Each valuesList As List(Of String) In values
                Dim paste_Col As Integer = minCol
                For Each v As String In valuesList
                    SetDataGridViewValue(LoadCasesDataGridView.Item(paste_Col, paste_Row), v)
                    paste_Col = paste_Col + 1
                Next
                paste_Row = paste_Row + 1
            Next

        ElseIf (values.Count > 0) AndAlso (values(0).Count = LoadCasesDataGridView.ColumnCount) Then
            ' Rows are appended, so the first new case gets the index equal to the old row count.
            ' Each case is added to the bound list before its cells are addressed.
            Dim paste_Row As Integer = LoadCasesDataGridView.RowCount
            For Each valuesList As List(Of String) In values
                'create a new LoadCase
                Dim newLC As New Parameters.LoadCaseNMM
                ' The first parameter set is the default, and a pasted value in column 4 replaces
                ' it only if that set name exists.
                newLC.AnalysisParamsName = Me.AnalysisParams(0).Name
                newLC.Name = Tools.FindNextAvailableName(Me.GetLoadCaseNames, "lc ")
                Me.LoadCases.Add(newLC)

                Dim paste_Col As Integer = 0
                For Each v As String In valuesList
                    SetDataGridViewValue(LoadCasesDataGridView.Item(paste_Col, paste_Row), v)
                    paste_Col = paste_Col + 1
                Next
                paste_Row = paste_Row + 1
            Next
        Else
            MessageBox.Show("This selection for pasting cell values is not valid.", "Invalid selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Column 4 values were written to the list directly, so the grid is repainted to show
        ' them.
        Me.LoadCasesDataGridView.Refresh()
    End Sub

    'if the cell is in the AnalysisParameters column, the value is set in the load case list because our value is the name of a set and not directly the actual structure
    'be carefull that the column index is 4 for this column
    Private Sub SetDataGridViewValue(ByVal cell As DataGridViewCell, ByVal val As String)
        ' Column 4 is the analysis parameters combo column. Its value is written to the load case
        ' by row index, and names that match no set are ignored without a message.
        If cell.ColumnIndex = 4 Then        ' this column in Me.LoadCasesDataGridView
            'look if the val is a set name existing in Me.AnalysisParams
            Dim nameExists As Boolean = False
            For Each AnalParamsSet As Parameters.AnalysisParameters In Me.AnalysisParams
                If AnalParamsSet.Name = val Then
                    nameExists = True
                End If
            Next
            If nameExists Then
                Me.LoadCases.Item(cell.RowIndex).AnalysisParamsName = val
            End If
        Else
            ' Other cells take the text converted to the bound property's type; text that does not
            ' convert is ignored.
            GeneralTools.Tools.SetCellText(cell, val)
        End If
    End Sub

    Private Sub EnableDisableButtons()
        ' Delete, copy selected and bulk assign need at least one row.
        Me.Button2.Enabled = Me.LoadCasesDataGridView.Rows.Count > 0
        Me.Button6.Enabled = Me.LoadCasesDataGridView.Rows.Count > 0
        Me.Button8.Enabled = Me.LoadCasesDataGridView.Rows.Count > 0
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim frm As New AssignAnalysisParamsForm
        frm.analysisParams = Me.AnalysisParams

        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            'go through Selected Cells and/or Rows and create a list of indexes of the selected load cases  
            Dim lstIndexRowsSelected As New List(Of Integer)
            'first the selected cells
            For Each selectedCell As DataGridViewCell In Me.LoadCasesDataGridView.SelectedCells
                If Not lstIndexRowsSelected.Contains(selectedCell.RowIndex) Then
                    lstIndexRowsSelected.Add(selectedCell.RowIndex)
                End If
            Next

            'then the selected rows 
            For Each selectedRow As DataGridViewRow In Me.LoadCasesDataGridView.SelectedRows
                If Not lstIndexRowsSelected.Contains(selectedRow.Index) Then
                    lstIndexRowsSelected.Add(selectedRow.Index)
                End If
            Next

            lstIndexRowsSelected.Sort()

            If frm.assignToSelectedLoadCasesOnly = True Then
                For Each selectedRowIndex As Integer In lstIndexRowsSelected
                    ' The row is matched to the list by the name in column 0, not by its row
                    ' index.
                    Dim lcName As String = CStr(Me.LoadCasesDataGridView.Item(0, selectedRowIndex).Value)
                    Dim lcIndex As Integer = Me.LoadCases.FindIndexByProperty(System.ComponentModel.TypeDescriptor.GetProperties(GetType(Parameters.LoadCaseNMM))("Name"), lcName)
                    Me.LoadCases.Item(lcIndex).AnalysisParamsName = frm.analysisParamsSetNameToAssign
                Next

            Else
                ' Applies to every load case, whatever is selected.
                For Each loadCase As Parameters.LoadCaseNMM In Me.LoadCases
                    loadCase.AnalysisParamsName = frm.analysisParamsSetNameToAssign
                Next
            End If
            ' Load cases were changed in the list, not through the grid cells, so the grid is
            ' repainted.
            Me.LoadCasesDataGridView.Refresh()
        End If
    End Sub

    'for help
    Private Sub LoadCasesNMMForm_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        HelpRequest()
        ' Cancelling keeps the form from switching to the help cursor after the help file opens.
        e.Cancel = True
    End Sub

    Private Sub LoadCasesNMMForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        HelpRequest()
    End Sub

    Private Sub HelpRequest()
        ' Deformed mode takes precedence over reinforcement check when choosing the help topic.
        If isDeformed Then
            Help.ShowHelp(Me, Application.StartupPath & "\CrossSectionAnalysisDesign.chm", Windows.Forms.HelpNavigator.Topic, "lcdeformedform.htm")
            Exit Sub
        End If
        If isReinfCheck Then
            Help.ShowHelp(Me, Application.StartupPath & "\CrossSectionAnalysisDesign.chm", Windows.Forms.HelpNavigator.Topic, "lcreinfcheckform.htm")
        Else
            Help.ShowHelp(Me, Application.StartupPath & "\CrossSectionAnalysisDesign.chm", Windows.Forms.HelpNavigator.Topic, "lcreinfdesignform.htm")
        End If
    End Sub

End Class
