' Plots several numeric series against a shared sample index on an embedded chart, labelling the X
' axis with either clock times or index numbers. DrawTrend keeps the collection it is given,
' rebuilds one chart series per trend, sets the axis ranges and spaces the X labels to the visible
' width, then reapplies symbol visibility and the vertical cursor line. The cursor is an extra
' two-point series found again by its tag, so each redraw recreates it after the series list is
' cleared. Resizes and user scrolling or zooming redraw from the stored collection, and scrolling
' also raises ScaleChanged. A TrendMode change shows only on the next DrawTrend.
Imports System.Drawing

Public Class CTrendControl
    Inherits System.Windows.Forms.UserControl

    Public Enum e_TrendMode
        etm_ShowTimeStamps = 0
        etm_ShowBlockNumbers = 1
    End Enum

    Structure STrend
        Dim Name As String
        Dim Color As System.Drawing.Color
        Dim Values() As Double
    End Structure
    Structure STrendCollection
        Dim TimeStamps() As Date
        Dim YMin As Double
        Dim YMax As Double
        Dim Trends() As STrend
    End Structure
    Private Const NO_MAX_TREND As Integer = 5
    Private TREND_INIT_COLORS As Color() = New Color() {Color.Blue, Color.Red, Color.Orange, Color.Black, Color.Brown}
    Private Const MAXIMUM_VALUE_LABEL_WIDTH_TIME_STAMPS As Integer = 60
    Private Const MAXIMUM_VALUE_LABEL_WIDTH_BLOCK_NO As Integer = 30
    Private Const TAG_CURSOR As String = "CURSOR"
    Private Const CURSOR_THICKNESS As Integer = 2

    ''' <summary>
    ''' Read only inside DrawTrend and the tooltip handler, so changing it does not redraw the chart
    ''' by itself.
    ''' </summary>
    Private m_TrendMode As e_TrendMode = e_TrendMode.etm_ShowBlockNumbers
    Private m_TrendCollection As STrendCollection
    ''' <summary>
    ''' These two fields hold the last scroll position and scale seen; ChartChanged compares them
    ''' with the scroll bar to tell a user scroll from one set through XValue or XScale.
    ''' </summary>
    Private m_XValue As Double = 0
    Private m_XScale As Double = 1
    Private m_ShapesVisible As Boolean = False
    ''' <summary>
    ''' -1 means no cursor is shown; any other value is the X index where the dashed vertical line
    ''' is drawn.
    ''' </summary>
    Private m_CursorPosition As Integer = -1


    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub


    ''' <summary>
    ''' Trends must hold at least one element and TimeStamps must not be Nothing, because X-axis
    ''' sizing reads Trends(0) and the label loops read TimeStamps.Length.
    ''' </summary>
    Public Sub DrawTrend(ByVal a_TrendCollection As STrendCollection)
        Dim i As Integer
        Dim k As Integer
        Dim d As Double
        Dim l_PixelInterval As Integer
        Dim l_ValuesInterval As Integer
        Dim l_MaximumValueLabelWidth As Integer
        Dim l_Index As Integer
        Dim l_ValueLabel As Integer

        ' Kept so the resize, scroll and tooltip handlers can redraw or look up values later
        ' without the caller.
        m_TrendCollection = a_TrendCollection
        'clean the current series list
        C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Clear()

        'Configure Xaxis
        '  interval
        C1Chart1.ChartArea.AxisX.ScrollBar.Step = 1 / (a_TrendCollection.Trends(0).Values.Length + 1)

        ' The scroll range is at least 3 units wide, so one or two samples still get a usable
        ' axis.
        If a_TrendCollection.Trends(0).Values.Length > 3 Then
            C1Chart1.ChartArea.AxisX.ScrollBar.Max = a_TrendCollection.Trends(0).Values.Length
        Else
            C1Chart1.ChartArea.AxisX.ScrollBar.Max = 3
        End If

        ' --- Paint Trends ----
        C1Chart1.ChartArea.AxisY.ScrollBar.Min = a_TrendCollection.YMin
        C1Chart1.ChartArea.AxisY.ScrollBar.Max = a_TrendCollection.YMax

        'Define series and add series to chartgroup
        For i = 0 To a_TrendCollection.Trends.Length - 1
            ' The list was just cleared, so the new series lands at index i and SeriesList(i)
            ' lines up with Trends(i); the tag holds the trend name that the tooltip handler
            ' matches on.
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries()
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(i).Tag = a_TrendCollection.Trends(i).Name
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(i).LineStyle.Color = a_TrendCollection.Trends(i).Color

            For k = 0 To a_TrendCollection.Trends(i).Values.Length - 1
                ' X is the sample index, not the time stamp, so every trend shares the same 0..n-1
                ' axis and the labels below map indexes to text.
                C1Chart1.ChartGroups.Group0.ChartData.SeriesList(i).X.Add(k)
                C1Chart1.ChartGroups.Group0.ChartData.SeriesList(i).Y.Add(a_TrendCollection.Trends(i).Values(k))
            Next
        Next

        C1Chart1.ChartArea.AxisX.ValueLabels.Clear()

        l_ValueLabel = 0
        If m_TrendMode = e_TrendMode.etm_ShowTimeStamps Then l_MaximumValueLabelWidth = MAXIMUM_VALUE_LABEL_WIDTH_TIME_STAMPS Else l_MaximumValueLabelWidth = MAXIMUM_VALUE_LABEL_WIDTH_BLOCK_NO
        ' Total width all labels would need if every sample got one; e.g. 100 samples in
        ' block-number mode need 3000 pixels.
        l_ValueLabel = a_TrendCollection.Trends(0).Values.Length * l_MaximumValueLabelWidth

        If l_ValueLabel > Me.C1Chart1.ChartArea.Size.Width Then
            ' d estimates how many labels fit in the visible width (80 pixels left for margins),
            ' scaled up when zoomed in; e.g. width 680, Scale 1, label width 30 gives d = 20.
            d = (C1Chart1.ChartArea.Size.Width - 80) * (1 / C1Chart1.ChartArea.AxisX.ScrollBar.Scale) / l_MaximumValueLabelWidth

            l_PixelInterval = CInt(d)
            ' CInt rounds, so d between 1 and 2 is fixed to a step of 2, and d under 0.5 rounds to
            ' 0 and falls back to a step of 1, avoiding a divide by zero.
            If d > 1 And d < 2 Then
                l_ValuesInterval = 2
            ElseIf l_PixelInterval = 0 Then
                l_ValuesInterval = 1
            Else
                ' Samples per label; continuing the example, 100 / 20 gives a label every 5th
                ' index (0, 5, 10, ...).
                l_ValuesInterval = a_TrendCollection.Trends(0).Values.Length / l_PixelInterval
                If l_ValuesInterval <= 0 Then l_ValuesInterval = 1
            End If
        Else
            l_ValuesInterval = 1
        End If

        C1Chart1.ChartArea.AxisX.AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels
        If m_TrendMode = e_TrendMode.etm_ShowTimeStamps Then
            ' Labels are placed at X indexes, so TimeStamps(k) has to belong to sample k of every
            ' trend.
            For l_Index = 0 To a_TrendCollection.TimeStamps.Length - 1 Step l_ValuesInterval
                C1Chart1.ChartArea.AxisX.ValueLabels.Add(l_Index, a_TrendCollection.TimeStamps(l_Index).ToString("HH:mm:ss"))
            Next
        Else
            For l_Index = 0 To a_TrendCollection.TimeStamps.Length - 1 Step l_ValuesInterval
                C1Chart1.ChartArea.AxisX.ValueLabels.Add(l_Index, l_Index.ToString)
            Next
        End If

        ' The series were just rebuilt with default symbols, so the stored setting is applied
        ' again.
        SetShapesVisibility(m_ShapesVisible)

        'set Cursor
        SetCursor(m_CursorPosition)

    End Sub

    Private Function GetMaxValue(ByVal a_TrendCollection As STrendCollection) As Double
        Dim l_Trend As STrend
        Dim l_Value As Double
        Dim l_Max As Double = 0.0

        For Each l_Trend In a_TrendCollection.Trends
            For Each l_Value In l_Trend.Values
                If l_Value > l_Max Then
                    l_Max = l_Value
                End If
            Next
        Next

        Return l_Max

    End Function

    Private Function GetMinValue(ByVal a_trendcollection As STrendCollection) As Double
        Dim l_Trend As STrend
        Dim l_Value As Double
        Dim l_Min As Double = 0.0

        For Each l_Trend In a_trendcollection.Trends
            For Each l_Value In l_Trend.Values
                If l_Value < l_Min Then
                    l_Min = l_Value
                End If
            Next
        Next

        Return l_Min

    End Function

    ''' <summary>
    ''' Applies to every series in the list, including the cursor when it is present; the symbol
    ''' colour follows each series' line colour.
    ''' </summary>
    Private Sub SetShapesVisibility(ByVal a_Visible As Boolean)
        Dim l_Serie As C1.Win.C1Chart.ChartDataSeries
        For Each l_Serie In C1Chart1.ChartGroups.Group0.ChartData.SeriesList
            l_Serie.SymbolStyle.Color = l_Serie.LineStyle.Color
            l_Serie.SymbolStyle.Size = 3
            If a_Visible Then
                l_Serie.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Box
            Else
                l_Serie.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
            End If
        Next
    End Sub

    ''' <summary>
    ''' The cursor is a series of two points with the same X, from the Y-axis minimum up to the
    ''' maximum, so it is drawn as a vertical dashed line.
    ''' </summary>
    Private Sub SetCursor(ByVal a_Value As Integer)
        Dim l_SerieCursor As C1.Win.C1Chart.ChartDataSeries = Nothing
        'Try to get cursor
        Dim l_SerieLoop As C1.Win.C1Chart.ChartDataSeries
        For Each l_SerieLoop In C1Chart1.ChartGroups.Group0.ChartData.SeriesList
            If CType(l_SerieLoop.Tag, String) = TAG_CURSOR Then
                l_SerieCursor = l_SerieLoop
            End If
        Next
        'If cursor serie does not exist, create a new serie
        If l_SerieCursor Is Nothing Then
            l_SerieCursor = New C1.Win.C1Chart.ChartDataSeries
            l_SerieCursor.Tag = TAG_CURSOR
            l_SerieCursor.LineStyle.Color = Color.Black
            l_SerieCursor.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Dash
            l_SerieCursor.LineStyle.Thickness = CURSOR_THICKNESS
            l_SerieCursor.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
            '
            l_SerieCursor.X.Add(0)
            ' Y ends are taken from the axis when the series is created; DrawTrend recreates it
            ' each time, so it follows YMin and YMax.
            l_SerieCursor.Y.Add(Me.C1Chart1.ChartArea.AxisY.ScrollBar.Min)
            l_SerieCursor.X.Add(0)
            l_SerieCursor.Y.Add(Me.C1Chart1.ChartArea.AxisY.ScrollBar.Max)

            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Add(l_SerieCursor)
        End If

        'if position = -1 remove Cursor
        If a_Value = -1 Then
            'remove cursor
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Remove(l_SerieCursor)

        Else
            'set cursor
            l_SerieCursor.X(0) = a_Value
            ' Both points move together to keep the line vertical at the given index.
            l_SerieCursor.X(1) = a_Value
        End If

        'update the control
        Me.C1Chart1.Update()
    End Sub

    Public Property TrendMode() As e_TrendMode
        Get
            Return m_TrendMode
        End Get
        Set(ByVal Value As e_TrendMode)
            m_TrendMode = Value
        End Set
    End Property

    Public Property XAxisCaption() As String
        Get
            Return C1Chart1.ChartArea.AxisX.Text
        End Get
        Set(ByVal Value As String)
            C1Chart1.ChartArea.AxisX.Text = Value
        End Set
    End Property

    Public Property YAxisCaption() As String
        Get
            Return C1Chart1.ChartArea.AxisY.Text
        End Get
        Set(ByVal Value As String)
            C1Chart1.ChartArea.AxisY.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter updates m_XScale as well, so ChartChanged treats this change as already known and
    ''' does not raise ScaleChanged.
    ''' </summary>
    Public Property XScale() As Double
        Get
            Return C1Chart1.ChartArea.AxisX.ScrollBar.Scale
        End Get
        Set(ByVal Value As Double)
            C1Chart1.ChartArea.AxisX.ScrollBar.Scale = Value
            m_XScale = Value
        End Set
    End Property

    ''' <summary>
    ''' As with XScale, setting the field here keeps the change from being reported as a user
    ''' scroll.
    ''' </summary>
    Public Property XValue() As Double
        Get
            Return C1Chart1.ChartArea.AxisX.ScrollBar.Value
        End Get
        Set(ByVal Value As Double)
            C1Chart1.ChartArea.AxisX.ScrollBar.Value = Value
            m_XValue = Value
        End Set
    End Property

    Public Property ShapesVisible() As Boolean
        Get
            Return m_ShapesVisible
        End Get
        Set(ByVal Value As Boolean)
            m_ShapesVisible = Value
            SetShapesVisibility(Value)
        End Set
    End Property

    ''' <summary>
    ''' Assigning -1 removes the cursor line; any other value moves it to that X index.
    ''' </summary>
    Public Property CursorPosition() As Integer
        Get
            Return m_CursorPosition
        End Get
        Set(ByVal Value As Integer)
            m_CursorPosition = Value
            SetCursor(Value)
        End Set
    End Property

    ''' <summary>
    ''' Raised when the X scroll bar's scale or position differs from the last value set through
    ''' XScale or XValue, or last reported by this event.
    ''' </summary>
    Public Event ScaleChanged(ByVal a_scale As Double, ByVal a_value As Double)

    ''' <summary>
    ''' The tooltip shows the trend name, the X label (index or time) and the stored value at the
    ''' sample nearest the mouse.
    ''' </summary>
    Private Sub C1Chart1_ShowTooltip(ByVal sender As Object, ByVal e As C1.Win.C1Chart.ShowTooltipEventArgs) Handles C1Chart1.ShowTooltip
        Dim l_Serie As C1.Win.C1Chart.ChartDataSeries
        Dim l_Point As System.Drawing.Point
        Dim l_X, l_Y As Double
        Dim realX As Integer
        Dim l_TrendIndex As Integer

        If TypeOf sender Is C1.Win.C1Chart.ChartDataSeries Then
            l_Serie = CType(sender, C1.Win.C1Chart.ChartDataSeries)
            'Get the punt where the mouse is pointing
            l_Point = System.Windows.Forms.Control.MousePosition
            ' MousePosition is in screen coordinates; it is converted to chart client coordinates
            ' before mapping to data coordinates.
            l_Point = C1Chart1.PointToClient(l_Point)
            Try
                'Convert screen coordinate to axis coordinate
                If l_Serie.Group.CoordToDataCoord(l_Point.X, l_Point.Y, l_X, l_Y) = True Then
                    'Convert axis coordinate to the position inside the source data
                    realX = CType(l_X, Integer)
                    'Iterate the source trends()
                    For l_TrendIndex = 0 To Me.m_TrendCollection.Trends.Length - 1
                        'Search for the trend name that match the label
                        If Me.m_TrendCollection.Trends(l_TrendIndex).Name = CType(l_Serie.Tag, String) Then
                            'Update the tooltip text
                            e.TooltipText = l_Serie.Tag & vbCrLf & "X: " & CStr(IIf(m_TrendMode = e_TrendMode.etm_ShowBlockNumbers, realX.ToString, m_TrendCollection.TimeStamps(realX).ToString("HH:mm:ss"))) & vbCrLf & "Y: " & m_TrendCollection.Trends(l_TrendIndex).Values(realX).ToString("0.###")
                        End If
                    Next
                Else
                    e.TooltipText = ""
                End If
            Catch ex As Exception
                'ignore at this moment
            End Try
        End If
    End Sub

    Private Sub CTrendControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Trends is Nothing until the first DrawTrend, so resizing an empty control draws nothing.
        If m_TrendCollection.Trends IsNot Nothing Then
            DrawTrend(m_TrendCollection)
        End If
    End Sub

    ''' <summary>
    ''' Raised for any chart change; only a scale or position differing from the stored fields
    ''' counts as a scroll.
    ''' </summary>
    Private Sub C1Chart1_ChartChanged(ByVal sender As Object, ByVal e As EventArgs) Handles C1Chart1.ChartChanged
        'Se utiliza para detectar que se ha hecho un scroll
        If (m_XScale <> C1Chart1.ChartArea.AxisX.ScrollBar.Scale) Or _
            (m_XValue <> C1Chart1.ChartArea.AxisX.ScrollBar.Value) Then
            With C1Chart1.ChartArea.AxisX.ScrollBar
                ' The fields are updated before redrawing, so a later ChartChanged with the same
                ' scroll state does not redraw again.
                m_XScale = .Scale
                m_XValue = .Value
                RaiseEvent ScaleChanged(.Scale, .Value)
            End With

            'update the trend
            If m_TrendCollection.TimeStamps IsNot Nothing Then
                ' Redrawing recomputes label spacing, which depends on the new Scale.
                DrawTrend(m_TrendCollection)
            End If
        End If

    End Sub
End Class
