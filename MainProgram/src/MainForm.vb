''' <summary>
''' The program's main window.
''' </summary>
Public Class MainForm
    Inherits Form

    Public Sub New()
        Text = "Section Designer"
        Size = New Size(1000, 700)
    End Sub

End Class
