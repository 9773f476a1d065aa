' Validates the analysis parameters form and keeps its dependent controls in step. GetErrors
' clears ErrorProvider1 and re-runs all range checks from scratch, and the input handlers call it
' after text box validation, combo box and check box changes, and applying defaults. Which checks
' run depends on the current regulation, on panel visibility set by the ComboBox2 handler, and on
' several check boxes, so visibility must be updated before GetErrors runs. ErrorProvider1's
' Changed event then enables or disables Button1, Button4 and the set selectors. The name box
' cancels focus changes while it has an error and, once validated, re-sorts the sets by name and
' reselects the edited one.
Imports Parameters
Imports System.ComponentModel

Partial Public Class AnalysisParametersForm
    Inherits System.Windows.Forms.Form


#Region "Methods"
    ''' <summary>
    ''' Recomputes every error from the current control values. The Clear comes first so that a
    ''' corrected box loses its old message; without it, errors from an earlier pass would stay.
    ''' Each range check tests IsNumeric first, so empty or non-numeric text raises no error here,
    ''' and the text is converted to a number when it is compared. TextBox42 can receive two
    ''' messages in one pass, and the later ecu comparison overrides the earlier one.
    ''' </summary>
    Private Sub GetErrors()
        ErrorProvider1.Clear()

        ' Find if there are more than one Analysis Parameters set with the same name
        Dim sameNames = analysisParametersNames.FindAll(Function(otherName) otherName = TextBox1.Text)

        ' A single match is accepted, but two or more sets whose Name equals the box text flag the
        ' name box.
        If sameNames.Count > 1 Then
            Me.ErrorProvider1.SetError(TextBox1, "An Analysis Parameters Set with the same name has already been defined.")
        End If

        ' The regulation checks run only when a regulation object exists and is not None. The
        ' safety factor and tension stiffening checks after this block run in either case. Inside
        ' it, most strain and factor checks also require their panel to be visible, so fields
        ' hidden for the current curve type carry no error.
        If Not RCCRegulation Is Nothing Then
            If Not RCCRegulation.Regulation = ReinforcedConcreteCode.None Then
                'err from ShortParameters Control
                If Panel14.Visible And IsNumeric(TextBox43.Text) Then
                    ' The accepted range is -0.1 <= value < 0. For example, -0.0035 passes, 0
                    ' fails the first test and -0.2 fails the second.
                    If TextBox43.Text >= 0 Then
                        Me.ErrorProvider1.SetError(TextBox43, "Value should be negative.")
                    ElseIf TextBox43.Text < -0.1 Then
                        Me.ErrorProvider1.SetError(TextBox43, "Ultimate concrete strain cannot be less that -0.1.")
                    End If
                End If

                ' TextBox42 uses the same negative range as TextBox43, and the ecu comparison
                ' further down may override its message.
                If Panel16.Visible And IsNumeric(TextBox42.Text) Then
                    If TextBox42.Text >= 0 Then
                        Me.ErrorProvider1.SetError(TextBox42, "Value should be negative.")
                    ElseIf TextBox42.Text < -0.1 Then
                        Me.ErrorProvider1.SetError(TextBox42, "Concrete strain cannot be less that -0.1.")
                    End If
                End If

                If Panel17.Visible And IsNumeric(TextBox44.Text) Then
                    ' Both ends are allowed, so 0 and 1 pass while -0.1 and 1.2 fail.
                    If TextBox44.Text < 0 Or TextBox44.Text > 1 Then
                        Me.ErrorProvider1.SetError(TextBox44, "Factor should be between 0 and 1.")
                    End If
                End If

                If Panel23.Visible And IsNumeric(TextBox50.Text) Then
                    ' Zero is excluded here but 1 is allowed, so 0 fails and 1 passes.
                    If TextBox50.Text <= 0 Or TextBox50.Text > 1 Then
                        Me.ErrorProvider1.SetError(TextBox50, "Factor should be positive and less than 1.")
                    End If
                End If
                'err from ShortParameters Control
                'err from ShortParameters Control
                If Panel18.Visible And IsNumeric(TextBox52.Text) Then
                    ' Amplification factors only need to be non-negative, and zero is accepted.
                    If TextBox52.Text < 0 Then
                        Me.ErrorProvider1.SetError(TextBox52, "Amplification factor cannot be negative.")
                    End If
                End If

                If Panel19.Visible And IsNumeric(TextBox51.Text) Then
                    If TextBox51.Text < 0 Then
                        Me.ErrorProvider1.SetError(TextBox51, "Amplification factor cannot be negative.")
                    End If
                End If

                If Panel20.Visible And IsNumeric(TextBox45.Text) Then
                    If TextBox45.Text < 0 Then
                        Me.ErrorProvider1.SetError(TextBox45, "Amplification factor cannot be negative.")
                    End If
                End If

                If Panel21.Visible And IsNumeric(TextBox48.Text) Then
                    If TextBox48.Text < 0 Then
                        Me.ErrorProvider1.SetError(TextBox48, "Amplification factor cannot be negative.")
                    End If
                End If
                'err from ShortParameters Control
                'err from ShortParameters Control
                'ecu2 should be less than ecu---------------
                If ComboBox2.SelectedIndex = 3 Or ComboBox2.SelectedIndex = 4 Or ComboBox2.SelectedIndex = 5 Then
                    ' For curve indexes 3 to 5, TextBox42 must be greater than TextBox43. Both are
                    ' negative strains, so the first must lie closer to zero. With ecu -0.0035, a
                    ' value of -0.002 passes (-0.002 <= -0.0035 is false), while -0.004 fails. The
                    ' test depends only on the curve index, not on panel visibility.
                    If IsNumeric(TextBox42.Text) And IsNumeric(TextBox43.Text) Then
                        If CDbl(TextBox42.Text) <= CDbl(TextBox43.Text) Then
                            Me.ErrorProvider1.SetError(TextBox42, "Strain should be greater than ecu.")
                        End If
                    End If
                End If

                'STEEL ELASTICITY MODULUS--------------------
                If IsNumeric(TextBox47.Text) Then
                    ' The modulus must be positive before yield strains are computed, because it
                    ' is the divisor in the loop below.
                    If TextBox47.Text <= 0 Then
                        Me.ErrorProvider1.SetError(TextBox47, "Elasticity modulus should be positive.")
                    Else
                        If IsNumeric(TextBox40.Text) Then
                            ' This collects the names of materials whose yield strain exceeds the
                            ' entered ultimate strain.
                            Dim nameOfMaterials As String = ""
                            Dim ElasticityModulus As Double = TextBox47.Text
                            Dim eps_su As Double = TextBox40.Text
                            For Each rm In reinMaterials
                                ' The entered modulus is read in each material's own modulus unit
                                ' and converted to MPa, and fy is converted to MPa the same way,
                                ' so the ratio has no unit.
                                Dim ElasticityModulus_MPa = UnitsConverter.ConvertStress(ElasticityModulus, rm.units.ElastisityModulus, UnitsEnums.getStress_MPa)
                                ' For example, fy 500 MPa and E 200000 MPa give eps_y = 0.0025.
                                ' With eps_su = 0.002 the material is listed; with 0.01 it is not.
                                Dim eps_y = UnitsConverter.ConvertStress(rm.fy, rm.units.Stress, UnitsEnums.getStress_MPa) / ElasticityModulus_MPa
                                If eps_y > eps_su Then
                                    nameOfMaterials += rm.NameUI & ", "
                                End If
                            Next
                            ' This strips the trailing separator, so "B500, S400, " becomes "B500,
                            ' S400".
                            If Not nameOfMaterials = "" Then nameOfMaterials = nameOfMaterials.Remove(nameOfMaterials.Length - 2, 2)
                            ' A negative strain is reported on its own. A negative eps_su would
                            ' also place every material with positive fy in the list, so the
                            ' ElseIf keeps the single, clearer message.
                            If TextBox40.Text < 0 Then
                                Me.ErrorProvider1.SetError(TextBox40, "Strain should be positive.")
                            ElseIf Not nameOfMaterials = "" Then
                                Me.ErrorProvider1.SetError(TextBox40, "Ultimate strain value should be greater than yield strain. This condition is not satisfied for the following material(s): " + nameOfMaterials)
                            End If
                        End If
                    End If
                End If

                'purlpley factor for biaxial buckling------------------
                If ComboBox4.SelectedIndex = 1 Then
                    ' This check matches the ComboBox4 handler, which shows TextBox49 only for
                    ' index 1. Values of 1 or more pass.
                    If IsNumeric(TextBox49.Text) Then
                        If TextBox49.Text < 1 Then
                            Me.ErrorProvider1.SetError(TextBox49, "Factor should not be less than 1.")
                        End If
                    End If
                End If

                'SEAMA errors
                If CheckBox4.Checked Then
                    If IsNumeric(TextBox6.Text) Then
                        ' TextBox6 is checked only while CheckBox4 is ticked, and zero is
                        ' accepted.
                        If TextBox6.Text < 0 Then Me.ErrorProvider1.SetError(TextBox6, "Stress should be positive.")
                    End If
                End If

                If CheckBox5.Checked Then
                    If IsNumeric(TextBox7.Text) Then
                        ' TextBox7 follows the same rule under CheckBox5: zero or more passes.
                        If TextBox7.Text < 0 Then Me.ErrorProvider1.SetError(TextBox7, "Strain should be positive.")
                    End If
                End If

                ' TextBox5 and TextBox4 are checked only when CheckBox3 is clear and their own box
                ' is ticked. The test is > 0, so zero passes.
                If Not CheckBox3.Checked And CheckBox1.Checked Then
                    If IsNumeric(TextBox5.Text) Then
                        If TextBox5.Text > 0 Then Me.ErrorProvider1.SetError(TextBox5, "Stress should be negative.")
                    End If
                End If

                If Not CheckBox3.Checked And CheckBox2.Checked Then
                    If IsNumeric(TextBox4.Text) Then
                        If TextBox4.Text > 0 Then Me.ErrorProvider1.SetError(TextBox4, "Strain should be negative.")
                    End If
                End If
                'SEAMA errors

                If Panel1.Visible Then
                    If IsNumeric(TextBox2.Text) Then
                        ' Reduction factors must lie in (0, 1]. For example, 0.65 and 1 pass,
                        ' while 0 and 1.2 fail.
                        If TextBox2.Text <= 0 Or TextBox2.Text > 1 Then Me.ErrorProvider1.SetError(TextBox2, "Strength reduction factor should be between 0 and 1.")
                    End If
                    If IsNumeric(TextBox3.Text) Then
                        If TextBox3.Text <= 0 Or TextBox3.Text > 1 Then Me.ErrorProvider1.SetError(TextBox3, "Strength reduction factor should be between 0 and 1.")
                    End If
                End If

                If Panel2.Visible Then
                    If IsNumeric(TextBox8.Text) Then
                        If TextBox8.Text <= 0 Or TextBox8.Text > 1 Then Me.ErrorProvider1.SetError(TextBox8, "Strength reduction factor should be between 0 and 1.")
                    End If
                    If IsNumeric(TextBox9.Text) Then
                        If TextBox9.Text <= 0 Or TextBox9.Text > 1 Then Me.ErrorProvider1.SetError(TextBox9, "Strength reduction factor should be between 0 and 1.")
                    End If
                End If

                If Panel3.Visible Then
                    If IsNumeric(TextBox10.Text) Then
                        If TextBox10.Text <= 0 Or TextBox10.Text > 1 Then Me.ErrorProvider1.SetError(TextBox10, "Strength reduction factor should be between 0 and 1.")
                    End If
                    If IsNumeric(TextBox11.Text) Then
                        If TextBox11.Text <= 0 Or TextBox11.Text > 1 Then Me.ErrorProvider1.SetError(TextBox11, "Strength reduction factor should be between 0 and 1.")
                    End If
                End If

                If Panel4.Visible Then
                    If IsNumeric(TextBox12.Text) Then
                        ' Partial factors must be at least 1. For example, 1.5 passes and 0.9
                        ' fails.
                        If TextBox12.Text < 1 Then Me.ErrorProvider1.SetError(TextBox12, "Partial strength factor should be greater or equal to 1.")
                    End If
                    If IsNumeric(TextBox13.Text) Then
                        If TextBox13.Text < 1 Then Me.ErrorProvider1.SetError(TextBox13, "Partial strength factor should be greater or equal to 1.")
                    End If
                End If

                If Panel5.Visible Then
                    If IsNumeric(TextBox14.Text) Then
                        If TextBox14.Text < 1 Then Me.ErrorProvider1.SetError(TextBox14, "Partial strength factor should be greater or equal to 1.")
                    End If
                    If IsNumeric(TextBox15.Text) Then
                        If TextBox15.Text < 1 Then Me.ErrorProvider1.SetError(TextBox15, "Partial strength factor should be greater or equal to 1.")
                    End If
                End If

                If Panel6.Visible Then
                    If IsNumeric(TextBox55.Text) Then
                        ' Panel6 holds three reduction factors, and all three use the (0, 1] rule.
                        If TextBox55.Text <= 0 Or TextBox55.Text > 1 Then
                            Me.ErrorProvider1.SetError(TextBox55, "Strength reduction factor should be between 0 and 1.")
                        End If
                    End If
                    If IsNumeric(TextBox16.Text) Then
                        If TextBox16.Text <= 0 Or TextBox16.Text > 1 Then Me.ErrorProvider1.SetError(TextBox16, "Strength reduction factor should be between 0 and 1.")
                    End If
                    If IsNumeric(TextBox17.Text) Then
                        If TextBox17.Text <= 0 Or TextBox17.Text > 1 Then Me.ErrorProvider1.SetError(TextBox17, "Strength reduction factor should be between 0 and 1.")
                    End If
                End If

                If Panel7.Visible Then
                    If IsNumeric(TextBox18.Text) Then
                        If TextBox18.Text < 1 Then Me.ErrorProvider1.SetError(TextBox18, "Partial strength factor should be greater or equal to 1.")
                    End If
                    If IsNumeric(TextBox19.Text) Then
                        If TextBox19.Text < 1 Then Me.ErrorProvider1.SetError(TextBox19, "Partial strength factor should be greater or equal to 1.")
                    End If
                End If

                If Panel8.Visible Then
                    If IsNumeric(TextBox22.Text) Then
                        ' Panel8 applies the same rule of 1 or more as Panels 4, 5 and 7.
                        If TextBox22.Text < 1 Then Me.ErrorProvider1.SetError(TextBox22, "Partial strength factor should be greater or equal to 1.")
                    End If
                    If IsNumeric(TextBox23.Text) Then
                        If TextBox23.Text < 1 Then Me.ErrorProvider1.SetError(TextBox23, "Partial strength factor should be greater or equal to 1.")
                    End If
                End If

                If Panel9.Visible Then
                    If IsNumeric(TextBox24.Text) Then
                        If TextBox24.Text <= 0 Or TextBox24.Text > 1 Then Me.ErrorProvider1.SetError(TextBox24, "Strength reduction factor should be between 0 and 1.")
                    End If
                    If IsNumeric(TextBox25.Text) Then
                        If TextBox25.Text <= 0 Or TextBox25.Text > 1 Then Me.ErrorProvider1.SetError(TextBox25, "Strength reduction factor should be between 0 and 1.")
                    End If
                End If

                If Panel10.Visible Then
                    ' Panel10's four factors each use the (0, 1] rule.
                    If IsNumeric(TextBox26.Text) Then
                        If TextBox26.Text <= 0 Or TextBox26.Text > 1 Then Me.ErrorProvider1.SetError(TextBox26, "Strength reduction factor should be between 0 and 1.")
                    End If
                    If IsNumeric(TextBox27.Text) Then
                        If TextBox27.Text <= 0 Or TextBox27.Text > 1 Then Me.ErrorProvider1.SetError(TextBox27, "Strength reduction factor should be between 0 and 1.")
                    End If
                    If IsNumeric(TextBox28.Text) Then
                        If TextBox28.Text <= 0 Or TextBox28.Text > 1 Then Me.ErrorProvider1.SetError(TextBox28, "Strength reduction factor should be between 0 and 1.")
                    End If
                    If IsNumeric(TextBox29.Text) Then
                        If TextBox29.Text <= 0 Or TextBox29.Text > 1 Then Me.ErrorProvider1.SetError(TextBox29, "Strength reduction factor should be between 0 and 1.")
                    End If
                End If
            End If
        End If

        ' This check sits outside the regulation block, so it runs even when no regulation is set.
        ' For example, 1.0 passes and 0.95 fails.
        If IsNumeric(TextBox31.Text) Then
            If TextBox31.Text < 1 Then Me.ErrorProvider1.SetError(TextBox31, "Safety factor cannot be less than 1.")
        End If

        'tension stiffeninningggggg-------------------
        If CheckBox8.Checked = False Then
            ' All tension stiffening checks are skipped while CheckBox8 is ticked, and each value
            ' is checked only when its own box is ticked. TextBox32, TextBox39 and TextBox36 must
            ' not be negative, while TextBox35, TextBox37 and TextBox33 must not be positive. Zero
            ' is accepted in every case.
            If CheckBox7.Checked Then
                If IsNumeric(TextBox32.Text) Then
                    If TextBox32.Text < 0 Then Me.ErrorProvider1.SetError(TextBox32, "Stress should be positive.")
                End If
            End If
            If CheckBox9.Checked Then
                If IsNumeric(TextBox35.Text) Then
                    If TextBox35.Text > 0 Then Me.ErrorProvider1.SetError(TextBox35, "Stress should be negative.")
                End If
            End If
            If CheckBox11.Checked Then
                If IsNumeric(TextBox39.Text) Then
                    If TextBox39.Text < 0 Then Me.ErrorProvider1.SetError(TextBox39, "Strain should be positive.")
                End If
            End If
            If CheckBox13.Checked Then
                If IsNumeric(TextBox37.Text) Then
                    If TextBox37.Text > 0 Then Me.ErrorProvider1.SetError(TextBox37, "Strain should be negative.")
                End If
            End If
            If CheckBox12.Checked Then
                If IsNumeric(TextBox36.Text) Then
                    If TextBox36.Text < 0 Then Me.ErrorProvider1.SetError(TextBox36, "Strain should be positive.")
                End If
            End If
            If CheckBox10.Checked Then
                If IsNumeric(TextBox33.Text) Then
                    If TextBox33.Text > 0 Then Me.ErrorProvider1.SetError(TextBox33, "Strain should be negative.")
                End If
            End If
        End If
        'tension stiffeninningggggg-----------------------------
    End Sub

    ''' <summary>
    ''' Builds the names in list order on every call, so renames are seen immediately.
    ''' </summary>
    Private Function analysisParametersNames() As List(Of String)

        Dim names As New List(Of String)
        For Each item In list_AnalysisParams
            names.Add(item.Name)
        Next
        Return names
    End Function

    ''' <summary>
    ''' Selecting another set re-runs all checks against what the controls now show.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        GetErrors()
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' The name is read before sorting, so the lookup uses the text the user left in the box.
        Dim s As String = TextBox1.Text
        ' The sort is by the Name property, found through TypeDescriptor, in ascending order.
        list_AnalysisParams.Sort(TypeDescriptor.GetProperties(GetType(AnalysisParameters))("Name"), System.ComponentModel.ListSortDirection.Ascending)
        ' Setting SelectedIndex to a different value raises ComboBox1's change handler, which runs
        ' GetErrors again.
        ComboBox1.SelectedIndex = list_AnalysisParams.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(AnalysisParameters))("Name"), s)
    End Sub

    Private Sub TextBox1_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TextBox1.Validating
        ' Cancelling keeps the focus in the name box for as long as ErrorProvider1 reports an
        ' error on it.
        If Me.ErrorProvider1.HasErrors(TextBox1) Then
            e.Cancel = True
        End If
    End Sub

    Private Sub TextBoxes_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated, TextBox3.Validated, TextBox7.Validated, TextBox6.Validated, TextBox4.Validated, TextBox5.Validated, TextBox8.Validated, TextBox9.Validated, TextBox10.Validated, TextBox11.Validated, TextBox12.Validated, TextBox13.Validated, TextBox14.Validated, TextBox15.Validated, TextBox16.Validated, TextBox17.Validated, TextBox18.Validated, TextBox19.Validated, TextBox20.Validated, TextBox21.Validated, TextBox22.Validated, TextBox23.Validated, TextBox24.Validated, TextBox25.Validated, TextBox26.Validated, TextBox27.Validated, TextBox28.Validated, TextBox29.Validated, TextBox31.Validated, TextBox32.Validated, TextBox33.Validated, TextBox34.Validated, TextBox35.Validated, TextBox36.Validated, TextBox37.Validated, TextBox38.Validated, TextBox39.Validated, TextBox40.Validated, TextBox44.Validated, TextBox43.Validated, TextBox49.Validated, TextBox47.Validated, TextBox30.Validated, TextBox51.Validated, TextBox52.Validated, TextBox55.Validated, TextBox45.Validated, TextBox48.Validated, TextBox50.Validated, TextBox42.Validated
        ' A single handler serves the numeric boxes. Because a full pass runs each time, errors
        ' that depend on two boxes, such as TextBox42 against TextBox43, update together.
        GetErrors()
    End Sub

    Private Sub ErrorProvider1_Changed(ByVal sender As Object, ByVal hasErrros As Boolean) Handles ErrorProvider1.Changed
        ' Comparison binds tighter than And, so this reads as (HasErrors = False) And (Locked =
        ' False). With no errors and Locked True, it gives True And False, and the button is
        ' disabled.
        Me.Button1.Enabled = Me.ErrorProvider1.HasErrors = False And Locked = False
        Me.Button4.Enabled = Me.ErrorProvider1.HasErrors = False And Locked = False
        ' The selectors depend only on errors and not on Locked, so switching sets stays blocked
        ' while any box shows an error.
        Me.ComboBox1.Enabled = Me.ErrorProvider1.HasErrors = False
        Me.ListBox1.Enabled = Me.ErrorProvider1.HasErrors = False
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The order matters: defaults are written into the current set, the controls are rebound,
        ' and only then are the checks run. Checking earlier would test the old text.
        ApplyDefaultValues()
        ' Mono's binding does not follow the set's PropertyChanged, so the boxes are bound anew.
        UpdateControls()
        GetErrors()
    End Sub

    Private Sub Button5_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.MouseHover
        RCCRegulation.name()
        ' A Static local creates one ToolTip per form instance and reuses it on later hovers.
        ' Passing components adds it to that container, so Dispose releases it.
        Static hoverToolTip As New ToolTip(components)
        hoverToolTip.SetToolTip(Me.Button5, "The default values according to " & RCCRegulation.name() & " are applied. Stress-strain curve types are not changed. Reduction/Partial safety factors are set to 1.0 in case of SLS Analysis Parameters set.")
    End Sub

    Private Sub ApplyDefaultValues()
        ' The defaults depend on the regulation, minFc_concrete and Units, and they are written
        ' into the set under the currency manager's current position.
        CType(m_CurrencyManager.Current, AnalysisParameters).ApplyDefaultValues(RCCRegulation.Regulation, minFc_concrete, Units)
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' The picture index equals the combo index, so ImageList1 needs one image for each curve
        ' type.
        Me.PictureBox1.Image = Me.ImageList1.Images.Item(Me.ComboBox2.SelectedIndex)

        Dim current As AnalysisParameters = m_CurrencyManager.Current
        ' Every optional panel is hidden first, and then each branch shows only the panels its
        ' curve type uses. Panel23 is the default and is hidden only for index 0.
        Panel19.Visible = False
        Panel16.Visible = False
        Panel20.Visible = False
        Panel14.Visible = False
        Panel17.Visible = False
        Panel18.Visible = False
        Panel21.Visible = False
        Panel22.Visible = False
        Panel23.Visible = True
        ' Panel15 appears only for index 0.
        Me.Panel15.Visible = Me.ComboBox2.SelectedIndex = 0

        If Me.ComboBox2.SelectedIndex = 0 Then
            ' Index 0 shows Panel22 in place of Panel23.
            Panel22.Visible = True
            Panel23.Visible = False

        ElseIf Me.ComboBox2.SelectedIndex = 1 Then 'EC2-EC3-EC8
            Me.Label41.Text = "max axial strain factor"
            Me.Label38.Text = "max axial strain"
            ' Indexes 1 and 2 use a taller Panel16 with the box lower down, under the "max axial
            ' strain" labels. Indexes 3 and 4 use the compact layout.
            Me.Panel16.Height = 50
            Me.TextBox42.Location = New System.Drawing.Point(39, 23)
            Label41.Text = "max axial strain factor"
            Me.Panel16.Visible = True
            Me.Panel20.Visible = True
            Me.Panel14.Visible = True
            Me.Panel18.Visible = True
            Me.Panel21.Visible = True

        ElseIf Me.ComboBox2.SelectedIndex = 2 Then 'Eurocode = Parabolic
            Me.Label41.Text = "max axial strain factor"
            Me.Label38.Text = "max axial strain"
            Me.Panel16.Height = 50
            Me.TextBox42.Location = New System.Drawing.Point(39, 23)
            Me.Panel16.Visible = True
            Me.Panel20.Visible = True
            Me.Panel14.Visible = True
            Me.Panel18.Visible = True
            Me.Panel21.Visible = True

        ElseIf Me.ComboBox2.SelectedIndex = 3 Then
            Me.Label41.Text = "ec2 factor"
            Me.Label38.Text = "ec2"
            Me.Panel16.Height = 28
            Me.TextBox42.Location = New System.Drawing.Point(39, 4)
            Me.Panel16.Visible = True
            Me.Panel20.Visible = True
            Me.Panel14.Visible = True
            Me.Panel18.Visible = True
            Me.Panel21.Visible = True

        ElseIf Me.ComboBox2.SelectedIndex = 4 Then
            Me.Label41.Text = "ec2 factor"
            Me.Label38.Text = "ec2"
            Me.Panel16.Height = 28
            Me.TextBox42.Location = New System.Drawing.Point(39, 4)
            Me.Panel16.Visible = True
            Me.Panel20.Visible = True
            Me.Panel14.Visible = True
            ' Index 4 is the only type that shows Panel17, and with it the TextBox44 factor check.
            Me.Panel17.Visible = True
            Me.Panel18.Visible = True
            Me.Panel21.Visible = True


        ElseIf Me.ComboBox2.SelectedIndex = 5 Then

            ' Indexes 5 to 7 leave Panel14 and Panel16 hidden, so their strain range checks are
            ' skipped. Index 6 shows Panel19 where 5 and 7 show Panel20.
            Me.Label41.Text = "ec2 factor"
            Me.Panel20.Visible = True
            Me.Panel18.Visible = True
            Me.Panel21.Visible = True

        ElseIf Me.ComboBox2.SelectedIndex = 6 Then
            Me.Panel19.Visible = True
            Me.Panel18.Visible = True
            Me.Panel21.Visible = True

        ElseIf Me.ComboBox2.SelectedIndex = 7 Then
            Me.Label41.Text = "ec2 factor"
            Me.Panel20.Visible = True
            Me.Panel18.Visible = True
            Me.Panel21.Visible = True

        End If
        ' GetErrors runs after the visibility changes, so fields that have just been hidden drop
        ' their errors.
        GetErrors()
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' The factor box and its label share one visibility rule with the TextBox49 check in
        ' GetErrors.
        TextBox49.Visible = (Me.ComboBox4.SelectedIndex = 1)
        Label45.Visible = (Me.ComboBox4.SelectedIndex = 1)

        GetErrors()
        Me.PictureBox2.Image = Me.ImageList2.Images.Item(Me.ComboBox4.SelectedIndex)
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        ' ComboBox3 only triggers a fresh check pass.
        GetErrors()
    End Sub

    Private Sub CheckBoxes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged, CheckBox8.CheckedChanged, CheckBox7.CheckedChanged, CheckBox9.CheckedChanged, CheckBox10.CheckedChanged, CheckBox11.CheckedChanged, CheckBox12.CheckedChanged, CheckBox13.CheckedChanged
        ' These check boxes switch individual checks on or off, so each toggle re-runs the full
        ' pass.
        GetErrors()
    End Sub

    Private Sub AnalysisParametersForm_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked
        Call HelpRequest()
        ' Setting Cancel stops the form from entering its default help mode once the help file has
        ' been opened.
        e.Cancel = True
    End Sub

    Private Sub AnalysisParametersForm_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        ' The F1 key reaches the same help topic as the title bar button.
        Call HelpRequest()
    End Sub

    Private Sub HelpRequest()
        ' The help file is expected in the application's startup folder, and the call opens the
        ' form's own topic page.
        System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath + "\CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "analysisparametersform.htm")
    End Sub

#End Region

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Container components are released only during an explicit dispose, not during
            ' finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Dispose sits in Finally, so it still runs if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
