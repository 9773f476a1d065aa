''' <summary>
''' Modeless input dialog of the drawing control. The control binds the text boxes, radio
''' buttons, check boxes and ComboBox1 to its own points and form data, and reads
''' DialogResult, CheckBoxHole and ComboBox1 when the dialog closes.
''' </summary>
Public Class DonoughtForm

    Public Event UseCurrentCenterPoint()
    Public Event UseCurrentPoint1()
    Public Event UseCurrentPoint2()

    Private Sub DonoughtForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If units IsNot Nothing Then
            If axesConvcention IsNot Nothing Then
                Me.LabelHor.Text = axesConvcention.getHorAxisName() & " [" & units.Length_string & "]"
                Me.LabelVer.Text = axesConvcention.getVerAxisName() & " [" & units.Length_string & "]"
            End If
        End If
        ' While inserting, the figure is finished by picking its points; OK only applies an edit.
        Me.ButtonOK.Visible = Me.Modifying
        Me.ButtonOK.Enabled = Not Me.Locked
        ' While inserting, the first point is asked for first; the control shows the next buttons.
        Me.CenterPointLabel(Not Me.Modifying)
        Me.Point1Label(False)
        Me.Point2Label(False)
    End Sub

    Public Sub CenterPointLabel(ByVal isVisible As Boolean)
        Me.ButtonCenterPoint.Visible = isVisible
    End Sub

    Public Sub Point1Label(ByVal isVisible As Boolean)
        Me.ButtonPoint1.Visible = isVisible
    End Sub

    Public Sub Point2Label(ByVal isVisible As Boolean)
        Me.ButtonPoint2.Visible = isVisible
    End Sub

    Private Sub ButtonCenterPoint_Click(sender As Object, e As EventArgs) Handles ButtonCenterPoint.Click
        RaiseEvent UseCurrentCenterPoint()
    End Sub

    Private Sub ButtonPoint1_Click(sender As Object, e As EventArgs) Handles ButtonPoint1.Click
        RaiseEvent UseCurrentPoint1()
    End Sub

    Private Sub ButtonPoint2_Click(sender As Object, e As EventArgs) Handles ButtonPoint2.Click
        RaiseEvent UseCurrentPoint2()
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        AcceptInput()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        CancelInput()
    End Sub

End Class
