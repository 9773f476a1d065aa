Imports Xunit

Public Class MainProgramTests

    <Fact>
    Public Sub MainWindowOpens()
        Using f As New MainProgram.MainForm()
            f.Show()
            Assert.True(f.Visible)
        End Using
    End Sub

End Class
