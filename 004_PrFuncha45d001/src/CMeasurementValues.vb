' Shows the newest sample of a device trend as six bars on a chart: level, distance, volume,
' ullage, reflection and current output, each with a translated label carrying the formatted
' value. SetLanguage stores the caption and label templates. SetTrendContainer supplies the data
' source. UpdateControl reads the last numerical sample, the last configuration entry and the
' conversion table, and converts tank height, blocking distance and the table's last volume into
' millimetres or litres to get each bar's scale. The helper functions turn raw values into display
' strings or base units by unit code. SetTrendContainer and SetLanguage must both have run before
' UpdateControl, because it uses the container and the label templates without checking for
' Nothing.
Option Strict Off
Option Explicit On 
Imports IksDtmPrivateFunctions
Imports JALDETO.TURBO

<CLSCompliant(False)> Partial Public Class CMeasurementValues
    Implements IDeviceTrendControl

#Region "Fields"
    Private Const METER_UNIT_CODE As Integer = 45 ' reine Einheitzahlen => Werden nur als Vergleichskriterium genutzt!
    ''' <summary>
    ''' Lower bound for every bar height: any percent below 0.2, including zero, negative or NaN
    ''' results, is written to the chart as 0.2 instead.
    ''' </summary>
    Private Const MIN_VALUE As Double = 0.2
    ''' <summary>
    ''' Returned by ControlName.
    ''' </summary>
    Private Const MY_NAME As String = "MeasurementValues"

    ''' <summary>
    ''' Stays Nothing until SetLanguage fills it from the translator; Caption and MenuEntry both
    ''' return it.
    ''' </summary>
    Private m_Caption As String

    ''' <summary>
    ''' Kept from the last SetLanguage call; only read inside that call.
    ''' </summary>
    Private m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator
    ''' <summary>
    ''' Data source for UpdateControl; set by SetTrendContainer, and its presence decides whether
    ''' SetLanguage redraws.
    ''' </summary>
    Private m_TrendContainer As IDeviceTrendContainer

    ''' <summary>
    ''' These six hold translated label templates in which UpdateControl replaces the placeholder
    ''' "{$VALUE}" with a bracketed, formatted value; they are Nothing until SetLanguage runs.
    ''' </summary>
    Private m_LevelTranslation As String
    Private m_DistanceTranslation As String
    Private m_VolumeTranslation As String
    Private m_UllageTranslation As String
    Private m_ReflectionTranslation As String
    Private m_CurrentOutputTranslation As String

#End Region

	Public Sub New()
		MyBase.New()

		'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
		InitializeComponent()

		'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        MyInitialize()
	End Sub

    ''' <summary>
    ''' Turns the chart header on; UpdateControl later puts the newest sample's time stamp into it.
    ''' </summary>
    Private Sub MyInitialize()

        'Header anzeigen
        Me.C1Chart1.Header.Visible = True

    End Sub

#Region "helper functions "

    '''<summary>
    ''' Returns a formatted string (containing the unit) of a given length value
    ''' </summary>
    ''' <param name="a_value">Value in Millimeter</param>
    ''' <param name="a_OutputFormat">Output format code</param>
    ''' <remarks></remarks>
    Private Function GetLengthValueString(ByVal a_value As Double, ByVal a_OutputFormat As Integer) As String

        ' Stays empty for any format code outside 0 to 6, so an unknown code gives an empty
        ' string.
        Dim m_dRetval As String = ""

        ' convert into current output format and use formatted output for display!
        Select Case a_OutputFormat

            ' The third format section applies to zero. For example, 1234 mm gives "1.234 m", code
            ' 1 gives "123.4 cm" and code 3 gives 1234 / 25.4 = 48.58, shown as "48.6 inch".
            Case 0
                'Meter
                m_dRetval = (a_value * 0.001).ToString("0.###;-0.###;0.###") & " m"

            Case 1
                'cm
                m_dRetval = (a_value * 0.1).ToString("0.#;-0.#;0.#") & " cm"

            Case 2
                'mm
                m_dRetval = a_value.ToString("0;-0;0") & " mm"

            Case 3
                'inch
                m_dRetval = (a_value / 25.4).ToString("0.#;-0.#;0.#") & " inch"

            Case 4
                'ft
                m_dRetval = (a_value / 304.8).ToString("0.##;-0.##;0.##") & " ft"

            ' Splits the value into whole feet, whole inches and whole sixteenths; the leftover
            ' below one sixteenth is cut off, not rounded.
            Case 5
                'Feet, inch 1/16
                Dim h As Double = a_value / 25.4
                ' Despite its name, this holds the inches beyond the last whole foot, since h is
                ' in inches.
                Dim ft As Double = h Mod 12
                Dim fraction As Double = ft Mod 1
                ' The part of a sixteenth that is dropped from the numerator.
                Dim fractionNumerator As Double = ((fraction * 16) Mod 1)
                Dim feet As Double = (h - ft) / 12
                Dim inch As Double = (ft - fraction)
                Dim fractionInch As Double = (fraction * 16) - fractionNumerator

                ' Trace for 1000 mm: h = 39.370, ft = 3.370, fraction = 0.370, fraction * 16 =
                ' 5.921, so feet = 3, inch = 3 and the result is "3' 3'' 5/16''". Returns directly
                ' instead of going through m_dRetval.
                Return feet.ToString("0;0;0") & "' " & inch.ToString("0;0;0") & "'' " & fractionInch.ToString("0;0;0") + "/16''"

            ' Same steps with thirty-seconds: 1000 mm gives fraction * 32 = 11.843, so "3' 3''
            ' 11/32''".
            Case 6
                'Feet, inch 1/32
                Dim h As Double = a_value / 25.4
                Dim ft As Double = h Mod 12
                Dim fraction As Double = ft Mod 1
                Dim fractionNumerator As Double = ((fraction * 32) Mod 1)
                Dim feet As Double = (h - ft) / 12
                Dim inch As Double = (ft - fraction)
                Dim fractionInch As Double = (fraction * 32) - fractionNumerator

                Return feet.ToString("0;0;0") & "' " & inch.ToString("0;0;0") & "'' " & fractionInch.ToString("0;0;0") + "/32''"

        End Select

        Return (m_dRetval)
    End Function

    '''<summary>
    ''' Returns a formatted string (containing the unit) of a given volume value
    ''' </summary>
    ''' <param name="a_value">Value in Liter</param>
    ''' <param name="a_OutputFormat">Output format code</param>
    ''' <remarks></remarks>
    Private Function GetVolumeValueString(ByVal a_value As Double, ByVal a_OutputFormat As Integer) As String

        ' Stays empty for any code outside 0 to 16.
        Dim m_dRetval As String = ""

        ' convert into current output format and use formatted output for display!
        Select Case a_OutputFormat

            ' All three format sections in this function have no minus sign, so a negative value
            ' is printed without its sign. Example: 2500 gives "2.5 m3".
            Case 0
                'm3
                m_dRetval = (a_value * 0.001).ToString("0.###;0.###;0.###") & " m3"

            Case 1
                'l
                m_dRetval = a_value.ToString("0;0;0") & " l"

            ' 1000 l times 0.264172 gives "264.172 US Gal".
            Case 2
                'US Gal
                m_dRetval = (a_value * 0.26417205124155846).ToString("0.###;0.###;0.###") & " US Gal"

            Case 3
                'GB Gal
                m_dRetval = (a_value * 0.21996924829908776).ToString("0.###;0.###;0.###") & " GB Gal"

            Case 4
                'ft3
                m_dRetval = (a_value * 0.03531466671151158).ToString("0.##;0.##;0.##") & " ft3"

            Case 5
                'bbl
                m_dRetval = (a_value * 0.006292141618489835).ToString("0.##;0.##;0.##") & " bbl"

            ' Codes 6 and 12 print the input unscaled and change only the suffix.
            Case 6
                'Kg
                m_dRetval = a_value.ToString("0;0;0") & " Kg"

            Case 7
                'Ton
                m_dRetval = (a_value * 0.001).ToString("0.###;0.###;0.###") & " Ton"

            Case 8
                'Ton
                m_dRetval = (a_value * 0.0009842065361352905).ToString("0.###;0.###;0.###") & " L Ton"

            Case 9
                'Ton
                m_dRetval = (a_value * 0.0011023170704821535).ToString("0.###;0.###;0.###") & " S Ton"

            ' Codes 10 to 14 use the same factors as the length formatter (1/25.4 and 1/304.8), so
            ' they read the input as millimetres, not litres.
            Case 10
                'm
                m_dRetval = (a_value * 0.001).ToString("0.###;0.###;0.###") & " m"

            Case 11
                'cm
                m_dRetval = (a_value * 0.1).ToString("0.#;0.#;0.#") & " cm"

            Case 12
                'mm
                m_dRetval = a_value.ToString("0;0;0") & " mm"

            Case 13
                'inch
                m_dRetval = (a_value * 0.03937007874015748).ToString("0.#;0.#;0.#") & " in"

            Case 14
                'ft
                m_dRetval = (a_value * 0.0032808398950131233).ToString("0.##;0.##;0.##") & " ft"

            ' Codes 15 and 16 repeat the factors of codes 0 and 4 with a per-hour suffix.
            Case 15
                'm3/h
                m_dRetval = (a_value * 0.001).ToString("0.###;0.###;0.###") & " m3/h"

            Case 16
                'ft3/h
                m_dRetval = (a_value * 0.03531466671151158).ToString("0.###;0.###;0.###") & " ft3/h"

        End Select

        Return (m_dRetval)

    End Function

    ''' <summary>
    ''' Multiplies by a fixed factor per unit code; any other code falls out of the Select and
    ''' returns the Double default 0.
    ''' </summary>
    Private Function GetLengthValueInMeters(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double

        Select Case a_unitCode

            Case 44
                Return (a_value * 0.3048)

            Case 45 ' = ID of unit 'm' !
                Return (a_value * 0.001)

            Case 47
                Return (a_value * 0.0254)

            Case 48
                Return (a_value * 0.1)

            Case 49
                Return (a_value)

        End Select


    End Function

    ''' <summary>
    ''' Converts by unit code into cubic metres; unlisted codes return 0. Codes 40, 42, 46 and 112
    ''' apply a litre factor and then 0.001.
    ''' </summary>
    Private Function GetVolumeValueInCubicMeters(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double
        Select Case a_unitCode
            Case 40
                Return (a_value * 0.001 * 0.003785411784)
            Case 41
                Return (a_value)
            Case 42
                Return (a_value * 0.001 * 0.00454609)
            Case 43
                Return (a_value * 0.001)
            Case 46
                Return (a_value * 0.001 * 0.15898284)
            Case 112
                Return (a_value * 0.001 * 0.02831684659)
        End Select
    End Function

    ''' <summary>
    ''' Used by UpdateControl to turn configured tank height and blocking distance into millimetres,
    ''' e.g. 10 with code 45 gives 10000. An unlisted code returns 0, which can make a scale span
    ''' zero.
    ''' </summary>
    Private Function GetLengthValueInMillimeters(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double

        Select Case a_unitCode

            Case 44
                Return (a_value * 304.8)

            Case 45 ' = ID of unit 'm' !
                Return (a_value * 1000)

            Case 47
                Return (a_value * 25.4)

            Case 48
                Return (a_value * 10)

            Case 49
                Return (a_value * 1)

        End Select


    End Function

    ''' <summary>
    ''' Maps volume codes to litres, length codes 44 to 49 with the same factors as
    ''' GetLengthValueInMillimeters, and codes 19, 130, 61, 62, 64 and 65 with their own factors.
    ''' Unlisted codes return 0. Example: 2 with code 46 gives 317.97.
    ''' </summary>
    Private Function GetVolumeValueInLiter(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double
        Select Case a_unitCode
            Case 40
                Return (a_value * 3.785411784)
            Case 41
                Return (a_value * 1)
            Case 42
                Return (a_value * 4.54609)
            Case 43
                Return (a_value * 1000)
            Case 46
                Return (a_value * 158.98284)
            Case 112
                Return (a_value * 28.3168466)
            Case 44
                Return (a_value * 304.8)
            Case 45 ' = ID of unit 'm' !
                Return (a_value * 1000)
            Case 47
                Return (a_value * 25.4)
            Case 48
                Return (a_value * 10)
            Case 49
                Return (a_value * 1)
            Case 19
                Return (a_value * 1000)
            Case 130
                Return (a_value * 28.3168466)
            Case 61
                Return (a_value * 1)
            Case 62
                Return (a_value * 1000)
            Case 65
                Return (a_value * 1016.0469)
            Case 64
                Return (a_value * 907.18)
        End Select
    End Function

#End Region


#Region "public functions "
    Public ReadOnly Property Caption() As String Implements IDeviceTrendControl.Caption
        Get
            Caption = m_Caption
        End Get
    End Property


    ''' <summary>
    ''' Disposes the hosting parent, which also disposes this control as its child. Throws if the
    ''' control has no parent.
    ''' </summary>
    Public Sub Close() Implements IDeviceTrendControl.Close
        ' Call the base members parent 'CloseDialog'
        Me.Parent.Dispose()
    End Sub

    ''' <summary>
    ''' Nothing means this control offers no configuration control.
    ''' </summary>
    Public ReadOnly Property ConfigControl() As System.Windows.Forms.UserControl Implements IDeviceTrendControl.ConfigControl
        Get
            Return (Nothing)
        End Get
    End Property

    Public ReadOnly Property ControlName() As String Implements IDeviceTrendControl.ControlName
        Get
            Return MY_NAME
        End Get
    End Property

    Public ReadOnly Property MenuEntry() As String Implements IDeviceTrendControl.MenuEntry
        Get
            Return (m_Caption)
        End Get
    End Property

    ''' <summary>
    ''' Reads every text from the translator by fixed key; the two Nothing checks let it run before
    ''' the control is hosted or has data.
    ''' </summary>
    Public Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator) Implements IDeviceTrendControl.SetLanguage
        m_Translator = a_Translator

        ' update window caption
        m_Caption = m_Translator.GetEntry("cpt_MeasuredValues")

        ' get translation for chart labels
        m_LevelTranslation = m_Translator.GetEntry("mvv_LevelValue")
        m_DistanceTranslation = m_Translator.GetEntry("mvv_DistanceValue")
        m_VolumeTranslation = m_Translator.GetEntry("mvv_VolumeValue")
        m_UllageTranslation = m_Translator.GetEntry("mvv_UllageValue")
        m_ReflectionTranslation = m_Translator.GetEntry("mvv_Reflection")
        m_CurrentOutputTranslation = m_Translator.GetEntry("mvv_CurrentOutput")

        ' Only a hosted control can retitle its window.
        If Not Me.Parent Is Nothing Then
            Me.Parent.Text = m_Caption
        End If

        ' UpdateControl uses m_TrendContainer without checking it, so a redraw is only triggered
        ' once a container is set.
        If Not m_TrendContainer Is Nothing Then
            UpdateControl()
        End If

    End Sub

    Public Sub SetTrendContainer(ByVal a_Container As IDeviceTrendContainer) Implements IDeviceTrendControl.SetTrendContainer
        m_TrendContainer = a_Container
    End Sub

    ''' <summary>
    ''' Each bar gets its percent of its own scale; chart label n and point Y(n) of series 0 belong
    ''' to the same quantity, so the chart needs at least six of each.
    ''' </summary>
    Public Sub UpdateControl() Implements IDeviceTrendControl.UpdateControl
        ' Reused for all six bars in turn.
        Dim m_PercentValue As Double = 0           ' Corresponding percent value

        ' default values for states if no data could be read
        Dim m_lev_lastValue As Double = 0
        Dim m_lev_minValue As Double = 0
        Dim m_lev_maxValue As Double = 10
        Dim m_lev_measUnit As Integer = 0
        Dim m_dist_lastValue As Double = 0
        Dim m_dist_minValue As Double = 0
        Dim m_dist_maxValue As Double = 10
        Dim m_dist_measUnit As Integer = 0
        Dim m_vol_lastValue As Double = 0
        Dim m_vol_minValue As Double = 0
        Dim m_vol_maxValue As Double = 100.0
        Dim m_vol_measUnit As Integer = 0
        Dim m_ull_lastValue As Double = 0
        Dim m_ull_minValue As Double = 0
        Dim m_ull_maxValue As Double = 100.0
        Dim m_ull_measUnit As Integer = 0

        Dim m_reflectionValue As Double = 0.0
        Dim m_currentOutput As Double = 4.0

        ' If the container has some items use them else use default settings!
        If (m_TrendContainer.Count > 0) Then
            'Get the current configuration
            Dim l_numData As CDeviceTrendStructures.SNumericalData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)
            ' Uses the last configuration entry, matching the newest sample.
            Dim l_conf As CDeviceTrendStructures.SConfiguration = m_TrendContainer.Configuration(m_TrendContainer.Configuration.Length - 1)
            Dim l_lin As CDeviceTrendStructures.SConversion = m_TrendContainer.Conversion
            Dim l_vol As Double
            ' The last conversion point's volume is the volume scale's maximum; with one point or
            ' none the maximum stays 0.
            If l_lin.PointsNum > 1 Then
                l_vol = l_lin.Volume(l_lin.PointsNum - 1)
            Else
                l_vol = 0
            End If

            ' update header of chart
            Dim CH As C1.Win.C1Chart.Title = C1Chart1.Header
            ' The header shows the newest sample's time stamp.
            CH.Text = Convert.ToString(m_TrendContainer.GetTimeStamp(m_TrendContainer.Count - 1))


            ' store values
            m_lev_lastValue = l_numData.valLevel
            m_lev_minValue = 0
            ' Level runs from 0 to tank height in millimetres, the unit GetLengthValueString
            ' expects.
            m_lev_maxValue = GetLengthValueInMillimeters(l_conf.TankHeight, l_conf.LengthUnit)
            m_lev_measUnit = l_conf.DisplayLengthUnit
            m_dist_lastValue = l_numData.valDistance
            ' Distance runs from blocking distance to tank height. Example: 0.5 and 10 with code
            ' 45 give 500 to 10000 mm.
            m_dist_minValue = GetLengthValueInMillimeters(l_conf.BlockingDistance, l_conf.LengthUnit)
            m_dist_maxValue = GetLengthValueInMillimeters(l_conf.TankHeight, l_conf.LengthUnit)
            m_dist_measUnit = l_conf.DisplayLengthUnit
            m_vol_lastValue = l_numData.valVolume
            m_vol_minValue = 0
            ' Volume and ullage share this maximum, converted into litres from the configured
            ' conversion unit.
            m_vol_maxValue = GetVolumeValueInLiter(l_vol, l_conf.ConversionUnit)
            m_vol_measUnit = l_conf.DisplayVolumeUnit
            m_ull_lastValue = l_numData.valUllage
            m_ull_minValue = 0
            m_ull_maxValue = GetVolumeValueInLiter(l_vol, l_conf.ConversionUnit)
            m_ull_measUnit = l_conf.DisplayVolumeUnit
            m_reflectionValue = l_numData.valReflection
            m_currentOutput = l_numData.valCurrent

        End If

        ' update the chart labels
        Me.C1Chart1.ChartLabels.LabelsCollection(0).Text = m_LevelTranslation.Replace("{$VALUE}", "[" & Me.GetLengthValueString(m_lev_lastValue, m_lev_measUnit) & "]")
        ' Example: level 5000 mm on a 0 to 10000 mm scale gives 50. If the span is 0, Double
        ' division yields Infinity or NaN without an exception; NaN fails the test below and is
        ' drawn at MIN_VALUE.
        m_PercentValue = (m_lev_lastValue - m_lev_minValue) * 100 / (m_lev_maxValue - m_lev_minValue)
        If (m_PercentValue >= MIN_VALUE) Then
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(0) = m_PercentValue
        Else
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(0) = MIN_VALUE
        End If

        Me.C1Chart1.ChartLabels.LabelsCollection(1).Text = m_DistanceTranslation.Replace("{$VALUE}", "[" & Me.GetLengthValueString(m_dist_lastValue, m_dist_measUnit) & "]")
        ' Offset by the blocking distance. Example: 2400 mm on a 500 to 10000 scale gives 1900 *
        ' 100 / 9500 = 20.
        m_PercentValue = (m_dist_lastValue - m_dist_minValue) * 100 / (m_dist_maxValue - m_dist_minValue)
        If (m_PercentValue >= MIN_VALUE) Then
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(1) = m_PercentValue
        Else
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(1) = MIN_VALUE
        End If

        Me.C1Chart1.ChartLabels.LabelsCollection(2).Text = m_VolumeTranslation.Replace("{$VALUE}", "[" & Me.GetVolumeValueString(m_vol_lastValue, m_vol_measUnit) & "]")
        ' The volume value is compared with the maximum in litres without converting its own unit.
        m_PercentValue = (m_vol_lastValue - m_vol_minValue) * 100 / (m_vol_maxValue - m_vol_minValue)
        If (m_PercentValue >= MIN_VALUE) Then
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(2) = m_PercentValue
        Else
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(2) = MIN_VALUE
        End If

        Me.C1Chart1.ChartLabels.LabelsCollection(3).Text = m_UllageTranslation.Replace("{$VALUE}", "[" & Me.GetVolumeValueString(m_ull_lastValue, m_ull_measUnit) & "]")
        ' Ullage uses the same 0 to maximum volume scale as volume.
        m_PercentValue = (m_ull_lastValue - m_ull_minValue) * 100 / (m_ull_maxValue - m_ull_minValue)
        If (m_PercentValue >= MIN_VALUE) Then
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(3) = m_PercentValue
        Else
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(3) = MIN_VALUE
        End If

        Me.C1Chart1.ChartLabels.LabelsCollection(4).Text = m_ReflectionTranslation.Replace("{$VALUE}", "[" & m_reflectionValue.ToString("0.###;0.###;0.###") & " %]")
        ' Reflection is already a percentage, so it is drawn as is; only the lower bound applies.
        m_PercentValue = m_reflectionValue
        If (m_PercentValue >= MIN_VALUE) Then
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(4) = m_PercentValue
        Else
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(4) = MIN_VALUE
        End If

        Me.C1Chart1.ChartLabels.LabelsCollection(5).Text = m_CurrentOutputTranslation.Replace("{$VALUE}", "[" & m_currentOutput.ToString("0.##;0.##;0.##") & " mA]")
        ' Maps the 4 to 20 mA range onto 0 to 100: 12 mA gives 50, and 3.6 mA gives -2.5, which is
        ' drawn at MIN_VALUE.
        m_PercentValue = (m_currentOutput - 4.0) * 100 / (20.0 - 4.0)
        If (m_PercentValue >= MIN_VALUE) Then
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(5) = m_PercentValue
        Else
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(5) = MIN_VALUE
        End If

    End Sub

    ''' <summary>
    ''' Empty body; changed settings take effect only through UpdateControl.
    ''' </summary>
    Public Sub UpdateControlSettings() Implements IDeviceTrendControl.UpdateControlSettings
    End Sub

#End Region

#Region "events "
    ''' <summary>
    ''' Declared so the class meets the interface.
    ''' </summary>
    Public Event ScaleChanged As IDeviceTrendControl.ScaleChangedEventHandler Implements IDeviceTrendControl.ScaleChanged
#End Region

End Class 'CMeasurementValues
