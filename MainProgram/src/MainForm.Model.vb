Partial Public Class MainForm

    Private Sub BuildModelMenus()
    End Sub

End Class
