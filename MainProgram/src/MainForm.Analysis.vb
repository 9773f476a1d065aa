Partial Public Class MainForm

    Private Sub BuildAnalysisMenu()
    End Sub

End Class
