Imports Parameters

''' <summary>
''' Chooses which value the interaction diagram is repeated for: none, a list of axial forces or a list of
''' reinforcement ratios. It edits loadCase in place on OK; the caller keeps a clone to restore on
''' Cancel.
''' </summary>
Public Class OptionsInteractionForm

    ''' <summary>
    ''' Units, axesConvention and loadCase must be assigned before the form is shown.
    ''' </summary>
    Public Units As Units
    Public axesConvention As GeneralTools.AxesConvention
    Public loadCase As LoadCaseInteraction

    Private Sub OptionsInteractionForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        RadioButton2.Text = "Axial force values [" & Units.Force_string & "]:"
        ' Only a moment-moment interaction keeps an axial force variation (see LoadCaseInteraction.Type).
        RadioButton2.Enabled = loadCase.Type = LoadCaseInteraction.InteractionType.MyMz
        TextBox1.Text = ValuesText(loadCase.AxialForceValues)
        TextBox2.Text = ValuesText(loadCase.ReinforcementRatioValues)
        Select Case loadCase.Variation
            Case LoadCaseInteraction.ValueToVary.AxialForce
                RadioButton2.Checked = True
            Case LoadCaseInteraction.ValueToVary.ReinforcementRatio
                RadioButton3.Checked = True
            Case Else
                RadioButton1.Checked = True
        End Select
        RadioButtons_CheckedChanged(Nothing, Nothing)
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
        loadCase.AxialForceValues = forces
        loadCase.ReinforcementRatioValues = ratios
        If RadioButton2.Checked Then
            loadCase.Variation = LoadCaseInteraction.ValueToVary.AxialForce
        ElseIf RadioButton3.Checked Then
            loadCase.Variation = LoadCaseInteraction.ValueToVary.ReinforcementRatio
        Else
            loadCase.Variation = LoadCaseInteraction.ValueToVary.NoVariation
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
