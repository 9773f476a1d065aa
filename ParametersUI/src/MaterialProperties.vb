Public Class LibraryMaterialSet

    Public Property Name As String

    Public Mats As New List(Of Parameters.OtherMaterial)


End Class

Public Class ParserClass
    ' puts a global parameter for the number format
    Dim ni As System.Globalization.NumberFormatInfo = Nothing
    ' constructor
    Public Sub New()
        Dim ci As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InstalledUICulture
        ' Clone gives a writable copy; the installed culture's format is read-only.
        ni = ci.NumberFormat.Clone
        ni.NumberDecimalSeparator = "."
        ni.NumberGroupSeparator = ""
        ni.NumberNegativePattern = 1

    End Sub
    ' supportive functions
    Function toDbl(ByVal myNumber As String) As Double
        ' Nothing, empty or malformed text raises the parse exception to the caller.
        toDbl = Double.Parse(myNumber, ni)
    End Function
End Class
