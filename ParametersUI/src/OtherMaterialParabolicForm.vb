' Edits a list of parabolic materials in a dialog. Selecting a row in ListBox1 moves the
' BindingContext position, and the text boxes and check boxes are bound to that current item. Each
' list change rebuilds the stress-strain curve, redraws it in ZedGraph and re-runs validation
' through the ErrorProvider. Adding and deleting keep three collections in step:
' OtherMaterialsParabolic, allMaterialsList, and each AnalysisParameters'
' AnalysisParams_OtherMaterial entries. analysisParametersIndeces maps positions between these,
' and OLD_allMaterialsList lets figure material indices be remapped after re-sorting. The caller
' must set Units, the lists, Figures and vo before the form loads.
Imports Parameters
Imports Section
Imports UIDataCreator
Imports GeometricEntities
Imports GeneralTools
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports ZedGraph
Imports System.ComponentModel
Imports System.Windows.Forms
Imports NumberFormatter


Public Class OtherMaterialParabolicForm

    ''' <summary>
    ''' A close that set no result, such as the title-bar close button, is reported as Cancel, so
    ''' the caller sees the same result as for the Cancel button.
    ''' </summary>
    Private Sub OtherMaterialParabolicForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.None Then Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

#Region "Properties"
    ''' <summary>
    ''' When not empty, Load selects the material whose NameUI equals this text instead of the first
    ''' row.
    ''' </summary>
    Public matNameToShow As String = ""
    ''' <summary>
    ''' When True, Load disables the editing controls, and the ListChanged and ErrorProvider
    ''' handlers keep the buttons disabled.
    ''' </summary>
    Public Locked As Boolean = False
    Public Units As Units
    ''' <summary>
    ''' Declared WithEvents so OtherMaterialsParabolic_ListChanged runs on every add, delete, reset
    ''' and property edit.
    ''' </summary>
    Public WithEvents OtherMaterialsParabolic As SortableBindingList(Of ParabolicMaterial)
    ''' <summary>
    ''' Declared WithEvents so figure material indices can be shifted when this list changes.
    ''' </summary>
    Public WithEvents allMaterialsList As SortableBindingList(Of MaterialBaseClass)

    Public otherMaterialsGeneral As SortableBindingList(Of OtherMaterial)
    Public analysisParameters As SortableBindingList(Of AnalysisParameters)

    ''' <summary>
    ''' The material last plotted; CursorValueEvent reads its Segments, so it must be replaced
    ''' whenever a different material is drawn.
    ''' </summary>
    Private materialToDraw As New OtherMaterial

    ''' <summary>
    ''' Parallel to OtherMaterialsParabolic by position: entry i is the index of material i's entry
    ''' in AnalysisParams_OtherMaterial, or -1 when there are no analysis parameters or no entry
    ''' with that name.
    ''' </summary>
    Private analysisParametersIndeces As List(Of Integer)
    Public Figures As List(Of IFigure)

    ''' <summary>
    ''' Copy of allMaterialsList taken just before it is sorted; the Reset branch of
    ''' allMaterialsList_ListChanged reads old indices from it.
    ''' </summary>
    Private OLD_allMaterialsList As List(Of MaterialBaseClass)

    Public vo As UserViewOptions


#End Region

    Private Sub OtherMaterialParabolicForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Me.Locked = True Then
            Me.GroupBox2.Enabled = False
            Me.Button1.Enabled = False
            Me.Button2.Enabled = False
            Me.Button5.Enabled = False
            Me.Button4.Enabled = False
        End If

        ' Owner drawing hands the painting of every row to ListBox2_DrawItem.
        Me.ListBox2.DrawMode = DrawMode.OwnerDrawFixed

        ' Sorts and binds ListBox1 first, so the bindings below attach to the same list and
        ' BindingContext position that the list box drives.
        Me.UpdateListBoxDataBindings()

        'databinding
        Me.NotesTextBox.DataBindings.Clear()
        ' OnPropertyChanged writes each keystroke into the current material, which raises an
        ' ItemChanged event on the list and so redraws and revalidates immediately.
        Me.NotesTextBox.DataBindings.Add(New Binding("Text", Me.OtherMaterialsParabolic, "Notes", True, DataSourceUpdateMode.OnPropertyChanged))

        Me.TextBox4.DataBindings.Clear()
        ' Editing the name here also triggers the analysis-parameter rename in
        ' OtherMaterialsParabolic_ListChanged.
        Me.TextBox4.DataBindings.Add(New Binding("Text", Me.OtherMaterialsParabolic, "NameUI", True, DataSourceUpdateMode.OnPropertyChanged))


        Me.Label5.DataBindings.Clear()
        ' Binding BackColor to Color means a colour chosen in Label5_Click is written to the
        ' material without further code.
        Me.Label5.DataBindings.Add("BackColor", Me.OtherMaterialsParabolic, "Color", True, DataSourceUpdateMode.OnPropertyChanged)


        Me.CheckBox1.DataBindings.Add(New Binding("Checked", Me.OtherMaterialsParabolic, "isSymmetric", True, DataSourceUpdateMode.OnPropertyChanged))

        Me.CheckBox2.DataBindings.Add(New Binding("Checked", Me.OtherMaterialsParabolic, "canTakeTension", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox3.DataBindings.Add(New Binding("Checked", Me.OtherMaterialsParabolic, "canTakeCompression", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox4.DataBindings.Add(New Binding("Checked", Me.OtherMaterialsParabolic, "AllowStrainsOutsideCurve", True, DataSourceUpdateMode.OnPropertyChanged))

        ' The Format handler changes only the displayed text; parsing back to the property is left
        ' to the binding's own formatting.
        Dim bind1 As New Binding("Text", Me.OtherMaterialsParabolic, "Einit_pos", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bind1.Format, AddressOf FormatDoubleValue
        Me.TextBox1.DataBindings.Clear()
        Me.TextBox1.DataBindings.Add(bind1)

        Dim bind2 As New Binding("Text", Me.OtherMaterialsParabolic, "StressAt_emax", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bind2.Format, AddressOf FormatDoubleValue
        Me.TextBox6.DataBindings.Clear()
        Me.TextBox6.DataBindings.Add(bind2)

        Dim bind3 As New Binding("Text", Me.OtherMaterialsParabolic, "emax", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bind3.Format, AddressOf FormatDoubleValue
        Me.TextBox2.DataBindings.Clear()
        Me.TextBox2.DataBindings.Add(bind3)

        Dim bind4 As New Binding("Text", Me.OtherMaterialsParabolic, "Einit_neg", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bind4.Format, AddressOf FormatDoubleValue
        Me.TextBox11.DataBindings.Clear()
        Me.TextBox11.DataBindings.Add(bind4)

        Dim bind5 As New Binding("Text", Me.OtherMaterialsParabolic, "StressAt_emin", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bind5.Format, AddressOf FormatDoubleValue
        Me.TextBox9.DataBindings.Clear()
        Me.TextBox9.DataBindings.Add(bind5)

        Dim bind6 As New Binding("Text", Me.OtherMaterialsParabolic, "emin", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bind6.Format, AddressOf FormatDoubleValue
        Me.TextBox10.DataBindings.Clear()
        Me.TextBox10.DataBindings.Add(bind6)


        'get errors
        Me.GetErrors()

        Me.Label10.Text = Me.Units.ElastisityModulus_string
        Me.Label20.Text = Me.Units.ElastisityModulus_string
        Me.Label13.Text = Me.Units.Stress_string
        Me.Label14.Text = Me.Units.Stress_string

        'center the buttons OK and Cancel 
        Tools.CenterButtonsOnControl(Me, Me.Button4, Me.Button3)

        ' Selecting through ListBox1 moves the binding position, which fires the drawing and error
        ' checks in ListBox1_SelectedIndexChanged.
        If Me.matNameToShow <> "" Then
            Me.ListBox1.SelectedIndex = Me.OtherMaterialsParabolic.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), Me.matNameToShow)
        Else
            If Me.ListBox1.Items.Count > 0 Then
                Me.ListBox1.SelectedIndex = 0
            End If
        End If

    End Sub


    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Label5.BackColor = ColorDialog1.Color
        End If
    End Sub

    ''' <summary>
    ''' Symmetric materials take their compression side from the tension inputs, so the compression
    ''' inputs and both resist flags are locked. CheckBox3_CheckedChanged also sets the compression
    ''' boxes, so the handler that runs last decides their state.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Me.TextBox11.Enabled = Not (Me.CheckBox1.Checked)
        Me.TextBox9.Enabled = Not (Me.CheckBox1.Checked)
        Me.TextBox10.Enabled = Not (Me.CheckBox1.Checked)

        Me.CheckBox2.Enabled = Not (Me.CheckBox1.Checked)
        Me.CheckBox3.Enabled = Not (Me.CheckBox1.Checked)
    End Sub

    ''' <summary>
    ''' Tension inputs are editable only while the material can take tension.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        Me.TextBox1.Enabled = Me.CheckBox2.Checked
        Me.TextBox6.Enabled = Me.CheckBox2.Checked
        Me.TextBox2.Enabled = Me.CheckBox2.Checked
    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        Me.TextBox11.Enabled = Me.CheckBox3.Checked
        Me.TextBox9.Enabled = Me.CheckBox3.Checked
        Me.TextBox10.Enabled = Me.CheckBox3.Checked
    End Sub

    ''' <summary>
    ''' Only adds, deletes and resets change positions, so the index map is rebuilt only for those;
    ''' ItemChanged keeps the old map, which is what lets a rename still find the entry that was
    ''' matched by the old name.
    ''' </summary>
    Private Sub OtherMaterialsParabolic_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles OtherMaterialsParabolic.ListChanged
        If e.ListChangedType <> System.ComponentModel.ListChangedType.ItemChanged Then
            'find indeces of analysis parameters (that the other Parabollic materials correspond to)
            Me.FindAnalysisParametersIndeces()
        End If

        'Draw the SigmaEpsilon curve
        If Me.BindingContext.Item(Me.OtherMaterialsParabolic).Position > -1 And Me.BindingContext.Item(Me.OtherMaterialsParabolic).Position <= Me.OtherMaterialsParabolic.Count - 1 Then
            'get current latest item
            Dim currentPBmaterial As ParabolicMaterial = CType(Me.BindingContext.Item(Me.OtherMaterialsParabolic).Current, ParabolicMaterial)

            'draw
            currentPBmaterial.CreateStressStrainCurve()
            Me.materialToDraw = currentPBmaterial
            Me.DrawGraph()

            'get Errors
            Me.GetErrors()

            ' Example: if the material at position 2 has analysisParametersIndeces(2) = 5, entry 5
            ' of every AnalysisParameters is renamed. This assumes every AnalysisParameters holds
            ' its entries in the same order as the first, because the map is built from item 0
            ' only.
            If e.PropertyDescriptor Is TypeDescriptor.GetProperties(GetType(ParabolicMaterial))("NameUI") Then 'the name of the Parabollic material changed
                'change the name of the material in analysisParameters
                For Each anP As AnalysisParameters In Me.analysisParameters
                    Dim analysisParamIndex As Integer = Me.analysisParametersIndeces.Item(Me.BindingContext.Item(Me.OtherMaterialsParabolic).Position)
                    'get the appropriate analysis parameter (which corresponds to the same material as the Parabollic material

                    anP.AnalysisParams_OtherMaterial(analysisParamIndex).MaterialName = currentPBmaterial.NameUI
                Next
            End If
        End If

        ' With no materials left, stale errors are cleared so they no longer disable the OK and
        ' add buttons.
        If Me.OtherMaterialsParabolic.Count = 0 Then
            'get Errors
            Me.ErrorProvider1.Clear()
        End If

        Me.GroupBox2.Enabled = Me.OtherMaterialsParabolic.Count > 0 And Not (Me.Locked)
        Me.Button2.Enabled = Me.OtherMaterialsParabolic.Count > 0 And Not (Me.Locked)
        Me.Button5.Enabled = Me.OtherMaterialsParabolic.Count > 0 And Not (Me.Locked)
    End Sub

    ''' <summary>
    ''' Keeps each figure's MaterialIndexProperty pointing at the same material as allMaterialsList
    ''' changes. A figure with index -1 has no material and is skipped on Reset.
    ''' </summary>
    Private Sub allMaterialsList_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles allMaterialsList.ListChanged
        ' On Reset, the figure's old index is turned into a name using the snapshot, and that name
        ' is looked up in the new order. For example, old index 0 "B" becomes 1 if sorting put "A"
        ' first.
        If e.ListChangedType = ListChangedType.Reset Then
            For Each figure As IFigure In Me.Figures
                If figure.MaterialIndexProperty > -1 Then
                    Dim matIndex As Integer = Me.allMaterialsList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), Me.OLD_allMaterialsList(figure.MaterialIndexProperty).NameUI)
                    figure.MaterialIndexProperty = matIndex
                End If
            Next
        ElseIf e.ListChangedType = ListChangedType.ItemAdded Then
            Dim i As Integer = 0
            For Each Fig As IFigure In Me.Figures
                ' Example: a material inserted at 3 moves a figure's index from 3 to 4 and from 7
                ' to 8, while index 2 stays.
                If Fig.MaterialIndexProperty >= e.NewIndex Then
                    Fig.MaterialIndexProperty += 1
                End If

                i += 1
            Next

        ElseIf e.ListChangedType = ListChangedType.ItemDeleted Then
            Dim i As Integer = 0
            For Each Fig As IFigure In Me.Figures
                ' Example: deleting index 2 moves a figure at 5 to 4; Button2 refuses to delete
                ' materials assigned to an entity.
                If Fig.MaterialIndexProperty >= e.NewIndex Then
                    Fig.MaterialIndexProperty -= 1
                End If

                i += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Drawing and validation here repeat the ListChanged path, because a change of selection
    ''' raises no list event.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        'Draw the Sigma-Epsilon curve
        If Me.BindingContext.Item(Me.OtherMaterialsParabolic).Position > -1 And Me.BindingContext.Item(Me.OtherMaterialsParabolic).Position <= Me.OtherMaterialsParabolic.Count - 1 Then
            'get current latest item
            Dim currentPBmaterial As ParabolicMaterial = CType(Me.BindingContext.Item(Me.OtherMaterialsParabolic).Current, ParabolicMaterial)

            'draw
            currentPBmaterial.CreateStressStrainCurve()
            Me.materialToDraw = currentPBmaterial
            Me.DrawGraph()

            'get Errors
            Me.GetErrors()
        End If
    End Sub

    ''' <summary>
    ''' Rows are painted with the list's own background even when selected and with black text, so
    ''' ListBox2 shows all materials without a selection highlight. Index -1 occurs when the list is
    ''' empty, and nothing is drawn then.
    ''' </summary>
    Private Sub ListBox2_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox2.DrawItem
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
    ''' Creates a new material, either fresh with a clone of the form's Units or as a clone of the
    ''' selected material. It then gives the material a unique name and sets it as neither default
    ''' nor assigned.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim newMaterial As New ParabolicMaterial
        newMaterial.units = Me.Units.Clone()

        If Me.OtherMaterialsParabolic.Count > 0 Then
            If Me.BindingContext.Item(Me.OtherMaterialsParabolic).Position > -1 Then
                newMaterial = CType(Me.BindingContext.Item(Me.OtherMaterialsParabolic).Current, ParabolicMaterial).Clone()
            End If
        End If

        ' materialNames covers allMaterialsList, so the name is unique across every material type
        ' and not only among parabolic ones.
        newMaterial.NameUI = Tools.FindNextAvailableName(materialNames, "Parabolic Material ")
        newMaterial.AssignedToEntity = False
        newMaterial.IsDefault = False

        ' Analysis-parameter entries are added before the material joins OtherMaterialsParabolic.
        ' The Add raises ListChanged, which rebuilds analysisParametersIndeces, and the new entry
        ' already exists for it to find.
        For Each anP As AnalysisParameters In Me.analysisParameters
            Dim defaultAnIndex As Integer = anP.AnalysisParams_OtherMaterial.FindIndex(Function(otherAnP As AnalysisParametersOtherMaterial) otherAnP.MaterialName = newMaterial.NameUI)
            Dim newAnP As New AnalysisParametersOtherMaterial

            newAnP.MaterialName = newMaterial.NameUI
            anP.AnalysisParams_OtherMaterial.Add(newAnP)
        Next
        Me.OtherMaterialsParabolic.Add(newMaterial)

        Me.allMaterialsList.Add(newMaterial)

        Me.UpdateListBoxDataBindings()
        ' Sorting moved the new material, so it is found again by name to select it.
        Me.ListBox1.SelectedIndex = Me.OtherMaterialsParabolic.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(ParabolicMaterial))("NameUI"), newMaterial.NameUI)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        If MessageBox.Show("Are you sure, do you want to delete current material?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub

        ' ListBox1 is bound to OtherMaterialsParabolic, so the selected index is also the list
        ' position used below.
        Dim selectedIndex As Integer = Me.ListBox1.SelectedIndex
        If selectedIndex > -1 Then
            Dim mat As ParabolicMaterial = Me.OtherMaterialsParabolic.Item(selectedIndex)

            'test if material is default
            If mat.IsDefault Then
                MessageBox.Show("Current material property cannot be deleted, since it is a default material!", _
                                "Cannot delete material", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)

                Exit Sub
            End If

            'test if material is assigned to section part
            If mat.AssignedToEntity Then
                MessageBox.Show("Current material property cannot be deleted, since it has been assigned to a part of the section!", _
                                "Cannot delete material", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)

                Exit Sub
            End If

            'delete material from all materials list
            Dim matIndex As Integer = Me.allMaterialsList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), Me.OtherMaterialsParabolic.Item(selectedIndex).NameUI)
            If matIndex > -1 Then
                Me.allMaterialsList.RemoveAt(matIndex)
            End If

            'delete relevant analysis parameters of other materials
            For Each anP As AnalysisParameters In Me.analysisParameters
                ' The map is read here before RemoveAt on OtherMaterialsParabolic, because that
                ' removal raises ListChanged and rebuilds the map without the deleted material.
                Dim analysisParamsIndex As Integer = Me.analysisParametersIndeces.Item(selectedIndex)
                'get the appropriate analysis parameter (which corresponds to the same material as the other material)

                anP.AnalysisParams_OtherMaterial.RemoveAt(analysisParamsIndex)
            Next

            Me.OtherMaterialsParabolic.RemoveAt(selectedIndex)
            Me.UpdateListBoxDataBindings()
            ' Keeps the same slot selected, or the previous one when the last row was removed. For
            ' an emptied list this gives -1, which clears the selection.
            If selectedIndex < Me.ListBox1.Items.Count Then
                Me.ListBox1.SelectedIndex = selectedIndex
            Else
                Me.ListBox1.SelectedIndex = selectedIndex - 1
            End If

        End If
    End Sub

    ''' <summary>
    ''' While the name box shows an error (empty or duplicate name), focus cannot leave it.
    ''' </summary>
    Private Sub TextBox4_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox4.Validating
        If Me.ErrorProvider1.GetError(Me.TextBox4).Length > 0 Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' A name that passed validation may change the sort order, so the lists are re-sorted and
    ''' rebound.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Me.UpdateListBoxDataBindings()
    End Sub

    ''' <summary>
    ''' Any error disables OK, add, convert and the material list, so an invalid material cannot be
    ''' left or saved.
    ''' </summary>
    Private Sub ErrorProvider1_Changed(ByVal sender As Object, ByVal hasErrros As Boolean) Handles ErrorProvider1.Changed
        Me.Button4.Enabled = Not (Me.ErrorProvider1.HasErrors()) And Not (Me.Locked)
        Me.Button1.Enabled = Not (Me.ErrorProvider1.HasErrors()) And Not (Me.Locked)
        Me.Button5.Enabled = Not (Me.ErrorProvider1.HasErrors()) And Not (Me.Locked)
        Me.ListBox1.Enabled = Not (Me.ErrorProvider1.HasErrors())

    End Sub

    ''' <summary>
    ''' Copies the selected parabolic material's name, colour, type, assignment flag and the
    ''' segments just generated into a new general OtherMaterial. It then moves the material from
    ''' OtherMaterialsParabolic to otherMaterialsGeneral. allMaterialsList and the
    ''' analysis-parameter entries are left unchanged.
    ''' </summary>
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        If MessageBox.Show("Current material will be converted to general material, continue?", "Confirm conversion to editable custom defined material", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub

        Dim currentPBmaterial As ParabolicMaterial = CType(Me.BindingContext.Item(Me.OtherMaterialsParabolic).Current, ParabolicMaterial)

        'draw
        currentPBmaterial.CreateStressStrainCurve()

        Dim mat As New OtherMaterial
        ' Unlike Button1_Click, the form's Units object is assigned directly rather than cloned.
        mat.units = Me.Units
        mat.NameUI = currentPBmaterial.NameUI
        mat.AllowStrainsOutsideCurve = currentPBmaterial.AllowStrainsOutsideCurve
        mat.Color = currentPBmaterial.Color
        mat.Type = currentPBmaterial.Type
        mat.AssignedToEntity = currentPBmaterial.AssignedToEntity
        mat.Segments = New BindingList(Of Material_Segment)(currentPBmaterial.Segments)
        mat.CreateStressStrainCurve()

        Dim index As Integer = Me.ListBox1.SelectedIndex
        Me.OtherMaterialsParabolic.RemoveAt(index)
        Me.UpdateListBoxDataBindings()
        ' Selection follows the same slot-or-previous rule as deletion.
        If index < Me.ListBox1.Items.Count Then
            Me.ListBox1.SelectedIndex = index
        Else
            Me.ListBox1.SelectedIndex = index - 1
        End If

        Me.otherMaterialsGeneral.Add(mat)
    End Sub

#Region "Methods"

    Public Sub New()
        InitializeComponent()

        ' ZedGraph shows the string this handler returns as the cursor value text while the mouse
        ' moves over the graph.
        AddHandler Me.ZedGraphControl1.CursorValueEvent, AddressOf Me.CursorValueEvent
    End Sub

    Private Sub DrawGraph()
        Dim uiPlotter As New MaterialDataCreator(Me.Units)
        uiPlotter.vo = Me.vo

        ' Plots materialToDraw into ZedGraphControl1 using the current units and view options.
        uiPlotter.otherMaterial(Me.materialToDraw, Me.ZedGraphControl1, False, "", 0, 0)
    End Sub

    ''' <summary>
    ''' Converts the mouse position to a strain x, finds the first segment whose strain range holds
    ''' x, and evaluates its stress there. It then draws dashed guide lines to that point and
    ''' returns the values as text. It returns an empty string when there are no segments or x is
    ''' outside the curve.
    ''' </summary>
    Private Function CursorValueEvent(ByVal sender As Object, ByVal pane As GraphPane, ByVal mousePt As Point) As String
        Dim stress As Double


        If Me.materialToDraw.Segments.Count = 0 Then
            Return ""
        End If

        Dim x As Double
        Dim y As Double
        Me.ZedGraphControl1.GraphPane.ReverseTransform(mousePt, x, y)
        Dim cursorLoc As ZedGraph.Location = New ZedGraph.Location(x, y, CoordType.AxisXYScale)
        cursorLoc.Transform(Me.ZedGraphControl1.GraphPane)

        'Draw vertical line
        For Each segment As Material_Segment In Me.materialToDraw.Segments
            ' The first match wins because of Exit For, so at a shared end point the earlier
            ' segment supplies the stress.
            If x >= segment.eStart And x <= segment.eEnd Then
                'calculate segments's stress-strain diagram
                Select Case segment.Type
                    Case Material_Segment.SegmentType.Constant 'constant stress
                        stress = segment.sStart
                    Case Material_Segment.SegmentType.Linear
                        ' Linear interpolation; example: eStart 0, eEnd 0.002, sStart 0, sEnd 20
                        ' gives stress 10 at x = 0.001.
                        stress = segment.sStart + (segment.sEnd - segment.sStart) / (segment.eEnd - segment.eStart) * (x - segment.eStart)

                    Case Material_Segment.SegmentType.Quadratic
                        Dim a As Double, b As Double, c As Double
                        ' Fits a parabola through the segment's start, end and third point, then
                        ' evaluates it at x.
                        Geometry.Tools.FitToQuadraticCurve(segment.eStart, segment.sStart, segment.eEnd, segment.sEnd, segment.e3, segment.s3, a, b, c)
                        stress = a * x ^ 2 + b * x + c
                    Case Material_Segment.SegmentType.Cubic
                        Dim a As Double, b As Double, c As Double, d As Double
                        ' Fits a cubic through four points of the segment in the same way.
                        Geometry.Tools.FitToCubicCurve(segment.eStart, segment.sStart, segment.eEnd, segment.sEnd, segment.e3, segment.s3, segment.e4, segment.s4, a, b, c, d)
                        stress = a * x ^ 3 + b * x ^ 2 + c * x + d
                End Select

                Dim strainPoint As ZedGraph.Location = New ZedGraph.Location(x, y, CoordType.AxisXYScale)
                Dim stressPoint As ZedGraph.Location = New ZedGraph.Location(x, stress, CoordType.AxisXYScale)
                Dim SAP As System.Drawing.PointF = strainPoint.Transform(Me.ZedGraphControl1.GraphPane)
                Dim SOP As System.Drawing.PointF = stressPoint.Transform(Me.ZedGraphControl1.GraphPane)
                Dim dY As Double = Math.Abs(SOP.Y - SAP.Y)


                Exit For
            End If
        Next


        'draw intersection point
        Me.ZedGraphControl1.GraphPane.GraphObjList.Clear()

        Dim min As Double
        Dim minAxis As Double

        ' The range test uses the first segment's start and the last segment's end, so it assumes
        ' segments are ordered by increasing strain.
        If x >= Me.materialToDraw.Segments(0).eStart And x <= Me.materialToDraw.Segments(Me.materialToDraw.Segments.Count - 1).eEnd Then
            'plot "min" on the axis
            min = Me.ZedGraphControl1.GraphPane.XAxis.Scale.Min
            minAxis = Me.ZedGraphControl1.GraphPane.YAxis.Scale.Min

            'draw line segments
            Dim verticalLine As LineObj = New ArrowObj(System.Drawing.Color.Black, 0, x, minAxis, x, stress)
            verticalLine.Line.Style = Drawing2D.DashStyle.Dash
            Me.ZedGraphControl1.GraphPane.GraphObjList.Add(verticalLine)
            Dim horizontalLine As LineObj = New ArrowObj(System.Drawing.Color.Black, 0, min, stress, x, stress)
            horizontalLine.Line.Style = Drawing2D.DashStyle.Dash
            Me.ZedGraphControl1.GraphPane.GraphObjList.Add(horizontalLine)

            Me.ZedGraphControl1.Invalidate()
            Me.ZedGraphControl1.Refresh()


            ' The result is the strain, then the stress, followed by the stress unit text.
            Return Number.ConvertToString(x) & ", " & Number.ConvertToString(stress) & " " & Units.Stress_string
        Else
            Me.ZedGraphControl1.Refresh()
            Return ""
        End If


    End Function

    ''' <summary>
    ''' Applies only when the binding formats a value for display as a string; other target types
    ''' pass through unchanged.
    ''' </summary>
    Private Sub FormatDoubleValue(ByVal sender As Object, ByVal cevent As ConvertEventArgs)
        If cevent.DesiredType Is GetType(String) Then
            cevent.Value = Number.ConvertToString(CType(cevent.Value, Double))
        End If
    End Sub

    ''' <summary>
    ''' Re-sorts both material lists by NameUI and rebinds the list boxes, restoring the ListBox1
    ''' selection by name because sorting moves rows. Setting DataSource to Nothing before
    ''' reassigning forces the list box to reload the re-sorted items.
    ''' </summary>
    Private Sub UpdateListBoxDataBindings()
        'keep current item
        Dim name As String = ""
        ' Captured before sorting because the position afterwards may point at a different
        ' material.
        If Me.BindingContext.Item(Me.OtherMaterialsParabolic).Position > -1 Then
            name = CType(Me.BindingContext.Item(Me.OtherMaterialsParabolic).Current, OtherMaterial).NameUI
        End If

        'resort
        Me.OtherMaterialsParabolic.Sort(TypeDescriptor.GetProperties(GetType(ParabolicMaterial))("NameUI"), ListSortDirection.Ascending)

        'reassign datasource and datamember
        Me.ListBox1.DataSource = Nothing
        Me.ListBox1.DisplayMember = "NameUI"
        Me.ListBox1.DataSource = Me.OtherMaterialsParabolic
        Me.ListBox1.SelectedIndex = Me.OtherMaterialsParabolic.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(OtherMaterial))("NameUI"), name)


        'keep current item
        Me.OLD_allMaterialsList = New List(Of MaterialBaseClass)(Me.allMaterialsList)

        'resort
        Me.allMaterialsList.Sort(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), ListSortDirection.Ascending)

        'reassign datasource and datamember
        Me.ListBox2.DataSource = Nothing
        Me.ListBox2.DisplayMember = "NameUI"
        Me.ListBox2.DataSource = Me.allMaterialsList
    End Sub

    ''' <summary>
    ''' Clears all errors and sets them again from the current control text, but only when a
    ''' material is selected. Non-numeric text is skipped here and left to the bindings.
    ''' ErrorProvider1_Changed then enables or disables the buttons.
    ''' </summary>
    Private Sub GetErrors()


        If Me.BindingContext.Item(Me.OtherMaterialsParabolic).Position <> -1 Then
            'clear errors
            Me.ErrorProvider1.Clear()


            'NAME
            If Me.TextBox4.Text = "" Then
                Me.ErrorProvider1.SetError(Me.TextBox4, "A material name should be specified.")
            Else
                Dim names As List(Of String) = Me.materialNames
                ' The current material is itself in allMaterialsList, so one match is normal. For
                ' example, names A, A, B with "A" typed gives 2 matches and an error.
                Dim sameNames As List(Of String) = names.FindAll(Function(otherName As String) otherName = Me.TextBox4.Text)

                If sameNames.Count > 1 Then
                    Me.ErrorProvider1.SetError(Me.TextBox4, "A material with the same name has already been defined.")
                End If
            End If

            'all other errors
            Dim currentPBmaterial As ParabolicMaterial = CType(Me.BindingContext.Item(Me.OtherMaterialsParabolic).Current, ParabolicMaterial)

            ' Tension checks: modulus not negative, maximum strain greater than 0 and at most 1,
            ' and not equal to the minimum strain.
            If currentPBmaterial.canTakeTension Then
                If IsNumeric(Me.TextBox1.Text) Then
                    If CDbl(Me.TextBox1.Text) < 0 Then
                        Me.ErrorProvider1.SetError(Me.TextBox1, "Elasticity modulus should be positive.")
                    End If
                End If
                If IsNumeric(Me.TextBox2.Text) Then
                    If CDbl(Me.TextBox2.Text) <= 0 Then
                        Me.ErrorProvider1.SetError(Me.TextBox2, "Strain should be positive.")
                    End If
                End If
                If IsNumeric(Me.TextBox2.Text) AndAlso IsNumeric(Me.TextBox10.Text) Then
                    If CDbl(Me.TextBox2.Text) = CDbl(Me.TextBox10.Text) Then
                        Me.ErrorProvider1.SetError(Me.TextBox2, "Minimum and maximum strains cannot be equal.")
                    End If
                End If
                If IsNumeric(Me.TextBox2.Text) Then
                    If CDbl(Me.TextBox2.Text) > 1 Then
                        Me.ErrorProvider1.SetError(Me.TextBox2, "Maximum strain cannot be greater than 1.0.")
                    End If
                End If
            End If

            ' Compression is checked only when it is entered separately (not symmetric): modulus
            ' not negative, minimum strain below 0 and not below -1, and not equal to the maximum
            ' strain.
            If currentPBmaterial.isSymmetric = False And currentPBmaterial.canTakeCompression Then
                If IsNumeric(Me.TextBox11.Text) Then
                    If CDbl(Me.TextBox11.Text) < 0 Then
                        Me.ErrorProvider1.SetError(Me.TextBox11, "Elasticity modulus should be positive.")
                    End If
                End If
                If IsNumeric(Me.TextBox10.Text) Then
                    If CDbl(Me.TextBox10.Text) >= 0 Then
                        Me.ErrorProvider1.SetError(Me.TextBox10, "Minimum strain should be negative.")
                    End If
                End If
                If IsNumeric(Me.TextBox2.Text) AndAlso IsNumeric(Me.TextBox10.Text) Then
                    If CDbl(Me.TextBox2.Text) = CDbl(Me.TextBox10.Text) Then
                        Me.ErrorProvider1.SetError(Me.TextBox10, "Minimum and maximum strains cannot be equal.")
                    End If
                End If
                If IsNumeric(Me.TextBox10.Text) Then
                    If CDbl(Me.TextBox10.Text) < -1 Then
                        Me.ErrorProvider1.SetError(Me.TextBox10, "Minimum strain cannot be less than -1.0.")
                    End If
                End If
            End If

            ' Reads the check boxes rather than the material, and flags both boxes when neither
            ' tension nor compression is allowed.
            If Not (Me.CheckBox2.Checked Or Me.CheckBox3.Checked) Then
                Me.ErrorProvider1.SetError(Me.CheckBox2, "Material should be able to resist tension or compression stresses.")
                Me.ErrorProvider1.SetError(Me.CheckBox3, "Material should be able to resist tension or compression stresses.")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Collects the names of every material in allMaterialsList, including the one being edited;
    ''' used for unique naming and duplicate checks.
    ''' </summary>
    Private Function materialNames() As List(Of String)
        Dim result As New List(Of String)

        For Each material As MaterialBaseClass In Me.allMaterialsList
            result.Add(material.NameUI)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Rebuilds analysisParametersIndeces by matching each parabolic material's name against the
    ''' first AnalysisParameters' entries, in list order. Every material gets -1 when there are no
    ''' analysis parameters.
    ''' </summary>
    Private Sub FindAnalysisParametersIndeces()
        'analysis params indeces are parallel to the other materials
        Me.analysisParametersIndeces = New List(Of Integer)

        For Each material As ParabolicMaterial In Me.OtherMaterialsParabolic
            Dim analysisParameterIndex As Integer = -1
            'get the appropriate analysis parameter (which corresponds to the same material as the other material)
            If Me.analysisParameters.Count > 0 Then
                analysisParameterIndex = Me.analysisParameters.Item(0).AnalysisParams_OtherMaterial.FindIndex(Function(anp As AnalysisParametersOtherMaterial) anp.MaterialName = material.NameUI)
            End If
            Me.analysisParametersIndeces.Add(analysisParameterIndex)
        Next
    End Sub
#End Region

#Region "Help"
    Private Sub OtherMaterialParabolicForm_HelpButtonClicked(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.HelpButtonClicked
        Me.HelpRequest()
        ' Cancelling stops the default context-help cursor, so clicking the help button opens the
        ' help file directly.
        e.Cancel = True
    End Sub

    Private Sub OtherMaterialParabolicForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Me.HelpRequest()
    End Sub

    Private Sub HelpRequest()
        ' Opens the parabolic materials topic of the help file in the application's startup
        ' folder.
        Help.ShowHelp(Me, Application.StartupPath & "\CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "parabolicmaterialsform.htm")
    End Sub

#End Region

End Class
