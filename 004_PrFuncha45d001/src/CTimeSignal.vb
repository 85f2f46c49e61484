' Shows the newest recorded spectrum from a trend container in a chart user control, with overlay
' zones, a threshold line, peak markers and detailed tooltips. The host passes a translator
' through SetLanguage and a data source through SetTrendContainer. Each redraw reads only the last
' sample and the last configuration of that container. UpdateControl rebuilds the spectrum series
' and the scroll ranges, then calls DrawChartLines for the threshold line and PositionLabels for
' the zones and markers. Chart events loop back into this path: a pan or zoom sets a flag that
' makes the next plot-area paint rerun UpdateControl, and ordinary paints rerun PositionLabels
' when the sample count or the layout has changed.
Option Strict On
Option Explicit On

Imports IXRIRIO.CommonTools2

<CLSCompliant(False)> Partial Public Class CTimeSignal
    Inherits System.Windows.Forms.UserControl
    Implements IDeviceTrendControl

#Region "Private Data Elements"
    ''' <summary>
    ''' Returned by ControlName and used as the caption until SetLanguage replaces m_Caption with a
    ''' translated entry.
    ''' </summary>
    Private Const MY_NAME As String = "Spectrum"
    Private m_Caption As String = MY_NAME
    Private m_MenuEntry As String = "Signal"
    ''' <summary>
    ''' Data source for all drawing and tooltip code, set by SetTrendContainer. UpdateControl,
    ''' DrawChartLines, the tooltip handler and the paint handler use it directly, so it must be set
    ''' before any of them runs.
    ''' </summary>
    Private m_TrendContainer As IDeviceTrendContainer
    Private m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator
    ''' <summary>
    ''' Used only in DrawChartLines, through UInt16ToInt on the threshold field of the last
    ''' numerical data.
    ''' </summary>
    Private m_RC As New CRawConv
    ''' <summary>
    ''' Set by C1Chart1_Transform after every pan or zoom request. C1Chart1_PaintPlotArea consumes
    ''' and clears it, so the next plot-area paint performs one full UpdateControl.
    ''' </summary>
    Private m_IsUpdateOfAlarmAreaToDo As Boolean = False
    ''' <summary>
    ''' Largest spectrum amplitude recorded while the Y scroll bar was at scale 1. While the view is
    ''' zoomed it stands in for the current maximum, so the Y scroll range and zone heights stay
    ''' fixed instead of following each new sample's peak.
    ''' </summary>
    Private m_MaxYScrollValueInCurrentRecordingFile As Double = 0
    ''' <summary>
    ''' Raw maximum-peak channel index of the last sample, placed as the blue marker in
    ''' PositionLabels.
    ''' </summary>
    Private m_PeakIndex As Double = 0
    ''' <summary>
    ''' Corrected peak index in channel units, derived from a value stored in hundredths. It places
    ''' the orange marker.
    ''' </summary>
    Private m_CorrectedPeakIndex As Double = 0
    ''' <summary>
    ''' Shared between UpdateControl, which sets it to the spectrum maximum or the remembered
    ''' maximum, and PositionLabels, which may lower it to the visible Y maximum before using it as
    ''' the height of the zones.
    ''' </summary>
    Private MaxAmplitude As Integer
    ''' <summary>
    ''' This field and the four after it hold the sample count, plot-area size and axis maxima seen
    ''' at the last label layout. C1Chart1_Paint compares them with the current values to decide
    ''' whether PositionLabels must run again.
    ''' </summary>
    Private m_Currentblock As Integer = 0
    Private m_CurrentWidth As Integer = 0
    Private m_CurrentHeight As Integer = 0
    Private m_CurrentYMax As Double = 0
    Private m_CurrentXMax As Double = 0

    ' Translated strings.
    Private ttc_Level As String = "Level"
    Private ttc_Distance As String = "Distance"
    Private ttc_Conversion As String = "Conversion"
    Private ttc_UllageConversion As String = "Ullage Conversion"
    Private ttc_Reflection As String = "Reflection"
    Private ttc_4_20 As String = "4-20"
    Private ttc_4_20E22 As String = "4-20 Error 22mA"
    Private ttc_4_20E3_6 As String = "4-20 Error 3.6mA"
    Private ttc_3_8_20_5E22 As String = "3.8-20.5 Error 22mA"
    Private ttc_3_8_20_5E3_6 As String = "3.8-20.5 Error 3.6mA"
    Private ttc_Tag As String = "Tag"
    Private ttc_TankHeight As String = "Tank Height"
    Private ttc_OutputFunction As String = "Output Function"
    Private ttc_OutputRange As String = "Output Range"
    Private ttc_MinimumScale As String = "Minimum Scale"
    Private ttc_MaximumScale As String = "Maximum Scale"
    Private ttsc_BlockingDistance As String = "Blocking Distance"
    Private ttsc_TimeConstant As String = "Time Constant"
    Private ttsc_TracingVelocity As String = "Tracing Velocity"

    ''' <summary>
    ''' Tooltip fragments for the spectrum series. Those ending in " = " are followed directly by a
    ''' formatted number in C1Chart1_ShowTooltip, and the dashed ones serve as section titles.
    ''' </summary>
    Private tt_DeadZone As String = "-----Dead Zone-----"
    Private tt_Gain As String = "Gain = "
    Private tt_Index As String = "Index = "
    Private tt_Amplitude As String = "Amplitude = "
    Private tt_Plausible_Window As String = "------------Plausible Window------------"
    Private tt_TbfPlausibleWindow As String = "-----TBF Plausible Window-----"
    Private tt_CorrectedSpectrum As String = "---------- Corrected Spectrum ----------"
    Private tt_CorrectedLevelIndex As String = "Corrected Level Index = "
    Private tt_CorrectedDistance As String = "Corrected Distance = "
    Private tt_EmptySpecEnableFALSE As String = "Empty Spectrum Enable = FALSE "
    Private tt_EmptySpecEnableTRUE As String = "Empty Spectrum Enable = TRUE "

    Private tt_Threshold As String = "Threshold"
    Private tt_Distance As String = "Distance = "
    Private tt_CorrectedPeakPosition As String = "Corrected Peak Position"
    Private tt_MaximumPeakPosition As String = "Maximum Peak Position"

    ''' <summary>
    ''' Appended to the header between dashed rules when the converter version hides the plot area.
    ''' It stays empty until SetLanguage supplies the entry.
    ''' </summary>
    Private txt_NoCorrectedSpectrumWHG As String = ""
#End Region

#Region "Constructor & Destructor"
    ''' <summary>
    ''' InitializeComponent must run first, because MyInitialize configures the chart control that
    ''' it creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        MyInitialize()
    End Sub
#End Region

#Region "Implementation of the interface"
    ''' <summary>
    ''' Holds MY_NAME until SetLanguage runs; after that it holds the translated caption.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements IDeviceTrendControl.Caption
        Get
            Return m_Caption
        End Get
    End Property

    Public Sub Close() Implements IDeviceTrendControl.Close
    End Sub

    ''' <summary>
    ''' This control offers no configuration panel, so hosts always receive Nothing.
    ''' </summary>
    Public ReadOnly Property ConfigControl() As System.Windows.Forms.UserControl Implements IDeviceTrendControl.ConfigControl
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ControlName() As String Implements IDeviceTrendControl.ControlName
        Get
            Return MY_NAME
        End Get
    End Property

    ''' <summary>
    ''' Default English text until SetLanguage replaces it with a translated entry.
    ''' </summary>
    Public ReadOnly Property MenuEntry() As String Implements IDeviceTrendControl.MenuEntry
        Get
            Return m_MenuEntry
        End Get
    End Property

    Public Event ScaleChanged As IDeviceTrendControl.ScaleChangedEventHandler Implements IDeviceTrendControl.ScaleChanged

    ''' <summary>
    ''' Besides translating, this resets the axes. Y and Y2 are fixed to 0 to 65535 with AutoMin
    ''' off, Y2 is hidden and both markers are hidden. UpdateControl later narrows only the
    ''' scroll-bar limits to the data. Every GetEntry result overwrites a default English text, so
    ''' calling this again simply retranslates.
    ''' </summary>
    Public Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator) Implements IDeviceTrendControl.SetLanguage
        m_Translator = a_Translator
        m_Caption = m_Translator.GetEntry("cpt_PowerAndCorrectedSpectrum")
        m_MenuEntry = m_Translator.GetEntry("cpt_SpectrumSignals")

        ' Clears the "Sample Number" axis title that MyInitialize set at construction.
        Me.C1Chart1.ChartArea.AxisX.Text = ""
        Me.C1Chart1.ChartArea.AxisY.Min = 0
        Me.C1Chart1.ChartArea.AxisY.Max = 65535
        Me.C1Chart1.ChartArea.AxisY.Origin = 0

        Me.C1Chart1.ChartArea.AxisX.Visible = True
        Me.C1Chart1.ChartArea.AxisY.Visible = True
        Me.C1Chart1.ChartArea.AxisX.AutoMin = True
        Me.C1Chart1.ChartArea.AxisY2.AutoMin = False
        Me.C1Chart1.ChartArea.AxisY2.Min = 0
        Me.C1Chart1.ChartArea.AxisY2.Max = 65535
        Me.C1Chart1.ChartArea.AxisY2.Origin = 0
        Me.C1Chart1.ChartArea.AxisY.AutoMin = False
        Me.C1Chart1.ChartArea.AxisY2.Visible = False

        Me.Marker1.Visible = False
        Me.Marker2.Visible = False

        ' Translate all tooltips.
        Me.ttc_Level = m_Translator.GetEntry("tt_Level")
        Me.ttc_Distance = m_Translator.GetEntry("tt_Distance")
        Me.ttc_Conversion = m_Translator.GetEntry("tt_Conversion")
        Me.ttc_UllageConversion = m_Translator.GetEntry("tt_UllageConversion")
        Me.ttc_Reflection = m_Translator.GetEntry("tt_Reflection")
        Me.ttc_4_20 = m_Translator.GetEntry("tt_4_20")
        Me.ttc_4_20E22 = m_Translator.GetEntry("tt_4_20E22")
        Me.ttc_4_20E3_6 = m_Translator.GetEntry("tt_4_20E3_6")
        Me.ttc_3_8_20_5E22 = m_Translator.GetEntry("tt_3_8_20_5E22")
        Me.ttc_3_8_20_5E3_6 = m_Translator.GetEntry("tt_3_8_20_5E3_6")
        Me.ttc_Tag = m_Translator.GetEntry("tt_Tag")
        Me.ttc_TankHeight = m_Translator.GetEntry("tt_TankHeight")
        Me.ttc_OutputFunction = m_Translator.GetEntry("tt_OutputFunction")
        Me.ttc_OutputRange = m_Translator.GetEntry("tt_OutputRange")
        Me.ttc_MinimumScale = m_Translator.GetEntry("tt_MinimumScale")
        Me.ttc_MaximumScale = m_Translator.GetEntry("tt_MaximumScale")
        Me.ttsc_BlockingDistance = m_Translator.GetEntry("tts_BlockingDistance")
        Me.ttsc_TimeConstant = m_Translator.GetEntry("tts_TimeConstant")
        Me.ttsc_TracingVelocity = m_Translator.GetEntry("tts_TracingVelocity")

        Me.tt_DeadZone = m_Translator.GetEntry("tt_DeadZone")
        Me.tt_Gain = m_Translator.GetEntry("tt_Gain")
        Me.tt_Index = m_Translator.GetEntry("tt_Index")
        Me.tt_Amplitude = m_Translator.GetEntry("tt_Amplitude")
        Me.tt_Plausible_Window = m_Translator.GetEntry("tt_Plausible_Window")
        Me.tt_TbfPlausibleWindow = m_Translator.GetEntry("tt_TbfPlausibleWindow")
        Me.tt_CorrectedSpectrum = m_Translator.GetEntry("tt_CorrectedSpectrum")
        Me.tt_CorrectedLevelIndex = m_Translator.GetEntry("tt_CorrectedLevelIndex")
        Me.tt_CorrectedDistance = m_Translator.GetEntry("tt_CorrectedDistance")
        Me.tt_EmptySpecEnableFALSE = m_Translator.GetEntry("tt_EmptySpecEnableFALSE")
        Me.tt_EmptySpecEnableTRUE = m_Translator.GetEntry("tt_EmptySpecEnableTRUE")

        Me.tt_Threshold = m_Translator.GetEntry("tt_Threshold")
        ' Reads a different key from ttc_Distance. This text is the "Distance = " prefix that
        ' precedes a number, while ttc_Distance names an output function in the header tooltip.
        Me.tt_Distance = m_Translator.GetEntry("ttt_Distance")
        Me.tt_CorrectedPeakPosition = m_Translator.GetEntry("tt_CorrectedPeakPosition")
        Me.tt_MaximumPeakPosition = m_Translator.GetEntry("tt_MaximumPeakPosition")

        Me.txt_NoCorrectedSpectrumWHG = m_Translator.GetEntry("txt_NoCorrSpectrumWHG")
    End Sub

    ''' <summary>
    ''' Draws at once, so the chart reflects the new container without waiting for the host to call
    ''' UpdateControl.
    ''' </summary>
    Public Sub SetTrendContainer(ByVal a_Container As IDeviceTrendContainer) Implements IDeviceTrendControl.SetTrendContainer
        m_TrendContainer = a_Container
        UpdateControl()
    End Sub

    ''' <summary>
    ''' Replots the spectrum of the last sample and recomputes the scroll ranges, then hands off to
    ''' DrawChartLines and PositionLabels. With an empty container it only clears the series and,
    ''' when the version check matches, hides the plot area.
    ''' </summary>
    Public Sub UpdateControl() Implements IDeviceTrendControl.UpdateControl
        If m_TrendContainer.Count > 0 Then

            Dim lastSignals As CDeviceTrendStructures.SAnalogSignal _
                = m_TrendContainer.GetAnalogSignal(m_TrendContainer.Count - 1)
            Dim l_Configuration As CDeviceTrendStructures.SConfiguration = _
                m_TrendContainer.Configuration(m_TrendContainer.Configuration.Length - 1)
            Dim newSpectSignals As CSpectrumDisplay.SSpectSignals
            Dim lastData As CDeviceTrendStructures.SNumericalData _
                = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)

            ' Two bytes form one channel. For example, 1024 bytes give 512 channels, an odd
            ' trailing byte is dropped by the integer division, and a missing field gives 0
            ' channels and an empty array.
            Dim spectrumLength As Integer = If(lastSignals.sigField Is Nothing, 0, lastSignals.sigField.Length \ 2)

            ReDim newSpectSignals.espCmplx(spectrumLength - 1)


            For channel As Integer = 0 To spectrumLength - 1

                ' Channel k comes from bytes 2k and 2k+1, read by BitConverter in the platform
                ' byte order.
                newSpectSignals.espCmplx(channel) = BitConverter.ToUInt16(lastSignals.sigField, channel * 2)
            Next


            ' The series list is rebuilt on every call, so index 0 is always the spectrum series.
            ' The tooltip handler identifies the spectrum by comparing against SeriesList(0).
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Clear()
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries()
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).FillStyle.Color1 = Color.Black
            Me.C1Chart1.ChartGroups.Group0.ShowOutline = False
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Label = "Corrected Spectrum"

            With Me.C1Chart1.Header
                ' The header shows the time stamp of the sample being plotted.
                .Text = Convert.ToString(m_TrendContainer.GetTimeStamp(m_TrendContainer.Count - 1))
                Me.C1Chart1.ChartArea.Visible = True
                ' The length guard keeps Substring(9, 3) in range. When those three characters
                ' read "WHG", the plot area is hidden and the translated message is appended below
                ' the time stamp.
                If m_TrendContainer.GetDeviceConverterVersion().ToString().Length >= 12 Then
                    If (m_TrendContainer.GetDeviceConverterVersion().ToString().Substring(9, 3) = "WHG") Then
                        Me.C1Chart1.ChartArea.Visible = False
                        .Text = String.Concat(.Text, vbLf + vbLf + "---------- " + txt_NoCorrectedSpectrumWHG + " ----------")
                    End If
                End If
            End With

            Dim Value As Integer
            ' With no signal bytes the new series stays empty. The scroll ranges, threshold line
            ' and zones are then left as the previous call set them.
            If lastSignals.sigField IsNot Nothing Then
                MaxAmplitude = 0
                ' X values are the positions 0 to n-1. The tooltip handler depends on this when it
                ' looks up a point index in X.
                For i As Integer = 0 To newSpectSignals.espCmplx.Length - 1
                    Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).X.Add(i)
                    Value = newSpectSignals.espCmplx(i)
                    If Value > MaxAmplitude Then
                        MaxAmplitude = Value
                    End If
                    Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y.Add(Value)
                Next

                ' Converts twice the tank height, divided by the correction factor and plus the
                ' offset, from millimetres into channels. For example, a height of 5 m (code 45)
                ' gives 10000 mm; with factor 1, offset 0 and a line scale of 40 this is 250
                ' channels.
                Me.C1Chart1.ChartArea.AxisX.ScrollBar.Max = ((GetLengthValueInMillimeters(l_Configuration.TankHeight, l_Configuration.LengthUnit)) * 2 / l_Configuration.CorrectionFactor _
                                    + GetLengthValueInMillimeters(l_Configuration.CorrectionOffset, l_Configuration.LengthUnit) _
                                    ) / lastData.fSpectraLinesScale
                ' The cap keeps the scrollable X range within the 512 channels that MyInitialize
                ' and zone 4 assume.
                If C1Chart1.ChartArea.AxisX.ScrollBar.Max > 512 Then Me.C1Chart1.ChartArea.AxisX.ScrollBar.Max = 512
                Me.C1Chart1.ChartArea.AxisX.ScrollBar.Min = 0
                Me.C1Chart1.ChartArea.AxisX.AutoMajor = True
                Me.C1Chart1.ChartArea.AxisY.ScrollBar.Min = 0
                ' At scale 1 the whole Y range is visible, so the current maximum is stored. At
                ' any other scale the stored value is reused, so the zoom keeps its reference
                ' range as new samples arrive.
                If Me.C1Chart1.ChartArea.AxisY.ScrollBar.Scale = 1 Then
                    m_MaxYScrollValueInCurrentRecordingFile = MaxAmplitude
                Else
                    MaxAmplitude = Convert.ToInt32(m_MaxYScrollValueInCurrentRecordingFile)
                End If
                Me.C1Chart1.ChartArea.AxisY.ScrollBar.Max = CDbl(MaxAmplitude)
                Me.C1Chart1.ChartArea.AxisY.AutoMajor = True

                ' The secondary Y scroll bar mirrors the primary one. C1Chart1_PaintPlotArea also
                ' keeps its scale equal to the primary scale.
                Me.C1Chart1.ChartArea.AxisY2.ScrollBar.Min = 0
                Me.C1Chart1.ChartArea.AxisY2.ScrollBar.Max = CDbl(MaxAmplitude)
                Me.C1Chart1.ChartArea.AxisY.AutoMajor = True

                Me.C1Chart1.ChartArea.AxisY.ScrollBar.Visible = True
                Me.C1Chart1.ChartArea.AxisY2.ScrollBar.Visible = True
                Me.C1Chart1.ChartArea.AxisX.ScrollBar.Visible = True

                ' This must come after the scroll bars are set, because PositionLabels reads
                ' AxisY.ScrollBar.Max and the scale to size the zones.
                DrawChartLines()

                PositionLabels()
            End If
        Else
            ' No samples means nothing to plot. Only the series is cleared, and the header and the
            ' zones keep whatever an earlier call left.
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Clear()
            If m_TrendContainer.GetDeviceConverterVersion().ToString().Length >= 12 Then
                If (m_TrendContainer.GetDeviceConverterVersion().ToString().Substring(9, 3) = "WHG") Then
                    Me.C1Chart1.ChartArea.Visible = False
                End If
            End If
        End If
    End Sub
#End Region

#Region "Operations"
    ''' <summary>
    ''' Rebuilds the five alarm zones and the two peak markers from the last numerical data and
    ''' configuration. It returns without changes when the chart or the container is missing or
    ''' holds no samples.
    ''' </summary>
    Private Sub PositionLabels()
        If (Me.C1Chart1 IsNot Nothing) AndAlso (Me.m_TrendContainer IsNot Nothing) AndAlso (Me.m_TrendContainer.Count > 0) Then
            Dim l_Label As C1.Win.C1Chart.Label
            Dim l_Configuration As CDeviceTrendStructures.SConfiguration
            Dim lastData As CDeviceTrendStructures.SNumericalData

            l_Configuration = Me.m_TrendContainer.Configuration(m_TrendContainer.Configuration.Length - 1)

            ' When the view is zoomed below the scroll maximum, the zones are cut to the visible
            ' top. For example, AxisY.Max 20000.6 against a scroll maximum of 40000 gives
            ' MaxAmplitude 20001. The scale-1 check below runs afterwards and wins when it
            ' applies.
            If Convert.ToInt32(Me.C1Chart1.ChartArea.AxisY.Max) < Me.C1Chart1.ChartArea.AxisY.ScrollBar.Max Then
                MaxAmplitude = Convert.ToInt32(Me.C1Chart1.ChartArea.AxisY.Max)
            End If

            lastData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)

            If Me.C1Chart1.ChartArea.AxisY.ScrollBar.Scale = 1 Then
                MaxAmplitude = Convert.ToInt32(m_MaxYScrollValueInCurrentRecordingFile)
            End If
            ' on ajoute la zone de plage d'amplitude courante
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones.Clear()

            '-------------------------------------
            'Search Window zone (start)
            '-------------------------------------
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones.AddNewZone()
            ' Zones are addressed by position. Clear followed by exactly this order of AddNewZone
            ' calls is what makes indices 0 to 4 match the blocks below, so moving or removing a
            ' block would restyle the wrong zone.
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(0).BackColor = System.Drawing.Color.Transparent
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(0).ForeColor = System.Drawing.Color.Blue
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(0).LowerExtent = 0
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(0).Shape = C1.Win.C1Chart.AlarmZoneShapeEnum.Rectangle
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(0).PatternVisible = False
            ' Zone 0 spans the search window horizontally and rises from 0 to MaxAmplitude
            ' vertically.
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(0).UpperExtent = MaxAmplitude
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(0).NearExtent = Convert.ToInt32(lastData.usSearchWindowStartIndex)
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(0).FarExtent = Convert.ToInt32(lastData.usSearchWindowEndIndex)
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(0).Visible = True
            '-------------------------------------
            'Search Window zone (stop)
            '-------------------------------------


            '-------------------------------------
            'Plausible Window zone (start)
            '-------------------------------------
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones.AddNewZone()
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(1).BackColor = System.Drawing.Color.Transparent
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(1).ForeColor = System.Drawing.Color.Orange
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(1).LowerExtent = 0
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(1).Shape = C1.Win.C1Chart.AlarmZoneShapeEnum.Rectangle
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(1).PatternStyle = System.Drawing.Drawing2D.HatchStyle.Percent20
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(1).PatternVisible = True
            ' Sits 0.2 below MaxAmplitude, so its top edge does not coincide with zones 0, 3 and
            ' 4.
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(1).UpperExtent = MaxAmplitude - 0.2
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(1).NearExtent = Convert.ToInt32(lastData.usPlausibleWindowStartIndex)
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(1).FarExtent = Convert.ToInt32(lastData.usPlausibleWindowEndIndex)
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(1).Visible = True
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(1).Name = "Plausible Window"
            '-------------------------------------
            'Plausible Window zone (stop)
            '-------------------------------------


            '-------------------------------------
            'TBF Plausible Window zone (start)
            '-------------------------------------
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones.AddNewZone()
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(2).BackColor = System.Drawing.Color.Transparent
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(2).ForeColor = System.Drawing.Color.Green
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(2).LowerExtent = 0
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(2).Shape = C1.Win.C1Chart.AlarmZoneShapeEnum.Rectangle
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(2).PatternStyle = System.Drawing.Drawing2D.HatchStyle.Percent20
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(2).PatternVisible = True
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(2).UpperExtent = MaxAmplitude - 0.2
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(2).NearExtent = Convert.ToInt32(lastData.usTBFPlausWinStartIndex)
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(2).FarExtent = Convert.ToInt32(lastData.usTBFPlausWinEndIndex)
            ' The TBF zone is always sized but shown only for measuring modes 1 and 2. The tooltip
            ' handler uses the same mode test to skip TBF text in mode 0.
            If l_Configuration.MeasuringMode = 1 Or l_Configuration.MeasuringMode = 2 Then
                Me.C1Chart1.ChartArea.PlotArea.AlarmZones(2).Visible = True
            Else
                Me.C1Chart1.ChartArea.PlotArea.AlarmZones(2).Visible = False
            End If

            '-------------------------------------
            'TBF Plausible Window zone (stop)
            '-------------------------------------


            '-------------------------------------
            'Corrected Search Window zone (start)
            '-------------------------------------
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones.AddNewZone()
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(3).BackColor = System.Drawing.Color.Transparent
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(3).ForeColor = System.Drawing.Color.Gray
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(3).LowerExtent = 0
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(3).Shape = C1.Win.C1Chart.AlarmZoneShapeEnum.Rectangle
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(3).PatternStyle = System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(3).PatternVisible = True
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(3).UpperExtent = MaxAmplitude
            ' Zone 3 shades everything left of the search window, from channel 0 up to its start
            ' index.
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(3).NearExtent = 0
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(3).FarExtent = Convert.ToInt32(lastData.usSearchWindowStartIndex)

            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(3).Visible = True
            '-------------------------------------
            'Corrected Search Window zone (stop)
            '-------------------------------------


            '-------------------------------------
            'Corrected Search Window Blocking Distance zone (start)
            '-------------------------------------
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones.AddNewZone()
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(4).BackColor = System.Drawing.Color.Transparent
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(4).ForeColor = System.Drawing.Color.Gray
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(4).LowerExtent = 0
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(4).Shape = C1.Win.C1Chart.AlarmZoneShapeEnum.Rectangle
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(4).PatternStyle = System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(4).PatternVisible = True
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(4).UpperExtent = MaxAmplitude
            ' Zone 4 shades everything right of the active window up to channel 512. In modes 1
            ' and 2 it starts at the TBF window end, and otherwise at the search window end.
            If l_Configuration.MeasuringMode = 1 Or l_Configuration.MeasuringMode = 2 Then
                ' Time before Flight Measuring Mode: Calculate distance values from blocking distance.
                Me.C1Chart1.ChartArea.PlotArea.AlarmZones(4).NearExtent = Convert.ToInt32(lastData.usTBFPlausWinEndIndex)
            Else
                ' Standard Measuring Mode : Keep distance values.
                Me.C1Chart1.ChartArea.PlotArea.AlarmZones(4).NearExtent = Convert.ToInt32(lastData.usSearchWindowEndIndex)
            End If
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(4).FarExtent = 512
            Me.C1Chart1.ChartArea.PlotArea.AlarmZones(4).Visible = True
            '-------------------------------------
            'Corrected Search Window Blocking Distance zone (stop)
            '-------------------------------------


            ' Division request by 100 because we will have a value with 2 digits after comma. 

            m_PeakIndex = Convert.ToInt32(lastData.usMaxiPeakIndex)
            ' The corrected index arrives in hundredths. For example, 12345 becomes 123.45, while
            ' the maximum-peak index is used unscaled.
            m_CorrectedPeakIndex = Convert.ToInt32(lastData.usCorrectedPeakIndex) / 100

            Me.C1Chart1.ChartArea.Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Empty

            Dim cpt_px As Single
            Dim cpt_py As Single

            ' efface toutes les labels

            Me.C1Chart1.ChartLabels.LabelsCollection.Clear()
            ' The label collection was just cleared, so each call holds at most the two peak
            ' markers added below.
            Me.C1Chart1.ChartArea.Margins.Left = 0
            Me.C1Chart1.ChartArea.Margins.Top = 0

            '-------------------------------------
            'Maximum Peak Position (start)
            '-------------------------------------
            ' on affiche le pic max 1 
            ' ajoute la valeur du pic
            If Me.C1Chart1.ChartGroups.Group0.DataCoordToCoord(m_PeakIndex, 0, cpt_px, cpt_py) = True Then

                ' A marker is added only when DataCoordToCoord can map the peak index to a pixel
                ' position; otherwise this peak gets no marker.
                l_Label = Me.C1Chart1.ChartLabels.LabelsCollection.AddNewLabel
                l_Label.Text = " "

                With l_Label.Style
                    .BackColor = System.Drawing.Color.Blue
                End With

                l_Label.AttachMethod = C1.Win.C1Chart.AttachMethodEnum.Coordinate
                l_Label.Visible = True
                ' Only X follows the peak. Y is a fixed 20 pixels below the header, whatever the
                ' amplitude, so the marker stays at the top of the plot.
                l_Label.AttachMethodData.X = CDbl(cpt_px)
                l_Label.AttachMethodData.Y = CDbl(Me.C1Chart1.Header.Location.Y + Me.C1Chart1.Header.Size.Height + 20)
                l_Label.Connected = False
                l_Label.Offset = 10

                'point d'attachement
                l_Label.Compass = C1.Win.C1Chart.LabelCompassEnum.North

                l_Label.TooltipText = Me.tt_MaximumPeakPosition
            End If
            '-------------------------------------
            'Maximum Peak Position (stop)
            '-------------------------------------


            '-------------------------------------
            'Corrected Peak Position (start)
            '-------------------------------------
            ' on affiche le pic max 2
            ' ajoute la valeur du pic
            If Me.C1Chart1.ChartGroups.Group0.DataCoordToCoord(m_CorrectedPeakIndex, 0, cpt_px, cpt_py) = True Then
                l_Label = Me.C1Chart1.ChartLabels.LabelsCollection.AddNewLabel
                l_Label.Text = " "

                With l_Label.Style
                    .BackColor = System.Drawing.Color.Orange
                End With

                l_Label.AttachMethod = C1.Win.C1Chart.AttachMethodEnum.Coordinate
                l_Label.Visible = True
                l_Label.AttachMethodData.X = CDbl(cpt_px)
                ' Sits 5 pixels lower than the maximum-peak marker, so both remain distinguishable
                ' when the two indices map to nearby pixels.
                l_Label.AttachMethodData.Y = CDbl(Me.C1Chart1.Header.Location.Y + Me.C1Chart1.Header.Size.Height + 25)
                l_Label.Connected = False
                l_Label.Offset = 1

                'point d'attachement
                l_Label.Compass = C1.Win.C1Chart.LabelCompassEnum.North
                l_Label.TooltipText = Me.tt_CorrectedPeakPosition
            End If
            '-------------------------------------
            'Corrected Peak Position (stop)
            '-------------------------------------
        End If
    End Sub

    ''' <summary>
    ''' Draws the threshold of the last sample as a flat line in Group1. It has 511 points, at X
    ''' values 0 to 510, all with the same Y. The line is rebuilt from scratch on each call.
    ''' </summary>
    Private Sub DrawChartLines()
        If m_TrendContainer.Count > 0 Then
            Dim i As Integer
            Dim lastData As CDeviceTrendStructures.SNumericalData

            lastData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)

            ' ajoute le seuil de discrimination
            Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList.Clear()
            Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList.AddNewSeries()
            Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList(0).LineStyle.Color = Color.Violet
            Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList(0).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
            Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList(0).X.Clear()
            Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList(0).Y.Clear()
            For i = 0 To 510
                ' 510 parce que 256*2 afin d'avoir une ligne  à tous les deux indices
                Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList(0).X.Add(i)
                Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList(0).Y.Add(m_RC.UInt16ToInt(lastData.usThresholdUp))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Applies the same factors as GetLengthValueInMillimeters for codes 44, 45, 47, 48 and 49. Any
    ''' other code falls through the Select and returns the Double default of 0.
    ''' </summary>
    Private Function GetParameterValueInMillimeter(ByVal a_Value As Double, ByVal a_HartUnitCode As Integer) As Double
        Select Case a_HartUnitCode
            'm
            Case 45
                Return a_Value * 1000
                'dm
            Case 48
                Return a_Value * 10
                'inch
            Case 47
                Return a_Value * 25.4
                'feet
            Case 44
                Return a_Value * 304.8
                'mm
            Case 49
                Return a_Value
        End Select
    End Function

    Public Sub UpdateControlSettings() Implements IDeviceTrendControl.UpdateControlSettings
    End Sub

#End Region

#Region "Events"
    ''' <summary>
    ''' Raised from C1Chart1_MouseMove with the mouse pixel position and the matching data
    ''' coordinates of Group0.
    ''' </summary>
    Public Event MouseOverChart(ByVal a_pX As Integer, ByVal a_pY As Integer, _
                                ByVal a_dX As Double, ByVal a_dY As Double)
#End Region

#Region "Handlers"
    ''' <summary>
    ''' A full UpdateControl is needed because the scroll range, the zones and the tooltips all
    ''' derive from the configuration.
    ''' </summary>
    Private Sub ConfigurationChanged()
        UpdateControl()
    End Sub
#End Region

#Region "Tool Functions"

    ''' <summary>
    ''' Scales a length by its unit code into millimetres. For example, 2.5 with code 44 gives 762.
    ''' An unlisted code returns the Double default of 0, which callers then use as a length.
    ''' </summary>
    Private Function GetLengthValueInMillimeters(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double
        Select Case a_unitCode
            '-------------------------------------
            ' Length values (start).
            '-------------------------------------
            ' Feets (cf)
            Case 44
                Return a_value * 304.8
                ' Meters (cm)
            Case 45
                Return a_value * 1000
                ' Inches (cf)
            Case 47
                Return a_value * 25.4
                ' Decimeters (cf)
            Case 48
                Return a_value * 10
                ' Milimeters (cf)
            Case 49
                Return a_value * 1
        End Select
    End Function


    ''' <summary>
    ''' The unit of the result depends on the code. Volume codes 40 to 43, 46 and 112 give litres,
    ''' length codes give the same millimetre values as GetLengthValueInMillimeters, and the other
    ''' listed codes apply their own factors. An unlisted code returns 0.
    ''' </summary>
    Private Function GetVolumeValueInLiter(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double
        Select Case a_unitCode
            '-------------------------------------
            ' Volume values (start).
            '-------------------------------------
            ' US Gallons (UG).
            Case 40
                Return a_value * 3.785411784
                ' Liters (L).
            Case 41
                Return a_value * 1
                ' Imperial gallons (GI).
            Case 42
                Return a_value * 4.54609
                ' Cubic meters (M3).
            Case 43
                Return a_value * 1000
                ' Barrels (42 US gallons) (BA).
            Case 46
                Return a_value * 158.98284
                ' Barrels (31 US gallons) (BB).
            Case 112
                Return a_value * 28.3168466

            '-------------------------------------
            ' Length values (start).
            '-------------------------------------
            ' Feets (cf).
            Case 44
                ' These length codes repeat GetLengthValueInMillimeters exactly, so a length unit
                ' passed here yields millimetres, not litres.
                Return a_value * 304.8
                ' Meters (cm).
            Case 45
                Return a_value * 1000
                ' Inches (cf).
            Case 47
                Return a_value * 25.4
                ' Decimeters (cf).
            Case 48
                Return a_value * 10
                ' Milimeters (cf).
            Case 49
                Return a_value * 1

                ' Cubic decimeters or Liters (cf).
            Case 19
                Return a_value * 1000
                ' Cubic feets (cf).
            Case 130
                Return a_value * 28.3168466
                ' Tones or cubic meters (cf).
            Case 61
                Return a_value * 1
                ' kg.
            Case 62
                Return a_value * 1000

                ' kPa.
            Case 65
                Return a_value * 1016.0469
                ' mbar
            Case 64
                Return a_value * 907.18
        End Select
    End Function
#End Region

#Region "Tooltip and Scroll synchronization"
    ''' <summary>
    ''' Builds tooltip text according to the element under the mouse: the spectrum series, the
    ''' header or the threshold line. With no samples, or for any other sender, the tooltip text is
    ''' left untouched.
    ''' </summary>
    Private Sub C1Chart1_ShowTooltip(ByVal sender As Object, ByVal e As C1.Win.C1Chart.ShowTooltipEventArgs) _
                                              Handles C1Chart1.ShowTooltip
        ' These C-style patterns are embedded as custom format strings, which only
        ' CAnsiCFormatProvider interprets. They request zero, one or two decimals.
        Dim l_stringIntegerFormat As String = "%5.0lf"
        Dim l_stringDoubleFormat As String = "%5.1lf"
        Dim l_stringDecimalFormat As String = "%5.2lf"
        Dim sLevel As String
        Dim sConversionUnit As String
        Dim l_OutputFunction As String = ""
        Dim l_OutputConversion As String = ""

        If (Me.m_TrendContainer.Count > 0) Then
            Dim l_Configuration As CDeviceTrendStructures.SConfiguration
            l_Configuration = Me.m_TrendContainer.Configuration(m_TrendContainer.Configuration.Length - 1)
            Dim lastData As CDeviceTrendStructures.SNumericalData
            lastData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)

            If sender.Equals(Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0)) Then 'or inputData
                Dim GainCorrectedIndex As Integer
                Dim Amplitude As Integer
                Dim grp As C1.Win.C1Chart.ChartGroup

                Dim distance As Double

                grp = Me.C1Chart1.ChartGroups.Group0 'inputData
                'algo de distance pseudo-continue
                GainCorrectedIndex = Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).X.IndexOf(e.PointIndex)

                Amplitude = Convert.ToUInt16(Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(GainCorrectedIndex))

                ' Measurement settings in mm.
                Dim l_Target As Double
                ' Despite its name, this is a "tooltip already written" flag. Any matching window
                ' block sets it, and the generic text is used only when it is still False.
                Dim l_MeasuringMode As Boolean = False
                Dim l_Div As Double
                Dim l_Pipe As Double
                Dim l_CorrectedFactor As Double
                Dim l_ConstantSoundSpeed As Double

                ' DENSITY CORRECTION
                If ((l_Configuration.AntennaType = 1) Or (l_Configuration.AntennaType = 0)) Then
                    ' PTFE Material - default constant setting.
                    l_ConstantSoundSpeed = 0.03106657595854922
                Else
                    ' Celcon Material - constant setting.
                    l_ConstantSoundSpeed = 0.03294422615384615
                End If

                ' The target offset starts as the configured correction offset in millimetres. The
                ' antenna and distance-piece steps below add to it before the distance is
                ' computed.
                l_Target = GetLengthValueInMillimeters(l_Configuration.CorrectionOffset, l_Configuration.LengthUnit)
                l_Pipe = GetLengthValueInMillimeters(l_Configuration.PipeDiameter, l_Configuration.LengthUnit)
                ' The pipe step below may reduce this factor. The distance is then (index * line
                ' scale - target) * factor; for example, index 100, scale 40, target 200 and
                ' factor 1 give 3800 mm.
                l_CorrectedFactor = l_Configuration.CorrectionFactor

                ' ANTENNA EXTENSION
                If (Convert.ToDouble(l_Configuration.AntennaExtension) > 0) Then
                    ' configure l antenna calibration
                    If ((l_Configuration.AntennaType = 1)) Then
                        ' For antenna type 1 this adds about 0.483 times the extension, so an
                        ' extension of 100 adds 48.3. The extension is added as it is, without
                        ' unit conversion.
                        l_Div = Math.Sqrt(2.2) - 1 'density is fixed to 1.2*1.8=>ok for plastic antennas
                        l_Target += l_Div * Convert.ToDouble(l_Configuration.AntennaExtension)
                    Else
                        ' cas antenna widen
                        l_Div = l_ConstantSoundSpeed / 0.037399999999999996 'real density
                        ' Only a ratio below 1 contributes, which also keeps the square root real.
                        ' A ratio of 0.6 gives 1 / sqrt(0.64) = 1.25, so an extension of 100 adds
                        ' 25.
                        If (l_Div < 1) Then
                            l_Div = 1 / Math.Sqrt(1 - l_Div * l_Div)
                            l_Target += (l_Div - 1) * Convert.ToDouble(l_Configuration.AntennaExtension)
                        End If
                    End If
                End If

                ' DISTANCEPIECE
                If (Convert.ToDouble(l_Configuration.DistancePiece) > 0) Then
                    ' Unlike the antenna step, the full factor is added here, not the factor minus
                    ' 1. With a ratio of 0.6, a distance piece of 100 adds 125.
                    l_Div = l_ConstantSoundSpeed / 0.037399999999999996 'real density
                    If (l_Div < 1) Then
                        l_Div = 1 / Math.Sqrt(1 - l_Div * l_Div)
                        l_Target += l_Div * Convert.ToDouble(l_Configuration.DistancePiece)
                    End If
                End If

                ' PIPE DIAMETER
                If (l_Configuration.PipeEnable = 1) AndAlso (l_Pipe > 0) Then
                    ' The pipe > 0 guard prevents division by zero. A ratio of 0.6 multiplies the
                    ' correction factor by sqrt(0.64) = 0.8, and a ratio of 1 or more leaves the
                    ' factor unchanged.
                    l_Div = l_ConstantSoundSpeed * 1000 / (1.7 * l_Pipe)
                    If l_Div < 1 Then
                        l_Div = System.Math.Sqrt(1 - l_Div * l_Div)
                        l_CorrectedFactor = l_Configuration.CorrectionFactor * l_Div
                    End If
                End If

                ' DISTANCE
                ' we compute distance.
                distance = ((GainCorrectedIndex * lastData.fSpectraLinesScale) - l_Target) * l_CorrectedFactor

                ' GAIN CORRECTED INDEX
                If GainCorrectedIndex <= Convert.ToInt32(lastData.usSearchWindowStartIndex) Then
                    ' Good !!
                    e.TooltipText = tt_DeadZone + vbLf _
                        + tt_Gain + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringIntegerFormat & "}", lastData.usActualGain) + vbLf _
                        + tt_Index + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringIntegerFormat & "}", GainCorrectedIndex) + vbLf _
                        + tt_Amplitude + Amplitude.ToString()
                    ' Channels at or before the search window start are labelled dead zone. The
                    ' later window blocks may still overwrite this text, because each match
                    ' replaces e.TooltipText.
                    l_MeasuringMode = True
                End If

                ' CORRECTED PLAUSIBLE WINDOW.
                If (l_Configuration.MeasuringMode <> 2) _
                    AndAlso (GainCorrectedIndex >= Convert.ToInt32(lastData.usPlausibleWindowStartIndex)) _
                    AndAlso (GainCorrectedIndex <= Convert.ToInt32(lastData.usPlausibleWindowEndIndex)) Then
                    ' Good !!
                    e.TooltipText = tt_Plausible_Window + vbLf _
                        + tt_Gain + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringIntegerFormat & "}", lastData.usActualGain) + vbLf _
                        + tt_Index + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringIntegerFormat & "}", GainCorrectedIndex) + vbLf _
                        + tt_Amplitude + Amplitude.ToString() + vbLf _
                        + tt_Distance + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDoubleFormat & "}", distance) + " mm" + vbLf + "-------------------------------------------- " + vbLf _
                        + tt_CorrectedLevelIndex + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDecimalFormat & "}", Convert.ToDouble(lastData.usCorrectedPeakIndex) / 100) + vbLf _
                        + tt_CorrectedDistance + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDoubleFormat & "}", lastData.valDistance) + " mm"
                    ' Skipped in mode 2. This block adds the computed distance and the device's
                    ' corrected index (hundredths divided by 100) and distance. It overwrites the
                    ' dead-zone text when the windows overlap.
                    l_MeasuringMode = True
                End If

                ' TBF PLAUSIBLE WINDOW.
                If (l_Configuration.MeasuringMode <> 0) _
                    AndAlso (GainCorrectedIndex >= Convert.ToInt32(lastData.usTBFPlausWinStartIndex)) _
                    AndAlso (GainCorrectedIndex <= Convert.ToInt32(lastData.usTBFPlausWinEndIndex)) Then
                    ' Good !!
                    e.TooltipText = tt_TbfPlausibleWindow + vbLf _
                        + tt_Gain + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringIntegerFormat & "}", lastData.usActualGain) + vbLf _
                        + tt_Index + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringIntegerFormat & "}", GainCorrectedIndex) + vbLf _
                        + tt_Amplitude + Amplitude.ToString()
                    ' Checked last, so inside the TBF window this text wins over both earlier
                    ' blocks. It is skipped in mode 0.
                    l_MeasuringMode = True
                End If

                ' Generic text used only outside all three windows. It includes the computed
                ' distance, which may be negative for channels before the target offset.
                If l_MeasuringMode = False Then
                    e.TooltipText = tt_Amplitude + Amplitude.ToString() + vbLf _
                        + tt_Gain + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringIntegerFormat & "}", lastData.usActualGain) + vbLf _
                        + tt_Index + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringIntegerFormat & "}", GainCorrectedIndex) + vbLf _
                        + tt_Distance + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDoubleFormat & "}", distance) + " mm" + vbLf
                End If

                grp = Nothing
            ElseIf sender.Equals(Me.C1Chart1.Header) Then
                'Tooltip of Chart Header.
                sConversionUnit = ""
                sLevel = ""
                ' The header tooltip summarizes the last configuration. Lengths appear in
                ' millimetres, converted volumes in litres, and reflection in percent taken
                ' unconverted.
                Dim sConversionUnitType As String = ""
                Dim l_ScaleMin As Double
                Dim l_ScaleMax As Double

                ' Chart Header tooltip modified with Decimal type to limitate Screen size and give a more readable tooltip.
                sConversionUnitType = " mm"

                ' OUTPUT FUNCTION.
                Select Case l_Configuration.OutputFct
                    ' Off.
                    Case 0
                        ' An OutputFct outside 0 to 5 matches no case, which leaves the function
                        ' name empty and both scale limits at 0.
                        l_OutputFunction = "Off"
                        l_ScaleMax = 0
                        l_ScaleMin = 0
                        ' LEVEL
                    Case 1
                        l_OutputFunction = ttc_Level
                        l_ScaleMax = GetLengthValueInMillimeters(l_Configuration.CurrentScale_Max, l_Configuration.LengthUnit)
                        l_ScaleMin = GetLengthValueInMillimeters(l_Configuration.CurrentScale_Min, l_Configuration.LengthUnit)
                        ' Distance.
                    Case 2
                        l_OutputFunction = ttc_Distance
                        l_ScaleMax = GetLengthValueInMillimeters(l_Configuration.CurrentScale_Max, l_Configuration.LengthUnit)
                        l_ScaleMin = GetLengthValueInMillimeters(l_Configuration.CurrentScale_Min, l_Configuration.LengthUnit)
                        ' Conversion.
                    Case 3
                        l_OutputFunction = ttc_Conversion
                        sConversionUnitType = " L"
                        l_ScaleMax = GetVolumeValueInLiter(l_Configuration.CurrentScale_Max, l_Configuration.ConversionUnit)
                        l_ScaleMin = GetVolumeValueInLiter(l_Configuration.CurrentScale_Min, l_Configuration.ConversionUnit)
                        ' UllageConversion.
                    Case 4
                        l_OutputFunction = ttc_UllageConversion
                        sConversionUnitType = " L"
                        l_ScaleMax = GetVolumeValueInLiter(l_Configuration.CurrentScale_Max, l_Configuration.ConversionUnit)
                        l_ScaleMin = GetVolumeValueInLiter(l_Configuration.CurrentScale_Min, l_Configuration.ConversionUnit)
                        ' Reflection.
                    Case 5
                        l_OutputFunction = ttc_Reflection
                        sConversionUnitType = " %"
                        l_ScaleMax = l_Configuration.CurrentScale_Max
                        l_ScaleMin = l_Configuration.CurrentScale_Min
                End Select

                ' OUTPUT RANGE.
                l_OutputConversion = ""
                ' Ranges are coded as single bits 1, 2, 4, 8 and 16. Any other value, including 0
                ' or a combination such as 3, leaves the range text empty.
                Select Case l_Configuration.OutputRange
                    ' 4-20.
                    Case 1
                        l_OutputConversion = ttc_4_20
                        ' 4-20 E22
                    Case 2
                        l_OutputConversion = ttc_4_20E22
                        ' 4-20 E3.6
                    Case 4
                        l_OutputConversion = ttc_4_20E3_6
                        ' 3.8-20.5 E22
                    Case 8
                        l_OutputConversion = ttc_3_8_20_5E22
                        ' 3.8-20.5 E3.6
                    Case 16
                        l_OutputConversion = ttc_3_8_20_5E3_6
                End Select

                ' The two branches build identical text except for the final line, which reports
                ' whether the empty spectrum is enabled.
                If (l_Configuration.EmptySpectrumEnable = 0) Then
                    e.TooltipText = ttc_Tag + l_Configuration.Tag _
                            + vbLf + "--------------------------------------------------------------" + vbLf _
                            + ttc_TankHeight + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDoubleFormat & "}", GetLengthValueInMillimeters(l_Configuration.TankHeight, l_Configuration.LengthUnit)) + " mm" + vbLf _
                            + ttc_OutputFunction + l_OutputFunction + vbLf _
                            + ttc_OutputRange + l_OutputConversion + vbLf _
                            + ttc_MinimumScale + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDoubleFormat & "}", l_ScaleMin) + sConversionUnitType + vbLf _
                            + ttc_MaximumScale + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDoubleFormat & "}", l_ScaleMax) + sConversionUnitType + vbLf _
                            + ttsc_BlockingDistance + " = " + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDoubleFormat & "}", GetLengthValueInMillimeters(l_Configuration.BlockingDistance, l_Configuration.LengthUnit)) + " mm" + vbLf _
                            + ttsc_TimeConstant + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDoubleFormat & "}", l_Configuration.TimeConstant) + " s" + vbLf _
                            + ttsc_TracingVelocity + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDoubleFormat & "}", l_Configuration.TracingVelocity) + " m/mn" + vbLf + vbLf _
                            + "--------------------------------------------------------------" + vbLf _
                            + tt_CorrectedSpectrum + vbLf _
                            + tt_EmptySpecEnableFALSE
                Else
                    e.TooltipText = ttc_Tag + l_Configuration.Tag _
                                  + vbLf + "--------------------------------------------------------------" + vbLf _
                                  + ttc_TankHeight + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDoubleFormat & "}", GetLengthValueInMillimeters(l_Configuration.TankHeight, l_Configuration.LengthUnit)) + " mm" + vbLf _
                                  + ttc_OutputFunction + l_OutputFunction + vbLf _
                                  + ttc_OutputRange + l_OutputConversion + vbLf _
                                  + ttc_MinimumScale + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDoubleFormat & "}", l_ScaleMin) + sConversionUnitType + vbLf _
                                  + ttc_MaximumScale + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDoubleFormat & "}", l_ScaleMax) + sConversionUnitType + vbLf _
                                  + ttsc_BlockingDistance + " = " + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDoubleFormat & "}", GetLengthValueInMillimeters(l_Configuration.BlockingDistance, l_Configuration.LengthUnit)) + " mm" + vbLf _
                                  + ttsc_TimeConstant + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDoubleFormat & "}", l_Configuration.TimeConstant) + " s" + vbLf _
                                  + ttsc_TracingVelocity + String.Format(New CAnsiCFormatProvider(), "{0:" & l_stringDoubleFormat & "}", l_Configuration.TracingVelocity) + " m/mn" + vbLf + vbLf _
                                  + "--------------------------------------------------------------" + vbLf _
                                  + tt_CorrectedSpectrum + vbLf _
                                  + tt_EmptySpecEnableTRUE
                End If
            ElseIf sender.Equals(Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList(0)) Then 'or thresholdData
                ' The threshold series shows only a fixed label and no values.
                e.TooltipText = tt_Threshold
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pointer positions are reported only when ChartRegionFromCoord returns 9. There they are
    ''' converted to Group0 data coordinates and raised through MouseOverChart.
    ''' </summary>
    Private Sub C1Chart1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles C1Chart1.MouseMove
        ' renvoie la position x,y par rapport à l'origine du plot area
        Dim l_X As Double
        Dim l_Y As Double
        If Me.C1Chart1.ChartRegionFromCoord(e.X, e.Y) = 9 Then
            Dim grp As C1.Win.C1Chart.ChartGroup
            grp = Me.C1Chart1.ChartGroups.Group0
            grp.CoordToDataCoord(e.X, e.Y, l_X, l_Y)
            grp = Nothing
            RaiseEvent MouseOverChart(e.X, e.Y, l_X, l_Y)
        End If
    End Sub
#End Region

#Region "Synchronization"
    ''' <summary>
    ''' Lets a pan go ahead only within the scroll-bar limits, and requests a refresh of the zones
    ''' in every case.
    ''' </summary>
    Private Sub C1Chart1_Transform(ByVal sender As Object, ByVal e As C1.Win.C1Chart.TransformEventArgs) Handles C1Chart1.Transform
        Dim ar As C1.Win.C1Chart.Area
        Dim dMinDiffPlug As Double
        Dim dMinDiffDefault As Double
        Dim dMaxDiffPlug As Double
        Dim dMaxDiffDefault As Double
        ar = Me.C1Chart1.ChartArea

        With ar
            dMinDiffPlug = .AxisX.Min - e.MinX
            dMinDiffDefault = .AxisX.Max - e.MaxX

            dMaxDiffPlug = .AxisY.Min - e.MinY
            dMaxDiffDefault = .AxisY.Max - e.MaxY

            ' Equal shifts of the minimum and maximum mean the range moved without resizing, as in
            ' a pan. For example, X moving from 0 to 100 to 10 to 110 gives -10 on both sides, and
            ' it is cancelled if the scroll maximum is 100.
            If ((System.Math.Abs(dMinDiffPlug - dMinDiffDefault) < 0.00001) = True) And ((System.Math.Abs(dMaxDiffPlug - dMaxDiffDefault) < 0.00001) = True) Then

                e.Cancel = (e.MinX < .AxisX.ScrollBar.Min) _
                        Or (e.MaxX > .AxisX.ScrollBar.Max) Or (e.MinY < .AxisY.ScrollBar.Min) Or (e.MaxY > .AxisY.ScrollBar.Max)
            End If
        End With
        ar = Nothing
        ' Set even when the transform was cancelled. The next plot-area paint then reruns
        ' UpdateControl.
        m_IsUpdateOfAlarmAreaToDo = True
    End Sub

    Private Sub C1Chart1_PaintPlotArea(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles C1Chart1.PaintPlotArea

        ' Keeps the hidden secondary axis zoomed like the primary one on every plot-area paint.
        Me.C1Chart1.ChartArea.AxisY2.ScrollBar.Scale = Me.C1Chart1.ChartArea.AxisY.ScrollBar.Scale
        If m_IsUpdateOfAlarmAreaToDo = True Then
            ' The flag is cleared only after the update. UpdateControl does not set it again, so
            ' each transform causes one rebuild.
            UpdateControl()
            m_IsUpdateOfAlarmAreaToDo = False
        End If

    End Sub
#End Region

#Region " My Initialize "
    ''' <summary>
    ''' Construction-time defaults. The X range 0 to 511 matches the 512-channel cap in
    ''' UpdateControl, and the wide Y range holds any 16-bit amplitude.
    ''' </summary>
    Private Sub MyInitialize()
        Me.C1Chart1.ChartArea.AxisX.Text = "Sample Number"
        Me.C1Chart1.ChartArea.AxisY.Text = ""
        'default scale
        Me.C1Chart1.ChartArea.AxisY.Min = 0
        Me.C1Chart1.ChartArea.AxisY.Max = 65535
        Me.C1Chart1.ChartArea.AxisY2.Min = 0
        Me.C1Chart1.ChartArea.AxisY2.Max = 65535
        Me.C1Chart1.ChartArea.AxisX.Min = 0
        Me.C1Chart1.ChartArea.AxisX.Max = 511

        'tooltip
        Me.C1Chart1.ToolTip.Enabled = True
        ' Tooltips appear without delay and stay up to 20 seconds, which leaves time to read the
        ' long header summary.
        Me.C1Chart1.ToolTip.AutomaticDelay = 400
        Me.C1Chart1.ToolTip.AutoPopDelay = 20000
        Me.C1Chart1.ToolTip.InitialDelay = 0
        Me.C1Chart1.ToolTip.ReshowDelay = 0

        Me.C1Chart1.Header.Visible = True

    End Sub


#End Region

#Region " Drawing and Paint Functions "
    ''' <summary>
    ''' Repositions labels only when something they depend on changed. The ElseIf chain handles one
    ''' change per paint, and later paints catch the remaining changes.
    ''' </summary>
    Private Sub C1Chart1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles C1Chart1.Paint
        If (Me.m_TrendContainer.Count > 0) Then
            ' A new sample also records the current plot size but not the axis maxima. A changed
            ' maximum therefore triggers one more PositionLabels on a following paint.
            If m_Currentblock <> Me.m_TrendContainer.Count Then
                m_Currentblock = m_TrendContainer.Count
                m_CurrentWidth = Me.C1Chart1.ChartArea.Size.Width
                m_CurrentHeight = Me.C1Chart1.ChartArea.Size.Height
                PositionLabels()
            ElseIf Me.m_CurrentYMax <> Me.C1Chart1.ChartArea.AxisY.Max Then
                m_CurrentYMax = Me.C1Chart1.ChartArea.AxisY.Max
                PositionLabels()
            ElseIf Me.m_CurrentXMax <> Me.C1Chart1.ChartArea.AxisX.Max Then
                m_CurrentXMax = Me.C1Chart1.ChartArea.AxisX.Max
                PositionLabels()
            ElseIf Me.C1Chart1.ChartArea.Size.Width <> Me.m_CurrentWidth Then
                m_CurrentWidth = Me.C1Chart1.ChartArea.Size.Width
                PositionLabels()
            ElseIf Me.C1Chart1.ChartArea.Size.Height <> Me.m_CurrentHeight Then
                m_CurrentHeight = Me.C1Chart1.ChartArea.Size.Height
                PositionLabels()
            End If
        End If
    End Sub
#End Region

#Region " Protected Functions "
    ''' <summary>
    ''' Turns each byte into a signed value and adds the DC offset. For example, byte &amp;HFF with
    ''' offset 2048 becomes -1 + 2048 = 2047.
    ''' </summary>
    Private Function GetTimeSignal(ByVal a_TimeSignal() As Byte, ByVal a_Gain As Integer, ByVal a_DcOffset As UInt16) As Double()
        Dim l_DcOffset As Integer
        Dim Signal(a_TimeSignal.Length - 1) As Double

        For i As Integer = 0 To a_TimeSignal.Length - 1
            Signal(i) = ConvertByteToSignedInteger(a_TimeSignal(i))

            ' Converts the unsigned offset into an Integer through its text form. Its range of 0
            ' to 65535 always fits.
            l_DcOffset = Integer.Parse(a_DcOffset.ToString())
            'signal is also the dc offset
            Signal(i) += CDbl(l_DcOffset)
        Next

        Return Signal
    End Function

    ''' <summary>
    ''' Reads the byte as two's complement. &amp;H80 gives 128 - 256 = -128, &amp;HF0 gives -16, and
    ''' &amp;H7F stays 127.
    ''' </summary>
    Private Function ConvertByteToSignedInteger(ByVal a_Byte As Byte) As Integer
        Dim Value As Integer = a_Byte

        If (a_Byte And &H80) = &H80 Then
            Return Value - &H100
        Else
            Return Value
        End If
    End Function
#End Region

End Class
