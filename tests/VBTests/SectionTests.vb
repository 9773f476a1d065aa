Imports System.ComponentModel
Imports GeometricEntities
Imports Xunit
Imports P = Geometry.Point

''' <summary>
''' Checks the section document as a whole. SectionWithContent builds a section holding: a 0.3 by
''' 0.5 rectangle, a line of 20 mm bars using material index 1, a second concrete with fc 40, and a
''' load case on the first parameter set. The tests save and reload it, clone it, change its length
''' unit, and check the model lock against the results. Each part is compared with its own
''' DeepEquals.
''' </summary>
Public Class SectionTests

    Private Shared Function SectionWithContent() As Section.Section
        Dim s As New Section.Section
        s.GeometricData.Figures.Add(New PointPolygon(New BindingList(Of P) From {New P(0, 0), New P(0.3, 0), New P(0.3, 0.5), New P(0, 0.5)}, PointPolygon.PointPolygonType.Rectangle))
        s.GeometricData.Figures.Add(New ReinforcementLine(New P(0.05, 0.05), New P(0.25, 0.05), New Parameters.ReinforcementRebar("20", 20), s.Units) With {.MaterialIndexProperty = 1})
        s.ParametersData.Materials.ConcreteMaterials.Add(New Parameters.ConcreteMaterial With {.units = s.Units.Clone, .NameUI = "Concrete 2", .fc = 40})
        s.ParametersData.LoadCases.LoadCasesDeformed.Add(New Parameters.LoadCaseNMM With {.Name = "LC1", .N = -500, .AnalysisParamsName = s.ParametersData.AnalysisParams(0).Name})
        Return s
    End Function

    <Fact>
    Public Sub SavedSectionLoadsBackEqual()
        Dim s = SectionWithContent()
        s.Results.DeformedResults.Add(New Results.DeformedResults("LC1"))
        Dim path = IO.Path.GetTempFileName()
        Try
            s.Save(path)
            Dim loaded = Section.Section.Load(path)
            Assert.True(loaded.GeometricData.DeepEquals(s.GeometricData))
            Assert.True(loaded.ParametersData.DeepEquals(s.ParametersData))
            Assert.True(loaded.Units.DeepEquals(s.Units))
            Assert.True(loaded.UserViewOptions.DeepEquals(s.UserViewOptions))
            ' Results survive the round trip and keep their load case names.
            Assert.Equal("LC1", loaded.Results.DeformedResults(0).LoadCaseName)

            ' The loaded document still reports changes of its view options.
            Dim raised As Boolean = False
            AddHandler loaded.UserViewOptionsChanged, Sub() raised = True
            loaded.UserViewOptions.GridDistance = 0.1
            Assert.True(raised)
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub CloneIsIndependent()
        Dim s = SectionWithContent()
        Dim c = s.Clone()
        Assert.True(c.GeometricData.DeepEquals(s.GeometricData))
        Assert.True(c.ParametersData.DeepEquals(s.ParametersData))

        ' Each part of the clone is changed, and the original must keep its own values: metres and
        ' a grid distance of 0.05.
        c.GeometricData.Figures(0).Translate(1, 0)
        c.ParametersData.Materials.ConcreteMaterials(0).fc = 20
        c.Units.Length = Parameters.UnitsEnums.Length.mm
        c.UserViewOptions.GridDistance = 0.5
        Assert.False(c.GeometricData.DeepEquals(s.GeometricData))
        Assert.False(c.ParametersData.DeepEquals(s.ParametersData))
        Assert.Equal(Parameters.UnitsEnums.Length.m, s.Units.Length)
        Assert.Equal(0.05, s.UserViewOptions.GridDistance)
    End Sub

    <Fact>
    Public Sub LengthUnitChangeKeepsTheSizeOfEverythingDrawn()
        Dim s = SectionWithContent()
        s.GeometricData.Labels.Add(New Label("C1", Color.Blue, Color.Blue, Color.Red, Color.Red, SystemFonts.DefaultFont) With {.ArrowPoint = New P(0.15, 0.25), .LabelCenterPoint = New P(-0.2, 0.35)})
        s.GeometricData.DimensionLines.Add(New DimensionLine(0.3, 0, 0.3, 0.5, "0.5", Color.Green, Color.Green, Color.Red, Color.Red, 1, SystemFonts.DefaultFont, 4, DimensionLine.DimensionLineType.Linear))
        Dim units = s.Units.Clone
        units.Length = Parameters.UnitsEnums.Length.cm
        ' Assigning a new Units object with cm rescales everything drawn, so the 0.3 by 0.5 m
        ' rectangle becomes 30 by 50 cm, an area of 1500.
        s.Units = units

        Assert.Equal(30 * 50, s.GeometricData.Figures(0).Area, 6)
        Dim bars = CType(s.GeometricData.Figures(1), ReinforcementLine).Circles
        Assert.Equal(4, bars.Count)
        ' The bar line starts at x = 0.05 m, so its first bar centre is at 5 cm.
        Assert.Equal(5, bars(0).Center.x, 6)
        ' Four bars 2 cm across give an area of 4 × π × 1².
        Assert.Equal(4 * Math.PI * 1 ^ 2, s.GeometricData.Figures(1).Area, 6)
        Assert.Equal(15, s.GeometricData.Labels(0).ArrowPoint.x, 6)
        ' The 0.5 m dimension becomes 50, and its text is rewritten to match.
        Assert.Equal(50, s.GeometricData.DimensionLines(0).Distance, 6)
        Assert.Equal("50", s.GeometricData.DimensionLines(0).DimensionText)
        ' The grid distance scales too, from 0.05 m to 5 cm.
        Assert.Equal(5, s.UserViewOptions.GridDistance, 6)
    End Sub

    <Fact>
    Public Sub ModelIsLockedOnlyWhileResultsExist()
        Dim s As New Section.Section
        Assert.False(s.modelIsLocked())
        s.Results.ResultsInteractionGeneral.Add(New Results.InteractionResults("LC1"))
        Assert.True(s.modelIsLocked())
        ' Replacing the results with an empty collection unlocks the model again.
        s.Results = New Results.ResultsCollection
        Assert.False(s.modelIsLocked())
    End Sub

End Class
