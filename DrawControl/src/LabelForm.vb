''' <summary>
''' Modal dialog that edits the text of a label on the drawing.
''' </summary>
Public Class LabelForm

    Public Modifying As Boolean = False
    Public Label As GeometricEntities.Label

    Private Sub LabelForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Modifying Then Text = "Modify label"
        TextBox1.Text = Label.LabelText
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Label.LabelText = TextBox1.Text
        DialogResult = DialogResult.OK
    End Sub

End Class
