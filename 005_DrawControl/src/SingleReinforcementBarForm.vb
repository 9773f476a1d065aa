Imports GeneralTools

''' <summary>
''' Modeless input dialog for a single reinforcement bar. The drawing control binds its fields,
''' reacts to its events and applies the result when it closes.
''' </summary>
Public Class SingleReinforcementBarForm

    Public Locked As Boolean = False
    Public Modifying As Boolean = False
    Public units As Global.Parameters.Units
    Public axesConvcention As AxesConvention

    Public Event cancelAction()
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
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        DialogResult = DialogResult.Cancel
        RaiseEvent cancelAction()
        If Not IsDisposed Then Close()
    End Sub

    Private Sub SingleReinforcementBarForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing with the window button sets no result, so it is treated as Cancel.
        If DialogResult = DialogResult.None Then DialogResult = DialogResult.Cancel
    End Sub

End Class
