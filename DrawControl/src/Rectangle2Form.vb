''' <summary>
''' Modeless input dialog of the drawing control. The control binds the text boxes, radio
''' buttons, check boxes and ComboBox1 to its own points and form data, and reads
''' DialogResult, CheckBoxHole and ComboBox1 when the dialog closes.
''' </summary>
Public Class Rectangle2Form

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
        AcceptInput()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        CancelInput()
    End Sub

End Class
