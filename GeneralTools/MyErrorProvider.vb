''' <summary>
''' ErrorProvider that keeps track of which controls have an error set and raises Changed each time
''' an error text is set or cleared, so a form can enable its buttons from HasErrors.
''' </summary>
Public Class MyErrorProvider
    Inherits ErrorProvider

    Private ReadOnly _errors As New Dictionary(Of Control, String)

    Public Event Changed(sender As Object, hasErrors As Boolean)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(container As System.ComponentModel.IContainer)
        MyBase.New(container)
    End Sub

    Public Shadows Sub SetError(control As Control, value As String)
        MyBase.SetError(control, value)
        Dim old As String = Nothing
        _errors.TryGetValue(control, old)
        If String.IsNullOrEmpty(value) Then _errors.Remove(control) Else _errors(control) = value
        If If(old, "") <> If(value, "") Then RaiseEvent Changed(Me, HasErrors())
    End Sub

    Public Shadows Sub Clear()
        MyBase.Clear()
        Dim hadErrors As Boolean = _errors.Count > 0
        _errors.Clear()
        If hadErrors Then RaiseEvent Changed(Me, False)
    End Sub

    ''' <summary>
    ''' True when any control has an error text.
    ''' </summary>
    Public Function HasErrors() As Boolean
        Return _errors.Count > 0
    End Function

    ''' <summary>
    ''' True when the control has an error text.
    ''' </summary>
    Public Function HasErrors(control As Control) As Boolean
        Return _errors.ContainsKey(control)
    End Function

End Class
