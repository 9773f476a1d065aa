' Paints part of a section-drawing user control: text, axes, grid, ruler and dashed construction
' lines. It also maps points between device pixels and model coordinates, probes strain and
' stress, sets selection and feeds simulated mouse input. Model coordinates come from the view
' bounds in VO and the scale factors sx and sy. Device x grows rightward from VO.xmin and device y
' grows downward from VO.ymax. Sizes meant to stay fixed on screen (line widths, tick lengths,
' label sizes) are turned into model units with PixelsToWorldHorizontal and PixelsToWorldVertical
' before drawing under the model transform.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports GeometricEntities
Imports Geometry
Imports Section
Imports Parameters
Imports System.Math
Imports GeneralTools
Imports NumberFormatter
Imports Results
Imports SectionAnalysis

Partial Public Class Control
  Inherits System.Windows.Forms.UserControl




  '@#Disable near declaration


  '@#Enable near declaration

  Public Event SelectionChanged As SelectionChangedEventHandler


#Region "Private methods"


  ''' <summary>
  ''' Hands the paint Graphics to RePaint, so every repaint, whether from Refresh or invalidation,
  ''' goes through that one routine.
  ''' </summary>
  Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

    RePaint(e.Graphics)
  End Sub

  ''' <summary>
  ''' Overriding with an empty body skips the base class's background erase, so nothing is filled
  ''' before OnPaint runs.
  ''' </summary>
  Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)

    'do nothing when not painting

  End Sub

  Private Sub DrawText(ByVal g As Graphics,
                       ByVal textValue As String,
                       ByVal family As FontFamily,
                       ByVal style As FontStyle,
                       ByVal pixels_size As Single,
                       ByVal textColor As Color,
                       ByVal textPoint As PointF,
                       ByVal angle As Single)

    ' The text is measured and drawn in pixels without the world transform, as Label does:
    ' libgdiplus measures a font sized in model units as at least 1×2 units and misplaces its
    ' text. Device y points down, so the model's counterclockwise angle is negated.
    Dim state As Drawing2D.GraphicsState = g.Save
    ' The anchor point is mapped through the current model transform into device pixels before the
    ' transform is cleared, so the text still lands where the model point is shown.
    Dim at() As PointF = {textPoint}
    g.Transform.TransformPoints(at)
    g.ResetTransform()
    g.TranslateTransform(at(0).X, at(0).Y)
    ' Rotation is applied after the translation, so the text turns about the anchor pixel and not
    ' about the device origin.
    g.RotateTransform(-angle)
    Dim textFont As New Font(family, pixels_size, style)
    Dim textSize As SizeF = g.MeasureString(textValue, textFont)
    ' Drawing at (-width, -height) puts the text's bottom-right corner on the anchor, before
    ' rotation.
    Dim x As Single = -textSize.Width
    Dim y As Single = -textSize.Height
    g.DrawString(textValue, textFont, New SolidBrush(textColor), x, y)
    ' Restoring the saved state brings back the model transform that was cleared above, so later
    ' drawing is unaffected.
    g.Restore(state)
  End Sub

  ''' <summary>
  ''' The size in model units of text as DrawText draws it: measured in pixels without the world
  ''' transform, for the reason given there.
  ''' </summary>
  Private Function MeasureText(ByVal g As Graphics, ByVal textValue As String, ByVal textFont As Font) As SizeF
    Dim state As Drawing2D.GraphicsState = g.Save
    g.ResetTransform()
    Dim size As SizeF = g.MeasureString(textValue, textFont)
    g.Restore(state)
    ' Pixel sizes are divided by the scale factors; e.g. with sx = 40 pixels per unit, a label 100
    ' pixels wide measures 2.5 model units.
    Return New SizeF(PixelsToWorldHorizontal(size.Width), PixelsToWorldVertical(size.Height))
  End Function

  ''' <summary>
  ''' Draws an axis cross at a model point with lengths fixed in pixels, rotated counterclockwise by
  ''' angle degrees, and labels the axis ends.
  ''' </summary>
  Private Sub DrawAxes(ByVal g As System.Drawing.Graphics,
                       ByVal AtPoint As PointF,
                       ByVal angle As Double,
                       ByVal Pen As System.Drawing.Pen,
                       ByVal xAxisText As String,
                       ByVal yAxisText As String,
                       ByVal AxisTextBrush As System.Drawing.Brush,
                       ByVal axisLengthInPixels As Integer,
                       Optional ByVal DrawOnlyYaxis As Boolean = False)
    'dimension option is to draw only the y-axis

    'get transform
    Dim currentTransform As Drawing2D.Matrix = g.Transform.Clone
    ' An identity transform makes every length below a pixel length, whatever the current zoom.
    g.Transform = New Drawing2D.Matrix
    Dim atDevice As System.Drawing.Point = Me.TransformToDevice(New PointF(AtPoint.X, AtPoint.Y))

    ' The origin moves to the anchor's device pixel and the frame turns by -angle, because device
    ' y points down while the model angle is counterclockwise.
    g.TranslateTransform(atDevice.X, atDevice.Y)
    g.RotateTransform(CSng(-angle))

    'origin
    Dim origin As New System.Drawing.Point(0, 0)

    ' Create a path that consists of a single triangle.
    Dim hookPath As New GraphicsPath()
    ' Set up the path for the hook of the hook-shaped arrow.
    Dim curvePoints(2) As System.Drawing.Point
    ' The triangle is a path for a custom cap, whose coordinates GDI+ scales by the pen width, so
    ' width 2 doubles its size.
    curvePoints(0) = New System.Drawing.Point(0, 5)
    curvePoints(1) = New System.Drawing.Point(-2, 0)
    curvePoints(2) = New System.Drawing.Point(2, 0)
    hookPath.AddPolygon(curvePoints)

    ' Create the hook cap with the path created earlier.
    Dim hookCap As New CustomLineCap(Nothing, hookPath)

    ' Set the LineCap property to the custom cap.
    Pen.CustomEndCap = hookCap

    'pen width
    Pen.Width = 2

    If DrawOnlyYaxis = False Then
      ' The x-axis starts 3 pixels right of the origin, which clears the 3-pixel circle drawn
      ' below.
      g.DrawLine(Pen, 3, 0, axisLengthInPixels + 3, 0)
    End If

    ' Negative device y is up on screen, so this draws the y-axis upward from just above the
    ' circle.
    g.DrawLine(Pen, 0, -3, 0, -axisLengthInPixels + 3)

    ' A circle of radius 3 pixels centred on the origin.
    g.DrawEllipse(Pen, -3, -3, 6, 6)

    If DrawOnlyYaxis = False Then
      ' The x label is drawn 13 pixels short of the axis length and 3 pixels below the axis.
      g.DrawString(xAxisText, New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.Pixel), AxisTextBrush, axisLengthInPixels - 13, 3)
    End If

    Dim textSize As SizeF = g.MeasureString(yAxisText, New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.Pixel))

    ' The y label's right edge is 3 pixels left of the axis and its bottom sits 13 pixels below
    ' the axis length.
    g.DrawString(yAxisText, New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.Pixel),
                 AxisTextBrush, -3 - textSize.Width, -(axisLengthInPixels - 13) - textSize.Height)

    'return transform
    g.Transform = currentTransform.Clone

  End Sub

  ''' <summary>
  ''' Draws grid lines at whole multiples of the current grid step, starting from the model origin
  ''' and spanning the view.
  ''' </summary>
  Private Sub DrawGrid(ByVal g As Graphics)

    'plot grid
    If Me.VO.grid_dist_cur <> 0.0 Then

      ' The grid pen is solid and one pixel wide, given in model units, so its width does not
      ' change with zoom.
      Me.PenGrid.DashStyle = DashStyle.Solid
      '##OBS this now always draws a thin grid line
      Me.PenGrid.Width = Me.PixelsToWorldHorizontal(1)

      ' Four loops walk from 0 toward +x, +y, -x and -y. E.g. step 0.5 with xmin = -1.2 and xmax =
      ' 1.3 gives vertical lines at 0, 0.5 and 1.0, then 0, -0.5 and -1.0. If the view does not
      ' reach past 0 on a side, that loop draws nothing.
      Dim X As Single = 0.0
      Do While X < Me.VO.xmax
        g.DrawLine(Me.PenGrid, X, Me.VO.ymin, X, Me.VO.ymax)
        X = CSng(X + Me.VO.grid_dist_cur)
      Loop

      X = 0.0
      ' Here X holds a y value, and the lines run horizontally across the view.
      Do While X < Me.VO.ymax
        g.DrawLine(Me.PenGrid, Me.VO.xmin, X, Me.VO.xmax, X)
        X = CSng(X + Me.VO.grid_dist_cur)
      Loop

      X = 0.0
      Do While X > Me.VO.xmin
        g.DrawLine(Me.PenGrid, X, Me.VO.ymin, X, Me.VO.ymax)
        X = CSng(X - Me.VO.grid_dist_cur)
      Loop

      X = 0.0
      Do While X > Me.VO.ymin
        g.DrawLine(Me.PenGrid, Me.VO.xmin, X, Me.VO.xmax, X)
        X = CSng(X - Me.VO.grid_dist_cur)
      Loop
    End If
  End Sub

  ''' <summary>
  ''' Draws a ruler frame inset from the view edges, with major and minor ticks on all four sides
  ''' and labels at the major ticks. It also records the largest label sizes for other code to read.
  ''' </summary>
  Private Sub DrawRuler(ByVal g As Graphics)

    ' Both maxima are rebuilt on each call and stay zero when there is no grid step.
    MaximumWidthVerticalRulerValues = 0
    MaximumHeightHorizontalRulerValues = 0
    ' A zero step would never move the loops below, as in DrawGrid.
    If VO.grid_dist_cur = 0.0 Then Return

    Dim _rulerSubDivisions As Integer = RulerSubDivisions
    ' Gives the pixels per subdivision on the tighter axis. Below 3 pixels the subdivision count
    ' is scaled down. E.g. 5 subdivisions on a 10-pixel grid gives 2 pixels, so the count becomes
    ' CInt(2/3*5) = 3, never less than 1.
    Dim pixelsPerCycle As Integer = CInt(Math.Min(WorldToPixelsHorizontal(CSng(VO.grid_dist_cur)),
                                                  WorldToPixelsVertical(CSng(VO.grid_dist_cur))) /
                                          RulerSubDivisions)
    If (pixelsPerCycle < 3) Then
      _rulerSubDivisions = CInt(Max(1, pixelsPerCycle / 3 * RulerSubDivisions))
    End If

    'gonna write some text on the ruler
    ' Labels are measured and drawn in pixels without the world transform, as Label does:
    ' libgdiplus measures a font sized in model units as at least 1×2 units and misplaces its
    ' text. Sizes are returned in model units and a label is placed at a point in the current
    ' (model) transform.
    Dim measure = Function(text As String) MeasureText(g, text, RulerUnitsFont)
    ' The label's top-left point is mapped through the current transform, which includes the local
    ' translate and flip set around each call. The text is then drawn at that device pixel with no
    ' transform.
    Dim drawLabel = Sub(text As String, left As Single, top As Single)
                      Dim at() As PointF = {New PointF(left, top)}
                      g.Transform.TransformPoints(at)
                      Dim state As Drawing2D.GraphicsState = g.Save
                      g.ResetTransform()
                      g.DrawString(text, RulerUnitsFont, New SolidBrush(RulerUnitsColor), at(0))
                      g.Restore(state)
                    End Sub

    ' The four frame lines are inset by RulerOffsetPixels: top, bottom, right, then left. A width
    ' far below one pixel is drawn as GDI+'s thinnest line.
    g.DrawLine(New Pen(RulerColor, 1.0E-20F),
               CSng(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels)),
               CSng(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels)),
               CSng(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels)),
               CSng(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels)))
    g.DrawLine(New Pen(RulerColor, 1.0E-20F),
               CSng(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels)),
               CSng(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels)),
               CSng(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels)),
               CSng(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels)))
    g.DrawLine(New Pen(RulerColor, 1.0E-20F),
               CSng(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels)),
               CSng(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels)),
               CSng(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels)),
               CSng(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels)))
    g.DrawLine(New Pen(RulerColor, 1.0E-20F),
               CSng(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels)),
               CSng(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels)),
               CSng(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels)),
               CSng(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels)))

    ' Holds the model x of the right edge of the last label drawn. MinValue lets the first label
    ' through.
    Dim lastWrittenValue As Double = Double.MinValue
    Dim X As Double

    Dim counter As Integer = 0
    ' Ticks step by grid/subdivisions from 0 to the right frame edge. The counter makes every
    ' _rulerSubDivisions-th tick major, so major ticks fall on grid lines; e.g. grid 1 with 4
    ' subdivisions gives ticks every 0.25 and majors at 0, 1, 2. VB evaluates the limit and the
    ' step once, when the loop starts.
    For X = 0 To VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels) Step VO.grid_dist_cur / _rulerSubDivisions
      If counter = 0 Then
        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(X), CSng(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels)),
                   CSng(X), CSng(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels + RulerMajorLinePixels)))
        ' Moving the origin to the tick's inner end and flipping y makes positive local y point
        ' down the screen. The label offsets below then read like device offsets in model units.
        g.TranslateTransform(CSng(X), CSng(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels + RulerMajorLinePixels)))
        g.ScaleTransform(1, -1)
        Dim tickLabel As String = Number.ConvertToString(X, 3)
        Dim textSize As SizeF = measure(tickLabel)
        ' The width is taken for every major label, drawn or skipped.
        MaximumWidthVerticalRulerValues = Max(MaximumWidthVerticalRulerValues, CDbl(textSize.Width))

        ' textSize is in model units, as measure returns it, so labels are compared in model x. A
        ' label is skipped when its left edge would overlap the right edge of the last label
        ' written.
        Dim drawValue As Boolean = (X - textSize.Width / 2) > lastWrittenValue
        If drawValue Then
          drawLabel(tickLabel, -textSize.Width / 2, 0)
          lastWrittenValue = X + textSize.Width / 2
        End If

        ' The flip and the translation are undone in reverse order, leaving the transform as it
        ' was before the tick.
        g.ScaleTransform(1, -1)
        g.TranslateTransform(-CSng(X), CSng(-(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels + RulerMajorLinePixels))))

        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(X), CSng(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels)),
                   CSng(X), CSng(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels + RulerMajorLinePixels)))
        g.TranslateTransform(CSng(X), CSng(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels + RulerMajorLinePixels)))
        g.ScaleTransform(1, -1)
        tickLabel = Number.ConvertToString(X, 3)
        textSize = measure(tickLabel)
        MaximumWidthVerticalRulerValues = Max(MaximumWidthVerticalRulerValues, CDbl(textSize.Width))

        ' The bottom ruler reuses the top's decision, so both rulers label the same ticks.
        If drawValue Then
          ' An offset of -height puts the text above the bottom tick end, inside the frame.
          drawLabel(tickLabel, -textSize.Width / 2, -textSize.Height)
        End If

        g.ScaleTransform(1, -1)
        g.TranslateTransform(-CSng(X), CSng(-(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels + RulerMajorLinePixels))))
      Else
        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(X), CSng(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels)),
                   CSng(X), CSng(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels + RulerMinorLinePixels)))
        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(X), CSng(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels)),
                   CSng(X), CSng(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels + RulerMinorLinePixels)))
      End If

      counter = (counter + 1) Mod _rulerSubDivisions
    Next

    ' In the leftward pass this tracks the left edge of the last label, so MaxValue lets the first
    ' label through.
    lastWrittenValue = Double.MaxValue
    counter = 0
    ' With a negative step the loop runs while X is at least the left frame edge.
    For X = 0 To VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels) Step -VO.grid_dist_cur / _rulerSubDivisions
      If counter = 0 Then
        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(X), CSng(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels)),
                   CSng(X), CSng(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels + RulerMajorLinePixels)))
        g.TranslateTransform(CSng(X), CSng(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels + RulerMajorLinePixels)))
        g.ScaleTransform(1, -1)
        Dim tickLabel As String = Number.ConvertToString(X, 3)
        Dim textSize As SizeF = measure(tickLabel)
        MaximumWidthVerticalRulerValues = Max(MaximumWidthVerticalRulerValues, CDbl(textSize.Width))

        ' A label is drawn only if its right edge stays left of the last label drawn.
        Dim drawValue As Boolean = (X + textSize.Width / 2) < lastWrittenValue
        If drawValue Then
          drawLabel(tickLabel, -textSize.Width / 2, 0)
          lastWrittenValue = X - textSize.Width / 2
        End If

        g.ScaleTransform(1, -1)
        g.TranslateTransform(-CSng(X), CSng(-(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels + RulerMajorLinePixels))))

        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(X), CSng(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels)),
                   CSng(X), CSng(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels + RulerMajorLinePixels)))
        g.TranslateTransform(CSng(X), CSng(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels + RulerMajorLinePixels)))
        g.ScaleTransform(1, -1)
        tickLabel = Number.ConvertToString(X, 3)
        textSize = measure(tickLabel)
        MaximumWidthVerticalRulerValues = Max(MaximumWidthVerticalRulerValues, CDbl(textSize.Width))

        If drawValue Then
          drawLabel(tickLabel, -textSize.Width / 2, -textSize.Height)
        End If

        g.ScaleTransform(1, -1)
        g.TranslateTransform(-CSng(X), CSng(-(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels + RulerMajorLinePixels))))
      Else
        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(X), CSng(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels)),
                   CSng(X), CSng(VO.ymax - PixelsToWorldVertical(RulerOffsetPixels + RulerMinorLinePixels)))
        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(X), CSng(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels)),
                   CSng(X), CSng(VO.ymin + PixelsToWorldVertical(RulerOffsetPixels + RulerMinorLinePixels)))
      End If

      counter = (counter + 1) Mod _rulerSubDivisions
    Next

    lastWrittenValue = Double.MinValue
    counter = 0
    ' The vertical rulers repeat the scheme along y. Labels are compared by their height in model
    ' y.
    For X = 0 To VO.ymax - PixelsToWorldVertical(RulerOffsetPixels) Step VO.grid_dist_cur / _rulerSubDivisions
      If counter = 0 Then
        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels)), CSng(X),
                   CSng(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels + RulerMajorLinePixels)), CSng(X))
        g.TranslateTransform(CSng(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels + RulerMajorLinePixels)), CSng(X))
        g.ScaleTransform(1, -1)
        Dim tickLabel As String = Number.ConvertToString(X, 3)
        Dim textSize As SizeF = measure(tickLabel)
        MaximumHeightHorizontalRulerValues = Max(MaximumHeightHorizontalRulerValues, CDbl(textSize.Height))

        ' Besides the overlap test, a label is also skipped within VO.grid_dist of the top frame
        ' edge, which keeps it clear of the top ruler's labels.
        Dim drawValue As Boolean = (X - textSize.Height / 2) > lastWrittenValue And X <= VO.ymax - PixelsToWorldVertical(RulerOffsetPixels) - VO.grid_dist
        If drawValue Then
          ' The offset (-width, -height/2) puts the text's right edge on the right ruler's tick
          ' end, centred on the tick.
          drawLabel(tickLabel, -textSize.Width, -textSize.Height / 2)
          lastWrittenValue = X + textSize.Height / 2
        End If

        g.ScaleTransform(1, -1)
        g.TranslateTransform(CSng(-(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels + RulerMajorLinePixels))), -CSng(X))

        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels)), CSng(X),
                   CSng(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels + RulerMajorLinePixels)), CSng(X))
        g.TranslateTransform(CSng(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels + RulerMajorLinePixels)), CSng(X))
        g.ScaleTransform(1, -1)
        tickLabel = Number.ConvertToString(X, 3)
        textSize = measure(tickLabel)
        MaximumHeightHorizontalRulerValues = Max(MaximumHeightHorizontalRulerValues, CDbl(textSize.Height))

        If drawValue Then
          ' The offset (0, -height/2) puts the text's left edge on the left ruler's tick end,
          ' centred on the tick.
          drawLabel(tickLabel, 0, -textSize.Height / 2)
        End If

        g.ScaleTransform(1, -1)
        g.TranslateTransform(CSng(-(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels + RulerMajorLinePixels))), -CSng(X))
      Else
        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels)), CSng(X),
                   CSng(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels + RulerMinorLinePixels)), CSng(X))
        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels)), CSng(X),
                   CSng(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels + RulerMinorLinePixels)), CSng(X))
      End If

      counter = (counter + 1) Mod _rulerSubDivisions
    Next

    lastWrittenValue = Double.MaxValue
    counter = 0
    For X = 0 To VO.ymin + PixelsToWorldVertical(RulerOffsetPixels) Step -VO.grid_dist_cur / _rulerSubDivisions
      If counter = 0 Then
        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels)), CSng(X),
                   CSng(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels + RulerMajorLinePixels)), CSng(X))
        g.TranslateTransform(CSng(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels + RulerMajorLinePixels)), CSng(X))
        g.ScaleTransform(1, -1)
        Dim tickLabel As String = Number.ConvertToString(X, 3)
        Dim textSize As SizeF = measure(tickLabel)
        MaximumHeightHorizontalRulerValues = Max(MaximumHeightHorizontalRulerValues, CDbl(textSize.Height))

        ' Mirrors the upward pass: a label is skipped within VO.grid_dist of the bottom frame
        ' edge.
        Dim drawValue As Boolean = (X + textSize.Height / 2) < lastWrittenValue And X >= VO.ymin + PixelsToWorldVertical(RulerOffsetPixels) + VO.grid_dist
        If drawValue Then
          drawLabel(tickLabel, -textSize.Width, -textSize.Height / 2)
          lastWrittenValue = X - textSize.Height / 2
        End If

        g.ScaleTransform(1, -1)
        g.TranslateTransform(CSng(-(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels + RulerMajorLinePixels))), -CSng(X))

        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels)), CSng(X),
                   CSng(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels + RulerMajorLinePixels)), CSng(X))
        g.TranslateTransform(CSng(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels + RulerMajorLinePixels)), CSng(X))
        g.ScaleTransform(1, -1)
        tickLabel = Number.ConvertToString(X, 3)
        textSize = measure(tickLabel)
        MaximumHeightHorizontalRulerValues = Max(MaximumHeightHorizontalRulerValues, CDbl(textSize.Height))

        If drawValue Then
          drawLabel(tickLabel, 0, -textSize.Height / 2)
        End If

        g.ScaleTransform(1, -1)
        g.TranslateTransform(CSng(-(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels + RulerMajorLinePixels))), -CSng(X))
      Else
        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels)), CSng(X),
                   CSng(VO.xmax - PixelsToWorldHorizontal(RulerOffsetPixels + RulerMinorLinePixels)), CSng(X))
        g.DrawLine(New Pen(RulerColor, 1.0E-20F),
                   CSng(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels)), CSng(X),
                   CSng(VO.xmin + PixelsToWorldHorizontal(RulerOffsetPixels + RulerMinorLinePixels)), CSng(X))
      End If

      counter = (counter + 1) Mod _rulerSubDivisions
    Next
  End Sub

  ''' <summary>
  ''' Draws a dashed line through two points, extended to the view limits, and circles the first
  ''' point.
  ''' </summary>
  Private Sub DrawXLine(ByVal g As Graphics,
                        ByVal Point1 As Geometry.Point,
                        ByVal Point2 As Geometry.Point)

    ' The temporary segment supplies the vertical test (xEquals), the slope (lamda) and the
    ' intercept (b).
    Dim tempSegment As New Geometry.Segment(Point1, Point2, SegmentType.Straight, Nothing)
    Dim slope As Double
    Dim y_origin As Double
    Dim P1 As New PointF
    Dim P2 As New PointF

    ' A vertical line keeps its x and spans the full view height.
    If tempSegment.xEquals Then
      tempSegment.P1.y = VO.ymax
      tempSegment.P2.y = VO.ymin
    Else
      'always cut the line to fit within current x range limts
      slope = tempSegment.lamda
      y_origin = tempSegment.b

      ' Endpoints move to xmax and xmin on y = slope*x + b, keeping the original order of the
      ' points. E.g. (0,0) and (1,2) with xmin = -5 and xmax = 5 become (-5,-10) and (5,10).
      If tempSegment.P1.x > tempSegment.P2.x Then
        'rightmost point should be at xmax
        tempSegment.P1.x = VO.xmax
        tempSegment.P1.y = slope * tempSegment.P1.x + y_origin
        tempSegment.P2.x = VO.xmin
        tempSegment.P2.y = slope * tempSegment.P2.x + y_origin
      Else
        tempSegment.P1.x = VO.xmin
        tempSegment.P1.y = slope * tempSegment.P1.x + y_origin
        tempSegment.P2.x = VO.xmax
        tempSegment.P2.y = slope * tempSegment.P2.x + y_origin
      End If
    End If

    P1.X = CSng(tempSegment.P1.x)
    P1.Y = CSng(tempSegment.P1.y)
    P2.X = CSng(tempSegment.P2.x)
    P2.Y = CSng(tempSegment.P2.y)

    ' These settings stay on the shared PenPolygonEdge after this call.
    PenPolygonEdge.Alignment = Drawing2D.PenAlignment.Center
    PenPolygonEdge.LineJoin = Drawing2D.LineJoin.Round
    PenPolygonEdge.EndCap = LineCap.RoundAnchor
    PenPolygonEdge.StartCap = LineCap.RoundAnchor
    PenPolygonEdge.DashStyle = Drawing2D.DashStyle.Dash
    ' Dash and gap lengths are multiples of the pen width, so at one pixel wide this gives 1-pixel
    ' dashes and 1-pixel gaps.
    PenPolygonEdge.DashPattern = {1.0F, 1.0F}

    'thin lines always
    PenPolygonEdge.Width = PixelsToWorldHorizontal(1)
    g.DrawLine(PenPolygonEdge, P1, P2)

    ' Builds a 2-pixel pen in the current-point colour to circle Point1 with a radius of
    ' SnapCircle_Radius_pixels.
    Dim P As New Pen(PenCurrentPoint.Color, PixelsToWorldHorizontal(2))
    DrawCircleAroundPoint(g, Point1, P, SnapCircle_Radius_pixels, True, False, Nothing)
  End Sub

  Private Function TransformToWorld(ByVal p As PointF) As PointF

    'we should get VO.xmin at device x = 0; and
    If sx = 0.0 Or sy = 0.0 Then
      TransformToWorld = New PointF
      Exit Function
    End If

    ' Matrix operations prepend by default, so a point is scaled first and translated second:
    ' world = (px/sx + xmin, ymax - py/sy). E.g. sx = sy = 100, xmin = -2, ymax = 3 maps device
    ' (50,100) to (-1.5, 2).
    Dim screenTrans As New Drawing2D.Matrix
    screenTrans.Translate(CSng(VO.xmin), CSng(VO.ymax))
    screenTrans.Scale(CSng(1 / sx), CSng(-1 / sy))

    Dim arregoDePuntos As PointF() = {p}
    screenTrans.TransformPoints(arregoDePuntos)

    TransformToWorld = arregoDePuntos(0)

  End Function

  ''' <summary>
  ''' Inverse of TransformToWorld, rounded to whole pixels.
  ''' </summary>
  Private Function TransformToDevice(ByVal p As PointF) As System.Drawing.Point

    If sx = 0.0 Or sy = 0.0 Then
      Return New System.Drawing.Point

    End If

    ' Here the translation acts first: device = ((x - xmin)*sx, (ymax - y)*sy). So (-1.5, 2) maps
    ' back to (50,100) with the numbers above.
    Dim screenTrans As New Drawing2D.Matrix
    screenTrans.Scale(CSng(sx), CSng(-sy))
    screenTrans.Translate(CSng(-VO.xmin), CSng(-VO.ymax))

    Dim arregoDePuntos As PointF() = {p}
    screenTrans.TransformPoints(arregoDePuntos)

    Dim pointResult As System.Drawing.Point
    Try
      ' Math.Round with 0 digits rounds halves to even. If CInt overflows for a point far outside
      ' the view, the catch returns (0,0).
      pointResult = New System.Drawing.Point(CInt(Math.Round(arregoDePuntos(0).X, 0)), CInt(Math.Round(arregoDePuntos(0).Y, 0)))
    Catch
      pointResult = New System.Drawing.Point()
    End Try

    Return pointResult

  End Function

  ''' <summary>
  ''' Multiplies a model length by sx to get pixels; e.g. 0.5 units at sx = 40 is 20 pixels.
  ''' </summary>
  Private Function WorldToPixelsHorizontal(ByVal worldLength As Single) As Single
    Return CSng(worldLength * sx)
  End Function

  Private Function WorldToPixelsVertical(ByVal worldLength As Single) As Single
    Return CSng(worldLength * sy)
  End Function

  ''' <summary>
  ''' Divides by sx, so one pixel at sx = 40 is 0.025 model units. Grid, ruler and pen widths all
  ''' use this conversion.
  ''' </summary>
  Public Function PixelsToWorldHorizontal(ByVal pixels As Single) As Single
    Return CSng(pixels / sx)
  End Function

  Public Function PixelsToWorldVertical(ByVal pixels As Single) As Single
    Return CSng(pixels / sy)
  End Function

  ''' <summary>
  ''' This returns False when no deformed results are shown, or when no polygon is given and none
  ''' lies under (x, y). The ByRef strain and stress are then left as they were. Otherwise both are
  ''' set, and they stay zero when there are no materials.
  ''' </summary>
  Private Function CalculateStressStrainAtPoint(x As Double, y As Double, ByRef strain As Double, ByRef stress As Double, Optional specifiedPolygon As Geometry.Polygon = Nothing) As Boolean

    ' Only a results set chosen for drawing can be probed.
    If Parameters.DeformedResultsToDraw Is Nothing Then Return False
    'get material corresponding to polygon
    Dim materialIndex As Integer
    If specifiedPolygon Is Nothing Then
      ' The hit test returns a negative index when no polygon lies under the point.
      Dim polygon_index As Integer = Section.GeometricData.HitTestPolygon(New Geometry.Point(x, y), True)
      If polygon_index < 0 Then Return False
      materialIndex = Section.GeometricData.Figures(polygon_index).MaterialIndexProperty
    Else
      materialIndex = specifiedPolygon.MaterialIndexProperty
    End If

    ' Both outputs are set to zero only after a polygon is found, so a False return leaves the
    ' caller's values untouched.
    strain = 0.0
    stress = 0.0
    If Section.ParametersData.Materials.GetAllMaterials.Count > 0 Then
      Dim drawnResults As Results.DeformedResults = Parameters.DeformedResultsToDraw
      Dim model As AnalysisModel = drawnResults.AnalysisModel
      Dim yRot As Double
      ' The point is rotated into the neutral-axis system. Its rotated y is the distance used with
      ' the curvature.
      yRot = New Geometry.Point(x, y).
      RotateSystem(drawnResults.NeutralAxisInfo.theta).y
      ' Length and curvature are converted from working to consistent units, so they match e0 and
      ' the material laws in the analysis model.
      yRot = Global.Parameters.UnitsConverter.ConvertLength(yRot,
                                                             Section.Units.Length,
                                                             Section.consistentUnits.Length)
      Dim phi = Global.Parameters.UnitsConverter.ConvertCurvature(drawnResults.NeutralAxisInfo.phi,
                                                                Section.Units.Moment_Length,
                                                                Section.consistentUnits.Moment_Length)
      ' Strain is linear over the section; e.g. e0 = 0.001, phi = 0.0002 and yRot = 5 give 0.002.
      strain = drawnResults.NeutralAxisInfo.e0 +
        phi * yRot
      ' A negative material index leaves stress at zero while still returning True.
      If materialIndex >= 0 Then
        Dim pointMaterialStress As Double
        Dim no_maxStress As Boolean
        pointMaterialStress = model.Materials(materialIndex).FindStressAtStrain(strain, no_maxStress)
        'from material units to working units
        pointMaterialStress = Global.Parameters.UnitsConverter.ConvertStress(pointMaterialStress,
                                                                           Section.consistentUnits.Stress,
                                                                           Section.Units.Stress)

        ' When the material sets no_maxStress, the stress is left at zero.
        If Not no_maxStress Then
          stress = pointMaterialStress
        End If
      End If

    End If
    Return True
  End Function

  Public Sub ClearSelection()
    ' Clears the flag on every figure, dimension line and label. Refresh then repaints before
    ' SelectionChanged is raised, so handlers see the updated drawing.
    For Each f As IFigure In Me.Section.GeometricData.Figures
      f.Selected = False
    Next
    For Each d As DimensionLine In Me.Section.GeometricData.DimensionLines
      d.Selected = False
    Next
    For Each l As GeometricEntities.Label In Me.Section.GeometricData.Labels
      l.Selected = False
    Next
    Me.Refresh()
    RaiseEvent SelectionChanged()

  End Sub

  ''' <summary>
  ''' Sends a mouse move to the device pixel of a model point. Grid and node snapping are switched
  ''' off around the call so MouseSnap keeps the point as given, then the caller's settings are
  ''' restored.
  ''' </summary>
  Public Sub MoveCursorTo(ByVal x As Double, ByVal y As Double)
    Dim snap_to_grid As Boolean = Me.Parameters.SnapToGrid
    Dim snap_to_nodes As Boolean = Me.Parameters.SnapToNodes
    Me.Parameters.SnapToGrid = False
    Me.Parameters.SnapToNodes = False
    Dim t As System.Drawing.Point = TransformToDevice(New PointF(CSng(x), CSng(y)))
    Dim e As New MouseEventArgs(MouseButtons.Left, 1, t.X, t.Y, 1)
    ' MyBase calls the inherited handler directly, which raises the MouseMove event but skips any
    ' override of OnMouseMove in this class.
    MyBase.OnMouseMove(MouseSnap(e))
    Me.Parameters.SnapToGrid = snap_to_grid
    Me.Parameters.SnapToNodes = snap_to_nodes
  End Sub

  ''' <summary>
  ''' Same as MoveCursorTo, followed by a left-button down at that point. No button-up is sent.
  ''' </summary>
  Public Sub ClickAt(ByVal x As Double, ByVal y As Double)
    Dim snap_to_grid As Boolean = Me.Parameters.SnapToGrid
    Dim snap_to_nodes As Boolean = Me.Parameters.SnapToNodes
    Me.Parameters.SnapToGrid = False
    Me.Parameters.SnapToNodes = False
    Dim t As System.Drawing.Point = TransformToDevice(New PointF(CSng(x), CSng(y)))
    Dim e As New MouseEventArgs(MouseButtons.Left, 1, t.X, t.Y, 1)
    ' The move goes first, so handlers see the cursor at the point before the press arrives.
    MyBase.OnMouseMove(MouseSnap(e))
    MyBase.OnMouseDown(MouseSnap(e))
    Me.Parameters.SnapToGrid = snap_to_grid
    Me.Parameters.SnapToNodes = snap_to_nodes
  End Sub

  ''' <summary>
  ''' Sets the flag on every figure, dimension line and label, then repaints and raises
  ''' SelectionChanged in the same order as ClearSelection.
  ''' </summary>
  Public Sub SelectAll()
    For Each f As IFigure In Me.Section.GeometricData.Figures
      f.Selected = True
    Next
    For Each d As DimensionLine In Me.Section.GeometricData.DimensionLines
      d.Selected = True
    Next
    For Each l As GeometricEntities.Label In Me.Section.GeometricData.Labels
      l.Selected = True
    Next
    Me.Refresh()
    RaiseEvent SelectionChanged()
  End Sub

#End Region '"Private methods"


End Class
