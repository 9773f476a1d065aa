''' <summary>
''' Formats numbers for display: a given count of significant digits, plain notation for ordinary
''' magnitudes and scientific notation for very small or very large ones.
''' </summary>
Public NotInheritable Class Number

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Text of value rounded to the given number of significant digits, e.g. 1234.5678 gives
    ''' "1234.57" and 0.000012345 gives "1.2345E-05" with the default of 6 digits.
    ''' </summary>
    Public Shared Function ConvertToString(value As Double, Optional digits As Integer = 6) As String
        If Double.IsNaN(value) OrElse Double.IsInfinity(value) Then Return value.ToString()
        If value = 0 Then Return "0"
        If digits < 1 Then digits = 1

        Dim magnitude As Double = Math.Abs(value)
        If magnitude >= 0.0001 AndAlso magnitude < 1000000000.0 Then
            ' Number of digits left of the decimal point decides how many decimals are kept.
            Dim exponent As Integer = CInt(Math.Floor(Math.Log10(magnitude)))
            Dim decimals As Integer = Math.Max(0, digits - 1 - exponent)
            Dim rounded As Double = Math.Round(value, Math.Min(decimals, 15))
            If rounded = 0 Then Return "0"
            Return rounded.ToString("0." & New String("#"c, Math.Max(decimals, 1)))
        End If
        Return value.ToString("0." & New String("#"c, Math.Max(digits - 1, 1)) & "E+00")
    End Function

End Class
