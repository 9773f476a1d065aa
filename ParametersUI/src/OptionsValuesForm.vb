Imports Parameters

''' <summary>
''' Chooses which value a load case's curves are repeated for: none, a list of axial forces or a list
''' of reinforcement ratios. OptionsInteractionForm and OptionsMomentCurvatureForm show their load
''' case through ShowValues and edit it in place on OK; the caller keeps a clone to restore on Cancel.
''' </summary>
Public MustInherit Class OptionsValuesForm

    ''' <summary>
    ''' Units, axesConvention and the derived form's loadCase must be assigned before the form is
    ''' shown.
    ''' </summary>
    Public Units As Units
    Public axesConvention As GeneralTools.AxesConvention

    ''' <summary>
    ''' Shows the load case through ShowValues.
    ''' </summary>
    Protected MustOverride Sub ShowLoadCase()

    ''' <summary>
    ''' Stores the values read on OK into the load case; variation is a ValueToVary.
    ''' </summary>
    Protected MustOverride Sub KeepValues(variation As Integer, forces As List(Of Double), ratios As List(Of Double))

    Private Sub OptionsValuesForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        RadioButton2.Text = "Axial force values [" & Units.Force_string & "]:"
        ShowLoadCase()
        RadioButtons_CheckedChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' variation is the load case's ValueToVary; LoadCaseInteraction's and LoadCaseMomentCurvature's
    ''' have the same members in the same order.
    ''' </summary>
    Protected Sub ShowValues(axialForceCanVary As Boolean, variation As Integer, forces As List(Of Double), ratios As List(Of Double))
        RadioButton2.Enabled = axialForceCanVary
        TextBox1.Text = ValuesText(forces)
        TextBox2.Text = ValuesText(ratios)
        Select Case variation
            Case LoadCaseInteraction.ValueToVary.AxialForce
                RadioButton2.Checked = True
            Case LoadCaseInteraction.ValueToVary.ReinforcementRatio
                RadioButton3.Checked = True
            Case Else
                RadioButton1.Checked = True
        End Select
    End Sub

    Private Sub RadioButtons_CheckedChanged(sender As Object, e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged
        TextBox1.Enabled = RadioButton2.Checked
        TextBox2.Enabled = RadioButton3.Checked
    End Sub

    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles Button1.Click
        Dim forces As New List(Of Double)
        Dim ratios As New List(Of Double)
        If Not ReadValues(TextBox1.Text, forces) Or Not ReadValues(TextBox2.Text, ratios) Then
            MessageBox.Show("Please enter one number per line.", "Invalid value", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If RadioButton2.Checked And forces.Count = 0 Or RadioButton3.Checked And ratios.Count = 0 Then
            MessageBox.Show("Please enter at least one value to vary.", "No values", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If RadioButton2.Checked Then
            KeepValues(LoadCaseInteraction.ValueToVary.AxialForce, forces, ratios)
        ElseIf RadioButton3.Checked Then
            KeepValues(LoadCaseInteraction.ValueToVary.ReinforcementRatio, forces, ratios)
        Else
            KeepValues(LoadCaseInteraction.ValueToVary.NoVariation, forces, ratios)
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Function ValuesText(values As List(Of Double)) As String
        Dim lines As New List(Of String)
        For Each v As Double In values
            lines.Add(NumberFormatter.Number.ConvertToString(v))
        Next
        Return String.Join(vbCrLf, lines)
    End Function

    ''' <summary>
    ''' Reads one number per line, skipping empty lines; False when a line is not a number.
    ''' </summary>
    Private Function ReadValues(text As String, values As List(Of Double)) As Boolean
        For Each line As String In text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            If line.Trim = "" Then Continue For
            If Not IsNumeric(line) Then Return False
            values.Add(CDbl(line))
        Next
        Return True
    End Function

End Class
