Imports ZedGraph

''' <summary>
''' Shows the moment-curvature results of a section: the chart of the load case picked in the
''' list, with the bilinearized curves when asked for.
''' </summary>
Public Class MomentCurvatureForm
    Inherits Form

    Private ReadOnly _Section As Global.Section.Section
    Private ReadOnly LoadCaseBox As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 250}
    Private ReadOnly BilinearBox As New CheckBox With {.Text = "Bilinearized curve", .AutoSize = True}
    Private ReadOnly Chart As New ZedGraphControl With {.Dock = DockStyle.Fill}

    Public Sub New(s As Global.Section.Section)
        _Section = s
        Text = "Moment-curvature"
        Size = New Size(800, 600)
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        bar.Controls.AddRange({New System.Windows.Forms.Label With {.Text = "Load case", .AutoSize = True, .Anchor = AnchorStyles.Left}, LoadCaseBox, BilinearBox})
        Controls.Add(Chart)
        Controls.Add(bar)
        ' The names are listed in the same order as LoadCasesMomentCurvature, so DrawChart can use
        ' the selected index to look the case up in that list directly.
        For Each lc In s.ParametersData.LoadCases.LoadCasesMomentCurvature
            LoadCaseBox.Items.Add(lc.Name)
        Next
        ' The handlers are attached before index 0 is selected, so the first chart is drawn at
        ' once. With no load cases, nothing is selected and the chart stays empty.
        AddHandler LoadCaseBox.SelectedIndexChanged, Sub() DrawChart()
        AddHandler BilinearBox.CheckedChanged, Sub() DrawChart()
        If LoadCaseBox.Items.Count > 0 Then LoadCaseBox.SelectedIndex = 0
    End Sub

    Private Sub DrawChart()
        ' No selection means no case, so nothing is drawn.
        If LoadCaseBox.SelectedIndex < 0 Then Return
        Dim lc = _Section.ParametersData.LoadCases.LoadCasesMomentCurvature(LoadCaseBox.SelectedIndex)
        ' Results are matched by load case name. A case without results returns early and leaves
        ' the chart as it was.
        Dim res = _Section.Results.ResultsMomentCurvature.Find(Function(r) r.LoadCaseName = lc.Name)
        If res Is Nothing Then Return
        MainForm.SetCurveColors(res)
        Dim creator As New UIDataCreator.MomentCurvatureDataCreator(_Section)
        ' The bilinear check box decides whether the bilinearized curves are drawn. The same call
        ' serves both check box changes and load case changes.
        creator.MomentCurvature(lc, res, BilinearBox.Checked, Chart, False, "", 0, 0)
        Chart.Refresh()
    End Sub

End Class
