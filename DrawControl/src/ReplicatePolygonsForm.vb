Imports GeneralTools
Imports GeometricEntities

''' <summary>
''' Modal dialog that appends translated copies of the chosen figures to Figures: copy k of every
''' figure is moved by k times (dx, dy).
''' </summary>
Public Class ReplicatePolygonsForm

    Public Figures As List(Of IFigure)
    Public FigureIndecesToReplicate As List(Of Integer)
    Public units As Global.Parameters.Units
    Public axesConvcention As AxesConvention

    Private Sub ReplicatePolygonsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim lengthUnit As String = " [" & units.Length_string & "]"
        Label2.Text = "d" & axesConvcention.getHorAxisName & lengthUnit
        Label3.Text = "d" & axesConvcention.getVerAxisName & lengthUnit
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Dim copies As Integer
        Dim dx, dy As Double
        If Not Integer.TryParse(TextBox1.Text, copies) OrElse copies < 1 Then
            MessageBox.Show("Number of copies should be a positive integer!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If Not Double.TryParse(TextBox2.Text, dx) OrElse Not Double.TryParse(TextBox3.Text, dy) Then
            MessageBox.Show("Distances should be numbers!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The originals are read by index before any copy is appended, so the indices stay valid.
        Dim originals As New List(Of IFigure)
        For Each index As Integer In FigureIndecesToReplicate
            originals.Add(Figures(index))
        Next
        For k As Integer = 1 To copies
            For Each fig As IFigure In originals
                Dim copy As IFigure = CType(fig.Clone, IFigure)
                copy.Translate(k * dx, k * dy)
                Figures.Add(copy)
            Next
        Next
        DialogResult = DialogResult.OK
    End Sub

End Class
