''' <summary>
''' Plots one reflection trend. CreateTrendStructure fills a single blue series with each container
''' entry's valReflection value and time stamp. UpdateControl appends newly acquired entries to the
''' same arrays and redraws them. UpdateControl reads Trends(0), so it depends on the structure
''' CreateTrendStructure builds. SetLanguage relabels the axes, the series, the parent tab and the
''' config control.
''' </summary>
<CLSCompliant(False)> _
Public Class CReflectionTrend
    Inherits CLvlDistTrend

    Public Sub New()
        MyInitialize()
    End Sub

    Private Sub MyInitialize()
        Me.MY_NAME = "ReflectionTrend"

    End Sub
    'END Private Sub MyInitialize()

    Public Overrides Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator)
        m_Translator = a_Translator
        m_MenuEntry = a_Translator.GetEntry("me_TrendGraphs")
        m_Caption = a_Translator.GetEntry("cpt_ReflectionTrend")

        CTrendControl1.YAxisCaption = a_Translator.GetEntry("lbl_Reflection")

        ' The X caption follows the current trend mode; any other mode leaves the caption
        ' unchanged.
        Select Case CTrendControl1.TrendMode
            Case CTrendControl.e_TrendMode.etm_ShowBlockNumbers
                CTrendControl1.XAxisCaption = a_Translator.GetEntry("lbl_BlockNo")
            Case CTrendControl.e_TrendMode.etm_ShowTimeStamps
                CTrendControl1.XAxisCaption = a_Translator.GetEntry("lbl_TimeStamp")
        End Select
        ' Before the structure exists, Trends is Nothing, so the series keeps the untranslated
        ' name it was created with.
        If (Not m_Trends.Trends Is Nothing) Then
            m_Trends.Trends(0).Name = m_Translator.GetEntry("lbl_Reflection")
        End If

        If (Not Me.Parent Is Nothing) Then
            'Set Text of Tab and Window
            Me.Parent.Text = m_Caption
        End If

        If (Not m_ConfigControl Is Nothing) Then
            m_ConfigControl.SetLanguage(m_Translator, m_Trends)
        End If

    End Sub

    Public Overrides Sub UpdateControl()
        ' Only entries from the old length onward are copied, so stored values are kept. With 5
        ' stored and Count 8, indices 5 to 7 are filled.
        If (m_Trends.Trends(0).Values.Length < m_TrendContainer.Count) Then
            'array smaller than actual acquired data => will have to resize
            Dim lold_length As Integer = m_Trends.Trends(0).Values.Length
            ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count - 1)
            For i As Integer = lold_length To m_TrendContainer.Count - 1
                m_Trends.Trends(0).Values(i) = m_TrendContainer.GetNumericalData(i).valReflection
                m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
            Next
        Else
            ' With equal or fewer entries, the arrays are cut to Count without rereading data; a
            ' Count of 0 leaves them empty.
            ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count - 1)
        End If
        CTrendControl1.DrawTrend(m_Trends)

    End Sub
    Protected Overrides Sub CreateTrendStructure()
        ReDim m_Trends.Trends(0)
        ReDim m_Trends.TimeStamps(m_TrendContainer.Count - 1)
        m_Trends.Trends(0).Name = "Reflection"
        m_Trends.Trends(0).Color = System.Drawing.Color.Blue
        ReDim m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)
        For measnum As Integer = 0 To m_TrendContainer.Count - 1
            m_Trends.Trends(0).Values(measnum) = m_TrendContainer.GetNumericalData(measnum).valReflection
            m_Trends.TimeStamps(measnum) = m_TrendContainer.GetTimeStamp(measnum)
        Next
        ' The Y range is fixed at 0 to 100 whatever the data holds.
        m_Trends.YMin = 0.0
        m_Trends.YMax = 100.0
    End Sub

End Class
'****************************************************************************
' EOF
