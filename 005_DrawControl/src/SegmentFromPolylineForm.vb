''' <summary>
''' Modeless input dialog of the drawing control. The control binds the text boxes, radio
''' buttons, check boxes and ComboBox1 to its own points and form data, and reads
''' DialogResult, CheckBoxHole and ComboBox1 when the dialog closes.
''' </summary>
Public Class SegmentFromPolylineForm

    Public Locked As Boolean = False
    Public Modifying As Boolean = False
    Public units As Global.Parameters.Units
    Public axesConvcention As Global.GeneralTools.AxesConvention

    Public Event cancelAction()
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

    Private Sub SegmentFromPolylineForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If units IsNot Nothing Then
            Me.LabelUnit1.Text = units.Length_string
        End If
        Me.ButtonOK.Enabled = Not Me.Locked
    End Sub

    Private Sub DataGridView2_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellValueChanged
        RaiseEvent Changes()
    End Sub

    Private Sub DataGridView2_UserDeletedRow(sender As Object, e As DataGridViewRowEventArgs) Handles DataGridView2.UserDeletedRow
        RaiseEvent Changes()
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' The control's FormClosing handler checks the data and may keep the dialog open.
        Me.Close()
    End Sub

    ''' <summary>
    ''' The control cancels its action and closes this dialog; it is closed here only when no
    ''' handler did so.
    ''' </summary>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        RaiseEvent cancelAction()
        If Not Me.IsDisposed AndAlso Me.Visible Then Me.Close()
    End Sub

    ''' <summary>
    ''' A close without OK or Cancel (window button, or the control closing the dialog) counts
    ''' as Cancel. This runs before the FormClosing handlers.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        If Me.DialogResult = System.Windows.Forms.DialogResult.None Then Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        MyBase.OnFormClosing(e)
    End Sub

End Class
