' Displays the newest spectrum in the trend container as a black bar chart over bin indices, with
' shaded bars for the plausible, TBF plausible and search windows, and draws a tank picture
' showing level, blocking distance and distance ticks. SetTrendContainer must run first, because
' UpdateControl and both chart handlers read the last numerical record and the last configuration
' from that container. UpdateControl rebuilds the series and clears TankViewUpdated; the chart's
' next DrawDataSeries event redraws the tank once, and ChartChanged clears the flag again. Three
' methods repeat the same offset and correction-factor calculation, so a change must go into all
' three.
Option Strict Off
Option Explicit On 
Imports System.Drawing
Imports System.Math
Imports C1.Win.C1Chart
Imports IXRIRIO.CommonTools2

<CLSCompliant(False)> _
Public Class CTankOverview
    Inherits System.Windows.Forms.UserControl
    Implements IDeviceTrendControl

    ''' <summary>
    ''' Set to True by C1Chart1_DrawDataSeries after it redraws the tank picture, and cleared by
    ''' UpdateControl and C1Chart1_ChartChanged, so the picture is rebuilt once per data or chart
    ''' change rather than on every series draw.
    ''' </summary>
    Dim TankViewUpdated As Boolean

    Private m_RC As New CRawConv()

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' Runs after InitializeComponent because it configures C1Chart1, which the designer code
        ' creates.
        MyInitialize()
    End Sub

    ' control constants
    Const MY_NAME As String = "TankOverview"

    '****************** start of ANTENNA DECODING **************************
    Const WAVE_HORN_PP As Byte = 0
    ''' <summary>
    ''' Antenna type codes compared against SConfiguration.AntennaType; only the two horn codes take
    ''' the first wavelength branch, and every other code, including unknown ones, takes the other
    ''' branch.
    ''' </summary>
    Const WAVE_HORN_PTFE As Byte = 1
    Const METALLIC_HORN As Byte = 2
    Const WAVE_STICK As Byte = 3
    Const WAVE_GUIDE As Byte = 4

    ''' <summary>
    ''' Divided by the fixed per-antenna constants below, it gives wavelengths in metres of about
    ''' 0.0311 for the two horn types and about 0.0329 for all other types.
    ''' </summary>
    Const SPEED_OF_LIGHT As Double = 2.99792458E+08 ' Speed of light
    Const ANTENNA_EXTENSION_DIAMETER As Double = 0.022 ' 22 mm
    Const DISTANCE_PIECE_DIAMETER As Double = 0.022 ' 22 mm
    ''' <summary>
    ''' Its square root less one, about 0.483, is the offset added per unit of antenna extension on
    ''' a PTFE horn.
    ''' </summary>
    Const EPSILONR_PTFE As Double = 2.2

    ' important if you change this logic has to be adjusted!
    Const NOT_ACTIVATED As Byte = 0
    ''' <summary>
    ''' Compared with SConfiguration.PipeEnable; only an exact match with 1 applies the pipe
    ''' correction, and any other value leaves the correction factor untouched.
    ''' </summary>
    Const ACTIVATED As Byte = 1

    ''' <summary>
    ''' Defaults used until SetLanguage replaces them with translated entries.
    ''' </summary>
    Private m_Caption As String = MY_NAME
    Private m_MenuEntry As String = "Signal"

    ' internal management objects
    Private m_TrendContainer As IDeviceTrendContainer
    Private m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator

    ''' <summary>
    ''' Label prefixes for the tank picture tooltip built in C1Chart1_DrawDataSeries; SetLanguage
    ''' overwrites them.
    ''' </summary>
    Private m_TankHeight As String = "Tank Height"
    Private m_BlockDistance As String = "Blocking Distance"
    Private m_Level As String = "Level"
    Private m_Distance As String = "Distance"
    Private vStartDeadZone As Integer = 0
    Private vEndDeadZone As Integer = 0

    ' Tooltip strings
    Private tt_DeadZone As String = "-----Dead Zone-----"
    ''' <summary>
    ''' English fallbacks that SetLanguage replaces with translator entries; the bar tooltip joins
    ''' tt_Amplitude, tt_Index and tt_Distance with their values.
    ''' </summary>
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

    ''' <summary>
    ''' Sets starting axes: X fixed from 0 to 511 until UpdateControl sets the maximum from the tank
    ''' length, Y from 0 with an automatic maximum. Zero tooltip delays make C1Chart1_ShowTooltip
    ''' fire at once, and chart interaction is switched off.
    ''' </summary>
    Private Sub MyInitialize()
        C1Chart1.ChartArea.AxisX.Text = "Sample Number"
        C1Chart1.ChartArea.AxisY.Text = ""
        C1Chart1.ChartArea.AxisX.AutoMajor = True
        C1Chart1.ChartArea.AxisY.Min = 0
        C1Chart1.ChartArea.AxisY.AutoMax = True
        C1Chart1.ChartArea.AxisY.AutoMajor = True
        C1Chart1.ChartArea.AxisX.Min = 0
        C1Chart1.ChartArea.AxisX.Max = 511
        C1Chart1.ToolTip.Enabled = True
        C1Chart1.ToolTip.InitialDelay = 0
        C1Chart1.ToolTip.ReshowDelay = 0
        C1Chart1.Header.Visible = True
        C1Chart1.Interaction.Enabled = False
    End Sub

    ''' <summary>
    ''' Turns each raw byte into a signed sample with ConvertByteToSignedInteger and adds the DC
    ''' offset, so byte 250 with offset 128 yields -6 + 128 = 122. The output has one entry per
    ''' input byte, and the result depends only on the bytes and a_DcOffset.
    ''' </summary>
    Private Function GetTimeSignal(ByVal a_TimeSignal() As Byte, ByVal a_Gain As Integer, ByVal a_DcOffset As UInt16) As Double()
        Dim l_Signal() As Double
        Dim l_Gain As Integer
        ReDim l_Signal(a_TimeSignal.Length - 1)

        For l_Index As Integer = 0 To a_TimeSignal.Length - 1
            Dim l_Value As Integer = ConvertByteToSignedInteger(a_TimeSignal(l_Index))
            l_Gain = Int32.Parse(a_DcOffset.ToString())
            l_Signal(l_Index) = l_Value + l_Gain

        Next

        ' return the time signal
        GetTimeSignal = l_Signal

    End Function

    ''' <summary>
    ''' Reads the byte as an 8-bit two's-complement value: when bit 7 is set, 256 is subtracted, so
    ''' 200 becomes -56 while 127 stays 127; results range from -128 to 127.
    ''' </summary>
    Private Function ConvertByteToSignedInteger(ByVal a_Byte As Byte) As Integer
        Dim l_Int As Integer
        l_Int = CType(a_Byte, Integer)
        If (a_Byte And 128) = 128 Then
            ' Negativ
            ConvertByteToSignedInteger = l_Int - 256
        Else
            ConvertByteToSignedInteger = l_Int
        End If
    End Function

#Region "IDeviceTrendControl"
    ''' <summary>
    ''' Returns MY_NAME until SetLanguage stores the translated caption.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements IDeviceTrendControl.Caption
        Get
            Caption = m_Caption
        End Get
    End Property

    Public Sub Close() Implements IDeviceTrendControl.Close

    End Sub

    ''' <summary>
    ''' Callers receive Nothing, so this control offers no configuration panel.
    ''' </summary>
    Public ReadOnly Property ConfigControl() As System.Windows.Forms.UserControl Implements IDeviceTrendControl.ConfigControl
        Get
            ConfigControl = Nothing
        End Get
    End Property

    Public ReadOnly Property ControlName() As String Implements IDeviceTrendControl.ControlName
        Get
            ControlName = "TankOverview"
        End Get
    End Property

    Public ReadOnly Property MenuEntry() As String Implements IDeviceTrendControl.MenuEntry
        Get
            MenuEntry = m_MenuEntry
        End Get
    End Property

    Public Event ScaleChanged As IDeviceTrendControl.ScaleChangedEventHandler Implements IDeviceTrendControl.ScaleChanged

    ''' <summary>
    ''' Stores the translator and pulls each caption, label and tooltip string from it by key, then
    ''' resets the axes: X title cleared and X minimum made automatic, Y kept at 0 with an automatic
    ''' maximum. The label fields are read only when tooltips are built, so calling this before
    ''' drawing makes them appear translated.
    ''' </summary>
    Public Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator) Implements IDeviceTrendControl.SetLanguage

        m_Translator = a_Translator
        m_Caption = m_Translator.GetEntry("cpt_TankOverview")
        m_MenuEntry = m_Translator.GetEntry("cpt_SpectrumSignals")
        m_TankHeight = m_Translator.GetEntry("lbl_TankHeight")
        m_BlockDistance = m_Translator.GetEntry("lbl_BlockDistance")
        m_Level = m_Translator.GetEntry("lbl_Level")
        m_Distance = m_Translator.GetEntry("lbl_Distance")

        ' Load Tooltip strings
        tt_DeadZone = m_Translator.GetEntry("tt_DeadZone")
        tt_Gain = m_Translator.GetEntry("tt_Gain")
        tt_Index = m_Translator.GetEntry("tt_Index")
        tt_Amplitude = m_Translator.GetEntry("tt_Amplitude")
        tt_Plausible_Window = m_Translator.GetEntry("tt_Plausible_Window")
        tt_TbfPlausibleWindow = m_Translator.GetEntry("tt_TbfPlausibleWindow")
        tt_CorrectedSpectrum = m_Translator.GetEntry("tt_CorrectedSpectrum")
        tt_CorrectedLevelIndex = m_Translator.GetEntry("tt_CorrectedLevelIndex")
        tt_CorrectedDistance = m_Translator.GetEntry("tt_CorrectedDistance")
        tt_EmptySpecEnableFALSE = m_Translator.GetEntry("tt_EmptySpecEnableFALSE")
        tt_EmptySpecEnableTRUE = m_Translator.GetEntry("tt_EmptySpecEnableTRUE")
        tt_Threshold = m_Translator.GetEntry("tt_Threshold")
        tt_Distance = m_Translator.GetEntry("ttt_Distance")


        C1Chart1.ChartArea.AxisX.Text = ""
        C1Chart1.ChartArea.AxisY.Min = 0
        C1Chart1.ChartArea.AxisY.AutoMax = True
        C1Chart1.ChartArea.AxisY.Origin = 0
        C1Chart1.ChartArea.AxisX.Visible = True
        C1Chart1.ChartArea.AxisY.Visible = True
        C1Chart1.ChartArea.AxisX.AutoMin = True


    End Sub

    ''' <summary>
    ''' Stores the container, points the tank picture at a bitmap under the application's Resources
    ''' folder, and draws at once. m_TrendContainer must be assigned before UpdateControl runs,
    ''' since UpdateControl dereferences it without checking for Nothing.
    ''' </summary>
    Public Sub SetTrendContainer(ByVal a_Container As IDeviceTrendContainer) Implements IDeviceTrendControl.SetTrendContainer
        m_TrendContainer = a_Container
        Dim path As String = m_TrendContainer.GetApplicationPath()
        path += "\Resources\PrivateImages\Tank\tank_radar2.bmp"
        ' Doubles every backslash, so C:\App\Resources becomes C:\\App\\Resources before it is
        ' handed to TankDiagram1.
        path = path.Replace("\", "\\")

        TankDiagram1.ImagePath = path
        UpdateControl()

    End Sub

    ''' <summary>
    ''' Converts a length to millimetres by unit code: 44 feet, 45 metres, 47 inches, 48
    ''' centimetres, 49 millimetres. Any other code, 46 included, falls out of the Select without a
    ''' Return, so the Function yields 0 and that length reads as zero.
    ''' </summary>
    Private Function GetLengthValueInMillimeters(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double
        Select Case a_unitCode


            Case 44 ' feet
                Return (a_value * 304.8)

            Case 45 ' meters
                Return (a_value * 1000)

            Case 47 ' inch
                Return (a_value * 25.4)

            Case 48 ' cm
                Return (a_value * 10)

            Case 49 ' mm
                Return (a_value * 1)

        End Select

    End Function

    ''' <summary>
    ''' Rebuilds the chart from the newest sample: unpacks the spectrum, works out the corrected
    ''' tank length in bins for the X range, plots each bin, then refills the window overlays in
    ''' Group1. With an empty container it only leaves Group0 with one empty series.
    ''' </summary>
    Public Sub UpdateControl() Implements IDeviceTrendControl.UpdateControl
        If m_TrendContainer.Count > 0 Then
            ' Forces the next DrawDataSeries event to rebuild the tank picture for this sample.
            TankViewUpdated = False
            Dim l_AnalogSignal As CDeviceTrendStructures.SAnalogSignal
            Dim l_ConfigObj As CDeviceTrendStructures.SConfiguration
            Dim l_CorrectedSpectrum As CSpectrumDisplay.SSpectSignals
            Dim l_NumericalData As CDeviceTrendStructures.SNumericalData

            ' Index Count - 1 selects the newest record; the configuration is likewise the last
            ' entry of its array, which must hold at least one entry.
            l_NumericalData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)

            l_ConfigObj = m_TrendContainer.Configuration(m_TrendContainer.Configuration.Length - 1)

            l_AnalogSignal = m_TrendContainer.GetAnalogSignal(m_TrendContainer.Count - 1)

            'dimension data array
            Dim l_ArrayLength As Integer = 0
            ' A missing signal leaves the length at 0, so the ReDim below creates an empty array
            ' and the method exits after the axis range and header are set.
            If Not l_AnalogSignal.sigField Is Nothing Then
                ' Each spectrum bin takes two bytes; an odd trailing byte is dropped by the
                ' integer division.
                l_ArrayLength = l_AnalogSignal.sigField.Length \ 2
            End If
            ReDim l_CorrectedSpectrum.espCmplx(l_ArrayLength - 1)

            For l_Index As Integer = 0 To l_ArrayLength - 1
                ' BitConverter reads the two bytes at offset 2 * index as an unsigned 16-bit value
                ' in the machine's byte order, so bins range from 0 to 65535.
                l_CorrectedSpectrum.espCmplx(l_Index) = BitConverter.ToUInt16(l_AnalogSignal.sigField, l_Index * 2)
            Next

            Dim l_CorrectionOffset As Double
            Dim l_PipeDiameter As Double
            Dim antennaWaveLength As Double
            Dim l_TankHeight As Double

            Dim tankLevel As Double

            ' The wavelength is in metres while the configuration lengths below are converted to
            ' millimetres; the pipe step multiplies by 1000 to bring it into the same unit.
            If l_ConfigObj.AntennaType = WAVE_HORN_PTFE Or l_ConfigObj.AntennaType = WAVE_HORN_PP Then
                antennaWaveLength = SPEED_OF_LIGHT / 9650000000.0
            Else
                antennaWaveLength = SPEED_OF_LIGHT / 9100000000.0
            End If

            ' Offset, pipe diameter and tank height are brought to millimetres so they can be
            ' added and compared directly.
            l_CorrectionOffset = GetLengthValueInMillimeters(l_ConfigObj.CorrectionOffset, l_ConfigObj.LengthUnit)
            l_PipeDiameter = GetLengthValueInMillimeters(l_ConfigObj.PipeDiameter, l_ConfigObj.LengthUnit)
            l_TankHeight = GetLengthValueInMillimeters(l_ConfigObj.TankHeight, l_ConfigObj.LengthUnit)


            ' everything is calculated out of the CORRECTION_FACTOR_LEVEL
            ' from the sample period and the speed of light
            Dim corFactorLevel As Double = l_ConfigObj.CorrectionFactor


            ' Scratch value reused for each compensation ratio below.
            Dim dummy As Double
            ' ***********  COMPENSATION FOR ANTENNA EXTENSION **********************
            If Convert.ToDouble(l_ConfigObj.AntennaExtension) > 0 Then

                ' PTFE horns add about 0.483 per unit of extension, so 100 adds about 48.3. Other
                ' types add 1 / sqrt(1 - r²) - 1 per unit, r being the wavelength over 0.0374: for
                ' non-horn types r ≈ 0.881 and the factor ≈ 1.113, for the PP horn r ≈ 0.831 and
                ' the factor ≈ 0.796. The extension is added as stored, not passed through
                ' GetLengthValueInMillimeters.
                If l_ConfigObj.AntennaType = WAVE_HORN_PTFE Then
                    dummy = (Sqrt(EPSILONR_PTFE) - 1)
                    l_CorrectionOffset = l_CorrectionOffset + (dummy * Convert.ToDouble(l_ConfigObj.AntennaExtension))
                Else
                    dummy = antennaWaveLength / 0.037399999999999996
                    ' When r reaches 1 the root would be of zero or a negative number, so no
                    ' compensation is added.
                    If (dummy < 1) Then
                        dummy = 1 / Sqrt(1 - dummy * dummy)
                        l_CorrectionOffset = l_CorrectionOffset + ((dummy - 1) * Convert.ToDouble(l_ConfigObj.AntennaExtension))
                    End If
                End If
            End If

            '/* Only if extension piece is active, the distance offset will be compensated */
            If Convert.ToDouble(l_ConfigObj.DistancePiece) > 0 Then
                ' Unlike the extension, the distance piece adds the full factor 1 / sqrt(1 - r²),
                ' not the factor minus one: about 2.113 per unit for non-horn types, so a piece of
                ' 50 adds about 105.6.
                dummy = antennaWaveLength / 0.037399999999999996

                If dummy < 1 Then
                    dummy = 1 / Sqrt(1 - dummy * dummy)
                    l_CorrectionOffset = l_CorrectionOffset + (dummy * Convert.ToDouble(l_ConfigObj.DistancePiece))
                End If
            End If


            ' In a pipe the correction factor is scaled by sqrt(1 - q²), q being the wavelength in
            ' millimetres over 1.7 times the pipe diameter. Example: a non-horn wavelength of
            ' 32.94 mm in a 50 mm pipe gives q ≈ 0.388 and a multiplier ≈ 0.922. A q of 1 or more,
            ' or a zero diameter, leaves the factor unchanged.
            If l_ConfigObj.PipeEnable = ACTIVATED Then
                If (l_PipeDiameter > 0) Then


                    dummy = antennaWaveLength * 1000 / (1.7 * l_PipeDiameter)

                    If (dummy < 1) Then
                        dummy = Sqrt(1 - dummy * dummy)

                        corFactorLevel = corFactorLevel * dummy
                    End If
                End If
            End If


            ' Total displayed length in millimetres: tank height divided by the correction factor,
            ' plus the accumulated offset; a correction factor of 0 makes it infinite.
            tankLevel = (l_TankHeight / corFactorLevel) + l_CorrectionOffset

            ' Converts that length to a bin count for the X maximum: a 10000 mm tank, factor 1, no
            ' offset and fSpectraLinesScale 20 give an X range up to 500.
            Dim l_XAxisSize As Double = (tankLevel / l_NumericalData.fSpectraLinesScale)

            ' Group0 is rebuilt from scratch with one black series, and the header then shows the
            ' newest time stamp.
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Clear()

            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries()
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).FillStyle.Color1 = Color.Black
            C1Chart1.ChartGroups.Group0.ShowOutline = False
            C1Chart1.ChartArea.AxisX.Max = l_XAxisSize

            C1Chart1.Header.Text = Convert.ToString(m_TrendContainer.GetTimeStamp(m_TrendContainer.Count - 1))


            ' Checked only after the axis and header are set, so a sample without a signal still
            ' updates range and time stamp but shows no bars.
            If l_AnalogSignal.sigField Is Nothing Then
                Exit Sub
            End If

            Dim l_Max As Integer = 0

            ' Plots bin index against amplitude and tracks the largest amplitude, which becomes
            ' the Y maximum and the height of every window bar below; with all-zero data it stays
            ' 0.
            With l_CorrectedSpectrum

                For l_Index As Integer = 0 To .espCmplx.Length - 1
                    C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).X.Add(l_Index)

                    Dim l_Value As Integer = .espCmplx(l_Index)
                    If l_Value > l_Max Then
                        l_Max = l_Value
                    End If
                    C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y.Add(l_Value)
                Next

                C1Chart1.ChartArea.AxisY.ScrollBar.Visible = False
                C1Chart1.ChartArea.AxisX.ScrollBar.Visible = False
                C1Chart1.ChartArea.AxisY.Max = l_Max

            End With

            ' To add plausible window
            Dim l_PlausibleWindowStart As Integer
            Dim l_tbfPlausibleWindowStart As Integer
            Dim l_PlausibleWindowEnd As Integer
            Dim l_tbfPlausibleWindowEnd As Integer
            Dim l_RecieveChartDataSeries As ChartDataSeries
            Dim l_TbfChartDataSeries As ChartDataSeries
            Dim l_SwChartDataSeries As ChartDataSeries

            ' Group1 must already hold three series from the designer: index 0 for the plausible
            ' window, 1 for the TBF plausible window and 2 for the search window.
            l_RecieveChartDataSeries = C1Chart1.ChartGroups.Group1.ChartData.SeriesList.Item(0)
            l_TbfChartDataSeries = C1Chart1.ChartGroups.Group1.ChartData.SeriesList.Item(1)
            l_SwChartDataSeries = C1Chart1.ChartGroups.Group1.ChartData.SeriesList.Item(2)

            l_RecieveChartDataSeries.FillStyle.Color1 = System.Drawing.Color.White
            l_RecieveChartDataSeries.FillStyle.Color2 = System.Drawing.Color.Orange
            l_RecieveChartDataSeries.FillStyle.FillType = FillTypeEnum.FillSolid
            l_RecieveChartDataSeries.FillStyle.HatchStyle = HatchStyleEnum.BackwardDiagonal

            l_TbfChartDataSeries.FillStyle.Color1 = System.Drawing.Color.White
            l_TbfChartDataSeries.FillStyle.Color2 = System.Drawing.Color.Green
            l_TbfChartDataSeries.FillStyle.FillType = FillTypeEnum.FillSolid
            l_TbfChartDataSeries.FillStyle.HatchStyle = HatchStyleEnum.BackwardDiagonal

            l_SwChartDataSeries.FillStyle.FillType = FillTypeEnum.FillSolid
            l_SwChartDataSeries.FillStyle.Color2 = System.Drawing.Color.Gray
            l_SwChartDataSeries.FillStyle.Color1 = System.Drawing.Color.White
            l_SwChartDataSeries.FillStyle.HatchStyle = HatchStyleEnum.LightHorizontal

            ' Each window series is cleared before refilling so bars from the previous sample do
            ' not remain, even when the measuring mode skips that window.
            l_RecieveChartDataSeries.X.Clear()
            l_RecieveChartDataSeries.Y.Clear()


            ' The ordinary plausible window is drawn unless the mode is 2 and the TBF window
            ' unless it is 0, so mode 1 shows both. Each window fills every index from start to
            ' end with a bar of height l_Max; a start above the end draws nothing.
            If l_ConfigObj.MeasuringMode <> 2 Then
                l_PlausibleWindowStart = m_RC.UInt16ToInt(l_NumericalData.usPlausibleWindowStartIndex)
                l_PlausibleWindowEnd = m_RC.UInt16ToInt(l_NumericalData.usPlausibleWindowEndIndex)

                With l_RecieveChartDataSeries
                    For l_Index As Integer = l_PlausibleWindowStart To l_PlausibleWindowEnd
                        .X.Add(l_Index)
                        .Y.Add(l_Max)
                    Next
                End With
            End If
            l_TbfChartDataSeries.X.Clear()
            l_TbfChartDataSeries.Y.Clear()

            If l_ConfigObj.MeasuringMode <> 0 Then

                l_tbfPlausibleWindowStart = m_RC.UInt16ToInt(l_NumericalData.usTBFPlausWinStartIndex)
                l_tbfPlausibleWindowEnd = m_RC.UInt16ToInt(l_NumericalData.usTBFPlausWinEndIndex)
                With l_TbfChartDataSeries
                    For l_Index As Integer = l_tbfPlausibleWindowStart To l_tbfPlausibleWindowEnd
                        .X.Add(l_Index)
                        .Y.Add(l_Max)
                    Next
                End With
            End If
            l_SwChartDataSeries.X.Clear()
            l_SwChartDataSeries.Y.Clear()

            ' The search window is shaded from index 0 up to usSearchWindowStartIndex, reusing the
            ' plausible-window variables as loop bounds; a start index of 25 draws 26 bars.
            l_PlausibleWindowEnd = 0
            l_PlausibleWindowStart = m_RC.UInt16ToInt(l_NumericalData.usSearchWindowStartIndex)
            With l_SwChartDataSeries
                For l_Index As Integer = l_PlausibleWindowEnd To l_PlausibleWindowStart
                    .X.Add(l_Index)
                    .Y.Add(l_Max)
                Next
            End With

        Else
            ' clear diagram
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Clear()
            ' Leaves one empty series so code indexing SeriesList(0) still finds it; the Group1
            ' window series are not cleared here and keep their earlier points.
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries()

        End If


    End Sub

    Public Sub UpdateControlSettings() Implements IDeviceTrendControl.UpdateControlSettings


    End Sub

    ''' <summary>
    ''' Raised by C1Chart1_MouseMove with pixel coordinates and the matching Group0 data
    ''' coordinates.
    ''' </summary>
    Public Event MouseOverChart(ByVal a_pX As Integer, ByVal a_pY As Integer, ByVal a_dX As Double, ByVal a_dY As Double)
#End Region

    ''' <summary>
    ''' Redraws from the current container contents by delegating to UpdateControl.
    ''' </summary>
    Private Sub ConfigurationChanged()
        UpdateControl()

    End Sub

    ''' <summary>
    ''' Builds the tooltip for a spectrum bar: amplitude, bin index and the distance that bin stands
    ''' for. Other series, such as the window overlays, keep their tooltips unchanged. It repeats
    ''' UpdateControl's offset and correction-factor steps, so both must change together.
    ''' </summary>
    Private Sub C1Chart1_ShowTooltip(ByVal sender As Object, ByVal e As C1.Win.C1Chart.ShowTooltipEventArgs) Handles C1Chart1.ShowTooltip
        ' Setting format strings for the tooltips
        Dim Format2DecimalDigits As String = "%5.1lf"
        Dim Format As String = "%5.0lf"
        Dim l_SearchWindowStart As Integer

        If m_TrendContainer.Count > 0 Then

            Dim l_NumericalData As CDeviceTrendStructures.SNumericalData
            Dim l_ConfigObj As CDeviceTrendStructures.SConfiguration

            l_NumericalData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)
            l_ConfigObj = m_TrendContainer.Configuration(m_TrendContainer.Configuration.Length - 1)


            If sender.Equals(C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0)) Then
                ' for more detail about how this value is calculated see the function
                ' C1Chart1_DrawDataSeries
                Dim IndexOfY As Integer
                Dim Angle As Double
                Dim l_WaveLength As Double
                Dim corFactorLevel As Double
                Dim l_DistancePiece As Double
                Dim l_OffsetAntennaInPlusMeters As Double
                Dim l_PipeDiameter As Double
                Dim l_PipeRelatedWavelength As Double
                Dim l_TankHeight As Double


                With C1Chart1.ChartGroups.Group0
                    ' Because X values were added as 0, 1, 2 and so on, the position of PointIndex
                    ' among them is the point index itself, so IndexOfY is the bin number.
                    IndexOfY = C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).X.IndexOf(e.PointIndex)

                    ' Holds the hovered bin's amplitude, read back from the series Y values.
                    l_SearchWindowStart = Convert.ToUInt16(C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(IndexOfY))

                    If l_ConfigObj.AntennaType = WAVE_HORN_PTFE Or l_ConfigObj.AntennaType = WAVE_HORN_PP Then
                        l_WaveLength = SPEED_OF_LIGHT / 9650000000.0
                    Else
                        l_WaveLength = SPEED_OF_LIGHT / 9100000000.0
                    End If

                    l_OffsetAntennaInPlusMeters = GetLengthValueInMillimeters(l_ConfigObj.CorrectionOffset, l_ConfigObj.LengthUnit)
                    l_PipeDiameter = GetLengthValueInMillimeters(l_ConfigObj.PipeDiameter, l_ConfigObj.LengthUnit)
                    l_TankHeight = GetLengthValueInMillimeters(l_ConfigObj.TankHeight, l_ConfigObj.LengthUnit)


                    ' everything is calculated out of the CORRECTION_FACTOR_LEVEL
                    ' from the sample period and the speed of light
                    corFactorLevel = l_ConfigObj.CorrectionFactor


                    Dim dummy As Double
                    ' ***********  COMPENSATION FOR ANTENNA EXTENSION **********************
                    If Convert.ToDouble(l_ConfigObj.AntennaExtension) > 0 Then

                        If l_ConfigObj.AntennaType = WAVE_HORN_PTFE Then
                            dummy = (Sqrt(EPSILONR_PTFE) - 1)
                            l_OffsetAntennaInPlusMeters = l_OffsetAntennaInPlusMeters + (dummy * Convert.ToDouble(l_ConfigObj.AntennaExtension))
                        Else
                            dummy = l_WaveLength / 0.037399999999999996
                            If (dummy < 1) Then
                                dummy = 1 / Sqrt(1 - dummy * dummy)
                                l_OffsetAntennaInPlusMeters = l_OffsetAntennaInPlusMeters + ((dummy - 1) * Convert.ToDouble(l_ConfigObj.AntennaExtension))
                            End If
                        End If
                    End If

                    '/* Only if extension piece is active, the distance offset will be compensated */
                    If Convert.ToDouble(l_ConfigObj.DistancePiece) > 0 Then
                        l_DistancePiece = l_WaveLength / 0.037399999999999996

                        If l_DistancePiece < 1 Then
                            l_DistancePiece = 1 / Sqrt(1 - l_DistancePiece * l_DistancePiece)
                            l_OffsetAntennaInPlusMeters = l_OffsetAntennaInPlusMeters + (l_DistancePiece * Convert.ToDouble(l_ConfigObj.DistancePiece))
                        End If
                    End If


                    If l_ConfigObj.PipeEnable = ACTIVATED Then
                        If (l_PipeDiameter > 0) Then

                            l_PipeRelatedWavelength = l_WaveLength * 1000 / (1.7 * l_PipeDiameter)

                            If (l_PipeRelatedWavelength < 1) Then
                                l_PipeRelatedWavelength = Sqrt(1 - l_PipeRelatedWavelength * l_PipeRelatedWavelength)

                                corFactorLevel = corFactorLevel * l_PipeRelatedWavelength
                            End If
                        End If
                    End If

                    ' Distance for the bin in millimetres: bin times fSpectraLinesScale, minus the
                    ' offset, times the correction factor; bin 100, scale 20, offset 0 and factor
                    ' 1 give 2000. At the X maximum set by UpdateControl this returns exactly the
                    ' tank height, since that maximum is (height / factor + offset) / scale.
                    Angle = (IndexOfY * l_NumericalData.fSpectraLinesScale - l_OffsetAntennaInPlusMeters) * corFactorLevel

                    ' Numbers go through CAnsiCFormatProvider with C-style specs, "%5.0lf" for the
                    ' index and "%5.1lf" for the distance; Chr(10) separates the lines.
                    e.TooltipText = tt_Amplitude & l_SearchWindowStart.ToString() & Chr(10) & tt_Index & String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" & Format & "}", IndexOfY) & Chr(10) & tt_Distance & String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" & Format2DecimalDigits & "}", Angle) & " mm"

                End With

            End If

        End If
    End Sub

    ''' <summary>
    ''' Only points inside the plot area are reported; the pixel position is converted to Group0
    ''' data coordinates before MouseOverChart is raised.
    ''' </summary>
    Private Sub C1Chart1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles C1Chart1.MouseMove
        If C1Chart1.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.PlotArea Then
            Dim l_dX, l_dY As Double
            With C1Chart1.ChartGroups.Group0
                .CoordToDataCoord(e.X, e.Y, l_dX, l_dY)
            End With

            RaiseEvent MouseOverChart(e.X, e.Y, l_dX, l_dY)

        End If

    End Sub

    ''' <summary>
    ''' Tells a pan from a zoom: when both ends of each axis move by the same amount, within 1e-5,
    ''' the view is shifted rather than resized, and the move is cancelled if it would pass the
    ''' scrollbar limits. Example: X going from 0–500 to 10–510 moves both ends by -10, a pan,
    ''' cancelled if 510 exceeds AxisX.ScrollBar.Max. Zooms, whose end shifts differ, are not
    ''' cancelled here.
    ''' </summary>
    Private Sub C1Chart1_Transform(ByVal sender As Object, ByVal e As C1.Win.C1Chart.TransformEventArgs) Handles C1Chart1.Transform
        Dim difMinX As Double
        Dim difMaxX As Double
        Dim difMinY As Double
        Dim difMaxY As Double

        With C1Chart1.ChartArea
            difMinX = .AxisX.Min - e.MinX ' The Min X zoom limit
            difMaxX = .AxisX.Max - e.MaxX ' The Max X zoom limit
            difMinY = .AxisY.Min - e.MinY ' The Min Y zoom limit
            difMaxY = .AxisY.Max - e.MaxY ' The Max Y zoom limit

            If (Abs(difMinX - difMaxX) < 1.0E-05) And (Abs(difMinY - difMaxY) < 1.0E-05) Then
                ' Check the min- and max value
                e.Cancel = (e.MinX < .AxisX.ScrollBar.Min) Or (e.MaxX > .AxisX.ScrollBar.Max) Or (e.MinY < .AxisY.ScrollBar.Min) Or (e.MaxY > .AxisY.ScrollBar.Max)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the tank picture on the first series draw after a change, using the chart's
    ''' plot-area pixel bounds as the tank's top and bottom. Distances are scaled by pixels per
    ''' millimetre of tank height after space is reserved at the top for the offset.
    ''' </summary>
    Private Sub C1Chart1_DrawDataSeries(ByVal sender As Object, ByVal e As C1.Win.C1Chart.DrawDataSeriesEventArgs) Handles C1Chart1.DrawDataSeries
        'this sub draws the steps in tank diagram
        If Not m_TrendContainer Is Nothing AndAlso m_TrendContainer.Count > 0 Then

            'Update the display frame 
            If Not TankViewUpdated Then
                TankViewUpdated = True

                TankDiagram1.Visible = True

                Dim l_NumericalData As CDeviceTrendStructures.SNumericalData
                Dim l_ConfigObj As CDeviceTrendStructures.SConfiguration

                Dim y As Integer
                Dim i As Integer

                Dim l_TankHeightLevelPix As Integer
                Dim l_BlockingDistancePix As Integer
                Dim topOfTank As Integer = 0
                Dim bottomOfTank As Integer = 0

                l_NumericalData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)
                l_ConfigObj = m_TrendContainer.Configuration(m_TrendContainer.Configuration.Length - 1)


                Dim l_OffsetAntennaInPlusMeters As Double
                Dim l_WaveLength As Double
                Dim corFactorLevel As Double
                Dim l_DistancePiece As Double
                Dim l_PipeDiameter As Double
                Dim l_PipeRelatedWavelength As Double
                Dim l_TankHeight As Double
                Dim l_BlockingDistance As Double


                ' Plot-area top and bottom in chart pixels, the range the tank picture is drawn
                ' against.
                topOfTank = C1Chart1.ChartArea.PlotArea.Location.Y
                bottomOfTank = C1Chart1.ChartArea.PlotArea.Location.Y + C1Chart1.ChartArea.PlotArea.Size.Height

                If l_ConfigObj.AntennaType = WAVE_HORN_PTFE Or l_ConfigObj.AntennaType = WAVE_HORN_PP Then
                    l_WaveLength = SPEED_OF_LIGHT / 9650000000.0
                Else
                    l_WaveLength = SPEED_OF_LIGHT / 9100000000.0
                End If

                ' BlockingDistance is converted here as well, since only the tank picture shows
                ' it.
                l_OffsetAntennaInPlusMeters = GetLengthValueInMillimeters(l_ConfigObj.CorrectionOffset, l_ConfigObj.LengthUnit)
                l_PipeDiameter = GetLengthValueInMillimeters(l_ConfigObj.PipeDiameter, l_ConfigObj.LengthUnit)
                l_TankHeight = GetLengthValueInMillimeters(l_ConfigObj.TankHeight, l_ConfigObj.LengthUnit)
                l_BlockingDistance = GetLengthValueInMillimeters(l_ConfigObj.BlockingDistance, l_ConfigObj.LengthUnit)

                ' everything is calculated out of the CORRECTION_FACTOR_LEVEL
                ' from the sample period and the speed of light
                corFactorLevel = l_ConfigObj.CorrectionFactor


                Dim dummy As Double
                ' ***********  COMPENSATION FOR ANTENNA EXTENSION **********************
                If Convert.ToDouble(l_ConfigObj.AntennaExtension) > 0 Then

                    If l_ConfigObj.AntennaType = WAVE_HORN_PTFE Then
                        dummy = (Sqrt(EPSILONR_PTFE) - 1)
                        l_OffsetAntennaInPlusMeters = l_OffsetAntennaInPlusMeters + (dummy * Convert.ToDouble(l_ConfigObj.AntennaExtension))
                    Else
                        dummy = l_WaveLength / 0.037399999999999996
                        If (dummy < 1) Then
                            dummy = 1 / Sqrt(1 - dummy * dummy)
                            l_OffsetAntennaInPlusMeters = l_OffsetAntennaInPlusMeters + ((dummy - 1) * Convert.ToDouble(l_ConfigObj.AntennaExtension))
                        End If
                    End If
                End If

                '/* Only if extension piece is active, the distance offset will be compensated */
                If Convert.ToDouble(l_ConfigObj.DistancePiece) > 0 Then
                    l_DistancePiece = l_WaveLength / 0.037399999999999996

                    If l_DistancePiece < 1 Then
                        l_DistancePiece = 1 / Sqrt(1 - l_DistancePiece * l_DistancePiece)
                        l_OffsetAntennaInPlusMeters = l_OffsetAntennaInPlusMeters + (l_DistancePiece * Convert.ToDouble(l_ConfigObj.DistancePiece))
                    End If
                End If

                If l_ConfigObj.PipeEnable = ACTIVATED Then
                    If (l_PipeDiameter > 0) Then

                        l_PipeRelatedWavelength = l_WaveLength * 1000 / (1.7 * l_PipeDiameter)

                        If (l_PipeRelatedWavelength < 1) Then
                            l_PipeRelatedWavelength = Sqrt(1 - l_PipeRelatedWavelength * l_PipeRelatedWavelength)

                            corFactorLevel = corFactorLevel * l_PipeRelatedWavelength
                        End If
                    End If
                End If


                ' Draw the tank diagram here
                topOfTank = topOfTank + Convert.ToInt32(((bottomOfTank - topOfTank) / (l_TankHeight + l_OffsetAntennaInPlusMeters) * l_OffsetAntennaInPlusMeters))

                ' topOfTank was just moved down by the offset's share of the plot height. Example:
                ' a plot at y 20 with height 400, a 10000 mm tank and a 1000 mm offset move the
                ' top by 400 / 11000 * 1000 ≈ 36, to 56. The marks are then scaled over the
                ' remaining 364 px, so a 4000 mm distance lands at 56 + 146 = 202 and a 500 mm
                ' blocking distance at 56 + 18 = 74. A tank height of 0 makes these divisions
                ' fail.
                l_TankHeightLevelPix = topOfTank + CInt(l_NumericalData.valDistance * (bottomOfTank - topOfTank) / l_TankHeight)

                l_BlockingDistancePix = topOfTank + CInt(l_BlockingDistance * (bottomOfTank - topOfTank) / l_TankHeight)


                ' For appropriate scaling  of the Tank
                Dim z As Integer = CInt((C1Chart1.ChartArea.AxisX.Max - C1Chart1.ChartArea.AxisX.Min) / C1Chart1.ChartArea.AxisX.UnitMajor + 1)
                ' z is the number of major X tick positions, for example 0 to 500 with UnitMajor
                ' 100 gives 6. allThresholds is then resized to z entries to match y_thres, one
                ' pixel row and one label per tick. The loop divides by z - 1, so it needs at
                ' least two ticks.
                Dim allThresholds(z) As String
                Dim y_thres(z - 1) As Integer
                ReDim allThresholds(z - 1)
                Dim Format As String = "%5.0lf"
                y = topOfTank
                Dim count As Double = 0

                ' Ticks are spread from the shifted top towards the bottom, and labels run from 0
                ' mm to the tank height: with z = 6 and 10000 mm they read 0, 2000, up to 10000
                ' mm. The pixel step is rounded once with CInt and then added repeatedly.
                For i = 0 To z - 1
                    ' To array the Distance values for toolstrip
                    y_thres(i) = y
                    y = y + CInt((bottomOfTank - topOfTank) / (z - 1))
                    allThresholds(i) = String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" & Format & "}", count) & " mm"
                    count += l_TankHeight / (z - 1)
                Next

                ' Fetches the same newest record again; its level and distance fill the tank
                ' picture's tooltip, together with the converted tank height and blocking
                ' distance.
                Dim v As CDeviceTrendStructures.SNumericalData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)

                With TankDiagram1.TankPix
                    .ToolTipText = m_TankHeight & " = " & String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" & Format & "}", Convert.ToSingle(l_TankHeight.ToString)) & " mm" & Chr(10) & m_BlockDistance & " = " & String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" & Format & "}", Convert.ToSingle(l_BlockingDistance.ToString)) & " mm" & Chr(10) & m_Level & " = " & String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" & Format & "}", v.valLevel) & " mm" & Chr(10) & m_Distance & " = " & String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" & Format & "}", v.valDistance) & " mm"
                End With


                ' Passes the pixel rows for level, blocking distance, bottom and shifted top, plus
                ' the tick rows and their labels, to the tank picture.
                TankDiagram1.TankPix.UpdateTank(l_TankHeightLevelPix, -1, l_BlockingDistancePix, bottomOfTank, topOfTank, y_thres, allThresholds)

            End If

        End If


    End Sub

    ''' <summary>
    ''' Any chart change clears the flag so the next series draw recomputes the tank picture against
    ''' the new plot-area bounds.
    ''' </summary>
    Private Sub C1Chart1_ChartChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C1Chart1.ChartChanged
        TankViewUpdated = False
    End Sub
End Class
