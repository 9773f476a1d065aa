''' <summary>
''' Messages shown to the user when an operation fails and the program carries on.
''' </summary>
Public Class ExceptionsHandler

    ''' <summary>
    ''' Text of the message with the given number.
    ''' </summary>
    Public Function searchMessage(number As Integer) As String
        Select Case number
            Case 9
                Return "An error occurred while drawing the section. The drawing may be incomplete."
            Case Else
                Return "An unexpected error occurred (message " & number.ToString() & ")."
        End Select
    End Function

    Public Sub PrintWarningMessage(message As String)
        MessageBox.Show(message, "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

End Class
