' A Windows Forms control that charts output current against a measured value. A blue four-point
' line maps the range and scale onto the minimum and maximum current. A red horizontal line marks
' the error current, and a single box marker with a label shows the actual current. The
' constructor builds the chart series first and then applies the defaults through the property
' setters, which write straight into series points, so the series must exist before any setter
' runs. Setting a series' Y to -1 puts it below the Y axis minimum of 0, and this is how the
' visibility properties hide and detect hidden lines. A timer toggles the error line's thickness
' to make it blink.
Option Explicit On

Namespace Controls
Public Class CCurrentOutputSettings

    ''' <summary>
    ''' These three series are added in this order and so sit at series indices 0, 1 and 2. The
    ''' labels attach to them by those indices.
    ''' </summary>
    Private m_CurrentSeries As C1.Win.C1Chart.ChartDataSeries
    Private m_ErrorCurrentSeries As C1.Win.C1Chart.ChartDataSeries
    Private m_ActualCurrentSeries As C1.Win.C1Chart.ChartDataSeries
    ''' <summary>
    ''' The error current is kept here as well as in the series, so that ErrorCurrentVisible can
    ''' restore it after the series Y was overwritten with -1.
    ''' </summary>
    Private m_ErrorCurrent As Double
    Private m_ActualCurrent As Double
    Private m_ScaleMinLabel As C1.Win.C1Chart.Label
    Private m_ScaleMaxLabel As C1.Win.C1Chart.Label
    Private m_ErrorCurrentLabel As C1.Win.C1Chart.Label
    Private m_ActualCurrentLabel As C1.Win.C1Chart.Label
    ''' <summary>
    ''' Optional caller-supplied rule for placing the actual-current label. While it is Nothing,
    ''' MyGetActualCurrentLabelCompass is used instead.
    ''' </summary>
    Private m_ActualCurrentLabelCompassMethod As GetActualCurrentLabelCompass = Nothing
    Public Delegate Function GetActualCurrentLabelCompass(ByVal a_ActualCurrent As Double) As C1.Win.C1Chart.LabelCompassEnum

    ''' <summary>
    ''' The interval is 800 ms. The timer is created stopped and only runs while ErrorCurrentActive
    ''' is True.
    ''' </summary>
    Private WithEvents m_ErrorCurrentBlinkTimer As New System.Timers.Timer(BLINK_INTERVAL)

    ''' <summary>
    ''' The top of the Y axis sits above CURRENT_MAX_DEFAULT of 20 mA, which leaves headroom above
    ''' the ramp.
    ''' </summary>
    Private Const Y_AXIS_MAX As Double = 22

    Private Const RANGE_MIN_DEFAULT As Double = 0
    Private Const RANGE_MAX_DEFAULT As Double = 100
    Private Const SCALE_MIN_DEFAULT As Double = 10
    Private Const SCALE_MAX_DEFAULT As Double = 90
    Private Const CURRENT_MIN_DEFAULT As Double = 4
    Private Const CURRENT_MAX_DEFAULT As Double = 20
    Private Const CURRENT_ERR_DEFAULT As Double = 3.6
    ''' <summary>
    ''' -1 lies below the Y axis minimum of 0, so the marker starts outside the plotted area and
    ''' ActualCurrentVisible reads False.
    ''' </summary>
    Private Const ACTUAL_CURRENT_DEFAULT As Double = -1

    Private Const X_AXIS_DEFAULT_TEXT As String = "Value in [unit]"
    Private Const Y_AXIS_DEFAULT_TEXT As String = "Current in [mA]"
    Private Const SCALE_MIN_LABEL_DEFAULT_TEXT As String = "Scale min."
    Private Const SCALE_MAX_LABEL_DEFAULT_TEXT As String = "Scale max."
    Private Const ERROR_CURRENT_LABEL_DEFAULT_TEXT As String = "I Error"

    ''' <summary>
    ''' This cannot be a Const because Color is a structure, not a constant type.
    ''' </summary>
    Private DEFAULT_BACKCOLOR As Color = Color.White
    Private Const BLINK_INTERVAL As Integer = 800

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyInitialize()

    End Sub

    ''' <summary>
    ''' Order matters here. The chart series are created before the setters that index into them,
    ''' and ActualCurrent is set last because its X position is derived from the current and scale
    ''' values set just before it.
    ''' </summary>
    Private Sub MyInitialize()

        MyBase.BackColor = DEFAULT_BACKCOLOR
        ' This must be set before the timer can be started through ErrorCurrentActive.
        Me.m_ErrorCurrentBlinkTimer.SynchronizingObject = Me
        Me.InitializeChart()
        Me.RangeMin = RANGE_MIN_DEFAULT
        Me.RangeMax = RANGE_MAX_DEFAULT
        Me.ScaleMin = SCALE_MIN_DEFAULT
        Me.ScaleMax = SCALE_MAX_DEFAULT
        Me.CurrentMin = CURRENT_MIN_DEFAULT
        Me.CurrentMax = CURRENT_MAX_DEFAULT
        Me.ErrorCurrent = CURRENT_ERR_DEFAULT
        ' -1 is outside the default 4 to 20 mA range, so GetXValueByCurrent also returns -1 and
        ' the marker sits at (-1, -1).
        Me.ActualCurrent = ACTUAL_CURRENT_DEFAULT

    End Sub

    Private Sub InitializeChart()

        'remove all series already existing 
        Me.Chart1.ChartGroups(0).ChartData.SeriesList.Clear()


        'background properties
        Me.Chart1.BackColor = DEFAULT_BACKCOLOR
        Me.Chart1.ChartArea.Style.BackColor = DEFAULT_BACKCOLOR

        'border properties
        Me.Chart1.BorderStyle = BorderStyle.None
        Me.Chart1.Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Solid
        Me.Chart1.ChartArea.Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Solid
        Me.Chart1.ChartArea.Style.Border.Rounding.LeftTop = 0
        Me.Chart1.ChartArea.Style.Border.Rounding.RightTop = 0
        Me.Chart1.ChartArea.Style.Border.Rounding.RightBottom = 0
        Me.Chart1.ChartArea.Style.Border.Rounding.LeftBottom = 0

        'X-Axis properties
        Me.Chart1.ChartArea.AxisX.Text = X_AXIS_DEFAULT_TEXT
        Me.Chart1.ChartArea.AxisX.Min = RANGE_MIN_DEFAULT
        Me.Chart1.ChartArea.AxisX.Max = RANGE_MAX_DEFAULT

        'Y-Axis properties
        Me.Chart1.ChartArea.AxisY.Text = Y_AXIS_DEFAULT_TEXT
        ' The Y axis is fixed at 0 to 22 mA. No property changes it.
        Me.Chart1.ChartArea.AxisY.Min = 0
        Me.Chart1.ChartArea.AxisY.Max = Y_AXIS_MAX

        'main functionality
        Me.CreateCurrentSeries()
    End Sub

    'creates current series and initialises point-data
    Private Sub CreateCurrentSeries()

        '###################################################################################
        'current range series
        '###################################################################################
        Me.m_CurrentSeries = Me.Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries
        Me.m_CurrentSeries.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
        Me.m_CurrentSeries.LineStyle.Color = Color.Blue

        'create default point data series
        Dim xData() As Double = New Double() {RANGE_MIN_DEFAULT, SCALE_MIN_DEFAULT, SCALE_MAX_DEFAULT, RANGE_MAX_DEFAULT}
        Dim yData() As Double = New Double() {CURRENT_MIN_DEFAULT, CURRENT_MIN_DEFAULT, CURRENT_MAX_DEFAULT, CURRENT_MAX_DEFAULT}

        Me.m_CurrentSeries.X.CopyDataIn(xData)
        Me.m_CurrentSeries.Y.CopyDataIn(yData)

        '###################################################################################
        'current error series
        '###################################################################################
        Me.m_ErrorCurrentSeries = Me.Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries
        Me.m_ErrorCurrentSeries.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
        Me.m_ErrorCurrentSeries.LineStyle.Color = Color.Red

        'create default point data series
        xData = New Double() {RANGE_MIN_DEFAULT, RANGE_MAX_DEFAULT}
        ' The error line is horizontal at 3.6 mA across the whole default range, using two points
        ' whose X values follow RangeMin and RangeMax.
        yData = New Double() {CURRENT_ERR_DEFAULT, CURRENT_ERR_DEFAULT}

        Me.m_ErrorCurrentSeries.X.CopyDataIn(xData)
        Me.m_ErrorCurrentSeries.Y.CopyDataIn(yData)

        '###################################################################################
        'actual current series
        '###################################################################################
        Me.m_ActualCurrentSeries = Me.Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries
        Me.m_ActualCurrentSeries.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Box
        Me.m_ActualCurrentSeries.SymbolStyle.Color = Color.Black
        Me.m_ActualCurrentSeries.SymbolStyle.OutlineColor = Color.Black

        'create default point data series
        xData = New Double() {RANGE_MIN_DEFAULT}
        ' The actual-current series holds exactly one point, starting at (0, -1), below the
        ' visible area.
        yData = New Double() {ACTUAL_CURRENT_DEFAULT}

        Me.m_ActualCurrentSeries.X.CopyDataIn(xData)
        Me.m_ActualCurrentSeries.Y.CopyDataIn(yData)

        '###################################################################################
        'scale min. label
        '###################################################################################
        Me.m_ScaleMinLabel = Chart1.ChartLabels.LabelsCollection.AddNewLabel
        Me.m_ScaleMinLabel.Text = SCALE_MIN_LABEL_DEFAULT_TEXT
        Me.m_ScaleMinLabel.Visible = True
        Me.m_ScaleMinLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.NorthWest
        Me.m_ScaleMinLabel.Style.BackColor = Color.White
        Me.m_ScaleMinLabel.Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Ridge
        Me.m_ScaleMinLabel.Offset = 20
        Me.m_ScaleMinLabel.Connected = True
        Me.m_ScaleMinLabel.AttachMethod = C1.Win.C1Chart.AttachMethodEnum.DataIndex
        Me.m_ScaleMinLabel.AttachMethodData.GroupIndex = 0
        Me.m_ScaleMinLabel.AttachMethodData.SeriesIndex = 0
        ' Attaching to point 1 of series 0, which is (ScaleMin, CurrentMin), makes this label
        ' follow that point when ScaleMin or CurrentMin changes.
        Me.m_ScaleMinLabel.AttachMethodData.PointIndex = 1


        '###################################################################################
        'scale max. label
        '###################################################################################
        Me.m_ScaleMaxLabel = Chart1.ChartLabels.LabelsCollection.AddNewLabel
        Me.m_ScaleMaxLabel.Text = SCALE_MAX_LABEL_DEFAULT_TEXT
        Me.m_ScaleMaxLabel.Visible = True
        Me.m_ScaleMaxLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.NorthEast
        Me.m_ScaleMaxLabel.Style.BackColor = Color.White
        Me.m_ScaleMaxLabel.Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Ridge
        Me.m_ScaleMaxLabel.Offset = 20
        Me.m_ScaleMaxLabel.Connected = True
        Me.m_ScaleMaxLabel.AttachMethod = C1.Win.C1Chart.AttachMethodEnum.DataIndex
        Me.m_ScaleMaxLabel.AttachMethodData.GroupIndex = 0
        Me.m_ScaleMaxLabel.AttachMethodData.SeriesIndex = 0
        ' Point 2 of series 0 is (ScaleMax, CurrentMax).
        Me.m_ScaleMaxLabel.AttachMethodData.PointIndex = 2


        '###################################################################################
        'error current label
        '###################################################################################
        Me.m_ErrorCurrentLabel = Me.Chart1.ChartLabels.LabelsCollection.AddNewLabel
        Me.m_ErrorCurrentLabel.Text = ERROR_CURRENT_LABEL_DEFAULT_TEXT
        Me.m_ErrorCurrentLabel.Style.ForeColor = Color.Red
        Me.m_ErrorCurrentLabel.Visible = True
        Me.m_ErrorCurrentLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.NorthWest
        Me.m_ErrorCurrentLabel.Style.BackColor = Color.White
        Me.m_ErrorCurrentLabel.Offset = 2
        Me.m_ErrorCurrentLabel.AttachMethod = C1.Win.C1Chart.AttachMethodEnum.DataIndex
        Me.m_ErrorCurrentLabel.AttachMethodData.GroupIndex = 0
        Me.m_ErrorCurrentLabel.AttachMethodData.SeriesIndex = 1
        ' Point 1 of series 1 is the right end of the error line, at (RangeMax, ErrorCurrent).
        Me.m_ErrorCurrentLabel.AttachMethodData.PointIndex = 1


        '###################################################################################
        'actual current label
        '###################################################################################
        Me.m_ActualCurrentLabel = Me.Chart1.ChartLabels.LabelsCollection.AddNewLabel
        Me.m_ActualCurrentLabel.Text = Me.GetActualCurrentValueText()
        Me.m_ActualCurrentLabel.Visible = True
        ' During construction the delegate field is still Nothing and m_ActualCurrent is still 0.
        ' The label therefore starts as "I = 0mA" with the default compass until MyInitialize
        ' assigns ActualCurrent.
        If Not m_ActualCurrentLabelCompassMethod Is Nothing Then
            Me.m_ActualCurrentLabel.Compass = m_ActualCurrentLabelCompassMethod(Me.ActualCurrent)
        Else
            Me.m_ActualCurrentLabel.Compass = MyGetActualCurrentLabelCompass(ActualCurrent)
        End If
        Me.m_ActualCurrentLabel.Style.BackColor = Color.White
        Me.m_ActualCurrentLabel.Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Ridge
        Me.m_ActualCurrentLabel.Offset = 15
        Me.m_ActualCurrentLabel.Connected = True
        Me.m_ActualCurrentLabel.AttachMethod = C1.Win.C1Chart.AttachMethodEnum.DataIndex
        Me.m_ActualCurrentLabel.AttachMethodData.GroupIndex = 0
        Me.m_ActualCurrentLabel.AttachMethodData.SeriesIndex = 2
        ' The label attaches to the single point of series 2, so it moves with the marker whenever
        ' ActualCurrent changes.
        Me.m_ActualCurrentLabel.AttachMethodData.PointIndex = 0

    End Sub

    ''' <summary>
    ''' Inverts the ramp: the current is first mapped to a 0 to 100 proportion, then onto ScaleMin
    ''' to ScaleMax. The constant 100 cancels out, so RangeMin and RangeMax do not affect the
    ''' result. With the defaults, 12 mA gives 100*(12-4)/16 = 50 and then 0.8*50+10 = 50, while 8
    ''' mA gives 25 and then 30.
    ''' </summary>
    Private Function GetXValueByCurrent(ByVal a_CurrentValue As Double) As Double

        If a_CurrentValue >= CurrentMin And a_CurrentValue <= CurrentMax Then
            'X-Achsen-Proportion in UnitRange
            Dim xUentV As Double = RANGE_MAX_DEFAULT * (a_CurrentValue - CurrentMin) / (CurrentMax - CurrentMin)

            'UnitRange in ScaleRange
            Dim xSentV As Double = (ScaleMax - ScaleMin) / RANGE_MAX_DEFAULT * xUentV + ScaleMin

            Return xSentV
        Else
            ' Any current outside CurrentMin to CurrentMax inclusive maps to X = -1. For example,
            ' 3.6 mA with the defaults gives -1.
            Return -1

        End If

    End Function

    ''' <summary>
    ''' Above 12 mA the label is placed north-west of the marker, otherwise north-east. For example,
    ''' 16 mA gives NorthWest and 12 mA gives NorthEast.
    ''' </summary>
    Private Function MyGetActualCurrentLabelCompass(ByVal a_ActualCurrent) As C1.Win.C1Chart.LabelCompassEnum

        If a_ActualCurrent > 12 Then
            Return C1.Win.C1Chart.LabelCompassEnum.NorthWest
        Else
            Return C1.Win.C1Chart.LabelCompassEnum.NorthEast
        End If

    End Function

    Private Function GetActualCurrentValueText() As String
        ' ToString uses the current culture, so the decimal separator can vary between systems.
        Return "I = " & ActualCurrent.ToString & "mA"

    End Function

    ''' <summary>
    ''' The axis minimum and the first X of both lines are set together, so the current and error
    ''' lines always start at the left edge of the axis.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> Public Property RangeMin() As Double
        Get
            Return Chart1.ChartArea.AxisX.Min
        End Get
        Set(ByVal value As Double)
            Chart1.ChartArea.AxisX.Min = value
            Me.m_CurrentSeries.X(0) = value
            Me.m_ErrorCurrentSeries.X(0) = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> Public Property RangeMax() As Double
        Get
            Return Chart1.ChartArea.AxisX.Max
        End Get
        Set(ByVal value As Double)
            Chart1.ChartArea.AxisX.Max = value
            Me.m_CurrentSeries.X(3) = value
            ' Index 3 is the last point of the ramp and index 1 is the right end of the error
            ' line.
            Me.m_ErrorCurrentSeries.X(1) = value

        End Set
    End Property

    ''' <summary>
    ''' Changing the scale moves only the ramp point. The actual-current marker keeps its old X
    ''' until ActualCurrent is assigned again.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> Public Property ScaleMin() As Double
        Get
            Return CType(Me.m_CurrentSeries.X(1), Double)
        End Get
        Set(ByVal value As Double)
            Me.m_CurrentSeries.X(1) = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> Public Property ScaleMax() As Double
        Get
            Return CType(Me.m_CurrentSeries.X(2), Double)
        End Get
        Set(ByVal value As Double)
            Me.m_CurrentSeries.X(2) = value
        End Set
    End Property

    ''' <summary>
    ''' Both left points are written so the segment before the ramp stays horizontal. The getter
    ''' reads point 0 only.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> Public Property CurrentMin() As Double
        Get
            Return CType(Me.m_CurrentSeries.Y(0), Double)
        End Get
        Set(ByVal value As Double)
            Me.m_CurrentSeries.Y(0) = value
            Me.m_CurrentSeries.Y(1) = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads point 3 while the setter writes points 2 and 3. This keeps the segment
    ''' after the ramp horizontal.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> Public Property CurrentMax() As Double
        Get
            Return CType(Me.m_CurrentSeries.Y(3), Double)
        End Get
        Set(ByVal value As Double)
            Me.m_CurrentSeries.Y(2) = value
            Me.m_CurrentSeries.Y(3) = value
        End Set
    End Property

    ''' <summary>
    ''' The series Y is always rewritten here, so assigning ErrorCurrent also shows an error line
    ''' that ErrorCurrentVisible had hidden.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> Public Property ErrorCurrent() As Double
        Get
            Return Me.m_ErrorCurrent
        End Get
        Set(ByVal value As Double)
            Me.m_ErrorCurrent = value
            Me.m_ErrorCurrentSeries.Y(0) = value
            Me.m_ErrorCurrentSeries.Y(1) = value
        End Set
    End Property

    ''' <summary>
    ''' Visibility is read from the sign of the first Y value. A negative ErrorCurrent therefore
    ''' reads as hidden even when visibility was set to True.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> Public Property ErrorCurrentVisible() As Boolean
        Get
            If Me.m_ErrorCurrentSeries.Y(0) < 0 Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Me.m_ErrorCurrentSeries.Y(0) = Me.m_ErrorCurrent
                Me.m_ErrorCurrentSeries.Y(1) = Me.m_ErrorCurrent
            Else
                Me.m_ErrorCurrentSeries.Y(0) = -1
                Me.m_ErrorCurrentSeries.Y(1) = -1
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reflects whether the blink timer is running. Stopping it leaves the line at whichever
    ''' thickness, 1 or 3, was set last.
    ''' </summary>
    Public Property ErrorCurrentActive() As Boolean
        Get
            Return Me.m_ErrorCurrentBlinkTimer.Enabled
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Me.m_ErrorCurrentBlinkTimer.Start()
            Else
                Me.m_ErrorCurrentBlinkTimer.Stop()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each assignment stores the value, recomputes the marker's X through GetXValueByCurrent, and
    ''' refreshes the label text and compass. Because Y is rewritten, a marker hidden by
    ''' ActualCurrentVisible becomes visible again.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> Public Property ActualCurrent() As Double
        Get
            Return Me.m_ActualCurrent
        End Get
        Set(ByVal value As Double)
            Me.m_ActualCurrent = value
            Me.m_ActualCurrentSeries.X(0) = Me.GetXValueByCurrent(value)
            Me.m_ActualCurrentSeries.Y(0) = value

            Me.m_ActualCurrentLabel.Text = Me.GetActualCurrentValueText()
            If Not Me.m_ActualCurrentLabelCompassMethod Is Nothing Then
                Me.m_ActualCurrentLabel.Compass = m_ActualCurrentLabelCompassMethod(value)
            Else
                Me.m_ActualCurrentLabel.Compass = MyGetActualCurrentLabelCompass(value)
            End If

        End Set
    End Property

    ''' <summary>
    ''' Only Y is changed to hide or show the marker. X keeps its last computed value.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> Public Property ActualCurrentVisible() As Boolean
        Get
            If Me.m_ActualCurrentSeries.Y(0) < 0 Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Me.m_ActualCurrentSeries.Y(0) = Me.m_ActualCurrent
            Else
                Me.m_ActualCurrentSeries.Y(0) = -1
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> Public Property TextXAxis() As String
        Get
            Return Me.Chart1.ChartArea.AxisX.Text
        End Get
        Set(ByVal value As String)
            Me.Chart1.ChartArea.AxisX.Text = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> Public Property TextYAxis() As String
        Get
            Return Me.Chart1.ChartArea.AxisY.Text
        End Get
        Set(ByVal value As String)
            Me.Chart1.ChartArea.AxisY.Text = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> Public Property ScaleMinText() As String
        Get
            Return Me.m_ScaleMinLabel.Text
        End Get
        Set(ByVal value As String)
            Me.m_ScaleMinLabel.Text = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> Public Property ScaleMaxText() As String
        Get
            Return Me.m_ScaleMaxLabel.Text
        End Get
        Set(ByVal value As String)
            Me.m_ScaleMaxLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reports only the scale-min label, which matches the max label as long as both are
    ''' set through this property.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> Public Property ScaleLabelsVisible() As Boolean
        Get
            Return Me.m_ScaleMinLabel.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.m_ScaleMinLabel.Visible = value
            Me.m_ScaleMaxLabel.Visible = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> Public Property ErrorCurrentText() As String
        Get
            Return Me.m_ErrorCurrentLabel.Text
        End Get
        Set(ByVal value As String)
            Me.m_ErrorCurrentLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Forwarding the color keeps the chart and its plot area matching the control background.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.BackColor = value
            Me.Chart1.BackColor = value
            Me.Chart1.ChartArea.Style.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing does not reset the current compass. The default rule only takes effect on
    ''' the next ActualCurrent assignment.
    ''' </summary>
    Public WriteOnly Property ActualCurrentLabelCompassMethod() As GetActualCurrentLabelCompass
        Set(ByVal value As GetActualCurrentLabelCompass)
            m_ActualCurrentLabelCompassMethod = value

            If Not value Is Nothing Then
                Me.m_ActualCurrentLabel.Compass = m_ActualCurrentLabelCompassMethod(ActualCurrent)
            End If
        End Set
    End Property

    Private Sub m_ErrorCurrentBlinkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_ErrorCurrentBlinkTimer.Elapsed
        ' Toggles between 1 and 3 on each Elapsed event. System.Timers.Timer raises Elapsed on a
        ' thread-pool thread unless a SynchronizingObject is set; MyInitialize sets this control.
        If Me.m_ErrorCurrentSeries.LineStyle.Thickness > 1 Then
            Me.m_ErrorCurrentSeries.LineStyle.Thickness = 1
        Else
            Me.m_ErrorCurrentSeries.LineStyle.Thickness = 3
        End If
    End Sub

End Class
End Namespace
