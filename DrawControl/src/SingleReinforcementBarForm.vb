''' <summary>
''' Modeless input dialog for a single reinforcement bar. The drawing control binds its fields,
''' reacts to its events and applies the result when it closes.
''' </summary>
Public Class SingleReinforcementBarForm

    Public Event UseCurrentCenterPoint()

    ''' <summary>
    ''' Shows the button that takes the typed center point while that point is the next one to give.
    ''' </summary>
    Public Sub CenterPointLabel(show As Boolean)
        ButtonCenterPoint.Visible = show
    End Sub

    Private Sub SingleReinforcementBarForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A locked model cannot be changed, so OK is disabled.
        ButtonOK.Enabled = Not Locked
        If Modifying Then Text = "Modify reinforcement bar"
        Dim lengthUnit As String = " [" & units.Length_string & "]"
        Label1.Text = axesConvcention.getHorAxisName & lengthUnit
        Label2.Text = axesConvcention.getVerAxisName & lengthUnit
        Label3.Text = "d" & axesConvcention.getHorAxisName & lengthUnit
        Label4.Text = "d" & axesConvcention.getVerAxisName & lengthUnit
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
