' Validates a list of names shown in a DataGridView by writing an error text into the first cell
' of each offending row. It returns whether the names are free of duplicates. The loadCases flag
' only chooses between load case wording and rebar wording.
Imports System.Windows.Forms


<Serializable>
Public Class DataGridTools

  ''' <summary>
  ''' Row i of the grid must correspond to Names(i), and the grid needs at least Names.Count rows or
  ''' the cell lookups throw; messages always go to column 0.
  ''' </summary>
  Public Shared Function CheckForSameNames(NameColumnIndex As Integer, control As DataGridView, Names As List(Of String), Optional loadCases As Boolean = True) As Boolean
    ' Old messages are cleared first, so a name fixed since the last check loses its error.
    Dim i As Integer = 0
    For Each item In Names
      control.Item(0, i).ErrorText = ""
      i += 1
    Next

    CheckForSameNames = True
    i = 0
    For Each lc As String In Names
      If lc = "" Then
        If loadCases Then
          control.Item(0, i).ErrorText = "Load case name cannot be empty"
        Else

          control.Item(0, i).ErrorText = "Rebar name cannot be empty"
        End If
      Else
        ' FindIndex returns the first match, so a later copy finds an index other than i. For
        ' {"A","B","A"}, row 2 finds 0 and both rows 0 and 2 get the message. An empty name is
        ' flagged but leaves the result True.
        Dim idx = Names.FindIndex(Function(_lc) _lc = lc)
        If idx <> i Then
          If loadCases Then
            control.Item(0, i).ErrorText = "Multiple load cases under the same name are not allowed"
            control.Item(0, idx).ErrorText = "Multiple load cases under the same name are not allowed"
          Else
            control.Item(0, i).ErrorText = "Multiple rebars under the same name are not allowed"
            control.Item(0, idx).ErrorText = "Multiple rebars under the same name are not allowed"
          End If

          CheckForSameNames = False
        End If
      End If
      i += 1
    Next
  End Function

End Class
