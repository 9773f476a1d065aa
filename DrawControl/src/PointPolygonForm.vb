''' <summary>
''' Modeless input dialog of the drawing control. The control binds the text boxes, radio
''' buttons, check boxes and ComboBox1 to its own points and form data, and reads
''' DialogResult, CheckBoxHole and ComboBox1 when the dialog closes.
''' </summary>
Public Class PointPolygonForm

    ''' <summary>
    ''' Raised after the user edits or deletes a row of DataGridView2, so the control can
    ''' rebuild the figure from its point list.
    ''' </summary>
    Public Event Changes()

    Public Sub New()
        InitializeComponent()
        ' The control sets DataSource to a list of points; only the x and y columns are shown.
        Me.DataGridView2.AutoGenerateColumns = False
    End Sub

    Private Sub PointPolygonForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.ButtonOK.Enabled = Not Me.Locked
    End Sub

    Private Sub DataGridView2_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellValueChanged
        RaiseEvent Changes()
    End Sub

    Private Sub DataGridView2_UserDeletedRow(sender As Object, e As DataGridViewRowEventArgs) Handles DataGridView2.UserDeletedRow
        RaiseEvent Changes()
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        AcceptInput()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        CancelInput()
    End Sub

End Class
