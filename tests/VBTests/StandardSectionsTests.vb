Imports System.IO
Imports StandardSections
Imports Xunit

Public Class StandardSectionsTests

    ''' <summary>
    ''' Looks a section up by its exact label; Single throws when the label is absent or appears
    ''' more than once, so each lookup also checks that labels are unique.
    ''' </summary>
    Private Shared Function Find(loader As PROLoader, label As String) As LibSection
        Return loader.Sections.Single(Function(s) s.LABEL = label)
    End Function

    <Fact>
    Public Sub ShippedCatalogueLoadsInMetres()
        ' The catalogue file is read from the folder the test assembly runs from, so it must be
        ' copied to the output directory.
        Dim loader As New PROLoader(Path.Combine(Path.GetDirectoryName(GetType(PROLoader).Assembly.Location), "Euro.Pro"))
        loader.Load()

        ' Every dimension below is expected in metres and compared to six decimal places.
        Assert.Equal(23, loader.Sections.Count)
        Dim ipe = Find(loader, "IPE 200")
        Assert.Equal(LibSection.SectionType.I, ipe.Type)
        Assert.Equal(0.2, ipe.D, 6)
        Assert.Equal(0.1, ipe.BF, 6)
        Assert.Equal(0.0085, ipe.TF, 6)
        Assert.Equal(0.0056, ipe.TW, 6)
        Assert.Equal(0.012, ipe.R, 6)
        Dim chs = Find(loader, "CHS 114.3x5")
        Assert.Equal(LibSection.SectionType.PIPE, chs.Type)
        Assert.Equal(0.1143, chs.OD, 6)
        Dim rhs = Find(loader, "RHS 100x50x5")
        Assert.Equal(LibSection.SectionType.BOX, rhs.Type)
        ' For the box, TDES is checked against 0.005 m, which matches the last figure in the "RHS
        ' 100x50x5" label.
        Assert.Equal(0.005, rhs.TDES, 6)
        Dim l = Find(loader, "L 100x50x8")
        Assert.Equal(0.008, l.R, 6)
    End Sub

    <Fact>
    Public Sub CentimetreCatalogueLoadsInMetres()
        ' Builds a one-section catalogue by hand: a 40-character title, three singles, 68 blank
        ' characters, then one record of a 36-character label, a 4-character type code and twenty
        ' singles.
        Dim fileName = Path.GetTempFileName()
        Using bw As New BinaryWriter(New FileStream(fileName, FileMode.Create))
            bw.Write("Test".PadRight(40).ToCharArray())
            bw.Write(7.0F) : bw.Write(4.0F) : bw.Write(1.0F)
            bw.Write(New String(" "c, 68).ToCharArray())
            ' The type code "C" padded to four characters is the one expected to load as CHANNEL
            ' below.
            bw.Write(("UPN 200".PadRight(36) & "C   ").ToCharArray())
            ' Values are written in centimetres: a depth of 20 must come back as 0.2 m and a
            ' flange width of 7.5 as 0.075 m.
            For Each v In {20.0F, 7.5F, 1.15F, 0.85F}
                bw.Write(v)
            Next
            ' Zeros fill the rest of the record, so it holds twenty singles in all.
            For i = 5 To 20
                bw.Write(0.0F)
            Next
        End Using

        Dim loader As New PROLoader(fileName)
        loader.Load()
        File.Delete(fileName)

        ' Single also checks that exactly one section was read from the record.
        Dim upn = loader.Sections.Single()
        Assert.Equal(LibSection.SectionType.CHANNEL, upn.Type)
        Assert.Equal(0.2, upn.D, 6)
        Assert.Equal(0.075, upn.BF, 6)
    End Sub

End Class
