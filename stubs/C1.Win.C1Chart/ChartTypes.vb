' Stand-in for the ComponentOne chart library (C1.Win.C1Chart): the chart's parts, collections and enums that
' IxveVex sets and reads. Written from the callers; the values are kept so the chart can draw them.
Namespace C1.Win.C1Chart

    Public Enum AnnotationMethodEnum
        Values
        ValueLabels
    End Enum

    Public Enum BorderStyleEnum
        None
        Raised
    End Enum

    Public Enum Chart2DTypeEnum
        XYPlot
        Bar
        Line
        Area
        [Step]
    End Enum

    Public Enum ColorGeneration
        Standard
        ColorGenDark
    End Enum

    Public Enum FitTypeEnum
        Line
        Spline
        LineSegments
    End Enum

    Public Enum GradientStyleEnum
        None
    End Enum

    Public Enum HighlightActivationEnum
        None
        Series
        LegendHover
    End Enum

    Public Enum LabelCompassEnum
        North
        NorthEast
        NorthWest
    End Enum

    Public Enum LinePatternEnum
        Solid
        DashDotDot
    End Enum

    Public Enum PointStyleSelectionEnum
        None
        Max
        Min
        SeriesMaxY
        SeriesMinY
    End Enum

    Public Enum PrintScaleEnum
        ScaleToFit
    End Enum

    Public Enum ScrollBarAppearanceEnum
        Web
        DoubleRange
    End Enum

    Public Enum SelectActionEnum
        None
        Move
        MouseHover
        OnOverData
    End Enum

    Public Enum SeriesDisplayEnum
        Show
        Hide
        Both
    End Enum

    Public Enum ValueLabelAppearanceEnum
        Custom
        Pin
    End Enum

    Public Class BorderRounding
        Public Property All As Integer
    End Class

    Public Class StyleBorder
        Public Property BorderStyle As BorderStyleEnum
        Public ReadOnly Property Rounding As New BorderRounding
    End Class

    Public Class Style
        Public Property BackColor As Color = Color.Empty
        Public Property GradientStyle As GradientStyleEnum
        Public ReadOnly Property Border As New StyleBorder
    End Class

    Public Class ChartLegend
        Public Property Visible As Boolean
        Public ReadOnly Property Style As New Style
    End Class

    Public Class ChartToolTip
        Public Property Enabled As Boolean
        Public Property InitialDelay As Integer
        Public Property SelectAction As SelectActionEnum
    End Class

    Public Class ChartView3D
        Public Property Depth As Integer
    End Class

    Public Class ChartPlotArea
        Public Property Visible As Boolean = True
        Public ReadOnly Property View3D As New ChartView3D
    End Class

    Public Class AxisGrid
        Public Property Visible As Boolean
    End Class

    Public Class ValueLabel
        Public Property Appearance As ValueLabelAppearanceEnum
        Public Property Color As Color = Color.Black
        Public Property GridLine As Boolean
        Public Property MarkerSize As Integer
        Public Property NumericValue As Double
        Public Property Text As String = ""
    End Class

    Public Class ValueLabelsCollection
        Inherits System.Collections.ObjectModel.Collection(Of ValueLabel)

        Public Function AddNewLabel() As ValueLabel
            Dim label As New ValueLabel
            Add(label)
            Return label
        End Function
    End Class

    ''' <summary>Zoom choices of the axis scroll bar: the visible fraction and its caption.</summary>
    Public Class ScaleMenuItemsCollection
        Inherits System.Collections.ObjectModel.Collection(Of KeyValuePair(Of Double, String))

        Public Overloads Sub Add(scale As Double, text As String)
            Add(New KeyValuePair(Of Double, String)(scale, text))
        End Sub
    End Class

    Public Class AxisScrollBar
        Public Property Visible As Boolean
        Public Property Min As Double = Double.NaN
        Public Property Max As Double = Double.NaN
        ''' <summary>Visible fraction of the axis, 1 = all of it.</summary>
        Public Property Scale As Double = 1
        Public Property Size As Integer
        Public Property Appearance As ScrollBarAppearanceEnum
        Public ReadOnly Property ScaleMenuItems As New ScaleMenuItemsCollection
    End Class

    Public Class Axis
        Public Property Text As String = ""
        ''' <summary>NaN = taken from the data.</summary>
        Public Property Min As Double = Double.NaN
        Public Property Max As Double = Double.NaN
        Public Property AnnoMethod As AnnotationMethodEnum
        Public Property AnnotationRotation As Integer
        Public Property NoAnnoOverlap As Boolean
        Public ReadOnly Property GridMajor As New AxisGrid
        Public ReadOnly Property ValueLabels As New ValueLabelsCollection
        Public ReadOnly Property ScrollBar As New AxisScrollBar
    End Class

    Public Class ChartArea
        Public ReadOnly Property Style As New Style
        Public ReadOnly Property PlotArea As New ChartPlotArea
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
    End Class

    Public Class ChartLineStyle
        Public Property Color As Color = Color.Empty
        Public Property Thickness As Integer = 1
        ''' <summary>
        ''' Pattern is not read by the chart's drawing in this stub, so lines stay solid where the
        ''' library draws the chosen dash pattern.
        ''' </summary>
        Public Property Pattern As LinePatternEnum
    End Class

    Public Class ChartSymbolStyle
        Public Property Color As Color = Color.Empty
        Public Property OutlineColor As Color = Color.Empty
        Public Property OutlineWidth As Integer = 1
        Public Property Size As Integer = 5
    End Class

    Public Class ChartDataLabel
        Public Property Visible As Boolean
        Public Property Offset As Integer
        Public Property Compass As LabelCompassEnum
    End Class

    Public Class ChartFillStyle
        Public Property Alpha As Integer = 255
    End Class

    ''' <summary>One coordinate of a series: the column of the chart's DataSource it is read from.</summary>
    Public Class ChartDataArray
        Friend Owner As C1Chart
        Private _dataField As String = ""

        Public Property DataField As String
            Get
                Return _dataField
            End Get
            Set(value As String)
                _dataField = value
                If Owner IsNot Nothing Then Owner.DataChanged()
            End Set
        End Property
    End Class

    Public Class ChartDataSeries
        Public Property Label As String = ""
        Public Property TooltipText As String = ""
        Public Property Display As SeriesDisplayEnum
        ''' <summary>
        ''' FitType is not used by this stub, which joins points with straight segments even for
        ''' Spline, which the library draws as a smooth curve.
        ''' </summary>
        Public Property FitType As FitTypeEnum
        Public ReadOnly Property X As New ChartDataArray
        Public ReadOnly Property Y As New ChartDataArray
        Public ReadOnly Property LineStyle As New ChartLineStyle
        Public ReadOnly Property SymbolStyle As New ChartSymbolStyle
        Public ReadOnly Property DataLabel As New ChartDataLabel
        Public ReadOnly Property FillStyle As New ChartFillStyle
    End Class

    Public Class ChartDataSeriesCollection
        Inherits System.Collections.ObjectModel.Collection(Of ChartDataSeries)
        Friend Owner As C1Chart

        Public Function AddNewSeries() As ChartDataSeries
            Dim series As New ChartDataSeries
            Add(series)
            Return series
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As ChartDataSeries)
            item.X.Owner = Owner
            item.Y.Owner = Owner
            MyBase.InsertItem(index, item)
            If Owner IsNot Nothing Then Owner.DataChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            If Owner IsNot Nothing Then Owner.DataChanged()
        End Sub
    End Class

    Public Class PointStyle
        Public Property Selection As PointStyleSelectionEnum
        Public Property PointIndex As Integer
        Public Property SeriesIndex As Integer
        Public ReadOnly Property LineStyle As New ChartLineStyle
        Public ReadOnly Property SymbolStyle As New ChartSymbolStyle
    End Class

    Public Class PointStylesCollection
        Inherits System.Collections.ObjectModel.Collection(Of PointStyle)

        Public Function AddNewPointStyle() As PointStyle
            Dim ps As New PointStyle
            Add(ps)
            Return ps
        End Function
    End Class

    Public Class ChartHighlight
        Public Property Activation As HighlightActivationEnum
    End Class

    Public Class ChartData
        Public ReadOnly Property SeriesList As New ChartDataSeriesCollection
        Public ReadOnly Property PointStylesList As New PointStylesCollection
        ''' <summary>
        ''' HighLight is kept but this stub highlights nothing, unlike the library, which highlights
        ''' series as Activation asks.
        ''' </summary>
        Public ReadOnly Property HighLight As New ChartHighlight
    End Class

    Public Class ChartGroup
        Public Property ChartType As Chart2DTypeEnum
        Public Property Stacked As Boolean
        ''' <summary>
        ''' Use3D is kept but never read by this stub's drawing, which stays flat where the library
        ''' renders the group in 3D.
        ''' </summary>
        Public Property Use3D As Boolean
        <System.ComponentModel.Browsable(False)>
        Public ReadOnly Property ChartData As New ChartData
    End Class

    Public Class ChartGroupsCollection
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of ChartGroup)

        Friend Sub New(groups As IList(Of ChartGroup))
            MyBase.New(groups)
        End Sub
    End Class

End Namespace
