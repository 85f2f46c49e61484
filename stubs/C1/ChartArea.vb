' Stand-in for ComponentOne's C1.Win.C1Chart (C1Chart control): area, axes, scroll bars, labels,
' styles, event arguments and enums. Written from what the callers in 003_HARTLib and
' 004_PrFuncha45d001 use.
Imports System.Collections.Generic

Namespace Global.C1.Win.C1Chart

#Region "Area and axes"
  Public Class Area
    Inherits ChartElement
    Private m_AxisX, m_AxisY, m_AxisY2 As Axis
    Private m_PlotArea As PlotArea
    Private m_Style As New Style
    Private m_Margins As New Margins
    Friend m_Inverted As Boolean
    Friend m_Rect As Rectangle
    Private m_Visible As Boolean = True
    Public Property Visible As Boolean
      Get
        Return m_Visible
      End Get
      Set(a_Value As Boolean)
        SetP(m_Visible, a_Value)
      End Set
    End Property

    Friend Sub New(a_Chart As C1Chart)
      m_Parent = a_Chart
      m_AxisX = New Axis(Me, 0) : m_AxisY = New Axis(Me, 1) : m_AxisY2 = New Axis(Me, 2)
      m_AxisY2.Visible = False
      m_PlotArea = New PlotArea(Me)
      m_Style.m_Parent = Me : m_Margins.m_Parent = Me
    End Sub

    Public ReadOnly Property AxisX As Axis
      Get
        Return m_AxisX
      End Get
    End Property

    Public ReadOnly Property AxisY As Axis
      Get
        Return m_AxisY
      End Get
    End Property

    Public ReadOnly Property AxisY2 As Axis
      Get
        Return m_AxisY2
      End Get
    End Property

    Public ReadOnly Property PlotArea As PlotArea
      Get
        Return m_PlotArea
      End Get
    End Property

    Public ReadOnly Property Style As Style
      Get
        Return m_Style
      End Get
    End Property

    Public ReadOnly Property Margins As Margins
      Get
        Return m_Margins
      End Get
    End Property

    ''' <summary>Pixel size of the chart area (the control without the header).</summary>
    Public ReadOnly Property Size As Size
      Get
        Chart.EnsureLayout()
        Return m_Rect.Size
      End Get
    End Property
  End Class

  Public Class Margins
    Inherits ChartElement
    Private m_Left As Integer = 6
    Public Property Left As Integer
      Get
        Return m_Left
      End Get
      Set(a_Value As Integer)
        SetP(m_Left, a_Value)
      End Set
    End Property
    Private m_Top As Integer = 6
    Public Property Top As Integer
      Get
        Return m_Top
      End Get
      Set(a_Value As Integer)
        SetP(m_Top, a_Value)
      End Set
    End Property
    Private m_Right As Integer = 6
    Public Property Right As Integer
      Get
        Return m_Right
      End Get
      Set(a_Value As Integer)
        SetP(m_Right, a_Value)
      End Set
    End Property
    Private m_Bottom As Integer = 6
    Public Property Bottom As Integer
      Get
        Return m_Bottom
      End Get
      Set(a_Value As Integer)
        SetP(m_Bottom, a_Value)
      End Set
    End Property
  End Class

  Public Class PlotArea
    Inherits ChartElement
    Private m_Zones As AlarmZonesCollection
    Friend m_Rect As Rectangle
    Friend m_Style As New Style

    Friend Sub New(a_Area As Area)
      m_Parent = a_Area
      m_Zones = New AlarmZonesCollection(Me)
      m_Style.m_Parent = Me
    End Sub

    Public ReadOnly Property AlarmZones As AlarmZonesCollection
      Get
        Return m_Zones
      End Get
    End Property

    ''' <summary>Top left corner of the plot rectangle, in client pixels.</summary>
    Public ReadOnly Property Location As Point
      Get
        Chart.EnsureLayout()
        Return m_Rect.Location
      End Get
    End Property

    Public ReadOnly Property Size As Size
      Get
        Chart.EnsureLayout()
        Return m_Rect.Size
      End Get
    End Property
  End Class

  ''' <summary>An axis: Min/Max are the visible range, fixed or derived from the data (Auto*).</summary>
  Public Class Axis
    Inherits ChartElement
    Friend m_Kind As Integer              ' 0 = X, 1 = Y, 2 = Y2
    Friend m_Min As Double = 0
    Friend m_Max As Double = 1
    Friend m_AutoMin As Boolean = True
    Friend m_AutoMax As Boolean = True
    Friend m_UnitMajor As Double = 1
    Friend m_AutoMajor As Boolean = True
    Friend m_Step As Double = 1           ' the major unit in use
    Friend m_Reversed As Boolean
    Friend m_Grid As Boolean
    Friend m_Style As New Style
    Friend m_Bar As System.Windows.Forms.ScrollBar
    Private m_ValueLabels As New ValueLabelsCollection
    Private m_ScrollBar As AxisScrollBar
    Private m_Origin As Double
    Public Property Origin As Double
      Get
        Return m_Origin
      End Get
      Set(a_Value As Double)
        SetP(m_Origin, a_Value)
      End Set
    End Property
    Private m_Text As String = ""
    Public Property Text As String
      Get
        Return m_Text
      End Get
      Set(a_Value As String)
        SetP(m_Text, a_Value)
      End Set
    End Property
    Private m_Visible As Boolean = True
    Public Property Visible As Boolean
      Get
        Return m_Visible
      End Get
      Set(a_Value As Boolean)
        SetP(m_Visible, a_Value)
      End Set
    End Property
    Private m_AnnoMethod As AnnotationMethodEnum
    Public Property AnnoMethod As AnnotationMethodEnum
      Get
        Return m_AnnoMethod
      End Get
      Set(a_Value As AnnotationMethodEnum)
        SetP(m_AnnoMethod, a_Value)
      End Set
    End Property

    Friend Sub New(a_Area As Area, a_Kind As Integer)
      m_Parent = a_Area
      m_Kind = a_Kind
      m_ValueLabels.m_Parent = Me : m_Style.m_Parent = Me
      m_ScrollBar = New AxisScrollBar(Me)
    End Sub

#Region "Range"
    Public Property Min As Double
      Get
        If m_AutoMin Then Chart.EnsureLayout()
        Return m_Min
      End Get
      Set(a_Value As Double)
        m_AutoMin = False
        SetRange(a_Value, Math.Max(a_Value, m_Max))
      End Set
    End Property

    Public Property Max As Double
      Get
        If m_AutoMax Then Chart.EnsureLayout()
        Return m_Max
      End Get
      Set(a_Value As Double)
        m_AutoMax = False
        SetRange(Math.Min(a_Value, m_Min), a_Value)
      End Set
    End Property

    Public Property AutoMin As Boolean
      Get
        Return m_AutoMin
      End Get
      Set(a_Value As Boolean)
        SetP(m_AutoMin, a_Value)
      End Set
    End Property

    Public Property AutoMax As Boolean
      Get
        Return m_AutoMax
      End Get
      Set(a_Value As Boolean)
        SetP(m_AutoMax, a_Value)
      End Set
    End Property

    ''' <summary>Tick step; the computed one while AutoMajor.</summary>
    Public Property UnitMajor As Double
      Get
        If m_AutoMajor Then Chart.EnsureLayout() : Return m_Step
        Return m_UnitMajor
      End Get
      Set(a_Value As Double)
        m_AutoMajor = False
        SetP(m_UnitMajor, a_Value)
      End Set
    End Property

    Public Property AutoMajor As Boolean
      Get
        Return m_AutoMajor
      End Get
      Set(a_Value As Boolean)
        SetP(m_AutoMajor, a_Value)
      End Set
    End Property

    ''' <summary>Sets the visible range; a visible scroll bar follows it.</summary>
    Friend Sub SetRange(a_Min As Double, a_Max As Double)
      If a_Min = m_Min AndAlso a_Max = m_Max Then Return
      m_Min = a_Min : m_Max = a_Max
      m_ScrollBar.SyncFromAxis()
      Changed()
    End Sub
#End Region

    Public ReadOnly Property ValueLabels As ValueLabelsCollection
      Get
        Return m_ValueLabels
      End Get
    End Property

    Public ReadOnly Property ScrollBar As AxisScrollBar
      Get
        Return m_ScrollBar
      End Get
    End Property

    ''' <summary>Horizontal on screen (X when not inverted, Y and Y2 when inverted).</summary>
    Friend ReadOnly Property IsHorizontal As Boolean
      Get
        Return (m_Kind = 0) Xor DirectCast(m_Parent, Area).m_Inverted
      End Get
    End Property
  End Class

  ''' <summary>Axis scroll bar: Min/Max the scrollable range, Scale the visible fraction, Value the relative position 0..1.</summary>
  Public Class AxisScrollBar
    Inherits ChartElement
    Private m_Visible As Boolean
    Private m_Min, m_Max As Double
    Private m_Scale As Double = 1
    Private m_Value As Double
    Private m_ScaleMenu As ContextMenu
    Public Property [Step] As Double = 0.1
    Public Property Buttons As AxisScrollBarButtonFlags

    Friend Sub New(a_Axis As Axis)
      m_Parent = a_Axis
    End Sub

    Private ReadOnly Property Axis As Axis
      Get
        Return DirectCast(m_Parent, Axis)
      End Get
    End Property

    Public Property Visible As Boolean
      Get
        Return m_Visible
      End Get
      Set(a_Value As Boolean)
        If a_Value = m_Visible Then Return
        m_Visible = a_Value
        ApplyToAxis()
        Changed()
      End Set
    End Property

    Public Property Min As Double
      Get
        Return m_Min
      End Get
      Set(a_Value As Double)
        If a_Value <> m_Min Then m_Min = a_Value : ApplyToAxis()
      End Set
    End Property

    Public Property Max As Double
      Get
        Return m_Max
      End Get
      Set(a_Value As Double)
        If a_Value <> m_Max Then m_Max = a_Value : ApplyToAxis()
      End Set
    End Property

    Public Property Scale As Double
      Get
        Return m_Scale
      End Get
      Set(a_Value As Double)
        a_Value = Math.Max(0.000001, Math.Min(1, a_Value))
        If a_Value <> m_Scale Then m_Scale = a_Value : ApplyToAxis()
      End Set
    End Property

    Public Property Value As Double
      Get
        Return m_Value
      End Get
      Set(a_Value As Double)
        a_Value = Math.Max(0, Math.Min(1, a_Value))
        If a_Value <> m_Value Then m_Value = a_Value : ApplyToAxis()
      End Set
    End Property

    ''' <summary>The context menu of the scroll bar (offers the scales).</summary>
    Public Property ScaleMenu As ContextMenu
      Get
        Return m_ScaleMenu
      End Get
      Set(a_Value As ContextMenu)
        m_ScaleMenu = a_Value
        If Axis.m_Bar IsNot Nothing Then Axis.m_Bar.ContextMenu = a_Value
      End Set
    End Property

    ''' <summary>While visible, the scroll bar gives the axis its visible range.</summary>
    Friend Sub ApplyToAxis()
      Dim l_Range As Double = m_Max - m_Min
      If m_Visible AndAlso l_Range > 0 Then
        Dim l_Ax As Axis = Axis
        l_Ax.m_AutoMin = False : l_Ax.m_AutoMax = False
        Dim l_Lo As Double = m_Min + m_Value * (1 - m_Scale) * l_Range
        If l_Lo <> l_Ax.m_Min OrElse l_Lo + m_Scale * l_Range <> l_Ax.m_Max Then
          l_Ax.m_Min = l_Lo : l_Ax.m_Max = l_Lo + m_Scale * l_Range
        End If
      End If
      Changed()
    End Sub

    Friend Sub SyncFromAxis()
      Dim l_Range As Double = m_Max - m_Min
      If Not m_Visible OrElse l_Range <= 0 Then Return
      m_Scale = Math.Max(0.000001, Math.Min(1, (Axis.m_Max - Axis.m_Min) / l_Range))
      m_Value = If(m_Scale < 1, Math.Max(0, Math.Min(1, (Axis.m_Min - m_Min) / ((1 - m_Scale) * l_Range))), 0)
    End Sub
  End Class

  Public Class ValueLabelsCollection
    Inherits ChartElement
    Implements IEnumerable
    Private m_List As New List(Of ValueLabel)

    Public Sub New()
    End Sub

    Default Public ReadOnly Property Item(a_Index As Integer) As ValueLabel
      Get
        Return m_List(a_Index)
      End Get
    End Property

    Public ReadOnly Property Count As Integer
      Get
        Return m_List.Count
      End Get
    End Property

    Public Function AddNewLabel() As ValueLabel
      Dim l_L As New ValueLabel
      l_L.m_Parent = Me
      m_List.Add(l_L)
      Changed()
      Return l_L
    End Function

    Public Function Add(a_Value As Double, a_Text As String) As ValueLabel
      Dim l_L As ValueLabel = AddNewLabel()
      l_L.NumericValue = a_Value : l_L.Text = a_Text
      Return l_L
    End Function

    Public Sub Clear()
      If m_List.Count > 0 Then m_List.Clear() : Changed()
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return m_List.ToArray().GetEnumerator()
    End Function
  End Class

  Public Class ValueLabel
    Inherits ChartElement
    Private m_NumericValue As Double
    Public Property NumericValue As Double
      Get
        Return m_NumericValue
      End Get
      Set(a_Value As Double)
        SetP(m_NumericValue, a_Value)
      End Set
    End Property
    Private m_Text As String = ""
    Public Property Text As String
      Get
        Return m_Text
      End Get
      Set(a_Value As String)
        SetP(m_Text, a_Value)
      End Set
    End Property
    Private m_GridLine As Boolean
    Public Property GridLine As Boolean
      Get
        Return m_GridLine
      End Get
      Set(a_Value As Boolean)
        SetP(m_GridLine, a_Value)
      End Set
    End Property
  End Class
#End Region

#Region "Alarm zones"
  Public Class AlarmZonesCollection
    Inherits ChartElement
    Friend m_List As New List(Of AlarmZone)

    Friend Sub New(a_Plot As PlotArea)
      m_Parent = a_Plot
    End Sub

    Default Public ReadOnly Property Item(a_Index As Integer) As AlarmZone
      Get
        Return m_List(a_Index)
      End Get
    End Property

    ''' <summary>Adds a zone, hidden until made visible.</summary>
    Public Function AddNewZone() As AlarmZone
      Dim l_Z As New AlarmZone
      l_Z.m_Parent = Me
      m_List.Add(l_Z)
      Return l_Z
    End Function

    ''' <summary>Removes every zone.</summary>
    Public Sub Clear()
      If m_List.Count > 0 Then m_List.Clear() : Changed()
    End Sub
  End Class

  ''' <summary>A rectangle in data coordinates: X from NearExtent to FarExtent, Y from LowerExtent to UpperExtent.</summary>
  Public Class AlarmZone
    Inherits ChartElement
    Public Property Name As String
    Private m_Visible As Boolean
    Public Property Visible As Boolean
      Get
        Return m_Visible
      End Get
      Set(a_Value As Boolean)
        SetP(m_Visible, a_Value)
      End Set
    End Property
    Private m_Shape As AlarmZoneShapeEnum
    Public Property Shape As AlarmZoneShapeEnum
      Get
        Return m_Shape
      End Get
      Set(a_Value As AlarmZoneShapeEnum)
        SetP(m_Shape, a_Value)
      End Set
    End Property
    Private m_NearExtent As Double
    Public Property NearExtent As Double
      Get
        Return m_NearExtent
      End Get
      Set(a_Value As Double)
        SetP(m_NearExtent, a_Value)
      End Set
    End Property
    Private m_FarExtent As Double
    Public Property FarExtent As Double
      Get
        Return m_FarExtent
      End Get
      Set(a_Value As Double)
        SetP(m_FarExtent, a_Value)
      End Set
    End Property
    Private m_LowerExtent As Double
    Public Property LowerExtent As Double
      Get
        Return m_LowerExtent
      End Get
      Set(a_Value As Double)
        SetP(m_LowerExtent, a_Value)
      End Set
    End Property
    Private m_UpperExtent As Double
    Public Property UpperExtent As Double
      Get
        Return m_UpperExtent
      End Get
      Set(a_Value As Double)
        SetP(m_UpperExtent, a_Value)
      End Set
    End Property
    Private m_BackColor As Color = Color.Transparent
    Public Property BackColor As Color
      Get
        Return m_BackColor
      End Get
      Set(a_Value As Color)
        SetP(m_BackColor, a_Value)
      End Set
    End Property
    Private m_ForeColor As Color = Color.Black
    Public Property ForeColor As Color
      Get
        Return m_ForeColor
      End Get
      Set(a_Value As Color)
        SetP(m_ForeColor, a_Value)
      End Set
    End Property
    Private m_PatternVisible As Boolean
    Public Property PatternVisible As Boolean
      Get
        Return m_PatternVisible
      End Get
      Set(a_Value As Boolean)
        SetP(m_PatternVisible, a_Value)
      End Set
    End Property
    Private m_PatternStyle As System.Drawing.Drawing2D.HatchStyle
    Public Property PatternStyle As System.Drawing.Drawing2D.HatchStyle
      Get
        Return m_PatternStyle
      End Get
      Set(a_Value As System.Drawing.Drawing2D.HatchStyle)
        SetP(m_PatternStyle, a_Value)
      End Set
    End Property
  End Class
#End Region

#Region "Titles and labels"
  Public Class Title
    Inherits ChartElement
    Friend m_Rect As Rectangle
    Friend m_Style As New Style
    Private m_Text As String = ""
    Public Property Text As String
      Get
        Return m_Text
      End Get
      Set(a_Value As String)
        SetP(m_Text, a_Value)
      End Set
    End Property
    Private m_Visible As Boolean
    Public Property Visible As Boolean
      Get
        Return m_Visible
      End Get
      Set(a_Value As Boolean)
        SetP(m_Visible, a_Value)
      End Set
    End Property

    Friend Sub New(a_Chart As C1Chart)
      m_Parent = a_Chart
      m_Style.m_Parent = Me
    End Sub

    Public ReadOnly Property Location As Point
      Get
        Chart.EnsureLayout()
        Return m_Rect.Location
      End Get
    End Property

    Public ReadOnly Property Size As Size
      Get
        Chart.EnsureLayout()
        Return m_Rect.Size
      End Get
    End Property
  End Class

  Public Class ChartLabels
    Inherits ChartElement
    Private m_Labels As New LabelsCollection

    Friend Sub New(a_Chart As C1Chart)
      m_Parent = a_Chart
      m_Labels.m_Parent = Me
    End Sub

    ''' <summary>The label with this name (from the PropBag), or Nothing.</summary>
    Default Public ReadOnly Property Item(a_Name As String) As Label
      Get
        For Each l_L As Label In m_Labels.m_List
          If l_L.m_Name = a_Name Then Return l_L
        Next
        Return Nothing
      End Get
    End Property

    Public ReadOnly Property LabelsCollection As LabelsCollection
      Get
        Return m_Labels
      End Get
    End Property
  End Class

  Public Class LabelsCollection
    Inherits ChartElement
    Friend m_List As New List(Of Label)

    Default Public ReadOnly Property Item(a_Index As Integer) As Label
      Get
        Return m_List(a_Index)
      End Get
    End Property

    Public Function AddNewLabel() As Label
      Dim l_L As New Label
      l_L.m_Parent = Me
      m_List.Add(l_L)
      Changed()
      Return l_L
    End Function

    Public Sub Clear()
      If m_List.Count > 0 Then m_List.Clear() : Changed()
    End Sub
  End Class

  ''' <summary>A text box anchored at a data point (DataIndex, DataIndexY) or at client pixels (Coordinate).</summary>
  Public Class Label
    Inherits ChartElement
    Friend m_Name As String = ""
    Friend m_Rect As Rectangle
    Private m_Data As New AttachMethodData
    Private m_Style As New Style
    Private m_Text As String = ""
    Public Property Text As String
      Get
        Return m_Text
      End Get
      Set(a_Value As String)
        SetP(m_Text, a_Value)
      End Set
    End Property
    Private m_TooltipText As String = ""
    Public Property TooltipText As String
      Get
        Return m_TooltipText
      End Get
      Set(a_Value As String)
        SetP(m_TooltipText, a_Value)
      End Set
    End Property
    Private m_Visible As Boolean = True
    Public Property Visible As Boolean
      Get
        Return m_Visible
      End Get
      Set(a_Value As Boolean)
        SetP(m_Visible, a_Value)
      End Set
    End Property
    Private m_Compass As LabelCompassEnum = LabelCompassEnum.East
    Public Property Compass As LabelCompassEnum
      Get
        Return m_Compass
      End Get
      Set(a_Value As LabelCompassEnum)
        SetP(m_Compass, a_Value)
      End Set
    End Property
    Private m_Offset As Integer
    Public Property Offset As Integer
      Get
        Return m_Offset
      End Get
      Set(a_Value As Integer)
        SetP(m_Offset, a_Value)
      End Set
    End Property
    Private m_Connected As Boolean
    Public Property Connected As Boolean
      Get
        Return m_Connected
      End Get
      Set(a_Value As Boolean)
        SetP(m_Connected, a_Value)
      End Set
    End Property
    Private m_AttachMethod As AttachMethodEnum
    Public Property AttachMethod As AttachMethodEnum
      Get
        Return m_AttachMethod
      End Get
      Set(a_Value As AttachMethodEnum)
        SetP(m_AttachMethod, a_Value)
      End Set
    End Property

    Friend Sub New()
      m_Data.m_Parent = Me : m_Style.m_Parent = Me
    End Sub

    Public ReadOnly Property AttachMethodData As AttachMethodData
      Get
        Return m_Data
      End Get
    End Property

    Public ReadOnly Property Style As Style
      Get
        Return m_Style
      End Get
    End Property
  End Class

  Public Class AttachMethodData
    Inherits ChartElement
    Private m_GroupIndex As Integer
    Public Property GroupIndex As Integer
      Get
        Return m_GroupIndex
      End Get
      Set(a_Value As Integer)
        SetP(m_GroupIndex, a_Value)
      End Set
    End Property
    Private m_SeriesIndex As Integer
    Public Property SeriesIndex As Integer
      Get
        Return m_SeriesIndex
      End Get
      Set(a_Value As Integer)
        SetP(m_SeriesIndex, a_Value)
      End Set
    End Property
    Private m_PointIndex As Integer
    Public Property PointIndex As Integer
      Get
        Return m_PointIndex
      End Get
      Set(a_Value As Integer)
        SetP(m_PointIndex, a_Value)
      End Set
    End Property
    Private m_X As Double
    Public Property X As Double
      Get
        Return m_X
      End Get
      Set(a_Value As Double)
        SetP(m_X, a_Value)
      End Set
    End Property
    Private m_Y As Double
    Public Property Y As Double
      Get
        Return m_Y
      End Get
      Set(a_Value As Double)
        SetP(m_Y, a_Value)
      End Set
    End Property
  End Class
#End Region

#Region "Styles and settings"
  Public Class Style
    Inherits ChartElement
    Private m_Border As New Border
    Friend m_Font As Font
    Private m_BackColor As Color = Color.Empty
    Public Property BackColor As Color
      Get
        Return m_BackColor
      End Get
      Set(a_Value As Color)
        SetP(m_BackColor, a_Value)
      End Set
    End Property
    Private m_ForeColor As Color = Color.Empty
    Public Property ForeColor As Color
      Get
        Return m_ForeColor
      End Get
      Set(a_Value As Color)
        SetP(m_ForeColor, a_Value)
      End Set
    End Property

    Public Sub New()
      m_Border.m_Parent = Me
    End Sub

    Public ReadOnly Property Border As Border
      Get
        Return m_Border
      End Get
    End Property
  End Class

  Public Class Border
    Inherits ChartElement
    Private m_Rounding As New Rounding
    Private m_BorderStyle As BorderStyleEnum
    Public Property BorderStyle As BorderStyleEnum
      Get
        Return m_BorderStyle
      End Get
      Set(a_Value As BorderStyleEnum)
        SetP(m_BorderStyle, a_Value)
      End Set
    End Property

    Public ReadOnly Property Rounding As Rounding
      Get
        Return m_Rounding
      End Get
    End Property
  End Class

  ''' <summary>Corner rounding (kept, not drawn).</summary>
  Public Class Rounding
    Public Property LeftTop As Integer
    Public Property RightTop As Integer
    Public Property LeftBottom As Integer
    Public Property RightBottom As Integer
  End Class

  ''' <summary>Mouse interaction; each *Data is "axes;modifier;button", e.g. "AxesAll;None;Left".</summary>
  Public Class Interaction
    Public Property Enabled As Boolean
    Public Property RotateData As String = ""
    Public Property ScaleData As String = ""
    Public Property TranslationData As String = ""
    Public Property ZoomData As String = ""
  End Class

  Public Class ChartToolTip
    Public Property Enabled As Boolean
    Public Property AutomaticDelay As Integer = 500
    Public Property AutoPopDelay As Integer = 5000
    Public Property InitialDelay As Integer = 500
    Public Property ReshowDelay As Integer = 100
  End Class
#End Region

#Region "Event arguments"
  Public Delegate Sub ShowTooltipEventHandler(sender As Object, e As ShowTooltipEventArgs)
  Public Delegate Sub TransformEventHandler(sender As Object, e As TransformEventArgs)
  Public Delegate Sub DrawDataSeriesEventHandler(sender As Object, e As DrawDataSeriesEventArgs)

  Public Class ShowTooltipEventArgs
    Inherits EventArgs
    Private m_PointIndex As Integer
    Public Property TooltipText As String

    Friend Sub New(a_PointIndex As Integer, a_Text As String)
      m_PointIndex = a_PointIndex : TooltipText = a_Text
    End Sub

    Public ReadOnly Property PointIndex As Integer
      Get
        Return m_PointIndex
      End Get
    End Property
  End Class

  ''' <summary>The visible ranges an interactive pan, zoom or scale proposes; Cancel rejects it.</summary>
  Public Class TransformEventArgs
    Inherits EventArgs
    Private m_R As Double()
    Public Property Cancel As Boolean

    Friend Sub New(a_MinX As Double, a_MaxX As Double, a_MinY As Double, a_MaxY As Double)
      m_R = {a_MinX, a_MaxX, a_MinY, a_MaxY}
    End Sub

    Public ReadOnly Property MinX As Double
      Get
        Return m_R(0)
      End Get
    End Property

    Public ReadOnly Property MaxX As Double
      Get
        Return m_R(1)
      End Get
    End Property

    Public ReadOnly Property MinY As Double
      Get
        Return m_R(2)
      End Get
    End Property

    Public ReadOnly Property MaxY As Double
      Get
        Return m_R(3)
      End Get
    End Property
  End Class

  Public Class DrawDataSeriesEventArgs
    Inherits EventArgs
  End Class
#End Region

#Region "Enums"
  ''' <summary>
  ''' Only two chart regions are defined in this stub. The library's ChartRegionEnum also names
  ''' other parts of the chart, such as the header, footer and legend.
  ''' </summary>
  Public Enum ChartRegionEnum
    None = 0
    PlotArea = 9
  End Enum

  Public Enum AlarmZoneShapeEnum
    Rectangle
  End Enum

  Public Enum AnnotationMethodEnum
    Values
    ValueLabels
  End Enum

  Public Enum AttachMethodEnum
    Coordinate
    DataIndex
    DataIndexY
  End Enum

  Public Enum AxisScrollBarButtonFlags
    None
    ScrollButtons
  End Enum

  Public Enum BorderStyleEnum
    None
    Empty
    Solid
    Ridge
  End Enum

  Public Enum CoordinateFocusEnum
    XCoord
    YCoord
    XandYCoord
  End Enum

  Public Enum FillTypeEnum
    FillSolid
  End Enum

  Public Enum HatchStyleEnum
    None
    BackwardDiagonal
    LightHorizontal
  End Enum

  Public Enum LabelCompassEnum
    North = 0
    South = 1
    East = 2
    West = 3
    NorthEast = 4
    NorthWest = 5
    SouthEast = 6
    SouthWest = 7
  End Enum

  Public Enum LinePatternEnum
    Solid
    Dash
    DashDot
    DashDotDot
    Dot
  End Enum

  Public Enum SeriesDisplayEnum
    Show
    Hide
  End Enum

  ''' <summary>
  ''' This stub holds only some of the library's symbol shapes. The library's SymbolShapeEnum also
  ''' has shapes such as Diamond and InvertedTri.
  ''' </summary>
  Public Enum SymbolShapeEnum
    None
    Box
    Dot
    Tri
    HorizontalLine
    Cross
    DiagCross
    Circle
    Star
  End Enum
#End Region

End Namespace
