Option Strict On
Option Explicit On 

Imports JALDETO.GUI
Imports DTMLib

<CLSCompliant(False)> _
Public Class CCurrentOutputTrend
    Inherits CLvlDistTrend


    Public Sub New()
        MyInitialize()
    End Sub

    Private Sub MyInitialize()
        ' Geraetecodeabhaengigkeit:
        ' <<< Die einzige Zeile in der eine Abhaengigkeit zum Geraetecode ist 
        MY_NAME = "CurrentOutputTrend"
        ' >>>
    End Sub

    Public Overrides Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator)

        m_Translator = a_Translator

        m_MenuEntry = a_Translator.GetEntry("me_TrendGraphs")
        ' Geraetecodeabhaengigkeit 
        ' <<< Der Caption name muss fuer jedes Geraet eindeutig sein
        m_Caption = a_Translator.GetEntry("cpt_CurrentOutputTrend")
        ' >>>
        CTrendControl1.YAxisCaption = a_Translator.GetEntry("lbl_CurrentOutput")

        ' For any other trend mode the X axis caption stays as it was.
        Select Case CTrendControl1.TrendMode
            Case CTrendControl.e_TrendMode.etm_ShowBlockNumbers
                CTrendControl1.XAxisCaption() = a_Translator.GetEntry("lbl_BlockNo")
            Case CTrendControl.e_TrendMode.etm_ShowTimeStamps
                CTrendControl1.XAxisCaption() = a_Translator.GetEntry("lbl_TimeStamp")
        End Select

        ' Trends is still Nothing until CreateTrendStructure has run, so the name is set here only
        ' when it exists.
        If Not m_Trends.Trends Is Nothing Then
            ' Geraetecodeabhaengigkeit:
            ' <<< Da nur ein Trend angezeitg wird, ist die Zuweisung fest einkodiert.
            m_Trends.Trends(0).Name = m_Translator.GetEntry("lbl_CurrentOutput")
            ' >>>
        End If

        ' Parent is Nothing until the control is placed in a container.
        If Not Parent Is Nothing Then
            Parent.Text = m_Caption
        End If

        If Not m_ConfigControl Is Nothing Then
            m_ConfigControl.SetLanguage(m_Translator, m_Trends)
        End If

    End Sub

    ''' <summary>
    ''' Trends(0) must already exist, so CreateTrendStructure has to run before this method.
    ''' </summary>
    Public Overrides Sub UpdateControl()

        'If Capacity increased
        If m_Trends.Trends(0).Values.Length < m_TrendContainer.Count Then

            Dim l_OldLength As Integer = m_Trends.Trends(0).Values.Length
            ' ReDim Preserve keeps the samples already copied, so only indices from the old length
            ' on are filled. For example, growing from 10 to 13 samples copies indices 10 to 12.
            ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count - 1)

            ' Geraetecodeabhaengigkeit:
            ' <<< Die aufgenommene Messgroesse kann fuer das jeweilige Geraet oder Konigurationsparameter unterschiedlich sein.

            For i As Integer = l_OldLength To m_TrendContainer.Count - 1
                m_Trends.Trends(0).Values(i) = m_TrendContainer.GetNumericalData(i).valCurrent
                m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
            Next

        Else
            ' When the sample count is unchanged or smaller, every value is copied again. With
            ' zero samples, both arrays become empty and the loop does not run.
            ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count - 1)

            ' <<< Hier mus die gleiche Messgroesse wie oben gewaehlt werden. Die Werte sind auch abhaengig vom Konfigurationsparamer.
            For i As Integer = 0 To m_TrendContainer.Count - 1
                m_Trends.Trends(0).Values(i) = m_TrendContainer.GetNumericalData(i).valCurrent
                m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
            Next
        End If
        ' >>>


        CTrendControl1.DrawTrend(m_Trends)

    End Sub

    Protected Overrides Sub CreateTrendStructure()

        ReDim m_Trends.Trends(0)
        ReDim m_Trends.TimeStamps(m_TrendContainer.Count - 1)

        ' Geraetecodeabhaengigkeit:
        ' <<< Daten die hier gesetzt werden sind Geraetecode abhaengig.

        m_Trends.Trends(0).Name = "Current Output"
        m_Trends.Trends(0).Color = System.Drawing.Color.Blue

        ReDim m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)

        For i As Integer = 0 To m_TrendContainer.Count - 1
            m_Trends.Trends(0).Values(i) = m_TrendContainer.GetNumericalData(i).valCurrent
            m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
        Next
        ' The Y axis is fixed from 0 to 24 and does not follow the data.
        m_Trends.YMin = 0.0
        m_Trends.YMax = 24.0
        ' >>>            

    End Sub

End Class
