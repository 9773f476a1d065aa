' Reads a tab-separated materials library file into named sets of material objects, converts their
' moduli and stresses into the form's Units, and lets the user browse one set at a time in a combo
' box and grid. On load, readMaterialList skips lines up to a start marker and then calls its
' private overload once per set. That overload calls ReadSingleMaterial until an end-of-list
' marker ends the set. Units must be assigned before the form loads, because ChangeUnits converts
' into it. The button handlers record the user's choice in public flags and close the dialog with
' OK, leaving the flags and currentList readable afterwards.
Imports Parameters
Imports NumberFormatter
Public Class MaterialsLibraryForm
    Private Parser As New ParserClass

    Public materialSets As New System.Collections.Generic.List(Of LibraryMaterialSet)
    Public isDEMO As Boolean = False
    Public Units As Parameters.Units
    Public currentList As LibraryMaterialSet
    ''' <summary>
    ''' The library file is looked up next to the executable; if it is missing, the StreamReader in
    ''' readMaterialList throws and loading stops.
    ''' </summary>
    Public MaterialsListFile As String = Application.StartupPath & "\MaterialsList.dat"

    ''' <summary>
    ''' Both flags are cleared on every load and set only by the two buttons, so at most one of them
    ''' is True when the dialog returns OK.
    ''' </summary>
    Public insertAllMaterials As Boolean = False
    Public insertSelectedMaterials As Boolean = False

    ''' <summary>
    ''' Replaces materialSets on every call. Once the start marker is seen, each loop pass reads one
    ''' whole set, so the sets must follow the marker back to back until end of file. Example: a
    ''' file with the marker, then "#MATERIAL LIST:Steel", two material blocks and "#END OF MATERIAL
    ''' LIST" gives one set named "Steel" holding two materials.
    ''' </summary>
    Public Sub readMaterialList()
        materialSets = New System.Collections.Generic.List(Of LibraryMaterialSet)
        Dim sr As New System.IO.StreamReader(MaterialsListFile)
        Dim isFound As Boolean = False
        Try
        Do While Not sr.EndOfStream
            If Not isFound Then
                ' ReadLine consumes the line whether or not it matches, so every line before the
                ' marker is discarded.
                If sr.ReadLine = "#START OF MATERIALS DEFINITION" Then
                    isFound = True
                Else
                    ' Do Nothing
                End If
            End If
            If isFound Then
                ' Runs in the same pass that found the marker, so the line right after the marker
                ' is taken as the first set header.
                materialSets.Add(readMaterialList(sr))
            End If
        Loop
        Finally
            ' The reader is closed even if parsing throws; the exception still propagates and no
            ' unit conversion happens.
            sr.Close()
        End Try
        ' Conversion happens only after the whole file is parsed, and each set is converted
        ' exactly once per read.
        For Each cs As LibraryMaterialSet In materialSets
            ChangeUnits(cs)
        Next
    End Sub

    Private Function readMaterialList(ByVal sr As System.IO.StreamReader) As LibraryMaterialSet
        ' The set name is whatever remains of the header line after the prefix is removed; a line
        ' without the prefix becomes the name unchanged.
        Dim line As String = sr.ReadLine.Replace("#MATERIAL LIST:", "")
        Dim ListName As String = line
        Dim cs As New LibraryMaterialSet
        cs.Name = ListName
        Dim M As Parameters.OtherMaterial = ReadSingleMaterial(sr)
        ' Nothing marks the end of the set. ReadSingleMaterial returns it for the end marker and
        ' also for an unrecognised type code, so either one stops the set.
        Do While Not M Is Nothing
            cs.Mats.Add(M)
            M = ReadSingleMaterial(sr)
        Loop
        Return cs
    End Function
    ''' <summary>
    ''' A material is a header line (name, type code, "Metric" or another unit word, optional notes,
    ''' and for type 5 a segment count), followed by either one property line for types 1 to 4 or
    ''' Num segment lines for type 5. In property lines, fields 0 to 2 are the symmetric, tension
    ''' and compression flags.
    ''' </summary>
    Private Function ReadSingleMaterial(ByVal sr As System.IO.StreamReader) As Parameters.OtherMaterial

        Dim line() As String
        Dim lineText As String = sr.ReadLine
        If lineText = "#END OF MATERIAL LIST" Then Return Nothing

        line = lineText.Split(Chr(9))
        Dim matName As String = line(0)
        Dim U As New Parameters.Units
        ' Any value other than exactly "Metric" selects US units.
        If line(2) = "Metric" Then U.Set_Metric_Units() Else U.Set_US_Units()
        Dim matNotes As String = ""
        Dim Num As Integer = 0
        ' For type 5 the segment count is always the last field. "Custom<TAB>5<TAB>Metric<TAB>3"
        ' gives empty notes and Num = 3. Any other field count leaves Num at 0, so no segment
        ' lines are read.
        If line(1) = "5" Then
            If line.GetLength(0) = 5 Then
                matNotes = line(3)
                Num = CInt(line(4))
            ElseIf line.GetLength(0) = 4 Then
                matNotes = ""
                Num = CInt(line(3))
            End If
        Else
            ' For types 1 to 4, notes are the optional fourth field and any later fields are
            ' ignored.
            If line.GetLength(0) > 3 Then
                matNotes = line(3)
            Else
                ' Do nothing
            End If
        End If

        Select Case line(1)
            Case "1" ' IsLinearMaterial
                Dim M As New Parameters.LinearMaterial
                With M
                    .AllowStrainsOutsideCurve = False
                    .NameUI = matName
                    .units = U
                    .Notes = matNotes
                    ' Example property line: "true, true, false, 200000, 0.01, 180000, -0.01"
                    ' (tab-separated) gives isSymmetric True, tension True, compression False,
                    ' E_pos 200000, emax 0.01, E_neg 180000 and emin -0.01.
                    line = sr.ReadLine.Split(Chr(9))
                    .E_pos = Parser.toDbl(line(3))
                    .emax = Parser.toDbl(line(4))
                    .E_neg = Parser.toDbl(line(5))
                    .emin = Parser.toDbl(line(6))
                    ' The first = assigns and the second compares. The comparison is
                    ' case-sensitive, so "True" yields False.
                    .canTakeTension = line(1) = "true"
                    .canTakeCompression = line(2) = "true"
                    .isSymmetric = line(0) = "true"
                    .Color = Color.Green
                End With
                Return M
            Case "2" ' IsBilinearMaterial
                Dim M As New Parameters.BilinearMaterial
                With M
                    .AllowStrainsOutsideCurve = False
                    .NameUI = matName
                    .units = U
                    .Notes = matNotes
                    ' Fields 3 to 6 describe the positive branch (initial modulus, yield strain,
                    ' second modulus, limit strain), and fields 7 to 10 mirror them for the
                    ' negative branch.
                    line = sr.ReadLine.Split(Chr(9))
                    .E1_pos = Parser.toDbl(line(3))
                    .ey_pos = Parser.toDbl(line(4))
                    .E2_pos = Parser.toDbl(line(5))
                    .emax = Parser.toDbl(line(6))
                    .E1_neg = Parser.toDbl(line(7))
                    .ey_neg = Parser.toDbl(line(8))
                    .E2_neg = Parser.toDbl(line(9))
                    .emin = Parser.toDbl(line(10))
                    .canTakeTension = line(1) = "true"
                    .canTakeCompression = line(2) = "true"
                    .isSymmetric = line(0) = "true"
                    .Color = Color.DarkTurquoise
                End With
                Return M
            Case "3" ' IsTrilinearMaterial
                Dim M As New Parameters.TrilinearMaterial
                With M
                    .AllowStrainsOutsideCurve = False
                    .NameUI = matName
                    .units = U
                    .Notes = matNotes
                    ' Fields 3 to 8 give the positive branch as modulus, breakpoint, modulus,
                    ' breakpoint, modulus, limit strain; fields 9 to 14 repeat this for the
                    ' negative branch.
                    line = sr.ReadLine.Split(Chr(9))
                    .E1_pos = Parser.toDbl(line(3))
                    .ey1_pos = Parser.toDbl(line(4))
                    .E2_pos = Parser.toDbl(line(5))
                    .ey2_pos = Parser.toDbl(line(6))
                    .E3_pos = Parser.toDbl(line(7))
                    .emax = Parser.toDbl(line(8))

                    .E1_neg = Parser.toDbl(line(9))
                    .ey1_neg = Parser.toDbl(line(10))
                    .E2_neg = Parser.toDbl(line(11))
                    .ey2_neg = Parser.toDbl(line(12))
                    .E3_neg = Parser.toDbl(line(13))
                    .emin = Parser.toDbl(line(14))

                    .canTakeTension = line(1) = "true"
                    .canTakeCompression = line(2) = "true"
                    .isSymmetric = line(0) = "true"
                    .Color = Color.Yellow
                End With
                Return M
            Case "4" ' IsParabolicMaterial
                Dim M As New Parameters.ParabolicMaterial
                With M
                    .AllowStrainsOutsideCurve = False
                    .NameUI = matName
                    .units = U
                    .Notes = matNotes
                    ' Each side takes three fields: initial modulus, stress at the limit strain,
                    ' then the limit strain itself (3 to 5 positive, 6 to 8 negative).
                    line = sr.ReadLine.Split(Chr(9))

                    .Einit_pos = Parser.toDbl(line(3))
                    .StressAt_emax = Parser.toDbl(line(4))
                    .emax = Parser.toDbl(line(5))

                    .Einit_neg = Parser.toDbl(line(6))
                    .StressAt_emin = Parser.toDbl(line(7))
                    .emin = Parser.toDbl(line(8))

                    .canTakeTension = line(1) = "true"
                    .canTakeCompression = line(2) = "true"
                    .isSymmetric = line(0) = "true"
                    .Color = Color.Chartreuse
                End With
                Return M

            Case "5" ' other
                Dim M As New Parameters.OtherMaterial
                With M
                    .AllowStrainsOutsideCurve = False
                    .NameUI = matName
                    .units = U
                    .Notes = matNotes
                    .Color = Color.DarkKhaki

                    ' Exactly Num lines are consumed, so the count in the header must match the
                    ' number of segment lines that follow it.
                    For I As Integer = 1 To Num
                        line = sr.ReadLine.Split(Chr(9))
                        Dim ms As New Parameters.Material_Segment
                        ' The first field selects the segment shape: 1 gives one point, 2 gives
                        ' two points, 3 gives three points and 4 gives four points, each point
                        ' being a strain followed by a stress. A line with any other code still
                        ' adds a segment, with its fields left at their defaults.
                        If line(0) = "1" Then
                            ms.Type = Parameters.Material_Segment.SegmentType.Constant
                            ms.eStart = Parser.toDbl(line(1))
                            ms.sStart = Parser.toDbl(line(2))

                        ElseIf line(0) = "2" Then
                            ms.Type = Parameters.Material_Segment.SegmentType.Linear
                            ms.eStart = Parser.toDbl(line(1))
                            ms.sStart = Parser.toDbl(line(2))
                            ms.eEnd = Parser.toDbl(line(3))
                            ms.sEnd = Parser.toDbl(line(4))

                        ElseIf line(0) = "3" Then
                            ms.Type = Parameters.Material_Segment.SegmentType.Quadratic
                            ms.eStart = Parser.toDbl(line(1))
                            ms.sStart = Parser.toDbl(line(2))
                            ms.eEnd = Parser.toDbl(line(3))
                            ms.sEnd = Parser.toDbl(line(4))
                            ms.e3 = Parser.toDbl(line(5))
                            ms.s3 = Parser.toDbl(line(6))

                        ElseIf line(0) = "4" Then
                            ms.Type = Parameters.Material_Segment.SegmentType.Cubic
                            ms.eStart = Parser.toDbl(line(1))
                            ms.sStart = Parser.toDbl(line(2))
                            ms.eEnd = Parser.toDbl(line(3))
                            ms.sEnd = Parser.toDbl(line(4))
                            ms.e3 = Parser.toDbl(line(5))
                            ms.s3 = Parser.toDbl(line(6))
                            ms.e4 = Parser.toDbl(line(7))
                            ms.s4 = Parser.toDbl(line(8))
                        End If
                        .Segments.Add(ms)
                    Next
                End With
                Return M

            Case Else
                ' don't do anything
        End Select
        ' Reached only for a type code outside 1 to 5, which the caller treats as the end of the
        ' set.
        Return Nothing
    End Function

    ''' <summary>
    ''' Only Double cell values are rewritten through NumberFormatter. All other values keep the
    ''' grid's default formatting because FormattingApplied is left untouched.
    ''' </summary>
    Private Sub DataGridView1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting
        If TypeOf (e.Value) Is Double Then
            If IsNumeric(e.Value) Then
                e.Value = NumberFormatter.Number.ConvertToString(CDbl(e.Value))
                e.FormattingApplied = True
            Else
                e.FormattingApplied = False
            End If

        Else
            ' don't do
        End If
    End Sub

    ''' <summary>
    ''' The list must be read before it is bound. Setting SelectedIndex to 0 selects the first set
    ''' so that the SelectedIndexChanged handler binds the grid, which requires the file to contain
    ''' at least one set.
    ''' </summary>
    Private Sub MaterialsLibraryForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        readMaterialList()
        ComboBox1.DataSource = materialSets
        ComboBox1.DisplayMember = "Name"
        ComboBox1.SelectedIndex = 0

        With Me.DataGridView1
            .Columns.Clear()
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ' With auto-generation off, only the three columns built below appear, instead of one
            ' column for every public property of the bound materials.
            .AutoGenerateColumns = False
            .AutoSize = True

            Dim nameColumn As New System.Windows.Forms.DataGridViewTextBoxColumn
            nameColumn.DataPropertyName = "NameUI"
            nameColumn.HeaderText = "NameUI"
            nameColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Add(nameColumn)

            Dim typeColumn As New System.Windows.Forms.DataGridViewTextBoxColumn
            typeColumn.DataPropertyName = "Type_string"
            typeColumn.HeaderText = "Type"
            typeColumn.SortMode = DataGridViewColumnSortMode.Programmatic
            .Columns.Add(typeColumn)


            Dim notesColumn As New System.Windows.Forms.DataGridViewTextBoxColumn
            notesColumn.DataPropertyName = "Notes"
            notesColumn.HeaderText = "Notes"
            notesColumn.SortMode = DataGridViewColumnSortMode.Programmatic
            .Columns.Add(notesColumn)

        End With
        ' Resetting the flags here keeps a choice from an earlier showing of the form from
        ' carrying over.
        insertAllMaterials = False
        insertSelectedMaterials = False
    End Sub

    ''' <summary>
    ''' Values are converted from each material's own unit system into Me.Units. Moduli use the
    ''' ElastisityModulus unit, stresses use the Stress unit, and strains are left unchanged. The
    ''' type tests run from most to least specific, so a material matching none of the four is
    ''' treated as segment-based.
    ''' </summary>
    Private Sub ChangeUnits(ByVal cs As LibraryMaterialSet)
        For Each mat As Parameters.OtherMaterial In cs.Mats
            If TypeOf (mat) Is Parameters.LinearMaterial Then
                With CType(mat, Parameters.LinearMaterial)
                    .E_neg = Parameters.UnitsConverter.ConvertStress(.E_neg, mat.units.ElastisityModulus, Me.Units.ElastisityModulus)
                    .E_pos = Parameters.UnitsConverter.ConvertStress(.E_pos, mat.units.ElastisityModulus, Me.Units.ElastisityModulus)
                End With

            ElseIf TypeOf (mat) Is Parameters.BilinearMaterial Then
                With CType(mat, Parameters.BilinearMaterial)
                    .E1_neg = Parameters.UnitsConverter.ConvertStress(.E1_neg, mat.units.ElastisityModulus, Me.Units.ElastisityModulus)
                    .E1_pos = Parameters.UnitsConverter.ConvertStress(.E1_pos, mat.units.ElastisityModulus, Me.Units.ElastisityModulus)
                    .E2_neg = Parameters.UnitsConverter.ConvertStress(.E2_neg, mat.units.ElastisityModulus, Me.Units.ElastisityModulus)
                    .E2_pos = Parameters.UnitsConverter.ConvertStress(.E2_pos, mat.units.ElastisityModulus, Me.Units.ElastisityModulus)
                End With


            ElseIf TypeOf (mat) Is Parameters.TrilinearMaterial Then
                With CType(mat, Parameters.TrilinearMaterial)
                    .E1_neg = Parameters.UnitsConverter.ConvertStress(.E1_neg, mat.units.ElastisityModulus, Me.Units.ElastisityModulus)
                    .E1_pos = Parameters.UnitsConverter.ConvertStress(.E1_pos, mat.units.ElastisityModulus, Me.Units.ElastisityModulus)
                    .E2_neg = Parameters.UnitsConverter.ConvertStress(.E2_neg, mat.units.ElastisityModulus, Me.Units.ElastisityModulus)
                    .E2_pos = Parameters.UnitsConverter.ConvertStress(.E2_pos, mat.units.ElastisityModulus, Me.Units.ElastisityModulus)
                    .E3_neg = Parameters.UnitsConverter.ConvertStress(.E3_neg, mat.units.ElastisityModulus, Me.Units.ElastisityModulus)
                    .E3_pos = Parameters.UnitsConverter.ConvertStress(.E3_pos, mat.units.ElastisityModulus, Me.Units.ElastisityModulus)
                End With

            ElseIf TypeOf (mat) Is Parameters.ParabolicMaterial Then
                With CType(mat, Parameters.ParabolicMaterial)
                    .Einit_neg = Parameters.UnitsConverter.ConvertStress(.Einit_neg, mat.units.ElastisityModulus, Me.Units.ElastisityModulus)
                    .Einit_pos = Parameters.UnitsConverter.ConvertStress(.Einit_pos, mat.units.ElastisityModulus, Me.Units.ElastisityModulus)
                    .StressAt_emin = Parameters.UnitsConverter.ConvertStress(.StressAt_emin, mat.units.Stress, Me.Units.Stress)
                    .StressAt_emax = Parameters.UnitsConverter.ConvertStress(.StressAt_emax, mat.units.Stress, Me.Units.Stress)
                End With

            Else
                ' All four stress fields are converted for every segment, including s3 and s4 on
                ' shapes that do not read them.
                For Each ms As Material_Segment In mat.Segments
                    ms.s3 = Parameters.UnitsConverter.ConvertStress(ms.s3, mat.units.Stress, Me.Units.Stress)
                    ms.s4 = Parameters.UnitsConverter.ConvertStress(ms.s4, mat.units.Stress, Me.Units.Stress)
                    ms.sEnd = Parameters.UnitsConverter.ConvertStress(ms.sEnd, mat.units.Stress, Me.Units.Stress)
                    ms.sStart = Parameters.UnitsConverter.ConvertStress(ms.sStart, mat.units.Stress, Me.Units.Stress)
                Next
            End If
            ' Replacing the units after conversion keeps each value consistent with the units
            ' recorded on its material.
            mat.units = Me.Units
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' In demo mode the dialog stays open with no flag set.
        If isDEMO Then
            MessageBox.Show("You cannot import materials to project in demo mode! Action will not take place.", "Demo mode", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Me.insertAllMaterials = True
        ' Setting DialogResult closes the form when it is shown modally, and OK tells the caller
        ' to check the flags.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If isDEMO Then
            MessageBox.Show("You cannot import materials to project in demo mode! Action will not take place.", "Demo mode", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Only the intent is recorded here; which rows are selected remains in DataGridView1.
        Me.insertSelectedMaterials = True
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Indexing materialSets works because it is the combo box's DataSource, so the item order
        ' is the same.
        Me.currentList = materialSets(Me.ComboBox1.SelectedIndex)
        ' The grid is bound directly to the set's own Mats list, so it shows the already converted
        ' material objects.
        Me.DataGridView1.DataSource = currentList.Mats
        Me.DataGridView1.Refresh()
    End Sub

    Private Sub MaterialsLibraryForm_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        HelpRequest()
        ' Cancelling stops the title-bar help button from entering its default context-help mode
        ' after the help file has opened.
        e.Cancel = True
    End Sub
    Private Sub MaterialsLibraryForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' Raised by F1 and shows the same help topic as the title-bar button.
        HelpRequest()
    End Sub
    Private Sub HelpRequest()
        ' Opens the compiled help file from the executable's folder at the materials library
        ' topic.
        Help.ShowHelp(Me, Application.StartupPath & "\CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "materialslibraryform.htm")
    End Sub
End Class
