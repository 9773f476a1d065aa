' Edits a reinforced concrete design code choice and its options, including the reinforcement
' ratio limits. Load maps the incoming Regulation's code to a combo box index while bLoading is
' set, so the selection handler rebinds that object instead of replacing it. On later selection
' changes, a fresh regulation of the chosen type replaces it, inherits the ratio-limit settings,
' and is bound to the option panels and text boxes that code uses. The form then resizes to the
' visible groups. The user-defined ratios are rechecked whenever a ratio box validates or the
' limit type changes.
Imports Parameters
Imports NumberFormatter
Imports GeneralTools

Public Class RCRegulationForm
    ''' <summary>
    ''' When set before the form is shown, Load disables the options, the code selector and Button1,
    ''' leaving the form read-only.
    ''' </summary>
    Public Locked As Boolean = False
    ''' <summary>
    ''' Edited in place and read back by the caller after closing; if it is Nothing on entry, Load
    ''' creates an RCC_None.
    ''' </summary>
    Public Regulation As ReinforcedConcreteRegulation = Nothing
    Public allMaterialsList As SortableBindingList(Of MaterialBaseClass)

    Private Sub RCRegulationForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing without a button that set DialogResult leaves it at None; mapping that to Cancel
        ' gives the caller a definite answer.
        If Me.DialogResult = System.Windows.Forms.DialogResult.None Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If
    End Sub
    ''' <summary>
    ''' True only while Load picks the initial index, so the SelectedIndexChanged handler keeps the
    ''' passed-in Regulation instead of creating a default one.
    ''' </summary>
    Dim bLoading As Boolean
    Private Sub RCRegulationForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        bLoading = True
        If Locked Then
            FlowLayoutPanel1.Enabled = False
            ComboBox1.Enabled = False
            GroupBox7.Enabled = False
            Button1.Enabled = False
        End If

        If Regulation Is Nothing Then
            Regulation = New RCC_None()
            ComboBox1.SelectedIndex = 0
        Else
            ' These indices must follow ComboBox1's item order, because the handler dispatches on
            ' the item text. A code not listed here leaves the selection unset, and no panels get
            ' bound.
            Select Case Regulation.Regulation
                Case ReinforcedConcreteCode.None
                    ComboBox1.SelectedIndex = 0
                Case ReinforcedConcreteCode.AASHTO_LRFD_2017
                    ComboBox1.SelectedIndex = 1
                Case ReinforcedConcreteCode.UBC97
                    ComboBox1.SelectedIndex = 2
                Case ReinforcedConcreteCode.AS_3600_18
                    ComboBox1.SelectedIndex = 3
                Case ReinforcedConcreteCode.IS_456_2000
                    ComboBox1.SelectedIndex = 4
                Case ReinforcedConcreteCode.ACI_318_19
                    ComboBox1.SelectedIndex = 5
                Case ReinforcedConcreteCode.BS_8110_97
                    ComboBox1.SelectedIndex = 6
                Case ReinforcedConcreteCode.CSA_A233_19
                    ComboBox1.SelectedIndex = 7
                Case ReinforcedConcreteCode.EUROCODE_2_2004
                    ComboBox1.SelectedIndex = 8
                Case ReinforcedConcreteCode.NZS_3101_2006
                    ComboBox1.SelectedIndex = 9
                Case ReinforcedConcreteCode.CP_65_1999
                    ComboBox1.SelectedIndex = 10
                Case Else
            End Select
        End If
        bLoading = False

        Tools.CenterButtonsOnControl(Me, Button1, Button2)
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        ' Every code-specific group is hidden first, and each Case below shows only the groups its
        ' code uses.
        GroupBox2.Visible = False
        GroupBox3.Visible = False
        GroupBox4.Visible = False
        GroupBox5.Visible = False
        GroupBox6.Visible = False
        GroupBox8.Visible = False

        ' The clone is taken before any replacement so the ratio-limit settings survive a change
        ' of code. For example, a user-defined minimum of 0.01 and maximum of 0.04 stay 0.01 and
        ' 0.04 after switching codes.
        Dim backupRegulation = Me.Regulation.Clone()

        ' The match is on display text, so renaming an item makes it match no Case, and no panels
        ' are shown.
        Select Case ComboBox1.Text
            Case "None"
                If Not bLoading Then Regulation = New RCC_None()
                ' VB Select Case never falls through; the GoTo lands where the end of the Select
                ' would anyway.
                GoTo RefreshList

            Case "AASHTO LRFD 2017"
                If Not bLoading Then Regulation = New RCC_AASHTO_LRFD_2017()
                ' Every panel bound in these Cases edits the same Regulation object; the code
                ' decides which panels appear.
                RadioPanel1.DataSource = Regulation
                GroupBox2.Visible = True

                RadioPanel2.DataSource = Regulation
                GroupBox3.Visible = True


            Case "UBC 1997"
                If Not bLoading Then Regulation = New RCC_UBC97()

                RadioPanel2.DataSource = Regulation
                GroupBox3.Visible = True

                RadioPanel5.DataSource = Regulation
                GroupBox6.Visible = True

            Case "AS 3600 2018"
                If Not bLoading Then Regulation = New RCC_AS_3600_18()


                RadioPanel7.DataSource = Regulation
                GroupBox8.Visible = True

            Case "IS 456 2000"
                If Not bLoading Then Regulation = New RCC_IS_456_2000()

                RadioPanel2.DataSource = Regulation
                GroupBox3.Visible = True
            Case "ACI 318 2019"
                If Not bLoading Then Regulation = New RCC_ACI_318_05()

                RadioPanel2.DataSource = Regulation
                GroupBox3.Visible = True

                RadioPanel5.DataSource = Regulation
                GroupBox6.Visible = True
            Case "BS 8110 1997"
                If Not bLoading Then Regulation = New RCC_BS_8110_97()
                GoTo RefreshList
            Case "CSA A23.3 2019"
                If Not bLoading Then Regulation = New RCC_CSA_A233_19()

                RadioPanel2.DataSource = Regulation
                GroupBox3.Visible = True

                RadioPanel4.DataSource = Regulation
                GroupBox5.Visible = True
            Case "EUROCODE 2 2004"
                If Not bLoading Then Regulation = New RCC_EUROCODE_2_2004()
                GoTo RefreshList
            Case "NZS 3101 2006"
                If Not bLoading Then Regulation = New RCC_NZS_3101_06()

                RadioPanel3.DataSource = Regulation
                GroupBox4.Visible = True
            Case "CP 65 1999"
                If Not bLoading Then Regulation = New RCC_CP_65_1999()
        End Select

RefreshList:
        Regulation.ReinforcementRatioLimitsType = backupRegulation.ReinforcementRatioLimitsType
        Regulation.UserDefined_MaxReinfRatio = backupRegulation.UserDefined_MaxReinfRatio
        Regulation.UserDefined_MinReinfRatio = backupRegulation.UserDefined_MinReinfRatio


        RadioPanel6.DataSource = Regulation
        ' With formatting on and OnPropertyChanged, each parsable edit is written to Regulation at
        ' once, while Format controls how the stored Double is shown.
        Dim b1 As New Binding("Text", Regulation, "UserDefined_MinReinfRatio", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler b1.Format, AddressOf FormatDoubleValue
        ' This handler runs on every selection change, and a second binding on the same Text
        ' property throws, so the old binding is cleared first.
        TextBox1.DataBindings.Clear()
        TextBox1.DataBindings.Add(b1)

        Dim b2 As New Binding("Text", Regulation, "UserDefined_MaxReinfRatio", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler b2.Format, AddressOf FormatDoubleValue
        TextBox2.DataBindings.Clear()
        TextBox2.DataBindings.Add(b2)

        ' Index 0 is "None", which has no ratio-limit group.
        GroupBox7.Visible = (ComboBox1.SelectedIndex <> 0)
        GroupBox7.Enabled = Not Locked

        Dim controlHeigth As Integer = 0
        ' The total adds each visible child's height and top padding. For example, groups 120 and
        ' 80 high with padding 3 give 206, so the buttons sit 10 pixels below that.
        For Each Ctrl As Control In FlowLayoutPanel1.Controls
            If Ctrl.Visible Then
                controlHeigth = controlHeigth + Ctrl.Height + Ctrl.Padding.Top
            End If
        Next
        ' The form grows or shrinks with the visible groups; OK and Cancel sit below them.
        Button1.Top = FlowLayoutPanel1.Top + controlHeigth + 10
        Button2.Top = Button1.Top
        Me.ClientSize = New Size(Me.ClientSize.Width, Button1.Bottom + 10)

        Tools.CenterButtonsOnControl(Me, Button1, Button2)
    End Sub

    Private Sub FormatDoubleValue(ByVal sender As System.Object, ByVal cevent As ConvertEventArgs)

        ' Only display conversions to String are formatted; parsing back uses the default
        ' conversion.
        If (cevent.DesiredType Is GetType(String)) Then
            cevent.Value = Number.ConvertToString(CType(cevent.Value, Double))
        End If

    End Sub
    ''' <summary>
    ''' Errors are shown only when RadioButton12 (user-defined limits) is checked. Non-numeric text
    ''' gets no error. Each ratio must lie strictly between 0 and 1.
    ''' </summary>
    Private Sub GetErrors()
        ErrorProvider1.Clear()
        If RadioButton12.Checked Then
            If IsNumeric(TextBox1.Text) Then
                ' The implicit String-to-Double conversion runs only after IsNumeric has accepted
                ' the text.
                Dim val As Double = TextBox1.Text
                If val <= 0 Or val >= 1 Then
                    ErrorProvider1.SetError(TextBox1, "Reinforcement ratio should be positive and less than 1.")
                End If
            End If
            If IsNumeric(TextBox2.Text) Then
                Dim val As Double = TextBox2.Text
                If val <= 0 Or val >= 1 Then
                    ErrorProvider1.SetError(TextBox2, "Reinforcement ratio should be positive and less than 1.")
                End If
            End If
            ' SetError replaces a control's earlier message. With a minimum of 1.5 and a maximum
            ' of 0.5, TextBox1 ends up showing the ordering message, not the range message. Equal
            ' values such as 0.02 and 0.02 are flagged on both boxes.
            If IsNumeric(TextBox1.Text) And IsNumeric(TextBox2.Text) Then
                If CDbl(TextBox1.Text) >= CDbl(TextBox2.Text) Then
                    ErrorProvider1.SetError(TextBox1, "Minimum reinforcement ration should be less than maximum.")
                    ErrorProvider1.SetError(TextBox2, "Minimum reinforcement ration should be less than maximum.")
                End If
            End If
        End If
    End Sub
    Private Sub TextBoxes_Validated(sender As Object, e As EventArgs) Handles TextBox2.Validated, TextBox1.Validated
        GetErrors()
    End Sub

    ''' <summary>
    ''' The user-defined limit boxes in GroupBox9 are editable only while RadioButton12 is checked.
    ''' </summary>
    Private Sub RadioButtons_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton12.CheckedChanged, RadioButton11.CheckedChanged
        GetErrors()
        GroupBox9.Enabled = RadioButton12.Checked
    End Sub
    Private Sub RCRegulationForm_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        HelpRequest()
        ' Cancelling keeps the form from entering context-help mode after the help button is
        ' pressed.
        e.Cancel = True
    End Sub

    Private Sub RCRegulationForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        HelpRequest()
    End Sub

    Private Sub HelpRequest()

        ' Reference the CHM file from where the application was launched.
        Dim f As String = Application.StartupPath & "\CrossSectionAnalysisDesign.chm"
        ' Opens the form's topic in the help file beside the executable, for both the help button
        ' and F1.
        Help.ShowHelp(Me, f, HelpNavigator.Topic, "rccform.htm")
    End Sub
End Class
