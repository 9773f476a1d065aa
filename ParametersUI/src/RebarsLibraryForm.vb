' Shows a dialog listing standard reinforcing bar sizes from four built-in sets and records which
' insertion the user chose. On load, addDefaultSets fills each RebarSet with names and diameters
' in their native length unit, then converts every diameter to the units in Units and relabels the
' set. Checking a radio button points currentList at one set and binds its list to the grid, whose
' Diameter values are formatted through NumberFormatter. The two flags plus DialogResult.OK report
' whether all rebars of currentList or only the selected rows were requested. Units is never
' assigned here but is read during Load.
Imports Parameters
Imports NumberFormatter
Imports System.ComponentModel
Public Class RebarsLibraryForm

    Public USCustomary_RS As New RebarSet
    Public SI_RS As New RebarSet
    Public Canadian_RS As New RebarSet
    Public USsoftMetric_RS As New RebarSet
    Public Units As Units
    ''' <summary>
    ''' Refers to one of the four sets above, not a copy; the radio-button handler sets it to the
    ''' set shown in the grid.
    ''' </summary>
    Public currentList As RebarSet
    ''' <summary>
    ''' Both flags are reset to False on every Load, and each is set True by one button just before
    ''' the dialog closes with OK.
    ''' </summary>
    Public insertAllRebars As Boolean = False
    Public insertSelectedRebars As Boolean = False
    ''' <summary>
    ''' Appends to the lists without clearing them, so a second call on the same instance would
    ''' duplicate every entry.
    ''' </summary>
    Public Sub addDefaultSets()
        With USCustomary_RS
            .DiametersUnits = UnitsEnums.Length.inches
            .rebars.Add(New ReinforcementRebar("#2", 0.25))
            .rebars.Add(New ReinforcementRebar("#3", 0.375))
            .rebars.Add(New ReinforcementRebar("#4", 0.5))
            .rebars.Add(New ReinforcementRebar("#5", 5 / 8))
            .rebars.Add(New ReinforcementRebar("#6", 0.75))
            .rebars.Add(New ReinforcementRebar("#7", 0.875))
            .rebars.Add(New ReinforcementRebar("#8", 1))
            .rebars.Add(New ReinforcementRebar("#9", 1.128))
            .rebars.Add(New ReinforcementRebar("#10", 1.27))
            .rebars.Add(New ReinforcementRebar("#11", 1.41))
            .rebars.Add(New ReinforcementRebar("#14", 1.693))
            .rebars.Add(New ReinforcementRebar("#18", 2.257))
        End With
        With SI_RS
            .DiametersUnits = UnitsEnums.Length.mm
            .rebars.Add(New ReinforcementRebar("Φ6", 6))
            .rebars.Add(New ReinforcementRebar("Φ8", 8))
            .rebars.Add(New ReinforcementRebar("Φ10", 10))
            .rebars.Add(New ReinforcementRebar("Φ12", 12))
            .rebars.Add(New ReinforcementRebar("Φ14", 14))
            .rebars.Add(New ReinforcementRebar("Φ16", 16))
            .rebars.Add(New ReinforcementRebar("Φ18", 18))
            .rebars.Add(New ReinforcementRebar("Φ20", 20))
            .rebars.Add(New ReinforcementRebar("Φ22", 22))
            .rebars.Add(New ReinforcementRebar("Φ25", 25))
            .rebars.Add(New ReinforcementRebar("Φ28", 28))
            .rebars.Add(New ReinforcementRebar("Φ32", 32))
            .rebars.Add(New ReinforcementRebar("Φ36", 36))
            .rebars.Add(New ReinforcementRebar("Φ40", 40))
            .rebars.Add(New ReinforcementRebar("Φ50", 50))
        End With
        With Canadian_RS
            .DiametersUnits = UnitsEnums.Length.mm
            .rebars.Add(New ReinforcementRebar("10M", 11.3))
            .rebars.Add(New ReinforcementRebar("15M", 16))
            .rebars.Add(New ReinforcementRebar("20M", 19.5))
            .rebars.Add(New ReinforcementRebar("25M", 25.2))
            .rebars.Add(New ReinforcementRebar("30M", 29.9))
            .rebars.Add(New ReinforcementRebar("35M", 35.7))
            .rebars.Add(New ReinforcementRebar("45M", 43.7))
            .rebars.Add(New ReinforcementRebar("55M", 56.4))
        End With
        With USsoftMetric_RS
            .DiametersUnits = UnitsEnums.Length.mm
            .rebars.Add(New ReinforcementRebar("#10SM", 9.525))
            .rebars.Add(New ReinforcementRebar("#13SM", 12.7))
            .rebars.Add(New ReinforcementRebar("#16SM", 15.875))
            .rebars.Add(New ReinforcementRebar("#19SM", 19.05))
            .rebars.Add(New ReinforcementRebar("#22SM", 22.225))
            .rebars.Add(New ReinforcementRebar("#25SM", 25.4))
            .rebars.Add(New ReinforcementRebar("#29SM", 28.6512))
            .rebars.Add(New ReinforcementRebar("#32SM", 32.258))
            .rebars.Add(New ReinforcementRebar("#36SM", 35.814))
            .rebars.Add(New ReinforcementRebar("#43SM", 43.0022))
            .rebars.Add(New ReinforcementRebar("#57SM", 57.3278))
        End With
        ' Each set is converted before its DiametersUnits is overwritten, because ChangeUnits
        ' reads that field as the source unit; for example, #4 at 0.5 in becomes 12.7 when the
        ' target is mm, and only then is the set labelled mm.
        ChangeUnits(Units, USCustomary_RS)
        USCustomary_RS.DiametersUnits = Units.RebarDiameter
        ChangeUnits(Units, SI_RS)
        SI_RS.DiametersUnits = Units.RebarDiameter
        ChangeUnits(Units, Canadian_RS)
        Canadian_RS.DiametersUnits = Units.RebarDiameter
        ChangeUnits(Units, USsoftMetric_RS)
        USsoftMetric_RS.DiametersUnits = Units.RebarDiameter
    End Sub

    Private Sub DataGridView1_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting
        ' Only Double cells are reformatted, so Name strings pass through; FormattingApplied =
        ' True stops the grid from formatting the converted string again.
        If TypeOf e.Value Is Double Then
            If IsNumeric(e.Value) Then
                e.Value = NumberFormatter.Number.ConvertToString(CDbl(e.Value))
                e.FormattingApplied = True
            Else
                e.FormattingApplied = False
            End If
        End If

    End Sub

    Private Sub RebarsLibraryForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        addDefaultSets()
        ' When this changes the checked state it raises CheckedChanged, which binds SI_RS to the
        ' grid.
        RadioButton2.Checked = True

        DataGridView1.Columns.Clear()
        DataGridView1.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' Turned off so only the two columns defined below, bound by DataPropertyName, are shown.
        DataGridView1.AutoGenerateColumns = False
        Dim column As New DataGridViewTextBoxColumn()
        column.DataPropertyName = "Name"
        column.HeaderText = "Name"
        column.SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns.Add(column)
        Dim column2 As New DataGridViewTextBoxColumn()
        column2.DataPropertyName = "Diameter"
        column2.HeaderText = "Diameter" & " [" & Units.RebarDiameter_string & "]"
        column2.SortMode = DataGridViewColumnSortMode.Programmatic
        DataGridView1.Columns.Add(column2)
        insertAllRebars = False
        insertSelectedRebars = False
    End Sub
    ''' <summary>
    ''' Shared by all four buttons; the set is chosen by which button is checked, not by sender, and
    ''' if none is checked currentList keeps its previous value.
    ''' </summary>
    Private Sub RadioButton1234_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged, RadioButton4.CheckedChanged
        If RadioButton1.Checked Then
            currentList = USCustomary_RS
        ElseIf RadioButton2.Checked Then
            currentList = SI_RS
        ElseIf RadioButton3.Checked Then
            currentList = Canadian_RS
        ElseIf RadioButton4.Checked Then
            currentList = USsoftMetric_RS
        End If
        ' Binding to a plain List shows its contents at this moment; the list raises no change
        ' notifications to the grid.
        DataGridView1.DataSource = currentList.rebars
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' Converts each Diameter in place from the set's current unit and does nothing when the units
    ''' already match; it leaves DiametersUnits unchanged, so the caller must relabel the set
    ''' afterwards.
    ''' </summary>
    Private Sub ChangeUnits(ByVal toUnits As Units, ByVal rs As RebarSet)

        If rs.DiametersUnits <> toUnits.RebarDiameter Then
            For Each rebar As ReinforcementRebar In rs.rebars
                rebar.Diameter = UnitsConverter.ConvertLength(rebar.Diameter, rs.DiametersUnits, toUnits.RebarDiameter)
            Next
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        insertAllRebars = True
        ' Setting DialogResult on a modal form closes it.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        insertSelectedRebars = True
        DialogResult = DialogResult.OK
    End Sub
    Private Sub RebarsLibraryForm_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles MyBase.HelpButtonClicked
        HelpRequest()
        ' Cancelling stops the default help-cursor mode after the help file has been opened.
        e.Cancel = True
    End Sub
    Private Sub RebarsLibraryForm_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        HelpRequest()
    End Sub
    Private Sub HelpRequest()
        ' The help file is looked up in the application's startup folder.
        Help.ShowHelp(Me, Application.StartupPath & "\CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "reinfrebarslibraryform.htm")
    End Sub
End Class
''' <summary>
''' Pairs a list of rebars with the length unit that all their diameters are currently expressed in.
''' </summary>
Public Class RebarSet
    Public rebars As New List(Of Parameters.ReinforcementRebar)
    Public DiametersUnits As UnitsEnums.Length

End Class
