Imports Parameters

''' <summary>
''' Picks one analysis parameters set and whether it goes to the selected load cases or to all of
''' them. The caller applies the choice after OK.
''' </summary>
Public Class AssignAnalysisParamsForm

    ''' <summary>
    ''' Sets offered in the list; must be assigned before the form is shown.
    ''' </summary>
    Public analysisParams As GeneralTools.SortableBindingList(Of AnalysisParameters)
    Public assignToSelectedLoadCasesOnly As Boolean = True
    Public analysisParamsSetNameToAssign As String = ""

    Private Sub AssignAnalysisParamsForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        For Each anp As AnalysisParameters In analysisParams
            ComboBox1.Items.Add(anp.Name)
        Next
        If ComboBox1.Items.Count > 0 Then ComboBox1.SelectedIndex = 0
        RadioButton1.Checked = assignToSelectedLoadCasesOnly
        RadioButton2.Checked = Not assignToSelectedLoadCasesOnly
        Button1.Enabled = ComboBox1.SelectedIndex > -1
    End Sub

    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles Button1.Click
        analysisParamsSetNameToAssign = CStr(ComboBox1.SelectedItem)
        assignToSelectedLoadCasesOnly = RadioButton1.Checked
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
