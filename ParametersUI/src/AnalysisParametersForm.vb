' A Windows Forms dialog for editing a shared list of analysis parameter sets, one set at a time.
' On load it binds the name combo and the name and notes text boxes to the list, fills three curve
' combos from enums and sorts the data. It also positions the buttons, fills the unit labels and
' selects a starting set. Each change of the current list position re-runs UpdateControls. Closing
' with OK is blocked while any set with a rectangular compression block is referenced by a load
' case.
#Region "Imports"
Imports Parameters
Imports GeneralTools

#End Region

Partial Public Class AnalysisParametersForm
    Inherits System.Windows.Forms.Form

#Region "Public Fields"
    ''' <summary>
    ''' When non-empty at load, ComboBox1 selects the set with this name; when empty, the set named
    ''' "ULS" is selected instead.
    ''' </summary>
    Public anpNameToShow As String = ""
    Public isDemo As Boolean
    ''' <summary>
    ''' Must be set before the form loads: Load then disables the editing group boxes, both text
    ''' boxes and Buttons 1, 3, 4 and 5, leaving Button2 usable.
    ''' </summary>
    Public Locked As Boolean = False
    Public Units As Parameters.Units

    ''' <summary>
    ''' ComboBox1, TextBox1 and TextBox30 all bind to this list, so they share one current item
    ''' tracked by the currency manager.
    ''' </summary>
    Public WithEvents list_AnalysisParams As New GeneralTools.SortableBindingList(Of Parameters.AnalysisParameters)
    ''' <summary>
    ''' Load reads Regulation and name from this object directly, so it must be assigned before the
    ''' form is shown.
    ''' </summary>
    Public RCCRegulation As Parameters.ReinforcedConcreteRegulation
    Public otherMaterials As New SortableBindingList(Of OtherMaterial)
    Public reinMaterials As New SortableBindingList(Of ReinforcementMaterial)
    Public hasConcreteAndConcreteRegDefined As Boolean = False
    ''' <summary>
    ''' Only read when the dialog closes with OK under a regulation other than NONE.
    ''' </summary>
    Public LoadCases As LoadCasesCollection

#End Region

#Region "Private Fields"
    ''' <summary>
    ''' Taken from the form's BindingContext for list_AnalysisParams; its PositionChanged event
    ''' drives UpdateControls.
    ''' </summary>
    Private WithEvents m_CurrencyManager As CurrencyManager

#End Region

#Region "Controls"
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox30 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label31 As System.Windows.Forms.Label

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Form Functions"
    ''' <summary>
    ''' Detaches the combo handlers and data sources so the bound list no longer notifies a disposed
    ''' form.
    ''' </summary>
    Private Sub Form_Disposed(sender As System.Object, e As System.EventArgs) Handles Me.Disposed
        RemoveHandler ComboBox1.SelectedIndexChanged, AddressOf ComboBox1_SelectedIndexChanged
        RemoveHandler ComboBox2.SelectedIndexChanged, AddressOf ComboBox2_SelectedIndexChanged
        RemoveHandler ComboBox3.SelectedIndexChanged, AddressOf ComboBox3_SelectedIndexChanged
        RemoveHandler ComboBox4.SelectedIndexChanged, AddressOf ComboBox4_SelectedIndexChanged
        ComboBox1.DataSource = Nothing
        ComboBox2.DataSource = Nothing
        ComboBox3.DataSource = Nothing
        ComboBox4.DataSource = Nothing
    End Sub

    Private Sub AnalysisParametersForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Closing from the title bar leaves DialogResult at None; mapping it to Cancel means
        ' validation below runs only for an explicit OK.
        If DialogResult = Windows.Forms.DialogResult.None Then
            DialogResult = Windows.Forms.DialogResult.Cancel
        End If

        ' Validation applies only when a regulation exists and is not NONE.
        Dim cont As Boolean = False
        If RCCRegulation IsNot Nothing Then
            If RCCRegulation.Regulation <> ReinforcedConcreteCode.NONE Then
                cont = True
            End If
        End If

        If cont And DialogResult = Windows.Forms.DialogResult.OK Then

            Dim NamesList As String = ""

            ' A set is reported when a load case uses its name and its compression curve is
            ' Type1_Rectangular. The three collections are searched in order, and later ones are
            ' skipped once a match is found. A name is appended once per matching case in the
            ' first collection that matches.
            For Each anp In list_AnalysisParams
                Dim anpInUse As Boolean = False
                For Each lc In LoadCases.LoadCasesMomentCurvature
                    If lc.AnalysisParamsName = anp.Name And anp.AnalysisParams_ConcreteData.CurveType_Compression = AnalysisParameters_ConcreteData.ConcreteCurve_CompressionPart.Type1_Rectangular Then
                        NamesList = NamesList & anp.Name & ", "
                        anpInUse = True
                    End If
                Next
                If anpInUse = False Then
                    For Each lc In LoadCases.LoadCasesDeformed
                        If lc.AnalysisParamsName = anp.Name And anp.AnalysisParams_ConcreteData.CurveType_Compression = AnalysisParameters_ConcreteData.ConcreteCurve_CompressionPart.Type1_Rectangular Then
                            NamesList = NamesList & anp.Name & ", "
                            anpInUse = True
                        End If
                    Next
                End If
                If anpInUse = False Then
                    For Each lc In LoadCases.LoadCasesStrainPlane
                        If lc.AnalysisParamsName = anp.Name And anp.AnalysisParams_ConcreteData.CurveType_Compression = AnalysisParameters_ConcreteData.ConcreteCurve_CompressionPart.Type1_Rectangular Then
                            NamesList = NamesList & anp.Name & ", "
                        End If
                    Next
                End If
            Next

            ' Trims the trailing separator, e.g. "ULS, SLS, " becomes "ULS, SLS".
            If NamesList.EndsWith(", ") Then
                NamesList = NamesList.Remove(NamesList.Length - 2, 2)
            End If
            If NamesList <> "" Then
                MessageBox.Show("Analysis parameters set(s) " & NamesList & " are used in load cases where a rectangular concrete stress/strain block is not valid! Please use another stress/strain block type.", "Cannot assign analysis parameters to load cases", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Cancelling the close keeps the dialog open so the user can change the curve
                ' type.
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub AnalysisParametersForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' Listening is suspended during setup and re-enabled as the last step of Load.
        RadioPanel4.stopListening = True
        ' UpdateControls clears and rebinds the boxes for each set shown.
        Tools.StopBindingsWhenRemoved(Me)

        ' Hides the tab page ( min W ) if the user doesn't work in reinforcement
        If RCCRegulation.Regulation = ReinforcedConcreteCode.NONE Then
            TabPage1.Hide()
        End If

        If Locked Then
            GroupBox1.Enabled = False
            GroupBox2.Enabled = False
            GroupBox13.Enabled = False
            GroupBox14.Enabled = False
            TextBox1.Enabled = False
            TextBox30.Enabled = False
            Button1.Enabled = False
            Button3.Enabled = False
            Button4.Enabled = False
            Button5.Enabled = False
        End If

        ' The currency manager must be obtained before the bindings below, because it is the same
        ' one they follow.
        m_CurrencyManager = Me.BindingContext(list_AnalysisParams)
        If m_CurrencyManager.Position > -1 Then
            Dim anp As Parameters.AnalysisParameters = m_CurrencyManager.Current
        End If

        ComboBox1.DataSource = list_AnalysisParams
        ComboBox1.DisplayMember = "Name"

        ' A binding on the list itself follows the currency manager's current item. With
        ' OnPropertyChanged, each keystroke writes the set's Name or Notes back.
        Dim b1 As New Binding("Text", list_AnalysisParams, "Name", True, DataSourceUpdateMode.OnPropertyChanged)
        TextBox1.DataBindings.Clear()
        TextBox1.DataBindings.Add(b1)

        Dim b2 As New Binding("Text", list_AnalysisParams, "Notes", True, DataSourceUpdateMode.OnPropertyChanged)
        TextBox30.DataBindings.Clear()
        TextBox30.DataBindings.Add(b2)

        ' Sorts each set's other-material entries, then sorts the list by Name and the other
        ' materials by NameUI, both ascending.
        For Each anp In list_AnalysisParams
            anp.AnalysisParams_OtherMaterial.Sort(New AnalysisParametersForm.ANP_OtherMaterialComparer)
        Next
        list_AnalysisParams.Sort(ComponentModel.TypeDescriptor.GetProperties(GetType(AnalysisParameters))("Name"), System.ComponentModel.ListSortDirection.Ascending)
        otherMaterials.Sort(ComponentModel.TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), System.ComponentModel.ListSortDirection.Ascending)

        ' Each enum becomes key/value pairs; the text shows Value and SelectedValue yields the
        ' enum Key.
        ComboBox2.DataSource = Campari.Software.Reflection.EnumHelper.ToList(GetType(AnalysisParameters_ConcreteData.ConcreteCurve_CompressionPart))
        ComboBox2.DisplayMember = "Value"
        ComboBox2.ValueMember = "Key"

        ComboBox3.DataSource = Campari.Software.Reflection.EnumHelper.ToList(GetType(AnalysisParameters_ConcreteData.ConcreteCurve_TensionPart))
        ComboBox3.DisplayMember = "Value"
        ComboBox3.ValueMember = "Key"

        ComboBox4.DataSource = Campari.Software.Reflection.EnumHelper.ToList(GetType(AnalysisParameters_ReinforcementData.ReinforcementCurve))
        ComboBox4.DisplayMember = "Value"
        ComboBox4.ValueMember = "Key"

        ' UpdateControls runs after sorting so the controls reflect the sorted current item.
        ' Refresh then re-pushes that item to the simple bindings.
        UpdateControls()
        m_CurrencyManager.Refresh()

        If RCCRegulation.Regulation = ReinforcedConcreteCode.NONE Then
            ' Removes the first tab page when no reinforced concrete code is in use.
            TabControl1.TabPages.RemoveAt(0)
        End If

        ' Centres both buttons as a group in Panel13 with a 30-pixel gap. For example, with widths
        ' of 75, widthTot is 180; with a panel width of 400, xStart is 110, so Button2 sits at 110
        ' + 180 − 75 = 215.
        Dim widthTot As Integer = Button1.Width + Button2.Width + 30
        Dim xStart As Integer = (Panel13.Width - widthTot) \ 2
        Dim hh As Integer = Button1.Height
        Dim yStart As Integer = (Panel13.Height - hh) \ 2
        Button1.Location = New Drawing.Point(xStart, yStart)
        Button2.Location = New Drawing.Point(xStart + widthTot - Button2.Width, yStart)

        ' Labels show the unit strings of the supplied Units; the Units field must therefore be
        ' set before load.
        Label51.Text = Units.Stress_string
        Label52.Text = Units.Stress_string
        Label53.Text = Units.ElastisityModulus_string
        Label55.Text = Units.Stress_string
        Label56.Text = Units.Stress_string
        Label57.Text = Units.Length_string
        Label58.Text = Units.Length_string

        GetErrors()

        ' The group caption includes the regulation's name.
        GroupBox14.Text = "Code specific values (" & RCCRegulation.name & ")"

        If isDemo Then
            GroupBox14.Enabled = False ' Se la versione è la DEMO non permette la modifica degli stress limits SLS
            GroupBox15.Enabled = False ' Se la versione è la DEMO non permette la modifica degli stress limits SLS
        End If

        ' The label is visible only in the demo version.
        Label31.Visible = isDemo

        ' The index found by name drives ComboBox1, which moves the shared currency position and
        ' thus refreshes the other controls.
        If anpNameToShow <> "" Then
            Dim i As Integer = list_AnalysisParams.FindIndexByProperty(System.ComponentModel.TypeDescriptor.GetProperties(GetType(AnalysisParameters))("Name"), anpNameToShow)
            ComboBox1.SelectedIndex = i
        Else
            Dim i As Integer = list_AnalysisParams.FindIndexByProperty(System.ComponentModel.TypeDescriptor.GetProperties(GetType(AnalysisParameters))("Name"), "ULS")
            ComboBox1.SelectedIndex = i
        End If
        RadioPanel4.stopListening = False
    End Sub

    ''' <summary>
    ''' Fires for both combo selection and programmatic moves, keeping every dependent control in
    ''' step with the current set.
    ''' </summary>
    Private Sub m_CurrencyManager_PositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_CurrencyManager.PositionChanged
        UpdateControls()
    End Sub

#End Region

End Class
