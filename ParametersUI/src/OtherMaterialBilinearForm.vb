' A Windows Forms dialog edits a list of bilinear materials. ListBox1 selects one material, and
' text boxes and check boxes, bound through the form's BindingContext, edit its moduli, yield
' strains and limit strains for tension and compression. Each change to the list rebuilds the
' selected material's stress-strain curve, redraws it on the ZedGraph control and reruns
' validation. The resulting ErrorProvider state then enables or disables the buttons and the list.
' The form also keeps three outside collections in step with the bilinear list: the shared list of
' all materials, the per-analysis-parameter entries matched by material name, and the figures'
' material indices. Callers fill the public fields before the form loads, and converting a
' material moves it out of this list into the general materials list.
Imports Parameters
Imports ZedGraph
Imports NumberFormatter
Imports UIDataCreator
Imports GeometricEntities
Imports GeneralTools
Imports System.ComponentModel

Public Class OtherMaterialBilinearForm

    ''' <summary>
    ''' Name of the material to select when the form opens; an empty string means the first item is
    ''' selected, if there is one.
    ''' </summary>
    Public matNameToShow As String = ""
    ''' <summary>
    ''' When true, Load disables the editing controls, and the ListChanged and ErrorProvider
    ''' handlers keep them disabled afterwards.
    ''' </summary>
    Public Locked As Boolean = False
    ''' <summary>
    ''' Supplies the modulus unit labels, the units given to new materials and the stress unit shown
    ''' in the cursor readout.
    ''' </summary>
    Public Units As Units

    ''' <summary>
    ''' The bilinear materials edited here. Its ListChanged events redraw the curve, rerun
    ''' validation and propagate renames to the analysis entries.
    ''' </summary>
    Public WithEvents OtherMaterialsBilinear As SortableBindingList(Of BilinearMaterial)

    ''' <summary>
    ''' Shared list of every material. Figures refer to materials by their position in this list, so
    ''' its ListChanged handler repairs those positions.
    ''' </summary>
    Public WithEvents allMaterialsList As SortableBindingList(Of MaterialBaseClass)

    ''' <summary>
    ''' Receives the general materials produced by Button5.
    ''' </summary>
    Public otherMaterialsGeneral As SortableBindingList(Of OtherMaterial)
    ''' <summary>
    ''' Each item holds an AnalysisParams_OtherMaterial list with one entry per material, linked to
    ''' the material only through MaterialName.
    ''' </summary>
    Public analysisParameters As SortableBindingList(Of AnalysisParameters)

    ''' <summary>
    ''' Material whose Segments are plotted and sampled by the cursor readout. It starts as an empty
    ''' OtherMaterial until a selection is made.
    ''' </summary>
    Dim materialToDraw As New OtherMaterial
    ''' <summary>
    ''' For each bilinear material, in list order, the index of its entry in the first
    ''' analysisParameters item's list, or -1. It is rebuilt only on structural list changes.
    ''' </summary>
    Private analysisParametersIndeces As List(Of Integer)

    ''' <summary>
    ''' Figures whose MaterialIndexProperty points into allMaterialsList; a value of -1 means no
    ''' material.
    ''' </summary>
    Public Figures As List(Of IFigure)
    ''' <summary>
    ''' Copy of allMaterialsList taken just before it is sorted, so that a Reset can map each
    ''' figure's old index back to a material name.
    ''' </summary>
    Private OLD_allMaterialsList As List(Of MaterialBaseClass)

    ''' <summary>
    ''' View options handed to the data creator that draws the graph.
    ''' </summary>
    Public vo As Section.UserViewOptions

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' The graph control calls CursorValueEvent with the mouse point and shows the string it
        ' returns.
        AddHandler ZedGraphControl1.CursorValueEvent, AddressOf CursorValueEvent
    End Sub

    Private Sub OtherMaterialBilinearForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing with the window's close box leaves DialogResult at None; mapping it to Cancel
        ' lets the caller treat it like a cancel button.
        If Me.DialogResult = Windows.Forms.DialogResult.None Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub OtherMaterialBilinearForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Me.Locked Then
            Me.GroupBox2.Enabled = False
            Me.Button1.Enabled = False
            Me.Button2.Enabled = False
            Me.Button5.Enabled = False
            Me.Button4.Enabled = False
        End If

        ' ListBox2 is painted by ListBox2_DrawItem.
        Me.ListBox2.DrawMode = DrawMode.OwnerDrawFixed
        ' Sorts and binds both list boxes before the field bindings are created, so the bindings
        ' start at the sorted current item.
        UpdateListBoxDataBindings()

        Me.NotesTextBox.DataBindings.Clear()
        ' Every binding uses OtherMaterialsBilinear as its source, so each one follows the item
        ' ListBox1 selects through the shared BindingContext. OnPropertyChanged writes every
        ' keystroke into the material, which raises ItemChanged and redraws the graph.
        Me.NotesTextBox.DataBindings.Add(New Binding("Text", Me.OtherMaterialsBilinear, "Notes", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.TextBox4.DataBindings.Clear()
        Me.TextBox4.DataBindings.Add(New Binding("Text", Me.OtherMaterialsBilinear, "NameUI", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.Label3.DataBindings.Clear()
        Me.Label3.DataBindings.Add("BackColor", Me.OtherMaterialsBilinear, "Color", True, DataSourceUpdateMode.OnPropertyChanged)

        ' Setting Checked through these bindings also fires the CheckedChanged handlers, which set
        ' which text boxes are enabled.
        Me.CheckBox1.DataBindings.Add(New Binding("Checked", Me.OtherMaterialsBilinear, "isSymmetric", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox2.DataBindings.Add(New Binding("Checked", Me.OtherMaterialsBilinear, "canTakeTension", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox3.DataBindings.Add(New Binding("Checked", Me.OtherMaterialsBilinear, "canTakeCompression", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox4.DataBindings.Add(New Binding("Checked", Me.OtherMaterialsBilinear, "AllowStrainsOutsideCurve", True, DataSourceUpdateMode.OnPropertyChanged))

        ' Each numeric binding sends its display value through FormatDoubleValue; text typed back
        ' is converted by the default binding parser.
        Dim myBinding As Binding = New Binding("Text", Me.OtherMaterialsBilinear, "E1_pos", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding.Format, AddressOf FormatDoubleValue
        Me.TextBox1.DataBindings.Clear()
        Me.TextBox1.DataBindings.Add(myBinding)

        myBinding = New Binding("Text", Me.OtherMaterialsBilinear, "ey_pos", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding.Format, AddressOf FormatDoubleValue
        Me.TextBox7.DataBindings.Clear()
        Me.TextBox7.DataBindings.Add(myBinding)

        myBinding = New Binding("Text", Me.OtherMaterialsBilinear, "E2_pos", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding.Format, AddressOf FormatDoubleValue
        Me.TextBox6.DataBindings.Clear()
        Me.TextBox6.DataBindings.Add(myBinding)

        myBinding = New Binding("Text", Me.OtherMaterialsBilinear, "emax", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding.Format, AddressOf FormatDoubleValue
        Me.TextBox2.DataBindings.Clear()
        Me.TextBox2.DataBindings.Add(myBinding)

        myBinding = New Binding("Text", Me.OtherMaterialsBilinear, "E1_neg", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding.Format, AddressOf FormatDoubleValue
        Me.TextBox11.DataBindings.Clear()
        Me.TextBox11.DataBindings.Add(myBinding)

        myBinding = New Binding("Text", Me.OtherMaterialsBilinear, "ey_neg", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding.Format, AddressOf FormatDoubleValue
        Me.TextBox8.DataBindings.Clear()
        Me.TextBox8.DataBindings.Add(myBinding)

        myBinding = New Binding("Text", Me.OtherMaterialsBilinear, "E2_neg", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding.Format, AddressOf FormatDoubleValue
        Me.TextBox9.DataBindings.Clear()
        Me.TextBox9.DataBindings.Add(myBinding)

        myBinding = New Binding("Text", Me.OtherMaterialsBilinear, "emin", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding.Format, AddressOf FormatDoubleValue
        Me.TextBox10.DataBindings.Clear()
        Me.TextBox10.DataBindings.Add(myBinding)

        ' Validates the initially bound values so errors show before any edit.
        GetErrors()

        ''''''''' Set the right labels for the stress units '''''''''
        Me.Label14.Text = Units.ElastisityModulus_string
        Me.Label15.Text = Units.ElastisityModulus_string
        Me.Label16.Text = Units.ElastisityModulus_string
        Me.Label17.Text = Units.ElastisityModulus_string

        Call Tools.CenterButtonsOnControl(Me, Me.Button4, Me.Button3)

        ' Selects the requested material by its display name, otherwise the first one.
        If matNameToShow <> "" Then
            Me.ListBox1.SelectedIndex = OtherMaterialsBilinear.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), matNameToShow)
        ElseIf ListBox1.Items.Count > 0 Then
            ListBox1.SelectedIndex = 0
        End If
    End Sub

#Region "Material Data"
    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click
        ' Setting BackColor writes the chosen colour back to the material through the Color
        ' binding.
        If Me.ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Label3.BackColor = ColorDialog1.Color
        End If
    End Sub
    ''' <summary>
    ''' A symmetric material disables the compression inputs and both side check boxes, and
    ''' GetErrors skips the compression checks in that case.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        Me.TextBox11.Enabled = Not Me.CheckBox1.Checked
        Me.TextBox8.Enabled = Not Me.CheckBox1.Checked
        Me.TextBox9.Enabled = Not Me.CheckBox1.Checked
        Me.TextBox10.Enabled = Not Me.CheckBox1.Checked
        Me.CheckBox2.Enabled = Not Me.CheckBox1.Checked
        Me.CheckBox3.Enabled = Not Me.CheckBox1.Checked
    End Sub
    ''' <summary>
    ''' This handler and the CheckBox1 and CheckBox3 handlers set the Enabled state of overlapping
    ''' text boxes, so whichever event fires last decides their state.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        Me.TextBox1.Enabled = Me.CheckBox2.Checked
        Me.TextBox7.Enabled = Me.CheckBox2.Checked
        Me.TextBox6.Enabled = Me.CheckBox2.Checked
        Me.TextBox2.Enabled = Me.CheckBox2.Checked
    End Sub
    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        Me.TextBox11.Enabled = Me.CheckBox3.Checked
        Me.TextBox8.Enabled = Me.CheckBox3.Checked
        Me.TextBox9.Enabled = Me.CheckBox3.Checked
        Me.TextBox10.Enabled = Me.CheckBox3.Checked
    End Sub

    Private Sub OtherMaterialsBilinear_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles OtherMaterialsBilinear.ListChanged
        ' Only structural changes such as add, delete or reset shift positions. Property edits
        ' keep the cached indices, which still point at an entry under the old name.
        If e.ListChangedType <> ListChangedType.ItemChanged Then
            FindAnalysisParametersIndeces()
        End If

        ' Position must lie in 0..Count-1; this skips the work on an empty list and on transient
        ' positions during removal.
        If BindingContext(Me.OtherMaterialsBilinear).Position > -1 And BindingContext(Me.OtherMaterialsBilinear).Position <= Me.OtherMaterialsBilinear.Count - 1 Then
            Dim otherMaterial As BilinearMaterial = BindingContext(Me.OtherMaterialsBilinear).Current
            otherMaterial.CreateStressStrainCurve()
            materialToDraw = otherMaterial
            DrawGraph()
            GetErrors()

            ' A rename is copied to the linked entry in every analysisParameters item, using the
            ' index cached under the old name. For example, if position 2 caches 5, renaming that
            ' material to "B" sets entry 5's MaterialName to "B" in each item.
            If e.PropertyDescriptor Is TypeDescriptor.GetProperties(GetType(BilinearMaterial))("NameUI") Then
                For Each aps In analysisParameters
                    Dim iAnP As Integer = analysisParametersIndeces(BindingContext(Me.OtherMaterialsBilinear).Position)
                    aps.AnalysisParams_OtherMaterial(iAnP).MaterialName = otherMaterial.NameUI
                Next
            End If
        End If

        ' GetErrors does nothing without a selection, so leftover error marks are cleared here
        ' when the list becomes empty.
        If Me.OtherMaterialsBilinear.Count = 0 Then
            Me.ErrorProvider1.Clear()
        End If
        Me.GroupBox2.Enabled = Me.OtherMaterialsBilinear.Count > 0 And Not Me.Locked
        Me.Button2.Enabled = Me.OtherMaterialsBilinear.Count > 0 And Not Me.Locked
        Me.Button5.Enabled = Me.OtherMaterialsBilinear.Count > 0 And Not Me.Locked
    End Sub
    Private Sub allMaterialsList_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles allMaterialsList.ListChanged
        ''' If the materials list changes, update the material indices of the figures accordingly

        If e.ListChangedType = ListChangedType.Reset Then
            ' On Reset, each figure's old index is resolved to a name through the snapshot and
            ' then looked up again by name. For example, a figure at 0 in ["Steel","Concrete"]
            ' moves to 1 after sorting to ["Concrete","Steel"].
            For Each fig In Figures
                If fig.MaterialIndexProperty > -1 Then
                    Dim iMat As Integer = allMaterialsList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), OLD_allMaterialsList(fig.MaterialIndexProperty).NameUI)
                    fig.MaterialIndexProperty = iMat
                End If
            Next

        ElseIf e.ListChangedType = ListChangedType.ItemAdded Then
            ' An insert at NewIndex shifts later items up by one. Inserting at 2 moves a figure at
            ' 3 to 4 and leaves a figure at 1 unchanged.
            For Each fig In Figures
                If fig.MaterialIndexProperty >= e.NewIndex Then
                    fig.MaterialIndexProperty += 1
                End If
            Next

        ElseIf e.ListChangedType = ListChangedType.ItemDeleted Then
            ' A delete at NewIndex shifts later items down by one; deleting at 2 moves a figure at
            ' 4 to 3.
            For Each fig In Figures
                If fig.MaterialIndexProperty >= e.NewIndex Then
                    fig.MaterialIndexProperty -= 1
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Keeps the graph and error marks in step with the selection, since selecting an item raises
    ''' no ListChanged.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        If BindingContext(Me.OtherMaterialsBilinear).Position > -1 And BindingContext(Me.OtherMaterialsBilinear).Position <= Me.OtherMaterialsBilinear.Count - 1 Then
            Dim otherMaterial As BilinearMaterial = BindingContext(Me.OtherMaterialsBilinear).Current
            otherMaterial.CreateStressStrainCurve()
            materialToDraw = otherMaterial
            DrawGraph()
            GetErrors()
        End If
    End Sub
    ''' <summary>
    ''' Owner drawing repaints selected items with the normal back colour and black text, so the
    ''' all-materials list shows no selection highlight.
    ''' </summary>
    Private Sub ListBox2_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox2.DrawItem
        ' Draw the background of the ListBox control for each item.
        e.DrawBackground()

        If e.Index <> -1 Then
            ' If the item is selected, paint its background with the list box's back color.
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                Using backBrush As SolidBrush = New SolidBrush(ListBox2.BackColor)
                    e.Graphics.FillRectangle(backBrush, e.Bounds)
                End Using
            End If

            ' Draw the item's string in black.
            Using brush As SolidBrush = New SolidBrush(Color.Black)
                e.Graphics.DrawString(ListBox2.GetItemText(ListBox2.Items(e.Index)), e.Font, brush, e.Bounds)
            End Using
            ' If the ListBox has focus, draw a focus rectangle around the selected item.
            e.DrawFocusRectangle()
        End If
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Add new material
        Dim myOtherMaterial As New BilinearMaterial
        myOtherMaterial.units = Units.Clone
        ' When an item is selected, the new material is a clone of it and replaces the object
        ' created above.
        If OtherMaterialsBilinear.Count > 0 AndAlso Me.BindingContext(Me.OtherMaterialsBilinear).Position > -1 Then
            myOtherMaterial = DirectCast(Me.BindingContext(Me.OtherMaterialsBilinear).Current, BilinearMaterial).Clone
        End If

        ' Assign a new name to the new material
        myOtherMaterial.NameUI = Tools.FindNextAvailableName(materialNames, "Bilinear Material ")

        ' A clone inherits these flags; resetting them keeps the copy deletable.
        myOtherMaterial.AssignedToEntity = False
        myOtherMaterial.IsDefault = False

        ' The analysis entries are appended before the material is added, because Add raises
        ' ItemAdded and the index rebuild must then find an entry with the new name.
        For Each aps In analysisParameters
            Dim anpCurMat As New AnalysisParametersOtherMaterial
            anpCurMat.MaterialName = myOtherMaterial.NameUI
            aps.AnalysisParams_OtherMaterial.Add(anpCurMat)
        Next
        Me.OtherMaterialsBilinear.Add(myOtherMaterial)
        ' This raises allMaterialsList's ItemAdded, which shifts the figure indices at or after
        ' the new position.
        Me.allMaterialsList.Add(myOtherMaterial)
        ' Re-sorts both lists, then the new material is selected by name wherever sorting placed
        ' it.
        UpdateListBoxDataBindings()

        Me.ListBox1.SelectedIndex = OtherMaterialsBilinear.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(BilinearMaterial))("NameUI"), myOtherMaterial.NameUI)


    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' delete material
        If MessageBox.Show("Are you sure, do you want to delete current material?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        ' ListBox1 is bound to OtherMaterialsBilinear, so its index is also a position in that
        ' list and in analysisParametersIndeces.
        Dim iSelected As Integer = ListBox1.SelectedIndex
        If iSelected > -1 Then
            Dim otherMaterial As BilinearMaterial = OtherMaterialsBilinear(iSelected)
            If otherMaterial.IsDefault Then
                MessageBox.Show("Current material property cannot be deleted, since it is a default material!", "Cannot delete material", MessageBoxButtons.OK, MessageBoxIcon.Information)

            ElseIf otherMaterial.AssignedToEntity Then
                MessageBox.Show("Current material property cannot be deleted, since it has been assigned to a part of the section!", "Cannot delete material", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Else
                ' The two lists are sorted independently, so the material is found in
                ' allMaterialsList by name rather than by position.
                Dim iMat As Integer = allMaterialsList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), OtherMaterialsBilinear(iSelected).NameUI)
                If iMat > -1 Then
                    allMaterialsList.RemoveAt(iMat)
                End If

                For Each aps In analysisParameters
                    ' Analysis entries are removed with the cached index before the material
                    ' itself is removed, because that removal rebuilds the index cache.
                    aps.AnalysisParams_OtherMaterial.RemoveAt(analysisParametersIndeces(iSelected))
                Next

                OtherMaterialsBilinear.RemoveAt(iSelected)
                UpdateListBoxDataBindings()

                ' Keeps the same position selected, or the new last item when the last one was
                ' deleted.
                If iSelected < ListBox1.Items.Count Then
                    Me.ListBox1.SelectedIndex = iSelected
                Else
                    Me.ListBox1.SelectedIndex = iSelected - 1
                End If

            End If
        End If
    End Sub
    Private Sub TextBox4_Validating(sender As Object, e As CancelEventArgs) Handles TextBox4.Validating
        ' Cancelling keeps focus in the name box while it carries an error, so the user cannot
        ' leave an empty or duplicate name.
        If Me.ErrorProvider1.GetError(Me.TextBox4).Length > 0 Then
            e.Cancel = True
        End If
    End Sub
    Private Sub TextBox4_Validated(sender As Object, e As EventArgs) Handles TextBox4.Validated
        ' Re-sorts the lists once a valid name is committed.
        UpdateListBoxDataBindings()
    End Sub
    Private Sub ErrorProvider1_Changed(sender As Object, hasErrros As Boolean) Handles ErrorProvider1.Changed
        ' While any field has an error, adding, converting and Button4 stay off, and ListBox1 is
        ' disabled so the selection cannot leave the invalid material.
        Me.Button4.Enabled = Not Me.ErrorProvider1.HasErrors And Not Me.Locked
        Me.Button1.Enabled = Not Me.ErrorProvider1.HasErrors And Not Me.Locked
        Me.Button5.Enabled = Not Me.ErrorProvider1.HasErrors And Not Me.Locked
        Me.ListBox1.Enabled = Not Me.ErrorProvider1.HasErrors
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        If MessageBox.Show("Current material will be converted to general material, continue?", "Confirm conversion to editable custom defined material", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        'Save material to old list and create new of the other materials list
        Dim currentOtherMaterial As BilinearMaterial = Me.BindingContext(Me.OtherMaterialsBilinear).Current
        ' Rebuilds the segments from the current bilinear values before they are copied.
        currentOtherMaterial.CreateStressStrainCurve()

        Dim newOtherMaterial As OtherMaterial = New OtherMaterial
        newOtherMaterial.units = Units
        newOtherMaterial.NameUI = currentOtherMaterial.NameUI
        newOtherMaterial.AllowStrainsOutsideCurve = currentOtherMaterial.AllowStrainsOutsideCurve
        newOtherMaterial.Color = currentOtherMaterial.Color
        newOtherMaterial.Type = currentOtherMaterial.Type
        newOtherMaterial.AssignedToEntity = currentOtherMaterial.AssignedToEntity
        newOtherMaterial.Segments = New BindingList(Of Material_Segment)(currentOtherMaterial.Segments)
        newOtherMaterial.CreateStressStrainCurve()

        Dim iSelected As Integer = ListBox1.SelectedIndex
        ' Replacing at the same index keeps figure indices valid; the resulting ItemChanged is
        ' ignored by allMaterialsList_ListChanged.
        Dim iMat As Integer = Me.allMaterialsList.IndexOf(currentOtherMaterial)
        If iMat > -1 Then
            Me.allMaterialsList(iMat) = newOtherMaterial
        End If
        ' The analysisParameters entries are left in place, still keyed by the same name that the
        ' new general material carries.
        Me.OtherMaterialsBilinear.RemoveAt(iSelected)

        UpdateListBoxDataBindings()
        If iSelected < ListBox1.Items.Count Then
            Me.ListBox1.SelectedIndex = iSelected
        Else
            Me.ListBox1.SelectedIndex = iSelected - 1
        End If

        ' The general list receives the material last, after this list has been updated and
        ' reselected.
        Me.otherMaterialsGeneral.Add(newOtherMaterial)
    End Sub

#End Region

    Private Sub DrawGraph()
        ' The data creator draws materialToDraw on the graph control using the form's units and
        ' view options.
        Dim dataCreator As New MaterialDataCreator(Units) With {.vo = vo}
        dataCreator.otherMaterial(materialToDraw, ZedGraphControl1, False, "", 0, 0)
    End Sub

    Private Function CursorValueEvent(ByVal sender As Object, ByVal pane As GraphPane, ByVal mousePt As Point) As String
        Dim stressValue As Double
        ' With no segments there is no curve to sample and nothing is drawn.
        If materialToDraw.Segments.Count = 0 Then
            Return ""
        End If

        Dim strainValue, yValue As Double
        ' Converts the mouse pixel into axis values; the x value is the strain and the y value is
        ' ignored.
        ZedGraphControl1.GraphPane.ReverseTransform(mousePt, strainValue, yValue)

        ' The first segment whose range contains the strain wins, so a strain on a shared boundary
        ' uses the earlier segment. For a linear segment from (0, 0) to (0.002, 400), a strain of
        ' 0.001 gives a stress of 200.
        For Each segment As Material_Segment In materialToDraw.Segments
            If strainValue >= segment.eStart And strainValue <= segment.eEnd Then
                Select Case segment.Type
                    Case Material_Segment.SegmentType.Constant
                        stressValue = segment.sStart
                    Case Material_Segment.SegmentType.Linear
                        stressValue = segment.sStart + (segment.sEnd - segment.sStart) / (segment.eEnd - segment.eStart) * (strainValue - segment.eStart)
                    Case Material_Segment.SegmentType.Quadratic
                        Dim a, b, c As Double
                        ' Fits a parabola through the segment's three stored points and evaluates
                        ' it at the strain.
                        Geometry.Tools.FitToQuadraticCurve(segment.eStart, segment.sStart, segment.eEnd, segment.sEnd, segment.e3, segment.s3, a, b, c)
                        stressValue = a * strainValue ^ 2 + b * strainValue + c
                    Case Material_Segment.SegmentType.Cubic
                        Dim a, b, c, d As Double
                        Geometry.Tools.FitToCubicCurve(segment.eStart, segment.sStart, segment.eEnd, segment.sEnd, segment.e3, segment.s3, segment.e4, segment.s4, a, b, c, d)
                        stressValue = a * strainValue ^ 3 + b * strainValue ^ 2 + c * strainValue + d
                End Select
                Exit For
            End If
        Next

        ' Removes the previous crosshair on every mouse move.
        ZedGraphControl1.GraphPane.GraphObjList.Clear()
        ' Draws only when the strain lies between the first segment's start and the last segment's
        ' end, so stressValue has been set.
        If strainValue >= materialToDraw.Segments(0).eStart And strainValue <= materialToDraw.Segments(materialToDraw.Segments.Count - 1).eEnd Then
            Dim xMin As Double = ZedGraphControl1.GraphPane.XAxis.Scale.Min
            Dim yMin As Double = ZedGraphControl1.GraphPane.YAxis.Scale.Min

            ' ArrowObj with size 0 draws a plain dashed line from the axis minimum up to the curve
            ' point; the next one runs across to the stress axis.
            Dim verticalLine As LineObj = New ArrowObj(Color.Black, 0, strainValue, yMin, strainValue, stressValue)
            verticalLine.Line.Style = System.Drawing.Drawing2D.DashStyle.Dash
            ZedGraphControl1.GraphPane.GraphObjList.Add(verticalLine)

            Dim horizontalLine As LineObj = New ArrowObj(Color.Black, 0, xMin, stressValue, strainValue, stressValue)
            horizontalLine.Line.Style = System.Drawing.Drawing2D.DashStyle.Dash
            ZedGraphControl1.GraphPane.GraphObjList.Add(horizontalLine)

            ZedGraphControl1.Invalidate()
            ZedGraphControl1.Refresh()
            ' The readout shows the strain, then the stress with its unit.
            Return Number.ConvertToString(strainValue) & ", " & Number.ConvertToString(stressValue) & " " & Units.Stress_string
        Else
            ' Redraws so the cleared crosshair disappears when the cursor is outside the curve.
            ZedGraphControl1.Refresh()
            Return ""
        End If
    End Function

    Private Sub FormatDoubleValue(ByVal sender As Object, ByVal cevent As ConvertEventArgs)
        ' Only the display direction is formatted; parsing typed text is left to the default
        ' binding conversion.
        If cevent.DesiredType Is GetType(String) Then
            cevent.Value = Number.ConvertToString(CDbl(cevent.Value))
        End If
    End Sub

    Private Sub UpdateListBoxDataBindings()
        Dim currentName As String = ""
        ' The current name is remembered so the same material can be reselected after sorting
        ' changes its position.
        If BindingContext(Me.OtherMaterialsBilinear).Position > -1 Then
            currentName = CType(BindingContext(Me.OtherMaterialsBilinear).Current, OtherMaterial).NameUI
        End If

        OtherMaterialsBilinear.Sort(TypeDescriptor.GetProperties(GetType(BilinearMaterial))("NameUI"), ListSortDirection.Ascending)
        ' Clearing DataSource first forces the list box to rebind to the new order.
        ListBox1.DataSource = Nothing
        ListBox1.DisplayMember = "NameUI"
        ListBox1.DataSource = OtherMaterialsBilinear
        ListBox1.SelectedIndex = OtherMaterialsBilinear.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(OtherMaterial))("NameUI"), currentName)

        ' The snapshot must be taken before sorting so that Reset handling sees the old order.
        OLD_allMaterialsList = New List(Of MaterialBaseClass)(allMaterialsList)
        allMaterialsList.Sort(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), ListSortDirection.Ascending)
        ListBox2.DataSource = Nothing
        ListBox2.DisplayMember = "NameUI"
        ListBox2.DataSource = allMaterialsList
    End Sub

    Private Sub GetErrors()
        ' The rules read the text boxes rather than the material, so they check exactly what the
        ' user typed. Clearing first leaves only the current problems marked.
        If BindingContext(Me.OtherMaterialsBilinear).Position <> -1 Then
            Me.ErrorProvider1.Clear()

            If TextBox4.Text = "" Then
                Me.ErrorProvider1.SetError(TextBox4, "A material name should be specified.")
            ElseIf materialNames().FindAll(Function(otherName) otherName = TextBox4.Text).Count > 1 Then
                Me.ErrorProvider1.SetError(TextBox4, "A material with the same name has already been defined.")
            End If

            Dim material As BilinearMaterial = CType(BindingContext(Me.OtherMaterialsBilinear).Current, BilinearMaterial)

            If material.canTakeTension Then
                If IsNumeric(TextBox1.Text) AndAlso CDbl(TextBox1.Text) < 0 Then
                    Me.ErrorProvider1.SetError(TextBox1, "Elasticity modulus should be positive.")
                End If
                If IsNumeric(TextBox7.Text) AndAlso CDbl(TextBox7.Text) < 0 Then
                    Me.ErrorProvider1.SetError(TextBox7, "Strain should be positive.")
                End If
                If IsNumeric(TextBox2.Text) AndAlso CDbl(TextBox2.Text) < 0 Then
                    Me.ErrorProvider1.SetError(TextBox2, "Strain should be positive.")
                End If
                If IsNumeric(TextBox2.Text) And IsNumeric(TextBox7.Text) AndAlso CDbl(TextBox2.Text) < CDbl(TextBox7.Text) Then
                    Me.ErrorProvider1.SetError(TextBox7, "emax should be greater than ey pos.")
                    Me.ErrorProvider1.SetError(TextBox2, "emax should be greater than ey pos.")
                End If
                ' The maximum and minimum strain are also compared in the tension branch, so the
                ' error appears on the tension field too.
                If IsNumeric(TextBox2.Text) AndAlso IsNumeric(TextBox10.Text) AndAlso CDbl(TextBox2.Text) = CDbl(TextBox10.Text) Then
                    Me.ErrorProvider1.SetError(TextBox2, "Minimum and maximum strains cannot be equal.")
                End If
                If IsNumeric(TextBox2.Text) AndAlso CDbl(TextBox2.Text) > 1 Then
                    Me.ErrorProvider1.SetError(TextBox2, "Maximum strain cannot be greater than 1.0.")
                End If
            End If

            ' Compression rules apply only to an asymmetric material that can take compression,
            ' matching the fields that CheckBox1 and CheckBox3 leave enabled.
            If Not material.isSymmetric And material.canTakeCompression Then
                If IsNumeric(TextBox11.Text) AndAlso CDbl(TextBox11.Text) < 0 Then
                    Me.ErrorProvider1.SetError(TextBox11, "Elasticity modulus should be positive.")
                End If
                If IsNumeric(TextBox8.Text) AndAlso CDbl(TextBox8.Text) > 0 Then
                    Me.ErrorProvider1.SetError(TextBox8, "Strain should be negative.")
                End If
                If IsNumeric(TextBox10.Text) AndAlso CDbl(TextBox10.Text) > 0 Then
                    Me.ErrorProvider1.SetError(TextBox10, "Strain should be negative.")
                End If
                If IsNumeric(TextBox10.Text) And IsNumeric(TextBox8.Text) AndAlso CDbl(TextBox10.Text) > CDbl(TextBox8.Text) Then
                    Me.ErrorProvider1.SetError(TextBox8, "emin should be less than ey neg.")
                    Me.ErrorProvider1.SetError(TextBox10, "emin should be less than ey neg.")
                End If
                If IsNumeric(TextBox2.Text) AndAlso IsNumeric(TextBox10.Text) AndAlso CDbl(TextBox2.Text) = CDbl(TextBox10.Text) Then
                    Me.ErrorProvider1.SetError(TextBox10, "Minimum and maximum strains cannot be equal.")
                End If
                If IsNumeric(TextBox10.Text) AndAlso CDbl(TextBox10.Text) < -1 Then
                    Me.ErrorProvider1.SetError(TextBox10, "Minimum strain cannot be less than -1.0.")
                End If
            End If

            ' At least one side must carry load; both check boxes are marked so the error shows
            ' next to each.
            If Not (CheckBox2.Checked Or CheckBox3.Checked) Then
                Me.ErrorProvider1.SetError(CheckBox2, "Material should be able to resist tension or compression stresses.")
                Me.ErrorProvider1.SetError(CheckBox3, "Material should be able to resist tension or compression stresses.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects the names of every material, bilinear or not, for naming and duplicate checks.
    ''' </summary>
    Private Function materialNames() As List(Of String)
        Dim names As New List(Of String)
        For Each material As MaterialBaseClass In allMaterialsList
            names.Add(material.NameUI)
        Next
        Return names
    End Function

    ''' <summary>
    ''' Only the first analysisParameters item is searched. The index found is used for every item,
    ''' which relies on all items listing their entries in the same order.
    ''' </summary>
    Private Sub FindAnalysisParametersIndeces()
        analysisParametersIndeces = New List(Of Integer)
        For Each material As BilinearMaterial In OtherMaterialsBilinear
            Dim iAnP As Integer = -1
            If analysisParameters.Count > 0 Then
                Dim matName As String = material.NameUI
                iAnP = analysisParameters(0).AnalysisParams_OtherMaterial.FindIndex(Function(anp) anp.MaterialName = matName)
            End If
            analysisParametersIndeces.Add(iAnP)
        Next
    End Sub

    Private Sub OtherMaterialBilinearForm_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked
        HelpRequest()
        ' Cancelling stops the default context-help cursor mode after the help page opens.
        e.Cancel = True
    End Sub

    Private Sub OtherMaterialBilinearForm_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        HelpRequest()
    End Sub

    Private Sub HelpRequest()
        ' Opens the help file next to the executable at this form's topic page.
        Help.ShowHelp(Me, Application.StartupPath & "\CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "bilinearmaterialsform.htm")
    End Sub

End Class
