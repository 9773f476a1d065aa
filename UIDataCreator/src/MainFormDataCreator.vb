''' <summary>
''' Renders a cross-section into report image files, using one new drawing control per picture. Each
''' creator holds the section it was built with and one or two public parameter sets that callers
''' may adjust first. A render assigns clones of these to the control, not the stored objects, and
''' then sets a white background. It paints once through a Graphics from the control, refreshes,
''' zooms to fit and writes a snapshot to the given file. The strain-plane and deformed creators
''' draw the same results twice, and the second picture also carries DividedPols.
''' </summary>
Public Class ModelDataCreator
    Private Section As Section.Section
    ''' <summary>
    ''' Public so callers can set display options before calling Model.
    ''' </summary>
    Public MainFormParameters As DrawControl.Parameters

    Public Sub New(ByVal _section As Section.Section)
        Me.MainFormParameters = New DrawControl.Parameters()

        Me.Section = _section
    End Sub

    Public Sub Model(ByVal includeAxesStartPoint As Boolean, ByVal showAxes As Boolean, ByVal showReinfNr As Boolean, ByVal imageFileNameReport As String, ByVal imageWidth As Integer, ByVal imageHeight As Integer)
        ' Create DrawControl and set its properties
        Dim _control As New DrawControl.Control

        ' The overrides below are applied to the object returned by Clone, not to
        ' MainFormParameters itself.
        _control.Parameters = Me.MainFormParameters.Clone()
        _control.Parameters.showReinforcementNumber = showReinfNr

        _control.Transparent = False

        _control.Parameters.DrawGrid = False
        _control.Parameters.DrawCircleOnCurrentPoint = False
        _control.Parameters.DrawGrid = False
        _control.Parameters.DrawCrossOnCurrentPoint = False
        ' Axes follow the caller's flag, while the grid, cursor marks, snap line, highlight and
        ' selection are switched off for the report image.
        _control.Parameters.DrawAxes = showAxes
        _control.Parameters.DrawLinePerpendicularToSnapedLine = False
        _control.Parameters.highliteSelected = False
        _control.Parameters.canSelect = False

        ' As in the other creators, white is set on the Section held by the control, not on
        ' Me.Section.
        _control.Section = Me.Section.Clone()
        _control.Section.UserViewOptions.BackgroundColor1 = Color.White
        _control.Section.UserViewOptions.BackgroundColor2 = Color.White
        ' The control is painted once with a Graphics it creates, disposed by Using, before
        ' Refresh and FullZoom run.
        Using g As Graphics = _control.CreateGraphics()
            _control.RePaint(g)
        End Using
        _control.Refresh()
        ' includeAxesStartPoint is passed through here; the other creators always pass False in
        ' this position.
        _control.FullZoom(True, includeAxesStartPoint)

        ' The control exists only for this one image and is disposed once the snapshot file is
        ' written.
        _control.CreateSnapShot(imageFileNameReport, True, 1)
        _control.Dispose()
    End Sub
End Class

Public Class InertiaDataCreator
    Private Section As Section.Section
    ''' <summary>
    ''' Public so callers can set options before Inertia; only reinforcement numbers and selection
    ''' are forced off on the clone.
    ''' </summary>
    Public InertiaParameters As DrawControl.Parameters
    Public Sub New(ByVal _section As Section.Section)
        Me.InertiaParameters = New DrawControl.Parameters

        Me.Section = _section
    End Sub
    Public Sub Inertia(ByVal imageFileNameReport As String, ByVal imageWidth As Integer, ByVal imageHeight As Integer)
        ' Create DrawControl and set its properties
        Dim _control As New DrawControl.Control

        _control.Parameters = Me.InertiaParameters.Clone()
        _control.Parameters.showReinforcementNumber = False
        _control.Parameters.canSelect = False

        _control.Section = Me.Section.Clone()
        _control.Section.UserViewOptions.BackgroundColor1 = System.Drawing.Color.White
        _control.Section.UserViewOptions.BackgroundColor2 = System.Drawing.Color.White

        ' Same order as in Model: paint, refresh, fit to view, then snapshot.
        _control.RePaint(_control.CreateGraphics())
        _control.Refresh()
        _control.FullZoom(True, False)

        _control.CreateSnapShot(imageFileNameReport, True, 1)

    End Sub
End Class

Public Class StrainPlaneDataCreator
    Private Section As Section.Section
    Public StrainPlane1Parameters As DrawControl.Parameters
    Public StrainPlane2Parameters As DrawControl.Parameters
    ''' <summary>
    ''' Starts as an empty list; only the second strain-plane image uses it.
    ''' </summary>
    Public DividedPols As List(Of Geometry.Polygon)
    Public Sub New(ByVal _section As Section.Section)
        Me.StrainPlane1Parameters = New DrawControl.Parameters()
        Me.StrainPlane2Parameters = New DrawControl.Parameters()
        Me.DividedPols = New List(Of Geometry.Polygon)
        Me.Section = _section
    End Sub
    Public Sub StrainPlane(ByVal CurrentLoadCase As Parameters.LoadCaseStrainPlane, ByVal CurrentResults As Results.StrainPlaneResults, ByVal image1FileNameReport As String, ByVal image2FileNameReport As String, ByVal imageWidth As Integer, ByVal imageHeight As Integer)
        ' Create DrawControl and set its properties
        Dim _control As New DrawControl.Control

        _control.Parameters = Me.StrainPlane1Parameters.Clone()
        _control.Parameters.showReinforcementNumber = False

        _control.Section = Me.Section.Clone()
        _control.Section.UserViewOptions.BackgroundColor1 = System.Drawing.Color.White
        _control.Section.UserViewOptions.BackgroundColor2 = System.Drawing.Color.White

        ' The results to draw are computed from the load case's e0, phi and theta and placed on
        ' the first control's parameters.
        _control.Parameters.DeformedResultsToDraw = CurrentResults.GetDeformedResults(CurrentLoadCase.e0, CurrentLoadCase.phi, CurrentLoadCase.theta)

        _control.RePaint(_control.CreateGraphics())
        _control.Refresh()
        _control.FullZoom(True, False)

        ' The first image is written before the second control is created.
        _control.CreateSnapShot(image1FileNameReport, True, 1)


        ' Create second DrawControl and set its properties
        Dim _control2 As New DrawControl.Control

        _control2.Parameters = Me.StrainPlane2Parameters.Clone()
        _control2.Parameters.showReinforcementNumber = False
        ' Apart from reinforcement numbers, the second picture also hides the current strain and
        ' stress display.
        _control2.Parameters.ShowCurrentStrainStress = False

        _control2.Section = Me.Section.Clone()
        _control2.Section.UserViewOptions.BackgroundColor1 = System.Drawing.Color.White
        _control2.Section.UserViewOptions.BackgroundColor2 = System.Drawing.Color.White

        ' GetDeformedResults is called a second time with the same load-case values for this
        ' control.
        _control2.Parameters.DeformedResultsToDraw = CurrentResults.GetDeformedResults(CurrentLoadCase.e0, CurrentLoadCase.phi, CurrentLoadCase.theta)
        ' The list itself is assigned to the cloned section, so polygons added to DividedPols
        ' before this call are drawn in the second image.
        _control2.Section.DividedPolgygons = DividedPols

        _control2.RePaint(_control2.CreateGraphics())
        _control2.Refresh()
        _control2.FullZoom(True, False)

        ' The second image goes to its own file name.
        _control2.CreateSnapShot(image2FileNameReport, True, 1)

    End Sub
End Class

Public Class DeformedDataCreator
    Private Section As Section.Section
    Public Deformed1Parameters As DrawControl.Parameters
    Public Deformed2Parameters As DrawControl.Parameters
    ''' <summary>
    ''' Empty by default; only the second deformed image uses it.
    ''' </summary>
    Public DividedPols As List(Of Geometry.Polygon)
    Public Sub New(ByVal _section As Section.Section)
        Me.Deformed1Parameters = New DrawControl.Parameters()
        Me.Deformed2Parameters = New DrawControl.Parameters()
        Me.DividedPols = New List(Of Geometry.Polygon)
        Me.Section = _section
    End Sub
    ''' <summary>
    ''' Unlike StrainPlane, CurrentResults already holds the deformed results and is attached as
    ''' given.
    ''' </summary>
    Public Sub Deformed(ByVal CurrentLoadCase As Parameters.LoadCaseNMM, ByVal CurrentResults As Results.DeformedResults, ByVal image1FileNameReport As String, ByVal image2FileNameReport As String, ByVal imageWidth As Integer, ByVal imageHeight As Integer)
        ' Create DrawControl and set its properties
        Dim _control As New DrawControl.Control

        _control.Parameters = Me.Deformed1Parameters.Clone()
        _control.Parameters.showReinforcementNumber = False

        _control.Section = Me.Section.Clone()
        _control.Section.UserViewOptions.BackgroundColor1 = System.Drawing.Color.White
        _control.Section.UserViewOptions.BackgroundColor2 = System.Drawing.Color.White

        ' Here the results object is assigned as passed, with nothing computed from the load case.
        _control.Parameters.DeformedResultsToDraw = CurrentResults

        _control.RePaint(_control.CreateGraphics())
        _control.Refresh()
        _control.FullZoom(True, False)

        _control.CreateSnapShot(image1FileNameReport, True, 1)


        ' Create second DrawControl and set its properties
        Dim _control2 As New DrawControl.Control

        _control2.Parameters = Me.Deformed2Parameters.Clone()
        _control2.Parameters.showReinforcementNumber = False
        _control2.Parameters.ShowCurrentStrainStress = False

        _control2.Section = Me.Section.Clone()
        _control2.Section.UserViewOptions.BackgroundColor1 = System.Drawing.Color.White
        _control2.Section.UserViewOptions.BackgroundColor2 = System.Drawing.Color.White

        ' Both controls receive the same CurrentResults object.
        _control2.Parameters.DeformedResultsToDraw = CurrentResults
        ' The second image shows the divided polygons in DividedPols, while the first image does
        ' not.
        _control2.Section.DividedPolgygons = DividedPols

        _control2.RePaint(_control2.CreateGraphics())
        _control2.Refresh()
        _control2.FullZoom(True, False)

        _control2.CreateSnapShot(image2FileNameReport, True, 1)

    End Sub
End Class
