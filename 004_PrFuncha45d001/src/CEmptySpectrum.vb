' Shows the most recent empty spectrum from a trend container as a blue bar chart, with a tooltip
' for each bar. SetLanguage fills the caption, the menu entry and the tooltip labels from the
' translator. SetTrendContainer stores the container and redraws at once, so it must run before
' UpdateControl or the tooltip handler, because both read the container. UpdateControl turns the
' raw spectrum bytes into 16-bit values in series 0. The ShowTooltip handler reads the bar under
' the pointer back from that series and adds recording details and a corrected distance in
' millimetres, which it works out from the device configuration.
Option Strict Off
Option Explicit On

Imports JALDETO.GUI
Imports DTM
Imports IXRIRIO.CommonTools2

<System.CLSCompliant(False)> Partial Public Class CEmptySpectrum
    Implements IDeviceTrendControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Enable & Initialize Tooltips of Spectrum Graph
        C1Chart1.ToolTip.Enabled = True
        ' Both delays are zero, so the per-bar tooltip appears as soon as the pointer rests on a
        ' bar.
        C1Chart1.ToolTip.InitialDelay = 0
        C1Chart1.ToolTip.ReshowDelay = 0

    End Sub

    ''' <summary>
    ''' ControlName returns this fixed value, which SetLanguage never translates.
    ''' </summary>
    Private MY_NAME As String = "EmptySpectrumGraph"
    Private m_Caption As String
    Private m_MenuEntry As String
    ''' <summary>
    ''' This stays Nothing until SetTrendContainer runs, and UpdateControl and the tooltip handler
    ''' both read it without a check.
    ''' </summary>
    Private m_TrendContainer As IDeviceTrendContainer
    Private m_Translator As CJaldetoPrivateGUITranslator

    ''' <summary>
    ''' The interface requires Close, but this control does no work in it.
    ''' </summary>
    Public Sub Close() Implements IDeviceTrendControl.Close
    End Sub

    Public ReadOnly Property Caption() As String Implements IDeviceTrendControl.Caption
        Get
            Return m_Caption
        End Get
    End Property

    Public ReadOnly Property ConfigControl() As System.Windows.Forms.UserControl Implements IDeviceTrendControl.ConfigControl
        Get
            ' Returning Nothing means this view offers its host no configuration panel.
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ControlName() As String Implements IDeviceTrendControl.ControlName
        Get
            Return MY_NAME
        End Get
    End Property

    Public ReadOnly Property MenuEntry() As String Implements IDeviceTrendControl.MenuEntry
        Get
            Return m_MenuEntry
        End Get
    End Property

    ''' <summary>
    ''' These labels go into the tooltip header and are Nothing until SetLanguage fills them.
    ''' </summary>
    Dim m_RecordingType As String
    Dim m_AverageFull As String
    Dim m_AveragePartial As String
    Dim m_MaxiFull As String
    Dim m_MaxiPartial As String
    Dim m_Distance As String

    ''' <summary>
    ''' Set the language for the control
    ''' </summary>
    ''' <param name="a_Translator">Translator including texts for the control</param>
    Public Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator) Implements IDeviceTrendControl.SetLanguage
        m_Translator = a_Translator
        m_MenuEntry = a_Translator.GetEntry("cpt_SpectrumSignals")
        m_Caption = a_Translator.GetEntry("cpt_EmptySpectrumGraph")
        m_RecordingType = a_Translator.GetEntry("lbl_RecordingType")
        m_AverageFull = a_Translator.GetEntry("lbl_AverageFull")
        m_AveragePartial = a_Translator.GetEntry("lbl_AveragePartial")
        m_MaxiFull = a_Translator.GetEntry("lbl_MaxiFull")
        m_MaxiPartial = a_Translator.GetEntry("lbl_MaxiPartial")
        m_Distance = m_Translator.GetEntry("lbl_Distance")

        ' These lookups replace the English defaults declared next to the tooltip handler, so
        ' tooltips show English text until SetLanguage runs.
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

        ' The control may not be placed in a parent yet, so the caption goes to the parent's Text
        ' only when there is one.
        If Not Me.Parent Is Nothing Then
            Me.Parent.Text = m_Caption
        End If
    End Sub

    ''' <summary>
    ''' Set the container where the control can obtain the trend data
    ''' </summary>
    ''' <param name="a_Container">Trend container</param>
    Public Sub SetTrendContainer(ByVal a_Container As IDeviceTrendContainer) Implements IDeviceTrendControl.SetTrendContainer
        m_TrendContainer = a_Container
        ' Redraws at once, so a container passed as Nothing makes UpdateControl fail when it reads
        ' Count.
        UpdateControl()
    End Sub

    ''' <summary>
    ''' Update the control with the current trend data
    ''' </summary>
    Public Sub UpdateControl() Implements IDeviceTrendControl.UpdateControl
        ' A container with no records sends control to the Else branch, which only empties the
        ' chart.
        If (m_TrendContainer.Count > 0) Then
            Dim l_Data As CDeviceTrendStructures.SEmptySpectrum = m_TrendContainer.EmptySpectrum
            Dim l_SpectrAreaData As CSpectrumDisplay.SSpectSignals

            'Draw Spectrum
            Dim l_Value As Integer
            Dim l_Max As Integer
            Dim l_LastArrayIdx As Integer

            ' Each value takes two bytes, and integer division drops an odd trailing byte; for
            ' example, 1024 bytes give last index 511, so 512 values. With fewer than two bytes
            ' the index is -1, the array is empty and both loops are skipped.
            l_LastArrayIdx = (l_Data.EmptySpectrumData.Length \ 2) - 1

            ReDim l_SpectrAreaData.espCmplx(0 To l_LastArrayIdx)

            For cnt As Integer = 0 To l_LastArrayIdx
                ' BitConverter reads the two bytes at offset cnt*2 in the machine's byte order, so
                ' each value lies between 0 and 65535 and always fits in an Integer.
                l_SpectrAreaData.espCmplx(cnt) = CInt(System.BitConverter.ToUInt16(l_Data.EmptySpectrumData, cnt * 2))
            Next

            ' Delete all Series from Group 0 and create first Serie again with blue color
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Clear()

            ' The series list is cleared and rebuilt on each update, so repeated calls never add
            ' points on top of the earlier spectrum.
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries()
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).FillStyle.Color1 = Color.Blue

            'Dont Show Outline around Bar
            C1Chart1.ChartGroups.Group0.ShowOutline = False

            ' Add a second new Series which contains no data but is only
            ' nesessary to get the C1Chart with the right colored Bar
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries()
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(1).FillStyle.Color1 = Color.Blue

            With C1Chart1.Header
                ' The header shows the timestamp of the newest record (Count - 1), while the bars
                ' come from the container's EmptySpectrum.
                .Text = Convert.ToString(m_TrendContainer.GetTimeStamp(m_TrendContainer.Count - 1))
            End With

            ' The largest amplitude becomes the top of the Y scroll range; because it starts at 0,
            ' an all-zero spectrum gives a range of 0 to 0.
            l_Max = 0
            For cnt As Integer = 0 To l_SpectrAreaData.espCmplx.Length - 1
                ' The X values are the array positions 0 to n-1, and the tooltip handler relies on
                ' this when it looks a point up by its index.
                C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).X.Add(cnt)
                l_Value = l_SpectrAreaData.espCmplx(cnt)
                C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y.Add(l_Value)

                If l_Value > l_Max Then
                    l_Max = l_Value
                End If
            Next

            ' The X scroll range is fixed at 0 to 512 whatever the data length, so a 512-value
            ' spectrum fills positions 0 to 511.
            C1Chart1.ChartArea.AxisX.ScrollBar.Max = 512
            C1Chart1.ChartArea.AxisX.ScrollBar.Min = 0
            C1Chart1.ChartArea.AxisX.AutoMajor = True

            C1Chart1.ChartArea.AxisY.ScrollBar.Min = 0
            C1Chart1.ChartArea.AxisY.ScrollBar.Max = l_Max
            C1Chart1.ChartArea.AxisY.AutoMajor = True

            C1Chart1.ChartArea.AxisY.ScrollBar.Visible = True
            C1Chart1.ChartArea.AxisX.ScrollBar.Visible = True
        Else

            ' With no records only the series are removed, so the header text and axis settings
            ' from the last drawing stay in place.
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Clear()
        End If
    End Sub

    ''' <summary>
    ''' The interface requires this method, but this control does no work in it.
    ''' </summary>
    Public Sub UpdateControlSettings() Implements IDeviceTrendControl.UpdateControlSettings

    End Sub

    Public Event ScaleChanged As IDeviceTrendControl.ScaleChangedEventHandler Implements IDeviceTrendControl.ScaleChanged

#Region "Private Functions"
    ''' <summary>
    ''' Centers the label on the region
    ''' </summary>
    Private Sub CenterLabel()
        ' Half of the free space goes on each side; for example, a 400-pixel-wide control and a
        ' 100-pixel label give x = 150. CInt rounds .5 results to the nearest even number.
        Dim xLoc As Integer = CInt((Me.Width - Me.lbl_NoEmptySpectrum.Width) / 2)
        Dim yLoc As Integer = CInt((Me.Height - Me.lbl_NoEmptySpectrum.Height) / 2)
        lbl_NoEmptySpectrum.Location = New System.Drawing.Point(xLoc, yLoc)
    End Sub

    ''' <param name="a_ChartCtrl">Control which values have to be analyzed</param>
    Private Function GetMaximumValue( _
      ByVal a_ChartCtrl As C1.Win.C1Chart.C1Chart) _
      As Double
        ' The scan starts at 0, so if every Y value in every group and series is negative, or
        ' there is no data, the result is 0.
        Dim l_ReturnValue As Double = 0

        Dim l_Group As C1.Win.C1Chart.ChartGroup
        Dim l_CurrentSerie As C1.Win.C1Chart.ChartDataSeries
        Dim l_CurrentValue As Double

        For Each l_Group In a_ChartCtrl.ChartGroups.ChartGroupsCollection
            For Each l_CurrentSerie In l_Group.ChartData.SeriesList
                For Each l_CurrentValue In l_CurrentSerie.Y
                    If l_CurrentValue > l_ReturnValue Then l_ReturnValue = l_CurrentValue
                Next
            Next
        Next
        Return l_ReturnValue
    End Function

    ''' <summary>
    ''' Each known unit code multiplies by its millimetre factor; for example, 2 feet gives 609.6
    ''' mm. An unmatched code leaves the result at 0.
    ''' </summary>
    Private Function GetLengthValueInMillimeters(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double
        Dim l_return As Double

        Select Case a_unitCode
            Case eLengthUnits.UnitFeet
                l_return = a_value * 304.8
            Case eLengthUnits.UnitMeters
                l_return = a_value * 1000
            Case eLengthUnits.UnitInches
                l_return = a_value * 25.4
            Case eLengthUnits.UnitCenti
                l_return = a_value * 10
            Case eLengthUnits.UnitMillimeters
                l_return = a_value * 1
        End Select

        Return l_return
    End Function
#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Center the label again
    ''' </summary>
    Private Sub CEmptySpectrum_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The label is centred again after every resize, because its position is worked out from
        ' the current control size.
        CenterLabel()
    End Sub

    ''' <summary>
    ''' These codes are compared with the configuration's AntennaType when the tooltip handler picks
    ''' its correction path.
    ''' </summary>
    Const WAVE_HORN_PP As Byte = 0
    Const WAVE_HORN_PTFE As Byte = 1
    Const METALLIC_HORN As Byte = 2
    Const WAVE_STICK As Byte = 3
    Const WAVE_GUIDE As Byte = 4

    Const SPEED_OF_LIGHT As Double = 2.99792458E+08
    ''' <summary>
    ''' The tooltip handler divides the antenna length by these values to get the ratios used in the
    ''' extension and distance-piece corrections.
    ''' </summary>
    Const ANTENNA_EXTENSION_DIAMETER As Double = 0.022
    Const DISTANCE_PIECE_DIAMETER As Double = 0.022
    ''' <summary>
    ''' The PTFE horn extension correction uses sqrt(2.2) - 1, which is about 0.483 per unit of
    ''' extension.
    ''' </summary>
    Const EPSILONR_PTFE As Double = 2.2

    ''' <summary>
    ''' PipeEnable is compared with ACTIVATED to decide whether the pipe correction applies.
    ''' </summary>
    Const NOT_ACTIVATED As Byte = 0
    Const ACTIVATED As Byte = 1
    ''' <summary>
    ''' These are English defaults, and SetLanguage replaces them with translated text.
    ''' </summary>
    Dim tt_DeadZone As String = "-----Dead Zone-----"
    Dim tt_Gain As String = "Gain = "
    Dim tt_Index As String = "Index = "
    Dim tt_Amplitude As String = "Amplitude = "
    Dim tt_Plausible_Window As String = "------------Plausible Window------------"
    Dim tt_TbfPlausibleWindow As String = "-----TBF Plausible Window-----"
    Dim tt_CorrectedSpectrum As String = "---------- Corrected Spectrum ----------"
    Dim tt_CorrectedLevelIndex As String = "Corrected Level Index = "
    Dim tt_CorrectedDistance As String = "Corrected Distance = "
    Dim tt_EmptySpecEnableFALSE As String = "Empty Spectrum Enable = FALSE "
    Dim tt_EmptySpecEnableTRUE As String = "Empty Spectrum Enable = TRUE "
    Dim tt_Threshold As String = "Threshold"
    Dim tt_Distance As String = "Distance = "

    Private Sub C1Chart1_ShowTooltip(ByVal sender As Object, ByVal e As C1.Win.C1Chart.ShowTooltipEventArgs) Handles C1Chart1.ShowTooltip
        Dim l_TooltipText As String = ""
        ' These C printf-style patterns go in as the custom part of {0:...} for
        ' CAnsiCFormatProvider; the mm pattern keeps one decimal and the other keeps none.
        Dim l_Format_mm As String = "%5.1lf"
        Dim l_Format As String = "%5.0lf"
        Dim l_SpectrGroup As C1.Win.C1Chart.ChartGroup
        Dim l_Index As Integer
        Dim l_Amplitude As Integer
        Dim l_ConfigPar As CDeviceTrendStructures.SConfiguration

        ' The same empty-container guard as UpdateControl; with no records no tooltip text is set.
        If m_TrendContainer.Count > 0 Then
            Dim l_Data As CDeviceTrendStructures.SEmptySpectrum = m_TrendContainer.EmptySpectrum
            Dim l_NumericalData As CDeviceTrendStructures.SNumericalData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)

            ' The configuration comes from the first record (index 0), while the numerical scale
            ' comes from the newest one.
            l_ConfigPar = m_TrendContainer.Configuration(0)

            ' Only series 0 holds data, so other senders, such as the empty second series, get no
            ' tooltip.
            If (sender.Equals(C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0))) Then

                Dim l_AntennaExtLen As Double
                Dim l_DistancePieceLen As Double
                Dim l_AntennenLength As Double
                Dim l_WaveLengthAPipe As Double
                Dim l_CalibFactor As Double
                Dim l_CorrectOffset As Double
                Dim l_PipeDia As Double
                Dim l_TankHeight As Double
                Dim l_SpecPowerCorrected As Double

                l_SpectrGroup = C1Chart1.ChartGroups.Group0
                ' X was filled with 0 to n-1, so the position found here equals the point index
                ' itself.
                l_Index = C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).X.IndexOf(e.PointIndex)
                ' The values came from 16-bit unsigned data, so the conversion stays within UInt16
                ' range.
                l_Amplitude = Convert.ToUInt16(C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y.Item(l_Index))

                ' Codes 1 and 3 are average recordings and 0 and 2 are maximum recordings; the
                ' partial forms (3 and 2) also show the range in mm. Any other code leaves the
                ' header text empty.
                Select Case l_Data.Recording
                    Case 1
                        l_TooltipText = _
                          m_RecordingType + " = " + _
                          m_AverageFull + ChrW(13) + _
                          tt_Gain + String.Format(New CAnsiCFormatProvider, ("{0:" + l_Format + "}"), CDbl(l_Data.Gain))
                    Case 3
                        l_TooltipText = _
                         m_RecordingType + " = " + _
                         m_AveragePartial + ChrW(13) + _
                         tt_Gain + String.Format(New CAnsiCFormatProvider, ("{0:" + l_Format + "}"), CDbl(l_Data.Gain)) + ChrW(13) + _
                         m_Distance + " = " + String.Format(New CAnsiCFormatProvider, ("{0:" + l_Format_mm + "}"), CDbl(l_Data.Range)) + " mm"

                    Case 0
                        l_TooltipText = _
                         m_RecordingType + " = " + _
                         m_MaxiFull + ChrW(13) + _
                         tt_Gain + String.Format(New CAnsiCFormatProvider, ("{0:" + l_Format + "}"), CDbl(l_Data.Gain))
                    Case 2
                        l_TooltipText = _
                       m_RecordingType + " = " + _
                       m_MaxiPartial + ChrW(13) + _
                       tt_Gain + String.Format(New CAnsiCFormatProvider, ("{0:" + l_Format + "}"), CDbl(l_Data.Gain)) + ChrW(13) + _
                       m_Distance + " = " + String.Format(New CAnsiCFormatProvider, ("{0:" + l_Format_mm + "}"), CDbl(l_Data.Range)) + " mm"

                End Select

                ' PP horns and metallic horns use one antenna-length constant, and every other
                ' type uses the second one.
                If (l_ConfigPar.AntennaType = WAVE_HORN_PP) Or (l_ConfigPar.AntennaType = METALLIC_HORN) Then
                    l_AntennenLength = 0.50271432912820851 / 16.17721591111111
                Else
                    l_AntennenLength = 0.5358853384615385 / 16.268299999999996
                End If

                ' The offset and pipe diameter are converted to millimetres using the configured
                ' unit code, so the corrections below work in millimetres.
                l_CorrectOffset = GetLengthValueInMillimeters(l_ConfigPar.CorrectionOffset, l_ConfigPar.LengthUnit)
                l_PipeDia = GetLengthValueInMillimeters(l_ConfigPar.PipeDiameter, l_ConfigPar.LengthUnit)
                l_TankHeight = GetLengthValueInMillimeters(l_ConfigPar.TankHeight, l_ConfigPar.LengthUnit)
                l_CalibFactor = l_ConfigPar.CorrectionFactor

                ' An extension is only corrected when its length is positive; for example, a PTFE
                ' horn with extension 100 adds about 48.3 to the offset.
                If CDbl(l_ConfigPar.AntennaExtension) > 0 Then
                    If l_ConfigPar.AntennaType = WAVE_HORN_PTFE Then
                        ' antenna extension correction Wave Horn PTFE
                        l_AntennaExtLen = Math.Sqrt(EPSILONR_PTFE) - 1
                        l_CorrectOffset = l_CorrectOffset + l_AntennaExtLen * CDbl(l_ConfigPar.AntennaExtension)
                    Else
                        ' antenna extension correction
                        l_AntennaExtLen = l_AntennenLength / ANTENNA_EXTENSION_DIAMETER
                        ' Applies only when the ratio is below 1, which keeps the square root
                        ' real; a ratio of 0.6 gives 1/0.8 = 1.25, so 0.25 times the extension is
                        ' added.
                        If l_AntennaExtLen < 1 Then
                            l_AntennaExtLen = 1 / Math.Sqrt(1 - l_AntennaExtLen * l_AntennaExtLen)
                            l_CorrectOffset = l_CorrectOffset + (l_AntennaExtLen - 1) * CDbl(l_ConfigPar.AntennaExtension)
                        End If
                    End If
                End If

                If CDbl(l_ConfigPar.DistancePiece) > 0 Then
                    ' Distance Piece Correction
                    l_DistancePieceLen = l_AntennenLength / DISTANCE_PIECE_DIAMETER
                    ' Uses the same ratio test, but adds the whole factor, so a ratio of 0.6 adds
                    ' 1.25 times the distance-piece length.
                    If l_DistancePieceLen < 1 Then
                        l_DistancePieceLen = 1 / Math.Sqrt(1 - l_DistancePieceLen * l_DistancePieceLen)
                        l_CorrectOffset = l_CorrectOffset + l_DistancePieceLen * CDbl(l_ConfigPar.DistancePiece)
                    End If
                End If

                ' Requiring a positive diameter prevents division by zero; the ratio is antenna
                ' length x 1000 / (1.7 x diameter), and when it is below 1 the calibration factor
                ' is scaled by sqrt(1 - r^2), so 0.6 gives 0.8.
                If (l_ConfigPar.PipeEnable = ACTIVATED) And (l_PipeDia > 0) Then
                    ' Pipe correction factor
                    l_WaveLengthAPipe = l_AntennenLength * 1000 / (1.7 * l_PipeDia)
                    If l_WaveLengthAPipe < 1 Then
                        l_WaveLengthAPipe = Math.Sqrt(1 - l_WaveLengthAPipe * l_WaveLengthAPipe)
                        l_CalibFactor = l_CalibFactor * l_WaveLengthAPipe
                    End If
                End If

                ' Corrected distance = (index x line scale - offset) x factor; for example, index
                ' 100, scale 5, offset 20 and factor 1 give 480 mm.
                l_SpecPowerCorrected = (CDbl(l_Index) * l_NumericalData.fSpectraLinesScale - l_CorrectOffset) * l_CalibFactor

                l_SpectrGroup = Nothing

                ' The tooltip lines are separated by carriage-return characters: the recording
                ' header, a separator, then amplitude, index and corrected distance.
                e.TooltipText = _
                    l_TooltipText + ChrW(13) + _
                    "-------------------------------------------- " + Chr(13) + _
                    tt_Amplitude + l_Amplitude.ToString + ChrW(13) + _
                    tt_Index + String.Format(New CAnsiCFormatProvider, ("{0:" + l_Format + "}"), CDbl(l_Index)) + ChrW(13) + _
                    tt_Distance + String.Format(New CAnsiCFormatProvider, ("{0:" + l_Format_mm + "}"), l_SpecPowerCorrected) + " mm"

            End If
        End If
    End Sub

#End Region

End Class
