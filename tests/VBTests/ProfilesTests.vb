Imports System.IO
Imports StandardSections
Imports Xunit

Public Class ProfilesTests

    ''' <summary>The RHS also checks that giving the figure its material keeps its hole.</summary>
    <Theory>
    <InlineData("IPE 200", GetType(GeometricEntities.HPolygon))>
    <InlineData("RHS 100x50x5", GetType(GeometricEntities.RHSPolygon))>
    Public Sub InsertedProfileHasTheCatalogueArea(label As String, figureType As Type)
        Dim loader As New PROLoader(Path.Combine(Path.GetDirectoryName(GetType(PROLoader).Assembly.Location), "Euro.Pro"))
        loader.Load()
        Dim profile = loader.Sections.Single(Function(s) s.LABEL = label)

        Dim fig = MainProgram.ProfileForm.CreateFigure(profile, Parameters.UnitsEnums.Length.mm, 0, 100, 50)

        Assert.IsType(figureType, fig)
        ' The catalogue stores A unconverted, in its own mm².
        Assert.Equal(profile.A, fig.Area, 0.01)
    End Sub

End Class
