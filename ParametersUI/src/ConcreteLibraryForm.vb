' Builds six fixed libraries of concrete grades, one per regional design code, shows the chosen
' one in a grid, and closes with OK when the user asks to insert materials. addDefaultSets writes
' each grade's strength and modulus in the set's own unit system, which is metric for five sets
' and US for one. ChangeUnits then moves every set into the form's Units, so Units must be
' assigned before the form loads. ComboBox1 picks which set is bound to the grid and becomes
' currentList. The two buttons leave currentList and one raised flag as the dialog's result.
Imports System.ComponentModel

Public Class ConcreteLibraryForm
    ''' <summary>
    ''' Each set is filled once by addDefaultSets; after that its materials hold values in the
    ''' form's Units and reference that same Units object.
    ''' </summary>
    Public Australian_NZ_CS As New ConcreteSet
    Public BS_CS As New ConcreteSet
    Public Canadian_CS As New ConcreteSet
    Public European_CS As New ConcreteSet
    Public Indian_CS As New ConcreteSet
    Public US_CS As New ConcreteSet

    ''' <summary>
    ''' The unit system everything is shown in. Load reads Stress_string from it for the column
    ''' headers, so it must not be Nothing when the form loads.
    ''' </summary>
    Public Units As Parameters.Units

    ''' <summary>
    ''' Assigned only by the combo box handler; it is also the grid's data source at that moment.
    ''' </summary>
    Public currentList As ConcreteSet
    ''' <summary>
    ''' Both flags are reset on Load, and each button raises exactly one of them before closing the
    ''' dialog.
    ''' </summary>
    Public insertAllConcreteMaterials As Boolean = False
    Public insertSelectedMaterials As Boolean = False
    ''' <summary>
    ''' Created with the form and released in the Disposed handler.
    ''' </summary>
    Private oToolTip As New ToolTip

    'Fills out the default concrete material sets
    Public Sub addDefaultSets()
        'variables used to temporily hold material values 
        Dim cs As New Parameters.ConcreteMaterial
        cs.units = New Parameters.Units

        Dim tempCM As Parameters.ConcreteMaterial

        'Australian/NZ sector
        With Australian_NZ_CS
            ' The set's units record the system the literal values are written in. ChangeUnits
            ' compares against this object, not against the material's own units.
            .units = New Parameters.Units
            .units.Set_Metric_Units()

            tempCM = cs.Clone
            ' Each material gets its own Units object cloned from the template's, whatever
            ' cs.Clone did with that reference. ChangeUnits later replaces it with the form's
            ' Units anyway.
            tempCM.units = tempCM.units.Clone
            ' NameUI is the grid label. fc and Euser are written in the set's units set above and
            ' are converted afterwards.
            tempCM.NameUI = "17.5"
            tempCM.fc = 17.5
            tempCM.Euser = 20.790172
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "20"
            tempCM.fc = 20
            tempCM.Euser = 21.75018
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "25"
            tempCM.fc = 25
            tempCM.Euser = 23.500194
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "30"
            tempCM.fc = 30
            tempCM.Euser = 25.085207
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "40"
            tempCM.fc = 40
            tempCM.Euser = 27.90023
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "50"
            tempCM.fc = 50
            tempCM.Euser = 30.380251
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "60"
            tempCM.fc = 60
            tempCM.Euser = 32.600269
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "70"
            tempCM.fc = 70
            tempCM.Euser = 34.680286
            .concMats.Add(tempCM)
        End With

        ' Each set is converted right after it is filled. If Units already equals the set's metric
        ' units, the values stay as written and only each cm.units is replaced.
        ChangeUnits(Units, Australian_NZ_CS)

        'BS sector
        With BS_CS
            .units = New Parameters.Units
            .units.Set_Metric_Units()

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            ' BS names carry two numbers, and fc takes the second one; for example "C25/30" stores
            ' fc = 30. This matches the cube-strength header shown for this set.
            tempCM.NameUI = "C8/10"
            tempCM.fc = 10
            tempCM.Euser = 14.200117
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C12/15"
            tempCM.fc = 15
            tempCM.Euser = 17.390144
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C16/20"
            tempCM.fc = 20
            tempCM.Euser = 20.080166
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C20/25"
            tempCM.fc = 25
            tempCM.Euser = 22.450185
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C25/30"
            tempCM.fc = 30
            tempCM.Euser = 24.600203
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C28/35"
            tempCM.fc = 35
            tempCM.Euser = 26.570219
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C30/37"
            tempCM.fc = 37
            tempCM.Euser = 27.320225
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C32/40"
            tempCM.fc = 40
            tempCM.Euser = 28.400234
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C35/45"
            tempCM.fc = 45
            tempCM.Euser = 30.120249
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C40/50"
            tempCM.fc = 50
            tempCM.Euser = 31.750262
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C45/55"
            tempCM.fc = 55
            tempCM.Euser = 33.300275
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C50/60"
            tempCM.fc = 60
            tempCM.Euser = 34.780287
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C55/67"
            tempCM.fc = 67
            tempCM.Euser = 36.760303
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C60/75"
            tempCM.fc = 75
            tempCM.Euser = 38.890321
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C70/85"
            tempCM.fc = 85
            tempCM.Euser = 41.400342
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C80/95"
            tempCM.fc = 95
            tempCM.Euser = 43.770361
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C90/105"
            tempCM.fc = 105
            tempCM.Euser = 46.00038
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C100/115"
            tempCM.fc = 115
            tempCM.Euser = 48.160397
            .concMats.Add(tempCM)
        End With

        ChangeUnits(Units, BS_CS)


        'Canadian sector
        With Canadian_CS
            ' Only three grades are listed here, each stored with fc equal to the number in its
            ' name.
            .units = New Parameters.Units
            .units.Set_Metric_Units()

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "Conc20/NW"
            tempCM.fc = 20
            tempCM.Euser = 23.086191
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "Conc25/NW"
            tempCM.fc = 25
            tempCM.Euser = 24.943206
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "Conc30/NW"
            tempCM.fc = 30
            tempCM.Euser = 26.62122
            .concMats.Add(tempCM)
        End With

        ChangeUnits(Units, Canadian_CS)

        'European sector
        With European_CS
            .units = New Parameters.Units
            .units.Set_Metric_Units()

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            ' European names also carry two numbers, but fc takes the first one, so "C25/30"
            ' stores 25. This matches the cylinder-strength header used for this set.
            tempCM.NameUI = "C12/15"
            tempCM.fc = 12
            tempCM.Euser = 26.0
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C16/20"
            tempCM.fc = 16
            tempCM.Euser = 27.5
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C20/25"
            tempCM.fc = 20
            tempCM.Euser = 29.0
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C25/30"
            tempCM.fc = 25
            tempCM.Euser = 30.5
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C30/37"
            tempCM.fc = 30
            tempCM.Euser = 32.0
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C35/45"
            tempCM.fc = 35
            tempCM.Euser = 33.5
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C40/50"
            tempCM.fc = 40
            tempCM.Euser = 35.0
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C45/55"
            tempCM.fc = 45
            tempCM.Euser = 36.0
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "C50/60"
            tempCM.fc = 50
            tempCM.Euser = 37.0
            .concMats.Add(tempCM)
        End With

        ChangeUnits(Units, European_CS)

        'Indian sector
        With Indian_CS
            .units = New Parameters.Units
            .units.Set_Metric_Units()

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            ' Indian grades store fc equal to the number after the M, for example M25 gives 25.
            ' Like BS, they are shown under the cube-strength header.
            tempCM.NameUI = "M15"
            tempCM.fc = 15
            tempCM.Euser = 19.365077
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "M20"
            tempCM.fc = 20
            tempCM.Euser = 22.360865
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "M25"
            tempCM.fc = 25
            tempCM.Euser = 25.000206
            .concMats.Add(tempCM)


            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "M30"
            tempCM.fc = 30
            tempCM.Euser = 27.386354
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "M35"
            tempCM.fc = 35
            tempCM.Euser = 29.580644
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "M40"
            tempCM.fc = 40
            tempCM.Euser = 31.623038
            .concMats.Add(tempCM)

        End With

        ChangeUnits(Units, Indian_CS)

        'US sector
        With US_CS
            .units = New Parameters.Units
            ' Only this set starts in US units. Its fc values are the number in the name divided
            ' by 1000, so "Conc3500/NW" stores 3.5. ChangeUnits converts them into Units together
            ' with Euser.
            .units.Set_US_Units()

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "Conc3000/NW"
            tempCM.fc = 3.0
            tempCM.Euser = 3156
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "Conc3500/NW"
            tempCM.fc = 3.5
            tempCM.Euser = 3409
            .concMats.Add(tempCM)

            tempCM = cs.Clone
            tempCM.units = tempCM.units.Clone
            tempCM.NameUI = "Conc4000/NW"
            tempCM.fc = 4.0
            tempCM.Euser = 3644
            .concMats.Add(tempCM)

        End With

        ChangeUnits(Units, US_CS)
    End Sub

    'Number formatting
    Private Sub DataGridView1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting
        ' Only Double cell values are passed to NumberFormatter; NameUI strings and other types
        ' keep the grid's default formatting.
        If TypeOf e.Value Is Double Then
            If IsNumeric(e.Value) Then
                e.Value = NumberFormatter.Number.ConvertToString(e.Value)
                e.FormattingApplied = True
            Else
                e.FormattingApplied = False
            End If
        End If
    End Sub

    'Initializes the form with the default parameters
    Private Sub ConcreteLibraryForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'fill out the default concrete material sets
        addDefaultSets()

        ' Setting the index raises SelectedIndexChanged, which binds the European set. That needs
        ' addDefaultSets to have run first. The columns are then cleared and rebuilt below, while
        ' the grid keeps its DataSource.
        ComboBox1.SelectedIndex = 3

        Me.DataGridView1.Columns.Clear()

        Me.DataGridView1.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        Me.DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' With automatic columns off, only the two columns defined here appear, bound through
        ' DataPropertyName. Euser is held in each material but not displayed.
        Me.DataGridView1.AutoGenerateColumns = False
        Me.DataGridView1.AutoSize = True

        Dim column As New DataGridViewTextBoxColumn
        column.DataPropertyName = "NameUI"
        column.HeaderText = "NameUI"
        column.SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns.Add(column)

        Dim column2 As New DataGridViewTextBoxColumn()
        column2.DataPropertyName = "fc"
        ' The header shows the stress unit text of the form's Units. The combo handler rewrites
        ' this header for the cube-strength sets.
        column2.HeaderText = "fc,cyl [" & Units.Stress_string & "]"
        ' Programmatic mode leaves sorting of the fc column to code, and nothing in this form
        ' sorts it.
        column2.SortMode = DataGridViewColumnSortMode.Programmatic
        Me.DataGridView1.Columns.Add(column2)

        ' The flags start False every time Load runs, so only a button press during this showing
        ' raises one.
        insertAllConcreteMaterials = False
        insertSelectedMaterials = False
    End Sub

    'change units of a given concrete material set
    Private Sub ChangeUnits(ByVal toUnits As Parameters.Units, ByVal cs As ConcreteSet)
        ' Converts each material in place. Euser goes through the elasticity-modulus units and fc
        ' through the stress units, both from the set's units to toUnits. An empty set does
        ' nothing.
        For Each cm As Parameters.ConcreteMaterial In cs.concMats
            ' The set's units and toUnits are the same for every material, so this test gives one
            ' answer for the whole loop.
            If Not cs.units.DeepEquals(toUnits) Then
                cm.Euser = Parameters.UnitsConverter.ConvertStress(cm.Euser, cs.units.ElastisityModulus, toUnits.ElastisityModulus)
                cm.fc = Parameters.UnitsConverter.ConvertStress(cm.fc, cs.units.Stress, toUnits.Stress)
            End If
            ' Every material in the set then shares the form's Units instance, also when its
            ' values were already in those units.
            cm.units = Me.Units
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' Setting DialogResult on a modal form closes it. This button asks for every material of
        ' currentList.
        insertAllConcreteMaterials = True

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        ' This button asks only for the selected materials. Which rows are selected is read from
        ' the grid, not stored here.
        insertSelectedMaterials = True

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Indices follow the combo order: 0 Australian/NZ, 1 BS, 2 Canadian, 3 European, 4 Indian,
        ' 5 US. Any other index leaves currentList as it was.
        Select Case ComboBox1.SelectedIndex
            Case 0
                currentList = Australian_NZ_CS
            Case 1
                currentList = BS_CS
            Case 2
                currentList = Canadian_CS
            Case 3
                currentList = European_CS
            Case 4
                currentList = Indian_CS
            Case 5
                currentList = US_CS
        End Select

        ' Binding the set's list directly means the grid shows the converted values stored in the
        ' materials themselves.
        DataGridView1.DataSource = currentList.concMats

        ' BS (1) and Indian (4) are the sets whose fc is a cube strength. For them the warning
        ' label is shown and the fc header says cubic; every other set shows cylinder strength.
        If ComboBox1.SelectedIndex = 1 Or ComboBox1.SelectedIndex = 4 Then
            'display warning
            Label1.Visible = True

            DataGridView1.Columns(1).HeaderText = "fc,cubic [" & Units.Stress_string & "]"
        Else
            Label1.Visible = False
            DataGridView1.Columns(1).HeaderText = "fc,cyl [" & Units.Stress_string & "]"
        End If

        ' Redraws the grid so the new data and header text appear together.
        DataGridView1.Refresh()
    End Sub

    'handles the help button
    Private Sub ConcreteLibraryForm_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        ' Opens the help topic, then cancels the event so the default help-button handling does
        ' not follow.
        HelpRequest()
        e.Cancel = True
    End Sub

    'handles the F1 help request
    Private Sub ConcreteLibraryForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' F1 opens the same topic as the caption help button.
        HelpRequest()
    End Sub

    'opens the help
    Private Sub HelpRequest()
        ' Opens the compiled help file in the application's startup folder at the grade-library
        ' topic.
        Help.ShowHelp(Me, Application.StartupPath & "\CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "concretegradelibraryform.htm")
    End Sub

    Private Sub Label1_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.MouseHover
        ' The prefix names the code of the current selection. For other indices it stays empty,
        ' but the label is visible only for BS and Indian.
        Dim concreteCode As String = ""

        If ComboBox1.SelectedIndex = 1 Then
            concreteCode = "BS"
        ElseIf ComboBox1.SelectedIndex = 4 Then
            concreteCode = "Indian"
        End If

        ' The tooltip text is reset on every hover, so it always matches the current combo
        ' selection.
        oToolTip.SetToolTip(sender, concreteCode + " concrete strength corresponds to cubic resistance. Please make sure that the reinforced concrete code is set to IS 456 2000, BS 8110 97 or CP 65 1999, as only these codes accept cubic concrete strength!")
    End Sub

    Private Sub ConcreteLibraryForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' The form's own ToolTip is released when the form is disposed.
        oToolTip.Dispose()
    End Sub

End Class
