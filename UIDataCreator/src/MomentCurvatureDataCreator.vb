Imports ZedGraph
Imports Section
Imports Parameters
Imports Results
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports NumberFormatter

''' <summary>
''' Draws one curve per result set of a moment-curvature load case, with optional bilinearized
''' curves.
''' </summary>
Public Class MomentCurvatureDataCreator

    Private Section As Section.Section

    Public Sub New(ByVal _section As Section.Section)
        Section = _section
    End Sub

    ''' <summary>
    ''' An Axial load case plots axial force against strain; any other type plots moment against
    ''' curvature. With forReport a new off-screen control of imageWidth by imageHeight is drawn and
    ''' saved as a JPEG to imageFileNameReport. Otherwise ZedGraphControl1 on screen is used.
    ''' </summary>
    Public Sub MomentCurvature(ByVal CurrentLoadCase As LoadCaseMomentCurvature,
                               ByVal CurrentResults As MomentForce_CurvatureStrainResults,
                               ByVal showBilinearizedCurve As Boolean,
                               ZedGraphControl1 As ZedGraph.ZedGraphControl,
                               ByVal forReport As Boolean, ByVal imageFileNameReport As String,
                               ByVal imageWidth As Integer, ByVal imageHeight As Integer)

        Dim theZedGraphControl As ZedGraphControl

        'Check where the graph should be drawn
        If forReport = True Then
            theZedGraphControl = New ZedGraphControl()
            theZedGraphControl.Width = imageWidth
            theZedGraphControl.Height = imageHeight
        Else
            theZedGraphControl = ZedGraphControl1
        End If

        'Tell ZedGraph to use my function to format labels on X and Y axes
        AddHandler theZedGraphControl.GraphPane.XAxis.ScaleFormatEvent, AddressOf XScaleFormatEvent
        AddHandler theZedGraphControl.GraphPane.YAxis.ScaleFormatEvent, AddressOf YScaleFormatEvent

        'get a reference to the GraphPane (basically this is a "chart")
        Dim myPane As GraphPane = theZedGraphControl.GraphPane

        'Clear previous curves
        myPane.CurveList.Clear()

        'Generally, it is preferred that Mouse Pan and Zoom be disabled when 
        'adding Custom Context Menu items because it is easy for the user
        'to disable the Context Menu item and still have the Pan and Zoom active
        theZedGraphControl.IsEnableZoom = False
        theZedGraphControl.IsEnableVPan = False
        theZedGraphControl.IsEnableHPan = False

        'Set the property that controls whether point values are displayed when 
        'the mouse hovers over a point
        theZedGraphControl.IsShowPointValues = False

        'Set the property that controls whether the mouse cursor x,y values are 
        'displayed in the status bar
        theZedGraphControl.IsShowCursorValues = True

        'Set the property that controls whether the context menu is shown
        theZedGraphControl.IsShowContextMenu = False

        ' Only the X axis title keeps ZedGraph's magnitude factor, so scaled curvature or strain
        ' values stay readable.
        myPane.XAxis.Title.IsOmitMag = False
        myPane.YAxis.Title.IsOmitMag = True
        myPane.XAxis.MajorGrid.IsVisible = True
        myPane.YAxis.MajorGrid.IsVisible = True
        myPane.YAxis.MajorGrid.IsZeroLine = True
        myPane.XAxis.MajorGrid.IsZeroLine = True


        'Set title and axes titles
        If CurrentLoadCase.Type = LoadCaseMomentCurvature.MomentCurvatureType.Axial Then
            myPane.Title.Text = "Axial force - Strain Curve (" + CurrentLoadCase.Name + ")"
            myPane.XAxis.Title.Text = "Strain"
            myPane.YAxis.Title.Text = "Axial force [" + Section.Units.Force_string + "]"
        Else
            myPane.Title.Text = "Moment - Curvature Curve (" + CurrentLoadCase.Name + ")"
            myPane.XAxis.Title.Text = "Curvature [" + Section.Units.Curvature_string + "]"
            myPane.YAxis.Title.Text = "Moment [" + Section.Units.Moment_string + "]"
        End If

        'Sets the Camera image if you choose the option to save images
        Dim cameraImage As New ImageObj(My.Resources.cam, New RectangleF(0.96F, 0.01F, 0.03F, 0.04F), CoordType.PaneFraction, AlignH.Left, AlignV.Top)

        If Not forReport AndAlso Not myPane.GraphObjList.Exists(Function(o) TypeOf o Is ImageObj) Then myPane.GraphObjList.Add(cameraImage)
        ' Fonts scale with the pane size only for report images, so text stays in proportion to
        ' the fixed image size. On screen the set sizes are kept.
        myPane.IsFontsScaled = forReport

        'Set fonts
        myPane.Title.FontSpec.Family = Section.UserViewOptions.GraphTitleFont.FontFamily.Name
        myPane.Title.FontSpec.Size = Section.UserViewOptions.GraphTitleFont.Size
        myPane.Title.FontSpec.IsBold = Section.UserViewOptions.GraphTitleFont.Bold
        myPane.Title.FontSpec.IsItalic = Section.UserViewOptions.GraphTitleFont.Italic
        myPane.Title.FontSpec.IsUnderline = Section.UserViewOptions.GraphTitleFont.Underline

        myPane.XAxis.Title.FontSpec.Family = Section.UserViewOptions.xAxisFont.FontFamily.Name
        myPane.XAxis.Title.FontSpec.Size = Section.UserViewOptions.xAxisFont.Size
        myPane.XAxis.Title.FontSpec.IsBold = Section.UserViewOptions.xAxisFont.Bold
        myPane.XAxis.Title.FontSpec.IsItalic = Section.UserViewOptions.xAxisFont.Italic
        myPane.XAxis.Title.FontSpec.IsUnderline = Section.UserViewOptions.xAxisFont.Underline

        myPane.YAxis.Title.FontSpec.Family = Section.UserViewOptions.yAxisFont.FontFamily.Name
        myPane.YAxis.Title.FontSpec.Size = Section.UserViewOptions.yAxisFont.Size
        myPane.YAxis.Title.FontSpec.IsBold = Section.UserViewOptions.yAxisFont.Bold
        myPane.YAxis.Title.FontSpec.IsItalic = Section.UserViewOptions.yAxisFont.Italic
        myPane.YAxis.Title.FontSpec.IsUnderline = Section.UserViewOptions.yAxisFont.Underline

        myPane.XAxis.Scale.FontSpec.Family = Section.UserViewOptions.xAxisValuesFont.FontFamily.Name
        myPane.XAxis.Scale.FontSpec.Size = Section.UserViewOptions.xAxisValuesFont.Size
        myPane.XAxis.Scale.FontSpec.IsBold = Section.UserViewOptions.xAxisValuesFont.Bold
        myPane.XAxis.Scale.FontSpec.IsItalic = Section.UserViewOptions.xAxisValuesFont.Italic
        myPane.XAxis.Scale.FontSpec.IsUnderline = Section.UserViewOptions.xAxisValuesFont.Underline

        myPane.YAxis.Scale.FontSpec.Family = Section.UserViewOptions.yAxisValuesFont.FontFamily.Name
        myPane.YAxis.Scale.FontSpec.Size = Section.UserViewOptions.yAxisValuesFont.Size
        myPane.YAxis.Scale.FontSpec.IsBold = Section.UserViewOptions.yAxisValuesFont.Bold
        myPane.YAxis.Scale.FontSpec.IsItalic = Section.UserViewOptions.yAxisValuesFont.Italic
        myPane.YAxis.Scale.FontSpec.IsUnderline = Section.UserViewOptions.yAxisValuesFont.Underline


        ' The legend prefix is N when there is no variation or the axial force varies, and ρ when
        ' the reinforcement ratio varies. Any other Variation leaves the prefix and legend empty.
        Dim VariationValue As String = ""

        If CurrentLoadCase.Variation = LoadCaseMomentCurvature.ValueToVary.AxialForce Or CurrentLoadCase.Variation = LoadCaseMomentCurvature.ValueToVary.NoVariation Then
            VariationValue = "N"
        ElseIf CurrentLoadCase.Variation = LoadCaseMomentCurvature.ValueToVary.ReinforcementRatio Then
            VariationValue = "ρ"
        End If

        For Each Results As SingleMomentForce_CurvatureStrainCurve In CurrentResults.values
            Dim myCurve As LineItem
            Dim thecolor As Color = Results.color

            'Fill ppl for positive side
            Dim ppl As PointPairList = New PointPairList()
            Dim X As Double, Y As Double
            ' e_phi_values and Force_Moment_values are paired by index. Force_Moment_values needs
            ' at least as many entries as e_phi_values, or the index goes out of range.
            For j = 1 To Results.e_phi_values.Count
                X = Results.e_phi_values(j - 1)
                Y = Results.Force_Moment_values(j - 1)
                ppl.Add(X, Y)
            Next

            Dim strLegend As String = ""

            If CurrentLoadCase.Variation = LoadCaseMomentCurvature.ValueToVary.AxialForce Or CurrentLoadCase.Variation = LoadCaseMomentCurvature.ValueToVary.NoVariation Then
                ' Axial force values carry the force unit; reinforcement ratios are written without
                ' a unit.
                strLegend = VariationValue + "=" + Number.ConvertToString(Results.value) + " " + Section.Units.Force_string
            ElseIf CurrentLoadCase.Variation = LoadCaseMomentCurvature.ValueToVary.ReinforcementRatio Then
                strLegend = VariationValue + "=" + Number.ConvertToString(Results.value)
            End If

            'Add components
            myCurve = myPane.AddCurve(strLegend, ppl, thecolor, SymbolType.None)
            myCurve.Line.Width = Section.UserViewOptions.GraphThickness
            myCurve.Line.IsVisible = True
            myCurve.Line.IsAntiAlias = True
            myCurve.Line.IsOptimizedDraw = True
            myCurve.Symbol.Border.IsVisible = True
            myCurve.Symbol.Fill = New Fill(Color.Firebrick)

            ' Legend entries are hidden when the axial force is held constant.
            myCurve.Label.IsVisible = CurrentLoadCase.Variation <> LoadCaseMomentCurvature.ValueToVary.NoVariation

            ' An empty result set gets no end marks, since ppl(0) would throw on an empty list.
            If ppl.Count > 0 Then
                'Add green little mark to gray values
                Dim pplGray As PointPairList = New PointPairList()
                ' Diamonds mark the first and last computed points, filled in the curve's colour.
                pplGray.Add(ppl(0))
                pplGray.Add(ppl(ppl.Count - 1))

                myCurve = myPane.AddCurve("", pplGray, Color.Green, SymbolType.Diamond)
                myCurve.Line.Width = Section.UserViewOptions.GraphThickness
                myCurve.Line.IsVisible = False
                myCurve.Line.IsAntiAlias = True
                myCurve.Line.IsOptimizedDraw = True
                myCurve.Symbol.Border.IsVisible = True
                myCurve.Symbol.Fill = New Fill(thecolor)
            End If

            ' ppl(0) and the last point are read here without the count check above, so a
            ' successful bilinearization must come with at least one curve point.
            If Results.BilinearizationSuccessful = True And showBilinearizedCurve = True Then
                Dim pplBilinearization As PointPairList = New PointPairList()
                ' Points are joined in this order. The dashed line goes from the curve's first
                ' point through the negative point, the origin and the positive point to the last
                ' point.
                pplBilinearization.Add(ppl(0)) 'Add first point of the curve
                pplBilinearization.Add(New PointPair(Results.BilinearizationPoint_Negative.x, Results.BilinearizationPoint_Negative.y))
                pplBilinearization.Add(New PointPair(0, 0))
                pplBilinearization.Add(New PointPair(Results.BilinearizationPoint_Positive.x, Results.BilinearizationPoint_Positive.y))
                pplBilinearization.Add(ppl(ppl.Count - 1)) 'Add last point of the curve

                myCurve = myPane.AddCurve("", pplBilinearization, thecolor, SymbolType.None)
                ' The width is fixed at 1, whatever GraphThickness is, so the dashed line stays
                ' thinner than the computed curve.
                myCurve.Line.Width = 1
                myCurve.Line.DashOn = 11
                myCurve.Line.DashOff = 5
                ' The Custom style is what makes ZedGraph use the DashOn/DashOff lengths of 11 and
                ' 5.
                myCurve.Line.Style = Drawing2D.DashStyle.Custom
                myCurve.Line.IsVisible = True
                myCurve.Line.IsAntiAlias = True
                myCurve.Line.IsOptimizedDraw = True
                myCurve.Symbol.Border.IsVisible = False
                myCurve.Label.IsVisible = False

                'Add green little mark to gray values
                Dim pplBilinearizationExtremes As PointPairList = New PointPairList()
                ' Only the two bilinearization points are marked, not the origin or the curve
                ' ends.
                pplBilinearizationExtremes.Add(New PointPair(Results.BilinearizationPoint_Negative.x, Results.BilinearizationPoint_Negative.y))
                pplBilinearizationExtremes.Add(New PointPair(Results.BilinearizationPoint_Positive.x, Results.BilinearizationPoint_Positive.y))

                myCurve = myPane.AddCurve("", pplBilinearizationExtremes, Color.Green, SymbolType.Diamond)
                myCurve.Line.Width = 1
                myCurve.Line.IsVisible = False
                myCurve.Line.IsAntiAlias = True
                myCurve.Line.IsOptimizedDraw = True
                myCurve.Symbol.Border.IsVisible = True
                myCurve.Symbol.Fill = New Fill(thecolor)
            End If

        Next

        'do the background gradients
        If forReport = False Then
            myPane.Chart.Fill = New Fill(Section.UserViewOptions.ChartPaneBackColor1, Section.UserViewOptions.ChartPaneBackColor2, 45.0F)
            myPane.Fill = New Fill(Section.UserViewOptions.ChartAxesBackColor1, Section.UserViewOptions.ChartAxesBackColor2, 45.0F)
        End If

        ' AxisChange must run after all curves are added so the axis ranges cover every curve
        ' before drawing or saving.
        theZedGraphControl.AxisChange()
        theZedGraphControl.Invalidate()

        ' If we are to save the current content to file
        If forReport = True Then
            'Save to file
            Using reportImage As Image = theZedGraphControl.GetImage()
                reportImage.Save(imageFileNameReport, ImageFormat.Jpeg)
            End Using
            theZedGraphControl.Dispose()
        End If

    End Sub


    ''' <summary>
    ''' Axis labels use the shared NumberFormatter instead of ZedGraph's default format.
    ''' </summary>
    Private Function XScaleFormatEvent(ByVal pane As ZedGraph.GraphPane, ByVal axis As ZedGraph.Axis, ByVal val As Double, ByVal index As Integer) As String
        XScaleFormatEvent = NumberFormatter.Number.ConvertToString(val)
    End Function

    Private Function YScaleFormatEvent(ByVal pane As ZedGraph.GraphPane, ByVal axis As ZedGraph.Axis, ByVal val As Double, ByVal index As Integer) As String
        YScaleFormatEvent = NumberFormatter.Number.ConvertToString(val)
    End Function

End Class
