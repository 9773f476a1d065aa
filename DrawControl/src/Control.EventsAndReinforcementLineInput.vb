' Declares the Control's public events and handles the two-click input of a reinforcement line,
' together with the form bindings that input depends on. SpecifyFirstPoint_ReinforcementLine
' stores the first click in Point1. SpecifySecondPoint_ReinforcementLine then stores Point2 and
' builds PolygonBeingInserted from the rebar and material chosen in the form's combo boxes and
' from InputFormReinforcementLineData. AddInputFormReinforcementLineFormDataBindings must run
' first, since it fills those combo boxes and ties the text boxes to Point1, Point2 and the data
' object.
#Region "Imports"

Imports System.Math
Imports GeneralTools
Imports Geometry
Imports Section
Imports GeometricEntities
Imports System.ComponentModel

#End Region

Partial Public Class Control
    Inherits System.Windows.Forms.UserControl

#Region "Properties that belong to the drawcontrol functionality"

#End Region

#Region "Events"

    ''' <summary>
    ''' Public notifications that host forms subscribe to; only ShowUserInfo is raised in this part
    ''' of the class.
    ''' </summary>
    Public Event VOunitsChanged As VOunitsChangedEventHandler
    Public Event MouseCoordinates As MouseCoordinatesEventHandler
    Public Event MouseMove_NoSnap As MouseMove_NoSnapEventHandler
    Public Event ActionCancelled As ActionCancelledEventHandler
    Public Event InvalidPolygonInserted As InvalidPolygonInsertedEventHandler
    Public Event ActionResultsInIntersection As ActionResultsInIntersectionEventHandler
    Public Event HighlightPointIndexClicked As HighlightPointIndexClickedEventHandler

    Public Event ShowSectionForm As ShowSectionFormEventHandler
    Public Event CurrentPointStressStrain As CurrentPointStressStrainEventHandler

#End Region

#Region "Events that are new with regard to basic functionality"

    ''' <summary>
    ''' Hover events that tell the host what kind of entity lies under the pointer.
    ''' </summary>
    Public Event MouseOnPolygon As MouseOnPolygonEventHandler
    Public Event MouseOnDimLine As MouseOnDimLineEventHandler
    Public Event MouseOnLabel As MouseOnLabelEventHandler
    Public Event MouseOnNothing As MouseOnNothingEventHandler

#End Region

#Region "Private EventHandlers (used to paint)"

    ''' <summary>
    ''' Second click of the insertion. Point1 must already be set. X and Y are written into the
    ''' existing Point2 rather than replacing it, so text boxes bound to Point2 keep showing the
    ''' live object.
    ''' </summary>
    Private Sub SpecifySecondPoint_ReinforcementLine(ByVal p As Geometry.Point)
        Point2.X = p.X 'The second point of the line
        Point2.Y = p.Y 'The second point of the line
        Point2Specified = True
        ' Snap and midpoint helpers are rebuilt now that both endpoints are known.
        FillAdditionalSnapPointsAndMidPointsToSnap()

        ' ComboBox2 lists ParametersData.ReinforcementRebars, so the selection is one of those
        ' rebar objects.
        Dim SelectedRebar As Global.Parameters.ReinforcementRebar = InputFormReinforcementLineForm.ComboBox2.SelectedItem
        ' The line object is created even for a zero-length line, so PolygonBeingInserted always
        ' reflects the latest click.
        PolygonBeingInserted = New ReinforcementLine(Point1, Point2, SelectedRebar, Section.Units)
        ' The material's position is looked up by matching its NameUI against all materials. The
        ' stored index therefore refers to the full list, not to the shorter
        ' ReinforcementMaterials list that ComboBox1 shows. An empty material selection makes the
        ' NameUI access fail.
        PolygonBeingInserted.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.MaterialBaseClass))("NameUI"), CType(InputFormReinforcementLineForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI)

        ' Identical points give a line of length zero. Its parameters are left unset and no prompt
        ' is shown.
        If Point1.Equals(Point2) Then
            'nothing, no line will be inserted anyhow, it has no length
        Else
            Dim rebLine As ReinforcementLine = CType(PolygonBeingInserted, ReinforcementLine)

            ' The unscaled diameter is given in pixels and converted to world units at the current
            ' zoom. For example, if 8 pixels span 0.02 world units now, 0.02 is stored and does
            ' not follow later zoom changes.
            rebLine.DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
            rebLine.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)

            ' The form values are copied into the line at this moment, so the line starts with
            ' whatever the user has entered so far.
            rebLine.InsertRebarLineOnTop = InputFormReinforcementLineData.InsertRebarLineOnTop
            rebLine.OffsetToRebarCenter = InputFormReinforcementLineData.OffsetToRebarCenter
            rebLine.RebarDistance = InputFormReinforcementLineData.RebarDistance
            rebLine.RebarNr = InputFormReinforcementLineData.RebarNr
            rebLine.RebarNrIsGiven = InputFormReinforcementLineData.RebarNrIsGiven
            rebLine.s1Distance = InputFormReinforcementLineData.s1Distance
            rebLine.s2Distance = InputFormReinforcementLineData.s2Distance

            RaiseEvent ShowUserInfo("Inserting Reinforcement Line: Specify reinforcement parameters")
        End If
    End Sub

    ''' <summary>
    ''' First click of the insertion. The point is updated in place so the bound text boxes stay
    ''' connected, and the snap points are refreshed before the next click.
    ''' </summary>
    Private Sub SpecifyFirstPoint_ReinforcementLine(ByVal p As Geometry.Point)
        Point1.X = p.X 'The first point of the line
        Point1.Y = p.Y 'The first point of the line
        Point1Specified = True
        FillAdditionalSnapPointsAndMidPointsToSnap()
        RaiseEvent ShowUserInfo("Inserting Reinforcement Line: Specify other point (you can use the help points defined by the given cover distance)")
    End Sub


    ''' <summary>
    ''' Connects the reinforcement-line form to its data sources. Every binding uses
    ''' OnPropertyChanged, so each edit is pushed back immediately instead of when the control loses
    ''' focus.
    ''' </summary>
    Private Sub AddInputFormReinforcementLineFormDataBindings()
        ' DataSource is assigned before the SelectedItem binding further down, so the bound Rebar
        ' can be matched to an item in the list.
        InputFormReinforcementLineForm.ComboBox2.DataSource = Section.ParametersData.ReinforcementRebars
        InputFormReinforcementLineForm.ComboBox2.DisplayMember = "Name"

        ' ParseRebarCount turns the typed text into the rebar count before it reaches RebarNr.
        Dim bindingTextBox3 As New Binding("Text", InputFormReinforcementLineData, "RebarNr", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bindingTextBox3.Parse, AddressOf ParseRebarCount
        InputFormReinforcementLineForm.TextBox3.DataBindings.Add(bindingTextBox3)

        ' Each radio pair is bound to a property and its opposite, so the two buttons of a group
        ' show one boolean from both sides.
        InputFormReinforcementLineForm.RadioButton1.DataBindings.Add(New Binding("Checked", InputFormReinforcementLineData, "InsertRebarLineOnTop", True, DataSourceUpdateMode.OnPropertyChanged))
        InputFormReinforcementLineForm.RadioButton2.DataBindings.Add(New Binding("Checked", InputFormReinforcementLineData, "NotInsertRebarLineOnTop", True, DataSourceUpdateMode.OnPropertyChanged))
        InputFormReinforcementLineForm.RadioButton4.DataBindings.Add(New Binding("Checked", InputFormReinforcementLineData, "RebarNrIsGiven", True, DataSourceUpdateMode.OnPropertyChanged))
        InputFormReinforcementLineForm.RadioButton3.DataBindings.Add(New Binding("Checked", InputFormReinforcementLineData, "NotRebarNrIsGiven", True, DataSourceUpdateMode.OnPropertyChanged))
        InputFormReinforcementLineForm.CheckBox1.DataBindings.Add(New Binding("Checked", InputFormReinforcementLineData, "SplitToSingleCircles", True, DataSourceUpdateMode.OnPropertyChanged))
        InputFormReinforcementLineForm.CheckBox2.DataBindings.Add(New Binding("Checked", InputFormReinforcementLineData, "KeepConstantDuringDesign", True, DataSourceUpdateMode.OnPropertyChanged))

        ' Point1 and Point2 coordinates are editable as text. FormatDoubleValue renders the
        ' doubles for display, and ForceRepaint runs on each parse so the drawing follows typed
        ' values.
        Dim binding1 = New Binding("Text", Point1, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding1.Format, AddressOf FormatDoubleValue
        AddHandler binding1.Parse, AddressOf ForceRepaint
        InputFormReinforcementLineForm.TextBox10.DataBindings.Add(binding1)

        Dim binding2 = New Binding("Text", Point1, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding2.Format, AddressOf FormatDoubleValue
        AddHandler binding2.Parse, AddressOf ForceRepaint
        InputFormReinforcementLineForm.TextBox9.DataBindings.Add(binding2)

        Dim binding3 = New Binding("Text", Point2, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding3.Format, AddressOf FormatDoubleValue
        AddHandler binding3.Parse, AddressOf ForceRepaint
        InputFormReinforcementLineForm.TextBox7.DataBindings.Add(binding3)

        Dim binding4 = New Binding("Text", Point2, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding4.Format, AddressOf FormatDoubleValue
        AddHandler binding4.Parse, AddressOf ForceRepaint
        InputFormReinforcementLineForm.TextBox8.DataBindings.Add(binding4)

        ' The cover distances, rebar offset, spacing and grow factor are formatted and parsed the
        ' same way as the coordinates.
        Dim binding5 = New Binding("Text", InputFormReinforcementLineData, "s1Distance", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding5.Format, AddressOf FormatDoubleValue
        AddHandler binding5.Parse, AddressOf ForceRepaint
        InputFormReinforcementLineForm.TextBox1.DataBindings.Add(binding5)

        Dim binding6 = New Binding("Text", InputFormReinforcementLineData, "s2Distance", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding6.Format, AddressOf FormatDoubleValue
        AddHandler binding6.Parse, AddressOf ForceRepaint
        InputFormReinforcementLineForm.TextBox2.DataBindings.Add(binding6)

        Dim binding7 = New Binding("Text", InputFormReinforcementLineData, "OffsetToRebarCenter", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding7.Format, AddressOf FormatDoubleValue
        AddHandler binding7.Parse, AddressOf ForceRepaint
        InputFormReinforcementLineForm.TextBox5.DataBindings.Add(binding7)

        Dim binding8 = New Binding("Text", InputFormReinforcementLineData, "RebarDistance", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding8.Format, AddressOf FormatDoubleValue
        AddHandler binding8.Parse, AddressOf ForceRepaint
        InputFormReinforcementLineForm.TextBox4.DataBindings.Add(binding8)

        Dim binding9 = New Binding("Text", InputFormReinforcementLineData, "GrowFactor", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler binding9.Format, AddressOf FormatDoubleValue
        AddHandler binding9.Parse, AddressOf ForceRepaint
        InputFormReinforcementLineForm.TextBox6.DataBindings.Add(binding9)

        ' Changing the selected rebar writes it into the data object's Rebar property.
        InputFormReinforcementLineForm.ComboBox2.DataBindings.Add(New Binding("SelectedItem", InputFormReinforcementLineData, "Rebar", True, DataSourceUpdateMode.OnPropertyChanged))

        ' ComboBox1 shows only reinforcement materials, labelled by NameUI. This is the same
        ' property used to find the material index when the second point is set.
        InputFormReinforcementLineForm.ComboBox1.DataSource = Section.ParametersData.Materials.ReinforcementMaterials
        InputFormReinforcementLineForm.ComboBox1.DisplayMember = "NameUI"

    End Sub

#End Region

End Class
