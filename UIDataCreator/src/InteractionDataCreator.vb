' Draws an interaction diagram in a ZedGraph pane from computed interaction results. The target is
' either the caller's on-screen control or a temporary off-screen control that is saved as a JPEG
' for a report. The section passed to the constructor supplies the units, axis names, fonts,
' colours and line width. RCCode must be assigned before Interaction is called with codeBased
' true, because the title suffixes read its regulation and name. Interaction clears the old
' curves, sets titles from the load-case type, adds curves for the results' type and variation,
' then rescales and repaints; two shared handlers format the tick labels.
Imports Parameters
Imports Parameters.LoadCaseInteraction
Imports Results
Imports Section
Imports ZedGraph

''' <summary>
''' Each Interaction call clears and rebuilds the curve list. Objects in GraphObjList, such as the
''' camera image, stay on a reused screen control across calls.
''' </summary>
Public Class InteractionDataCreator
    ''' <summary>
    ''' Set only by the constructor and read throughout Interaction for unit strings, axis-naming
    ''' convention and user view options.
    ''' </summary>
    Private Section As Section.Section
    ''' <summary>
    ''' Not assigned in this class. It is read only when codeBased is true, and if it is Nothing
    ''' then VB raises a NullReferenceException when building the title suffixes.
    ''' </summary>
    Public RCCode As Parameters.ReinforcedConcreteRegulation

    ''' <summary>
    ''' Only stores the section. RCCode stays unset until the caller assigns it.
    ''' </summary>
    Public Sub New(ByVal _section As Section.Section)
        Section = _section
    End Sub

    ''' <summary>
    ''' codeBased only decides whether regulation-specific suffixes go into the titles. When
    ''' forReport is true, ZedGraphControl1 is ignored and the file name, width and height are used.
    ''' When it is false, those three are ignored and the caller's control is drawn in place.
    ''' </summary>
    Public Sub Interaction(codeBased As Boolean, ByVal CurrentLoadCase As Parameters.LoadCaseInteraction, ByVal CurrentResults As Results.InteractionResults, ByVal ZedGraphControl1 As ZedGraphControl, ByVal [forReport] As Boolean, ByVal [imageFileNameReport] As String, ByVal [imageWidth] As Integer, ByVal [imageHeight] As Integer)

        Dim ZedGraphCext As ZedGraphControl
        ' Report mode builds a fresh control sized to the requested pixels, so the saved image
        ' gets that size and the caller's on-screen control is left untouched.
        If [forReport] Then
            ZedGraphCext = New ZedGraphControl
            ZedGraphCext.Width = imageWidth
            ZedGraphCext.Height = imageHeight
        Else
            ZedGraphCext = ZedGraphControl1
        End If

        ' Removing before adding leaves exactly one subscription per axis when the same screen
        ' control is redrawn many times. Without this, every call would attach another copy of
        ' each handler.
        RemoveHandler ZedGraphCext.GraphPane.XAxis.ScaleFormatEvent, AddressOf XScaleFormatEvent
        RemoveHandler ZedGraphCext.GraphPane.YAxis.ScaleFormatEvent, AddressOf YScaleFormatEvent
        AddHandler ZedGraphCext.GraphPane.XAxis.ScaleFormatEvent, AddressOf XScaleFormatEvent
        AddHandler ZedGraphCext.GraphPane.YAxis.ScaleFormatEvent, AddressOf YScaleFormatEvent

        With ZedGraphCext.GraphPane
            ' Old curves are cleared so a redraw replaces the previous diagram instead of stacking
            ' new curves on top of it.
            .CurveList.Clear()
            ' Zoom and pan are disabled so the view stays on the scale chosen by AxisChange.
            ' Cursor values are shown in place of point values.
            ZedGraphCext.IsEnableZoom = False
            ZedGraphCext.IsEnableVPan = False
            ZedGraphCext.IsEnableHPan = False
            ZedGraphCext.IsShowPointValues = False
            ZedGraphCext.IsShowCursorValues = True
            ZedGraphCext.IsShowContextMenu = False

            ' IsOmitMag stops ZedGraph from adding a magnitude factor to the axis titles, which
            ' already carry their own unit strings.
            .XAxis.Title.IsOmitMag = True
            .YAxis.Title.IsOmitMag = True

            .XAxis.MajorGrid.IsVisible = True
            .YAxis.MajorGrid.IsVisible = True
            ' Zero lines mark where force and moment change sign, so the origin is visible on the
            ' diagram.
            .YAxis.MajorGrid.IsZeroLine = True
            .XAxis.MajorGrid.IsZeroLine = True

            ' The suffixes stay empty when codeBased is false, so the titles then show only the
            ' plain quantity names.
            Dim additionalTitleSegmentPMM As String = ""
            Dim additionalTitleSegmentM As String = ""
            Dim additionalTitleSegmentP As String = ""

            If codeBased Then
                ' NMy uses the horizontal-axis name and NMz the vertical-axis name. Any other type
                ' is handled as a moment-moment diagram that uses both names.
                If CurrentLoadCase.Type = InteractionType.NMy Then
                    ' The regulations EUROCODE_2_2004 and ACI_318_19 get φPn/φMn notation, and
                    ' every other regulation gets Nrd/Mrd notation.
                    If RCCode.Regulation = ReinforcedConcreteCode.EUROCODE_2_2004 Or RCCode.Regulation = ReinforcedConcreteCode.ACI_318_19 Then
                        additionalTitleSegmentPMM = " (φPn - φMn," + Section.UserViewOptions.AxesConvention.getHorAxisName() + " as per " + RCCode.name() + ")"
                        additionalTitleSegmentM = " (φMn," + Section.UserViewOptions.AxesConvention.getHorAxisName() + ")"
                        additionalTitleSegmentP = " (φPn)"
                    Else
                        additionalTitleSegmentPMM = " (Nrd - Mrd," + Section.UserViewOptions.AxesConvention.getHorAxisName() + " as per " + RCCode.name() + ")"
                        additionalTitleSegmentM = " (Mrd," + Section.UserViewOptions.AxesConvention.getHorAxisName() + ")"
                        additionalTitleSegmentP = " (Nrd)"
                    End If
                ElseIf CurrentLoadCase.Type = InteractionType.NMz Then
                    If RCCode.Regulation = ReinforcedConcreteCode.EUROCODE_2_2004 Or RCCode.Regulation = ReinforcedConcreteCode.ACI_318_19 Then
                        additionalTitleSegmentPMM = " (φPn - φMn," + Section.UserViewOptions.AxesConvention.getVerAxisName() + " as per " + RCCode.name() + ")"
                        additionalTitleSegmentM = " (φMn," + Section.UserViewOptions.AxesConvention.getVerAxisName() + ")"
                        additionalTitleSegmentP = " (φPn)"
                    Else
                        additionalTitleSegmentPMM = " (Nrd - Mrd," + Section.UserViewOptions.AxesConvention.getVerAxisName() + " as per " + RCCode.name() + ")"
                        additionalTitleSegmentM = " (Mrd," + Section.UserViewOptions.AxesConvention.getVerAxisName() + ")"
                        additionalTitleSegmentP = " (Nrd)"
                    End If
                Else

                    ' In the moment-moment case, additionalTitleSegmentP labels the Y axis, so it
                    ' holds the vertical-axis moment instead of an axial force.
                    If RCCode.Regulation = ReinforcedConcreteCode.EUROCODE_2_2004 Or RCCode.Regulation = ReinforcedConcreteCode.ACI_318_19 Then
                        additionalTitleSegmentPMM = " (φMn," + Section.UserViewOptions.AxesConvention.getHorAxisName() + " - φMn," + Section.UserViewOptions.AxesConvention.getVerAxisName() + " as per " + RCCode.name() + ")"
                        additionalTitleSegmentM = " (φMn," + Section.UserViewOptions.AxesConvention.getHorAxisName() + ")"
                        additionalTitleSegmentP = " (φMn," + Section.UserViewOptions.AxesConvention.getVerAxisName() + ")"
                    Else
                        additionalTitleSegmentPMM = " (Mrd," + Section.UserViewOptions.AxesConvention.getHorAxisName() + " - Mrd," + Section.UserViewOptions.AxesConvention.getVerAxisName() + " as per " + RCCode.name() + ")"
                        additionalTitleSegmentM = " (Mrd," + Section.UserViewOptions.AxesConvention.getHorAxisName() + ")"
                        additionalTitleSegmentP = " (Mrd," + Section.UserViewOptions.AxesConvention.getVerAxisName() + ")"
                    End If
                End If

            End If


            ' Titles follow CurrentLoadCase.Type, while the curves below follow
            ' CurrentResults.Type. Example: with NMy, codeBased false, horizontal axis name y and
            ' load case LC1, the title reads "Axial force - Moment about y - LC1".
            If CurrentLoadCase.Type = InteractionType.NMy Then

                .Title.Text = "Axial force - Moment about " + Section.UserViewOptions.AxesConvention.getHorAxisName() + additionalTitleSegmentPMM + " - " + CurrentLoadCase.Name
                .XAxis.Title.Text = "Moment about " + Section.UserViewOptions.AxesConvention.getHorAxisName() + additionalTitleSegmentM & " [" & Section.Units.Moment_string & "]"
                .YAxis.Title.Text = "Axial force" + additionalTitleSegmentP + " [" + Section.Units.Force_string & "]"

            ElseIf CurrentLoadCase.Type = InteractionType.NMz Then

                .Title.Text = "Axial force - Moment about " + Section.UserViewOptions.AxesConvention.getVerAxisName() + additionalTitleSegmentPMM + " - " + CurrentLoadCase.Name
                .XAxis.Title.Text = "Moment about " + Section.UserViewOptions.AxesConvention.getVerAxisName() + additionalTitleSegmentM & " [" & Section.Units.Moment_string & "]"
                .YAxis.Title.Text = "Axial force" + additionalTitleSegmentP + " [" + Section.Units.Force_string & "]"
            Else

                ' For the moment-moment case, both axes carry moments, so both axis titles use the
                ' moment unit string.
                .Title.Text = "Moment about " + Section.UserViewOptions.AxesConvention.getHorAxisName() + " - Moment about " + Section.UserViewOptions.AxesConvention.getVerAxisName() + additionalTitleSegmentPMM + " - " + CurrentLoadCase.Name
                .XAxis.Title.Text = "Moment about " + Section.UserViewOptions.AxesConvention.getHorAxisName() + additionalTitleSegmentM & " [" & Section.Units.Moment_string & "]"
                .YAxis.Title.Text = "Moment about " + Section.UserViewOptions.AxesConvention.getVerAxisName() + additionalTitleSegmentP + " [" + Section.Units.Moment_string & "]"

            End If
            ' The position is given as fractions of the pane, so the icon sits in the top-right
            ' corner: 96% across, 1% down, 3% wide and 4% high, whatever the pane size.
            Dim cameraImage As New ImageObj(My.Resources.cam, New RectangleF(0.96F, 0.01F, 0.03F, 0.04F), CoordType.PaneFraction, AlignH.Left, AlignV.Top)

            ' The icon is added only on screen, and only when no ImageObj is present yet, so
            ' repeated redraws do not stack copies. Report images never show it.
            If Not [forReport] AndAlso Not .GraphObjList.Exists(Function(o) TypeOf o Is ImageObj) Then .GraphObjList.Add(cameraImage)
            ' Fonts scale with the pane only for report images. On screen, the font sizes from the
            ' user options are used as given.
            .IsFontsScaled = [forReport]
            ' Title, axis-title and tick-label fonts are each copied field by field from their own
            ' font in the user view options.
            .Title.FontSpec.Family = Section.UserViewOptions.GraphTitleFont.FontFamily.Name
            .Title.FontSpec.Size = Section.UserViewOptions.GraphTitleFont.Size
            .Title.FontSpec.IsBold = Section.UserViewOptions.GraphTitleFont.Bold
            .Title.FontSpec.IsItalic = Section.UserViewOptions.GraphTitleFont.Italic
            .Title.FontSpec.IsUnderline = Section.UserViewOptions.GraphTitleFont.Underline
            .XAxis.Title.FontSpec.Family = Section.UserViewOptions.xAxisFont.FontFamily.Name
            .XAxis.Title.FontSpec.Size = Section.UserViewOptions.xAxisFont.Size
            .XAxis.Title.FontSpec.IsBold = Section.UserViewOptions.xAxisFont.Bold
            .XAxis.Title.FontSpec.IsItalic = Section.UserViewOptions.xAxisFont.Italic
            .XAxis.Title.FontSpec.IsUnderline = Section.UserViewOptions.xAxisFont.Underline
            .YAxis.Title.FontSpec.Family = Section.UserViewOptions.yAxisFont.FontFamily.Name
            .YAxis.Title.FontSpec.Size = Section.UserViewOptions.yAxisFont.Size
            .YAxis.Title.FontSpec.IsBold = Section.UserViewOptions.yAxisFont.Bold
            .YAxis.Title.FontSpec.IsItalic = Section.UserViewOptions.yAxisFont.Italic
            .YAxis.Title.FontSpec.IsUnderline = Section.UserViewOptions.yAxisFont.Underline
            .XAxis.Scale.FontSpec.Family = Section.UserViewOptions.xAxisValuesFont.FontFamily.Name
            .XAxis.Scale.FontSpec.Size = Section.UserViewOptions.xAxisValuesFont.Size
            .XAxis.Scale.FontSpec.IsBold = Section.UserViewOptions.xAxisValuesFont.Bold
            .XAxis.Scale.FontSpec.IsItalic = Section.UserViewOptions.xAxisValuesFont.Italic
            .XAxis.Scale.FontSpec.IsUnderline = Section.UserViewOptions.xAxisValuesFont.Underline
            .YAxis.Scale.FontSpec.Family = Section.UserViewOptions.yAxisValuesFont.FontFamily.Name
            .YAxis.Scale.FontSpec.Size = Section.UserViewOptions.yAxisValuesFont.Size
            .YAxis.Scale.FontSpec.IsBold = Section.UserViewOptions.yAxisValuesFont.Bold
            .YAxis.Scale.FontSpec.IsItalic = Section.UserViewOptions.yAxisValuesFont.Italic
            .YAxis.Scale.FontSpec.IsUnderline = Section.UserViewOptions.yAxisValuesFont.Underline

            ' For both axial-force types, the moment goes on X and the axial force on Y, matching
            ' the axis titles set above.
            If CurrentResults.Type = InteractionType.NMy Or CurrentResults.Type = InteractionType.NMz Then
                ' No variation draws only the first curve, so valuesPMM must hold at least
                ' one entry. Its legend label is hidden because there is nothing to tell apart.
                If CurrentLoadCase.Variation = Parameters.LoadCaseInteraction.ValueToVary.NoVariation Then
                    ' Each result entry carries its own colour, so curves keep the colours
                    ' assigned where the results were produced.
                    Dim c = CurrentResults.valuesPMM(0).color
                    Dim List As New PointPairList
                    ' The loop is 1-based and reads index i-1. N_values sets the point count, so
                    ' My_values or Mz_values must hold at least as many entries.
                    For i As Integer = 1 To CurrentResults.valuesPMM(0).InteractionSurface.N_values.Count
                        Dim Mx, N As Double
                        ' For NMy the X value is My, and otherwise it is Mz. Mx only holds the
                        ' chosen moment.
                        If CurrentResults.Type = InteractionType.NMy Then
                            Mx = CurrentResults.valuesPMM(0).InteractionSurface.My_values(i - 1)
                        Else
                            Mx = CurrentResults.valuesPMM(0).InteractionSurface.Mz_values(i - 1)
                        End If

                        N = CurrentResults.valuesPMM(0).InteractionSurface.N_values(i - 1)
                        List.Add(Mx, N)
                    Next
                    Dim myCurve As LineItem
                    ' The legend text is "ρ=" followed by the entry's value, formatted by the same
                    ' formatter as the tick labels.
                    myCurve = .AddCurve("ρ=" & NumberFormatter.Number.ConvertToString(CurrentResults.valuesPMM(0).value), List, c, SymbolType.None)
                    myCurve.Line.Width = Section.UserViewOptions.GraphThickness
                    myCurve.Line.IsVisible = True
                    myCurve.Line.IsAntiAlias = True
                    myCurve.Line.IsOptimizedDraw = True
                    myCurve.Symbol.Border.IsVisible = True
                    myCurve.Symbol.Fill = New Fill(Color.Firebrick)
                    myCurve.Label.IsVisible = False
                ElseIf CurrentLoadCase.Variation = Parameters.LoadCaseInteraction.ValueToVary.ReinforcementRatio Then
                    ' Every reinforcement-ratio curve is drawn with its own colour and a visible ρ label.
                    ' Any other variation leaves the pane with no curves.
                    For Each Curve As Results.SingleInteractionCurvePMM In CurrentResults.valuesPMM
                        Dim c = Curve.color
                        Dim List As New PointPairList
                        ' Points are added in stored order without closing the curve, unlike the
                        ' moment-moment contours below.
                        For i As Integer = 1 To Curve.InteractionSurface.N_values.Count
                            Dim Mx, N As Double
                            If CurrentResults.Type = InteractionType.NMy Then
                                Mx = Curve.InteractionSurface.My_values(i - 1)
                            Else
                                Mx = Curve.InteractionSurface.Mz_values(i - 1)
                            End If

                            N = Curve.InteractionSurface.N_values(i - 1)
                            List.Add(Mx, N)
                        Next
                        Dim myCurve As LineItem
                        myCurve = .AddCurve("ρ=" & NumberFormatter.Number.ConvertToString(Curve.value), List, c, SymbolType.None)
                        myCurve.Line.Width = Section.UserViewOptions.GraphThickness
                        myCurve.Line.IsVisible = True
                        myCurve.Line.IsAntiAlias = True
                        myCurve.Line.IsOptimizedDraw = True
                        myCurve.Symbol.Border.IsVisible = True
                        myCurve.Symbol.Fill = New Fill(Color.Firebrick)
                        myCurve.Label.IsVisible = True
                    Next
                End If
            ElseIf CurrentResults.Type = InteractionType.MyMz Then
                ' MM with no variation also draws only the first curve, so valuesMM must
                ' not be empty.
                If CurrentLoadCase.Variation = Parameters.LoadCaseInteraction.ValueToVary.NoVariation Then
                    Dim c = CurrentResults.valuesMM(0).color
                    Dim List As New PointPairList
                    ' The point count comes from My_values, so Mz_values must be at least that
                    ' long.
                    For i As Integer = 1 To CurrentResults.valuesMM(0).InteractionList.My_values.Count
                        Dim Mx, My As Double
                        Mx = CurrentResults.valuesMM(0).InteractionList.My_values(i - 1)
                        My = CurrentResults.valuesMM(0).InteractionList.Mz_values(i - 1)
                        List.Add(Mx, My)
                    Next
                    ' Adding the first point again closes the contour. Example: stored points A,
                    ' B, C become A, B, C, A, four pairs, so the line returns to its start. This
                    ' needs at least one stored point.
                    List.Add(CurrentResults.valuesMM(0).InteractionList.My_values(0), CurrentResults.valuesMM(0).InteractionList.Mz_values(0))
                    Dim myCurve As LineItem
                    ' Each MM curve belongs to one axial force, so its label shows N with the
                    ' force unit, for example "N=100 kN" if the unit string is kN.
                    myCurve = .AddCurve("N=" & NumberFormatter.Number.ConvertToString(CurrentResults.valuesMM(0).value) & " " & Section.Units.Force_string, List, c, SymbolType.None)
                    myCurve.Line.Width = Section.UserViewOptions.GraphThickness
                    myCurve.Line.IsVisible = True
                    myCurve.Line.IsAntiAlias = True
                    myCurve.Line.IsOptimizedDraw = True
                    myCurve.Symbol.Border.IsVisible = True
                    myCurve.Symbol.Fill = New Fill(Color.Firebrick)
                    myCurve.Label.IsVisible = False
                ElseIf CurrentLoadCase.Variation = Parameters.LoadCaseInteraction.ValueToVary.AxialForce Then
                    For Each Curve As Results.SingleInteractionCurveMM In CurrentResults.valuesMM
                        Dim c = Curve.color
                        Dim List As New PointPairList
                        For i As Integer = 1 To Curve.InteractionList.My_values.Count
                            Dim Mx, My As Double
                            Mx = Curve.InteractionList.My_values(i - 1)
                            My = Curve.InteractionList.Mz_values(i - 1)
                            List.Add(Mx, My)
                        Next
                        List.Add(Curve.InteractionList.My_values(0), Curve.InteractionList.Mz_values(0))
                        Dim myCurve As LineItem
                        myCurve = .AddCurve("N=" & NumberFormatter.Number.ConvertToString(Curve.value) & " " & Section.Units.Force_string, List, c, SymbolType.None)
                        myCurve.Line.Width = Section.UserViewOptions.GraphThickness
                        myCurve.Line.IsVisible = True
                        myCurve.Line.IsAntiAlias = True
                        myCurve.Line.IsOptimizedDraw = True
                        myCurve.Symbol.Border.IsVisible = True
                        myCurve.Symbol.Fill = New Fill(Color.Firebrick)
                        myCurve.Label.IsVisible = True
                    Next
                ElseIf CurrentLoadCase.Variation = Parameters.LoadCaseInteraction.ValueToVary.ReinforcementRatio Then
                    For Each Curve As Results.SingleInteractionCurveMM In CurrentResults.valuesMM
                        Dim c = Curve.color
                        Dim List As New PointPairList
                        For i As Integer = 1 To Curve.InteractionList.My_values.Count
                            Dim Mx, My As Double
                            Mx = Curve.InteractionList.My_values(i - 1)
                            My = Curve.InteractionList.Mz_values(i - 1)
                            List.Add(Mx, My)
                        Next
                        List.Add(Curve.InteractionList.My_values(0), Curve.InteractionList.Mz_values(0))
                        Dim myCurve As LineItem
                        myCurve = .AddCurve("ρ=" & NumberFormatter.Number.ConvertToString(Curve.value), List, c, SymbolType.None)
                        myCurve.Line.Width = Section.UserViewOptions.GraphThickness
                        myCurve.Line.IsVisible = True
                        myCurve.Line.IsAntiAlias = True
                        myCurve.Line.IsOptimizedDraw = True
                        myCurve.Symbol.Border.IsVisible = True
                        myCurve.Symbol.Fill = New Fill(Color.Firebrick)
                        myCurve.Label.IsVisible = True
                    Next
                End If
            End If

            ' The 45-degree gradient fills from the user options are used only on screen. A report
            ' image keeps the new control's own fills.
            If Not forReport Then
                .Chart.Fill = New Fill(Section.UserViewOptions.ChartPaneBackColor1, Section.UserViewOptions.ChartPaneBackColor2, 45)
                .Fill = New Fill(Section.UserViewOptions.ChartAxesBackColor1, Section.UserViewOptions.ChartAxesBackColor2, 45)
            End If
        End With
        ' AxisChange recomputes the scale ranges from the curves just added, so it must run after
        ' them. Invalidate then asks the screen control to repaint.
        ZedGraphCext.AxisChange()
        ZedGraphCext.Invalidate()

        If forReport Then
            ' GetImage renders the pane to a bitmap, which the Using block disposes after saving
            ' it as JPEG to the given path. The temporary control is then disposed, while a
            ' caller's control is never disposed here.
            Using reportImage = ZedGraphCext.GetImage
                reportImage.Save(imageFileNameReport, System.Drawing.Imaging.ImageFormat.Jpeg)
            End Using
            ZedGraphCext.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Tick values on X go through the same formatter as the curve labels, so axis numbers and
    ''' legend values look alike.
    ''' </summary>
    Private Shared Function XScaleFormatEvent(ByVal pane As GraphPane, ByVal axis As Axis, ByVal val As Double, ByVal index As Integer) As String
        Return NumberFormatter.Number.ConvertToString(val)
    End Function

    ''' <summary>
    ''' The Y axis uses the same formatting as X, so both axes show numbers in one style.
    ''' </summary>
    Private Shared Function YScaleFormatEvent(ByVal pane As GraphPane, ByVal axis As Axis, ByVal val As Double, ByVal index As Integer) As String
        Return NumberFormatter.Number.ConvertToString(val)
    End Function

End Class
