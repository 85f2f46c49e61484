' Shows a trend user control in a form, docked to fill one panel, and puts that control's config
' control, when it has one, in a side panel beside a splitter. The legend checkbox collapses or
' restores that side panel. Moving the form makes a container three parent levels up recompute its
' scroll size. The passed control must implement IDeviceTrendControl, or the casts throw.
Option Strict On
Option Explicit On 

Imports JALDETO.GUI
Imports TurboDataSet
Imports DtmLib
Imports DtmLib.UserControls

Public Class CTrendItemForm
    Inherits System.Windows.Forms.Form

#Region " Private Members "
    Private m_TrendCtrl As UserControl
    Private m_PreviousConfigCtrlWidth As Integer = 0
#End Region

#Region " Constructors / Initialization "
    ''' <summary>
    ''' WICHTIG!
    ''' Zur Ermöglichung des Designers wird dieser Konstruktor benötigt!
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' InitializeComponent must run before MyInitialize, because the panels and checkbox used there
    ''' are created by it.
    ''' </summary>
    Public Sub New(ByVal a_TrendCtrl As Windows.Forms.UserControl)
        MyBase.New()
        InitializeComponent()
        MyInitialize(a_TrendCtrl)
    End Sub
    ''' <summary>
    ''' in MyInitialize wird am besten alles initialisiert, was mit der IDE erstellt wird!
    ''' </summary>
    Private Sub MyInitialize(ByVal a_TrendCtrl As Windows.Forms.UserControl)
        m_TrendCtrl = a_TrendCtrl

        pnl_TrendControl.Controls.Add(m_TrendCtrl)
        m_TrendCtrl.Dock = DockStyle.Fill

        ' Without a config control the checkbox is disabled and the side panel stays at zero
        ' width, so the toggle handler never changes it.
        If DirectCast(m_TrendCtrl, IDeviceTrendControl).ConfigControl IsNot Nothing Then
            pnl_ConfigControl.Controls.Add(CType(m_TrendCtrl, IDeviceTrendControl).ConfigControl)
            CType(m_TrendCtrl, IDeviceTrendControl).ConfigControl.Dock = DockStyle.Fill
        Else
            cbx_LegendVisible.Enabled = False
            Splitter1.Visible = False
            pnl_ConfigControl.Width = 0
        End If

        SetJaldetoStyleGuideColors()
    End Sub
    Private Sub SetJaldetoStyleGuideColors()
        Splitter1.BackColor = CStyleGuideColors.COLOR_BACK_ORIENTATION
        pnl_Toolbar.BackColor = CStyleGuideColors.COLOR_BACK_ORIENTATION
    End Sub

    Public Sub SetLanguage()
        ' The form title comes from the hosted control's caption, so call this after construction
        ' and whenever that caption changes.
        Text = CType(m_TrendCtrl, IDeviceTrendControl).Caption
    End Sub

#End Region

#Region " Event Handling "
    ''' <summary>
    ''' Checking saves the current width, for example 200, and sets it to 0. Unchecking restores 200
    ''' and shows the splitter again.
    ''' </summary>
    Private Sub cbx_LegendVisible_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbx_LegendVisible.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            m_PreviousConfigCtrlWidth = pnl_ConfigControl.Width
            pnl_ConfigControl.Width = 0
            Splitter1.Visible = False
        Else
            pnl_ConfigControl.Width = m_PreviousConfigCtrlWidth
            Splitter1.Visible = True
        End If
    End Sub
#End Region

    Private Sub CTrendItemForm_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        ' The form must sit exactly three parent levels below a CTrendContainer. Otherwise Parent
        ' is Nothing or the cast fails.
        CType(Parent.Parent.Parent, PrFunc_ha45d001.CTrendContainer).SetAutoScrollMinSize()
    End Sub
End Class
