Imports Parameters.UnitsEnums

Public Class ViewOptions

    ''' <summary>
    ''' Standard unit to be used for drawn objects (e.g. Forces, Bars etc  )
    ''' </summary>
    Public unitsLength As Length = Length.m

    ''' <summary>
    ''' Exposed as Double but stored in a Single field, so a set value is rounded to single
    ''' precision when stored.
    ''' </summary>
    Public Property grid_dist_cur() As Double
        Get
            Return _grid_dist_cur
        End Get
        Set(ByVal value As Double)
            _grid_dist_cur = value
        End Set
    End Property
    ''' <summary>
    ''' As a Single, 0.05 reads back as about 0.0500000007, not exactly 0.05.
    ''' </summary>
    Private _grid_dist_cur As Single = 0.05

    Public Property grid_dist() As Double
        Get
            Return _grid_dist
        End Get
        Set(ByVal value As Double)
            _grid_dist = value
        End Set
    End Property
    Private _grid_dist As Single = 0.05

    Public ReinforcementHelpLinesCover As Double = 0.03

    ''' <summary>
    ''' The default visible area is 1.0 by 1.0, centred on the origin.
    ''' </summary>
    Public xmin As Single = -0.5
    Public xmax As Single = 0.5
    Public ymin As Single = -0.5
    Public ymax As Single = 0.5


    '' USED for colors of drawing
    Public c1 As Double = 0.05
    Public c2 As Double = 0.1


    '' For drawing of Pages
    Public gap As Double = 0.02

    '' for scaling a neutral axis
    Public scaleNAparameter1 As Double = 0.4
    Public scaleNAparameter2 As Double = 0.075

End Class
