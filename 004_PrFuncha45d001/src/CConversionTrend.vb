' Draws a trend of two series taken from the samples in a trend container: volume and ullage, each
' converted into the display unit code read from the last configuration entry.
' CreateTrendStructure builds both series and the time-stamp array for every sample the container
' holds. UpdateControl then converts only the samples added since then and redraws. Both methods
' set the Y range from 0 up to the last point of the container's conversion table. That point is
' scaled to liters by the table's unit code, then into the display unit. SetLanguage refreshes
' captions and series names and may run before or after data exists.
Option Strict Off
Option Explicit On


<CLSCompliant(False)> _
Public Class CConversionTrend
    Inherits CLvlDistTrend

    ''' <summary>
    ''' Display unit code, 0 to 16, used by GetUnitText, GetNewUnitValue and GetVolumeValue. It
    ''' starts at 0 and is reread from the configuration whenever the container has samples.
    ''' </summary>
    Private m_ConversionUnitCode As Integer = 0
    ''' <summary>
    ''' The translated Y label is kept so that every later caption rebuild can append the current
    ''' unit in brackets without another lookup.
    ''' </summary>
    Private m_YAxisTranslation As String = ""
    Private Overloads Sub MyInitialize()
        MY_NAME = "ConversionTrend"
    End Sub


    Public Sub New()
        MyBase.New()
        MyInitialize()
    End Sub

    ''' <summary>
    ''' Maps a display unit code to the text shown in brackets after the Y label. Any code outside 0
    ''' to 16 gives an empty string, so the caption ends in "[]".
    ''' </summary>
    Private Function GetUnitText(ByVal a_UnitCode As Integer) As String
        Select Case a_UnitCode
            Case 0 : Return "m3"
            Case 1 : Return "l"
            Case 2 : Return "US Gal"
            Case 3 : Return "GB Gal"
            Case 4 : Return "ft3"
            Case 5 : Return "barrel"
            Case 6 : Return "Kg"
            Case 7 : Return "Ton"
            Case 8 : Return "GB Ton"
            Case 9 : Return "US Ton"
            Case 10 : Return "m"
            Case 11 : Return "cm"
            Case 12 : Return "mm"
            Case 13 : Return "in"
            Case 14 : Return "ft"
            Case 15 : Return "m3/h"
            Case 16 : Return "ft3/h"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' Converts a sample value into display unit code a_UnitCode by dividing by a fixed factor;
    ''' codes 1, 6 and 12 return it unchanged. Example: 7570.8236 with code 2 gives 7570.8236 /
    ''' 3.7854118 = 2000. A code outside 0 to 16 reaches the end with no Return, so the result is 0.
    ''' </summary>
    Private Function GetNewUnitValue(ByVal a_Value As Double, ByVal a_UnitCode As Integer) As Double
        Select Case a_UnitCode
            Case 0 : Return a_Value / 1000d
            Case 1 : Return (a_Value)
            Case 2 : Return (a_Value / 3.7854118)
            Case 3 : Return (a_Value / 4.54609)
            Case 4 : Return (a_Value / 28.3168466)
            Case 5 : Return (a_Value / 158.9284)
            Case 6 : Return (a_Value)
            Case 7 : Return (a_Value / 1000d)
            Case 8 : Return (a_Value / 1016.0469)
            Case 9 : Return (a_Value / 907.18)
            Case 10 : Return (a_Value / 1000d)
            Case 11 : Return (a_Value / 10)
            Case 12 : Return a_Value
            Case 13 : Return (a_Value / 25.4)
            Case 14 : Return (a_Value / 304.8)
            Case 15 : Return (a_Value / 1000d)
            Case 16 : Return (a_Value / 28.3168466)
        End Select
    End Function

    ''' <summary>
    ''' The Y caption is first built with the stored unit code, then rebuilt from the configuration
    ''' only when the container already holds samples.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator)
        m_Translator = a_Translator
        m_MenuEntry = a_Translator.GetEntry("me_TrendGraphs")
        m_Caption = a_Translator.GetEntry("cpt_ConversionTrend")
        m_YAxisTranslation = a_Translator.GetEntry("lbl_Conversion")
        CTrendControl1.YAxisCaption = m_YAxisTranslation & " [" & GetUnitText(m_ConversionUnitCode) & "]"
        Select Case CTrendControl1.TrendMode
            Case CTrendControl.e_TrendMode.etm_ShowBlockNumbers
                CTrendControl1.XAxisCaption = a_Translator.GetEntry("lbl_BlockNo")
            Case CTrendControl.e_TrendMode.etm_ShowTimeStamps
                CTrendControl1.XAxisCaption = a_Translator.GetEntry("lbl_TimeStamp")
        End Select

        If Not (m_TrendContainer Is Nothing) AndAlso (m_TrendContainer.Count > 0) Then
            Dim l_Configuration() As CDeviceTrendStructures.SConfiguration
            l_Configuration = m_TrendContainer.Configuration

            ' Takes the last configuration entry; the code assumes this array is not empty
            ' whenever Count is above 0.
            m_ConversionUnitCode = l_Configuration(l_Configuration.Length - 1).DisplayVolumeUnit
            CTrendControl1.YAxisCaption = m_YAxisTranslation & " [" & GetUnitText(m_ConversionUnitCode) & "]"
        End If

        ' Series names can only be set after CreateTrendStructure has made the Trends array, which
        ' holds indices 0 and 1.
        If Not (m_Trends.Trends Is Nothing) Then
            m_Trends.Trends(0).Name = m_Translator.GetEntry("lbl_Conversion")
            m_Trends.Trends(1).Name = m_Translator.GetEntry("lbl_UllageConversion")
        End If

        If (Not (Me.Parent Is Nothing)) Then
            Me.Parent.Text = m_Caption
        End If

        If Not (m_ConfigControl Is Nothing) Then m_ConfigControl.SetLanguage(m_Translator, m_Trends)
    End Sub

    ''' <summary>
    ''' Scales a value from the conversion table's unit code into liters by a fixed factor; codes
    ''' 41, 49 and 61 leave it unchanged. An unlisted code ends with no Return, so the result is 0
    ''' and the Y maximum becomes 0.
    ''' </summary>
    Private Function GetVolumeValueInLiter(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double
        Select Case a_unitCode
            Case 40
                Return (a_value * 3.785411784)
            Case 41
                Return (a_value)
            Case 42
                Return (a_value * 4.54609)
            Case 43
                Return (a_value * 1000d)
            Case 46
                Return (a_value * 158.98284)
            Case 112
                Return (a_value * 28.3168466)
            Case 44
                Return (a_value * 304.8)
            Case 45
                Return (a_value * 1000d)
            Case 47
                Return (a_value * 25.4)
            Case 48
                Return (a_value * 10d)
            Case 49
                Return (a_value)
            Case 19
                Return (a_value * 1000d)
            Case 130
                Return (a_value * 28.3168466)
            Case 61
                Return (a_value)
            Case 62
                Return (a_value * 1000d)
            Case 65
                Return (a_value * 1016.0469)
            Case 64
                Return (a_value * 907.18)
        End Select
    End Function

    'a_OutputFormat must be a VolumeUnitCode!
    Private Function GetVolumeValue(ByVal a_value As Double, ByVal a_OutputFormat As Integer) As Double
        ' Multiplies a liter value by a fixed factor for each display unit code. Example: 1000
        ' liters with code 2 gives 1000 * 0.264172... = 264.17. Codes outside 0 to 16 give 0.
        Select Case a_OutputFormat
            Case 0 : Return (a_value * (1 / (1000.0)))
            Case 1 : Return (a_value * 1.0)
            Case 2 : Return (a_value * 0.26417205124155846)
            Case 3 : Return (a_value * 0.21996924829908776)
            Case 4 : Return (a_value * 0.03531466671151158)
            Case 5 : Return (a_value * 0.006292141618489835)
            Case 6 : Return (a_value * 1.0)
            Case 7 : Return (a_value * (1 / (1000.0)))
            Case 8 : Return (a_value * 0.0009842065361352905)
            Case 9 : Return (a_value * 0.0011023170704821535)
            Case 10 : Return (a_value * (1 / (1000.0)))
            Case 11 : Return (a_value * (1 / 10.0))
            Case 12 : Return (a_value * 1.0)
            Case 13 : Return (a_value * 0.03937007874015748)
            Case 14 : Return (a_value * (1 / (304.8)))
            Case 15 : Return (a_value * (1 / (1000.0)))
            Case 16 : Return (a_value * 0.03531466671151158)
        End Select
    End Function

    ''' <summary>
    ''' Requires m_TrendContainer to be set and CreateTrendStructure to have run, since Count and
    ''' Trends(0) are read without a Nothing check. Only samples past the current array length are
    ''' converted, so earlier points keep the unit they were converted with.
    ''' </summary>
    Public Overrides Sub UpdateControl()
        If (m_TrendContainer.Count > 0) Then
            Dim l_Configuration() As CDeviceTrendStructures.SConfiguration
            Dim l_Conversion As CDeviceTrendStructures.SConversion
            Dim l_value As Double
            Dim l_newValueL As Double 'in liter

            l_Configuration = m_TrendContainer.Configuration
            m_ConversionUnitCode = l_Configuration(l_Configuration.Length - 1).DisplayVolumeUnit
            l_Conversion = m_TrendContainer.Conversion

            If (l_Conversion.PointsNum > 1) Then
                l_value = l_Conversion.Volume(l_Conversion.PointsNum - 1)
            Else
                ' With fewer than two table points, the Y maximum falls back to 100 in the table's
                ' unit.
                l_value = 100.0
            End If

            ' Example: a last point of 50 with code 43 gives 50 * 1000 = 50000 liters, and display
            ' code 0 then gives 50000 / 1000 = 50 as YMax.
            l_newValueL = Me.GetVolumeValueInLiter(l_value, l_Configuration(l_Configuration.Length - 1).ConversionUnit)
            CTrendControl1.YAxisCaption = m_YAxisTranslation & " [" & GetUnitText(m_ConversionUnitCode) & "]"

            m_Trends.YMax = Me.GetVolumeValue(l_newValueL, m_ConversionUnitCode)
            m_Trends.YMin = 0
        Else
            ' With no samples the range is fixed at 0 to 10 and the unit code keeps its last
            ' value.
            m_Trends.YMin = 0
            m_Trends.YMax = 10
        End If

        ' ReDim Preserve grows the arrays so that old values stay and new slots start at 0; the
        ' loop fills from the old length on. Example: with 3 stored and 5 in the container,
        ' indices 3 and 4 are converted.
        If (m_Trends.Trends(0).Values.Length < m_TrendContainer.Count) Then
            Dim l_CurrentLength As Integer
            l_CurrentLength = m_Trends.Trends(0).Values.Length
            ReDim Preserve m_Trends.Trends(0).Values(0 To m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.Trends(1).Values(0 To m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.TimeStamps(0 To m_TrendContainer.Count - 1)

            Dim l_Configuration() As CDeviceTrendStructures.SConfiguration
            l_Configuration = m_TrendContainer.Configuration()
            m_ConversionUnitCode = l_Configuration(l_Configuration.Length - 1).DisplayVolumeUnit
            CTrendControl1.YAxisCaption = m_YAxisTranslation & " [" & GetUnitText(m_ConversionUnitCode) & "]"

            For i As Integer = l_CurrentLength To (m_TrendContainer.Count - 1)
                m_Trends.Trends(0).Values(i) = Me.GetNewUnitValue(m_TrendContainer.GetNumericalData(i).valVolume, m_ConversionUnitCode)
                m_Trends.Trends(1).Values(i) = Me.GetNewUnitValue(m_TrendContainer.GetNumericalData(i).valUllage, m_ConversionUnitCode)
                m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
            Next
            ' If the arrays held one element before growing, index 0 is overwritten with index 1.
            ' Index 1 exists because this branch needs at least two samples.
            If (l_CurrentLength = 1) Then
                m_Trends.Trends(0).Values(0) = m_Trends.Trends(0).Values(1)
                m_Trends.Trends(1).Values(0) = m_Trends.Trends(1).Values(1)
            End If
        Else
            ' With an equal or smaller count, ReDim Preserve trims the arrays to it. A count of 0
            ' gives the bounds 0 To -1, which makes the arrays empty.
            ReDim Preserve m_Trends.Trends(0).Values(0 To m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.Trends(1).Values(0 To m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.TimeStamps(0 To m_TrendContainer.Count - 1)
        End If

        CTrendControl1.DrawTrend(m_Trends)
    End Sub

    ''' <summary>
    ''' Rebuilds both series from scratch for every sample in the container. The names and colors
    ''' set here are defaults that SetLanguage replaces with translations.
    ''' </summary>
    Protected Overrides Sub CreateTrendStructure()
        ' The second ReDim replaces the first, so Trends ends with two entries at indices 0 and 1;
        ' SetLanguage and UpdateControl index these directly.
        ReDim m_Trends.Trends(0)
        ReDim m_Trends.Trends(1)
        ReDim m_Trends.TimeStamps(0 To m_TrendContainer.Count - 1)
        m_Trends.Trends(0).Name = "Conversion"
        m_Trends.Trends(0).Color = Color.Blue
        ReDim m_Trends.Trends(0).Values(0 To m_TrendContainer.Count - 1)

        m_Trends.Trends(1).Name = "Ullage Conversion"
        m_Trends.Trends(1).Color = Color.Red
        ReDim m_Trends.Trends(1).Values(0 To m_TrendContainer.Count - 1)


        If (m_TrendContainer.Count > 0) Then
            Dim l_Configuration() As CDeviceTrendStructures.SConfiguration
            Dim l_Conversion As CDeviceTrendStructures.SConversion
            Dim l_value As Double
            Dim l_newValue As Double  'in User unit

            l_Configuration = m_TrendContainer.Configuration
            m_ConversionUnitCode = l_Configuration(l_Configuration.Length - 1).DisplayVolumeUnit
            l_Conversion = m_TrendContainer.Conversion

            If (l_Conversion.PointsNum > 1) Then
                l_value = l_Conversion.Volume(l_Conversion.PointsNum - 1)
            Else
                l_value = 100.0
            End If

            l_newValue = Me.GetVolumeValueInLiter(l_value, l_Configuration(l_Configuration.Length - 1).ConversionUnit)
            CTrendControl1.YAxisCaption = m_YAxisTranslation & " [" & GetUnitText(m_ConversionUnitCode) & "]"

            m_Trends.YMax = Me.GetVolumeValue(l_newValue, m_ConversionUnitCode)
            m_Trends.YMin = 0
        Else
            m_Trends.YMin = 0
            m_Trends.YMax = 10
        End If

        CTrendControl1.YAxisCaption = m_YAxisTranslation & " [" & GetUnitText(m_ConversionUnitCode) & "]"
        ' Converts every sample. With a count of 0 the loop does not run and the arrays stay
        ' empty.
        For i As Integer = 0 To m_TrendContainer.Count - 1
            m_Trends.Trends(0).Values(i) = Me.GetNewUnitValue(m_TrendContainer.GetNumericalData(i).valVolume, m_ConversionUnitCode)
            m_Trends.Trends(1).Values(i) = Me.GetNewUnitValue(m_TrendContainer.GetNumericalData(i).valUllage, m_ConversionUnitCode)
            m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
        Next
    End Sub

End Class
