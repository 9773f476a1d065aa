' Adds to the form a text box field and a private comparer that orders other-material parameter
' entries by their material name.
Partial Class AnalysisParametersForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox42 As System.Windows.Forms.TextBox

    Private Class ANP_OtherMaterialComparer
        Implements System.Collections.Generic.IComparer(Of Parameters.AnalysisParametersOtherMaterial)

        Public Function Compare(x As Parameters.AnalysisParametersOtherMaterial, y As Parameters.AnalysisParametersOtherMaterial) As Integer Implements System.Collections.Generic.IComparer(Of Parameters.AnalysisParametersOtherMaterial).Compare
            ' String.CompareTo compares culture-sensitively; a null x or x.MaterialName throws,
            ' while a null y.MaterialName puts x after y.
            Return x.MaterialName.CompareTo(y.MaterialName)
        End Function
    End Class
End Class
