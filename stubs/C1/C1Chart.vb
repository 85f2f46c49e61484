' Stand-in for ComponentOne's C1.Win.C1Chart.C1Chart control: a small GDI+ chart that reads the
' designer PropBag XML and does what the callers in 003_HARTLib and 004_PrFuncha45d001 use.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.Xml

Namespace Global.C1.Win.C1Chart

  Public Class C1Chart
    Inherits Control
    Implements ISupportInitialize

#Region "Fields"
    Private Const BAR_UNITS As Integer = 10000
    Private m_PropBag As String = ""
    Private m_Area As Area
    Private m_Groups As ChartGroups
    Private m_Labels As ChartLabels
    Private m_Header As Title
    Private m_Interaction As New Interaction
    Private m_ToolTip As New ChartToolTip
    Private m_Style As New Style
    Private m_BorderStyle As BorderStyle = BorderStyle.None
    Private m_Repaint As Boolean = True
    Private m_LayoutValid As Boolean
    Private m_InLayout As Boolean
    Private m_LayoutSize As Size
    Private m_LastState As String
    Private m_Tip As ToolTip
    Private m_TipText As String = ""
    Private m_BarHits As New List(Of KeyValuePair(Of RectangleF, Object()))
    Private m_Styles As New Dictionary(Of String, String())
    Private m_Mode As Integer            ' 0 none, 1 pan, 2 zoom, 3 scale
    Private m_Mask As String = ""
    Private m_Start As Point
    Private m_StartRange(5) As Double
    Private m_ZoomRect As Rectangle
    Private m_UpdatingBars As Boolean
    Private m_HiddenMargin As Size?          ' right and bottom distance to the parent's display area while hidden
    Private Shared s_Measure As Graphics = Graphics.FromImage(New Bitmap(1, 1))
#End Region

#Region "Events"
    Public Event ChartChanged As EventHandler
    Public Event ShowTooltip As ShowTooltipEventHandler
    Public Event Transform As TransformEventHandler
    Public Event DrawDataSeries As DrawDataSeriesEventHandler
    Public Event PaintPlotArea As PaintEventHandler
#End Region

#Region "Construction and properties"
    Public Sub New()
      SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
      m_Area = New Area(Me)
      m_Groups = New ChartGroups(Me)
      m_Labels = New ChartLabels(Me)
      m_Header = New Title(Me)
      m_Style.m_Parent = Me
      BackColor = Color.White
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
      StateChanged()
    End Sub

    ''' <summary>The designer's Chart2DPropBag XML: groups, series, axes, labels and styles. Empty keeps the defaults.</summary>
    Public Property PropBag As String
      Get
        Return m_PropBag
      End Get
      Set(a_Value As String)
        m_PropBag = If(a_Value, "")
        LoadPropBag(m_PropBag)
        StateChanged()
      End Set
    End Property

    Public ReadOnly Property ChartArea As Area
      Get
        Return m_Area
      End Get
    End Property

    Public ReadOnly Property ChartGroups As ChartGroups
      Get
        Return m_Groups
      End Get
    End Property

    Public ReadOnly Property ChartLabels As ChartLabels
      Get
        Return m_Labels
      End Get
    End Property

    Public ReadOnly Property Header As Title
      Get
        Return m_Header
      End Get
    End Property

    Public ReadOnly Property Interaction As Interaction
      Get
        Return m_Interaction
      End Get
    End Property

    Public ReadOnly Property ToolTip As ChartToolTip
      Get
        Return m_ToolTip
      End Get
    End Property

    Public ReadOnly Property Style As Style
      Get
        Return m_Style
      End Get
    End Property

    Public Property BorderStyle As BorderStyle
      Get
        Return m_BorderStyle
      End Get
      Set(a_Value As BorderStyle)
        m_BorderStyle = a_Value
        StateChanged()
      End Set
    End Property

    ''' <summary>False suspends redrawing; True redraws once.</summary>
    Public Property Repaint As Boolean
      Get
        Return m_Repaint
      End Get
      Set(a_Value As Boolean)
        m_Repaint = a_Value
        If a_Value Then StateChanged()
      End Set
    End Property

    ''' <summary>
    ''' This stub returns only PlotArea or None. C1Chart also reports the other regions of the
    ''' chart, such as the header, legend, chart area and axes.
    ''' </summary>
    Public Function ChartRegionFromCoord(a_X As Integer, a_Y As Integer) As ChartRegionEnum
      EnsureLayout()
      If m_Area.PlotArea.m_Rect.Contains(a_X, a_Y) Then Return ChartRegionEnum.PlotArea
      Return ChartRegionEnum.None
    End Function

    ''' <summary>Marks the layout stale and queues a redraw on the UI thread.</summary>
    Friend Sub StateChanged()
      m_LayoutValid = False
      If Not m_Repaint Then Return
      If InvokeRequired Then
        If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf Invalidate))
      Else
        Invalidate()
      End If
    End Sub

    Protected Overrides Sub OnFontChanged(e As EventArgs)
      MyBase.OnFontChanged(e)
      StateChanged()
    End Sub

    ''' <summary>A chart that fills its parent takes the parent's size, also where the parent's own scaling is held by its maximum size.</summary>
    Protected Overrides Sub ScaleControl(a_Factor As SizeF, a_Specified As BoundsSpecified)
      If Dock <> DockStyle.Fill Then MyBase.ScaleControl(a_Factor, a_Specified)
    End Sub

    ''' <summary>
    ''' Mono lays out only shown anchored controls, and takes their anchor distances anew from their bounds
    ''' (ResumeLayout(False), a new parent): a chart hidden while its parent's display area changed would keep
    ''' its old size in them and show past the parent's edge. So a chart shown again takes the distances it had
    ''' to the parent's display area when it was hidden, as .NET keeps hidden controls anchored.
    ''' </summary>
    Protected Overrides Sub SetVisibleCore(a_Value As Boolean)
      If Parent IsNot Nothing AndAlso Dock = DockStyle.None AndAlso a_Value = m_HiddenMargin.HasValue Then
        Dim l_D As Rectangle = Parent.DisplayRectangle, l_R As Rectangle = Bounds
        If Not a_Value Then
          m_HiddenMargin = New Size(l_D.Right - l_R.Right, l_D.Bottom - l_R.Bottom)
        Else
          Dim l_Right As Integer = l_D.Right - m_HiddenMargin.Value.Width, l_Bottom As Integer = l_D.Bottom - m_HiddenMargin.Value.Height
          If (Anchor And AnchorStyles.Right) <> 0 Then l_R = Rectangle.FromLTRB(If((Anchor And AnchorStyles.Left) <> 0, l_R.Left, l_Right - l_R.Width), l_R.Top, l_Right, l_R.Bottom)
          If (Anchor And AnchorStyles.Bottom) <> 0 Then l_R = Rectangle.FromLTRB(l_R.Left, If((Anchor And AnchorStyles.Top) <> 0, l_R.Top, l_Bottom - l_R.Height), l_R.Right, l_Bottom)
          Bounds = l_R
          Parent.LayoutEngine.InitLayout(Me, BoundsSpecified.All)
          m_HiddenMargin = Nothing
        End If
      End If
      MyBase.SetVisibleCore(a_Value)
    End Sub
#End Region

#Region "Layout and coordinates"
    Private Function Side(a_Axis As Axis) As Integer          ' 0 bottom, 1 left, 2 right, 3 top
      If m_Area.m_Inverted Then Return {1, 0, 3}(a_Axis.m_Kind)
      Return {0, 1, 2}(a_Axis.m_Kind)
    End Function

    Private Function Axes() As Axis()
      Return {m_Area.AxisX, m_Area.AxisY, m_Area.AxisY2}
    End Function

    Private Function AxisShown(a_Axis As Axis) As Boolean
      If a_Axis.m_Kind = 2 Then Return a_Axis.Visible AndAlso m_Groups.Group1.ChartData.SeriesList.Count > 0
      Return a_Axis.Visible
    End Function

    Private Function AxisFont(a_Axis As Axis) As Font
      Return If(a_Axis.m_Style.m_Font, Font)
    End Function

    Friend Sub EnsureLayout()
      If m_InLayout OrElse (m_LayoutValid AndAlso m_LayoutSize = ClientSize) Then Return
      m_InLayout = True
      Try
        DoLayout()
      Finally
        m_InLayout = False
      End Try
    End Sub

    Private Sub DoLayout()
      Dim l_R As Rectangle = ClientRectangle
      If m_BorderStyle <> BorderStyle.None OrElse m_Style.Border.BorderStyle = BorderStyleEnum.Solid Then l_R.Inflate(-1, -1)
      m_Header.m_Rect = Rectangle.Empty
      If m_Header.Visible AndAlso m_Header.Text <> "" Then
        Dim l_Sz As SizeF = s_Measure.MeasureString(m_Header.Text, HeaderFont, Math.Max(1, l_R.Width))
        m_Header.m_Rect = New Rectangle(l_R.X + CInt((l_R.Width - l_Sz.Width) / 2), l_R.Y + 2, CInt(l_Sz.Width) + 1, CInt(l_Sz.Height) + 1)
        l_R = Rectangle.FromLTRB(l_R.Left, m_Header.m_Rect.Bottom + 2, l_R.Right, l_R.Bottom)
      End If
      m_Area.m_Rect = l_R
      For Each l_A As Axis In Axes()
        ComputeAuto(l_A)
      Next
      Dim l_M As Margins = m_Area.Margins
      Dim l_Edge() As Integer = {l_R.Bottom - l_M.Bottom, l_R.Left + l_M.Left, l_R.Right - l_M.Right, l_R.Top + l_M.Top}
      Dim l_Dir() As Integer = {-1, 1, -1, 1}
      For Each l_A As Axis In Axes()
        Dim l_S As Integer = Side(l_A)
        Dim l_T As Integer = If(l_A.ScrollBar.Visible, 16, 0)
        If AxisShown(l_A) Then l_T += AxisThickness(l_A)
        l_Edge(l_S) += l_Dir(l_S) * l_T
      Next
      If Not AxisShown(m_Area.AxisX) OrElse Side(m_Area.AxisX) <> 3 Then l_Edge(3) += 4
      ' room for half the last label of a horizontal X axis, which is centred on the plot area's right edge
      Dim l_X As Axis = m_Area.AxisX, l_Right As Integer = 6
      If AxisShown(l_X) AndAlso l_X.IsHorizontal Then l_Right = Math.Max(6, CInt(s_Measure.MeasureString(FormatTick(l_X.m_Max, Nice((l_X.m_Max - l_X.m_Min) / 5)), AxisFont(l_X)).Width / 2))
      Dim l_P As Rectangle = Rectangle.FromLTRB(l_Edge(1), l_Edge(3), l_Edge(2) - l_Right, l_Edge(0))
      If l_P.Width < 1 Then l_P.Width = 1
      If l_P.Height < 1 Then l_P.Height = 1
      m_Area.PlotArea.m_Rect = l_P
      For Each l_A As Axis In Axes()
        Dim l_Len As Integer = If(l_A.IsHorizontal, l_P.Width \ 70, l_P.Height \ 35)
        Dim l_Span As Double = l_A.m_Max - l_A.m_Min
        l_A.m_Step = If(l_A.m_AutoMajor OrElse l_A.m_UnitMajor <= 0 OrElse l_Span / l_A.m_UnitMajor > 200, Nice(l_Span / Math.Max(1, l_Len)), l_A.m_UnitMajor)
      Next
      m_LayoutValid = True
      m_LayoutSize = ClientSize
      PlaceScrollBars()
    End Sub

    Private Function HeaderFont() As Font
      Return If(m_Header.m_Style.m_Font, Font)
    End Function

    Private Function AxisThickness(a_Axis As Axis) As Integer
      Dim l_F As Font = AxisFont(a_Axis)
      Dim l_T As Integer = 6 + If(a_Axis.Text <> "", l_F.Height + 4, 0)
      If a_Axis.IsHorizontal Then Return l_T + l_F.Height
      Dim l_W As Single = 0
      If a_Axis.AnnoMethod = AnnotationMethodEnum.ValueLabels Then
        For Each l_V As ValueLabel In a_Axis.ValueLabels
          l_W = Math.Max(l_W, s_Measure.MeasureString(l_V.Text, l_F).Width)
        Next
      Else
        Dim l_Step As Double = Nice((a_Axis.m_Max - a_Axis.m_Min) / 5)
        l_W = Math.Max(s_Measure.MeasureString(FormatTick(a_Axis.m_Min, l_Step / 2), l_F).Width, s_Measure.MeasureString(FormatTick(a_Axis.m_Max, l_Step / 2), l_F).Width)
      End If
      Return l_T + CInt(l_W)
    End Function

    ''' <summary>Derives an automatic Min/Max from the data of the groups on the axis.</summary>
    Private Sub ComputeAuto(a_Axis As Axis)
      If Not (a_Axis.m_AutoMin OrElse a_Axis.m_AutoMax) Then Return
      Dim l_Lo As Double = Double.MaxValue, l_Hi As Double = Double.MinValue
      For l_G As Integer = 0 To 1
        Dim l_Grp As ChartGroup = m_Groups(l_G)
        If a_Axis.m_Kind <> 0 AndAlso a_Axis.m_Kind - 1 <> l_G Then Continue For
        Dim l_Cum As New Dictionary(Of Double, Double)
        For Each l_S As ChartDataSeries In l_Grp.ChartData.SeriesList
          For l_I As Integer = 0 To l_S.Count - 1
            Dim l_X As Double = l_S.X(l_I), l_V As Double
            If a_Axis.m_Kind = 0 Then
              l_V = l_X
            Else
              l_V = l_S.Y(l_I)
              ' In this stub, stacking enters the automatic range only for bar groups. C1Chart
              ' stacks line and area groups as well.
              If l_Grp.m_Stacked AndAlso l_Grp.m_Type = 1 AndAlso Not Double.IsNaN(l_V) Then
                Dim l_Base As Double = 0
                l_Cum.TryGetValue(l_X, l_Base)
                l_V += l_Base : l_Cum(l_X) = l_V
              End If
              If l_Grp.m_Type <> 0 Then l_Lo = Math.Min(l_Lo, 0) : l_Hi = Math.Max(l_Hi, 0)
            End If
            If Double.IsNaN(l_V) OrElse Double.IsInfinity(l_V) Then Continue For
            l_Lo = Math.Min(l_Lo, l_V) : l_Hi = Math.Max(l_Hi, l_V)
          Next
        Next
      Next
      If l_Lo > l_Hi Then Return
      Dim l_Bars As Boolean = a_Axis.m_Kind = 0 AndAlso (m_Groups.Group0.m_Type = 1 OrElse m_Groups.Group1.m_Type = 1)
      If l_Lo = l_Hi OrElse l_Bars Then l_Lo -= 0.5 : l_Hi += 0.5
      Dim l_Step As Double = Nice((l_Hi - l_Lo) / 5)
      If a_Axis.m_AutoMin Then a_Axis.m_Min = If(l_Bars, l_Lo, Math.Floor(l_Lo / l_Step) * l_Step)
      If a_Axis.m_AutoMax Then a_Axis.m_Max = If(l_Bars, l_Hi, Math.Ceiling(l_Hi / l_Step) * l_Step)
    End Sub

    Private Shared Function Nice(a_Value As Double) As Double
      If Not (a_Value > 0) OrElse Double.IsInfinity(a_Value) Then Return 1
      Dim l_E As Double = Math.Pow(10, Math.Floor(Math.Log10(a_Value)))
      Dim l_F As Double = a_Value / l_E
      Return l_E * If(l_F <= 1, 1, If(l_F <= 2, 2, If(l_F <= 5, 5, 10)))
    End Function

    Private Shared Function FormatTick(a_Value As Double, a_Step As Double) As String
      Dim l_Dec As Integer = If(a_Step >= 1, 0, Math.Min(10, CInt(Math.Ceiling(-Math.Log10(a_Step) - 0.000001))))
      Return Math.Round(a_Value, l_Dec).ToString("F" & l_Dec)
    End Function

    ''' <summary>Data value to pixel along the axis (horizontal: X pixel, vertical: Y pixel).</summary>
    Private Function ValToPix(a_Axis As Axis, a_V As Double) As Single
      Dim l_R As Rectangle = m_Area.PlotArea.m_Rect
      Dim l_Span As Double = a_Axis.m_Max - a_Axis.m_Min
      If l_Span <= 0 Then l_Span = 1
      Dim l_F As Double = (a_V - a_Axis.m_Min) / l_Span
      If a_Axis.m_Reversed Then l_F = 1 - l_F
      Dim l_P As Double = If(a_Axis.IsHorizontal, l_R.Left + l_F * l_R.Width, l_R.Bottom - l_F * l_R.Height)
      Return CSng(Math.Max(-1000000.0, Math.Min(1000000.0, l_P)))
    End Function

    Private Function PixToVal(a_Axis As Axis, a_P As Double, a_Min As Double, a_Max As Double) As Double
      Dim l_R As Rectangle = m_Area.PlotArea.m_Rect
      Dim l_F As Double = If(a_Axis.IsHorizontal, (a_P - l_R.Left) / l_R.Width, (l_R.Bottom - a_P) / l_R.Height)
      If a_Axis.m_Reversed Then l_F = 1 - l_F
      Return a_Min + l_F * (a_Max - a_Min)
    End Function

    Friend Function DataToPixel(a_Group As ChartGroup, a_X As Double, a_Y As Double, ByRef a_P As PointF) As Boolean
      If Double.IsNaN(a_X) OrElse Double.IsNaN(a_Y) Then Return False
      EnsureLayout()
      Dim l_Px As Single = ValToPix(m_Area.AxisX, a_X), l_Py As Single = ValToPix(a_Group.YAxis, a_Y)
      a_P = If(m_Area.m_Inverted, New PointF(l_Py, l_Px), New PointF(l_Px, l_Py))
      Return True
    End Function

    Friend Function PixelToData(a_Group As ChartGroup, a_X As Integer, a_Y As Integer, ByRef a_DataX As Double, ByRef a_DataY As Double) As Boolean
      EnsureLayout()
      Dim l_AX As Axis = m_Area.AxisX, l_AY As Axis = a_Group.YAxis
      Dim l_PX As Integer = If(m_Area.m_Inverted, a_Y, a_X), l_PY As Integer = If(m_Area.m_Inverted, a_X, a_Y)
      a_DataX = PixToVal(l_AX, l_PX, l_AX.m_Min, l_AX.m_Max)
      a_DataY = PixToVal(l_AY, l_PY, l_AY.m_Min, l_AY.m_Max)
      Return m_Area.PlotArea.m_Rect.Contains(a_X, a_Y)
    End Function
#End Region

#Region "Painting"
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
      EnsureLayout()
      Dim l_State As String = String.Join(";", m_Area.PlotArea.m_Rect, m_Area.AxisX.m_Min, m_Area.AxisX.m_Max, m_Area.AxisY.m_Min, m_Area.AxisY.m_Max, m_Area.AxisY2.m_Min, m_Area.AxisY2.m_Max, m_Area.AxisX.ScrollBar.Scale, m_Area.AxisX.ScrollBar.Value, m_Area.AxisY.ScrollBar.Scale, m_Area.AxisY.ScrollBar.Value)
      If l_State <> m_LastState Then
        m_LastState = l_State
        RaiseEvent ChartChanged(Me, EventArgs.Empty)
        EnsureLayout()
      End If
      Dim l_G As Graphics = e.Graphics
      l_G.SmoothingMode = SmoothingMode.None
      If m_Header.m_Rect.Width > 0 Then DrawText(l_G, m_Header.Text, HeaderFont, ColorOr(m_Header.m_Style.ForeColor, ForeColor), m_Header.m_Rect)
      If m_Area.Visible Then
        If IsColor(m_Area.Style.BackColor) Then l_G.FillRectangle(New SolidBrush(m_Area.Style.BackColor), m_Area.m_Rect)
        RaiseEvent PaintPlotArea(Me, e)
        EnsureLayout()
        Dim l_P As Rectangle = m_Area.PlotArea.m_Rect
        If IsColor(m_Area.PlotArea.m_Style.BackColor) Then l_G.FillRectangle(New SolidBrush(m_Area.PlotArea.m_Style.BackColor), l_P)
        For Each l_A As Axis In Axes()
          If AxisShown(l_A) Then DrawAxis(l_G, l_A)
        Next
        l_G.SetClip(l_P)
        DrawZones(l_G)
        m_BarHits.Clear()
        For l_I As Integer = 0 To 1
          If m_Groups(l_I).Visible Then DrawGroup(l_G, m_Groups(l_I))
        Next
        l_G.ResetClip()
        l_G.DrawRectangle(SystemPens.ControlDark, l_P.X, l_P.Y, l_P.Width, l_P.Height)
        DrawLabels(l_G)
        If m_Mode = 2 AndAlso m_ZoomRect.Width > 0 Then
          Using l_Pen As New Pen(Color.Gray) With {.DashStyle = DashStyle.Dash}
            l_G.DrawRectangle(l_Pen, m_ZoomRect)
          End Using
        End If
      End If
      If m_BorderStyle <> BorderStyle.None OrElse m_Style.Border.BorderStyle = BorderStyleEnum.Solid Then
        l_G.DrawRectangle(SystemPens.ControlDark, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
      End If
      MyBase.OnPaint(e)
    End Sub

    Private Shared Function IsColor(a_C As Color) As Boolean
      Return Not a_C.IsEmpty AndAlso a_C.A > 0
    End Function

    Private Shared Function ColorOr(a_C As Color, a_Default As Color) As Color
      Return If(a_C.IsEmpty, a_Default, a_C)
    End Function

    Private Shared Sub DrawText(a_G As Graphics, a_Text As String, a_Font As Font, a_Color As Color, a_R As RectangleF)
      Using l_B As New SolidBrush(a_Color), l_F As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
        a_G.DrawString(a_Text, a_Font, l_B, a_R, l_F)
      End Using
    End Sub

    Private Sub DrawAxis(a_G As Graphics, a_Axis As Axis)
      Dim l_P As Rectangle = m_Area.PlotArea.m_Rect
      Dim l_Font As Font = AxisFont(a_Axis)
      Dim l_Color As Color = ColorOr(a_Axis.m_Style.ForeColor, ForeColor)
      Dim l_S As Integer = Side(a_Axis)
      Dim l_Edge As Integer = {l_P.Bottom, l_P.Left, l_P.Right, l_P.Top}(l_S)
      Dim l_Out As Integer = If(l_S = 0 OrElse l_S = 2, 1, -1)
      Dim l_Ticks As New List(Of KeyValuePair(Of Double, String))
      Dim l_Grid As New List(Of Double)
      If a_Axis.AnnoMethod = AnnotationMethodEnum.ValueLabels Then
        For Each l_V As ValueLabel In a_Axis.ValueLabels
          l_Ticks.Add(New KeyValuePair(Of Double, String)(l_V.NumericValue, l_V.Text))
          If l_V.GridLine Then l_Grid.Add(l_V.NumericValue)
        Next
      Else
        Dim l_Step As Double = a_Axis.m_Step
        Dim l_V As Double = Math.Ceiling(a_Axis.m_Min / l_Step - 0.000001) * l_Step
        Do While l_V <= a_Axis.m_Max + l_Step * 0.000001 AndAlso l_Ticks.Count < 500
          l_Ticks.Add(New KeyValuePair(Of Double, String)(l_V, FormatTick(l_V, l_Step)))
          If a_Axis.m_Grid Then l_Grid.Add(l_V)
          l_V += l_Step
        Loop
      End If
      Dim l_Lo As Double = Math.Min(a_Axis.m_Min, a_Axis.m_Max), l_Hi As Double = Math.Max(a_Axis.m_Min, a_Axis.m_Max)
      Using l_GridPen As New Pen(Color.LightGray) With {.DashStyle = DashStyle.Dot}, l_Pen As New Pen(l_Color), l_Brush As New SolidBrush(l_Color)
        If a_Axis.IsHorizontal Then a_G.DrawLine(l_Pen, l_P.Left, l_Edge, l_P.Right, l_Edge) Else a_G.DrawLine(l_Pen, l_Edge, l_P.Top, l_Edge, l_P.Bottom)
        For Each l_V As Double In l_Grid
          If l_V < l_Lo OrElse l_V > l_Hi Then Continue For
          Dim l_Px As Single = ValToPix(a_Axis, l_V)
          If a_Axis.IsHorizontal Then a_G.DrawLine(l_GridPen, l_Px, l_P.Top, l_Px, l_P.Bottom) Else a_G.DrawLine(l_GridPen, l_P.Left, l_Px, l_P.Right, l_Px)
        Next
        For Each l_T As KeyValuePair(Of Double, String) In l_Ticks
          If l_T.Key < l_Lo - (l_Hi - l_Lo) * 0.000001 OrElse l_T.Key > l_Hi + (l_Hi - l_Lo) * 0.000001 Then Continue For
          Dim l_Px As Single = ValToPix(a_Axis, l_T.Key)
          Dim l_Sz As SizeF = a_G.MeasureString(l_T.Value, l_Font)
          If a_Axis.IsHorizontal Then
            a_G.DrawLine(l_Pen, l_Px, l_Edge, l_Px, l_Edge + 4 * l_Out)
            a_G.DrawString(l_T.Value, l_Font, l_Brush, l_Px - l_Sz.Width / 2, If(l_Out > 0, l_Edge + 5, l_Edge - 5 - l_Sz.Height))
          Else
            a_G.DrawLine(l_Pen, l_Edge, l_Px, l_Edge + 4 * l_Out, l_Px)
            a_G.DrawString(l_T.Value, l_Font, l_Brush, If(l_Out > 0, l_Edge + 5, l_Edge - 5 - l_Sz.Width), l_Px - l_Sz.Height / 2)
          End If
        Next
        If a_Axis.Text <> "" Then
          Dim l_Th As Integer = AxisThickness(a_Axis)
          Dim l_Sz As SizeF = a_G.MeasureString(a_Axis.Text, l_Font)
          Dim l_State As GraphicsState = a_G.Save()
          If a_Axis.IsHorizontal Then
            a_G.DrawString(a_Axis.Text, l_Font, l_Brush, (l_P.Left + l_P.Right - l_Sz.Width) / 2, If(l_Out > 0, l_Edge + l_Th - l_Sz.Height, l_Edge - l_Th))
          Else
            a_G.TranslateTransform(If(l_Out > 0, l_Edge + l_Th, l_Edge - l_Th), (l_P.Top + l_P.Bottom) / 2.0F)
            a_G.RotateTransform(If(l_Out > 0, 90, 270))
            a_G.DrawString(a_Axis.Text, l_Font, l_Brush, -l_Sz.Width / 2, If(l_Out > 0, 0, 0))
          End If
          a_G.Restore(l_State)
        End If
      End Using
    End Sub

    Private Sub DrawZones(a_G As Graphics)
      For Each l_Z As AlarmZone In m_Area.PlotArea.AlarmZones.m_List
        If Not l_Z.Visible Then Continue For
        Dim l_A, l_B As PointF
        If Not DataToPixel(m_Groups.Group0, l_Z.NearExtent, l_Z.LowerExtent, l_A) OrElse Not DataToPixel(m_Groups.Group0, l_Z.FarExtent, l_Z.UpperExtent, l_B) Then Continue For
        Dim l_R As RectangleF = RectangleF.FromLTRB(Math.Min(l_A.X, l_B.X), Math.Min(l_A.Y, l_B.Y), Math.Max(l_A.X, l_B.X), Math.Max(l_A.Y, l_B.Y))
        If IsColor(l_Z.BackColor) Then a_G.FillRectangle(New SolidBrush(l_Z.BackColor), l_R)
        If l_Z.PatternVisible Then
          Using l_H As New HatchBrush(l_Z.PatternStyle, l_Z.ForeColor, Color.Transparent)
            a_G.FillRectangle(l_H, l_R)
          End Using
        ElseIf IsColor(l_Z.ForeColor) Then
          Using l_Pen As New Pen(l_Z.ForeColor)
            a_G.DrawRectangle(l_Pen, l_R.X, l_R.Y, l_R.Width, l_R.Height)
          End Using
        End If
      Next
    End Sub

    Private Sub DrawGroup(a_G As Graphics, a_Grp As ChartGroup)
      Dim l_Series As New List(Of ChartDataSeries)
      For Each l_S As ChartDataSeries In a_Grp.ChartData.SeriesList
        l_Series.Add(l_S)
        ' raised for each series about to be drawn, the series as sender
        If l_S.Display <> SeriesDisplayEnum.Hide AndAlso l_S.Count > 0 Then RaiseEvent DrawDataSeries(l_S, New DrawDataSeriesEventArgs)
      Next
      ' Only bars are stacked when drawn here. A line or area group with Stacked set is drawn
      ' unstacked.
      If a_Grp.m_Type = 1 Then DrawBars(a_G, a_Grp, l_Series) : Return
      For Each l_S As ChartDataSeries In l_Series
        If l_S.Display = SeriesDisplayEnum.Hide Then Continue For
        Dim l_Runs As New List(Of List(Of PointF)) From {New List(Of PointF)}
        Dim l_P As PointF
        For l_I As Integer = 0 To l_S.Count - 1
          If DataToPixel(a_Grp, l_S.X(l_I), l_S.Y(l_I), l_P) Then
            l_Runs(l_Runs.Count - 1).Add(l_P)
          ElseIf l_Runs(l_Runs.Count - 1).Count > 0 Then
            l_Runs.Add(New List(Of PointF))
          End If
        Next
        Dim l_Fill As Color = ColorOr(l_S.FillStyle.Color1, l_S.LineStyle.Color)
        Using l_Pen As New Pen(l_S.LineStyle.Color, Math.Max(1, l_S.LineStyle.Thickness))
          l_Pen.DashStyle = {DashStyle.Solid, DashStyle.Dash, DashStyle.DashDot, DashStyle.DashDotDot, DashStyle.Dot}(l_S.LineStyle.Pattern)
          For Each l_Run As List(Of PointF) In l_Runs
            If l_Run.Count = 0 Then Continue For
            If a_Grp.m_Type = 2 Then
              Dim l_B0, l_B1 As PointF
              Dim l_First As Integer = l_S.Count, l_Poly As New List(Of PointF)(l_Run)
              Dim l_XA As Double = PixToVal(m_Area.AxisX, If(m_Area.m_Inverted, l_Run(0).Y, l_Run(0).X), m_Area.AxisX.m_Min, m_Area.AxisX.m_Max)
              Dim l_XB As Double = PixToVal(m_Area.AxisX, If(m_Area.m_Inverted, l_Run(l_Run.Count - 1).Y, l_Run(l_Run.Count - 1).X), m_Area.AxisX.m_Min, m_Area.AxisX.m_Max)
              DataToPixel(a_Grp, l_XB, 0, l_B1) : DataToPixel(a_Grp, l_XA, 0, l_B0)
              l_Poly.Add(l_B1) : l_Poly.Add(l_B0)
              ' In this stub every hatch other than BackwardDiagonal is drawn as LightHorizontal.
              ' C1Chart draws the hatch that was chosen.
              Using l_Br As Brush = If(l_S.FillStyle.HatchStyle = HatchStyleEnum.None, New SolidBrush(l_Fill), CType(New HatchBrush(If(l_S.FillStyle.HatchStyle = HatchStyleEnum.BackwardDiagonal, HatchStyle.BackwardDiagonal, HatchStyle.LightHorizontal), ColorOr(l_S.FillStyle.Color2, Color.Black), l_Fill), Brush))
                a_G.FillPolygon(l_Br, l_Poly.ToArray())
              End Using
              If a_Grp.ShowOutline AndAlso l_Run.Count > 1 Then a_G.DrawLines(l_Pen, l_Run.ToArray())
            Else
              If l_Run.Count > 1 Then a_G.DrawLines(l_Pen, l_Run.ToArray())
              For Each l_Pt As PointF In l_Run
                DrawSymbol(a_G, l_S.SymbolStyle, l_Pt)
              Next
            End If
          Next
        End Using
      Next
    End Sub

    Private Sub DrawBars(a_G As Graphics, a_Grp As ChartGroup, a_Series As List(Of ChartDataSeries))
      Dim l_Xs As New SortedSet(Of Double)
      For Each l_S As ChartDataSeries In a_Series
        For l_I As Integer = 0 To l_S.Count - 1
          If Not Double.IsNaN(l_S.X(l_I)) Then l_Xs.Add(l_S.X(l_I))
        Next
      Next
      Dim l_Gap As Double = Double.MaxValue, l_Prev As Double = Double.NaN
      For Each l_X As Double In l_Xs
        If Not Double.IsNaN(l_Prev) Then l_Gap = Math.Min(l_Gap, l_X - l_Prev)
        l_Prev = l_X
      Next
      If l_Gap = Double.MaxValue Then l_Gap = 1
      Dim l_W As Single = CSng(Math.Max(1, Math.Abs(ValToPix(m_Area.AxisX, l_Gap) - ValToPix(m_Area.AxisX, 0)) * a_Grp.m_ClusterWidth))
      Dim l_Cum As New Dictionary(Of Double, Double)
      For l_SI As Integer = 0 To a_Series.Count - 1
        Dim l_S As ChartDataSeries = a_Series(l_SI)
        ' Bars are always filled with a solid brush in this stub, with no hatch. C1Chart also
        ' applies the series' fill hatch to bars.
        Using l_Br As New SolidBrush(ColorOr(l_S.FillStyle.Color1, l_S.LineStyle.Color))
          For l_I As Integer = 0 To l_S.Count - 1
            Dim l_X As Double = l_S.X(l_I), l_Y As Double = l_S.Y(l_I), l_Base As Double = 0
            If Double.IsNaN(l_X) OrElse Double.IsNaN(l_Y) Then Continue For
            If a_Grp.m_Stacked Then l_Cum.TryGetValue(l_X, l_Base) : l_Cum(l_X) = l_Base + l_Y
            If l_S.Display = SeriesDisplayEnum.Hide Then Continue For
            Dim l_A, l_B As PointF
            DataToPixel(a_Grp, l_X, l_Base, l_A) : DataToPixel(a_Grp, l_X, l_Base + l_Y, l_B)
            Dim l_R As RectangleF
            If m_Area.m_Inverted Then
              l_R = RectangleF.FromLTRB(Math.Min(l_A.X, l_B.X), l_A.Y - l_W / 2, Math.Max(l_A.X, l_B.X), l_A.Y + l_W / 2)
            Else
              l_R = RectangleF.FromLTRB(l_A.X - l_W / 2, Math.Min(l_A.Y, l_B.Y), l_A.X + l_W / 2, Math.Max(l_A.Y, l_B.Y))
            End If
            a_G.FillRectangle(l_Br, l_R)
            If a_Grp.ShowOutline Then a_G.DrawRectangle(Pens.Black, l_R.X, l_R.Y, l_R.Width, l_R.Height)
            m_BarHits.Add(New KeyValuePair(Of RectangleF, Object())(l_R, {l_S, l_I}))
          Next
        End Using
      Next
    End Sub

    Private Shared Sub DrawSymbol(a_G As Graphics, a_St As SymbolStyle, a_P As PointF)
      If a_St.Shape = SymbolShapeEnum.None Then Return
      Dim l_H As Single = Math.Max(2, a_St.Size) / 2.0F
      Dim l_R As New RectangleF(a_P.X - l_H, a_P.Y - l_H, l_H * 2, l_H * 2)
      Using l_B As New SolidBrush(a_St.Color), l_Pen As New Pen(ColorOr(a_St.OutlineColor, a_St.Color))
        ' Shapes with no case here draw nothing in this stub. C1Chart draws every symbol shape,
        ' Diamond among them.
        Select Case a_St.Shape
          Case SymbolShapeEnum.Box : a_G.FillRectangle(l_B, l_R) : a_G.DrawRectangle(l_Pen, l_R.X, l_R.Y, l_R.Width, l_R.Height)
          Case SymbolShapeEnum.Dot, SymbolShapeEnum.Circle : a_G.FillEllipse(l_B, l_R) : a_G.DrawEllipse(l_Pen, l_R)
          Case SymbolShapeEnum.Tri : a_G.FillPolygon(l_B, {New PointF(a_P.X, l_R.Top), New PointF(l_R.Right, l_R.Bottom), New PointF(l_R.Left, l_R.Bottom)})
          Case SymbolShapeEnum.HorizontalLine : a_G.DrawLine(l_Pen, l_R.Left, a_P.Y, l_R.Right, a_P.Y)
          Case SymbolShapeEnum.Cross, SymbolShapeEnum.Star
            a_G.DrawLine(l_Pen, l_R.Left, a_P.Y, l_R.Right, a_P.Y) : a_G.DrawLine(l_Pen, a_P.X, l_R.Top, a_P.X, l_R.Bottom)
            If a_St.Shape = SymbolShapeEnum.Star Then a_G.DrawLine(l_Pen, l_R.Left, l_R.Top, l_R.Right, l_R.Bottom) : a_G.DrawLine(l_Pen, l_R.Left, l_R.Bottom, l_R.Right, l_R.Top)
          Case SymbolShapeEnum.DiagCross : a_G.DrawLine(l_Pen, l_R.Left, l_R.Top, l_R.Right, l_R.Bottom) : a_G.DrawLine(l_Pen, l_R.Left, l_R.Bottom, l_R.Right, l_R.Top)
        End Select
      End Using
    End Sub

    Private Sub DrawLabels(a_G As Graphics)
      For Each l_L As Label In m_Labels.LabelsCollection.m_List
        l_L.m_Rect = Rectangle.Empty
        If Not l_L.Visible Then Continue For
        Dim l_D As AttachMethodData = l_L.AttachMethodData
        Dim l_A As PointF
        If l_L.AttachMethod = AttachMethodEnum.Coordinate Then
          l_A = New PointF(CSng(l_D.X), CSng(l_D.Y))
        Else
          ' In this stub, every attach method other than Coordinate places the label by group,
          ' series and point index. In C1Chart, a label attached by DataCoordinate is placed at
          ' its X and Y data values.
          If l_D.GroupIndex < 0 OrElse l_D.GroupIndex > 1 Then Continue For
          Dim l_List As ChartDataSeriesCollection = m_Groups(l_D.GroupIndex).ChartData.SeriesList
          If l_D.SeriesIndex < 0 OrElse l_D.SeriesIndex >= l_List.Count Then Continue For
          Dim l_S As ChartDataSeries = l_List(l_D.SeriesIndex)
          If l_D.PointIndex < 0 OrElse l_D.PointIndex >= l_S.Count Then Continue For
          Dim l_Y As Double = If(l_L.AttachMethod = AttachMethodEnum.DataIndexY, l_D.Y, l_S.Y(l_D.PointIndex))
          If Not DataToPixel(m_Groups(l_D.GroupIndex), l_S.X(l_D.PointIndex), l_Y, l_A) Then Continue For
          ' a point moved off the plot area (a hidden series) takes its label with it
          If l_L.AttachMethod = AttachMethodEnum.DataIndex AndAlso Not Rectangle.Inflate(m_Area.PlotArea.m_Rect, 1, 1).Contains(Point.Round(l_A)) Then Continue For
        End If
        Dim l_Font As Font = If(l_L.Style.m_Font, Font)
        Dim l_Sz As SizeF = a_G.MeasureString(If(l_L.Text = "", " ", l_L.Text), l_Font)
        Dim l_W As Single = l_Sz.Width + 4, l_H As Single = l_Sz.Height + 2, l_O As Single = l_L.Offset
        Dim l_Dx() As Single = {-l_W / 2, -l_W / 2, l_O, -l_O - l_W, l_O, -l_O - l_W, l_O, -l_O - l_W}
        Dim l_Dy() As Single = {-l_O - l_H, l_O, -l_H / 2, -l_H / 2, -l_O - l_H, -l_O - l_H, l_O, l_O}
        Dim l_C As Integer = CInt(l_L.Compass)
        Dim l_R As New RectangleF(l_A.X + l_Dx(l_C), l_A.Y + l_Dy(l_C), l_W, l_H)
        l_L.m_Rect = Rectangle.Round(l_R)
        Dim l_Fore As Color = ColorOr(l_L.Style.ForeColor, ForeColor)
        If l_L.Connected Then
          Using l_Pen As New Pen(l_Fore)
            a_G.DrawLine(l_Pen, l_A, New PointF(Math.Max(l_R.Left, Math.Min(l_R.Right, l_A.X)), Math.Max(l_R.Top, Math.Min(l_R.Bottom, l_A.Y))))
          End Using
        End If
        If IsColor(l_L.Style.BackColor) Then a_G.FillRectangle(New SolidBrush(l_L.Style.BackColor), l_R)
        ' Only Solid and Ridge borders are drawn around labels here; any other border style draws
        ' none. C1Chart draws its other border styles too.
        Select Case l_L.Style.Border.BorderStyle
          Case BorderStyleEnum.Solid : a_G.DrawRectangle(Pens.Black, l_R.X, l_R.Y, l_R.Width, l_R.Height)
          Case BorderStyleEnum.Ridge : ControlPaint.DrawBorder3D(a_G, l_L.m_Rect, Border3DStyle.Etched)
        End Select
        DrawText(a_G, l_L.Text, l_Font, l_Fore, l_R)
      Next
    End Sub
#End Region

#Region "Scroll bars"
    Private Sub PlaceScrollBars()
      Dim l_P As Rectangle = m_Area.PlotArea.m_Rect, l_R As Rectangle = m_Area.m_Rect
      For Each l_A As Axis In Axes()
        Dim l_SB As AxisScrollBar = l_A.ScrollBar
        If Not l_SB.Visible Then
          If l_A.m_Bar IsNot Nothing Then l_A.m_Bar.Visible = False
          Continue For
        End If
        If l_A.m_Bar Is Nothing OrElse (TypeOf l_A.m_Bar Is HScrollBar) <> l_A.IsHorizontal Then
          If l_A.m_Bar IsNot Nothing Then Controls.Remove(l_A.m_Bar)
          l_A.m_Bar = If(l_A.IsHorizontal, CType(New HScrollBar, ScrollBar), New VScrollBar)
          l_A.m_Bar.ContextMenu = l_SB.ScaleMenu
          l_A.m_Bar.Tag = l_A
          AddHandler l_A.m_Bar.Scroll, AddressOf Bar_Scroll
          Controls.Add(l_A.m_Bar)
        End If
        Dim l_M As Margins = m_Area.Margins
        Select Case Side(l_A)
          Case 0 : l_A.m_Bar.Bounds = New Rectangle(l_P.Left, l_R.Bottom - l_M.Bottom - 15, l_P.Width, 15)
          Case 1 : l_A.m_Bar.Bounds = New Rectangle(l_R.Left + l_M.Left, l_P.Top, 15, l_P.Height)
          Case 2 : l_A.m_Bar.Bounds = New Rectangle(l_R.Right - l_M.Right - 15, l_P.Top, 15, l_P.Height)
          Case 3 : l_A.m_Bar.Bounds = New Rectangle(l_P.Left, l_R.Top + l_M.Top, l_P.Width, 15)
        End Select
        m_UpdatingBars = True
        Dim l_Large As Integer = If(l_SB.Scale >= 1, BAR_UNITS, Math.Max(1, CInt(BAR_UNITS * l_SB.Scale / (1 - l_SB.Scale))))
        l_A.m_Bar.Minimum = 0
        l_A.m_Bar.Maximum = BAR_UNITS + l_Large - 1
        l_A.m_Bar.LargeChange = l_Large
        l_A.m_Bar.SmallChange = Math.Max(1, CInt(l_SB.Step * BAR_UNITS))
        l_A.m_Bar.Value = CInt(If(BarFlipped(l_A), 1 - l_SB.Value, l_SB.Value) * BAR_UNITS)
        l_A.m_Bar.Enabled = l_SB.Scale < 1
        l_A.m_Bar.Visible = True
        m_UpdatingBars = False
      Next
    End Sub

    Private Shared Function BarFlipped(a_Axis As Axis) As Boolean
      Return a_Axis.m_Reversed Xor Not a_Axis.IsHorizontal
    End Function

    Private Sub Bar_Scroll(a_Sender As Object, a_E As ScrollEventArgs)
      If m_UpdatingBars Then Return
      Dim l_A As Axis = DirectCast(DirectCast(a_Sender, ScrollBar).Tag, Axis)
      Dim l_V As Double = Math.Max(0, Math.Min(BAR_UNITS, a_E.NewValue)) / BAR_UNITS
      l_A.ScrollBar.Value = If(BarFlipped(l_A), 1 - l_V, l_V)
    End Sub
#End Region

#Region "Mouse: tooltips, pan and zoom"
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
      MyBase.OnMouseDown(e)
      EnsureLayout()
      m_Mode = 0
      If Not m_Interaction.Enabled OrElse Not m_Area.PlotArea.m_Rect.Contains(e.Location) Then Return
      Dim l_Modes() As String = {m_Interaction.TranslationData, m_Interaction.ZoomData, m_Interaction.ScaleData}
      For Each l_I As Integer In {2, 0, 1}
        Dim l_Parts() As String = If(l_Modes(l_I), "").Split(";"c)
        If l_Parts.Length < 3 OrElse l_Parts(2) <> e.Button.ToString() Then Continue For
        If l_Parts(1) <> If(ModifierKeys = Keys.None, "None", ModifierKeys.ToString()) Then Continue For
        m_Mode = {1, 2, 3}(l_I) : m_Mask = l_Parts(0) : m_Start = e.Location
        Dim l_Ax() As Axis = Axes()
        For l_K As Integer = 0 To 2
          m_StartRange(2 * l_K) = l_Ax(l_K).m_Min : m_StartRange(2 * l_K + 1) = l_Ax(l_K).m_Max
        Next
        Exit For
      Next
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
      MyBase.OnMouseMove(e)
      Select Case m_Mode
        Case 1, 3 : ApplyTransform(e.Location)
        Case 2
          m_ZoomRect = Rectangle.FromLTRB(Math.Min(m_Start.X, e.X), Math.Min(m_Start.Y, e.Y), Math.Max(m_Start.X, e.X), Math.Max(m_Start.Y, e.Y))
          Invalidate()
        Case Else : UpdateToolTip(e.Location)
      End Select
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
      MyBase.OnMouseUp(e)
      If m_Mode = 2 AndAlso m_ZoomRect.Width > 3 AndAlso m_ZoomRect.Height > 3 Then ApplyTransform(e.Location)
      m_Mode = 0 : m_ZoomRect = Rectangle.Empty
      Invalidate()
    End Sub

    ''' <summary>Proposes the new visible ranges of the drag, raises Transform and applies them unless cancelled.</summary>
    Private Sub ApplyTransform(a_Pt As Point)
      Dim l_Ax() As Axis = Axes()
      Dim l_New(5) As Double
      Dim l_P As Rectangle = m_Area.PlotArea.m_Rect
      For l_K As Integer = 0 To 2
        Dim l_A As Axis = l_Ax(l_K), l_Lo As Double = m_StartRange(2 * l_K), l_Hi As Double = m_StartRange(2 * l_K + 1)
        l_New(2 * l_K) = l_Lo : l_New(2 * l_K + 1) = l_Hi
        Dim l_On As Boolean = m_Mask = "AxesAll" OrElse (m_Mask = "AxesXY" AndAlso l_K < 2) OrElse m_Mask = {"AxisX", "AxisY", "AxisY2"}(l_K)
        If Not l_On Then Continue For
        Dim l_H As Boolean = l_A.IsHorizontal
        Dim l_D As Integer = If(l_H, a_Pt.X - m_Start.X, a_Pt.Y - m_Start.Y)
        Dim l_E0 As Double = If(l_H, l_P.Left, l_P.Bottom), l_E1 As Double = If(l_H, l_P.Right, l_P.Top)
        Select Case m_Mode
          Case 1 : l_E0 -= l_D : l_E1 -= l_D
          Case 2 : l_E0 = If(l_H, m_ZoomRect.Left, m_ZoomRect.Bottom) : l_E1 = If(l_H, m_ZoomRect.Right, m_ZoomRect.Top)
          Case 3
            Dim l_F As Double = Math.Exp((a_Pt.Y - m_Start.Y) / 100.0), l_C As Double = (l_E0 + l_E1) / 2
            l_E0 = l_C + (l_E0 - l_C) * l_F : l_E1 = l_C + (l_E1 - l_C) * l_F
        End Select
        Dim l_V0 As Double = PixToVal(l_A, l_E0, l_Lo, l_Hi), l_V1 As Double = PixToVal(l_A, l_E1, l_Lo, l_Hi)
        l_New(2 * l_K) = Math.Min(l_V0, l_V1) : l_New(2 * l_K + 1) = Math.Max(l_V0, l_V1)
      Next
      Dim l_E As New TransformEventArgs(l_New(0), l_New(1), l_New(2), l_New(3))
      RaiseEvent Transform(Me, l_E)
      If l_E.Cancel Then Return
      For l_K As Integer = 0 To 2
        If l_New(2 * l_K) = m_StartRange(2 * l_K) AndAlso l_New(2 * l_K + 1) = m_StartRange(2 * l_K + 1) Then Continue For
        l_Ax(l_K).m_AutoMin = False : l_Ax(l_K).m_AutoMax = False
        l_Ax(l_K).SetRange(l_New(2 * l_K), l_New(2 * l_K + 1))
      Next
    End Sub

    Private Sub UpdateToolTip(a_Pt As Point)
      If Not m_ToolTip.Enabled Then Return
      EnsureLayout()
      Dim l_Text As String = ""
      Dim l_Done As Boolean = False
      For Each l_L As Label In m_Labels.LabelsCollection.m_List
        If l_L.TooltipText <> "" AndAlso l_L.m_Rect.Contains(a_Pt) Then l_Text = l_L.TooltipText : l_Done = True
      Next
      If Not l_Done AndAlso m_Header.m_Rect.Contains(a_Pt) Then
        l_Text = RaiseTip(m_Header, -1) : l_Done = True
      End If
      If Not l_Done AndAlso m_Area.PlotArea.m_Rect.Contains(a_Pt) Then
        For l_I As Integer = m_BarHits.Count - 1 To 0 Step -1
          If m_BarHits(l_I).Key.Contains(a_Pt) Then l_Text = RaiseTip(m_BarHits(l_I).Value(0), CInt(m_BarHits(l_I).Value(1))) : l_Done = True : Exit For
        Next
        For l_G As Integer = 0 To 1
          If l_Done OrElse m_Groups(l_G).m_Type = 1 OrElse Not m_Groups(l_G).Visible Then Continue For
          Dim l_S, l_P, l_D As Integer
          If m_Groups(l_G).CoordToDataIndex(a_Pt.X, a_Pt.Y, CoordinateFocusEnum.XandYCoord, l_S, l_P, l_D) AndAlso l_D <= 6 Then
            l_Text = RaiseTip(m_Groups(l_G).ChartData.SeriesList(l_S), l_P) : l_Done = True
          End If
        Next
      End If
      If l_Text = m_TipText Then Return
      m_TipText = l_Text
      If m_Tip Is Nothing Then m_Tip = New ToolTip
      m_Tip.InitialDelay = m_ToolTip.InitialDelay : m_Tip.ReshowDelay = m_ToolTip.ReshowDelay : m_Tip.AutoPopDelay = m_ToolTip.AutoPopDelay
      m_Tip.SetToolTip(Me, l_Text)
    End Sub

    Private Function RaiseTip(a_Sender As Object, a_Point As Integer) As String
      Dim l_E As New ShowTooltipEventArgs(a_Point, "")
      RaiseEvent ShowTooltip(a_Sender, l_E)
      Return If(l_E.TooltipText, "")
    End Function
#End Region

#Region "PropBag"
    Private Shared Function Attr(a_E As XmlElement, a_Name As String, a_Default As String) As String
      If a_E Is Nothing OrElse Not a_E.HasAttribute(a_Name) Then Return a_Default
      Return a_E.GetAttribute(a_Name)
    End Function

    Private Shared Function Num(a_Text As String, a_Default As Double) As Double
      Dim l_V As Double
      Return If(Double.TryParse(a_Text, NumberStyles.Float, CultureInfo.InvariantCulture, l_V), l_V, a_Default)
    End Function

    Private Shared Function Col(a_Text As String) As Color
      Try
        Return CType(New ColorConverter().ConvertFromInvariantString(a_Text), Color)
      Catch
        Return Color.Empty
      End Try
    End Function

    Private Shared Function EnumOf(Of T)(a_Text As String, a_Default As T) As T
      Try
        Return CType([Enum].Parse(GetType(T), a_Text, True), T)
      Catch
        Return a_Default
      End Try
    End Function

    ''' <summary>Applies a named style (with its parents) to a style object.</summary>
    Private Sub ApplyStyle(a_Style As Style, a_Name As String)
      Dim l_Chain As New List(Of String)
      Dim l_Name As String = a_Name
      Do While l_Name <> "" AndAlso m_Styles.ContainsKey(l_Name) AndAlso l_Chain.Count < 20
        l_Chain.Insert(0, m_Styles(l_Name)(1))
        l_Name = m_Styles(l_Name)(0)
      Loop
      For Each l_Data As String In l_Chain
        For Each l_Item As String In l_Data.Split(";"c)
          Dim l_I As Integer = l_Item.IndexOf("="c)
          If l_I < 0 Then Continue For
          Dim l_V As String = l_Item.Substring(l_I + 1)
          Select Case l_Item.Substring(0, l_I)
            Case "BackColor" : a_Style.BackColor = Col(l_V)
            Case "ForeColor" : a_Style.ForeColor = Col(l_V)
            Case "Border" : a_Style.Border.BorderStyle = EnumOf(l_V.Split(","c)(0), BorderStyleEnum.None)
            Case "Font"
              Try
                a_Style.m_Font = CType(New FontConverter().ConvertFromInvariantString(l_V), Font)
              Catch
              End Try
          End Select
        Next
      Next
    End Sub

    Private Sub LoadPropBag(a_Xml As String)
      If a_Xml = "" Then Return
      Dim l_Doc As New XmlDocument
      Try
        l_Doc.LoadXml(a_Xml)
      Catch
        Return
      End Try
      Dim l_Root As XmlElement = l_Doc.DocumentElement
      m_Styles.Clear()
      For Each l_N As XmlElement In l_Root.SelectNodes("StyleCollection/NamedStyle")
        m_Styles(l_N.GetAttribute("Name")) = {l_N.GetAttribute("ParentName"), l_N.GetAttribute("StyleData")}
      Next
      ApplyStyle(m_Area.Style, "Area") : ApplyStyle(m_Area.PlotArea.m_Style, "PlotArea") : ApplyStyle(m_Header.m_Style, "Header")
      Dim l_GI As Integer = 0
      For Each l_GN As XmlElement In l_Root.SelectNodes("ChartGroupsCollection/ChartGroup")
        If l_GI > 1 Then Exit For
        Dim l_G As ChartGroup = m_Groups(l_GI)
        ' Only XYPlot, Bar and Area are known here; any other chart type falls back to XYPlot.
        ' C1Chart draws further types such as Pie, Polar and HiLo.
        l_G.m_Type = Array.IndexOf({"XYPlot", "Bar", "Area"}, Attr(l_GN, "ChartType", "XYPlot"))
        If l_G.m_Type < 0 Then l_G.m_Type = 0
        l_G.m_Stacked = Attr(l_GN, "Stacked", "") = "True"
        l_G.ShowOutline = Attr(l_GN, "ShowOutline", "True") <> "False"
        l_G.Visible = Attr(l_GN, "Visible", "True") <> "False"
        Dim l_Bar As String = Attr(l_GN, "Bar", "")
        If l_Bar.StartsWith("ClusterWidth=") Then l_G.m_ClusterWidth = Num(l_Bar.Substring(13), 80) / 100
        l_G.ChartData.SeriesList.Clear()
        For Each l_SN As XmlElement In l_GN.SelectNodes("DataSerializer/DataSeriesCollection/DataSeriesSerializer")
          Dim l_S As ChartDataSeries = l_G.ChartData.SeriesList.AddNewSeries()
          Dim l_LS As XmlElement = l_SN("LineStyle"), l_SS As XmlElement = l_SN("SymbolStyle")
          If l_LS IsNot Nothing AndAlso l_LS.HasAttribute("Color") Then l_S.LineStyle.Color = Col(l_LS.GetAttribute("Color"))
          l_S.LineStyle.Thickness = CInt(Num(Attr(l_LS, "Thickness", "1"), 1))
          l_S.LineStyle.Pattern = EnumOf(Attr(l_LS, "Pattern", "Solid"), LinePatternEnum.Solid)
          If l_SS IsNot Nothing AndAlso l_SS.HasAttribute("Color") Then l_S.SymbolStyle.Color = Col(l_SS.GetAttribute("Color"))
          l_S.SymbolStyle.OutlineColor = Col(Attr(l_SS, "OutlineColor", ""))
          l_S.SymbolStyle.Shape = EnumOf(Attr(l_SS, "Shape", "Box"), SymbolShapeEnum.Box)
          l_S.SymbolStyle.Size = CInt(Num(Attr(l_SS, "Size", "5"), 5))
          If l_SN("SeriesLabel") IsNot Nothing Then l_S.Label = l_SN("SeriesLabel").InnerText
          For Each l_Coord As String In {"X", "Y"}
            If l_SN(l_Coord) Is Nothing Then Continue For
            Dim l_Arr As ChartDataArray = If(l_Coord = "X", l_S.X, l_S.Y)
            For Each l_T As String In l_SN(l_Coord).InnerText.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
              l_Arr.Add(Num(l_T, Double.NaN))
            Next
          Next
        Next
        l_GI += 1
      Next
      Dim l_H As XmlElement = l_Root("Header")
      m_Header.Visible = Attr(l_H, "Visible", "True") <> "False"
      If l_H IsNot Nothing AndAlso l_H("Text") IsNot Nothing Then m_Header.Text = l_H("Text").InnerText
      Dim l_CA As XmlElement = l_Root("ChartArea")
      m_Area.m_Inverted = Attr(l_CA, "Inverted", "") = "True"
      If l_CA IsNot Nothing AndAlso l_CA("Margin") IsNot Nothing Then
        Dim l_M As XmlElement = l_CA("Margin")
        m_Area.Margins.Left = CInt(Num(Attr(l_M, "Left", "6"), 6)) : m_Area.Margins.Top = CInt(Num(Attr(l_M, "Top", "6"), 6))
        m_Area.Margins.Right = CInt(Num(Attr(l_M, "Right", "6"), 6)) : m_Area.Margins.Bottom = CInt(Num(Attr(l_M, "Bottom", "6"), 6))
      End If
      Dim l_AI As Integer = 0
      For Each l_AN As XmlElement In l_Root.SelectNodes("Axes/Axis")
        If l_AI > 2 Then Exit For
        Dim l_A As Axis = Axes()(l_AI)
        l_A.m_Min = Num(Attr(l_AN, "Min", "0"), 0) : l_A.m_Max = Num(Attr(l_AN, "Max", "1"), 1)
        l_A.m_AutoMin = Attr(l_AN, "AutoMin", "True") = "True" : l_A.m_AutoMax = Attr(l_AN, "AutoMax", "True") = "True"
        l_A.m_UnitMajor = Num(Attr(l_AN, "UnitMajor", "1"), 1) : l_A.m_AutoMajor = Attr(l_AN, "AutoMajor", "True") = "True"
        l_A.m_Reversed = Attr(l_AN, "Reversed", "") = "True"
        l_A.Visible = Attr(l_AN, "Visible", "True") <> "False"
        l_A.Origin = Num(Attr(l_AN, "_Origin", "0"), 0)
        l_A.AnnoMethod = EnumOf(Attr(l_AN, "AnnoMethod", "Values"), AnnotationMethodEnum.Values)
        If l_AN("Text") IsNot Nothing Then l_A.Text = l_AN("Text").InnerText
        l_A.m_Grid = Attr(l_AN("GridMajor"), "Visible", "") = "True"
        l_A.ValueLabels.Clear()
        For Each l_VN As XmlElement In l_AN.SelectNodes("ValueLabels/ValueLabel")
          l_A.ValueLabels.Add(Num(Attr(l_VN, "Value", "0"), 0), Attr(l_VN, "Text", "")).GridLine = Attr(l_VN, "GridLine", "") = "True"
        Next
        Dim l_SB As XmlElement = l_AN("SB")
        If l_SB IsNot Nothing Then
          Dim l_Bar As AxisScrollBar = l_A.ScrollBar
          l_Bar.Min = Num(Attr(l_SB, "Min", "0"), 0) : l_Bar.Max = Num(Attr(l_SB, "Max", "0"), 0)
          l_Bar.Step = Num(Attr(l_SB, "Step", "0.1"), 0.1)
          l_Bar.Buttons = EnumOf(Attr(l_SB, "Buttons", "None"), AxisScrollBarButtonFlags.None)
          If Attr(l_SB, "Visible", "") = "True" Then
            Dim l_Lo As Double = l_A.m_Min, l_Hi As Double = l_A.m_Max
            l_Bar.Visible = True
            l_A.SetRange(l_Lo, l_Hi)
          End If
        End If
        ApplyStyle(l_A.m_Style, {"AxisX", "AxisY", "AxisY2"}(l_AI))
        l_AI += 1
      Next
      m_Labels.LabelsCollection.Clear()
      For Each l_LN As XmlElement In l_Root.SelectNodes("LabelsCollection/Label")
        Dim l_L As Label = m_Labels.LabelsCollection.AddNewLabel()
        l_L.m_Name = Attr(l_LN, "Name", "")
        l_L.AttachMethod = EnumOf(Attr(l_LN, "AttachMethod", "Coordinate"), AttachMethodEnum.Coordinate)
        l_L.Compass = EnumOf(Attr(l_LN, "Compass", "East"), LabelCompassEnum.East)
        l_L.Connected = Attr(l_LN, "Connected", "") = "True"
        l_L.Offset = CInt(Num(Attr(l_LN, "Offset", "0"), 0))
        l_L.Visible = Attr(l_LN, "Visible", "True") <> "False"
        If l_LN("Text") IsNot Nothing Then l_L.Text = l_LN("Text").InnerText
        If l_LN("TooltipText") IsNot Nothing Then l_L.TooltipText = l_LN("TooltipText").InnerText
        ApplyStyle(l_L.Style, Attr(l_LN, "StyleName", "LabelStyleDefault"))
        If l_LN("AttachMethodData") IsNot Nothing Then
          For Each l_Pair As String In l_LN("AttachMethodData").InnerText.Split(","c)
            Dim l_KV() As String = l_Pair.Split("="c)
            If l_KV.Length <> 2 Then Continue For
            Dim l_V As Double = Num(l_KV(1), 0)
            Select Case l_KV(0).Trim()
              Case "GroupIndex" : l_L.AttachMethodData.GroupIndex = CInt(l_V)
              Case "SeriesIndex" : l_L.AttachMethodData.SeriesIndex = CInt(l_V)
              Case "PointIndex" : l_L.AttachMethodData.PointIndex = CInt(l_V)
              Case "X" : l_L.AttachMethodData.X = l_V
              Case "Y" : l_L.AttachMethodData.Y = l_V
            End Select
          Next
        End If
      Next
    End Sub
#End Region

  End Class

End Namespace
