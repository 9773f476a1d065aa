Imports System.Text

Namespace Tools

    ''' <summary>
    ''' Helpers for lists, names and forms. They sit in the namespace GeneralTools.Tools, so callers
    ''' write Tools.X after Imports GeneralTools, while files that also import Geometry keep
    ''' Tools.X meaning Geometry.Tools.
    ''' </summary>
    Public Module ToolsModule

        ''' <summary>
        ''' True when both lists have the same count and each pair of items at the same index is
        ''' equal by the items' DeepEquals. Two lists that are both Nothing are equal.
        ''' </summary>
        Public Function CompareLists(Of T)(list1 As IList(Of T), list2 As IList(Of T)) As Boolean
            If list1 Is Nothing OrElse list2 Is Nothing Then Return list1 Is list2
            If list1.Count <> list2.Count Then Return False
            For i As Integer = 0 To list1.Count - 1
                Dim item1 As Object = list1(i)
                Dim item2 As Object = list2(i)
                If item1 Is Nothing OrElse item2 Is Nothing Then
                    If item1 IsNot item2 Then Return False
                ElseIf Not DirectCast(item1, IDeepEquals(Of T)).DeepEquals(list2(i)) Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' True when both lists hold the same numbers in the same order.
        ''' </summary>
        Public Function CompareLists_ofDouble(list1 As IList(Of Double), list2 As IList(Of Double)) As Boolean
            If list1 Is Nothing OrElse list2 Is Nothing Then Return list1 Is list2
            If list1.Count <> list2.Count Then Return False
            For i As Integer = 0 To list1.Count - 1
                If list1(i) <> list2(i) Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Same as CompareLists, but the items are compared with their own Equals.
        ''' </summary>
        Public Function CompareListsWithStandardEquals(Of T)(list1 As IList(Of T), list2 As IList(Of T)) As Boolean
            If list1 Is Nothing OrElse list2 Is Nothing Then Return list1 Is list2
            If list1.Count <> list2.Count Then Return False
            For i As Integer = 0 To list1.Count - 1
                If Not Object.Equals(list1(i), list2(i)) Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' First name of the form prefix &amp; n (n = 1, 2, ...) that is not among names.
        ''' </summary>
        Public Function FindNextAvailableName(names As IEnumerable(Of String), prefix As String) As String
            Dim n As Integer = 1
            While names.Contains(prefix & n.ToString())
                n += 1
            End While
            Return prefix & n.ToString()
        End Function

        ''' <summary>
        ''' Copies the grid to the clipboard as tab separated text: the selected cells, or with all
        ''' = True every row under a line of column headers.
        ''' </summary>
        Public Sub CopyClipboard(grid As DataGridView, all As Boolean)
            If Not all Then
                Dim content As DataObject = grid.GetClipboardContent()
                If content IsNot Nothing Then Clipboard.SetDataObject(content)
                Return
            End If

            Dim columns = grid.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
            Dim text As New StringBuilder
            text.AppendLine(String.Join(vbTab, columns.Select(Function(c) c.HeaderText)))
            For Each row As DataGridViewRow In grid.Rows
                If row.IsNewRow Then Continue For
                text.AppendLine(String.Join(vbTab, columns.Select(Function(c) Convert.ToString(row.Cells(c.Index).FormattedValue))))
            Next
            Clipboard.SetText(text.ToString())
        End Sub

        ''' <summary>
        ''' Sets a grid cell from text, converted to the type of the property the cell is bound to,
        ''' as the grid does with typed text (Mono's grid neither converts a value set in code nor
        ''' gives bound cells their property's type). Text that does not convert leaves the cell
        ''' as it was.
        ''' </summary>
        Public Sub SetCellText(cell As DataGridViewCell, text As String)
            Dim prop = ComponentModel.TypeDescriptor.GetProperties(cell.OwningRow.DataBoundItem).Find(cell.OwningColumn.DataPropertyName, True)
            Try
                cell.Value = If(prop Is Nothing, text, Convert.ChangeType(text, prop.PropertyType))
            Catch ex As FormatException
            End Try
        End Sub

        ''' <summary>
        ''' Moves the two buttons so that together, in their present order and with the gap they
        ''' have now, they sit centred across the width of ctrl.
        ''' </summary>
        Public Sub CenterButtonsOnControl(ctrl As Control, button1 As Control, button2 As Control)
            Dim leftButton As Control = If(button1.Left <= button2.Left, button1, button2)
            Dim rightButton As Control = If(leftButton Is button1, button2, button1)
            Dim gap As Integer = rightButton.Left - leftButton.Right
            If gap < 0 Then gap = 6
            leftButton.Left = (ctrl.ClientSize.Width - (leftButton.Width + gap + rightButton.Width)) \ 2
            rightButton.Left = leftButton.Right + gap
        End Sub

        ''' <summary>
        ''' Mono's binding stays hooked to its control after DataBindings.Clear or Remove, and goes
        ''' on writing the control's text into the object it was bound to. For ctrl and every
        ''' control in it, a binding is stopped both ways as it leaves the collection.
        ''' </summary>
        Public Sub StopBindingsWhenRemoved(ctrl As Control)
            AddHandler ctrl.DataBindings.CollectionChanging,
                Sub(sender, e)
                    If e.Action = ComponentModel.CollectionChangeAction.Add Then Return
                    For Each b As Binding In DirectCast(sender, ControlBindingsCollection)
                        If e.Element Is Nothing OrElse e.Element Is b Then
                            b.DataSourceUpdateMode = DataSourceUpdateMode.Never
                            b.ControlUpdateMode = ControlUpdateMode.Never
                        End If
                    Next
                End Sub
            For Each c As Control In ctrl.Controls
                StopBindingsWhenRemoved(c)
            Next
        End Sub

    End Module

End Namespace
