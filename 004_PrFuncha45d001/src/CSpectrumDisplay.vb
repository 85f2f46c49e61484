' Plots one of several spectrum views of a device record on a C1Chart inside a WinForms user
' control, with threshold lines and window markers drawn over it. The device-structure overloads
' of DrawSpectrum and UpdateSpectrum turn raw trend records into SSpectData and SSpectSignals
' through GetSpData and GetSpSignals, then pass them to the data overloads. UpdateSpectrum stores
' both in m_SpectInternal and m_SpectSignals, sizes their arrays, sets the gain and X transform,
' builds m_spc and m_corr, fills the chart series and, for corrected or combined views, the line
' series. The Paint handler redraws pixel-level extras on every repaint from that same stored
' state. ClearChart sets the type to None, and UpdateSpectrum then does nothing until a
' DrawSpectrum call sets a type again.
Imports System.ComponentModel
Imports C1.Win.C1Chart
Imports System.Drawing
Imports JALDETO.Turbo.DataType

''' <summary>
''' Marked non-CLS-compliant because the public SSpectData structure exposes UInt16 fields, which
''' are not part of the Common Language Specification.
''' </summary>
<System.CLSCompliant(False)> _
Public Class CSpectrumDisplay
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Selects which array is plotted. None disables updates, mouse events and the overlay drawing.
    ''' Only CorrectedSpectrum and CombinedSpectrum get the threshold lines and pixel extras, and
    ''' CombinedSpectrum also plots m_spc beside m_corr.
    ''' </summary>
    Public Enum EnSpectrumType
        None = 0
        PowerSpectrum = 1
        CorrectedSpectrum = 2
        EmptySpectrum = 3
        CombinedSpectrum = 4
    End Enum

    ''' <summary>
    ''' Indices plots each point at its array index. Meters maps index i to i * m_xFactor +
    ''' m_xOffset using the factors CalcXAxis derives from the device configuration.
    ''' </summary>
    Public Enum EnXAxis
        Indices = 0
        Meters = 1
    End Enum

    ''' <summary>
    ''' All index fields are in spectrum-point units and are mapped to chart X the same way the
    ''' spectrum points are, so markers line up with the plotted curve. When built by GetSpData,
    ''' nSigVal equals nDftVal and nSpcVal is half of it.
    ''' </summary>
    Public Structure SSpectData
        Dim nSigVal As Integer                                  ' Number of signal samples
        Dim nDftVal As Integer                                  ' Number of samples to use in the FFT
        Dim nSpcVal As Integer                                  ' Number of points in the spectrum
        Dim actualGain As Integer
        Dim WinFunc As Integer                                  ' Window Function
        Dim ignFirstSigVal As Boolean                           ' 'FALSE' first signal sample is ignored
        Dim PowerShiftOffset As Integer                         ' Power shift variable

        Dim espActive As Boolean                                ' first empty spectrum point enabled
        Dim espCmplx As Boolean
        Dim emptyGain As Integer                                ' empty spectrum max. amplitude

        Dim ofdActive As Boolean                                ' OFD enabled
        Dim ftbFunc As Integer
        Dim MaxPeakAmp As Integer                               ' maximum peak amplitude
        Dim MaxPeakIndex As Integer                             ' maximum peak index
        Dim MinPeakAmp As Integer                               ' minimum peak amplitude
        Dim ftbMaxPeakIndex As Integer
        Dim Threshold As Integer                                ' Threshold of peak amp. limit
        Dim ThresHigh As Integer                                ' Upper threshold of peak amp. limit
        Dim ftbThreshold As Integer
        Dim bdeMaxIndex As Integer                              ' OFD maximum peak index
        Dim bdeMaxAmp As Integer                                ' OFD maximum peak amplitude
        Dim BotLoIndex As Integer                               ' tank bottom low index
        Dim BotHiIndex As Integer                               ' tank bottom high index
        Dim PlausMin As Integer
        Dim PlausMax As Integer
        Dim ftbPlausMin As Integer
        Dim ftbPlausMax As Integer
        Dim ftbTolMin As Integer
        Dim ftbTolMax As Integer
        Dim StartIndex As Integer
        Dim StopIndex As Integer
        Dim ftbStopIndex As Integer
        Dim CorrPeakLoc As Integer
        Dim CorrPeakIndex As Integer
        Dim ftbCorrPeak As Integer
        Dim ftbCompPeak As Integer

        Dim MreActive As Boolean
        ''' <summary>
        ''' Six entries, indices 0 to 5. UpdateSpectrum resizes the array to exactly six, and an
        ''' entry of 0 hides the matching chart label.
        ''' </summary>
        Dim MreInd() As Integer

        Dim GainCorrected As Boolean
        ''' <summary>
        ''' CalcXAxis multiplies this by corrFact to get the Meters X factor.
        ''' </summary>
        Dim vcoScaleFact As Double
        Dim offset As Double
        ''' <summary>
        ''' antElong and flangeDist enter the Meters X offset, scaled by 0.58 and 0.00158 in
        ''' CalcXAxis.
        ''' </summary>
        Dim antElong As System.UInt16
        Dim flangeDist As System.UInt16
        Dim corrFact As Double
        Dim pipeEna As Boolean
        Dim pipeDia As Single
    End Structure

    ''' <summary>intern structure to send signals</summary>
    Public Structure SSpectSignals
        ''' <summary>
        ''' After UpdateSpectrum, sig holds nSigVal entries, esp holds nSpcVal and espCmplx holds
        ''' nDftVal, padded with zeros or cut to fit.
        ''' </summary>
        Dim sig() As Integer                                    ' Signal array
        Dim esp() As Integer                                    ' Empty spectrum array
        Dim espCmplx() As Integer
    End Structure

    ' Events -------------------------------------------------------------------------------------
    ' start of public events

    ''' <summary>Mouse has moved over the chart</summary>
    Public Event MouseOverChart(ByVal a_pX As Integer, ByVal a_pY As Integer, ByVal a_dX As Double, ByVal a_dY As Double)

    ' end of public events
    ' ----------------------------------------------------------------------------------------------

    ' private attributes       
    Private m_Caption As String = "Time Signal"             ' title of device attributes
    Private m_MenuEntry As String = "Time Signal"           ' menu entry of device attributes
    Private m_TrendContainer As IDeviceTrendContainer       ' Referenz to trend container
    Private m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator  ' reference to translator
    Private m_DrawCorrected As Boolean = False
    Private m_ConfigControl As CTimeSignalConfigControl

    '--------------------------------------------------------------------------------------------------------------------------------------
    ' start of private  members                                                                                       

    Private m_PenPlaus As Pen
    Private m_PenSrch As Pen
    Private m_PenTol As Pen
    ''' <summary>
    ''' m_BrushLocal, m_BrushIndex and m_BrushFTB point at shared system brushes from Brushes. Only
    ''' m_BrushBottom and the three pens are created here, and PrivateDone disposes only those.
    ''' </summary>
    Private m_BrushLocal As Brush
    Private m_BrushIndex As Brush
    Private m_BrushFTB As Brush
    Private m_BrushBottom As Brush
    ''' <summary>
    ''' Multiplies every plotted amplitude and threshold. CorrectGain resets it to 1 on each update.
    ''' </summary>
    Private m_GainFactor As Integer
    Private m_EmptyGainFactor As Integer                 ' Gain factor for EmpSpc chart            
    ''' <summary>
    ''' Starts as None, so UpdateSpectrum, SetXAxis and mouse events do nothing until DrawSpectrum
    ''' runs.
    ''' </summary>
    Private m_SpectrumType As EnSpectrumType        ' currently shown spectrum type
    Private m_SpectSignals As SSpectSignals              ' signals of the currently shown spectrum
    Private m_SpectInternal As SSpectData              ' currently shown spectrum internal data
    ''' <summary>
    ''' After CalcSpectrum, holds the first nSpcVal signal samples.
    ''' </summary>
    Private m_spc() As Integer                              ' power array
    ''' <summary>
    ''' Same contents as m_spc after CalcSpectrum. This is the array plotted for the corrected and
    ''' combined views.
    ''' </summary>
    Private m_corr() As Integer
    ''' <summary>
    ''' Together with m_xOffset, it defines chart X as index * m_xFactor + m_xOffset. Every series,
    ''' marker and scroll range uses this mapping.
    ''' </summary>
    Private m_xFactor As Double
    Private m_xOffset As Double
    ''' <summary>
    ''' The X scrollbar zoom is reset only when the point count differs from this. It starts at 0,
    ''' so the first draw always resets.
    ''' </summary>
    Private m_oldSpcVal As Integer
    ''' <summary>
    ''' A value of 0 means the Y scrollbars have not been set up yet. Afterwards it holds the gain
    ''' the Y range was built for.
    ''' </summary>
    Private m_oldGain As Integer
    ''' <summary>
    ''' The Paint handler compares these with the current axis maxima and rebuilds the line series
    ''' only after the visible range has changed.
    ''' </summary>
    Private m_oldXMax As Double
    Private m_oldYMax As Double
    Private m_XAxis As EnXAxis

    Private Const GAIN_MAX As Integer = 8
    ''' <summary>
    ''' The Y scroll range per unit of gain: with gain 1 the Y axis scrolls over 0 to 35000.
    ''' AutoScale and the rescale step use the literal 35000.0, which equals this value.
    ''' </summary>
    Private Const Y_AMPLITUDE As Integer = 35000
    ''' <summary>
    ''' Pixel heights of the two steps of the tank-bottom polygon above the X-axis baseline.
    ''' </summary>
    Private Const TANK_BOT_1 As Integer = 10
    Private Const TANK_BOT_2 As Integer = 20
    Private Const SCR_WIDTH As Integer = 15
    ''' <summary>
    ''' Pixel offsets added to the baseline pixel ax_minY. Screen Y grows downward, so these lines
    ''' and the triangles below are drawn beneath the plot area.
    ''' </summary>
    Private Const PLAUS_Y As Integer = 39
    Private Const SEARCH_Y As Integer = 43
    ''' <summary>
    ''' Subtracted from the top pixel ax_maxY, so the tolerance line sits just inside the top edge
    ''' of the plot.
    ''' </summary>
    Private Const FTB_TOL_Y As Integer = 6
    Private Const PEAK_LOCAL_Y As Integer = 35
    Private Const PEAK_INDEX_Y As Integer = 43
    Private Const PEAK_CORR_Y As Integer = 17
    Private Const PEAK_COMP_Y As Integer = 17
    ''' <summary>
    ''' Pen width in pixels for the plausibility, search and tolerance lines.
    ''' </summary>
    Private Const LINEWIDTH As Integer = 2

    ' end of private members
    '--------------------------------------------------------------------------------------------------------------------------------------

    ' start of public functions
    '--------------------------------------------------------------------------------------------------------------------------------

#Region "public functions"
    ''' <summary>
    ''' InitializeComponent must run first because PrivateInit and the event handlers depend on the
    ''' designer-created chart and picture box.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie _nach_ dem InitializeComponent()-Aufruf Initialisierungen hinzu.
        PrivateInit()

    End Sub

    ''' <summary>
    ''' Exposes the inner chart so that callers, and ClearChart, can reach its groups and series.
    ''' </summary>
    Public ReadOnly Property Chart() As C1Chart
        Get
            Return C1Chart1
        End Get
    End Property


    ''' <summary>Draws a spectrum type of GUI</summary>
    Public Sub DrawSpectrum(ByVal a_WhichSpectrum As EnSpectrumType, _
                            ByVal a_SpectData As SSpectData, ByVal a_SpectSignals As SSpectSignals)
        ' Switching type wipes every point and sets the type to None. The new type is assigned
        ' only afterwards, which is why the two steps come in this order.
        If m_SpectrumType <> a_WhichSpectrum Then ClearChart()
        ' When no esp array is supplied, it is built from espCmplx with CalcAbsEsp. That needs
        ' espCmplx to be non-null and no longer than nDftVal, or CopyTo fails.
        If a_SpectSignals.esp Is Nothing Then
            m_SpectInternal = a_SpectData
            m_SpectSignals = a_SpectSignals
            CalcAbsEsp()
            ' The parameter is a structure copy, so giving it a new esp array leaves the caller's
            ' structure untouched. Its esp is then passed on to UpdateSpectrum, which reassigns
            ' m_SpectSignals from the parameter.
            ReDim a_SpectSignals.esp(m_SpectSignals.esp.Length - 1)
            m_SpectSignals.esp.CopyTo(a_SpectSignals.esp, 0)
        End If
        m_SpectrumType = a_WhichSpectrum
        UpdateSpectrum(a_SpectData, a_SpectSignals)
    End Sub

    ''' <summary>
    ''' Any exception from parsing, conversion or drawing is caught and discarded, so callers get no
    ''' error and the chart keeps whatever was drawn before the failure.
    ''' </summary>
    Public Sub DrawSpectrum(ByVal a_WhichSpectrum As EnSpectrumType, ByVal a_Cfg As CDeviceTrendStructures.SConfiguration, _
                 ByVal a_ES As CDeviceTrendStructures.SEmptySpectrum, ByVal a_AS As CDeviceTrendStructures.SAnalogSignal, _
                 ByVal a_Num As CDeviceTrendStructures.SNumericalData)

        Try
            Dim spData As SSpectData = GetSpData(a_Cfg, a_ES, a_AS, a_Num)
            Dim spSignals As SSpectSignals = GetSpSignals(spData, a_ES, a_AS)
            DrawSpectrum(a_WhichSpectrum, spData, spSignals)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>Draws a spectrum type of GUI with current data</summary>
    Public Sub UpdateSpectrum(ByVal a_Cfg As CDeviceTrendStructures.SConfiguration, ByVal a_ES As CDeviceTrendStructures.SEmptySpectrum, _
                              ByVal a_AS As CDeviceTrendStructures.SAnalogSignal, ByVal a_Num As CDeviceTrendStructures.SNumericalData)
        ' Keeps the current spectrum type. If the type is None, the data overload exits without
        ' drawing.
        Try
            Dim spData As SSpectData = GetSpData(a_Cfg, a_ES, a_AS, a_Num)
            Dim spSignals As SSpectSignals = GetSpSignals(spData, a_ES, a_AS)
            UpdateSpectrum(spData, spSignals)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>Draws a spectrum type of GUI with current data</summary>
    Public Sub UpdateSpectrum(ByVal a_SpectData As SSpectData, ByVal a_SpectSignals As SSpectSignals)
        ' Stops here after ClearChart or before the first DrawSpectrum. Stored data and the X-axis
        ' choice still apply to the next draw.
        If m_SpectrumType = EnSpectrumType.None Then Exit Sub
        m_SpectInternal = a_SpectData
        m_SpectSignals = a_SpectSignals
        ' ReDim Preserve pads with zeros or truncates to the counts in the data. For example, 1000
        ' signal samples with nSigVal 1024 become 1024 entries, the last 24 being zero. This keeps
        ' the later CopyTo calls and index loops within bounds, as long as nSigVal is not larger
        ' than nDftVal.
        ReDim Preserve m_SpectInternal.MreInd(5)
        ReDim Preserve m_SpectSignals.sig(m_SpectInternal.nSigVal - 1)
        ReDim Preserve m_SpectSignals.esp(m_SpectInternal.nSpcVal - 1)
        ReDim Preserve m_SpectSignals.espCmplx(m_SpectInternal.nDftVal - 1)

        ' Order matters: gain and X transform must be set before drawing, and CalcSpectrum must
        ' fill m_spc and m_corr before DrawChartSpectrum reads them.
        CorrectGain()
        CalcXAxis()
        CalcSpectrum()
        DrawChartSpectrum()
        If m_SpectrumType = EnSpectrumType.CorrectedSpectrum Or _
               m_SpectrumType = EnSpectrumType.CombinedSpectrum Then DrawChartLines()
    End Sub

    ''' <summary>Clears the chart</summary>
    Public Sub ClearChart()
        ' Clears point data only. Label texts and visibility stay as they were.
        Dim i As Integer

        m_SpectrumType = EnSpectrumType.None

        ' Group0 holds the threshold and marker lines and Group1 the spectrum curves, so both are
        ' emptied.
        For i = 0 To Chart.ChartGroups.Group0.ChartData.SeriesList.Count - 1
            Chart.ChartGroups.Group0.ChartData.SeriesList(i).PointData.Clear()
        Next
        For i = 0 To Chart.ChartGroups.Group1.ChartData.SeriesList.Count - 1
            Chart.ChartGroups.Group1.ChartData.SeriesList(i).PointData.Clear()
        Next

    End Sub

    ''' <summary>Displays or hides the help picture</summary>
    Public Sub ShowHelp(ByVal a_show As Boolean)
        PictureBox1.Visible = a_show
    End Sub

    ''' <summary>Sets the X-axis unit to displayed</summary>
    Public Sub SetXAxis(ByVal a_XAxis As EnXAxis)
        ' Redraws from the stored data, so the X axis switches without new device input. If the
        ' type is None, only the setting is kept.
        m_XAxis = a_XAxis
        UpdateSpectrum(m_SpectInternal, m_SpectSignals)
    End Sub

    ''' <summary>Resets all transformations of the chart</summary>
    Public Sub AutoScale()
        ' Restores the full scroll range with Value 0 and Scale 1. For example, nSpcVal 512 in
        ' Indices mode gives X from 0 to 512 and Y from 0 to 35000 with gain 1.
        Dim gainFact As Double

        If m_SpectrumType = EnSpectrumType.EmptySpectrum Then
            gainFact = m_EmptyGainFactor
        Else
            gainFact = m_GainFactor
        End If

        With C1Chart1.ChartArea
            .AxisX.ScrollBar.Min = m_xOffset
            .AxisX.ScrollBar.Max = m_xFactor * m_SpectInternal.nSpcVal + m_xOffset
            .AxisX.ScrollBar.Value = 0.0
            .AxisX.ScrollBar.Scale = 1.0
            .AxisY.ScrollBar.Min = 0.0
            .AxisY.ScrollBar.Max = gainFact * 35000.0
            .AxisY2.ScrollBar.Min = 0.0
            .AxisY2.ScrollBar.Max = gainFact * 35000.0
            .AxisY.ScrollBar.Value = 0.0
            .AxisY.ScrollBar.Scale = 1.0
            .AxisY2.ScrollBar.Value = 0.0
            .AxisY2.ScrollBar.Scale = 1.0
        End With
    End Sub
#End Region
    ' end of public functions
    '--------------------------------------------------------------------------------------------------------------------------------

    '''<summary>Gets the spectrum configuration from the device data</summary>
    Private Function GetSpData(ByVal a_Cfg As CDeviceTrendStructures.SConfiguration, _
                               ByVal a_ES As CDeviceTrendStructures.SEmptySpectrum, _
                               ByVal a_AS As CDeviceTrendStructures.SAnalogSignal, _
                               ByVal a_Num As CDeviceTrendStructures.SNumericalData) _
                               As SSpectData
        ' Every device field is turned into a string and parsed back, which accepts any integral
        ' field type. A failure throws, and the public overloads catch it.
        Dim spData As New SSpectData

        spData.nSigVal = Int32.Parse(a_AS.nDftVal.ToString)
        spData.nDftVal = spData.nSigVal
        ' VB "/" divides in floating point and CInt rounds half to even: 1024 gives 512, 1025
        ' gives 512 (from 512.5) and 1027 gives 514 (from 513.5).
        spData.nSpcVal = CInt(spData.nDftVal / 2)
        spData.actualGain = Convert.ToInt16(a_Num.usActualGain)
        spData.WinFunc = 1
        spData.ignFirstSigVal = True
        spData.PowerShiftOffset = 2
        spData.emptyGain = a_ES.Gain
        ' The espActive flag is set from the empty-spectrum gain being non-zero.
        spData.espActive = spData.emptyGain <> 0
        spData.espCmplx = False
        spData.ofdActive = a_Cfg.OverfillDetectionEnable <> 0
        spData.ftbFunc = Int32.Parse(a_Cfg.MeasuringMode.ToString)
        spData.MaxPeakAmp = Int32.Parse(a_Num.usMaxiPeakAmplitude.ToString)
        spData.MaxPeakIndex = Int32.Parse(a_Num.usMaxiPeakIndex.ToString)
        spData.MinPeakAmp = Int32.Parse(a_Cfg.MiniPeakRequired.ToString)
        spData.ftbMaxPeakIndex = Int32.Parse(a_Num.usTbfMaxiPeakIndex.ToString)
        spData.Threshold = Int32.Parse(a_Num.usThresholdBottom.ToString)
        spData.ThresHigh = Int32.Parse(a_Num.usThresholdUp.ToString)
        spData.ftbThreshold = Int32.Parse(a_Num.usThresholdTBF.ToString)
        ' Two points before the search window start. A start of 40 puts the vertical BD line at
        ' index 38.
        spData.bdeMaxIndex = Int32.Parse(a_Num.usSearchWindowStartIndex.ToString) - 2
        spData.bdeMaxAmp = Int32.Parse(a_Cfg.OverfillDetectionThreshold.ToString)
        spData.BotLoIndex = Int32.Parse(a_Num.usTankBottomAreaStartIndex.ToString)
        spData.BotHiIndex = Int32.Parse(a_Num.usTankBottomAreaEndIndex.ToString)
        spData.PlausMin = Int32.Parse(a_Num.usPlausibleWindowStartIndex.ToString)
        spData.PlausMax = Int32.Parse(a_Num.usPlausibleWindowEndIndex.ToString)
        spData.ftbPlausMin = Int32.Parse(a_Num.usTBFPlausWinStartIndex.ToString)
        spData.ftbPlausMax = Int32.Parse(a_Num.usTBFPlausWinEndIndex.ToString)
        ' Both fixed at 0, so DrawChartExtras maps both ends of the tolerance window to the same
        ' pixel.
        spData.ftbTolMin = 0
        spData.ftbTolMax = 0
        spData.StartIndex = Int32.Parse(a_Num.usSearchWindowStartIndex.ToString)
        spData.StopIndex = Int32.Parse(a_Num.usSearchWindowEndIndex.ToString)
        ' Fixed at 1024. DrawChartExtras uses it as the end of the search window when ftbFunc is
        ' positive.
        spData.ftbStopIndex = 1024
        ' Both fields are read from the same device value, so their two triangles share one X
        ' position and differ only in height.
        spData.CorrPeakLoc = Int32.Parse(a_Num.usCorrectedPeakIndex.ToString)
        spData.CorrPeakIndex = Int32.Parse(a_Num.usCorrectedPeakIndex.ToString)
        spData.ftbCorrPeak = Int32.Parse(a_Num.usTbfCorrectedPeakIndex.ToString)
        spData.ftbCompPeak = Int32.Parse(a_Num.usTbfComputedPeakIndex.ToString)
        spData.MreActive = a_Cfg.MultipleReflectionEnable <> 0
        ReDim spData.MreInd(5)
        spData.MreInd(0) = Int32.Parse(a_Num.usPeak_1_Index.ToString)
        spData.MreInd(1) = Int32.Parse(a_Num.usPeak_2_Index.ToString)
        spData.MreInd(2) = Int32.Parse(a_Num.usPeak_3_Index.ToString)
        spData.MreInd(3) = Int32.Parse(a_Num.usPeak_4_Index.ToString)
        spData.MreInd(4) = Int32.Parse(a_Num.usPeak_5_Index.ToString)
        spData.MreInd(5) = Int32.Parse(a_Num.usPeak_6_Index.ToString)

        spData.GainCorrected = True
        spData.vcoScaleFact = 0.0
        spData.offset = a_Cfg.CorrectionOffset
        spData.antElong = a_Cfg.AntennaExtension
        spData.flangeDist = a_Cfg.DistancePiece
        spData.corrFact = a_Cfg.CorrectionFactor
        spData.pipeEna = a_Cfg.PipeEnable <> 0
        spData.pipeDia = a_Cfg.PipeDiameter

        Return spData
    End Function

    ''' <summary>
    ''' Treats the byte as two's complement. &amp;HFF gives -(128 - 127) = -1, &amp;H80 gives -128
    ''' and &amp;H7F stays 127.
    ''' </summary>
    Private Function GetIntegerFromInt8(ByVal a_b As Byte) As Integer

        If (a_b And &H80) <> 0 Then
            Return -(128 - (a_b And &H7F))
        Else
            Return a_b
        End If
    End Function

    ''' <summary>Gets the spectrum signals from the device data</summary>
    Private Function GetSpSignals(ByVal a_SD As SSpectData, ByVal a_ES As CDeviceTrendStructures.SEmptySpectrum, _
                          ByVal a_AS As CDeviceTrendStructures.SAnalogSignal) As SSpectSignals
        Dim i, j As Integer
        Dim spSignals As SSpectSignals

        ' Each signal byte becomes one signed sample, so sig has exactly as many entries as
        ' sigField.
        ReDim spSignals.sig(a_AS.sigField.Length - 1)
        j = a_AS.sigField.Length
        For i = 0 To j - 1
            spSignals.sig(i) = GetIntegerFromInt8(a_AS.sigField(i))
        Next
        ' Empty-spectrum bytes are read in pairs as UInt16 in BitConverter byte order. A trailing
        ' odd byte is dropped by the integer division. Two bytes &H34, &H12 give 4660 on a
        ' little-endian machine.
        If a_ES.Gain > 0 Then

            j = a_ES.EmptySpectrumData.Length \ 2
            ReDim spSignals.espCmplx(j - 1)
            For i = 0 To j - 1
                spSignals.espCmplx(i) = BitConverter.ToUInt16(a_ES.EmptySpectrumData, i * 2)
            Next
        Else
            ' A zero-length array, so CalcAbsEsp copies nothing and esp ends up all zeros.
            ReDim spSignals.espCmplx(-1)
        End If

        ' --- calculate values needed with only device data
        m_SpectInternal = a_SD
        m_SpectSignals = spSignals
        CalcAbsEsp()
        ReDim spSignals.esp(m_SpectSignals.esp.Length - 1)
        m_SpectSignals.esp.CopyTo(spSignals.esp, 0)

        Return spSignals
    End Function

#Region "private functions"
    ''' <summary>Initializes private stuff</summary>
    Private Sub PrivateInit()
        ' Init Brush
        m_BrushLocal = Brushes.SlateBlue
        m_BrushIndex = Brushes.Blue
        m_BrushFTB = Brushes.DeepPink
        ' Alpha 128 makes the tank-bottom polygon half transparent, so the curve stays visible
        ' through it.
        m_BrushBottom = New SolidBrush(Color.FromArgb(128, Color.MediumSlateBlue))

        ' Init Pen
        m_PenPlaus = New Pen(Color.SlateBlue, LINEWIDTH)
        m_PenSrch = New Pen(Color.Blue, LINEWIDTH)
        m_PenTol = New Pen(Color.DeepSkyBlue, LINEWIDTH)

        ' Init signal correction
        m_XAxis = EnXAxis.Indices
        ' The identity transform, which matches the Indices default until CalcXAxis runs.
        m_xFactor = 1.0
        m_xOffset = 0.0
        m_oldSpcVal = 0
        m_oldGain = 0
    End Sub

    ''' <summary>Closes private stuff</summary>
    Private Sub PrivateDone()
        ' Only the objects created in PrivateInit are disposed. The shared system brushes are not.
        If Not IsNothing(m_PenPlaus) Then
            m_PenPlaus.Dispose()
        End If
        If Not IsNothing(m_PenSrch) Then
            m_PenSrch.Dispose()
        End If
        If Not IsNothing(m_PenTol) Then
            m_PenTol.Dispose()
        End If
        If Not IsNothing(m_BrushBottom) Then
            m_BrushBottom.Dispose()
        End If
    End Sub

    ''' <summary>Corrects the gain factor</summary>
    Private Sub CorrectGain()
        ' Both factors are fixed at 1, so all amplitudes are plotted unscaled and the Y ranges are
        ' 0 to 35000.
        m_GainFactor = 1
        m_EmptyGainFactor = 1
    End Sub

    ''' <summary>Sets the X-axis transformation values</summary>
    Private Sub CalcXAxis()
        If m_XAxis = EnXAxis.Indices Then
            m_xFactor = 1.0
            m_xOffset = 0.0
        Else
            ' The offset is negated so that chart X equals index * factor minus the combined
            ' offset. For example, offset 0.1, antElong 100 and flangeDist 1000 give -(0.1 + 58 +
            ' 1.58) = -59.68.
            m_xOffset = -(m_SpectInternal.offset + m_SpectInternal.antElong * 0.58 + m_SpectInternal.flangeDist * 0.00158)
            m_xFactor = m_SpectInternal.corrFact * m_SpectInternal.vcoScaleFact
            ' Applied only when the pipe is enabled with a positive diameter and 19.3556 / pipeDia
            ' is below 1. A diameter of 38.7112 gives f = 0.5, so the factor is scaled by
            ' sqrt(0.75), about 0.866. Smaller diameters leave it unchanged.
            If (m_SpectInternal.pipeEna And m_SpectInternal.pipeDia > 0.0) Then
                Dim f As Double = 19.3556 / m_SpectInternal.pipeDia
                If f < 1.0 Then m_xFactor = m_xFactor * Math.Sqrt(1.0 - f * f)
            End If
        End If
    End Sub

    ''' <summary>Calculates the spectrum from the signals</summary>
    Private Sub CalcSpectrum()
        ' Copies the signal into an nDftVal-long buffer, with zero padding where sig is shorter,
        ' duplicates it into m_corr, then keeps the first nSpcVal entries of each. With nDftVal
        ' 1024 and nSpcVal 512, both arrays hold sig(0) to sig(511).
        ReDim m_spc(0 To m_SpectInternal.nDftVal - 1)
        m_SpectSignals.sig.CopyTo(m_spc, 0)
        ReDim m_corr(0 To m_SpectInternal.nDftVal - 1)
        m_spc.CopyTo(m_corr, 0)
        ReDim Preserve m_spc(0 To m_SpectInternal.nSpcVal - 1)
        ReDim Preserve m_corr(0 To m_SpectInternal.nSpcVal - 1)
    End Sub

    ''' <summary>Calculates the absolute value of the empty spectrum</summary>
    Private Sub CalcAbsEsp()
        ' Same pattern as CalcSpectrum: espCmplx is zero-padded to nDftVal, then cut to the first
        ' nSpcVal points.
        ReDim m_SpectSignals.esp(0 To m_SpectInternal.nDftVal - 1)
        m_SpectSignals.espCmplx.CopyTo(m_SpectSignals.esp, 0)
        ReDim Preserve m_SpectSignals.esp(0 To m_SpectInternal.nSpcVal - 1)
    End Sub

    ''' <summary>Draws the lines like thresholds</summary>
    Private Sub DrawChartLines()
        Dim l1, l2, l3, l4, l5, l6 As ChartDataSeries
        Dim btLbl, mnLbl, bkLbl As C1.Win.C1Chart.Label

        ' Series are fetched by position, so the chart's Group0 must define at least six series in
        ' this order. Labels are fetched by name.
        l1 = C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0)    ' maximum peak
        l2 = C1Chart1.ChartGroups.Group0.ChartData.SeriesList(1)    ' minimum peak
        l3 = C1Chart1.ChartGroups.Group0.ChartData.SeriesList(2)    ' thresholds
        l4 = C1Chart1.ChartGroups.Group0.ChartData.SeriesList(3)    ' block distance
        l5 = C1Chart1.ChartGroups.Group0.ChartData.SeriesList(4)    ' tank bottom
        l6 = C1Chart1.ChartGroups.Group0.ChartData.SeriesList(5)    ' tbf index

        btLbl = C1Chart1.ChartLabels("LblMax")                      ' max point info label
        mnLbl = C1Chart1.ChartLabels("LblMin")                      ' min point info label
        bkLbl = C1Chart1.ChartLabels("LblBlk")                      ' block distance info label

        ' Also called from Paint, so this check keeps the other spectrum types free of threshold
        ' lines.
        If Not ((m_SpectrumType = EnSpectrumType.CorrectedSpectrum) Or _
                (m_SpectrumType = EnSpectrumType.CombinedSpectrum)) Then
            Exit Sub
        End If


        ' maximum
        With l1
            .X.Clear()
            .Y.Clear()
            ' A horizontal line at the gain-scaled maximum amplitude, starting at the peak's X.
            ' The middle point uses the current visible AxisX.Max, which is why Paint rebuilds
            ' these series after a zoom or scroll.
            .X.Add(m_SpectInternal.MaxPeakIndex * m_xFactor + m_xOffset)
            .X.Add(C1Chart1.ChartArea.AxisX.Max)
            .X.Add(m_SpectInternal.nSpcVal * m_xFactor + m_xOffset)
            .Y.Add((m_GainFactor * m_SpectInternal.MaxPeakAmp))
            .Y.Add((m_GainFactor * m_SpectInternal.MaxPeakAmp))
            .Y.Add((m_GainFactor * m_SpectInternal.MaxPeakAmp))
        End With
        ' - label info
        btLbl.Text = (m_GainFactor * m_SpectInternal.MaxPeakAmp).ToString

        ' minimum
        With l2
            .X.Clear()
            .Y.Clear()
            ' Runs from the start of the spectrum to its end at the minimum-peak amplitude.
            .X.Add(m_xOffset)
            .X.Add(C1Chart1.ChartArea.AxisX.Max)
            .X.Add(m_SpectInternal.nSpcVal * m_xFactor + m_xOffset)
            .Y.Add((m_GainFactor * m_SpectInternal.MinPeakAmp))
            .Y.Add((m_GainFactor * m_SpectInternal.MinPeakAmp))
            .Y.Add((m_GainFactor * m_SpectInternal.MinPeakAmp))
        End With
        ' - label info
        mnLbl.Text = "Min. " & (m_GainFactor * m_SpectInternal.MinPeakAmp).ToString

        ' thresholds
        With l3
            .X.Clear()
            .Y.Clear()
            ' Builds a step line. Without the ftb mode the points are (0, ThresHigh), (BotLo,
            ' ThresHigh), (BotLo, Threshold) and (end, Threshold). With it, Threshold ends at
            ' StopIndex and ftbThreshold runs from StopIndex to the end, so the X and Y lists
            ' always get the same number of points.
            .X.Add(m_xOffset)
            .X.Add(m_SpectInternal.BotLoIndex * m_xFactor + m_xOffset)
            .X.Add(m_SpectInternal.BotLoIndex * m_xFactor + m_xOffset)
            If m_SpectInternal.ftbFunc > 0 Then
                .X.Add(m_SpectInternal.StopIndex * m_xFactor + m_xOffset)
                .X.Add(m_SpectInternal.StopIndex * m_xFactor + m_xOffset)
            End If
            .X.Add(m_SpectInternal.nSpcVal * m_xFactor + m_xOffset)

            .Y.Add((m_GainFactor * m_SpectInternal.ThresHigh))
            .Y.Add((m_GainFactor * m_SpectInternal.ThresHigh))
            .Y.Add((m_GainFactor * m_SpectInternal.Threshold))
            .Y.Add((m_GainFactor * m_SpectInternal.Threshold))
            If m_SpectInternal.ftbFunc > 0 Then
                .Y.Add((m_GainFactor * m_SpectInternal.ftbThreshold))
                .Y.Add((m_GainFactor * m_SpectInternal.ftbThreshold))
            End If
        End With

        ' block distance
        With l4
            .X.Clear()
            .Y.Clear()
            ' A vertical line at bdeMaxIndex from 0 to the Y maximum, shown only when ofdActive.
            ' Otherwise the series stays empty and the label keeps its previous text.
            If m_SpectInternal.ofdActive Then
                With l4
                    .X.Add(m_SpectInternal.bdeMaxIndex * m_xFactor + m_xOffset)
                    .X.Add(m_SpectInternal.bdeMaxIndex * m_xFactor + m_xOffset)
                    .X.Add(m_SpectInternal.bdeMaxIndex * m_xFactor + m_xOffset)
                    .Y.Add(0)
                    .Y.Add(C1Chart1.ChartArea.AxisY.Max)
                    .Y.Add(C1Chart1.ChartArea.AxisY.ScrollBar.Max)
                End With
                ' - label info
                bkLbl.Text = "BD " & vbNewLine & m_SpectInternal.bdeMaxAmp.ToString("G6")
            End If
        End With

        ' tbf index
        With l6
            .X.Clear()
            .Y.Clear()
            ' A vertical line at StopIndex up to the full AxisY2 scroll range, present only when
            ' ftbFunc is positive.
            If m_SpectInternal.ftbFunc > 0 Then
                With l6
                    .X.Add(m_SpectInternal.StopIndex * m_xFactor + m_xOffset)
                    .X.Add(m_SpectInternal.StopIndex * m_xFactor + m_xOffset)
                    .Y.Add(0)
                    .Y.Add(C1Chart1.ChartArea.AxisY2.ScrollBar.Max)
                End With
            End If
        End With

    End Sub

    ''' <summary>Draws a triangle</summary>
    Private Sub DrawTriangle(ByVal a_Graphics As Graphics, ByVal a_Brush As Brush, ByVal a_X As Integer, ByVal a_Y As Integer, ByVal a_Size As Integer)
        ' Four points, with the last repeating the apex to close the shape. The apex is at (x, y)
        ' and the base lies size pixels lower, so x=100, y=35, size=6 gives (100,35), (106,41),
        ' (94,41).
        Dim points(3) As Point

        points(0).X = a_X
        points(0).Y = a_Y
        points(1).X = a_X + a_Size
        points(1).Y = a_Y + a_Size
        points(2).X = a_X - a_Size
        points(2).Y = a_Y + a_Size
        points(3) = points(0)
        a_Graphics.FillPolygon(a_Brush, points)
    End Sub

    ''' <summary>Draws all chart extras which are not in the chart model</summary>
    Private Sub DrawChartExtras(ByVal a_Graphics As Graphics)
        Dim maxSrchBeg, maxSrchEnd, ftbTolBeg, ftbTolEnd, ftbPlausBeg, ftbPlausEnd, plausBeg, plausEnd, botX4 As Integer
        Dim peakLoc, peakIndex, posY, ftbPeakIndex, ftbMaxPeakIndex As Integer
        Dim points() As Point
        Dim botX2, botX3 As Integer
        Dim ax_max, ax_min As Double
        Dim ax_maxX, ax_minX As Integer
        Dim ax_maxY, ax_minY As Integer

        If Not ((m_SpectrumType = EnSpectrumType.CorrectedSpectrum) Or _
                (m_SpectrumType = EnSpectrumType.CombinedSpectrum)) Then
            Exit Sub
        End If

        ' ax_minX and ax_minY are the pixel coordinates of the lower-left plot corner, and ax_maxX
        ' and ax_maxY those of the upper-right corner. Because screen Y grows downward, ax_minY is
        ' larger than ax_maxY.
        ax_max = C1Chart1.ChartArea.AxisY.Max
        ax_min = C1Chart1.ChartArea.AxisY.Min
        With C1Chart1.ChartGroups.Group0
            .DataCoordToCoord(C1Chart1.ChartArea.AxisX.Min, ax_min, ax_minX, ax_minY)
            .DataCoordToCoord(C1Chart1.ChartArea.AxisX.Max, ax_max, ax_maxX, ax_maxY)
            ' Only the X pixel is used from these conversions. The 0.0 data Y and the returned
            ' posY are placeholders.
            .DataCoordToCoord(m_SpectInternal.PlausMin * m_xFactor + m_xOffset, 0.0, plausBeg, posY)
            .DataCoordToCoord(m_SpectInternal.PlausMax * m_xFactor + m_xOffset, 0.0, plausEnd, posY)

            .DataCoordToCoord(m_SpectInternal.StartIndex * m_xFactor + m_xOffset, 0.0, maxSrchBeg, posY)
            If m_SpectInternal.ftbFunc > 0 Then
                .DataCoordToCoord(m_SpectInternal.ftbStopIndex * m_xFactor + m_xOffset, 0.0, maxSrchEnd, posY)
                .DataCoordToCoord(m_SpectInternal.ftbPlausMin * m_xFactor + m_xOffset, 0.0, ftbPlausBeg, posY)
                .DataCoordToCoord(m_SpectInternal.ftbPlausMax * m_xFactor + m_xOffset, 0.0, ftbPlausEnd, posY)
                .DataCoordToCoord(m_SpectInternal.ftbTolMin * m_xFactor + m_xOffset, 0.0, ftbTolBeg, posY)
                .DataCoordToCoord(m_SpectInternal.ftbTolMax * m_xFactor + m_xOffset, 0.0, ftbTolEnd, posY)
                .DataCoordToCoord(m_SpectInternal.ftbCorrPeak * m_xFactor + m_xOffset, 0.0, ftbPeakIndex, posY)
                .DataCoordToCoord(m_SpectInternal.ftbCompPeak * m_xFactor + m_xOffset, 0.0, ftbMaxPeakIndex, posY)
            Else
                .DataCoordToCoord(m_SpectInternal.StopIndex * m_xFactor + m_xOffset, 0.0, maxSrchEnd, posY)
                ' Without the ftb mode, the ftb plausibility window collapses onto the right edge.
                ' The second plausibility segment then runs to the edge and the third is skipped.
                ftbPlausBeg = ax_maxX
                ftbPlausEnd = ax_maxX
            End If

            .DataCoordToCoord(m_SpectInternal.CorrPeakLoc * m_xFactor + m_xOffset, 0.0, peakLoc, posY)
            .DataCoordToCoord(m_SpectInternal.CorrPeakIndex * m_xFactor + m_xOffset, 0.0, peakIndex, posY)
            .DataCoordToCoord(m_SpectInternal.BotHiIndex * m_xFactor + m_xOffset, 0.0, botX4, posY)
            .DataCoordToCoord(m_SpectInternal.BotLoIndex * m_xFactor + m_xOffset, 0.0, botX3, posY)
            .DataCoordToCoord(m_SpectInternal.StopIndex * m_xFactor + m_xOffset, 0.0, botX2, posY)
        End With

        ' --- draw plausibility windows
        If plausBeg > ax_minX Then
            a_Graphics.DrawLine(m_PenPlaus, ax_minX, ax_minY + PLAUS_Y, Math.Min(plausBeg, ax_maxX), ax_minY + PLAUS_Y)
        End If
        If ax_maxX > plausEnd And ax_minX < ftbPlausBeg Then
            a_Graphics.DrawLine(m_PenPlaus, Math.Max(plausEnd, ax_minX), _
                ax_minY + PLAUS_Y, Math.Min(ftbPlausBeg, ax_maxX), ax_minY + PLAUS_Y)
        End If
        If ftbPlausEnd < ax_maxX Then
            a_Graphics.DrawLine(m_PenPlaus, Math.Max(ftbPlausEnd, ax_minX), ax_minY + PLAUS_Y, ax_maxX, ax_minY + PLAUS_Y)
        End If
        ' --- draw search windows
        If maxSrchBeg > ax_minX Then
            a_Graphics.DrawLine(m_PenSrch, ax_minX, ax_minY + SEARCH_Y, Math.Min(maxSrchBeg, ax_maxX), ax_minY + SEARCH_Y)
        End If
        If maxSrchEnd < ax_maxX Then
            a_Graphics.DrawLine(m_PenSrch, Math.Max(maxSrchEnd, ax_minX), ax_minY + SEARCH_Y, ax_maxX, ax_minY + SEARCH_Y)
        End If
        ' --- draw FTB tolerance window
        If m_SpectInternal.ftbFunc > 0 Then
            If ax_maxX > ftbTolBeg And ax_minX < ftbTolEnd Then
                a_Graphics.DrawLine(m_PenTol, Math.Max(ftbTolBeg, ax_minX), ax_maxY - FTB_TOL_Y, _
                    Math.Min(ftbTolEnd, ax_maxX), ax_maxY - FTB_TOL_Y)
            End If

        End If

        ' --- draw Local search peak
        If (peakLoc >= ax_minX) And (peakLoc <= ax_maxX) Then
            DrawTriangle(a_Graphics, m_BrushLocal, peakLoc, ax_minY + PEAK_LOCAL_Y, 6)
        End If
        ' --- draw maximum peak index
        If (peakIndex >= ax_minX) And (peakIndex <= ax_maxX) Then
            DrawTriangle(a_Graphics, m_BrushIndex, peakIndex, ax_minY + PEAK_INDEX_Y, 6)
        End If
        ' --- draw correlated peak from FTB
        If m_SpectInternal.ftbFunc > 0 Then
            If (ftbPeakIndex >= ax_minX) And (ftbPeakIndex <= ax_maxX) Then
                DrawTriangle(a_Graphics, m_BrushFTB, ftbPeakIndex, ax_minY + PEAK_CORR_Y, 6)
            End If
            ' --- draw computed peak from FT
            If (ftbMaxPeakIndex >= ax_minX) And (ftbMaxPeakIndex <= ax_maxX) Then
                DrawTriangle(a_Graphics, m_BrushFTB, ftbMaxPeakIndex, ax_minY + PEAK_COMP_Y, 6)
            End If
        End If

        ' --- draw tank bottom
        ReDim points(6)
        points(0).X = botX4
        points(0).Y = ax_minY
        points(1).X = botX4
        points(1).Y = ax_minY - TANK_BOT_1
        points(2).X = botX3
        points(2).Y = ax_minY - TANK_BOT_1
        points(3).X = botX3
        points(3).Y = ax_minY - TANK_BOT_2
        points(4).X = botX2
        points(4).Y = ax_minY - TANK_BOT_2
        points(5).X = botX2
        points(5).Y = ax_minY
        points(6) = points(0)
        ' Clipping to the plot rectangle hides any part of the polygon outside the visible range.
        ' ResetClip runs before the region is disposed, so later painting is not clipped.
        Using clipRegion As New Region(New Rectangle(ax_minX, ax_maxY, ax_maxX - ax_minX, ax_minY - ax_maxY))
            a_Graphics.Clip = clipRegion
            a_Graphics.FillPolygon(m_BrushBottom, points)
            a_Graphics.ResetClip()
        End Using
    End Sub

    ''' <summary>Draws the chart spectrum</summary>
    Private Sub DrawChartSpectrum()
        ' draws the spectrum
        Dim series As ChartData
        Dim spcGain As Integer
        Dim i As Integer
        Dim reflLbl() As C1.Win.C1Chart.Label
        Dim scale, min As Double

        ReDim reflLbl(5)
        reflLbl(0) = C1Chart1.ChartLabels("LblMre0")
        reflLbl(1) = C1Chart1.ChartLabels("LblMre1")
        reflLbl(2) = C1Chart1.ChartLabels("LblMre2")
        reflLbl(3) = C1Chart1.ChartLabels("LblMre3")
        reflLbl(4) = C1Chart1.ChartLabels("LblMre4")
        reflLbl(5) = C1Chart1.ChartLabels("LblMre5")

        ' The X scroll range always follows the current point count and transform. Zoom and
        ' position are reset only when the count changes, so a zoom survives updates of the same
        ' size.
        C1Chart1.ChartArea.AxisX.ScrollBar.Min = m_xOffset
        C1Chart1.ChartArea.AxisX.ScrollBar.Max = m_SpectInternal.nSpcVal * m_xFactor + m_xOffset
        If m_SpectInternal.nSpcVal <> m_oldSpcVal Then
            C1Chart1.ChartArea.AxisX.ScrollBar.Value = 0.0
            C1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1.0
            m_oldSpcVal = m_SpectInternal.nSpcVal
        End If

        If m_SpectrumType = EnSpectrumType.EmptySpectrum Then
            spcGain = m_EmptyGainFactor
        Else
            spcGain = m_GainFactor
        End If
        ' The first draw sets the Y scrollbars to 0 through gain * 35000 at full view.
        If m_oldGain = 0 Then
            C1Chart1.ChartArea.AxisY.ScrollBar.Min = 0.0
            C1Chart1.ChartArea.AxisY.ScrollBar.Max = spcGain * Y_AMPLITUDE
            C1Chart1.ChartArea.AxisY2.ScrollBar.Min = 0.0
            C1Chart1.ChartArea.AxisY2.ScrollBar.Max = spcGain * Y_AMPLITUDE
            C1Chart1.ChartArea.AxisY.ScrollBar.Value = 0.0
            C1Chart1.ChartArea.AxisY2.ScrollBar.Value = 0.0
            C1Chart1.ChartArea.AxisY.ScrollBar.Scale = 1.0
            C1Chart1.ChartArea.AxisY2.ScrollBar.Scale = 1.0
            m_oldGain = spcGain
        End If
        ' Keeps the visible amplitude span when the gain changes. With old gain 2, a range of
        ' 70000 and Scale 0.5, a new gain of 4 gives 0.5 * 70000 / 4 / 35000 = 0.25, and 0.25 *
        ' 140000 is again 35000. A result above 1 leaves the axis as it is.
        If m_oldGain <> spcGain Then
            min = C1Chart1.ChartArea.AxisY.Min
            scale = (C1Chart1.ChartArea.AxisY.ScrollBar.Scale * C1Chart1.ChartArea.AxisY.ScrollBar.Max / spcGain) / 35000.0
            If scale <= 1.0 Then
                C1Chart1.ChartArea.AxisY.ScrollBar.Min = 0.0
                C1Chart1.ChartArea.AxisY.ScrollBar.Max = spcGain * Y_AMPLITUDE
                C1Chart1.ChartArea.AxisY2.ScrollBar.Min = 0.0
                C1Chart1.ChartArea.AxisY2.ScrollBar.Max = spcGain * Y_AMPLITUDE
                C1Chart1.ChartArea.AxisY.ScrollBar.Scale = scale
                C1Chart1.ChartArea.AxisY2.ScrollBar.Scale = scale
                C1Chart1.ChartArea.AxisY.Min = min
                C1Chart1.ChartArea.AxisY2.Min = min
            End If
            m_oldGain = spcGain
        End If

        ' In Group1, series 1 is the main curve, series 2 holds peak markers and series 0 holds
        ' the power curve shown beside the corrected one in the combined view.
        series = C1Chart1.ChartGroups.Group1.ChartData
        series.SeriesList(0).PointData.Clear()
        series.SeriesList(1).PointData.Clear()
        series.SeriesList(2).PointData.Clear()
        For i = 0 To m_SpectInternal.nSpcVal - 1

            series.SeriesList(1).X.Add(i * m_xFactor + m_xOffset)
            Select Case m_SpectrumType
                Case EnSpectrumType.CorrectedSpectrum, EnSpectrumType.CombinedSpectrum
                    series.SeriesList(1).Y.Add(m_GainFactor * m_corr(i))
                    ' Draw peaks
                    If i = m_SpectInternal.MaxPeakIndex Or _
                    ((m_SpectInternal.ftbFunc > 0) And (i = m_SpectInternal.ftbMaxPeakIndex)) Then
                        series.SeriesList(2).X.Add(i * m_xFactor + m_xOffset)
                        series.SeriesList(2).Y.Add(m_GainFactor * m_corr(i))
                    End If
                    If m_SpectrumType = EnSpectrumType.CombinedSpectrum Then
                        series.SeriesList(0).X.Add(i * m_xFactor + m_xOffset)
                        series.SeriesList(0).Y.Add(m_GainFactor * m_spc(i))
                    End If
                Case EnSpectrumType.EmptySpectrum
                    series.SeriesList(1).Y.Add(m_EmptyGainFactor * m_SpectSignals.esp(i))
                Case EnSpectrumType.PowerSpectrum
                    series.SeriesList(1).Y.Add(m_GainFactor * m_spc(i))
            End Select
        Next

        ' draws the reflection indexes
        If m_SpectrumType = EnSpectrumType.CorrectedSpectrum Then
            For i = 0 To 5
                ' - draw multi reflection indexes of corr. signal
                If (m_SpectInternal.MreActive) And Not (m_SpectInternal.MreInd(i) = 0) Then
                    reflLbl(i).AttachMethodData.SeriesIndex = 1
                    reflLbl(i).AttachMethodData.PointIndex = m_SpectInternal.MreInd(i)
                    reflLbl(i).Text = i.ToString
                    reflLbl(i).Visible = True
                Else
                    reflLbl(i).Visible = False
                End If
            Next i
        End If

    End Sub

    ''' <summary>Chart Paint Ereignis</summary>
    Private Sub C1Chart1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles C1Chart1.Paint
        ' The extras are not chart data, so they must be repainted on every Paint.
        DrawChartExtras(e.Graphics)
        If m_SpectrumType = EnSpectrumType.CombinedSpectrum Or _
               (m_SpectrumType = EnSpectrumType.CorrectedSpectrum) Then
            ' DrawChartLines uses the visible axis maxima, so it reruns only when the view has
            ' changed since the last paint.
            If (C1Chart1.ChartArea.AxisX.Max <> m_oldXMax) Or (C1Chart1.ChartArea.AxisY.Max <> m_oldYMax) Then
                DrawChartLines()
            End If
        End If
        m_oldXMax = C1Chart1.ChartArea.AxisX.Max
        m_oldYMax = C1Chart1.ChartArea.AxisY.Max
        ' Copying the Y scroll state to Y2 keeps both Y axes zoomed and scrolled together.
        C1Chart1.ChartArea.AxisY2.ScrollBar.Value = C1Chart1.ChartArea.AxisY.ScrollBar.Value
        C1Chart1.ChartArea.AxisY2.ScrollBar.Scale = C1Chart1.ChartArea.AxisY.ScrollBar.Scale
    End Sub

    ''' <summary>Click event Handler for the PictureBox1</summary>
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        PictureBox1.Visible = False
    End Sub

    ''' <summary>Sets the position of the PictureBox</summary>
    Private Sub C1Chart1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1Chart1.Resize
        ' Centers the help picture on the chart using integer division. A 600-pixel chart at Left
        ' 0 with a 200-pixel picture gives Left 200.
        PictureBox1.Left = C1Chart1.Left + C1Chart1.Width \ 2 - PictureBox1.Width \ 2
        PictureBox1.Top = C1Chart1.Top + C1Chart1.Height \ 2 - PictureBox1.Height \ 2
    End Sub

    Private Sub C1Chart1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles C1Chart1.MouseMove
        Dim dX, dY As Double

        If m_SpectrumType <> EnSpectrumType.None Then
            ' Converts the pixel to data values through Group1, the spectrum group. The event
            ' fires only over the plot area while a spectrum is shown.
            If C1Chart1.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.PlotArea Then
                With C1Chart1.ChartGroups.Group1
                    .CoordToDataCoord(e.X, e.Y, dX, dY)
                End With
                RaiseEvent MouseOverChart(e.X, e.Y, dX, dY)
            End If
        End If
    End Sub

    Private Sub C1Chart1_Transform(ByVal sender As Object, ByVal e As C1.Win.C1Chart.TransformEventArgs) Handles C1Chart1.Transform
        Dim min_diff_x As Double
        Dim max_diff_x As Double
        Dim min_diff_y As Double
        Dim max_diff_y As Double

        With C1Chart1.ChartArea
            min_diff_x = .AxisX.Min - e.MinX
            max_diff_x = .AxisX.Max - e.MaxX
            min_diff_y = .AxisY.Min - e.MinY
            max_diff_y = .AxisY.Max - e.MaxY

            ' Equal shifts of min and max on both axes, within 0.00001, mean a pure pan. Such a
            ' pan is cancelled if it would leave the scroll range: with X 0 to 100 and a scroll
            ' max of 100, a move to 10 to 110 is refused. Zooms change the two shifts unequally
            ' and are not limited here.
            If Math.Abs(min_diff_x - max_diff_x) < 0.00001 And Math.Abs(min_diff_y - max_diff_y) < 0.00001 Then
                e.Cancel = (e.MinX < .AxisX.ScrollBar.Min) Or (e.MaxX > .AxisX.ScrollBar.Max) Or _
                            (e.MinY < .AxisY.ScrollBar.Min) Or (e.MaxY > .AxisY.ScrollBar.Max)
            End If
        End With
    End Sub
#End Region

End Class
