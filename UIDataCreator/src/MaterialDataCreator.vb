Imports ZedGraph
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Geometry
Imports System.Windows.Forms

''' <summary>
''' Draws a material's stress-strain curve from its segments. vo must be set before otherMaterial is
''' called, because its thickness and colours are read there and a Nothing vo throws.
''' </summary>
Public Class MaterialDataCreator

    Private Units As Parameters.Units
    Public vo As Section.UserViewOptions

    Public Sub New(ByVal _units As Parameters.Units)
        Units = _units.Clone()
    End Sub

    ''' <summary>
    ''' With forReport the chart is drawn on a new off-screen control of imageWidth by imageHeight
    ''' and saved as a JPEG to imageFileNameReport. Otherwise it is drawn on ZedGraphControl1 and
    ''' nothing is saved.
    ''' </summary>
    Public Sub otherMaterial(ByVal materialToDraw As Parameters.OtherMaterial,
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

        'Sets the Camera image if you choose the option to save images
        Dim cameraImage As New ImageObj(My.Resources.cam, New RectangleF(0.96F, 0.01F, 0.03F, 0.04F), CoordType.PaneFraction, AlignH.Left, AlignV.Top)
        ' The camera icon appears only on screen, so saved images never contain it.
        If Not forReport AndAlso Not myPane.GraphObjList.Exists(Function(o) TypeOf o Is ImageObj) Then myPane.GraphObjList.Add(cameraImage)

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

        myPane.XAxis.Title.IsOmitMag = True
        myPane.YAxis.Title.IsOmitMag = True
        myPane.XAxis.MajorGrid.IsVisible = True
        myPane.YAxis.MajorGrid.IsVisible = True
        myPane.YAxis.MajorGrid.IsZeroLine = True
        myPane.XAxis.MajorGrid.IsZeroLine = True


        myPane.Title.Text = "Stress - Strain curve"
        myPane.XAxis.Title.Text = "Strain"
        myPane.YAxis.Title.Text = "Stress [" + Units.Stress_string + "]"


        ' curvePoints is the drawn curve. allSegments holds only segment end points, which are
        ' shown as diamonds without a line.
        Dim curvePoints As PointPairList = New PointPairList()
        Dim allSegments As PointPairList = New PointPairList()
        Dim counter As Integer = 0

        ' Points are joined in list order, so segments must be listed in the order they should be
        ' drawn.
        For Each Segment As Parameters.Material_Segment In materialToDraw.Segments
            allSegments.Add(Segment.eStart, Segment.sStart)

            ' The last segment also contributes its end point so both ends of the curve are
            ' marked. A constant segment ends at its start stress, as in the curve itself.
            If counter = materialToDraw.Segments.Count - 1 Then 'the last segment
                If Segment.Type = Parameters.Material_Segment.SegmentType.Constant Then
                    allSegments.Add(Segment.eEnd, Segment.sStart)
                Else
                    allSegments.Add(Segment.eEnd, Segment.sEnd)
                End If
            End If
            Select Case Segment.Type
                Case Parameters.Material_Segment.SegmentType.Constant
                    curvePoints.Add(Segment.eStart, Segment.sStart)
                    curvePoints.Add(Segment.eEnd, Segment.sStart)
                Case Parameters.Material_Segment.SegmentType.Linear
                    curvePoints.Add(Segment.eStart, Segment.sStart)
                    curvePoints.Add(Segment.eEnd, Segment.sEnd)
                Case Parameters.Material_Segment.SegmentType.Quadratic
                    Dim A, B, C As Double
                    ' Coefficients come from the start, end and third points of the segment.
                    Geometry.Tools.FitToQuadraticCurve(Segment.eStart, Segment.sStart, Segment.eEnd, Segment.sEnd, Segment.e3, Segment.s3, A, B, C)
                    ' Curved segments are sampled at 31 evenly spaced strains (30 steps). For
                    ' example, eStart 0 and eEnd 0.003 give steps of 0.0001. NaN stresses are
                    ' dropped, and the line joins the neighbouring points.
                    For i = 0 To 30
                        Dim e As Double = Segment.eStart + i * (Segment.eEnd - Segment.eStart) / 30
                        Dim s As Double = A * e ^ 2 + B * e + C
                        If Double.IsNaN(s) = False Then curvePoints.Add(e, s)
                    Next
                Case Parameters.Material_Segment.SegmentType.Cubic
                    Dim A, B, C, d As Double
                    Geometry.Tools.FitToCubicCurve(Segment.eStart, Segment.sStart, Segment.eEnd, Segment.sEnd, Segment.e3, Segment.s3, Segment.e4, Segment.s4, A, B, C, d)
                    For i = 0 To 30
                        Dim e As Double = Segment.eStart + i * (Segment.eEnd - Segment.eStart) / 30
                        Dim s As Double = A * e ^ 3 + B * e ^ 2 + C * e + d
                        If Double.IsNaN(s) = False Then curvePoints.Add(e, s)
                    Next
            End Select
            counter = counter + 1
        Next

        Dim myCurve As LineItem

        'Add components
        myCurve = myPane.AddCurve(materialToDraw.NameUI, curvePoints, Color.Red, SymbolType.None)
        myCurve.Line.Width = vo.GraphThickness
        myCurve.Line.IsVisible = True
        myCurve.Line.IsAntiAlias = True
        myCurve.Line.IsOptimizedDraw = True
        myCurve.Symbol.Border.IsVisible = True
        myCurve.Symbol.Fill = New Fill(Color.Firebrick)

        ' The empty label keeps the marks out of the legend.
        myCurve = myPane.AddCurve("", allSegments, Color.Green, SymbolType.Diamond)
        myCurve.Line.Width = vo.GraphThickness
        myCurve.Line.IsVisible = False
        myCurve.Line.IsAntiAlias = True
        myCurve.Line.IsOptimizedDraw = True
        myCurve.Symbol.Border.IsVisible = True
        myCurve.Symbol.Fill = New Fill(Color.Firebrick)


        'do the background gradients
        If forReport = False Then
            ' Gradients are only for the screen; report images keep the default fill.
            myPane.Chart.Fill = New Fill(vo.ChartPaneBackColor1, vo.ChartPaneBackColor2, 45.0F)
            myPane.Fill = New Fill(vo.ChartAxesBackColor1, vo.ChartAxesBackColor2, 45.0F)
        End If

        ' AxisChange recomputes the axis ranges from the new points. It must run before the image
        ' is taken or the axes keep their old range.
        theZedGraphControl.AxisChange()
        theZedGraphControl.Invalidate()

        ' If we are to save the current content to file
        If forReport = True Then
            'Save to file
            Using reportImage As System.Drawing.Image = theZedGraphControl.GetImage()
                reportImage.Save(imageFileNameReport, ImageFormat.Jpeg)
            End Using
            theZedGraphControl.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Axis labels use the shared NumberFormatter instead of ZedGraph's default format.
    ''' </summary>
    Private Function XScaleFormatEvent(ByVal pane As ZedGraph.GraphPane, ByVal axis As ZedGraph.Axis, ByVal val As Double,
                                       ByVal index As Integer) As String
        XScaleFormatEvent = NumberFormatter.Number.ConvertToString(val)
    End Function

    Private Function YScaleFormatEvent(ByVal pane As ZedGraph.GraphPane, ByVal axis As ZedGraph.Axis, ByVal val As Double,
                                       ByVal index As Integer) As String
        YScaleFormatEvent = NumberFormatter.Number.ConvertToString(val)
    End Function

End Class
