' Binds the form's material and strength-reduction controls to the analysis parameter set that
' m_CurrencyManager currently points at. It also keeps dependent controls enabled or disabled as
' their check boxes change. UpdateControls shows one of ten panels, chosen by the runtime type of
' the current set, and rebinds every control to that object and to its concrete, reinforcement and
' other-material data. ListBox1_SelectedIndexChanged then binds the other-material page to the
' chosen list entry. Each text binding here formats through FormatDoubleValue, and most handlers
' end by calling GetErrors so error display follows the new state.
Imports GeometricEntities
Imports GeometricEntities.MarkupLanguageHelper
Imports GeometricEntities.LoadsAndDisplacements
Imports NumberFormatter
Imports Parameters
Partial Public Class AnalysisParametersForm
    Inherits System.Windows.Forms.Form

#Region "Functions"


    ''' <summary>
    ''' Rebinds every page to the current item of m_CurrencyManager. Each control's bindings are
    ''' cleared before a new Binding is added. A control property can hold only one binding, so
    ''' adding a second "Text" or "Checked" binding without clearing would throw. The clearing also
    ''' stops a control from still writing into the previously selected parameter set.
    ''' </summary>
    Private Sub UpdateControls()
        ' The flag stays raised while RadioPanel4 may be given a new DataSource in the Eurocode
        ' branch. It is lowered only after all bindings and GetErrors have run.
        RadioPanel4.stopListening = True

        ' A Position of -1 means the currency manager has no current item, for example when its
        ' list is empty, so there is nothing to bind.
        If m_CurrencyManager.Position = -1 Then Exit Sub

        ' The runtime subtype of this object, not its Name, decides which reduction-factor panel
        ' is shown further down.
        Dim analysisParam As Parameters.AnalysisParameters = CType(m_CurrencyManager.Current, Parameters.AnalysisParameters)
        ' Parameter sets named "ULS" or "SLS" always get these three controls disabled. Any other
        ' name lets them follow Locked. For example, Name "ULS" with Locked False still leaves
        ' TextBox1 disabled.
        If analysisParam.Name = "ULS" Or analysisParam.Name = "SLS" Then
            Me.TextBox1.Enabled = False
            Me.TextBox30.Enabled = False
            Me.Button3.Enabled = False
        Else
            Me.TextBox1.Enabled = Not Locked
            Me.TextBox30.Enabled = Not Locked
            Me.Button3.Enabled = Not Locked
        End If



        ' Selecting an entry in this list drives ListBox1_SelectedIndexChanged, which binds the
        ' other-material page to that entry. Entries are shown by their MaterialName property.
        ListBox1.DataSource = analysisParam.AnalysisParams_OtherMaterial
        ListBox1.DisplayMember = "MaterialName"
        ' Both conditions must hold. A set with zero other materials keeps GroupBox13 disabled
        ' even when the form is unlocked, and a locked form keeps it disabled whatever the count.
        Me.GroupBox13.Enabled = analysisParam.AnalysisParams_OtherMaterial.Count > 0 And Not Locked
        ' All ten panels are hidden first so that only the panel matching the current type ends up
        ' visible. If the type matches none of the branches, every panel stays hidden and
        ' GroupBox14 keeps whatever height it had before.
        Me.Panel1.Visible = False
        Me.Panel2.Visible = False
        Me.Panel3.Visible = False
        Me.Panel4.Visible = False
        Me.Panel5.Visible = False
        Me.Panel6.Visible = False
        Me.Panel7.Visible = False
        Me.Panel8.Visible = False
        Me.Panel9.Visible = False
        Me.Panel10.Visible = False


        'Update Strength Reduction Factors
        If TypeOf analysisParam Is Parameters.ANP_AASHTO_LRFD_2017 Then
            ' GroupBox14 is sized to the visible panel plus 20 pixels, so a 120-pixel panel gives
            ' a 140-pixel group box. Branches are tested in order with TypeOf, which also matches
            ' derived classes. If one of these parameter classes derives from another, the earlier
            ' branch takes it.
            Me.Panel1.Visible = True
            Me.GroupBox14.Height = Me.Panel1.Height + 20
            Dim objDataSource As Parameters.ANP_AASHTO_LRFD_2017 = DirectCast(analysisParam, Parameters.ANP_AASHTO_LRFD_2017)

            ' With formattingEnabled True and OnPropertyChanged, the source property is written as
            ' the text changes rather than when the control validates. The Format handler turns
            ' the Double into display text.
            Dim binding1 As New Binding("Text", objDataSource, "phi_TensionControlled", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding1.Format, AddressOf FormatDoubleValue
            Me.TextBox3.DataBindings.Clear()
            Me.TextBox3.DataBindings.Add(binding1)

            Dim binding2 As New Binding("Text", objDataSource, "phi_CompressionControlled", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding2.Format, AddressOf FormatDoubleValue
            Me.TextBox2.DataBindings.Clear()
            Me.TextBox2.DataBindings.Add(binding2)

        ElseIf TypeOf analysisParam Is Parameters.ANP_ACI_318_05 Then
            ' The ACI branch binds the same two phi properties as the AASHTO branch, but into
            ' TextBox9 and TextBox8 on Panel2.
            Me.Panel2.Visible = True
            Me.GroupBox14.Height = Me.Panel2.Height + 20
            Dim objDataSource As Parameters.ANP_ACI_318_05 = DirectCast(analysisParam, Parameters.ANP_ACI_318_05)

            Dim binding1 As New Binding("Text", objDataSource, "phi_TensionControlled", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding1.Format, AddressOf FormatDoubleValue
            Me.TextBox9.DataBindings.Clear()
            Me.TextBox9.DataBindings.Add(binding1)

            Dim binding2 As New Binding("Text", objDataSource, "phi_CompressionControlled", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding2.Format, AddressOf FormatDoubleValue
            Me.TextBox8.DataBindings.Clear()
            Me.TextBox8.DataBindings.Add(binding2)

        ElseIf TypeOf analysisParam Is Parameters.ANP_AS_3600_18 Then
            ' The AS 3600 branch also binds phi_TensionControlled and phi_CompressionControlled,
            ' here into TextBox11 and TextBox10 on Panel3.
            Me.Panel3.Visible = True
            Me.GroupBox14.Height = Me.Panel3.Height + 20
            Dim objDataSource As Parameters.ANP_AS_3600_18 = DirectCast(analysisParam, Parameters.ANP_AS_3600_18)

            Dim binding1 As New Binding("Text", objDataSource, "phi_TensionControlled", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding1.Format, AddressOf FormatDoubleValue
            Me.TextBox11.DataBindings.Clear()
            Me.TextBox11.DataBindings.Add(binding1)

            Dim binding2 As New Binding("Text", objDataSource, "phi_CompressionControlled", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding2.Format, AddressOf FormatDoubleValue
            Me.TextBox10.DataBindings.Clear()
            Me.TextBox10.DataBindings.Add(binding2)
        ElseIf TypeOf analysisParam Is Parameters.ANP_BS_8110_97 Then
            Me.Panel4.Visible = True
            Me.GroupBox14.Height = Me.Panel4.Height + 20
            Dim objDataSource As Parameters.ANP_BS_8110_97 = DirectCast(analysisParam, Parameters.ANP_BS_8110_97)

            ' This branch binds gama_c and gama_s instead of a phi pair. The CP 65, Eurocode and
            ' IS 456 branches bind the same pair into their own text boxes.
            Dim binding1 As New Binding("Text", objDataSource, "gama_c", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding1.Format, AddressOf FormatDoubleValue
            Me.TextBox13.DataBindings.Clear()
            Me.TextBox13.DataBindings.Add(binding1)

            Dim binding2 As New Binding("Text", objDataSource, "gama_s", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding2.Format, AddressOf FormatDoubleValue
            Me.TextBox12.DataBindings.Clear()
            Me.TextBox12.DataBindings.Add(binding2)

        ElseIf TypeOf analysisParam Is Parameters.ANP_CP_65_1999 Then
            Me.Panel5.Visible = True
            Me.GroupBox14.Height = Me.Panel5.Height + 20
            Dim objDataSource As Parameters.ANP_CP_65_1999 = DirectCast(analysisParam, Parameters.ANP_CP_65_1999)

            Dim binding1 As New Binding("Text", objDataSource, "gama_c", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding1.Format, AddressOf FormatDoubleValue
            Me.TextBox15.DataBindings.Clear()
            Me.TextBox15.DataBindings.Add(binding1)

            Dim binding2 As New Binding("Text", objDataSource, "gama_s", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding2.Format, AddressOf FormatDoubleValue
            Me.TextBox14.DataBindings.Clear()
            Me.TextBox14.DataBindings.Add(binding2)

        ElseIf TypeOf analysisParam Is Parameters.ANP_CSA_A233_19 Then
            Me.Panel6.Visible = True
            Me.GroupBox14.Height = Me.Panel6.Height + 20
            Dim objDataSource As Parameters.ANP_CSA_A233_19 = DirectCast(analysisParam, Parameters.ANP_CSA_A233_19)

            ' This branch binds three factors, phi_c, phi_s and phi_m, into TextBox17, TextBox16
            ' and TextBox55.
            Dim binding1 As New Binding("Text", objDataSource, "phi_c", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding1.Format, AddressOf FormatDoubleValue
            Me.TextBox17.DataBindings.Clear()
            Me.TextBox17.DataBindings.Add(binding1)

            Dim binding2 As New Binding("Text", objDataSource, "phi_s", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding2.Format, AddressOf FormatDoubleValue
            Me.TextBox16.DataBindings.Clear()
            Me.TextBox16.DataBindings.Add(binding2)

            Dim binding3 As New Binding("Text", objDataSource, "phi_m", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding3.Format, AddressOf FormatDoubleValue
            Me.TextBox55.DataBindings.Clear()
            Me.TextBox55.DataBindings.Add(binding3)

        ElseIf TypeOf analysisParam Is Parameters.ANP_EUROCODE_2_2004 Then
            Me.Panel7.Visible = True
            Me.GroupBox14.Height = Me.Panel7.Height + 20
            Dim objDataSource As Parameters.ANP_EUROCODE_2_2004 = DirectCast(analysisParam, Parameters.ANP_EUROCODE_2_2004)

            ' Only this branch assigns RadioPanel4.DataSource. For any other parameter type,
            ' RadioPanel4 keeps the data source it last received.
            Me.RadioPanel4.DataSource = objDataSource

            Dim binding1 As New Binding("Text", objDataSource, "gama_c", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding1.Format, AddressOf FormatDoubleValue
            Me.TextBox19.DataBindings.Clear()
            Me.TextBox19.DataBindings.Add(binding1)

            Dim binding2 As New Binding("Text", objDataSource, "gama_s", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding2.Format, AddressOf FormatDoubleValue
            Me.TextBox18.DataBindings.Clear()
            Me.TextBox18.DataBindings.Add(binding2)

            ' Besides the two gama factors, the Eurocode set binds acc and act, which makes four
            ' text bindings on Panel7.
            Dim binding3 As New Binding("Text", objDataSource, "acc", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding3.Format, AddressOf FormatDoubleValue
            Me.TextBox21.DataBindings.Clear()
            Me.TextBox21.DataBindings.Add(binding3)

            Dim binding4 As New Binding("Text", objDataSource, "act", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding4.Format, AddressOf FormatDoubleValue
            Me.TextBox20.DataBindings.Clear()
            Me.TextBox20.DataBindings.Add(binding4)

        ElseIf TypeOf analysisParam Is Parameters.ANP_IS_456_2000 Then
            Me.Panel8.Visible = True
            Me.GroupBox14.Height = Me.Panel8.Height + 20
            Dim objDataSource As Parameters.ANP_IS_456_2000 = DirectCast(analysisParam, Parameters.ANP_IS_456_2000)

            Dim binding1 As New Binding("Text", objDataSource, "gama_c", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding1.Format, AddressOf FormatDoubleValue
            Me.TextBox23.DataBindings.Clear()
            Me.TextBox23.DataBindings.Add(binding1)

            Dim binding2 As New Binding("Text", objDataSource, "gama_s", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding2.Format, AddressOf FormatDoubleValue
            Me.TextBox22.DataBindings.Clear()
            Me.TextBox22.DataBindings.Add(binding2)

        ElseIf TypeOf analysisParam Is Parameters.ANP_NZS_3101_06 Then
            Me.Panel9.Visible = True
            Me.GroupBox14.Height = Me.Panel9.Height + 20
            Dim objDataSource As Parameters.ANP_NZS_3101_06 = DirectCast(analysisParam, Parameters.ANP_NZS_3101_06)

            ' The NZS set uses its own property names, phi_Bending and phi_Compression, so its
            ' branch cannot share the phi_TensionControlled bindings used above.
            Dim binding1 As New Binding("Text", objDataSource, "phi_Bending", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding1.Format, AddressOf FormatDoubleValue
            Me.TextBox25.DataBindings.Clear()
            Me.TextBox25.DataBindings.Add(binding1)

            Dim binding2 As New Binding("Text", objDataSource, "phi_Compression", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding2.Format, AddressOf FormatDoubleValue
            Me.TextBox24.DataBindings.Clear()
            Me.TextBox24.DataBindings.Add(binding2)

        ElseIf TypeOf analysisParam Is Parameters.ANP_UBC97 Then
            Me.Panel10.Visible = True
            Me.GroupBox14.Height = Me.Panel10.Height + 20
            Dim objDataSource As Parameters.ANP_UBC97 = DirectCast(analysisParam, Parameters.ANP_UBC97)

            ' The UBC97 set is the only one here with four phi properties. They go to TextBox29
            ' down to TextBox26 in that order.
            Dim binding1 As New Binding("Text", objDataSource, "phi_Flexure", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding1.Format, AddressOf FormatDoubleValue
            Me.TextBox29.DataBindings.Clear()
            Me.TextBox29.DataBindings.Add(binding1)

            Dim binding2 As New Binding("Text", objDataSource, "phi_AxialTension", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding2.Format, AddressOf FormatDoubleValue
            Me.TextBox28.DataBindings.Clear()
            Me.TextBox28.DataBindings.Add(binding2)

            Dim binding3 As New Binding("Text", objDataSource, "phi_AxialTensionAndFlexure", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding3.Format, AddressOf FormatDoubleValue
            Me.TextBox27.DataBindings.Clear()
            Me.TextBox27.DataBindings.Add(binding3)

            Dim binding4 As New Binding("Text", objDataSource, "phi_AxialCompression_Or_AxialCompressionAndFlexure", True, DataSourceUpdateMode.OnPropertyChanged)
            AddHandler binding4.Format, AddressOf FormatDoubleValue
            Me.TextBox26.DataBindings.Clear()
            Me.TextBox26.DataBindings.Add(binding4)
        End If


        'Update concrete data
        Me.ComboBox2.DataBindings.Clear()
        ' The three-argument Binding constructor leaves formatting off and uses
        ' DataSourceUpdateMode.OnValidation. Curve-type choices are therefore written back only
        ' when the combo box validates, unlike the text and check box bindings here.
        Me.ComboBox2.DataBindings.Add(New Binding("SelectedValue", analysisParam.AnalysisParams_ConcreteData, "CurveType_Compression"))

        Me.ComboBox3.DataBindings.Clear()
        Me.ComboBox3.DataBindings.Add(New Binding("SelectedValue", analysisParam.AnalysisParams_ConcreteData, "CurveType_Tension"))

        'Update reinforcement data
        Me.ComboBox4.DataBindings.Clear()
        Me.ComboBox4.DataBindings.Add(New Binding("SelectedValue", analysisParam.AnalysisParams_ReinforcementData, "CurveType"))

        ' When a binding pushes a different Checked value, the check box raises CheckedChanged.
        ' Its handler then sets the matching limit text box's enabled state. If the new object's
        ' value equals the old one, no event fires and the enabled state is left as it was.
        Me.CheckBox3.DataBindings.Clear()
        Me.CheckBox3.DataBindings.Add(New Binding("Checked", analysisParam.AnalysisParams_ReinforcementData, "IgnoreCompressivePart", True, DataSourceUpdateMode.OnPropertyChanged))

        Me.CheckBox4.DataBindings.Clear()
        Me.CheckBox4.DataBindings.Add(New Binding("Checked", analysisParam.AnalysisParams_ReinforcementData, "Apply_Limit_stress_tension", True, DataSourceUpdateMode.OnPropertyChanged))

        Me.CheckBox5.DataBindings.Clear()
        Me.CheckBox5.DataBindings.Add(New Binding("Checked", analysisParam.AnalysisParams_ReinforcementData, "Apply_Limit_strain_tension", True, DataSourceUpdateMode.OnPropertyChanged))

        Me.CheckBox1.DataBindings.Clear()
        Me.CheckBox1.DataBindings.Add(New Binding("Checked", analysisParam.AnalysisParams_ReinforcementData, "Apply_Limit_stress_compression", True, DataSourceUpdateMode.OnPropertyChanged))

        Me.CheckBox2.DataBindings.Clear()
        Me.CheckBox2.DataBindings.Add(New Binding("Checked", analysisParam.AnalysisParams_ReinforcementData, "Apply_Limit_strain_compression", True, DataSourceUpdateMode.OnPropertyChanged))

        ' The four limit text boxes below are enabled by CheckBox4, CheckBox5, CheckBox1 and
        ' CheckBox2 (the last two also depend on CheckBox3). Their values stay bound even while
        ' the boxes are disabled.
        Dim binding11 As New Binding("Text", analysisParam.AnalysisParams_ReinforcementData, "Limit_stress_tension", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding11.Format, AddressOf FormatDoubleValue
        Me.TextBox6.DataBindings.Clear()
        Me.TextBox6.DataBindings.Add(binding11)

        Dim binding22 As New Binding("Text", analysisParam.AnalysisParams_ReinforcementData, "Limit_strain_tension", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding22.Format, AddressOf FormatDoubleValue
        Me.TextBox7.DataBindings.Clear()
        Me.TextBox7.DataBindings.Add(binding22)

        Dim binding33 As New Binding("Text", analysisParam.AnalysisParams_ReinforcementData, "Limit_stress_compression", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding33.Format, AddressOf FormatDoubleValue
        Me.TextBox5.DataBindings.Clear()
        Me.TextBox5.DataBindings.Add(binding33)

        Dim binding44 As New Binding("Text", analysisParam.AnalysisParams_ReinforcementData, "Limit_strain_compression", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding44.Format, AddressOf FormatDoubleValue
        Me.TextBox4.DataBindings.Clear()
        Me.TextBox4.DataBindings.Add(binding44)

        Dim binding55 As New Binding("Text", analysisParam.AnalysisParams_ReinforcementData, "esu", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding55.Format, AddressOf FormatDoubleValue
        Me.TextBox40.DataBindings.Clear()
        Me.TextBox40.DataBindings.Add(binding55)

        ' From here the text boxes bind to AnalysisParams_ConcreteData, apart from the last two,
        ' which go back to AnalysisParams_ReinforcementData.
        Dim binding6 As New Binding("Text", analysisParam.AnalysisParams_ConcreteData, "ec2", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding6.Format, AddressOf FormatDoubleValue
        Me.TextBox42.DataBindings.Clear()
        Me.TextBox42.DataBindings.Add(binding6)

        Dim binding7 As New Binding("Text", analysisParam.AnalysisParams_ConcreteData, "ecu", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding7.Format, AddressOf FormatDoubleValue
        Me.TextBox43.DataBindings.Clear()
        Me.TextBox43.DataBindings.Add(binding7)

        Dim binding8 As New Binding("Text", analysisParam.AnalysisParams_ConcreteData, "c", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding8.Format, AddressOf FormatDoubleValue
        Me.TextBox44.DataBindings.Clear()
        Me.TextBox44.DataBindings.Add(binding8)

        Dim binding9 As New Binding("Text", analysisParam.AnalysisParams_ConcreteData, "lamda", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding9.Format, AddressOf FormatDoubleValue
        Me.TextBox50.DataBindings.Clear()
        Me.TextBox50.DataBindings.Add(binding9)

        Dim binding10 As New Binding("Text", analysisParam.AnalysisParams_ConcreteData, "fc_confinedFactor", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding10.Format, AddressOf FormatDoubleValue
        Me.TextBox52.DataBindings.Clear()
        Me.TextBox52.DataBindings.Add(binding10)

        Dim binding16 As New Binding("Text", analysisParam.AnalysisParams_ConcreteData, "ec1_confinedFactor", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding16.Format, AddressOf FormatDoubleValue
        Me.TextBox51.DataBindings.Clear()
        Me.TextBox51.DataBindings.Add(binding16)

        Dim binding12 As New Binding("Text", analysisParam.AnalysisParams_ConcreteData, "ec2_confinedFactor", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding12.Format, AddressOf FormatDoubleValue
        Me.TextBox45.DataBindings.Clear()
        Me.TextBox45.DataBindings.Add(binding12)

        Dim binding13 As New Binding("Text", analysisParam.AnalysisParams_ConcreteData, "ecu_confinedFactor", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding13.Format, AddressOf FormatDoubleValue
        Me.TextBox48.DataBindings.Clear()
        Me.TextBox48.DataBindings.Add(binding13)

        ' E and hf belong to the reinforcement data even though they are bound after the concrete
        ' factors.
        Dim binding14 As New Binding("Text", analysisParam.AnalysisParams_ReinforcementData, "E", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding14.Format, AddressOf FormatDoubleValue
        Me.TextBox47.DataBindings.Clear()
        Me.TextBox47.DataBindings.Add(binding14)

        Dim binding15 As New Binding("Text", analysisParam.AnalysisParams_ReinforcementData, "hf", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding15.Format, AddressOf FormatDoubleValue
        Me.TextBox49.DataBindings.Clear()
        Me.TextBox49.DataBindings.Add(binding15)

        ' GetErrors runs only after every binding points at the new object, so any errors it
        ' reports belong to the current parameter set.
        GetErrors()
        RadioPanel4.stopListening = False
    End Sub


#End Region

#Region "Page 3"

    ''' <summary>
    ''' When CheckBox3 is checked, the compression limit check boxes and their text boxes are all
    ''' disabled. In VB, Not binds tighter than And, so this reads (Not CheckBox3.Checked) And (Not
    ''' Locked). For example, with CheckBox3 unchecked, CheckBox2 checked and Locked False, TextBox4
    ''' is enabled. Checking CheckBox3 disables it whatever CheckBox2 holds.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox3.CheckedChanged

        ' CheckBox1 and CheckBox2 keep their checked state while disabled. Unchecking CheckBox3
        ' brings back their text boxes according to those kept values.
        Me.CheckBox1.Enabled = Not Me.CheckBox3.Checked And Not Locked
        Me.CheckBox2.Enabled = Not Me.CheckBox3.Checked And Not Locked

        Me.TextBox4.Enabled = Not Me.CheckBox3.Checked And Me.CheckBox2.Checked And Not Locked
        Me.TextBox5.Enabled = Not Me.CheckBox3.Checked And Me.CheckBox1.Checked And Not Locked

        ' GetErrors is rerun here so error display follows the enable changes.
        Me.GetErrors()
    End Sub

    ''' <summary>
    ''' Only the tension stress limit depends on this box. Locked still overrides it, so a locked
    ''' form never enables TextBox6.
    ''' </summary>
    Private Sub CheckBox4_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox4.CheckedChanged

        Me.TextBox6.Enabled = Me.CheckBox4.Checked And Not Locked

        Me.GetErrors()
    End Sub

    Private Sub CheckBox5_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox5.CheckedChanged
        ' The tension strain limit follows the same rule as the tension stress limit: its own
        ' check box And Not Locked. CheckBox3 plays no part on the tension side.
        Me.TextBox7.Enabled = Me.CheckBox5.Checked And Not Locked

        Me.GetErrors()
    End Sub

    ''' <summary>
    ''' TextBox5 follows CheckBox1, CheckBox3 and Locked here, with the same rule as
    ''' CheckBox3_CheckedChanged.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged

        Me.TextBox5.Enabled = Not Me.CheckBox3.Checked And Me.CheckBox1.Checked And Not Locked

        Me.GetErrors()
    End Sub

    ''' <summary>
    ''' TextBox4 follows CheckBox2, CheckBox3 and Locked here, with the same rule as
    ''' CheckBox3_CheckedChanged.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox2.CheckedChanged

        Me.TextBox4.Enabled = Not Me.CheckBox3.Checked And Me.CheckBox2.Checked And Not Locked

        Me.GetErrors()
    End Sub

    ''' <summary>
    ''' Serves as the Format event handler for every text binding in this file. No Parse handler is
    ''' attached, so text typed back into a box goes through the binding's own conversion to the
    ''' property type.
    ''' </summary>
    Private Sub FormatDoubleValue(ByVal sender As Object, ByVal cevent As System.Windows.Forms.ConvertEventArgs)
        ' The method converts only to string type. Test this using the DesiredType.
        If cevent.DesiredType Is GetType(String) Then
            ' The CType assumes the bound value can convert to Double. Every property bound
            ' through this handler is displayed via Number.ConvertToString.
            cevent.Value = Number.ConvertToString(CType(cevent.Value, Double))
        End If
    End Sub

    ''' <summary>
    ''' Binds the other-material page to the entry chosen in ListBox1. If SelectedItem is Nothing,
    ''' for example because the list is empty, the method exits and the page keeps its previous
    ''' bindings.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim otherMaterial As Parameters.AnalysisParametersOtherMaterial = CType(Me.ListBox1.SelectedItem, Parameters.AnalysisParametersOtherMaterial)
        If otherMaterial Is Nothing Then Exit Sub

        ' The same clear-then-add order as in UpdateControls keeps each control bound to the
        ' selected material only.
        Dim binding1 As New Binding("Text", otherMaterial, "PartialSafetyFactor", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding1.Format, AddressOf FormatDoubleValue
        Me.TextBox31.DataBindings.Clear()
        Me.TextBox31.DataBindings.Add(binding1)

        Me.CheckBox6.DataBindings.Clear()
        ' Each of these check boxes has a CheckedChanged handler below that enables its text
        ' boxes. Unlike the reinforcement handlers, those handlers do not consult Locked.
        Me.CheckBox6.DataBindings.Add(New Binding("Checked", otherMaterial, "StopWhenReachingMaxMinStress", True, DataSourceUpdateMode.OnPropertyChanged))

        Me.CheckBox8.DataBindings.Clear()
        Me.CheckBox8.DataBindings.Add(New Binding("Checked", otherMaterial, "UseWholeStressStrainCurve", True, DataSourceUpdateMode.OnPropertyChanged))

        Me.CheckBox7.DataBindings.Clear()
        Me.CheckBox7.DataBindings.Add(New Binding("Checked", otherMaterial, "StopAtPositiveStressValue", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox9.DataBindings.Clear()
        Me.CheckBox9.DataBindings.Add(New Binding("Checked", otherMaterial, "StopAtNegativeStressValue", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox11.DataBindings.Clear()
        Me.CheckBox11.DataBindings.Add(New Binding("Checked", otherMaterial, "StopAtPositiveStrainValue", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox13.DataBindings.Clear()
        Me.CheckBox13.DataBindings.Add(New Binding("Checked", otherMaterial, "StopAtNegativeStrainValue", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox12.DataBindings.Clear()
        Me.CheckBox12.DataBindings.Add(New Binding("Checked", otherMaterial, "StopPositiveStrainAtDefinedPoint", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox10.DataBindings.Clear()
        Me.CheckBox10.DataBindings.Add(New Binding("Checked", otherMaterial, "StopNegativeStrainAtDefinedPoint", True, DataSourceUpdateMode.OnPropertyChanged))

        Dim binding2 As New Binding("Text", otherMaterial, "PositiveStressValueToStop", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding2.Format, AddressOf FormatDoubleValue
        Me.TextBox32.DataBindings.Clear()
        Me.TextBox32.DataBindings.Add(binding2)

        Dim binding3 As New Binding("Text", otherMaterial, "NegativeStressValueToStop", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding3.Format, AddressOf FormatDoubleValue
        Me.TextBox35.DataBindings.Clear()
        Me.TextBox35.DataBindings.Add(binding3)

        Dim binding4 As New Binding("Text", otherMaterial, "PositiveStrainValueToStop", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding4.Format, AddressOf FormatDoubleValue
        Me.TextBox39.DataBindings.Clear()
        Me.TextBox39.DataBindings.Add(binding4)

        Dim binding5 As New Binding("Text", otherMaterial, "NegativeStrainValueToStop", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding5.Format, AddressOf FormatDoubleValue
        Me.TextBox37.DataBindings.Clear()
        Me.TextBox37.DataBindings.Add(binding5)

        ' The defined-point strain from the fiber under the most positive strain is enabled
        ' together with PositiveStrainLimit. CheckBox12 controls both through TextBox38 and
        ' TextBox36.
        Dim binding6 As New Binding("Text", otherMaterial, "DefinedPointPositiveStrainFromFiberUnderMostPositiveStrain", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding6.Format, AddressOf FormatDoubleValue
        Me.TextBox38.DataBindings.Clear()
        Me.TextBox38.DataBindings.Add(binding6)

        Dim binding7 As New Binding("Text", otherMaterial, "PositiveStrainLimit", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding7.Format, AddressOf FormatDoubleValue
        Me.TextBox36.DataBindings.Clear()
        Me.TextBox36.DataBindings.Add(binding7)

        ' The negative-side pair, TextBox34 and TextBox33, is controlled together by CheckBox10 in
        ' the same way.
        Dim binding8 As New Binding("Text", otherMaterial, "DefinedPointNegativeStrainFromFiberUnderMostNegativeStrain", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding8.Format, AddressOf FormatDoubleValue
        Me.TextBox34.DataBindings.Clear()
        Me.TextBox34.DataBindings.Add(binding8)

        Dim binding9 As New Binding("Text", otherMaterial, "NegativeStrainLimit", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding9.Format, AddressOf FormatDoubleValue
        Me.TextBox33.DataBindings.Clear()
        Me.TextBox33.DataBindings.Add(binding9)

        ' GetErrors runs once the whole page is bound to the selected material.
        GetErrors()
    End Sub

    ''' <summary>
    ''' When UseWholeStressStrainCurve is checked, GroupBox12 is disabled as a whole. This handler
    ''' does not call GetErrors.
    ''' </summary>
    Private Sub CheckBox8_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox8.CheckedChanged

        Me.GroupBox12.Enabled = Not Me.CheckBox8.Checked

    End Sub

    ''' <summary>
    ''' Enables the positive stress stop value only while its stop option is checked. The same
    ''' one-to-one pattern is used for the next three handlers.
    ''' </summary>
    Private Sub CheckBox7_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox7.CheckedChanged
        Me.TextBox32.Enabled = Me.CheckBox7.Checked
    End Sub

    ''' <summary>
    ''' TextBox35 holds NegativeStressValueToStop and follows CheckBox9, bound to
    ''' StopAtNegativeStressValue.
    ''' </summary>
    Private Sub CheckBox9_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox9.CheckedChanged
        Me.TextBox35.Enabled = Me.CheckBox9.Checked
    End Sub

    ''' <summary>
    ''' TextBox39 holds PositiveStrainValueToStop and follows CheckBox11, bound to
    ''' StopAtPositiveStrainValue.
    ''' </summary>
    Private Sub CheckBox11_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox11.CheckedChanged
        Me.TextBox39.Enabled = Me.CheckBox11.Checked
    End Sub

    ''' <summary>
    ''' TextBox37 holds NegativeStrainValueToStop and follows CheckBox13, bound to
    ''' StopAtNegativeStrainValue.
    ''' </summary>
    Private Sub CheckBox13_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox13.CheckedChanged
        Me.TextBox37.Enabled = Me.CheckBox13.Checked
    End Sub

    ''' <summary>
    ''' One check box controls two text boxes here: the defined positive-strain point and
    ''' PositiveStrainLimit.
    ''' </summary>
    Private Sub CheckBox12_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox12.CheckedChanged
        Me.TextBox36.Enabled = Me.CheckBox12.Checked
        Me.TextBox38.Enabled = Me.CheckBox12.Checked
    End Sub

    ''' <summary>
    ''' This is the negative-side counterpart of CheckBox12. It enables NegativeStrainLimit and the
    ''' defined negative-strain point together.
    ''' </summary>
    Private Sub CheckBox10_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox10.CheckedChanged
        Me.TextBox33.Enabled = Me.CheckBox10.Checked
        Me.TextBox34.Enabled = Me.CheckBox10.Checked
    End Sub

#End Region

End Class
