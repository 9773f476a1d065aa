''' <summary>
''' Modeless input dialog for a reinforcement rectangle. The drawing control binds its fields, reacts to its
''' events and applies the result when it closes.
''' </summary>
Public Class ReinforcementRectangleForm

    Public Event UseCurrentPoint1()
    Public Event UseCurrentPoint2()

    ''' <summary>
    ''' Shows the button that takes the typed first point while that point is the next one to give.
    ''' </summary>
    Public Sub Point1Label(show As Boolean)
        ButtonPoint1.Visible = show
    End Sub

    Public Sub Point2Label(show As Boolean)
        ButtonPoint2.Visible = show
    End Sub

    Private Sub ReinforcementRectangleForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A locked model cannot be changed, so OK is disabled.
        ButtonOK.Enabled = Not Locked
        If Modifying Then Text = "Modify reinforcement rectangle"
        Dim lengthUnit As String = " [" & units.Length_string & "]"
        Label1.Text = axesConvcention.getHorAxisName & lengthUnit
        Label2.Text = axesConvcention.getVerAxisName & lengthUnit
        Label3.Text = axesConvcention.getHorAxisName & lengthUnit
        Label4.Text = axesConvcention.getVerAxisName & lengthUnit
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
