Partial Public Class MainForm

    Private Sub BuildProfileMenu(draw As ToolStripMenuItem)
    End Sub

End Class
