' Editing dialog for linear materials, whose controls are data-bound to the current item of
' OtherMaterialsLinear. The handler for that list's ListChanged event rebuilds the current
' material's stress–strain curve, redraws it and revalidates it. It also keeps two related stores
' in step: allMaterialsList, whose positions the Figures refer to through MaterialIndexProperty,
' and the per-material entries in each AnalysisParameters set, which are found by name through
' analysisParametersIndeces. The add, delete and convert buttons change these lists in a fixed
' order, and UpdateListBoxDataBindings then re-sorts and rebinds both list boxes. The graph shows
' the selected curve and, as the cursor moves, dashed guides to the stress read off that curve.
Imports Parameters
Imports GeneralTools
Imports System.ComponentModel

Public Class OtherMaterialLinearForm
    Public matNameToShow As String = "" 'The material that is first selected
    ''' <summary>
    ''' When True, Load disables the editing group and Button1, Button2, Button4 and Button5. Every
    ''' later rule that enables these controls also requires Not Locked, so they stay off.
    ''' </summary>
    Public Locked As Boolean = False

    ''' <summary>
    ''' Units given to a new material when none is selected and to converted general materials; its
    ''' strings label the modulus fields and the cursor readout.
    ''' </summary>
    Public Units As Units
    ''' <summary>
    ''' A list containing only linear materials
    ''' </summary>
    Public WithEvents OtherMaterialsLinear As SortableBindingList(Of LinearMaterial)
    ''' <summary>
    ''' Every material of the section, not only linear ones. Figures store positions in this list,
    ''' so allMaterialsList_ListChanged shifts or remaps those positions whenever the list changes
    ''' shape.
    ''' </summary>
    Public WithEvents allMaterialsList As SortableBindingList(Of MaterialBaseClass)

    ''' <summary>
    ''' Receives the general material that Button5 builds from the current linear one.
    ''' </summary>
    Public otherMaterialsGeneral As SortableBindingList(Of OtherMaterial)
    ''' <summary>
    ''' Each set holds one AnalysisParams_OtherMaterial entry per material, matched by MaterialName.
    ''' Adding, renaming and deleting a material here updates the matching entry in every set.
    ''' </summary>
    Public analysisParameters As SortableBindingList(Of AnalysisParameters)
    ''' <summary>
    ''' Material whose curve DrawGraph plots and CursorValueEvent reads; it is set to the current
    ''' linear material whenever one is selected or edited.
    ''' </summary>
    Dim materialToDraw As New OtherMaterial
    ''' <summary>
    ''' Position i holds the index, in the first analysis-parameter set, of the entry named like
    ''' OtherMaterialsLinear(i), or -1 if there is none. The same index is then used for every set.
    ''' </summary>
    Dim analysisParametersIndeces As List(Of Integer)
    ''' <summary>
    ''' Shapes of the section. Their MaterialIndexProperty points into allMaterialsList, and values
    ''' below 0 are left alone on Reset.
    ''' </summary>
    Public Figures As List(Of GeometricEntities.IFigure)
    ''' <summary>
    ''' Copy of allMaterialsList taken just before it is sorted, so that old figure positions can be
    ''' turned back into material names.
    ''' </summary>
    Dim OLD_allMaterialsList As List(Of MaterialBaseClass)
    ''' <summary>
    ''' View options passed to the graph builder in DrawGraph.
    ''' </summary>
    Public vo As Section.UserViewOptions
    ''' <summary>
    ''' Closing the window without any button having set a result, for example from the title bar,
    ''' is reported to the caller as Cancel.
    ''' </summary>
    Private Sub OtherMaterialLinearForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.None Then Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub OtherMaterialLinearForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Locked Then
            GroupBox2.Enabled = False
            Button1.Enabled = False
            Button2.Enabled = False
            Button5.Enabled = False
            Button4.Enabled = False
        End If
        ' Owner-drawn so that ListBox2_DrawItem can paint the rows itself.
        Me.ListBox2.DrawMode = DrawMode.OwnerDrawFixed
        ' Sorts and binds both lists before the field bindings are created, so the editors attach
        ' to a list that is already in its final order.
        UpdateListBoxDataBindings()
        NotesTextBox.DataBindings.Clear()
        ' All editors bind to the same list through the form's BindingContext, so they share one
        ' current position with ListBox1. OnPropertyChanged writes each change straight back to
        ' the material.
        NotesTextBox.DataBindings.Add(New Binding("Text", OtherMaterialsLinear, "Notes", True, DataSourceUpdateMode.OnPropertyChanged))

        Me.TextBox4.DataBindings.Clear()
        Me.TextBox4.DataBindings.Add(New Binding("Text", OtherMaterialsLinear, "NameUI", True, DataSourceUpdateMode.OnPropertyChanged))

        Me.Label7.DataBindings.Clear()
        Me.Label7.DataBindings.Add("BackColor", OtherMaterialsLinear, "Color", True, DataSourceUpdateMode.OnPropertyChanged)

        Me.CheckBox1.DataBindings.Add(New Binding("Checked", OtherMaterialsLinear, "isSymmetric", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox2.DataBindings.Add(New Binding("Checked", OtherMaterialsLinear, "canTakeTension", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox3.DataBindings.Add(New Binding("Checked", OtherMaterialsLinear, "canTakeCompression", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox4.DataBindings.Add(New Binding("Checked", OtherMaterialsLinear, "AllowStrainsOutsideCurve", True, DataSourceUpdateMode.OnPropertyChanged))

        ' The numeric fields add FormatDoubleValue so that values are displayed through
        ' NumberFormatter; parsing back uses the default conversion.
        Dim eposBinding As New Binding("Text", OtherMaterialsLinear, "E_pos", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler eposBinding.Format, AddressOf FormatDoubleValue
        TextBox1.DataBindings.Clear()
        TextBox1.DataBindings.Add(eposBinding)

        Dim emaxBinding As New Binding("Text", OtherMaterialsLinear, "emax", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler emaxBinding.Format, AddressOf FormatDoubleValue
        TextBox2.DataBindings.Clear()
        TextBox2.DataBindings.Add(emaxBinding)

        Dim eNegBinding As New Binding("Text", OtherMaterialsLinear, "E_neg", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler eNegBinding.Format, AddressOf FormatDoubleValue
        TextBox5.DataBindings.Clear()
        TextBox5.DataBindings.Add(eNegBinding)

        Dim eminBinding As New Binding("Text", OtherMaterialsLinear, "emin", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler eminBinding.Format, AddressOf FormatDoubleValue
        TextBox3.DataBindings.Clear()
        TextBox3.DataBindings.Add(eminBinding)

        ' Validates the initially current material before the user touches anything.
        GetErrors()

        Me.Label10.Text = Units.ElastisityModulus_string
        Me.Label11.Text = Units.ElastisityModulus_string

        Tools.CenterButtonsOnControl(Me, Me.Button4, Me.Button3)

        If matNameToShow <> "" Then
            ' Preselects the requested material by its name; otherwise the first item is selected,
            ' if there is one.
            ListBox1.SelectedIndex = OtherMaterialsLinear.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), matNameToShow)
        Else
            If ListBox1.Items.Count > 0 Then ListBox1.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The chosen colour reaches the material through the BackColor binding to Color.
    ''' </summary>
    Private Sub Label7_Click(sender As Object, e As EventArgs) Handles Label7.Click
        If Me.ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Label7.BackColor = Me.ColorDialog1.Color
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ' Compression fields are enabled only when the material is not symmetric and compression
        ' is allowed, the same rule CheckBox3_CheckedChanged applies. Symmetric also disables both
        ' capability boxes.
        Me.TextBox5.Enabled = Not Me.CheckBox1.Checked And Me.CheckBox3.Checked
        Me.TextBox3.Enabled = Not Me.CheckBox1.Checked And Me.CheckBox3.Checked
        Me.CheckBox2.Enabled = Not Me.CheckBox1.Checked
        Me.CheckBox3.Enabled = Not Me.CheckBox1.Checked
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        ' The fields bound to E_pos and emax are editable only while tension is allowed.
        Me.TextBox1.Enabled = Me.CheckBox2.Checked
        Me.TextBox2.Enabled = Me.CheckBox2.Checked
    End Sub

    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        Me.TextBox5.Enabled = Me.CheckBox3.Checked And Not Me.CheckBox1.Checked
        Me.TextBox3.Enabled = Me.CheckBox3.Checked And Not Me.CheckBox1.Checked
    End Sub

    Private Sub OtherMaterialsLinear_ListChanged(sender As Object, e As ListChangedEventArgs) Handles OtherMaterialsLinear.ListChanged
        ' Adds, removes, moves and resets can change positions, so the name-to-entry map is
        ' rebuilt. Plain property edits keep positions and skip the rebuild.
        If e.ListChangedType <> ListChangedType.ItemChanged Then
            FindAnalysisParametersIndeces()
        End If

        ' Guards against an empty list or a position outside it before the current item is read.
        If BindingContext(OtherMaterialsLinear).Position > -1 And BindingContext(OtherMaterialsLinear).Position <= OtherMaterialsLinear.Count - 1 Then
            Dim linMat As LinearMaterial = CType(BindingContext(OtherMaterialsLinear).Current, LinearMaterial)
            ' Any change rebuilds the current material's curve, then redraws and revalidates it.
            linMat.CreateStressStrainCurve()
            materialToDraw = linMat
            DrawGraph()

            GetErrors()

            ' Only a NameUI change renames the analysis entries. They are found through the mapped
            ' index, so they keep matching this material by name.
            If e.PropertyDescriptor Is TypeDescriptor.GetProperties(GetType(LinearMaterial))("NameUI") Then
                For Each anP In analysisParameters
                    Dim index As Integer = analysisParametersIndeces(BindingContext(OtherMaterialsLinear).Position)
                    anP.AnalysisParams_OtherMaterial(index).MaterialName = linMat.NameUI
                Next
            End If
        End If
        ' With no materials left there is nothing to validate, so stale error marks are removed.
        If OtherMaterialsLinear.Count = 0 Then
            ErrorProvider1.Clear()
        End If
        ' Editing and deleting need a material; conversion also needs it to be free of errors.
        GroupBox2.Enabled = OtherMaterialsLinear.Count > 0 And Not Locked
        Button2.Enabled = OtherMaterialsLinear.Count > 0 And Not Locked
        Button5.Enabled = OtherMaterialsLinear.Count > 0 And Not Locked And Not ErrorProvider1.HasErrors
    End Sub

    ''' <summary>
    ''' Keeps each figure's MaterialIndexProperty pointing at the same material after
    ''' allMaterialsList changes.
    ''' </summary>
    Private Sub allMaterialsList_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles allMaterialsList.ListChanged
        If e.ListChangedType = System.ComponentModel.ListChangedType.Reset Then
            ' On Reset, each figure's old position is looked up by name in the pre-sort copy, and
            ' the figure gets that name's new position. Example: old list [B, A] sorted to [A, B];
            ' a figure at 0 (B) becomes 1.
            For Each fig In Figures
                If fig.MaterialIndexProperty > -1 Then
                    Dim newIndex As Integer = allMaterialsList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), OLD_allMaterialsList(fig.MaterialIndexProperty).NameUI)
                    fig.MaterialIndexProperty = newIndex
                End If
            Next
            Exit Sub
        ElseIf e.ListChangedType = System.ComponentModel.ListChangedType.ItemAdded Then
            Dim cntr As Integer = 0
            For Each fig In Figures
                ' Insertion at NewIndex pushes later positions up by one. Button1 appends, so
                ' NewIndex equals the old count and no figure moves.
                If fig.MaterialIndexProperty >= e.NewIndex Then fig.MaterialIndexProperty += 1
                cntr += 1
            Next
        ElseIf e.ListChangedType = System.ComponentModel.ListChangedType.ItemDeleted Then
            Dim cntr As Integer = 0
            For Each fig In Figures
                ' Removal at NewIndex pulls every position at or after it down by one.
                If fig.MaterialIndexProperty >= e.NewIndex Then fig.MaterialIndexProperty -= 1
                cntr += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Selecting another material rebuilds, draws and validates its curve.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        If BindingContext(OtherMaterialsLinear).Position > -1 And BindingContext(OtherMaterialsLinear).Position <= OtherMaterialsLinear.Count - 1 Then
            Dim linMat As LinearMaterial = CType(BindingContext(OtherMaterialsLinear).Current, LinearMaterial)
            linMat.CreateStressStrainCurve()
            materialToDraw = linMat
            DrawGraph()
            GetErrors()
        End If
    End Sub

    Private Sub ListBox2_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox2.DrawItem
        e.DrawBackground()
        If e.Index <> -1 Then
            ' Selected rows are repainted with the normal background and black text, so ListBox2
            ' lists all materials without a selection highlight.
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                Using backBrush As New SolidBrush(ListBox2.BackColor)
                    e.Graphics.FillRectangle(backBrush, e.Bounds)
                End Using
            End If

            Using brush = New SolidBrush(Color.Black)
                e.Graphics.DrawString(ListBox2.GetItemText(ListBox2.Items(e.Index)), e.Font, brush, e.Bounds)
            End Using

            e.DrawFocusRectangle()
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'Adds a new material to the list, copied from the current one if there is a selection
        Dim ap As New LinearMaterial()
        ' When a material is selected, ap is replaced by its Clone, so the Units set here apply
        ' only when there is no current material.
        ap.units = Units.Clone
        If OtherMaterialsLinear.Count > 0 Then
            If BindingContext(OtherMaterialsLinear).Position > -1 Then ap = CType(BindingContext(OtherMaterialsLinear).Current, LinearMaterial).Clone
        End If
        ' The name is taken from all materials, not only linear ones. The flags are cleared so
        ' that Button2 allows the copy to be deleted.
        ap.NameUI = Tools.FindNextAvailableName(materialNames, "Linear Material ")
        ap.AssignedToEntity = False
        ap.IsDefault = False

        ' Entries are added before the material joins OtherMaterialsLinear, because that Add
        ' raises ListChanged and FindAnalysisParametersIndeces must already find the new name.
        For Each anP As AnalysisParameters In analysisParameters
            Dim indexInAnaParam As Integer = anP.AnalysisParams_OtherMaterial.FindIndex(Function(otherAnP) otherAnP.MaterialName = ap.NameUI)
            Dim mat As New AnalysisParametersOtherMaterial
            mat.MaterialName = ap.NameUI
            anP.AnalysisParams_OtherMaterial.Add(mat)

        Next
        OtherMaterialsLinear.Add(ap)
        ' Appending here runs allMaterialsList_ListChanged; the rebind then sorts both lists, and
        ' the new item is selected by name.
        allMaterialsList.Add(ap)
        UpdateListBoxDataBindings()
        ListBox1.SelectedIndex = OtherMaterialsLinear.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(LinearMaterial))("NameUI"), ap.NameUI)
    End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        'Deletes current material
        If MessageBox.Show("Are you sure, do you want to delete current material?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub
        ' ListBox1 is bound to OtherMaterialsLinear, so its index addresses the same item in that
        ' list.
        Dim selind As Integer = ListBox1.SelectedIndex
        If selind > -1 Then
            Dim mat As LinearMaterial = OtherMaterialsLinear(selind)
            'καταρχήν ελέγχουμε αν μπορεί να διαγραφεί ΄ένα υλικό, αν είναι default ή έχει ανατεθεί κάπου
            If mat.IsDefault Then
                MessageBox.Show("Current material property cannot be deleted, since it is a default material!", "Cannot delete material", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            ElseIf mat.AssignedToEntity Then
                MessageBox.Show("Current material property cannot be deleted, since it has been assigned to a part of the section!", "Cannot delete material", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                'πρώτα μπορεί να διαγραφεί
                Dim index As Integer = allMaterialsList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), OtherMaterialsLinear(selind).NameUI)
                If index > -1 Then allMaterialsList.RemoveAt(index)

                ' Analysis entries are removed before OtherMaterialsLinear.RemoveAt, because that
                ' removal rebuilds analysisParametersIndeces and selind would then map to the next
                ' material's entry.
                For Each anP As AnalysisParameters In analysisParameters
                    Dim index1 As Integer = analysisParametersIndeces(selind)
                    anP.AnalysisParams_OtherMaterial.RemoveAt(index1)
                Next
                OtherMaterialsLinear.RemoveAt(selind)
                UpdateListBoxDataBindings()
                ' Keeps the same row, or moves to the previous one when the last row was removed;
                ' if the list becomes empty this sets -1.
                If selind < ListBox1.Items.Count Then
                    ListBox1.SelectedIndex = selind
                Else
                    ListBox1.SelectedIndex = selind - 1
                End If
            End If
            mat = Nothing
        End If
    End Sub

    Private Sub TextBox4_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox4.Validating
        ' A name error keeps focus in the name box until it is corrected.
        If ErrorProvider1.GetError(TextBox4).Length > 0 Then e.Cancel = True
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox4.Validated
        ' After a valid rename, re-sorts so that the list shows the new name in order.
        UpdateListBoxDataBindings()
    End Sub

    Private Sub ErrorProvider1_Changed(ByVal sender As Object, ByVal hasErrros As Boolean) Handles ErrorProvider1.Changed
        ' While any error is shown, adding, converting and Button4 are disabled and ListBox1 is
        ' locked, so the user cannot leave an invalid material.
        Button4.Enabled = Not ErrorProvider1.HasErrors And Not Locked
        Button1.Enabled = Not ErrorProvider1.HasErrors And Not Locked
        Button5.Enabled = Not ErrorProvider1.HasErrors And Not Locked
        ListBox1.Enabled = Not ErrorProvider1.HasErrors
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        If MessageBox.Show("Current material will be converted to general material, continue?", "Confirm conversion to editable custom defined material", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub
        Dim mat As LinearMaterial = CType(BindingContext(OtherMaterialsLinear).Current, LinearMaterial)
        mat.CreateStressStrainCurve()

        ' The general material takes the linear one's name, colour, type, flags and the segments
        ' of its curve, which was just rebuilt.
        Dim mat1 As New OtherMaterial
        mat1.units = Units
        mat1.NameUI = mat.NameUI
        mat1.AllowStrainsOutsideCurve = mat.AllowStrainsOutsideCurve
        mat1.Color = mat.Color
        mat1.Type = mat.Type
        mat1.AssignedToEntity = mat.AssignedToEntity
        mat1.Segments = New BindingList(Of Material_Segment)(mat.Segments)

        mat1.CreateStressStrainCurve()
        Dim selind As Integer = Me.ListBox1.SelectedIndex
        ' The material leaves the linear list and is replaced by the general one in allMaterialsList.
        Dim allIndex As Integer = allMaterialsList.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), mat.NameUI)
        ' Replacing in place keeps the same index, so figures that refer to it stay valid. The
        ' analysis entries are kept and still match by the unchanged name.
        If allIndex > -1 Then allMaterialsList(allIndex) = mat1
        OtherMaterialsLinear.RemoveAt(selind)
        UpdateListBoxDataBindings()
        If selind < ListBox1.Items.Count Then
            ListBox1.SelectedIndex = selind
        Else
            ListBox1.SelectedIndex = selind - 1
        End If

        otherMaterialsGeneral.Add(mat1)

    End Sub
#Region "Methods"
#Region "Public methods"
    Public Sub New()
        InitializeComponent()
        ' Hooks the graph's cursor callback, so moving over the plot calls CursorValueEvent, whose
        ' return value is the readout text.
        AddHandler ZedGraphControl1.CursorValueEvent, AddressOf CursorValueEvent
    End Sub
#End Region

#Region "Private methods"
    Private Sub DrawGraph()
        ' Plots materialToDraw in the form's units with the user's view options; callers must set
        ' materialToDraw first.
        Dim dv As New UIDataCreator.MaterialDataCreator(Units)
        dv.vo = vo
        dv.otherMaterial(materialToDraw, ZedGraphControl1, False, "", 0, 0)
    End Sub

    ''' <summary>
    ''' Reads the stress at the cursor's strain from the drawn curve and draws dashed guide lines to
    ''' that point on the curve.
    ''' </summary>
    Private Function CursorValueEvent(ByVal sender As Object, ByVal pane As ZedGraph.GraphPane, ByVal mousePt As System.Drawing.Point) As String
        'Function that handles vertical cursor movement
        If materialToDraw.Segments.Count = 0 Then Return ""

        Dim s As Double

        'Find strain value:
        Dim ep, yLoc As Double
        ' Turns the mouse pixel into axis values; only the X value, the strain ep, picks the point
        ' on the curve.
        ZedGraphControl1.GraphPane.ReverseTransform(mousePt, ep, yLoc)
        Dim secondP As New ZedGraph.Location(ep, yLoc, ZedGraph.CoordType.AxisXYScale)

        secondP.Transform(ZedGraphControl1.GraphPane)

        'find which material segment
        For Each seg As Material_Segment In materialToDraw.Segments
            ' A boundary strain belongs to the first segment that contains it, since the loop
            ' stops at the first match.
            If ep >= seg.eStart And ep <= seg.eEnd Then
                Select Case seg.Type
                    Case Material_Segment.SegmentType.Constant
                        s = seg.sStart
                    Case Material_Segment.SegmentType.Linear
                        ' Linear interpolation. Example: eStart 0, eEnd 0.002, sStart 0, sEnd 400
                        ' and ep 0.001 give s = 400 / 0.002 × 0.001 = 200.
                        s = seg.sStart + (seg.sEnd - seg.sStart) / (seg.eEnd - seg.eStart) * (ep - seg.eStart)
                    Case Material_Segment.SegmentType.Quadratic
                        Dim a, b, c As Double

                        ' A parabolic segment is fitted through its start, end and third point; a
                        ' cubic segment is fitted through four points.
                        Geometry.Tools.FitToQuadraticCurve(seg.eStart, seg.sStart, seg.eEnd, seg.sEnd, seg.e3, seg.s3, a, b, c)
                        s = a * ep ^ 2 + b * ep + c
                    Case Material_Segment.SegmentType.Cubic
                        Dim a, b, c, d As Double
                        Geometry.Tools.FitToCubicCurve(seg.eStart, seg.sStart, seg.eEnd, seg.sEnd, seg.e3, seg.s3, seg.e4, seg.s4, a, b, c, d)
                        s = a * ep ^ 3 + b * ep ^ 2 + c * ep + d
                End Select

                Dim point As New ZedGraph.Location(ep, yLoc, ZedGraph.CoordType.AxisXYScale)
                Dim result As New ZedGraph.Location(ep, s, ZedGraph.CoordType.AxisXYScale)
                'get the points in pixels, to place lines in pixels
                Dim p1 As System.Drawing.PointF = point.Transform(ZedGraphControl1.GraphPane)
                Dim p11 As System.Drawing.PointF = result.Transform(ZedGraphControl1.GraphPane)
                Dim diststress As Double = Math.Abs(CDbl(p11.Y - p1.Y))
                Exit For 'once found, no need to go through the rest of the segments
            End If
        Next

        ' create lines from the current curve point to the indicator using ArrowObj, 
        ' which requires a coordinate pair for the tail, and a second coordinate pair
        ' for the head.
        ZedGraphControl1.GraphPane.GraphObjList.Clear()
        ' The first segment's start and the last segment's end bound the curve. Outside them no
        ' guides are drawn and the readout is empty. If ep falls in the range but in no segment, s
        ' keeps its initial 0.
        If ep >= materialToDraw.Segments(0).eStart And ep <= materialToDraw.Segments(materialToDraw.Segments.Count - 1).eEnd Then
            Dim xVal As Double = ZedGraphControl1.GraphPane.XAxis.Scale.Min
            Dim yVal As Double = ZedGraphControl1.GraphPane.YAxis.Scale.Min
            ' Draw a line from the point up to the Y baseline
            Dim A As ZedGraph.LineObj = New ZedGraph.ArrowObj(Color.Black, 0.0F, ep, yVal, ep, s)
            ' make the line a dashed line
            A.Line.Style = Drawing2D.DashStyle.Dash
            ZedGraphControl1.GraphPane.GraphObjList.Add(A)
            ' B runs horizontally from the left end of the X scale to (ep, s), pairing with the
            ' vertical line A.
            Dim B As ZedGraph.LineObj = New ZedGraph.ArrowObj(Color.Black, 0.0F, xVal, s, ep, s)
            ' make the line a dashed line
            B.Line.Style = Drawing2D.DashStyle.Dash
            ZedGraphControl1.GraphPane.GraphObjList.Add(B)

            ZedGraphControl1.Invalidate()
            ZedGraphControl1.Refresh()
            ' The readout shows strain, stress and the stress unit, formatted like the text boxes.
            Return NumberFormatter.Number.ConvertToString(ep) + ", " + NumberFormatter.Number.ConvertToString(s) + " " + Units.Stress_string
        End If
        ZedGraphControl1.Refresh()
        Return ""
    End Function

    Private Sub FormatDoubleValue(ByVal sender As Object, ByVal cevent As ConvertEventArgs)
        ' Only the display direction is formatted; other requested types pass through unchanged.
        If cevent.DesiredType Is GetType(String) Then 'Tests that a conversion to a string (required for display) is being requested. 
            cevent.Value = NumberFormatter.Number.ConvertToString(CDbl(cevent.Value))
        End If
    End Sub

    Private Sub UpdateListBoxDataBindings()
        ' Remembers the selected name, since sorting and rebinding move the selection.
        Dim selectedLM As String = ""
        If BindingContext(OtherMaterialsLinear).Position > -1 Then selectedLM = CType(BindingContext(OtherMaterialsLinear).Current, OtherMaterial).NameUI
        OtherMaterialsLinear.Sort(TypeDescriptor.GetProperties(GetType(LinearMaterial))("NameUI"), ListSortDirection.Ascending)
        ' Clearing DataSource before setting DisplayMember and DataSource again makes the list box
        ' reread the sorted list.
        ListBox1.DataSource = Nothing
        ListBox1.DisplayMember = "NameUI"
        ListBox1.DataSource = OtherMaterialsLinear
        ListBox1.SelectedIndex = OtherMaterialsLinear.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(OtherMaterial))("NameUI"), selectedLM)

        ' Snapshot taken before sorting; allMaterialsList_ListChanged uses it on Reset to map the
        ' figures' old positions to names.
        OLD_allMaterialsList = New List(Of MaterialBaseClass)(allMaterialsList)
        allMaterialsList.Sort(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), ListSortDirection.Ascending)
        ListBox2.DataSource = Nothing
        ListBox2.DisplayMember = "NameUI"
        ListBox2.DataSource = allMaterialsList
    End Sub

    Private Sub GetErrors()
        ' With nothing selected there is nothing to check, and existing marks are left as they
        ' are.
        If BindingContext(OtherMaterialsLinear).Position = -1 Then Exit Sub
        ' Each call starts clean and sets again every error that still applies.
        ErrorProvider1.Clear()

        If TextBox4.Text = "" Then
            ErrorProvider1.SetError(TextBox4, "A material name should be specified.")
        ElseIf materialNames.FindAll(Function(otherName As String) otherName = TextBox4.Text).Count > 1 Then
            ErrorProvider1.SetError(TextBox4, "A material with the same name has already been defined.")
        End If
        'ep must be positive
        Dim mat As LinearMaterial = CType(BindingContext(OtherMaterialsLinear).Current, LinearMaterial)
        If mat.canTakeTension Then
            ' Values are read from the displayed text. IsNumeric skips fields that do not parse,
            ' so those get no range error.
            If IsNumeric(TextBox1.Text) AndAlso CDbl(TextBox1.Text) < 0 Then
                ErrorProvider1.SetError(TextBox1, "Elasticity modulus should be positive.")
            End If
            'ep1 must be positive
            If IsNumeric(TextBox2.Text) AndAlso CDbl(TextBox2.Text) < 0 Then
                ErrorProvider1.SetError(TextBox2, "Strain should be positive.")
            End If
            'ep and ep1 must not be equal
            If IsNumeric(TextBox2.Text) AndAlso IsNumeric(TextBox3.Text) AndAlso CDbl(TextBox2.Text) = CDbl(TextBox3.Text) Then
                ErrorProvider1.SetError(TextBox2, "Minimum and maximum strains cannot be equal.")
            End If
            If IsNumeric(TextBox2.Text) AndAlso CDbl(TextBox2.Text) > 1 Then
                ErrorProvider1.SetError(TextBox2, "Maximum strain cannot be greater than 1.0.")
            End If
        End If

        ' Compression limits are checked only when those fields are editable, matching the enable
        ' rule in the check box handlers.
        If Not mat.isSymmetric And mat.canTakeCompression Then
            'ep2 must be positive
            If IsNumeric(TextBox5.Text) AndAlso CDbl(TextBox5.Text) < 0 Then
                ErrorProvider1.SetError(TextBox5, "Elasticity modulus should be positive.")
            End If
            'ep3 must be negative
            If IsNumeric(TextBox3.Text) AndAlso CDbl(TextBox3.Text) > 0 Then
                ErrorProvider1.SetError(TextBox3, "Minimum strain should be negative.")
            End If
            If IsNumeric(TextBox2.Text) AndAlso IsNumeric(TextBox3.Text) AndAlso CDbl(TextBox2.Text) = CDbl(TextBox3.Text) Then
                ErrorProvider1.SetError(TextBox3, "Minimum and maximum strains cannot be equal.")
            End If
            If IsNumeric(TextBox3.Text) AndAlso CDbl(TextBox3.Text) < -1 Then
                ErrorProvider1.SetError(TextBox3, "Minimum strain cannot be less than -1.0.")
            End If
        End If
        'check can take tension or compression
        If Not (CheckBox2.Checked Or CheckBox3.Checked) Then
            ErrorProvider1.SetError(CheckBox2, "Material should be able to resist tension or compression stresses.")
            ErrorProvider1.SetError(CheckBox3, "Material should be able to resist tension or compression stresses.")
        End If
    End Sub

    ''' <summary>
    ''' Names of every material, in list order and with duplicates kept; GetErrors relies on
    ''' duplicates for its count.
    ''' </summary>
    Private Function materialNames() As List(Of String)
        Dim l As New List(Of String)
        For Each mat As MaterialBaseClass In allMaterialsList
            l.Add(mat.NameUI)
        Next
        Return l
    End Function
    ''' <summary>
    ''' Built from the first analysis-parameter set only. With no sets every entry is -1, and the
    ''' loops that use these indices then have no sets to run over.
    ''' </summary>
    Private Sub FindAnalysisParametersIndeces()
        analysisParametersIndeces = New List(Of Integer)
        For Each mat In OtherMaterialsLinear
            Dim index As Integer = -1
            If analysisParameters.Count > 0 Then index = analysisParameters(0).AnalysisParams_OtherMaterial.FindIndex(Function(anp) anp.MaterialName = mat.NameUI)
            analysisParametersIndeces.Add(index)
        Next
    End Sub
#End Region
#End Region

#Region "Help"
    Private Sub OtherMaterialLinearForm_HelpButtonClicked(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        HelpRequest()
        e.Cancel = True 'this prevents from F1 button to cause again the help request. It also stops the question mark symbol from appearing on the dialog box.
    End Sub

    Private Sub OtherMaterialLinearForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        HelpRequest()
    End Sub

    Private Sub HelpRequest()
        ' Opens the linear-materials topic of the help file in the executable's folder.
        System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & "\CrossSectionAnalysisDesign.chm", Windows.Forms.HelpNavigator.Topic, "linearmaterialsform.htm")
    End Sub
#End Region


End Class
