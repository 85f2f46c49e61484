' Shows up to five trend labels with their colors and names, an x-axis mode box and a show-points
' check box for a trend collection passed to the constructor. Any change to a label color, the
' x-axis mode or the check box writes the labels' current colors back into the stored collection
' and raises ConfigDataChanged with it. SetLanguage replaces the label texts, trend captions and
' mode item texts while keeping the selected mode.
Option Strict Off
Option Explicit On

Imports JALDETO.GUI

<System.CLSCompliant(False)> Partial Public Class CTrendConfig
	Inherits System.Windows.Forms.UserControl
    '*******************************************************************************************************************
    'Variable declarations for this module
    '*******************************************************************************************************************
    Private m_Trendlabels() As CTrendLabel
    Private m_Trends As CTrendControl.STrendCollection
    Public Event ConfigDataChanged(ByVal a_Trends As CTrendControl.STrendCollection)


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub New(ByVal a_Trends As CTrendControl.STrendCollection)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MyInitialize(a_Trends)
    End Sub



    Private Sub MyInitialize(ByVal a_Trends As CTrendControl.STrendCollection)
        Dim i As Integer
        m_Trends = a_Trends
        ' Labels are matched to trends by position, so the collection may hold at most five
        ' trends, and labels past the trend count keep the visibility the designer gave them.
        m_Trendlabels = New CTrendLabel() {CTrendLabel1, CTrendLabel2, CTrendLabel3, CTrendLabel4, CTrendLabel5}

        For i = 0 To a_Trends.Trends.Length - 1
            m_Trendlabels(i).Visible = True
            m_Trendlabels(i).Color = a_Trends.Trends(i).Color
            m_Trendlabels(i).Caption = a_Trends.Trends(i).Name
        Next i

        cbx_TrendMode.Items.Add("Block Numbers")
        cbx_TrendMode.Items.Add("Time Stamps")
        ' Moving the selection from -1 to 0 raises SelectedIndexChanged, so ConfigDataChanged
        ' fires once during construction, before any outside handler can be attached.
        cbx_TrendMode.SelectedIndex = 0
    End Sub


    Public Sub SetLanguage(ByVal a_Translator As CJaldetoPrivateGUITranslator, ByVal a_Trends As CTrendControl.STrendCollection)
        Dim i As Integer, CBXIndex As Integer

        Label1.Text = a_Translator.GetEntry("lbl_TrendSettings")
        Label2.Text = a_Translator.GetEntry("lbl_XAxisSettings")
        Label3.Text = a_Translator.GetEntry("lbl_ShowPoints")

        ' set name for labels 
        For i = 0 To a_Trends.Trends.Length - 1
            m_Trendlabels(i).Caption = a_Trends.Trends(i).Name
        Next

        ' The index is read before Clear and set again afterwards, so a language switch keeps
        ' Block Numbers or Time Stamps selected, and the translated items must be added in the
        ' same order as in MyInitialize.
        CBXIndex = cbx_TrendMode.SelectedIndex
        cbx_TrendMode.Items.Clear()
        cbx_TrendMode.Items.Add(a_Translator.GetEntry("cbx_BlockNo"))
        cbx_TrendMode.Items.Add(a_Translator.GetEntry("cbx_TimeStamps"))
        cbx_TrendMode.SelectedIndex = CBXIndex
    End Sub


    Private Function CreateNewConfigInfo() As CTrendControl.STrendCollection
        Dim i As Integer


        ' Updates the stored collection from the labels before returning it, so each event carries
        ' every color chosen so far, not just the one that changed.
        For i = 0 To m_Trends.Trends.Length - 1
            m_Trends.Trends(i).Color = m_Trendlabels(i).Color
        Next i

        CreateNewConfigInfo = m_Trends
    End Function


    Private Sub CTrendLabel1_SelectedColorChanged(ByVal sender As CTrendLabel, ByVal a_Color As System.Drawing.Color) Handles CTrendLabel1.SelectedColorChanged, CTrendLabel2.SelectedColorChanged, CTrendLabel3.SelectedColorChanged, CTrendLabel4.SelectedColorChanged, CTrendLabel5.SelectedColorChanged
        RaiseEvent ConfigDataChanged(CreateNewConfigInfo())
    End Sub

    Private Sub cbx_ShowPoints_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx_ShowPoints.CheckedChanged
        RaiseEvent ConfigDataChanged(CreateNewConfigInfo())
    End Sub

    Private Sub cbx_TrendMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx_TrendMode.SelectedIndexChanged
        RaiseEvent ConfigDataChanged(CreateNewConfigInfo())
    End Sub
End Class
