' Edits a list of reinforcement rebars, each with a name and a diameter, in a grid bound to the
' caller's SortableBindingList, and keeps the geometric figures that refer to rebars by name in
' step with the edits. The caller sets ReinforcementRebars, Units and figures before showing the
' form; Load builds the columns, binds the list, sorts by diameter and validates the text boxes.
' Selecting a row copies its values into the two text boxes, and the add and modify handlers read
' those boxes back. Both refuse while ErrorProvider1 holds errors or the name is already taken,
' and both re-sort and then find the row again by name. Modifying a rebar pushes the new name and
' diameter into every figure that used the old name and rebuilds its polygons, while deletion
' skips rebars that a figure still uses.
Imports GeneralTools
Imports System.ComponentModel
Imports GeometricEntities

Public Class ReinforcementRebarForm

    ''' <summary>
    ''' When True, Load disables the editing buttons, and EnableDisableButtons and the Delete key
    ''' handler check it again, so it must be set before the form loads.
    ''' </summary>
    Public Locked As Boolean = False

    ''' <summary>
    ''' Bound directly as the grid's data source, so additions, removals and edits change the
    ''' caller's list in place.
    ''' </summary>
    Public WithEvents ReinforcementRebars As SortableBindingList(Of Parameters.ReinforcementRebar)

    Public Units As Parameters.Units
    ''' <summary>
    ''' Scanned by rebar name to block deletion and to propagate edits, so it must be assigned
    ''' before either action runs.
    ''' </summary>
    Public figures As List(Of IFigure)

    ''' <summary>
    ''' Builds a new list on every read, in list order, so the position returned by IndexOf is also
    ''' a position in ReinforcementRebars.
    ''' </summary>
    Private ReadOnly Property GetRebarNames As List(Of String)
        Get

            Dim l As New List(Of String)
            For Each r As Parameters.ReinforcementRebar In Me.ReinforcementRebars
                l.Add(r.Name)
            Next

            Return l

        End Get
    End Property

    Private Sub ReinforcementRebarForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing through the title bar leaves DialogResult as None, and mapping that to Cancel
        ' lets the caller treat only an explicit result as acceptance.
        If Me.DialogResult = DialogResult.None Then Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub ReinforcementRebarForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If Me.Locked = True Then
            Me.Button1.Enabled = False
            Me.Button2.Enabled = False
            Me.Button5.Enabled = False
            Me.Button6.Enabled = False
            Me.Button4.Enabled = False
        End If


        Me.DataGridView1.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        Me.DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView1.AutoGenerateColumns = False
        Dim c As New DataGridViewTextBoxColumn
        c.DataPropertyName = "Name"
        c.HeaderText = "Name"
        c.SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DataGridView1.Columns.Add(c)

        Dim d As New DataGridViewTextBoxColumn
        d.DataPropertyName = "Diameter"
        d.HeaderText = "Diameter [" & Units.RebarDiameter_string & "]"
        ' Programmatic mode ignores clicks on the column header, so the only sorting is the
        ' ascending diameter sort applied by code.
        d.SortMode = DataGridViewColumnSortMode.Programmatic
        Me.DataGridView1.Columns.Add(d)


        Me.DataGridView1.DataSource = Me.ReinforcementRebars
        Me.DataGridView1.ShowCellErrors = True

        ' The data source is bound before these calls so that rows exist to sort and select;
        ' getErrors runs last to flag whatever the text boxes start with.
        Me.EnableDisableButtons()
        Me.SortByDiameter()
        Me.getErrors()


        Me.Label3.Text = Units.RebarDiameter_string


        Tools.CenterButtonsOnControl(Me, Me.Button4, Me.Button3)

    End Sub

    Private Sub SortByDiameter()
        ' Add, modify and delete all index ReinforcementRebars with grid row indices, so they
        ' depend on this sort reordering the bound list itself and not just the displayed rows.
        Me.DataGridView1.Sort(DataGridView1.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
    End Sub


    Private Sub DataGridView1_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting
        ' Only Double values are reformatted, so the name column passes through unchanged.
        If TypeOf e.Value Is Double Then
            If IsNumeric(e.Value) Then
                e.Value = NumberFormatter.Number.ConvertToString(e.Value)
                e.FormattingApplied = True
            Else
                e.FormattingApplied = False
            End If
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' These errors come from the latest getErrors run, which happens on Load and after either
        ' text box validates.
        If Me.ErrorProvider1.HasErrors(Me.TextBox1) Or Me.ErrorProvider1.HasErrors(Me.TextBox2) Then Exit Sub

        ' Contains compares names exactly, so names that differ only in letter case count as
        ' distinct.
        If Me.GetRebarNames.Contains(Me.TextBox1.Text) Then
            MessageBox.Show("A rebar under this name has already been defined!", "Rebar definition", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim r As New Parameters.ReinforcementRebar(Me.TextBox1.Text, Me.TextBox2.Text)
        ReinforcementRebars.Add(r)

        Me.EnableDisableButtons()
        Me.SortByDiameter()

        Me.DataGridView1.ClearSelection()
        ' After sorting, the new rebar's position is unknown, so it is looked up by name, which
        ' the duplicate check above keeps unique.
        Dim i As Integer = ReinforcementRebars.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Parameters.ReinforcementRebar))("Name"), r.Name)
        DataGridView1.Rows(i).Selected = True

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ' Refuses to delete when every row is selected, so the list keeps at least one rebar; with
        ' 3 rows all selected, the message is shown and nothing is removed.
        If DataGridView1.SelectedRows.Count = DataGridView1.Rows.Count Then
            MessageBox.Show("At least one rebar should be defined!", "Cannot delete rebar(s)", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim ans As DialogResult = MessageBox.Show("Are you sure, do you want to delete selected rebar(s)?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If ans = Windows.Forms.DialogResult.No Then Exit Sub

        ' The first selected index is remembered so that a row near the same position can be
        ' selected after the deletion.
        Dim i As Integer = DataGridView1.SelectedRows(0).Index

        Dim indices As New List(Of Integer)
        Dim j As Integer = 0
        ' Collects the selected row indices in ascending order, which the offset arithmetic below
        ' depends on.
        For Each r As Windows.Forms.DataGridViewRow In DataGridView1.Rows()
            If r.Selected = True Then
                indices.Add(j)
            End If
            j += 1
        Next

        Dim cantDelete As String = ""
        Dim k As Integer = 0
        ' k counts the removals made so far, and each removal shifts later items up by one. For
        ' example, with rows 1 and 3 selected, removing row 1 moves the old row 3 to index 3 - 1 =
        ' 2. A rebar kept because a figure uses it does not advance k.
        For Each j In indices
            Dim r As Parameters.ReinforcementRebar = Me.ReinforcementRebars(j - k)
            If RebarBelongsToGeometry(r) Then
                cantDelete = cantDelete & r.Name & ", "
            Else
                Me.ReinforcementRebars.RemoveAt(j - k)
                k += 1
            End If
        Next

        If cantDelete <> "" Then
            ' Removes the trailing ", " left by the last name that was appended.
            cantDelete = cantDelete.Remove(cantDelete.Length - 2, 2)
            MessageBox.Show("Following rebars have been assigned to reinforcement objects and cannot be deleted: " & cantDelete, "Cannot delete all selected rebars", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If


        ' Selects the same position again, or the last row if the list has shrunk below that
        ' index.
        If i < DataGridView1.Rows.Count Then
            DataGridView1.Rows(i).Selected = True
        ElseIf DataGridView1.Rows.Count > 0 Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Selected = True
        End If
        Me.EnableDisableButtons()

    End Sub

    Private Sub DataGridView1_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridView1.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                If DataGridView1.SelectedRows.Count > 0 And Locked = False Then
                    ' Both arguments are unused by Button2_Click, so passing Nothing is harmless.
                    Button2_Click(Me, Nothing)
                End If
        End Select
    End Sub
    Private Sub EnableDisableButtons()
        Me.Button2.Enabled = (DataGridView1.SelectedRows.Count > 0) And Locked = False
        ' Modifying requires exactly one selected row, because Button5_Click works on
        ' SelectedRows(0).
        Me.Button5.Enabled = (DataGridView1.SelectedRows.Count = 1) And Locked = False
    End Sub

    Private Sub TextBox1_Validated(sender As Object, e As EventArgs) Handles TextBox1.Validated, TextBox2.Validated
        Me.getErrors()
    End Sub

    Private Sub DataGridView1_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridView1.SelectionChanged

        If DataGridView1.SelectedRows.Count > 0 Then
            Dim i As Integer = DataGridView1.SelectedRows(0).Index
            Me.TextBox1.Text = DataGridView1.Item(0, i).Value
            ' Column 1 holds the diameter, which is formatted the same way as the grid displays
            ' it.
            Me.TextBox2.Text = NumberFormatter.Number.ConvertToString(DataGridView1.Item(1, i).Value)

            ' Values copied from an existing row are treated as valid, so errors left over from
            ' earlier input are cleared.
            Me.ErrorProvider1.Clear()

        End If
        Me.EnableDisableButtons()
    End Sub

    ''' <summary>
    ''' Rebuilds all errors from scratch each time. For example, "abc" in TextBox2 gives the numeric
    ''' error, "0" gives the positive error, and "12" sets no error.
    ''' </summary>
    Private Sub getErrors()

        Me.ErrorProvider1.Clear()

        If Me.TextBox1.Text = "" Then ErrorProvider1.SetError(Me.TextBox1, "Rebar name cannot be empty.")

        If IsNumeric(Me.TextBox2.Text) Then
            If CDbl(Me.TextBox2.Text) <= 0 Then
                ErrorProvider1.SetError(Me.TextBox2, "Rebar diameter should be positive.")
            End If
        Else
            ErrorProvider1.SetError(Me.TextBox2, "Rebar diameter should be numeric.")
        End If


    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        If Me.ErrorProvider1.HasErrors(Me.TextBox1) Or Me.ErrorProvider1.HasErrors(Me.TextBox2) Then Exit Sub

        Dim i As Integer = Me.GetRebarNames.IndexOf(Me.TextBox1.Text)
        ' A match on the selected row itself is allowed, so the rebar can keep its name while only
        ' its diameter changes.
        If i > -1 And Not i = DataGridView1.SelectedRows(0).Index Then
            MessageBox.Show("A rebar under this name has already been defined!", "Rebar definition", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The grid row index is used as a list index, which relies on the sort order matching the
        ' list order.
        Dim r As Parameters.ReinforcementRebar = Me.ReinforcementRebars(DataGridView1.SelectedRows(0).Index)
        Dim oldName As String = r.Name
        r.Name = Me.TextBox1.Text
        r.Diameter = Me.TextBox2.Text


        'if any rebar has been modified -> recreate polygons
        For Each figure As IFigure In Me.figures
            ' A plain Circle counts only when IsReinforcement is set, which matches the test in
            ' RebarBelongsToGeometry.
            If TypeOf figure Is Circle Then
                With CType(figure, Circle)
                    If .IsReinforcement AndAlso .Rebar.Name = oldName Then
                        .Rebar.Name = r.Name
                        .Rebar.Diameter = r.Diameter
                        figure.CreateSegmentsAndPolygons()
                    End If
                End With

            ElseIf TypeOf figure Is ReinforcementLine Then
                With CType(figure, ReinforcementLine)
                    If .Rebar.Name = oldName Then
                        .Rebar.Name = r.Name
                        .Rebar.Diameter = r.Diameter
                        figure.CreateSegmentsAndPolygons()
                    End If
                End With

            ElseIf TypeOf figure Is ReinforcementCircle Then
                With CType(figure, ReinforcementCircle)
                    If .Rebar.Name = oldName Then
                        .Rebar.Name = r.Name
                        .Rebar.Diameter = r.Diameter
                        figure.CreateSegmentsAndPolygons()
                    End If
                End With

            ElseIf TypeOf figure Is ReinforcementRectangle Then
                With CType(figure, ReinforcementRectangle)
                    If .Rebar.Name = oldName Then
                        .Rebar.Name = r.Name
                        .Rebar.Diameter = r.Diameter
                        figure.CreateSegmentsAndPolygons()
                    End If
                    ' A rectangle has a main rebar and a corner rebar, each checked on its own, so
                    ' its polygons may be rebuilt twice when both use the old name.
                    If .cornerRebar.Name = oldName Then
                        .cornerRebar.Name = r.Name
                        .cornerRebar.Diameter = r.Diameter
                        figure.CreateSegmentsAndPolygons()
                    End If
                End With


            End If
        Next

        Me.EnableDisableButtons()
        Me.SortByDiameter()

        Me.DataGridView1.ClearSelection()
        Dim k As Integer = ReinforcementRebars.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Parameters.ReinforcementRebar))("Name"), r.Name)
        DataGridView1.Rows(k).Selected = True
        ' Scrolls so the re-selected row is visible after the sort has moved it.
        DataGridView1.FirstDisplayedScrollingRowIndex = k    'make the row visible

    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        Dim f As New RebarsLibraryForm
        f.Units = Me.Units

        Dim names As New List(Of String)
        For Each r As Parameters.ReinforcementRebar In Me.ReinforcementRebars
            names.Add(r.Name)
        Next

        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If f.insertAllRebars Then
                ' Clones are added, so the form's list never shares rebar objects with the library
                ' dialog's list.
                For Each r As Parameters.ReinforcementRebar In f.currentList.rebars
                    If ReinforcementRebars.Contains(r) Then r.Name = Tools.FindNextAvailableName(names, r.Name & "-")
                    ReinforcementRebars.Add(r.Clone)
                Next
            ElseIf f.insertSelectedRebars Then
                ' i tracks the row position in the library grid and maps each selected row to the
                ' same position in currentList.rebars.
                Dim i As Integer = 0
                For Each row As DataGridViewRow In f.DataGridView1.Rows
                    If row.Selected Then
                        Dim r As Parameters.ReinforcementRebar = f.currentList.rebars(i)
                        If ReinforcementRebars.Contains(r) Then r.Name = Tools.FindNextAvailableName(names, r.Name & "-")
                        ReinforcementRebars.Add(r.Clone)
                    End If
                    i += 1
                Next
            End If

            Me.SortByDiameter()

        End If

    End Sub

    ''' <summary>
    ''' Matches by name, not by object identity: a Circle counts only when IsReinforcement is set,
    ''' and a rectangle counts when either its main or its corner rebar matches.
    ''' </summary>
    Private Function RebarBelongsToGeometry(r As Parameters.ReinforcementRebar) As Boolean

        For Each figure As IFigure In Me.figures
            If TypeOf figure Is Circle Then
                With CType(figure, Circle)
                    If Not .IsReinforcement Then Continue For
                    If .Rebar.Name = r.Name Then Return True
                End With

            ElseIf TypeOf figure Is ReinforcementLine Then
                With CType(figure, ReinforcementLine)
                    If .Rebar.Name = r.Name Then Return True
                End With

            ElseIf TypeOf figure Is ReinforcementCircle Then
                With CType(figure, ReinforcementCircle)
                    If .Rebar.Name = r.Name Then Return True
                End With

            ElseIf TypeOf figure Is ReinforcementRectangle Then
                With CType(figure, ReinforcementRectangle)
                    If .Rebar.Name = r.Name OrElse .cornerRebar.Name = r.Name Then Return True
                End With

            End If
        Next

        Return False

    End Function

    Private Sub ReinforcementRebarForm_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked
        Me.HelpRequest()
        ' Setting Cancel stops the default help-cursor mode after the help file has been opened.
        e.Cancel = True
    End Sub

    Private Sub ReinforcementRebarForm_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        Me.HelpRequest()
    End Sub

    Private Sub HelpRequest()
        ' Opens the compiled help file in the application's startup folder at the topic for this
        ' form; the same call serves both the help button and the help key.
        Help.ShowHelp(Me, Application.StartupPath & "\CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "availablerebarsform.htm")
    End Sub


End Class
