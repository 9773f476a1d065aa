''' <summary>
''' Modeless input dialog of the drawing control. The control binds the text boxes, radio
''' buttons, check boxes and ComboBox1 to its own points and form data, and reads
''' DialogResult, CheckBoxHole and ComboBox1 when the dialog closes.
''' </summary>
Public Class Rectangle2Form

    Public Locked As Boolean = False
    Public Modifying As Boolean = False
    Public units As Global.Parameters.Units
    Public axesConvcention As Global.GeneralTools.AxesConvention

    Public Event cancelAction()
    Public Event UseCurrentCenterPoint()

    Private Sub Rectangle2Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If units IsNot Nothing Then
            If axesConvcention IsNot Nothing Then
                Me.LabelHor.Text = axesConvcention.getHorAxisName() & " [" & units.Length_string & "]"
                Me.LabelVer.Text = axesConvcention.getVerAxisName() & " [" & units.Length_string & "]"
            End If
            Me.LabelUnit1.Text = units.Length_string
            Me.LabelUnit2.Text = units.Length_string
        End If
        Me.ButtonOK.Enabled = Not Me.Locked
        ' While inserting, the first point is asked for first; the control shows the next buttons.
        Me.CenterPointLabel(Not Me.Modifying)
    End Sub

    Public Sub CenterPointLabel(ByVal isVisible As Boolean)
        Me.ButtonCenterPoint.Visible = isVisible
    End Sub

    Private Sub ButtonCenterPoint_Click(sender As Object, e As EventArgs) Handles ButtonCenterPoint.Click
        RaiseEvent UseCurrentCenterPoint()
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
