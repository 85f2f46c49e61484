' Lets the user choose whether the time signal's Y axis shows raw ADC values or ADC values in
' volts. Each choice is reported through ConfigChanged, and the current one is read through
' ADCValueInVolt. The mode combo box gets fixed English texts at construction and translated texts
' once SetLanguage supplies a translator, and the selected mode survives that rebuild.
Option Strict Off
Option Explicit On
Imports JALDETO.GUI

<System.CLSCompliant(False)> Partial Public Class CTimeSignalConfigControl
	Inherits System.Windows.Forms.UserControl
    '*******************************************************************************************************************
    'Variable declarations for this module
    '*******************************************************************************************************************
    Private m_ADCValueInVolt As Boolean = False                 'This variable is true when the Y-Axis shows the ADC value in [V]!
    ''' <summary>
    ''' Stays Nothing until SetLanguage is called, and InitModeCombobox uses that to choose between
    ''' fixed and translated item texts.
    ''' </summary>
    Private m_Translator As CJaldetoPrivateGUITranslator
    Public Event ConfigChanged()


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MyInitialize()
    End Sub


    Private Sub MyInitialize()
        InitModeCombobox()
    End Sub


    Private Sub InitModeCombobox()
        ' Saved before Clear so that a language switch keeps the mode, e.g. a stored index of 1
        ' (volts) is put back as 1, while the first call sees -1 and falls back to 0, raw ADC
        ' values.
        Dim lSelectedIndex As Integer = cbx_TimeSignalMode.SelectedIndex


        cbx_TimeSignalMode.Items.Clear()

        If m_Translator Is Nothing Then
            cbx_TimeSignalMode.Items.Add("ADC Value")
            cbx_TimeSignalMode.Items.Add("ADC Value in [V]")
        Else
            cbx_TimeSignalMode.Items.Add(m_Translator.GetEntry("tms_ADCValue"))
            cbx_TimeSignalMode.Items.Add(m_Translator.GetEntry("tms_ADCValueInV"))
        End If

        If lSelectedIndex >= 0 Then
            cbx_TimeSignalMode.SelectedIndex = lSelectedIndex
        Else
            cbx_TimeSignalMode.SelectedIndex = 0
        End If
    End Sub


    Public Sub SetLanguage(ByVal a_Translator As CJaldetoPrivateGUITranslator)
        m_Translator = a_Translator
        lbl_Settings.Text = m_Translator.GetEntry("lbl_Settings")
        lbl_YAxis.Text = m_Translator.GetEntry("lbl_YAxis")
        InitModeCombobox()
    End Sub
    Public ReadOnly Property ADCValueInVolt() As Boolean
        Get
            ADCValueInVolt = m_ADCValueInVolt
        End Get
    End Property

    Private Sub cbx_TimeSignalMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbx_TimeSignalMode.SelectedIndexChanged
        ' Indexes 0 and 1 follow the item order in InitModeCombobox, and any other index leaves
        ' the flag unchanged while ConfigChanged is still raised.
        Select Case cbx_TimeSignalMode.SelectedIndex
            Case 0
                m_ADCValueInVolt = False
            Case 1
                m_ADCValueInVolt = True
        End Select
        RaiseEvent ConfigChanged()
    End Sub
End Class
