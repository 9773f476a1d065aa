Imports GeneralTools
Imports GeometricEntities

''' <summary>
''' Serializable covers the whole object graph, including the Font objects and the AxesConvention.
''' Any new field must be of a serializable type or be marked NonSerialized, otherwise serializing
''' an instance throws at run time.
''' </summary>
<Serializable()>
Public Class UserViewOptions
    Inherits NotifyPropertyChangedClass
    Implements IDeepEquals(Of UserViewOptions)

    ''' <summary>
    ''' The field starts with its own AxesConvention instance, so a new UserViewOptions never begins
    ''' with Nothing here, and Clone and DeepEquals can call into it straight away. Every
    ''' construction runs this initializer, including the one inside Clone. Clone then replaces the
    ''' object with a copy of the source's. Whether a fresh AxesConvention already holds the X and Y
    ''' names is decided in that class, and ResetToDefaultValues sets them explicitly either way.
    ''' </summary>
    Private _AxesConvention As New AxesConvention
    ''' <summary>
    ''' The getter hands out the live object rather than a copy. Changes made through it, as
    ''' ResetToDefaultValues does, reach this instance without going through the setter and raise no
    ''' notification here.
    ''' </summary>
    Public Property AxesConvention As AxesConvention
        Set(value As AxesConvention)
            ' Like every setter in this class, it stores the value and notifies without comparing
            ' it to the old one. Setting a property to its current value still raises
            ' PropertyChanged. No setter validates its input, so zero, negative values or Nothing
            ' are stored as given.
            _AxesConvention = value
            ' The property name is passed as a string literal, as in every setter here. Renaming a
            ' property without editing its string means listeners that filter on the new name
            ' never receive a notification. Within this class, only Clone's object initializer
            ' calls this particular setter.
            OnPropertyChanged("AxesConvention")
        End Set
        Get
            ' The field is replaced only through the setter, so it becomes Nothing only if a
            ' caller assigns Nothing, and Clone and DeepEquals then fail on it.
            Return _AxesConvention
        End Get
    End Property

    ''' <summary>
    ''' This Double and ReinfLinesCover are the only non-integer sizes here. Clone copies them and
    ''' DeepEquals compares them exactly, unlike the Integer pixel settings that follow.
    ''' </summary>
    Private _GridDistance As Double = 0.05
    ''' <summary>
    ''' The property is declared without an access modifier, which makes it Public in a Visual Basic
    ''' class, just like the properties marked Public explicitly. The same holds for the other
    ''' unmarked properties below.
    ''' </summary>
    Property GridDistance As Double
        Set(value As Double)
            _GridDistance = value
            ' The field is assigned before the notification is raised, so a listener that reads
            ' GridDistance while handling it already gets the new value. With the two lines the
            ' other way round, it would read the old one.
            OnPropertyChanged("GridDistance")
        End Set
        Get
            ' The value is returned exactly as stored. With the default of 0.05, a value obtained
            ' as 0.15 - 0.1 is 0.04999999999999999 in Double arithmetic, so it is kept that way
            ' and DeepEquals sees it as different from a fresh instance.
            Return _GridDistance
        End Get
    End Property

    ''' <summary>
    ''' ReinfLinesCover shares the 0.05 default with GridDistance only by value. The two fields are
    ''' independent, and each has its own assignment in ResetToDefaultValues that has to stay equal
    ''' to its initializer.
    ''' </summary>
    Private _ReinfLinesCover As Double = 0.05
    Property ReinfLinesCover As Double
        Set(value As Double)
            _ReinfLinesCover = value
            OnPropertyChanged("ReinfLinesCover")
        End Set
        Get
            Return _ReinfLinesCover
        End Get
    End Property

    ''' <summary>
    ''' Being an Integer, this setting cannot hold a fractional pixel size. A Double converted for
    ''' it with CInt is rounded half to even, so 10.5 becomes 10 and 11.5 becomes 12.
    ''' </summary>
    Private _UnscaledReinforcementDiameterPixels As Integer = 10
    Property UnscaledReinforcementDiameterPixels As Integer
        Set(value As Integer)
            _UnscaledReinforcementDiameterPixels = value
            OnPropertyChanged("UnscaledReinforcementDiameterPixels")
        End Set
        Get
            Return _UnscaledReinforcementDiameterPixels
        End Get
    End Property

    ''' <summary>
    ''' This is the only Boolean setting. Clone copies it, DeepEquals compares it with =, and its
    ''' True default appears both here and in ResetToDefaultValues.
    ''' </summary>
    Private _ShowReinforcementWithScale As Boolean = True
    Property ShowReinforcementWithScale As Boolean
        Set(value As Boolean)
            _ShowReinforcementWithScale = value
            OnPropertyChanged("ShowReinforcementWithScale")
        End Set
        Get
            Return _ShowReinforcementWithScale
        End Get
    End Property

    ''' <summary>
    ''' The default is 4, here and in the reset. Like the other pixel settings it is a bare Integer.
    ''' Nothing in this class ties it to the zoom or grid values, and Clone and DeepEquals treat it
    ''' on its own.
    ''' </summary>
    Private _SnapCircleRadiusPixels As Integer = 4
    Property SnapCircleRadiusPixels As Integer
        Set(value As Integer)
            _SnapCircleRadiusPixels = value
            OnPropertyChanged("SnapCircleRadiusPixels")
        End Set
        Get
            Return _SnapCircleRadiusPixels
        End Get
    End Property


    ''' <summary>
    ''' The underscore and the lower-case "pixels" are part of the name string the setter raises, so
    ''' a listener must match "ZoomStep_pixels" exactly as written.
    ''' </summary>
    Private _ZoomStep_pixels As Integer = 50
    Property ZoomStep_pixels As Integer
        Set(value As Integer)
            _ZoomStep_pixels = value
            OnPropertyChanged("ZoomStep_pixels")
        End Set
        Get
            Return _ZoomStep_pixels
        End Get
    End Property

    ''' <summary>
    ''' The default is 2, here and in the reset. A reset instance and a new one agree on this
    ''' setting only while both literals stay the same.
    ''' </summary>
    Private _GraphThickness As Integer = 2
    Property GraphThickness As Integer
        Set(value As Integer)
            _GraphThickness = value
            OnPropertyChanged("GraphThickness")
        End Set
        Get
            Return _GraphThickness
        End Get
    End Property

    ''' <summary>
    ''' Puts the display settings back to the same values the field initializers give a new
    ''' instance. A changed default has to be edited in both places, or a reset object and a fresh
    ''' one will disagree, and DeepEquals will report them as different. Every assignment below goes
    ''' through a setter, so one reset raises a PropertyChanged notification for each property,
    ''' whether or not its value changed.
    ''' </summary>
    Sub ResetToDefaultValues()
        ' The existing AxesConvention object is changed in place instead of being replaced. It
        ' keeps its identity, and anything holding a reference to it sees the new axis names. The
        ' AxesConvention setter is not called, so this class raises no "AxesConvention"
        ' notification for these two lines.
        Me.AxesConvention.HorizontalAxisName = AxesConvention.AxisName.X
        ' Only the two axis names of AxesConvention are reset. Any other state that class holds
        ' keeps whatever value it had before the call.
        Me.AxesConvention.VerticalAxisName = AxesConvention.AxisName.Y
        ' From here on, each assignment goes through a public setter, so one reset makes 55
        ' OnPropertyChanged calls: 7 for the numeric and Boolean settings, 10 for the fonts and 38
        ' for the colours. A listener that reads other settings while handling one of these sees
        ' the settings above already reset and the ones below still holding their old values.
        Me.GridDistance = 0.05
        Me.ReinfLinesCover = 0.05
        ' This must stay equal to the field initializer of 10. If only one of them changes,
        ' DeepEquals between a reset instance and New UserViewOptions returns False on this
        ' property.
        Me.UnscaledReinforcementDiameterPixels = 10
        ' ShowReinforcementWithScale goes back to True even if a caller had turned it off, and its
        ' setter runs in either case.
        Me.ShowReinforcementWithScale = True
        Me.SnapCircleRadiusPixels = 4
        Me.ZoomStep_pixels = 50
        Me.GraphThickness = 2

        '-----------------
        Me.ReinforcementNumberFont = New Drawing.Font("Arial", 7, Drawing.FontStyle.Bold)
        ' A Font built from a family name and a size measures the size in points with Regular
        ' style, so this is 7 pt Tahoma. If a named family is not installed, GDI+ substitutes a
        ' default family instead of failing. Drawings may then differ between machines without any
        ' error.
        Me.RulerUnitsFont = New Drawing.Font("Tahoma", 7)
        ' Each reset builds new Font objects and drops this instance's references to the previous
        ' ones without disposing them, so anything else still holding an old font can keep using
        ' it.
        Me.DimensionLineTextFont = New Drawing.Font("Arial", 8)
        ' InertiaTextFont and LabelTextFont receive separate 9 pt objects, so disposing one after
        ' a reset leaves the other usable.
        Me.InertiaTextFont = New Drawing.Font("Arial", 9)
        Me.LabelTextFont = New Drawing.Font("Arial", 9)
        ' Bold is part of this default. Font.Equals compares style, so a regular 14 pt Arial set
        ' later is not equal to it, and DeepEquals reports the difference.
        Me.GraphTitleFont = New Drawing.Font("Arial", 14, Drawing.FontStyle.Bold)
        ' xAxisFont and yAxisFont receive two distinct Font objects with identical settings.
        ' Replacing or disposing one leaves the other intact, and DeepEquals still finds both
        ' equal to a fresh instance's fonts.
        Me.xAxisFont = New Drawing.Font("Arial", 12, Drawing.FontStyle.Bold)
        Me.yAxisFont = New Drawing.Font("Arial", 12, Drawing.FontStyle.Bold)
        Me.xAxisValuesFont = New Drawing.Font("Arial", 11)
        ' Every font line creates a new object even when the current font already equals the
        ' default, so a reset always changes font identities.
        Me.yAxisValuesFont = New Drawing.Font("Arial", 11)

        '---------------
        Me.InputGeometryPointsColor = Drawing.Color.Green
        ' These are named colours, which matters to DeepEquals. A colour later set from ARGB
        ' components with the same red, green and blue will not compare equal to the default it
        ' looks like.
        Me.CurrentPointColor = Drawing.Color.Blue
        Me.CrossColor = Drawing.Color.DarkKhaki
        Me.IntersectionColor = Drawing.Color.Red
        Me.MidPointsColor = Drawing.Color.DarkGreen
        Me.AxesColor = Drawing.Color.DarkRed
        Me.GridColor = Drawing.Color.LightGray
        Me.RulerColor = Drawing.Color.Blue
        Me.RulerUnitsColor = Drawing.Color.Coral
        Me.EdgeFigureColor = Drawing.Color.Black
        ' DarkGreen likewise serves MidPointsColor, ResultantsColor and cover_Color, and
        ' DarkOliveGreen serves both NAColor and PrincipalAxesColor. Each remains a separate
        ' setting after the reset.
        Me.ResultantsColor = Drawing.Color.DarkGreen
        Me.NAColor = Drawing.Color.DarkOliveGreen
        Me.cover_Color = Drawing.Color.DarkGreen
        Me.arcCenters_Color = Drawing.Color.DarkBlue
        Me.HelpPointsColor = Drawing.Color.Red
        ' BackgroundColor1 and BackgroundColor2 reset to different values, LightCyan and White.
        ' Nothing here keeps them distinct afterwards, so a caller may set both to one colour.
        Me.BackgroundColor1 = Drawing.Color.LightCyan
        Me.BackgroundColor2 = Drawing.Color.White
        Me.CentroidAxesColor = Drawing.Color.BlueViolet
        Me.CentroidTextColor = Drawing.Color.Blue
        Me.PrincipalAxesColor = Drawing.Color.DarkOliveGreen
        Me.InertiaEllipseColor = Drawing.Color.Blue
        Me.PrincipalSystemAngleColor = Drawing.Color.Green
        Me.ReinforcementNumberColor = Drawing.Color.OrangeRed
        Me.SelectionColor = Drawing.Color.DarkRed
        Me.CurrentStressStrainColor = Drawing.Color.Red
        Me.LabelLineColor = Drawing.Color.Blue
        Me.LabelSelectedLineColor = Drawing.Color.DarkRed
        Me.LabelTextColor = Drawing.Color.Blue
        Me.LabelSelectedTextColor = Drawing.Color.DarkRed
        Me.DimLineColor = Drawing.Color.Green
        Me.SelectedDimLineColor = Drawing.Color.DarkRed
        Me.DimLineTextColor = Drawing.Color.Green
        Me.SelectedDimLineTextColor = Drawing.Color.DarkRed
        Me.InformationTextColor = Drawing.Color.Blue
        Me.ChartPaneBackColor1 = Drawing.Color.White
        Me.ChartPaneBackColor2 = Drawing.Color.LightGoldenrodYellow
        Me.ChartAxesBackColor1 = Drawing.Color.White
        ' This is the last assignment of the reset. When its notification is raised, every setting
        ' this method touches already holds its default.
        Me.ChartAxesBackColor2 = Drawing.Color.SlateGray
    End Sub
    ''' <summary>
    ''' This initializer must match the font assigned in ResetToDefaultValues. The setter keeps the
    ''' caller's Font reference as it is, so the caller and this object share one font. Clone is
    ''' what produces separate font objects.
    ''' </summary>
    Private _ReinforcementNumberFont As New Drawing.Font("Arial", 7, Drawing.FontStyle.Bold)
    ''' <summary>
    ''' Font exposes family, size and style as read-only, so the reference shared with the caller
    ''' cannot be altered through it. What sharing does allow is for one holder to dispose the font
    ''' while the other still uses it.
    ''' </summary>
    Public Property ReinforcementNumberFont As Drawing.Font
        Set(value As Drawing.Font)
            _ReinforcementNumberFont = value
            ' The setter does not dispose the font it replaces, so the old object stays usable by
            ' any other code that holds it.
            OnPropertyChanged("ReinforcementNumberFont")
        End Set
        Get
            ' The getter returns the stored reference itself, so code that disposes the returned
            ' font disposes this instance's setting too.
            Return _ReinforcementNumberFont
        End Get
    End Property

    ''' <summary>
    ''' This is the only font here that is not Arial, so it is the only one affected when Tahoma is
    ''' absent on a machine that has Arial.
    ''' </summary>
    Private _RulerUnitsFont As New Drawing.Font("Tahoma", 7)
    Public Property RulerUnitsFont As Drawing.Font
        Set(value As Drawing.Font)
            _RulerUnitsFont = value
            OnPropertyChanged("RulerUnitsFont")
        End Set
        Get
            Return _RulerUnitsFont
        End Get
    End Property

    ''' <summary>
    ''' Regular 8 pt Arial, smaller than every default font except the two 7 pt ones. Like each font
    ''' field, this initializer runs for every new instance, including the one Clone builds, where
    ''' the font is replaced at once by a cloned font and not disposed.
    ''' </summary>
    Private _DimensionLineTextFont As New Drawing.Font("Arial", 8)
    Property DimensionLineTextFont As Drawing.Font
        Set(value As Drawing.Font)
            _DimensionLineTextFont = value
            OnPropertyChanged("DimensionLineTextFont")
        End Set
        Get
            Return _DimensionLineTextFont
        End Get
    End Property

    ''' <summary>
    ''' InertiaTextFont and LabelTextFont share the same 9 pt Arial default but are separate
    ''' objects. DeepEquals compares each one with its own counterpart on the other instance, never
    ''' with each other.
    ''' </summary>
    Private _InertiaTextFont As New Drawing.Font("Arial", 9)
    Property InertiaTextFont As Drawing.Font
        Set(value As Drawing.Font)
            _InertiaTextFont = value
            OnPropertyChanged("InertiaTextFont")
        End Set
        Get

            Return _InertiaTextFont

        End Get
    End Property

    Private _LabelTextFont As New Drawing.Font("Arial", 9)
    Property LabelTextFont As Drawing.Font
        Set(value As Drawing.Font)
            _LabelTextFont = value
            OnPropertyChanged("LabelTextFont")
        End Set
        Get
            Return _LabelTextFont
        End Get
    End Property

    ''' <summary>
    ''' Bold 14 pt is the largest default font. Like the other fonts, it is replaced rather than
    ''' modified whenever the setting changes.
    ''' </summary>
    Private _GraphTitleFont As New Drawing.Font("Arial", 14, Drawing.FontStyle.Bold)
    Property GraphTitleFont As Drawing.Font
        Set(value As Drawing.Font)
            _GraphTitleFont = value
            OnPropertyChanged("GraphTitleFont")
        End Set
        Get
            Return _GraphTitleFont
        End Get
    End Property

    ''' <summary>
    ''' The lower-case x is part of both the property name and the string sent with its
    ''' notification.
    ''' </summary>
    Private _xAxisFont As New Drawing.Font("Arial", 12, Drawing.FontStyle.Bold)
    Property xAxisFont As Drawing.Font
        Set(value As Drawing.Font)
            _xAxisFont = value
            OnPropertyChanged("xAxisFont")
        End Set
        Get
            Return _xAxisFont
        End Get
    End Property

    Private _yAxisFont As New Drawing.Font("Arial", 12, Drawing.FontStyle.Bold)
    Property yAxisFont As Drawing.Font
        Set(value As Drawing.Font)
            _yAxisFont = value
            OnPropertyChanged("yAxisFont")
        End Set
        Get
            Return _yAxisFont
        End Get
    End Property


    ''' <summary>
    ''' Regular 11 pt Arial, one size below the bold 12 pt xAxisFont and yAxisFont. The two values
    ''' fonts are again separate objects with equal settings.
    ''' </summary>
    Private _xAxisValuesFont As New Drawing.Font("Arial", 11)
    Property xAxisValuesFont As Drawing.Font
        Set(value As Drawing.Font)
            _xAxisValuesFont = value
            OnPropertyChanged("xAxisValuesFont")
        End Set
        Get
            Return _xAxisValuesFont
        End Get
    End Property

    ''' <summary>
    ''' This is the last of the ten font properties. Clone copies all ten with Font.Clone and
    ''' DeepEquals compares all ten with Font.Equals, both in the order they are declared.
    ''' </summary>
    Private _yAxisValuesFont As New Drawing.Font("Arial", 11)
    Property yAxisValuesFont As Drawing.Font
        Set(value As Drawing.Font)
            _yAxisValuesFont = value
            OnPropertyChanged("yAxisValuesFont")
        End Set
        Get
            Return _yAxisValuesFont
        End Get
    End Property

    '--------------- --------------- '--------------- --------------- '--------------- ---------------
    '--------------- --------------- '--------------- --------------- '--------------- ---------------
    '--------------- --------------- '--------------- --------------- '--------------- ---------------

    Private _InputGeometryPointsColor As Drawing.Color = Drawing.Color.Green
    ''' <summary>
    ''' Color is a structure, so the getter returns a copy. Unlike the font and AxesConvention
    ''' properties, nothing a caller does with the returned value reaches this instance. Green is
    ''' also the default for PrincipalSystemAngleColor, DimLineColor and DimLineTextColor.
    ''' </summary>
    Public Property InputGeometryPointsColor As Drawing.Color
        Set(value As Drawing.Color)
            _InputGeometryPointsColor = value
            OnPropertyChanged("InputGeometryPointsColor")
        End Set
        Get
            Return _InputGeometryPointsColor
        End Get
    End Property

    ''' <summary>
    ''' Blue is also the default for RulerColor, CentroidTextColor, InertiaEllipseColor,
    ''' LabelLineColor, LabelTextColor and InformationTextColor. Each is set, copied and compared on
    ''' its own.
    ''' </summary>
    Private _CurrentPointColor As Drawing.Color = Drawing.Color.Blue
    Public Property CurrentPointColor As Drawing.Color
        Set(value As Drawing.Color)
            _CurrentPointColor = value
            OnPropertyChanged("CurrentPointColor")
        End Set
        Get
            Return _CurrentPointColor
        End Get
    End Property

    Private _CrossColor As Drawing.Color = Drawing.Color.DarkKhaki
    Public Property CrossColor As Drawing.Color
        Set(value As Drawing.Color)
            _CrossColor = value
            OnPropertyChanged("CrossColor")
        End Set
        Get
            Return _CrossColor
        End Get
    End Property

    ''' <summary>
    ''' Red is shared in the same way with HelpPointsColor and CurrentStressStrainColor.
    ''' </summary>
    Private _IntersectionColor As Drawing.Color = Drawing.Color.Red
    Public Property IntersectionColor As Drawing.Color
        Set(value As Drawing.Color)
            _IntersectionColor = value
            OnPropertyChanged("IntersectionColor")
        End Set
        Get
            Return _IntersectionColor
        End Get
    End Property

    Private _MidPointsColor As Drawing.Color = Drawing.Color.DarkGreen
    Public Property MidPointsColor As Drawing.Color
        Set(value As Drawing.Color)
            _MidPointsColor = value
            OnPropertyChanged("MidPointsColor")
        End Set
        Get
            Return _MidPointsColor
        End Get
    End Property

    Private _AxesColor As Drawing.Color = Drawing.Color.DarkRed
    Public Property AxesColor As Drawing.Color
        Set(value As Drawing.Color)
            _AxesColor = value
            OnPropertyChanged("AxesColor")
        End Set
        Get
            Return _AxesColor
        End Get
    End Property

    ''' <summary>
    ''' No check rejects Color.Empty or a fully transparent colour, so either is stored, cloned and
    ''' compared like any other value.
    ''' </summary>
    Private _GridColor As Drawing.Color = Drawing.Color.LightGray
    Public Property GridColor As Drawing.Color
        Set(value As Drawing.Color)
            _GridColor = value
            OnPropertyChanged("GridColor")
        End Set
        Get
            Return _GridColor
        End Get
    End Property

    Private _RulerColor As Drawing.Color = Drawing.Color.Blue
    Public Property RulerColor As Drawing.Color
        Set(value As Drawing.Color)
            _RulerColor = value
            OnPropertyChanged("RulerColor")
        End Set
        Get
            Return _RulerColor
        End Get
    End Property

    Private _RulerUnitsColor As Drawing.Color = Drawing.Color.Coral
    Public Property RulerUnitsColor As Drawing.Color
        Set(value As Drawing.Color)
            _RulerUnitsColor = value
            OnPropertyChanged("RulerUnitsColor")
        End Set
        Get
            Return _RulerUnitsColor
        End Get
    End Property

    Private _EdgeFigureColor As Drawing.Color = Drawing.Color.Black
    Public Property EdgeFigureColor As Drawing.Color
        Set(value As Drawing.Color)
            _EdgeFigureColor = value
            OnPropertyChanged("EdgeFigureColor")
        End Set
        Get
            Return _EdgeFigureColor
        End Get
    End Property

    Private _ResultantsColor As Drawing.Color = Drawing.Color.DarkGreen
    Public Property ResultantsColor As Drawing.Color
        Set(value As Drawing.Color)
            _ResultantsColor = value
            OnPropertyChanged("ResultantsColor")
        End Set
        Get
            Return _ResultantsColor
        End Get
    End Property

    Private _NAColor As Drawing.Color = Drawing.Color.DarkOliveGreen
    Public Property NAColor As Drawing.Color
        Set(value As Drawing.Color)
            _NAColor = value
            OnPropertyChanged("NAColor")
        End Set
        Get
            Return _NAColor
        End Get
    End Property

    Private _cover_Color As Drawing.Color = Drawing.Color.DarkGreen
    Public Property cover_Color As Drawing.Color
        Set(value As Drawing.Color)
            _cover_Color = value
            OnPropertyChanged("cover_Color")
        End Set
        Get
            Return _cover_Color
        End Get
    End Property

    Private _arcCenters_Color As Drawing.Color = Drawing.Color.DarkBlue
    Public Property arcCenters_Color As Drawing.Color
        Set(value As Drawing.Color)
            _arcCenters_Color = value
            OnPropertyChanged("arcCenters_Color")
        End Set
        Get
            Return _arcCenters_Color
        End Get
    End Property

    Private _HelpPointsColor As Drawing.Color = Drawing.Color.Red
    Public Property HelpPointsColor As Drawing.Color
        Set(value As Drawing.Color)
            _HelpPointsColor = value
            OnPropertyChanged("HelpPointsColor")
        End Set
        Get
            Return _HelpPointsColor
        End Get
    End Property

    Private _BackgroundColor1 As Drawing.Color = Drawing.Color.LightCyan
    Public Property BackgroundColor1 As Drawing.Color
        Set(value As Drawing.Color)
            _BackgroundColor1 = value
            OnPropertyChanged("BackgroundColor1")
        End Set
        Get
            Return _BackgroundColor1
        End Get
    End Property


    Private _BackgroundColor2 As Drawing.Color = Drawing.Color.White
    Public Property BackgroundColor2 As Drawing.Color
        Set(value As Drawing.Color)
            _BackgroundColor2 = value
            OnPropertyChanged("BackgroundColor2")
        End Set
        Get
            Return _BackgroundColor2
        End Get
    End Property

    Private _CentroidAxesColor As Drawing.Color = Drawing.Color.BlueViolet
    Public Property CentroidAxesColor As Drawing.Color
        Set(value As Drawing.Color)
            _CentroidAxesColor = value
            OnPropertyChanged("CentroidAxesColor")
        End Set
        Get
            Return _CentroidAxesColor
        End Get
    End Property

    Private _CentroidTextColor As Drawing.Color = Drawing.Color.Blue
    Public Property CentroidTextColor As Drawing.Color
        Set(value As Drawing.Color)
            _CentroidTextColor = value
            OnPropertyChanged("CentroidTextColor")
        End Set
        Get
            Return _CentroidTextColor
        End Get
    End Property

    Private _PrincipalAxesColor As Drawing.Color = Drawing.Color.DarkOliveGreen
    Public Property PrincipalAxesColor As Drawing.Color
        Set(value As Drawing.Color)
            _PrincipalAxesColor = value
            OnPropertyChanged("PrincipalAxesColor")
        End Set
        Get
            Return _PrincipalAxesColor
        End Get
    End Property

    Private _InertiaEllipseColor As Drawing.Color = Drawing.Color.Blue
    Public Property InertiaEllipseColor As Drawing.Color
        Set(value As Drawing.Color)
            _InertiaEllipseColor = value
            OnPropertyChanged("InertiaEllipseColor")
        End Set
        Get
            Return _InertiaEllipseColor
        End Get
    End Property

    Private _PrincipalSystemAngleColor As Drawing.Color = Drawing.Color.Green
    Public Property PrincipalSystemAngleColor As Drawing.Color
        Set(value As Drawing.Color)
            _PrincipalSystemAngleColor = value
            OnPropertyChanged("PrincipalSystemAngleColor")
        End Set
        Get
            Return _PrincipalSystemAngleColor
        End Get
    End Property

    Private _ReinforcementNumberColor As Drawing.Color = Drawing.Color.OrangeRed
    Public Property ReinforcementNumberColor As Drawing.Color
        Set(value As Drawing.Color)
            _ReinforcementNumberColor = value
            OnPropertyChanged("ReinforcementNumberColor")
        End Set
        Get
            Return _ReinforcementNumberColor
        End Get
    End Property

    ''' <summary>
    ''' LabelSelectedLineColor, LabelSelectedTextColor, SelectedDimLineColor and
    ''' SelectedDimLineTextColor default to the same DarkRed as this setting but are not derived
    ''' from it, so changing SelectionColor leaves them unchanged.
    ''' </summary>
    Private _SelectionColor As Drawing.Color = Drawing.Color.DarkRed
    Public Property SelectionColor As Drawing.Color
        Set(value As Drawing.Color)
            _SelectionColor = value
            OnPropertyChanged("SelectionColor")
        End Set
        Get
            Return _SelectionColor
        End Get
    End Property

    Private _CurrentStressStrainColor As Drawing.Color = Drawing.Color.Red
    Public Property CurrentStressStrainColor As Drawing.Color
        Set(value As Drawing.Color)
            _CurrentStressStrainColor = value
            OnPropertyChanged("CurrentStressStrainColor")
        End Set
        Get
            Return _CurrentStressStrainColor
        End Get
    End Property

    ''' <summary>
    ''' Each label colour comes as a plain and a selected pair, Blue and DarkRed by default. Nothing
    ''' here requires the two to differ, so setting them equal is accepted.
    ''' </summary>
    Private _LabelLineColor As Drawing.Color = Drawing.Color.Blue
    Public Property LabelLineColor As Drawing.Color
        Set(value As Drawing.Color)
            _LabelLineColor = value
            OnPropertyChanged("LabelLineColor")
        End Set
        Get
            Return _LabelLineColor
        End Get
    End Property

    Private _LabelSelectedLineColor As Drawing.Color = Drawing.Color.DarkRed
    Public Property LabelSelectedLineColor As Drawing.Color
        Set(value As Drawing.Color)
            _LabelSelectedLineColor = value
            OnPropertyChanged("LabelSelectedLineColor")
        End Set
        Get
            Return _LabelSelectedLineColor
        End Get
    End Property

    Private _LabelTextColor As Drawing.Color = Drawing.Color.Blue
    Public Property LabelTextColor As Drawing.Color
        Set(value As Drawing.Color)
            _LabelTextColor = value
            OnPropertyChanged("LabelTextColor")
        End Set
        Get
            Return _LabelTextColor
        End Get
    End Property

    Private _LabelSelectedTextColor As Drawing.Color = Drawing.Color.DarkRed
    Public Property LabelSelectedTextColor As Drawing.Color
        Set(value As Drawing.Color)
            _LabelSelectedTextColor = value
            OnPropertyChanged("LabelSelectedTextColor")
        End Set
        Get
            Return _LabelSelectedTextColor
        End Get
    End Property

    ''' <summary>
    ''' The dimension-line colours follow the same pattern with Green and DarkRed, and so do their
    ''' text colours below.
    ''' </summary>
    Private _DimLineColor As Drawing.Color = Drawing.Color.Green
    Public Property DimLineColor As Drawing.Color
        Set(value As Drawing.Color)
            _DimLineColor = value
            OnPropertyChanged("DimLineColor")
        End Set
        Get
            Return _DimLineColor
        End Get
    End Property

    Private _SelectedDimLineColor As Drawing.Color = Drawing.Color.DarkRed
    Public Property SelectedDimLineColor As Drawing.Color
        Set(value As Drawing.Color)
            _SelectedDimLineColor = value
            OnPropertyChanged("SelectedDimLineColor")
        End Set
        Get
            Return _SelectedDimLineColor
        End Get
    End Property

    Private _DimLineTextColor As Drawing.Color = Drawing.Color.Green
    Public Property DimLineTextColor As Drawing.Color
        Set(value As Drawing.Color)
            _DimLineTextColor = value
            OnPropertyChanged("DimLineTextColor")
        End Set
        Get
            Return _DimLineTextColor
        End Get
    End Property


    Private _SelectedDimLineTextColor As Drawing.Color = Drawing.Color.DarkRed
    Public Property SelectedDimLineTextColor As Drawing.Color
        Set(value As Drawing.Color)
            _SelectedDimLineTextColor = value
            OnPropertyChanged("SelectedDimLineTextColor")
        End Set
        Get
            Return _SelectedDimLineTextColor
        End Get
    End Property


    Private _InformationTextColor As Drawing.Color = Drawing.Color.Blue
    Public Property InformationTextColor As Drawing.Color
        Set(value As Drawing.Color)
            _InformationTextColor = value
            OnPropertyChanged("InformationTextColor")
        End Set
        Get
            Return _InformationTextColor
        End Get
    End Property


    ''' <summary>
    ''' The chart pane pair and the chart axes pair below both start at White. By default, only the
    ''' second colour of each pair tells them apart.
    ''' </summary>
    Private _ChartPaneBackColor1 As Drawing.Color = Drawing.Color.White
    Public Property ChartPaneBackColor1 As Drawing.Color
        Set(value As Drawing.Color)
            _ChartPaneBackColor1 = value
            OnPropertyChanged("ChartPaneBackColor1")
        End Set
        Get
            Return _ChartPaneBackColor1
        End Get
    End Property


    Private _ChartPaneBackColor2 As Drawing.Color = Drawing.Color.LightGoldenrodYellow
    Public Property ChartPaneBackColor2 As Drawing.Color
        Set(value As Drawing.Color)
            _ChartPaneBackColor2 = value
            OnPropertyChanged("ChartPaneBackColor2")
        End Set
        Get
            Return _ChartPaneBackColor2
        End Get
    End Property

    Private _ChartAxesBackColor1 As Drawing.Color = Drawing.Color.White
    Public Property ChartAxesBackColor1 As Drawing.Color
        Set(value As Drawing.Color)
            _ChartAxesBackColor1 = value
            OnPropertyChanged("ChartAxesBackColor1")
        End Set
        Get
            Return _ChartAxesBackColor1
        End Get
    End Property

    ''' <summary>
    ''' This is the last of the 38 colour properties, which Clone and DeepEquals handle in
    ''' declaration order after the fonts. Swapping the two colours of a pair gives an object that
    ''' DeepEquals reports as different, because each property is compared only with its own
    ''' counterpart.
    ''' </summary>
    Private _ChartAxesBackColor2 As Drawing.Color = Drawing.Color.SlateGray
    Public Property ChartAxesBackColor2 As Drawing.Color
        Set(value As Drawing.Color)
            _ChartAxesBackColor2 = value
            OnPropertyChanged("ChartAxesBackColor2")
        End Set
        Get
            Return _ChartAxesBackColor2
        End Get
    End Property

    ''' <summary>
    ''' Returns an independent copy. AxesConvention and every font are cloned, so changing or
    ''' disposing a font on the copy leaves this instance untouched. Colours, numbers and the
    ''' Boolean are value types and are copied by plain assignment. Any property added to the class
    ''' must also be added here and in DeepEquals. If it has a default, it must also go in
    ''' ResetToDefaultValues. Otherwise copies and comparisons will quietly ignore it.
    ''' </summary>
    Function Clone() As UserViewOptions

        ' The object initializer runs each setter on the new instance, so each one raises
        ' PropertyChanged, but no handler can be attached to the new object yet. A font or
        ' AxesConvention set to Nothing on this instance makes its Clone call throw a
        ' NullReferenceException.
        Clone = New UserViewOptions With {
            .AxesConvention = Me.AxesConvention.Clone,
            .GridDistance = Me.GridDistance,
            .ReinfLinesCover = Me.ReinfLinesCover,
            .UnscaledReinforcementDiameterPixels = Me.UnscaledReinforcementDiameterPixels,
            .ShowReinforcementWithScale = Me.ShowReinforcementWithScale,
            .SnapCircleRadiusPixels = Me.SnapCircleRadiusPixels,
            .ZoomStep_pixels = Me.ZoomStep_pixels,
            .GraphThickness = Me.GraphThickness,
            .ReinforcementNumberFont = Me.ReinforcementNumberFont.Clone,
            .RulerUnitsFont = Me.RulerUnitsFont.Clone,
            .DimensionLineTextFont = Me.DimensionLineTextFont.Clone,
            .InertiaTextFont = Me.InertiaTextFont.Clone,
            .LabelTextFont = Me.LabelTextFont.Clone,
            .GraphTitleFont = Me.GraphTitleFont.Clone,
            .xAxisFont = Me.xAxisFont.Clone,
            .yAxisFont = Me.yAxisFont.Clone,
            .xAxisValuesFont = Me.xAxisValuesFont.Clone,
            .yAxisValuesFont = Me.yAxisValuesFont.Clone,
            .InputGeometryPointsColor = Me.InputGeometryPointsColor,
            .CurrentPointColor = Me.CurrentPointColor,
            .CrossColor = Me.CrossColor,
            .IntersectionColor = Me.IntersectionColor,
            .MidPointsColor = Me.MidPointsColor,
            .AxesColor = Me.AxesColor,
            .GridColor = Me.GridColor,
            .RulerColor = Me.RulerColor,
            .RulerUnitsColor = Me.RulerUnitsColor,
            .EdgeFigureColor = Me.EdgeFigureColor,
            .ResultantsColor = Me.ResultantsColor,
            .NAColor = Me.NAColor,
            .cover_Color = Me.cover_Color,
            .arcCenters_Color = Me.arcCenters_Color,
            .HelpPointsColor = Me.HelpPointsColor,
            .BackgroundColor1 = Me.BackgroundColor1,
            .BackgroundColor2 = Me.BackgroundColor2,
            .CentroidAxesColor = Me.CentroidAxesColor,
            .CentroidTextColor = Me.CentroidTextColor,
            .PrincipalAxesColor = Me.PrincipalAxesColor,
            .InertiaEllipseColor = Me.InertiaEllipseColor,
            .PrincipalSystemAngleColor = Me.PrincipalSystemAngleColor,
            .ReinforcementNumberColor = Me.ReinforcementNumberColor,
            .SelectionColor = Me.SelectionColor,
            .CurrentStressStrainColor = Me.CurrentStressStrainColor,
            .LabelLineColor = Me.LabelLineColor,
            .LabelSelectedLineColor = Me.LabelSelectedLineColor,
            .LabelTextColor = Me.LabelTextColor,
            .LabelSelectedTextColor = Me.LabelSelectedTextColor,
            .DimLineColor = Me.DimLineColor,
            .SelectedDimLineColor = Me.SelectedDimLineColor,
            .DimLineTextColor = Me.DimLineTextColor,
            .SelectedDimLineTextColor = Me.SelectedDimLineTextColor,
            .InformationTextColor = Me.InformationTextColor,
            .ChartPaneBackColor1 = Me.ChartPaneBackColor1,
            .ChartPaneBackColor2 = Me.ChartPaneBackColor2,
            .ChartAxesBackColor1 = Me.ChartAxesBackColor1,
            .ChartAxesBackColor2 = Me.ChartAxesBackColor2
        }

    End Function
    ''' <summary>
    ''' Compares every setting of both objects and returns True only when all of them match. AndAlso
    ''' stops at the first mismatch, so later properties are not read once one differs. The argument
    ''' must not be Nothing, because its members are read without a check. Neither side's
    ''' AxesConvention or fonts may be Nothing either.
    ''' </summary>
    Overloads Function DeepEquals(v As UserViewOptions) As Boolean Implements IDeepEquals(Of UserViewOptions).DeepEquals
        ' Colours go through Color.Equals, which also compares whether a colour is a named one. So
        ' Color.Red and Color.FromArgb(255, 0, 0) count as different even though they draw the
        ' same pixels. Fonts go through Font.Equals, which compares family, size, style and unit
        ' rather than the reference, so a font copied by Clone compares equal to its source.
        ' GridDistance and ReinfLinesCover use exact Double equality, so a value computed as 0.1 +
        ' 0.2 does not equal a stored 0.3.
        DeepEquals =
            v.AxesConvention.DeepEquals(Me.AxesConvention) AndAlso
            v.GridDistance = Me.GridDistance AndAlso
            v.ReinfLinesCover = Me.ReinfLinesCover AndAlso
            v.UnscaledReinforcementDiameterPixels = Me.UnscaledReinforcementDiameterPixels AndAlso
            v.ShowReinforcementWithScale = Me.ShowReinforcementWithScale AndAlso
            v.SnapCircleRadiusPixels = Me.SnapCircleRadiusPixels AndAlso
            v.ZoomStep_pixels = Me.ZoomStep_pixels AndAlso
            v.GraphThickness = Me.GraphThickness AndAlso
            v.ReinforcementNumberFont.Equals(Me.ReinforcementNumberFont) AndAlso
            v.RulerUnitsFont.Equals(Me.RulerUnitsFont) AndAlso
            v.DimensionLineTextFont.Equals(Me.DimensionLineTextFont) AndAlso
            v.InertiaTextFont.Equals(Me.InertiaTextFont) AndAlso
            v.LabelTextFont.Equals(Me.LabelTextFont) AndAlso
            v.GraphTitleFont.Equals(Me.GraphTitleFont) AndAlso
            v.xAxisFont.Equals(Me.xAxisFont) AndAlso
            v.yAxisFont.Equals(Me.yAxisFont) AndAlso
            v.xAxisValuesFont.Equals(Me.xAxisValuesFont) AndAlso
            v.yAxisValuesFont.Equals(Me.yAxisValuesFont) AndAlso
                v.InputGeometryPointsColor.Equals(Me.InputGeometryPointsColor) AndAlso
            v.CurrentPointColor.Equals(Me.CurrentPointColor) AndAlso
            v.CrossColor.Equals(Me.CrossColor) AndAlso
            v.IntersectionColor.Equals(Me.IntersectionColor) AndAlso
            v.MidPointsColor.Equals(Me.MidPointsColor) AndAlso
            v.AxesColor.Equals(Me.AxesColor) AndAlso
            v.GridColor.Equals(Me.GridColor) AndAlso
            v.RulerColor.Equals(Me.RulerColor) AndAlso
            v.RulerUnitsColor.Equals(Me.RulerUnitsColor) AndAlso
            v.EdgeFigureColor.Equals(Me.EdgeFigureColor) AndAlso
            v.ResultantsColor.Equals(Me.ResultantsColor) AndAlso
            v.NAColor.Equals(Me.NAColor) AndAlso
            v.cover_Color.Equals(Me.cover_Color) AndAlso
            v.arcCenters_Color.Equals(Me.arcCenters_Color) AndAlso
            v.HelpPointsColor.Equals(Me.HelpPointsColor) AndAlso
            v.BackgroundColor1.Equals(Me.BackgroundColor1) AndAlso
            v.BackgroundColor2.Equals(Me.BackgroundColor2) AndAlso
            v.CentroidAxesColor.Equals(Me.CentroidAxesColor) AndAlso
            v.CentroidTextColor.Equals(Me.CentroidTextColor) AndAlso
            v.PrincipalAxesColor.Equals(Me.PrincipalAxesColor) AndAlso
            v.InertiaEllipseColor.Equals(Me.InertiaEllipseColor) AndAlso
            v.PrincipalSystemAngleColor.Equals(Me.PrincipalSystemAngleColor) AndAlso
            v.ReinforcementNumberColor.Equals(Me.ReinforcementNumberColor) AndAlso
            v.SelectionColor.Equals(Me.SelectionColor) AndAlso
            v.CurrentStressStrainColor.Equals(Me.CurrentStressStrainColor) AndAlso
            v.LabelLineColor.Equals(Me.LabelLineColor) AndAlso
            v.LabelSelectedLineColor.Equals(Me.LabelSelectedLineColor) AndAlso
            v.LabelTextColor.Equals(Me.LabelTextColor) AndAlso
            v.LabelSelectedTextColor.Equals(Me.LabelSelectedTextColor) AndAlso
            v.DimLineColor.Equals(Me.DimLineColor) AndAlso
            v.SelectedDimLineColor.Equals(Me.SelectedDimLineColor) AndAlso
            v.DimLineTextColor.Equals(Me.DimLineTextColor) AndAlso
            v.SelectedDimLineTextColor.Equals(Me.SelectedDimLineTextColor) AndAlso
            v.InformationTextColor.Equals(Me.InformationTextColor) AndAlso
            v.ChartPaneBackColor1.Equals(Me.ChartPaneBackColor1) AndAlso
            v.ChartPaneBackColor2.Equals(Me.ChartPaneBackColor2) AndAlso
            v.ChartAxesBackColor1.Equals(Me.ChartAxesBackColor1) AndAlso
            v.ChartAxesBackColor2.Equals(Me.ChartAxesBackColor2)
    End Function


End Class
