' Stand-in for ComponentOne's C1.Win.C1Chart (C1Chart control): chart groups, data series and
' their styles. Written from what the callers in 003_HARTLib and 004_PrFuncha45d001 use.
Imports System.Collections.Generic

Namespace Global.C1.Win.C1Chart

#Region "Base"
  ''' <summary>Part of a chart: knows its owner and tells the chart when it changes.</summary>
  Public MustInherit Class ChartElement
    Friend m_Parent As Object

    Friend ReadOnly Property Chart As C1Chart
      Get
        Dim l_P As Object = m_Parent
        Do While TypeOf l_P Is ChartElement
          l_P = DirectCast(l_P, ChartElement).m_Parent
        Loop
        Return TryCast(l_P, C1Chart)
      End Get
    End Property

    Friend Sub Changed()
      Dim l_Chart As C1Chart = Chart
      If l_Chart IsNot Nothing Then l_Chart.StateChanged()
    End Sub

    Protected Sub SetP(Of T)(ByRef a_Field As T, a_Value As T)
      If Not EqualityComparer(Of T).Default.Equals(a_Field, a_Value) Then a_Field = a_Value : Changed()
    End Sub
  End Class
#End Region

#Region "Groups"
  Public Class ChartGroups
    Inherits ChartElement
    Private m_Groups As New ChartGroupsCollection

    Friend Sub New(a_Chart As C1Chart)
      m_Parent = a_Chart
      m_Groups.m_List.Add(New ChartGroup(Me))
      m_Groups.m_List.Add(New ChartGroup(Me))
    End Sub

    Public ReadOnly Property Group0 As ChartGroup
      Get
        Return m_Groups.m_List(0)
      End Get
    End Property

    Public ReadOnly Property Group1 As ChartGroup
      Get
        Return m_Groups.m_List(1)
      End Get
    End Property

    Default Public ReadOnly Property Item(a_Index As Integer) As ChartGroup
      Get
        Return m_Groups.m_List(a_Index)
      End Get
    End Property

    Public ReadOnly Property ChartGroupsCollection As ChartGroupsCollection
      Get
        Return m_Groups
      End Get
    End Property
  End Class

  Public Class ChartGroupsCollection
    Implements IEnumerable
    Friend m_List As New List(Of ChartGroup)

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return m_List.GetEnumerator()
    End Function
  End Class

  ''' <summary>A set of series drawn one way (XY lines, bars or areas) on AxisX and AxisY (Group0) or AxisY2 (Group1).</summary>
  Public Class ChartGroup
    Inherits ChartElement
    Private m_Data As ChartData
    Friend m_Type As Integer          ' 0 = XY lines, 1 = bars, 2 = area
    Friend m_Stacked As Boolean
    Friend m_ClusterWidth As Double = 0.8
    Private m_ShowOutline As Boolean = True
    Public Property ShowOutline As Boolean
      Get
        Return m_ShowOutline
      End Get
      Set(a_Value As Boolean)
        SetP(m_ShowOutline, a_Value)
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

    Friend Sub New(a_Parent As ChartGroups)
      m_Parent = a_Parent
      m_Data = New ChartData(Me)
    End Sub

    Public ReadOnly Property ChartData As ChartData
      Get
        Return m_Data
      End Get
    End Property

    Friend ReadOnly Property YAxis As Axis
      Get
        If Me Is Chart.ChartGroups.Group1 Then Return Chart.ChartArea.AxisY2
        Return Chart.ChartArea.AxisY
      End Get
    End Property

#Region "Coordinates"
    Public Function DataCoordToCoord(a_DataX As Double, a_DataY As Double, ByRef a_X As Integer, ByRef a_Y As Integer) As Boolean
      Dim l_P As PointF
      If Not Chart.DataToPixel(Me, a_DataX, a_DataY, l_P) Then Return False
      a_X = CInt(Math.Round(l_P.X)) : a_Y = CInt(Math.Round(l_P.Y))
      Return True
    End Function

    Public Function DataCoordToCoord(a_DataX As Double, a_DataY As Double, ByRef a_X As Single, ByRef a_Y As Single) As Boolean
      Dim l_P As PointF
      If Not Chart.DataToPixel(Me, a_DataX, a_DataY, l_P) Then Return False
      a_X = l_P.X : a_Y = l_P.Y
      Return True
    End Function

    Public Function CoordToDataCoord(a_X As Integer, a_Y As Integer, ByRef a_DataX As Double, ByRef a_DataY As Double) As Boolean
      Return Chart.PixelToData(Me, a_X, a_Y, a_DataX, a_DataY)
    End Function

    ''' <summary>Nearest point of this group's series to the pixel; distance in pixels (along Y or X only for those foci).</summary>
    Public Function CoordToDataIndex(a_X As Integer, a_Y As Integer, a_Focus As CoordinateFocusEnum, ByRef a_SeriesIndex As Integer, ByRef a_PointIndex As Integer, ByRef a_Distance As Integer) As Boolean
      Dim l_Best As Double = Double.MaxValue
      Dim l_P As PointF
      For l_S As Integer = 0 To m_Data.SeriesList.Count - 1
        Dim l_Ser As ChartDataSeries = m_Data.SeriesList(l_S)
        For l_I As Integer = 0 To Math.Min(l_Ser.X.Length, l_Ser.Y.Length) - 1
          If Not Chart.DataToPixel(Me, l_Ser.X(l_I), l_Ser.Y(l_I), l_P) Then Continue For
          Dim l_D As Double
          Select Case a_Focus
            Case CoordinateFocusEnum.XCoord : l_D = Math.Abs(l_P.X - a_X)
            Case CoordinateFocusEnum.YCoord : l_D = Math.Abs(l_P.Y - a_Y)
            Case Else : l_D = Math.Sqrt((l_P.X - a_X) ^ 2 + (l_P.Y - a_Y) ^ 2)
          End Select
          If l_D < l_Best Then
            l_Best = l_D : a_SeriesIndex = l_S : a_PointIndex = l_I : a_Distance = CInt(Math.Round(l_D))
          End If
        Next
      Next
      Return l_Best < Double.MaxValue
    End Function
#End Region
  End Class

  Public Class ChartData
    Inherits ChartElement
    Private m_Series As ChartDataSeriesCollection

    Friend Sub New(a_Group As ChartGroup)
      m_Parent = a_Group
      m_Series = New ChartDataSeriesCollection(a_Group)
    End Sub

    Public ReadOnly Property SeriesList As ChartDataSeriesCollection
      Get
        Return m_Series
      End Get
    End Property
  End Class
#End Region

#Region "Series"
  Public Class ChartDataSeriesCollection
    Inherits ChartElement
    Implements IEnumerable
    Private m_List As New List(Of ChartDataSeries)
    Private Shared ReadOnly s_Palette As Color() = {Color.DarkBlue, Color.DarkRed, Color.DarkGreen, Color.DarkOrange, Color.DarkViolet, Color.DarkCyan, Color.Olive, Color.Maroon}

    Friend Sub New(a_Group As ChartGroup)
      m_Parent = a_Group
    End Sub

    Default Public ReadOnly Property Item(a_Index As Integer) As ChartDataSeries
      Get
        Return m_List(a_Index)
      End Get
    End Property

    Public ReadOnly Property Count As Integer
      Get
        Return m_List.Count
      End Get
    End Property

    Public Function AddNewSeries() As ChartDataSeries
      Dim l_S As New ChartDataSeries
      l_S.LineStyle.Color = s_Palette(m_List.Count Mod s_Palette.Length)
      l_S.SymbolStyle.Color = l_S.LineStyle.Color
      Add(l_S)
      Return l_S
    End Function

    Public Function Add(a_Series As ChartDataSeries) As Integer
      a_Series.m_Parent = m_Parent
      m_List.Add(a_Series)
      Changed()
      Return m_List.Count - 1
    End Function

    Public Sub Remove(a_Series As ChartDataSeries)
      If m_List.Remove(a_Series) Then a_Series.m_Parent = Nothing : Changed()
    End Sub

    Public Sub RemoveAt(a_Index As Integer)
      Remove(m_List(a_Index))
    End Sub

    Public Sub Clear()
      For Each l_S As ChartDataSeries In m_List
        l_S.m_Parent = Nothing
      Next
      m_List.Clear()
      Changed()
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return m_List.ToArray().GetEnumerator()
    End Function
  End Class

  Public Class ChartDataSeries
    Inherits ChartElement
    Private m_X, m_Y, m_Points As ChartDataArray
    Private m_LineStyle As New LineStyle
    Private m_SymbolStyle As New SymbolStyle
    Private m_FillStyle As New FillStyle
    Private m_Display As SeriesDisplayEnum
    Public Property Display As SeriesDisplayEnum
      Get
        Return m_Display
      End Get
      Set(a_Value As SeriesDisplayEnum)
        SetP(m_Display, a_Value)
      End Set
    End Property
    Private m_Label As String
    Public Property Label As String
      Get
        Return m_Label
      End Get
      Set(a_Value As String)
        SetP(m_Label, a_Value)
      End Set
    End Property
    Public Property Tag As Object

    Public Sub New()
      m_X = New ChartDataArray(Me) : m_Y = New ChartDataArray(Me) : m_Points = New ChartDataArray(Me, True)
      m_LineStyle.m_Parent = Me : m_SymbolStyle.m_Parent = Me : m_FillStyle.m_Parent = Me
    End Sub

    Public ReadOnly Property X As ChartDataArray
      Get
        Return m_X
      End Get
    End Property

    Public ReadOnly Property Y As ChartDataArray
      Get
        Return m_Y
      End Get
    End Property

    ''' <summary>The points as pairs: Clear empties X and Y.</summary>
    Public ReadOnly Property PointData As ChartDataArray
      Get
        Return m_Points
      End Get
    End Property

    Public ReadOnly Property LineStyle As LineStyle
      Get
        Return m_LineStyle
      End Get
    End Property

    Public ReadOnly Property SymbolStyle As SymbolStyle
      Get
        Return m_SymbolStyle
      End Get
    End Property

    Public ReadOnly Property FillStyle As FillStyle
      Get
        Return m_FillStyle
      End Get
    End Property

    Public ReadOnly Property Group As ChartGroup
      Get
        Return TryCast(m_Parent, ChartGroup)
      End Get
    End Property

    Friend ReadOnly Property Count As Integer
      Get
        Return Math.Min(m_X.Length, m_Y.Length)
      End Get
    End Property
  End Class

  ''' <summary>One coordinate of a series' points. NaN is a gap.</summary>
  Public Class ChartDataArray
    Inherits ChartElement
    Implements IEnumerable
    Private m_List As New List(Of Double)
    Private m_IsPointData As Boolean

    Friend Sub New(a_Series As ChartDataSeries, Optional a_IsPointData As Boolean = False)
      m_Parent = a_Series
      m_IsPointData = a_IsPointData
    End Sub

    Private ReadOnly Property Series As ChartDataSeries
      Get
        Return DirectCast(m_Parent, ChartDataSeries)
      End Get
    End Property

    Default Public Property Item(a_Index As Integer) As Double
      Get
        Return m_List(a_Index)
      End Get
      Set(a_Value As Double)
        Do While m_List.Count < a_Index
          m_List.Add(Double.NaN)
        Loop
        If a_Index = m_List.Count Then m_List.Add(a_Value) Else m_List(a_Index) = a_Value
        Changed()
      End Set
    End Property

    Public ReadOnly Property Length As Integer
      Get
        If m_IsPointData Then Return Series.Count
        Return m_List.Count
      End Get
    End Property

    Public Function Add(a_Value As Double) As Integer
      m_List.Add(a_Value)
      Changed()
      Return m_List.Count - 1
    End Function

    Public Sub Clear()
      If m_IsPointData Then
        Series.X.Clear() : Series.Y.Clear()
      ElseIf m_List.Count > 0 Then
        m_List.Clear() : Changed()
      End If
    End Sub

    Public Sub CopyDataIn(a_Values As Object)
      m_List.Clear()
      If a_Values IsNot Nothing Then
        For Each l_V As Object In DirectCast(a_Values, IEnumerable)
          m_List.Add(CDbl(l_V))
        Next
      End If
      Changed()
    End Sub

    Public Sub CopyTo(a_Target As Array, a_Index As Integer)
      Dim l_Type As Type = a_Target.GetType().GetElementType()
      For l_I As Integer = 0 To m_List.Count - 1
        a_Target.SetValue(Convert.ChangeType(m_List(l_I), l_Type), a_Index + l_I)
      Next
    End Sub

    Public Function IndexOf(a_Value As Double) As Integer
      Return m_List.IndexOf(a_Value)
    End Function

    Public Function Contains(a_Value As Double) As Boolean
      Return m_List.Contains(a_Value)
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return m_List.ToArray().GetEnumerator()
    End Function
  End Class
#End Region

#Region "Series styles"
  Public Class LineStyle
    Inherits ChartElement
    Private m_Color As Color = Color.Black
    Public Property Color As Color
      Get
        Return m_Color
      End Get
      Set(a_Value As Color)
        SetP(m_Color, a_Value)
      End Set
    End Property
    Private m_Thickness As Integer = 1
    Public Property Thickness As Integer
      Get
        Return m_Thickness
      End Get
      Set(a_Value As Integer)
        SetP(m_Thickness, a_Value)
      End Set
    End Property
    Private m_Pattern As LinePatternEnum
    Public Property Pattern As LinePatternEnum
      Get
        Return m_Pattern
      End Get
      Set(a_Value As LinePatternEnum)
        SetP(m_Pattern, a_Value)
      End Set
    End Property
  End Class

  Public Class SymbolStyle
    Inherits ChartElement
    Private m_Shape As SymbolShapeEnum = SymbolShapeEnum.Box
    Public Property Shape As SymbolShapeEnum
      Get
        Return m_Shape
      End Get
      Set(a_Value As SymbolShapeEnum)
        SetP(m_Shape, a_Value)
      End Set
    End Property
    Private m_Color As Color = Color.Black
    Public Property Color As Color
      Get
        Return m_Color
      End Get
      Set(a_Value As Color)
        SetP(m_Color, a_Value)
      End Set
    End Property
    Private m_OutlineColor As Color = Color.Empty
    Public Property OutlineColor As Color
      Get
        Return m_OutlineColor
      End Get
      Set(a_Value As Color)
        SetP(m_OutlineColor, a_Value)
      End Set
    End Property
    Private m_Size As Integer = 5
    Public Property Size As Integer
      Get
        Return m_Size
      End Get
      Set(a_Value As Integer)
        SetP(m_Size, a_Value)
      End Set
    End Property
  End Class

  Public Class FillStyle
    Inherits ChartElement
    Private m_Color1 As Color = Color.Empty
    Public Property Color1 As Color
      Get
        Return m_Color1
      End Get
      Set(a_Value As Color)
        SetP(m_Color1, a_Value)
      End Set
    End Property
    Private m_Color2 As Color = Color.Empty
    Public Property Color2 As Color
      Get
        Return m_Color2
      End Get
      Set(a_Value As Color)
        SetP(m_Color2, a_Value)
      End Set
    End Property
    Private m_FillType As FillTypeEnum
    Public Property FillType As FillTypeEnum
      Get
        Return m_FillType
      End Get
      Set(a_Value As FillTypeEnum)
        SetP(m_FillType, a_Value)
      End Set
    End Property
    Private m_HatchStyle As HatchStyleEnum
    Public Property HatchStyle As HatchStyleEnum
      Get
        Return m_HatchStyle
      End Get
      Set(a_Value As HatchStyleEnum)
        SetP(m_HatchStyle, a_Value)
      End Set
    End Property
  End Class
#End Region

End Namespace
