' Shows the interaction curves stored for a section's load cases in a ZedGraph chart, and lets the
' user read values under the cursor, recolour curves and export the points. ComboBox1 picks a load
' case and ComboBox2 picks one curve within its results. CurrentLoadCase and CurrentResults
' recompute that pair from the current selection on every call rather than caching it. The
' codeBased flag chooses between the code-based and the general lists everywhere. CreateColorMap
' must fill cmap before SetupColors or AddColor run, and indexToDraw_values carries the chosen
' curve to the cursor readout and the text export.
Imports ZedGraph
Imports System.Drawing.Color
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports UIDataCreator
Imports Parameters.LoadCaseInteraction
Imports ReinforcedConcreteCode = Parameters.ReinforcedConcreteCode
Imports NumberFormatter.Number


Public Class InteractionResultsForm

    ''' <summary>
    ''' Bound to ComboBox1 in the Load handler, so it must be assigned before the form loads.
    ''' </summary>
    Public loadCases As GeneralTools.SortableBindingList(Of Parameters.LoadCaseInteraction)
    Public Section As Section.Section
    ''' <summary>
    ''' True selects the code-based load cases and results, False the general ones; it also decides
    ''' whether φ factors are read and shown in the readout.
    ''' </summary>
    Public codeBased As Boolean = True
    ''' <summary>
    ''' Colour table filled by CreateColorMap: one row per colour, with columns alpha, red, green
    ''' and blue, each in 0..255.
    ''' </summary>
    Private cmap(,) As Integer
    ''' <summary>
    ''' Index into valuesMM or valuesPMM of the curve that CursorValueEvent reads and Button2_Click
    ''' exports.
    ''' </summary>
    Private indexToDraw_values As Integer = 0

    ''' <summary>
    ''' Both selection handlers are detached before the data sources are cleared, so clearing them
    ''' cannot re-enter the handlers against a disposed form.
    ''' </summary>
    Private Sub Form_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler ComboBox1.SelectedIndexChanged, AddressOf Me.ComboBox1_SelectedIndexChanged
        RemoveHandler ComboBox2.SelectedIndexChanged, AddressOf Me.ComboBox2_SelectedIndexChanged
        ComboBox1.DataSource = Nothing
        ComboBox2.DataSource = Nothing
    End Sub

    Private Sub InteractionResultsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Centres Button1 horizontally in Panel2; for example, a 300 px panel and a 75 px button
        ' give 150 - 37.5 = 112.5, which CInt rounds to 112.
        Me.Button1.Location = New System.Drawing.Point(CInt(Me.Panel2.Width / 2 - Me.Button1.Width / 2), Me.Button1.Location.Y)

        ' Binding can raise ComboBox1_SelectedIndexChanged already; that call does nothing because
        ' cmap is still Nothing at this point.
        Me.ComboBox1.DataSource = loadCases
        Me.ComboBox1.DisplayMember = "Name"

        ' ZedGraph calls CursorValueEvent to get the tooltip text for the mouse position.
        AddHandler ZedGraphControl1.CursorValueEvent, AddressOf CursorValueEvent

        CreateColorMap()
 
        DrawInteractionGraph()
        ' Runs the selection logic once by hand, now that cmap exists, for the load case selected
        ' initially.
        ComboBox1_SelectedIndexChanged(Me, Nothing)

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        ' A cmap of Nothing means the form is still loading, so selections made by data binding
        ' are ignored until Load has built the colour table.
        If ComboBox1.SelectedIndex <> -1 AndAlso cmap IsNot Nothing Then
            ' Colours are assigned before drawing, so curves that have no colour yet are drawn
            ' with their map colour.
            SetupColors()
            DrawInteractionGraph()

            ' A load case without variation is always read at curve 0, and ComboBox2 is disabled
            ' for it; otherwise the previous ComboBox2 selection is kept.
            If loadCases(ComboBox1.SelectedIndex).Variation = ValueToVary.NoVariation Then
                indexToDraw_values = 0
            Else
                indexToDraw_values = ComboBox2.SelectedIndex
            End If

            ComboBox2.Enabled = Not (loadCases(ComboBox1.SelectedIndex).Variation = ValueToVary.NoVariation)
            If loadCases(ComboBox1.SelectedIndex).Variation = ValueToVary.AxialForce Then
                Me.Label2.Text = "Axial force [" & Section.Units.Force_string & "]"
            ElseIf loadCases(ComboBox1.SelectedIndex).Variation = ValueToVary.ReinforcementRatio Then
                Me.Label2.Text = "Reinforcement ratio"
            End If
            Me.Panel3.Visible = Not (loadCases(ComboBox1.SelectedIndex).Variation = ValueToVary.NoVariation)

            ' Assigning ComboBox2.DataSource can itself raise ComboBox2_SelectedIndexChanged,
            ' which also updates indexToDraw_values and the colour swatch.
            If CurrentResults.Type = InteractionType.MyMz Then
                ComboBox2.DataSource = CurrentResults.valuesMM
                Me.Label7.BackColor = CurrentResults.valuesMM(Me.indexToDraw_values).color
            Else
                ComboBox2.DataSource = CurrentResults.valuesPMM
                Me.Label7.BackColor = CurrentResults.valuesPMM(Me.indexToDraw_values).color
            End If
            ComboBox2.DisplayMember = "value"
            ' Label3 and Label4 give the units of the x and y values, Label8 and Label5 their
            ' names; the names follow the lists CursorValueEvent reads: My against Mz, My against
            ' N, or Mz against N.
            Me.Label3.Text = Section.Units.Moment_string
            If CurrentResults.Type = InteractionType.MyMz Then
                Me.Label4.Text = Section.Units.Moment_string
                Me.Label5.Text = "M" & Section.UserViewOptions.AxesConvention.getVerAxisName
                Me.Label8.Text = "M" & Section.UserViewOptions.AxesConvention.getHorAxisName
            Else
                Me.Label4.Text = Section.Units.Force_string
                Me.Label5.Text = "N"
                If (CurrentResults.Type = InteractionType.NMy) Then
                    Me.Label8.Text = "M" & Section.UserViewOptions.AxesConvention.getHorAxisName
                Else
                    Me.Label8.Text = "M" & Section.UserViewOptions.AxesConvention.getVerAxisName
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' ComboBox1's index is applied directly to this list, so loadCases must hold the same load
    ''' cases in the same order.
    ''' </summary>
    Private Function CurrentLoadCase() As Parameters.LoadCaseInteraction
        If codeBased Then
            CurrentLoadCase = Section.ParametersData.LoadCases.LoadCasesInteractionRCcodeBased(Me.ComboBox1.SelectedIndex)
        Else
            CurrentLoadCase = Section.ParametersData.LoadCases.LoadCasesInteractionGeneral(Me.ComboBox1.SelectedIndex)
        End If
    End Function

    ''' <summary>
    ''' Matches the result to the selected load case by name. Because it runs anew on each call, it
    ''' always follows the current ComboBox1 selection.
    ''' </summary>
    Private Function CurrentResults() As Results.InteractionResults
        If codeBased Then
            CurrentResults = Section.Results.ResultsInteractionRCcodeBased.Find(Function(res As Results.InteractionResults) res.LoadCaseName = CurrentLoadCase.Name)
        Else
            CurrentResults = Section.Results.ResultsInteractionGeneral.Find(Function(res As Results.InteractionResults) res.LoadCaseName = CurrentLoadCase.Name)
        End If
    End Function

    ''' <summary>
    ''' Spreads the curves evenly over the colour table by their 1-based position. For example, 4
    ''' curves map to AddColor(1..4, 0, 4), giving table entries 17, 33, 48 and 64.
    ''' </summary>
    Private Sub SetupColors()

        Dim i As Integer = 1
        If CurrentResults.Type = InteractionType.MyMz Then
            For Each res As Results.SingleInteractionCurveMM In CurrentResults.valuesMM
                ' Colours the user picked in Label7_Click set colorHasBeenSet, so they survive
                ' later calls.
                If res.colorHasBeenSet = False Then
                    res.color = AddColor(i, 0, CurrentResults.valuesMM.Count)
                End If
                i = i + 1
            Next
        Else
            For Each res As Results.SingleInteractionCurvePMM In CurrentResults.valuesPMM
                If res.colorHasBeenSet = False Then
                    res.color = AddColor(i, 0, CurrentResults.valuesPMM.Count)
                End If
                i = i + 1

            Next

        End If

    End Sub

    ''' <summary>
    ''' A new InteractionDataCreator is built on every redraw, so the section's current RC
    ''' regulation is always used.
    ''' </summary>
    Private Sub DrawInteractionGraph()
        Dim creator As New InteractionDataCreator(Section)
        creator.RCCode = Section.ParametersData.RCRegulation
        creator.Interaction(codeBased, CurrentLoadCase, CurrentResults, ZedGraphControl1, False, "", 0, 0)
    End Sub

    ''' <summary>
    ''' Reads off the curve value at the cursor's x position. For each segment whose x range
    ''' contains the cursor, it interpolates y and keeps the segment whose y lies closest to the
    ''' cursor on screen. It then draws dashed guide lines to that point, fills the text boxes and
    ''' returns the tooltip text.
    ''' </summary>
    Private Function CursorValueEvent(ByVal sender As Object, ByVal pane As GraphPane, ByVal mousePt As Point) As String
        ' mousePt is the position of the mouse on ZedGraphControl1, in pixels
        Dim xPosition, yPosition As Double ' x| position and y| position
        Dim yValue As Double
        Dim values_x, values_y As List(Of Double)
        Dim yPhi_values As List(Of Double)
        Dim x1, x2, y1, y2, xFound, yFound As Double
        Dim phi1, phi2 As Double
        Dim phiOut As Double
        Dim resOut As Results.InteractionResults

        ' Converts the mouse pixel position into axis values.
        ZedGraphControl1.GraphPane.ReverseTransform(mousePt, xPosition, yPosition)

        resOut = CurrentResults()
        ' x is always a moment list and y is Mz for MyMz and N otherwise; phiFactors runs
        ' point-for-point with them.
        Select Case resOut.Type
            Case InteractionType.MyMz
                values_x = resOut.valuesMM(indexToDraw_values).InteractionList.My_values
                values_y = resOut.valuesMM(indexToDraw_values).InteractionList.Mz_values
                yPhi_values = resOut.valuesMM(indexToDraw_values).InteractionList.phiFactors
            Case InteractionType.NMy
                values_x = resOut.valuesPMM(indexToDraw_values).InteractionSurface.My_values
                values_y = resOut.valuesPMM(indexToDraw_values).InteractionSurface.N_values
                yPhi_values = resOut.valuesPMM(indexToDraw_values).InteractionSurface.phiFactors
            Case InteractionType.NMz
                values_x = resOut.valuesPMM(indexToDraw_values).InteractionSurface.Mz_values
                values_y = resOut.valuesPMM(indexToDraw_values).InteractionSurface.N_values
                yPhi_values = resOut.valuesPMM(indexToDraw_values).InteractionSurface.phiFactors
        End Select


        ' assign the starting distance to search
        Dim distMin As Double = Double.MaxValue
        Dim minFound As Boolean = False
        ' Starts at the second point so that each step looks at the segment from point ii-1 to
        ' point ii.
        For ii As Integer = 0 To values_x.Count - 1
            If ii > 0 Then
                x1 = values_x(ii - 1)
                x2 = values_x(ii)
                ' Both tests are needed because the curve can run right to left as well as left to
                ' right.
                If (xPosition >= x1 And xPosition <= x2) Or (xPosition <= x1 And xPosition >= x2) Then
                    y1 = values_y(ii - 1)
                    y2 = values_y(ii)
                    If codeBased Then
                        phi1 = yPhi_values(ii - 1)
                        phi2 = yPhi_values(ii)
                    End If

                    Dim loc1 As Location = New Location(xPosition, yPosition, CoordType.AxisXYScale)
                    ' Linear interpolation on the segment; for example, x1=0, y1=100, x2=10,
                    ' y2=200 and a cursor x of 4 give 100 + 10 * 4 = 140.
                    Dim loc2 As Location = New Location(xPosition, y1 + (y2 - y1) / (x2 - x1) * (xPosition - x1), CoordType.AxisXYScale)

                    Dim pt1 As PointF = loc1.Transform(ZedGraphControl1.GraphPane)
                    Dim pt2 As PointF = loc2.Transform(ZedGraphControl1.GraphPane)

                    ' The gap is measured in pixels, not axis units, so the chosen branch is the
                    ' one nearest the cursor as the user sees it, whatever the two axis ranges
                    ' are.
                    Dim dist As Double = Math.Abs(pt2.Y - pt1.Y)
                    If dist < distMin Then
                        distMin = dist
                        xFound = xPosition
                        yFound = yPosition
                        yValue = y1 + (y2 - y1) / (x2 - x1) * (xPosition - x1)
                        If codeBased Then
                            ' φ is interpolated along the segment with the same fraction as y.
                            phiOut = phi1 + (phi2 - phi1) / (x2 - x1) * (xPosition - x1)
                        End If
                        minFound = True
                    End If

                End If
            End If

        Next

        ' When no segment spans the cursor, xFound, yFound and yValue keep their default of 0, so
        ' the guide lines go to that point and the tooltip text is empty.
        xPosition = xFound
        yPosition = yFound
        ' Clearing removes the previous guide lines, together with any other graph objects on the
        ' pane.
        ZedGraphControl1.GraphPane.GraphObjList.Clear()
        Dim xAxisMinimum As Double = ZedGraphControl1.GraphPane.XAxis.Scale.Min
        Dim yAxisMinimum As Double = ZedGraphControl1.GraphPane.YAxis.Scale.Min
        ' Vertical dashed line from the bottom of the y axis up to the curve point; arrow size 0
        ' leaves a plain line.
        Dim l2 As New ArrowObj(Color.Black, 0, xPosition, yAxisMinimum, xPosition, yValue)

        l2.Line.Style = DashStyle.Dash
        ZedGraphControl1.GraphPane.GraphObjList.Add(l2)

        ' Horizontal dashed line from the left end of the x axis across to the curve point.
        Dim l1 As New ArrowObj(Color.Black, 0, xAxisMinimum, yValue, xPosition, yValue)

        l1.Line.Style = DashStyle.Dash
        ZedGraphControl1.GraphPane.GraphObjList.Add(l1)

        ' Repaints right away so the guide lines follow the mouse.
        ZedGraphControl1.Invalidate()
        ZedGraphControl1.Refresh()

        ' return a string to be displayed as the tooltip
        If minFound Then
            TextBox5.Text = ConvertToString(xPosition)
            TextBox5.Refresh()
            TextBox4.Text = ConvertToString(yValue)
            TextBox4.Refresh()

            Dim phiStr As String = ""
            ' φ is appended only for code-based results under EUROCODE_2_2004; phiOut is
            ' interpolated only when codeBased is True.
            If codeBased And (Section.ParametersData.RCRegulation.Regulation = ReinforcedConcreteCode.EUROCODE_2_2004) Then
                phiStr = ", " & ChrW(&H3C6) & "=" & ConvertToString(phiOut)
            End If

            Dim textForX As String = ""
            Dim textForY As String = ""
            ' The Eurocode labels are written with φ (φMn, φPn); all other cases use Mrd and Nrd,
            ' with the axis name added to moments.
            If codeBased Then
                If CurrentLoadCase.Type = Parameters.LoadCaseInteraction.InteractionType.NMy Then

                    If (Section.ParametersData.RCRegulation.Regulation = ReinforcedConcreteCode.EUROCODE_2_2004) Then
                        textForX = ChrW(&H3C6) & "Mn," & Section.UserViewOptions.AxesConvention.getHorAxisName & "="
                        textForY = ChrW(&H3C6) & "Pn="
                    Else
                        textForX = "Mrd," & Section.UserViewOptions.AxesConvention.getHorAxisName & "="
                        textForY = "Nrd="
                    End If

                ElseIf CurrentLoadCase.Type = Parameters.LoadCaseInteraction.InteractionType.NMz Then
                    If (Section.ParametersData.RCRegulation.Regulation = ReinforcedConcreteCode.EUROCODE_2_2004) Then
                        textForX = ChrW(&H3C6) & "Mn," & Section.UserViewOptions.AxesConvention.getVerAxisName & "="
                        textForY = ChrW(&H3C6) & "Pn="
                    Else
                        textForX = "Mrd," & Section.UserViewOptions.AxesConvention.getVerAxisName & "="
                        textForY = "Nrd="
                    End If
                Else
                    If (Section.ParametersData.RCRegulation.Regulation = ReinforcedConcreteCode.EUROCODE_2_2004) Then
                        textForX = ChrW(&H3C6) & "Mn," & Section.UserViewOptions.AxesConvention.getHorAxisName & "="
                        textForY = ChrW(&H3C6) & "Mn," & Section.UserViewOptions.AxesConvention.getVerAxisName & "="
                    Else
                        textForX = "Mrd," & Section.UserViewOptions.AxesConvention.getHorAxisName & "="
                        textForY = "Mrd," & Section.UserViewOptions.AxesConvention.getVerAxisName & "="
                    End If

                End If
            Else
                If CurrentLoadCase.Type = Parameters.LoadCaseInteraction.InteractionType.NMy Then
                    textForX = "Mrd," & Section.UserViewOptions.AxesConvention.getHorAxisName & "="
                    textForY = "Nrd="
                ElseIf CurrentLoadCase.Type = Parameters.LoadCaseInteraction.InteractionType.NMz Then
                    textForX = "Mrd," & Section.UserViewOptions.AxesConvention.getVerAxisName & "="
                    textForY = "Nrd="
                Else
                    textForX = "Mrd," & Section.UserViewOptions.AxesConvention.getHorAxisName & "="
                    textForY = "Mrd," & Section.UserViewOptions.AxesConvention.getVerAxisName & "="
                End If
            End If

            ' x is always a moment, so it takes moment units; y takes moment units for MyMz and
            ' force units otherwise.
            If CurrentLoadCase.Type = Parameters.LoadCaseInteraction.InteractionType.MyMz Then
                CursorValueEvent = textForX & ConvertToString(xPosition) & " " & Section.Units.Moment_string & ", " & textForY & ConvertToString(yValue) & " " & Section.Units.Moment_string & phiStr

            Else
                CursorValueEvent = textForX & ConvertToString(xPosition) & " " & Section.Units.Moment_string & ", " & textForY & ConvertToString(yValue) & " " & Section.Units.Force_string & phiStr
            End If
        Else
            CursorValueEvent = ""
        End If
    End Function

    ''' <summary>
    ''' Builds a 64-colour table in which blue rises into cyan, then green, yellow and red, and ends
    ''' in a darker red. Each channel follows the same ramp-plateau-ramp profile r, shifted along
    ''' the table.
    ''' </summary>
    Private Sub CreateColorMap()
        Dim fade As Integer = 64
        Dim alpha As Integer = 255

        ' Ratio of the total colors to the number of control points (roughly the number of colors between each control point color)

        ReDim cmap(fade - 1, 3)
        Dim colors(fade - 1, 2) As Single

        ' "step" is the number of control colors
        Dim step1 As Integer = CInt(Math.Ceiling(fade / 4.0))

        ' There are only exact matches if (ncolors MOD 4 == 1)
        ' If not, we need to calculate the closest matches
        Dim extra As Integer = 0
        If fade Mod 4 = 1 Then
            extra = 1
        End If

        ' r holds 3 * step1 - 1 = 47 values: (i+1)/16 rising to 1 for i = 0..15, 1 for i = 16..30,
        ' and (47-i)/16 falling from 1 to 1/16 for i = 31..46.
        Dim r(3 * step1 - 2) As Single
        Dim i3(3 * step1 - 2) As Integer
        Dim i1(3 * step1 - 2) As Integer
        Dim i2(3 * step1 - 2) As Integer
        For i As Integer = 0 To r.Length - 1
            ' r goes from 1 to 0 to 1 though the control points
            If i < step1 Then
                r(i) = CSng(i + 1) / CSng(step1)
            ElseIf i >= step1 AndAlso i < 2 * step1 - 1 Then
                r(i) = 1
            ElseIf i >= 2 * step1 - 1 Then
                r(i) = CSng(3 * step1 - 1 - i) / CSng(step1)
            End If

            ' i1 and i3 find the color points above and below the current color point
            ' i2 increments by three and is usually the same color as one of i1 or i3
            i2(i) = CInt(Math.Ceiling(step1 / 2.0)) - extra + i
            i1(i) = i2(i) + step1
            i3(i) = i2(i) - step1
        Next


        Dim alt As Integer = 0
        ' For each of the control colors in i1 & i3, set the color at that control point
        ' The control point colors will only show up exactly at the control points
        ' If ncolors MOD 4 != 1, we need to build in an offset
        For i As Integer = 0 To i3.Length - 1
            ' alt counts the positive i3 entries, 38 here; it sets where blue starts reading r so
            ' that blue ends at r's last value.
            If i3(i) > 0 Then
                alt += 1
            End If
        Next

        For i As Integer = 0 To fade - 1
            For j As Integer = 0 To i1.Length - 1
                ' Red is r(i - 24): 0 below row 24, rising to 1 by row 39, flat to row 55, then
                ' falling to 0.5 at row 63, since rows past 63 are dropped.
                If i = i1(j) AndAlso i1(j) < fade Then
                    colors(i, 0) = r(i - i1(0))
                End If
            Next

            ' i2 color is for in between control points
            ' Usually is the same as one of i1 or i3
            For j As Integer = 0 To i2.Length - 1
                ' Green is r(i - 8): non-zero only for rows 8..54.
                If i = i2(j) AndAlso i2(j) < fade Then
                    colors(i, 1) = r(i - i2(0))
                End If
            Next

            For j As Integer = 0 To i3.Length - 1
                ' Blue is r(8 + i), starting at 9/16 at row 0, reaching 1 by row 7 and fading to
                ' 1/16 at row 38; negative i3 entries are skipped.
                If i = i3(j) AndAlso i3(j) >= 0 Then
                    colors(i, 2) = r(r.Length - 1 - alt + i)
                End If
            Next
        Next

        ' Every entry is fully opaque, and channel fractions become 0..255 integers.
        For i As Integer = 0 To fade - 1
            cmap(i, 0) = alpha

            For j As Integer = 0 To 2
                cmap(i, j + 1) = CInt(colors(i, j) * 255)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Maps Z linearly onto table entries 1..ncolors, with Z = zmin giving 1 and Z = zmax giving
    ''' ncolors. For example, ncolors = 64, Z = 2 and the range 0..4 give (128 + 2) / 4 = 32.5,
    ''' which CInt rounds to 32.
    ''' </summary>
    Private Function AddColor(ByVal Z As Double, ByVal zmin As Double, ByVal zmax As Double) As Color
        Dim ncolors As Integer = cmap.GetLength(0)

        Dim index As Integer = 1
        ' An empty range (zmin = zmax) keeps entry 1 and so avoids dividing by zero.
        If zmin <> zmax Then
            index = CInt((ncolors * (Z - zmin) + (zmax - Z)) / (zmax - zmin))
        End If

        ' Clamping keeps a Z outside zmin..zmax inside the table.
        If index < 1 Then
            index = 1
        End If

        If index > ncolors Then
            index = ncolors
        End If

        ' The index is 1-based, hence the -1 on the row.
        Return System.Drawing.Color.FromArgb(cmap(index - 1, 0), cmap(index - 1, 1), cmap(index - 1, 2), cmap(index - 1, 3))
    End Function

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' Only the stored index and the swatch change here; the chart itself is not redrawn.
        indexToDraw_values = ComboBox2.SelectedIndex
        If CurrentResults.Type = InteractionType.MyMz Then
            Me.Label7.BackColor = CurrentResults.valuesMM(ComboBox2.SelectedIndex).color
        Else
            Me.Label7.BackColor = CurrentResults.valuesPMM(ComboBox2.SelectedIndex).color
        End If
    End Sub

    Private Sub ComboBox2_Format(ByVal sender As Object, ByVal e As System.Windows.Forms.ListControlConvertEventArgs) Handles ComboBox2.Format
        ' Shows the numeric curve values in the list through the shared number formatter.
        If IsNumeric(e.Value) Then e.Value = ConvertToString(CDbl(e.Value))
    End Sub

    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.Click
        Dim rslt As DialogResult = Me.ColorDialog1.ShowDialog
        If rslt = Windows.Forms.DialogResult.OK Then
            Dim colorSelChanged As Boolean = False
            ' colorHasBeenSet is raised only when the chosen colour differs from the swatch, so
            ' confirming the same colour leaves SetupColors free to recolour that curve.
            If Not Me.Label7.BackColor.Equals(Me.ColorDialog1.Color) Then
                colorSelChanged = True
            End If
            Me.Label7.BackColor = Me.ColorDialog1.Color
            If CurrentResults.Type = InteractionType.MyMz Then
                CurrentResults.valuesMM(ComboBox2.SelectedIndex).color = Me.ColorDialog1.Color
                If colorSelChanged Then
                    CurrentResults.valuesMM(ComboBox2.SelectedIndex).colorHasBeenSet = True
                End If

            Else
                CurrentResults.valuesPMM(ComboBox2.SelectedIndex).color = Me.ColorDialog1.Color
                If colorSelChanged Then
                    CurrentResults.valuesPMM(ComboBox2.SelectedIndex).colorHasBeenSet = True
                End If

            End If
            ' Redraws so the chart picks up the new curve colour.
            Me.DrawInteractionGraph()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the chosen curve's points as two columns, each padded to 15 characters, in the same
    ''' x, y order as the chart.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        SaveFileDialog1.Title = "Save Graph Data Values"
        SaveFileDialog1.Filter = "Text files (*.txt)|*.txt|All files |*.*"
        SaveFileDialog1.FileName = ""

        ' Declares variables 
        Dim dlgRslt As DialogResult

        dlgRslt = SaveFileDialog1.ShowDialog()
        If dlgRslt = Windows.Forms.DialogResult.OK Then

            Try
                Dim fileName As String = SaveFileDialog1.FileName
                Using sw As New System.IO.StreamWriter(fileName)
                If CurrentResults.Type = InteractionType.MyMz Then
                    ' For MyMz, each row holds My then Mz at the same index.
                    For i As Integer = 1 To CurrentResults.valuesMM(indexToDraw_values).InteractionList.My_values.Count
                        Dim My As Double = CurrentResults.valuesMM(indexToDraw_values).InteractionList.My_values(i - 1)
                        Dim Mz As Double = CurrentResults.valuesMM(indexToDraw_values).InteractionList.Mz_values(i - 1)
                        sw.WriteLine(ConvertToString(My).PadRight(15, " ") & ConvertToString(Mz).PadRight(15, " "))
                    Next
                Else
                    ' The row count comes from the moment list that matches the load case type;
                    ' N_values is read at the same indices.
                    Dim count As Integer
                    If CurrentLoadCase.Type = InteractionType.NMy Then
                        count = CurrentResults.valuesPMM(indexToDraw_values).InteractionSurface.My_values.Count
                    Else
                        count = CurrentResults.valuesPMM(indexToDraw_values).InteractionSurface.Mz_values.Count
                    End If
                    For i As Integer = 1 To count
                        Dim N As Double = CurrentResults.valuesPMM(indexToDraw_values).InteractionSurface.N_values(i - 1)
                        Dim M As Double
                        If CurrentLoadCase.Type = InteractionType.NMy Then
                            M = CurrentResults.valuesPMM(indexToDraw_values).InteractionSurface.My_values(i - 1)
                        Else
                            M = CurrentResults.valuesPMM(indexToDraw_values).InteractionSurface.Mz_values(i - 1)
                        End If

                        ' The moment is written first and N second, matching the chart's x and y.
                        sw.WriteLine(ConvertToString(M).PadRight(15, " ") & ConvertToString(N).PadRight(15, " "))
                    Next
                End If
                End Using

            Catch ex As Exception
                ' Any failure to create or write the file is reported in a message box, and the
                ' form stays open.
                MessageBox.Show("Error creating text file! " & ex.Message, "Error writing to file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The toolbar buttons are told apart by their Tag strings.
    ''' </summary>
    Private Sub ToolStrip2_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip2.ItemClicked

        Dim control As ZedGraphControl = ZedGraphControl1
        Select Case e.ClickedItem.Tag
            Case "tsbPan"
                ' Panning and window zoom are switched on with no modifier key, so a plain mouse
                ' drag does the action.
                control.PanModifierKeys = System.Windows.Forms.Keys.None
                control.IsEnableHPan = True
                control.IsEnableVPan = True

            Case "tsbZoomIn"
                control.IsEnableHZoom = True
                control.IsEnableVZoom = True
                ' A fraction below 1 narrows the shown range (zoom in) and above 1 widens it. Zoom
                ' is enabled only for this call.
                control.ZoomPane(control.GraphPane, 0.8, New PointF(0, 0), False)
                ' Switched off again so the one-step zoom does not leave mouse zooming enabled.
                control.IsEnableHZoom = False
                control.IsEnableVZoom = False

            Case "tsbZoomOut"
                control.IsEnableHZoom = True
                control.IsEnableVZoom = True
                control.ZoomPane(control.GraphPane, 1.2, New PointF(0, 0), False)
                control.IsEnableHZoom = False
                control.IsEnableVZoom = False

            Case "tsbZoomWindow"
                control.ZoomModifierKeys = System.Windows.Forms.Keys.None
                control.IsEnableHZoom = True
                control.IsEnableVZoom = True
                control.IsEnableZoom = True

            Case "tsbZoomFit"
                ' Returns the axes to the scale saved before any zoom or pan.
                control.RestoreScale(control.GraphPane)
        End Select
    End Sub

    Private Sub InteractionResultsForm_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.HelpButtonClicked
        HelpRequest()
        ' Cancelling stops the form from entering its default help-cursor mode after the help file
        ' opens.
        e.Cancel = True
    End Sub

    Private Sub InteractionResultsForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        HelpRequest()
    End Sub

    ''' <summary>
    ''' Opens the help file in the application folder at the topic for code-based or for general
    ''' results, as chosen by codeBased.
    ''' </summary>
    Private Sub HelpRequest()
        If codeBased Then
            System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & "\CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "rccodeinteractionresultsform.htm")
        Else
            System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & "\CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "advancedinteractionresultsform.htm")
        End If
    End Sub


End Class
