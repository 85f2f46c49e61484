Option Explicit On
Option Strict On

Imports System.Math

''' <summary>Control to draw the level and distance trend data.</summary>
<System.CLSCompliant(False)> _
Partial Public Class CLvlDistTrend
    Implements IDeviceTrendControl

#Region " Class data "
    ''' <summary>Trendname.</summary>
    Protected MY_NAME As String = "LvlDistTrend"
    ''' <summary>Trendcontainer.</summary>
    Protected m_TrendContainer As IDeviceTrendContainer
    ''' <summary>Translator.</summary>
    Protected m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator
    ''' <summary>Menuentry.</summary>
    Protected m_MenuEntry As String = String.Empty
    ''' <summary>Caption.</summary>
    Protected m_Caption As String = String.Empty
    ''' <summary>Configuration control.</summary>
    Protected WithEvents m_ConfigControl As CTrendConfig
    ''' <summary>Data structure for the diagram data.</summary>
    Protected m_Trends As CTrendControl.STrendCollection

    ''' <summary>Length unit code.</summary>
    Private m_LengthUnitCode As Int32 = 0
    ''' <summary>yaxis-translation.</summary>
    Private m_YAxisTranslation As String = ""
#End Region

#Region " IDeviceTrendControl implementation "
    ''' <summary>Property for window form caption.</summary>
    Public ReadOnly Property Caption() As String Implements PrFunc_ha45d001.IDeviceTrendControl.Caption
        Get
            Caption = m_Caption
        End Get
    End Property

    ''' <summary>Method for closing window form.</summary>
    Public Sub Close() Implements PrFunc_ha45d001.IDeviceTrendControl.Close
        ' This needs a hosting parent. Disposing the parent also disposes this control, whose
        ' Dispose then reports the close to the container.
        Parent.Dispose()
    End Sub

    ''' <summary>Property for configuration control.</summary>
    Public ReadOnly Property ConfigControl() As System.Windows.Forms.UserControl Implements PrFunc_ha45d001.IDeviceTrendControl.ConfigControl
        Get
            ' The config control is created once on first access and reused; this control's
            ' Dispose disposes it.
            If m_ConfigControl Is Nothing Then
                m_ConfigControl = New CTrendConfig(m_Trends)
                'Translator
                m_ConfigControl.SetLanguage(m_Translator, m_Trends)
            End If
            ConfigControl = m_ConfigControl
        End Get
    End Property

    ''' <summary>Property for controlname.</summary>
    Public ReadOnly Property ControlName() As String Implements PrFunc_ha45d001.IDeviceTrendControl.ControlName
        Get
            ControlName = MY_NAME
        End Get
    End Property

    ''' <summary>Property for menuentry.</summary>
    Public ReadOnly Property MenuEntry() As String Implements PrFunc_ha45d001.IDeviceTrendControl.MenuEntry
        Get
            MenuEntry = m_MenuEntry
        End Get
    End Property

    ''' <summary>Switches the language for content.</summary>
    Public Overridable Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator) Implements PrFunc_ha45d001.IDeviceTrendControl.SetLanguage
        m_Translator = a_Translator
        m_MenuEntry = a_Translator.GetEntry("me_TrendGraphs")
        m_Caption = a_Translator.GetEntry("cpt_LvlDistTrend")
        m_YAxisTranslation = a_Translator.GetEntry("lbl_LvlDistValue")
        ' The caption is set here with the current unit code and again below once the container's
        ' display unit is known, so it is filled even without data.
        CTrendControl1.YAxisCaption = m_YAxisTranslation & " [" & GetUnitText(m_LengthUnitCode) & "]"

        'X-Axis caption
        Select Case CTrendControl1.TrendMode
            Case CTrendControl.e_TrendMode.etm_ShowBlockNumbers
                CTrendControl1.XAxisCaption = a_Translator.GetEntry("lbl_BlockNo")

            Case CTrendControl.e_TrendMode.etm_ShowTimeStamps
                ' m_Translator equals a_Translator at this point.
                CTrendControl1.XAxisCaption = m_Translator.GetEntry("lbl_TimeStamp")
        End Select

        'Get length unit and set YAxisCaption 
        If m_TrendContainer IsNot Nothing AndAlso m_TrendContainer.Count > 0 Then
            ' Configuration must hold at least one entry; the last entry carries the display unit
            ' in use.
            Dim l_ConfigArray() As CDeviceTrendStructures.SConfiguration = m_TrendContainer.Configuration
            m_LengthUnitCode = l_ConfigArray(l_ConfigArray.Length - 1).DisplayLengthUnit
            CTrendControl1.YAxisCaption = m_YAxisTranslation & " [" & GetUnitText(m_LengthUnitCode) & "]"
        End If

        ' Trends stays Nothing until SetTrendContainer; after that it always has exactly two
        ' entries, level and distance.
        If m_Trends.Trends IsNot Nothing Then
            m_Trends.Trends(0).Name = m_Translator.GetEntry("lbl_Level")
            m_Trends.Trends(1).Name = m_Translator.GetEntry("lbl_Distance")
        End If

        If Parent IsNot Nothing Then
            Parent.Text = m_Caption
        End If

        If m_ConfigControl IsNot Nothing Then
            m_ConfigControl.SetLanguage(m_Translator, m_Trends)
        End If
    End Sub

    ''' <summary>Sets the trendcontainer.</summary>
    ''' <param name="a_Container">The container with device data.</param>
    Public Sub SetTrendContainer(ByVal a_Container As IDeviceTrendContainer) Implements PrFunc_ha45d001.IDeviceTrendControl.SetTrendContainer
        ' a_Container must not be Nothing, because the structure is rebuilt from it and its x-axis
        ' settings are read directly.
        m_TrendContainer = a_Container

        'Create trend data structure
        CreateTrendStructure()

        CTrendControl1.XScale = m_TrendContainer.XAxisSettings.XScale
        CTrendControl1.XValue = m_TrendContainer.XAxisSettings.XPos
        CTrendControl1.DrawTrend(m_Trends)
    End Sub

    ''' <summary>Does the update of the control.<para>To redraw
    ''' the trend this method of the IDeviceTrendControl can be used.
    ''' </para></summary>
    Public Overridable Sub UpdateControl() Implements PrFunc_ha45d001.IDeviceTrendControl.UpdateControl
        'Set min/max y values
        If m_TrendContainer.Count > 0 Then
            ' This is guarded by the record count, not the configuration count, and the last
            ' configuration entry is used throughout.
            Dim l_ConfigArray() As CDeviceTrendStructures.SConfiguration = m_TrendContainer.Configuration
            'Do not use the current length unit of the device, use the display length unit selected by the user
            m_LengthUnitCode = l_ConfigArray(l_ConfigArray.Length - 1).DisplayLengthUnit
            CTrendControl1.YAxisCaption = m_YAxisTranslation & " [" & GetUnitText(m_LengthUnitCode) & "]"

            ' GetMaxYValue and GetMinYValue already give values in the display unit.
            m_Trends.YMax = GetMaxYValue()
            m_Trends.YMin = GetMinYValue()
        Else
            m_Trends.YMin = 0
            m_Trends.YMax = 10
        End If

        'Check if more records have been added
        If m_Trends.Trends(0).Values.Length < m_TrendContainer.Count Then
            'Trend is incomplete, get remaining NumericalData
            Dim l_Data As CDeviceTrendStructures.SNumericalData
            Dim l_NewNumData As Integer = m_Trends.Trends(0).Values.Length
            ' Preserve keeps the values already stored, so the loop below only fills indices from
            ' the old length up to Count - 1.
            ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.Trends(1).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count - 1)
            For i As Int32 = l_NewNumData To m_TrendContainer.Count - 1
                l_Data = m_TrendContainer.GetNumericalData(i)
                ' Each added record is converted from millimetres into the display unit chosen by
                ' the user.
                m_Trends.Trends(0).Values(i) = GetNewUnitValue(l_Data.valLevel, m_LengthUnitCode)
                m_Trends.Trends(1).Values(i) = GetNewUnitValue(l_Data.valDistance, m_LengthUnitCode)
                m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
            Next

            'Point for drawing needed, if only one record was present before
            If l_NewNumData = 1 Then
                'Fill first point with data
                m_Trends.Trends(0).Values(0) = m_Trends.Trends(0).Values(1)
                ' Together with the line above, this overwrites record 0 with record 1's converted
                ' values, so the first segment is drawn flat.
                m_Trends.Trends(1).Values(0) = m_Trends.Trends(1).Values(1)
            End If
        Else
            ' When there are no new records, the arrays are cut to Count. A shrunk container drops
            ' trailing values, and Count 0 leaves empty arrays.
            ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.Trends(1).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count - 1)
        End If

        CTrendControl1.XScale = m_TrendContainer.XAxisSettings.XScale
        CTrendControl1.XValue = m_TrendContainer.XAxisSettings.XPos
        CTrendControl1.DrawTrend(m_Trends)
    End Sub

    ''' <summary>You should call this method, if something has changed
    ''' in the devices trend container (new data or new device). It will
    ''' update the settings of the control.
    ''' </summary>
    Public Sub UpdateControlSettings() Implements PrFunc_ha45d001.IDeviceTrendControl.UpdateControlSettings
        ' SetTrendContainer and SetLanguage must run first, since the container and the translator
        ' are read without checks.
        CTrendControl1.XScale = m_TrendContainer.XAxisSettings.XScale
        CTrendControl1.XValue = m_TrendContainer.XAxisSettings.XPos
        CTrendControl1.ShapesVisible = m_TrendContainer.XAxisSettings.ShowShapes

        ' A redraw happens only when the x-axis mode actually switches. Scale, position and shape
        ' settings are applied without a DrawTrend here.
        Dim l_ShouldUpdate As Boolean = True
        If m_TrendContainer.XAxisSettings.ShowTimeStamps Then
            If CTrendControl1.TrendMode = CTrendControl.e_TrendMode.etm_ShowTimeStamps Then
                l_ShouldUpdate = False
            End If
            CTrendControl1.TrendMode = CTrendControl.e_TrendMode.etm_ShowTimeStamps
            CTrendControl1.XAxisCaption = m_Translator.GetEntry("lbl_TimeStamp")
        Else
            If CTrendControl1.TrendMode = CTrendControl.e_TrendMode.etm_ShowBlockNumbers Then
                l_ShouldUpdate = False
            End If
            CTrendControl1.TrendMode = CTrendControl.e_TrendMode.etm_ShowBlockNumbers
            CTrendControl1.XAxisCaption = m_Translator.GetEntry("lbl_BlockNo")
        End If

        If l_ShouldUpdate Then
            CTrendControl1.DrawTrend(m_Trends)
        End If
    End Sub


    ''' <summary>This event is raised if the scale of the x axis has changed.</summary>
    Public Event ScaleChanged As IDeviceTrendControl.ScaleChangedEventHandler Implements PrFunc_ha45d001.IDeviceTrendControl.ScaleChanged
#End Region

#Region " Class functions "
    ''' <summary>Method for creating the trend data structure.</summary>
    Protected Overridable Sub CreateTrendStructure()
        ' There are exactly two trends: index 0 is level and index 1 is distance. SetLanguage and
        ' UpdateControl rely on this order.
        ReDim m_Trends.Trends(1)
        ' Count 0 gives an upper bound of -1, which produces empty arrays.
        ReDim m_Trends.TimeStamps(m_TrendContainer.Count - 1)

        m_Trends.Trends(0).Name = "Level"
        m_Trends.Trends(0).Color = Color.Blue
        ReDim m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)

        m_Trends.Trends(1).Name = "Distance"
        m_Trends.Trends(1).Color = Color.Red
        ReDim m_Trends.Trends(1).Values(m_TrendContainer.Count - 1)

        Dim l_TimeStart As Date = Nothing
        Dim l_Data As CDeviceTrendStructures.SNumericalData
        If m_TrendContainer.Count > 0 Then
            Dim l_ConfigArray() As CDeviceTrendStructures.SConfiguration = m_TrendContainer.Configuration
            m_LengthUnitCode = l_ConfigArray(l_ConfigArray.Length - 1).DisplayLengthUnit
        End If
        For i As Int32 = 0 To m_TrendContainer.Count - 1
            l_Data = m_TrendContainer.GetNumericalData(i)
            m_Trends.Trends(0).Values(i) = GetNewUnitValue(l_Data.valLevel, m_LengthUnitCode)
            m_Trends.Trends(1).Values(i) = GetNewUnitValue(l_Data.valDistance, m_LengthUnitCode)

            m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
        Next

        ' Without records, the axis falls back to 0 to 10.
        If m_Trends.Trends(0).Values.Length = 0 Then
            m_Trends.YMin = 0
            m_Trends.YMax = 10
        Else
            m_Trends.YMin = GetMinYValue()
            ' A maximum of 0 or less is replaced by 10.
            If GetMaxYValue() > 0.0 Then
                m_Trends.YMax = GetMaxYValue()
            Else
                m_Trends.YMax = 10
            End If
        End If
    End Sub


    ''' <summary>Function to get the maximum value of a trendcollection.</summary>
    ''' <param name="a_Trendcollection">The trendcollection.</param>
    ''' <returns>The maximum value of all trends.</returns>
    Protected Function GetMaxValue(ByVal a_Trendcollection As CTrendControl.STrendCollection) As Double
        ' The search starts at 0, so negative values never lower the result; empty or all-negative
        ' trends give 0.
        Dim l_Result As Double = 0
        For Each l_Trend As CTrendControl.STrend In a_Trendcollection.Trends
            For Each l_Value As Double In l_Trend.Values
                If l_Value > l_Result Then
                    l_Result = l_Value
                End If
            Next
        Next
        Return l_Result
    End Function


    ''' <summary>Returns the unit text depending on the given code.</summary>
    ''' <param name="a_UnitCode">Length unit code.</param>
    ''' <returns>Text.</returns>
    Private Function GetUnitText(ByVal a_UnitCode As Int32) As String
        ' Codes 4, 5 and 6 all show ft, and any other code yields an empty unit text.
        Select Case a_UnitCode
            Case 0
                Return "m"
            Case 1
                Return "cm"
            Case 2
                Return "mm"
            Case 3
                Return "inch"
            Case 4, 5, 6
                Return "ft"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>Returns the new value in the desired unit (Default unit should be mm).</summary>
    ''' <param name="a_Value">Value.</param>
    ''' <param name="a_UnitCode">Length unit code.</param>
    ''' <returns>New value.</returns>
    Private Function GetNewUnitValue(ByVal a_Value As Double, ByVal a_UnitCode As Int32) As Double
        ' The input is in millimetres. For example, 1270 with code 3 gives 50, and 609.6 with code
        ' 4 gives 2. Codes outside 0 to 6 reach no Return and give 0, the Double default.
        Select Case a_UnitCode
            Case 0
                Return a_Value / 1000
            Case 1
                Return a_Value / 10
            Case 2
                Return a_Value
            Case 3
                Return a_Value / 25.4  'Inch
            Case 4, 5, 6
                Return a_Value / 304.8  'Foot
        End Select
    End Function


    ''' <summary>Converts the height values (given in HART unit) into the length unit selected in the Data Recording tool config panel.</summary>
    ''' <param name="a_Value">Value.</param>
    ''' <param name="a_HartUnitCode">Length unit code.</param>
    ''' <param name="a_DisplayUnitCode">Length unit code.</param>
    ''' <returns>The Height value in the selected unit.</returns>
    Private Function GetTankHeightInDisplayUnit(ByVal a_Value As Double, ByVal a_HartUnitCode As Int32, ByVal a_DisplayUnitCode As Int32) As Double
        ' The value is taken as millimetres and converted by the display code only. For example,
        ' 2540 with code 3 gives 100, and unknown codes give 0.
        Select Case a_DisplayUnitCode
            Case 0
                Return a_Value * 0.001
            Case 1
                Return a_Value * 0.1
            Case 2
                Return a_Value
            Case 3
                Return a_Value / 25.4  'Inch
            Case 4, 5, 6
                Return a_Value / 304.8  'Foot
        End Select
    End Function

    ''' <summary> Converts given value into mm</summary>
    ''' <param name="a_value">length value to convert</param>
    ''' <param name="a_unitCode">unit code of length value to convert</param>
    ''' <returns>the given length value into mm</returns>
    Private Function GetLengthValueInMillimeters(ByVal a_value As Double, ByVal a_unitCode As Int32) As Double
        ' For example, 2.5 with code 45 gives 2500. Any code without a case, 46 included, gives 0.
        Select Case a_unitCode
            Case 44 'Foot
                Return (a_value * 304.8)
            Case 45 'Meter
                Return (a_value * 1000)
            Case 47 'Inch
                Return (a_value * 25.4)
            Case 48 'Centimeter
                Return (a_value * 10)
            Case 49 'Millimeter
                Return (a_value * 1)
        End Select
    End Function

    ''' <summary>Function to determin the maximum Y value of trends
    ''' and the tank height if it is higher.</summary>
    ''' <returns>The max Y value in display unit order or 0.0!!!</returns>
    Private Function GetMaxYValue() As Double
        Dim l_ActLvl As Double
        ' Because the search starts at Double.MinValue, an empty configuration list with no trend
        ' values returns Double.MinValue, not 0.
        Dim l_MaxVal As Double = Double.MinValue

        'Check maximum tank height
        For Each l_ConfigData As CDeviceTrendStructures.SConfiguration In m_TrendContainer.Configuration
            ' A tank height in a unit without a case counts as 0.
            l_ActLvl = GetTankHeightInDisplayUnit(GetLengthValueInMillimeters(l_ConfigData.TankHeight, l_ConfigData.LengthUnit), _
                                                  l_ConfigData.LengthUnit, m_LengthUnitCode)
            If l_ActLvl > l_MaxVal Then
                l_MaxVal = l_ActLvl
            End If
        Next

        'Check trendvalues
        For Each l_Trend As CTrendControl.STrend In m_Trends.Trends
            For Each l_Value As Double In l_Trend.Values
                If l_Value > l_MaxVal Then
                    l_MaxVal = l_Value
                End If
            Next
        Next
        Return l_MaxVal
    End Function

    ''' <summary>Function to determin the minimum Y value of trends
    ''' and 0.0. The Y-min value (zero point) could only change with a 
    ''' config change (new tankheight) In any other case the y-value
    ''' is always zero!!!!</summary>
    ''' <returns>The min Y value in display unit order or 0.0!!!</returns>
    Private Function GetMinYValue() As Double
        ' The result is never above 0; only negative trend values lower it.
        Dim l_MinVal As Double = 0

        'Check all configurations until a config change has occured
        'Zero point cannot change after config change
        For Each l_ConfigData As CDeviceTrendStructures.SConfiguration In _
            m_TrendContainer.Configuration
            l_MinVal = 0
        Next

        'Check trend values
        For Each l_Trend As CTrendControl.STrend In m_Trends.Trends
            For Each l_Value As Double In l_Trend.Values
                If l_Value < l_MinVal Then
                    l_MinVal = l_Value
                End If
            Next
        Next
        Return l_MinVal
    End Function

    ''' <summary>The configuration control has sent a ConfigDataChanged event.</summary>
    ''' <param name="a_Trends">The new trend data.</param>
    Protected Overridable Sub m_ConfigControl_ConfigDataChanged(ByVal a_Trends As CTrendControl.STrendCollection) Handles m_ConfigControl.ConfigDataChanged
        ' Only the colours are taken over. a_Trends must have at least as many trends as m_Trends,
        ' and names and values stay untouched.
        For i As Int32 = 0 To m_Trends.Trends.Length - 1
            m_Trends.Trends(i).Color = a_Trends.Trends(i).Color
        Next
        CTrendControl1.DrawTrend(m_Trends)
    End Sub

    ''' <summary>This method is called if the scale of the x axis has changed.</summary>
    ''' <param name="a_scale">The new scale.</param>
    ''' <param name="a_value">The new position.</param>
    Private Sub CTrendControl1_ScaleChanged(ByVal a_scale As Double, ByVal a_value As Double) Handles CTrendControl1.ScaleChanged
        ' The new position and scale are sent together with the remaining current x-axis settings.
        Dim l_newsettings As CDeviceTrendStructures.SXAxisConfigData = m_TrendContainer.XAxisSettings
        l_newsettings.XPos = a_value
        l_newsettings.XScale = a_scale
        RaiseEvent ScaleChanged(l_newsettings)
    End Sub
#End Region

End Class
