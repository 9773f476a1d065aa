''' <summary>
''' What the drawing control's input dialogs share: the fields the control sets before showing
''' one, the cancelAction event, and the OK, Cancel and close handling. The control binds each
''' dialog's own controls and reads DialogResult when it closes.
''' </summary>
Public Class InputForm
    Inherits Form

    Public Locked As Boolean = False
    Public Modifying As Boolean = False
    Public units As Global.Parameters.Units
    Public axesConvcention As Global.GeneralTools.AxesConvention

    Public Event cancelAction()

    ''' <summary>
    ''' OK: the control's FormClosing handler checks the data and may keep the dialog open.
    ''' </summary>
    Protected Sub AcceptInput()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel: the control cancels its action and closes this dialog; it is closed here only when
    ''' no handler did so.
    ''' </summary>
    Protected Sub CancelInput()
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
