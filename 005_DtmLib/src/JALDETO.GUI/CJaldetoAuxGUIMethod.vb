Imports JALDETO.GUI.Controls
Imports MIDETRA.DTM.PrivateFunctions

Namespace Global.JALDETO.GUI

    ''' <summary>
    ''' Base of the wizard panels (methods): a title above y = 32 and the step bar with Back, Next
    ''' and Cancel. A click moves the bar first and then calls StateChanged with the new step;
    ''' setting State puts the bar on a step without calling it.
    ''' </summary>
    Public Class CJaldetoAuxGUIMethod
        Inherits CJaldetoAuxPrivateGUIComm

#Region "Members"

        ''' <summary>The step bar; the derived page's designer places it.</summary>
        Protected WithEvents CJaldetoProgressBar1 As CJaldetoProgressBar
        Private m_Title As Label
        Private m_Caption As String = ""
        Private m_TranslatorKey As String = ""

#End Region

#Region "Constructors"

        Public Sub New()
            InitPage()
        End Sub

        Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            MyBase.New(a_args, a_env)
            InitPage()
        End Sub

        Private Sub InitPage()
            m_Title = New Label()
            m_Title.SetBounds(0, 0, Width, 28)
            m_Title.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            m_Title.TextAlign = ContentAlignment.MiddleLeft
            m_Title.BackColor = CStyleGuideColors.COLOR_BACK_ORIENTATION
            m_Title.Font = New Font(Font, FontStyle.Bold)
            CJaldetoProgressBar1 = New CJaldetoProgressBar()
            CJaldetoProgressBar1.SetBounds(0, 312, 656, 50)
            CJaldetoProgressBar1.Dock = DockStyle.Bottom
            Controls.Add(m_Title)
            Controls.Add(CJaldetoProgressBar1)
        End Sub

#End Region

#Region "Properties"

        ''' <summary>The page title (a dictionary key), shown when TranslatorKey is empty.</summary>
        Public Property Caption() As String
            Get
                Return m_Caption
            End Get
            Set(ByVal value As String)
                m_Caption = value
                UpdateTitle()
            End Set
        End Property

        ''' <summary>Dictionary key of the page title.</summary>
        Public Property TranslatorKey() As String
            Get
                Return m_TranslatorKey
            End Get
            Set(ByVal value As String)
                m_TranslatorKey = value
                UpdateTitle()
            End Set
        End Property

        ''' <summary>The last step: the states run from 0 to Steps.</summary>
        Public Property Steps() As Integer
            Get
                Return CJaldetoProgressBar1.Steps
            End Get
            Set(ByVal value As Integer)
                CJaldetoProgressBar1.Steps = value
            End Set
        End Property

        ''' <summary>The step the bar shows.</summary>
        Public Property State() As Integer
            Get
                Return CJaldetoProgressBar1.State
            End Get
            Set(ByVal value As Integer)
                CJaldetoProgressBar1.State = value
            End Set
        End Property

#End Region

        Public Overrides Sub SetLanguage(ByVal a_lng As String)
            MyBase.SetLanguage(a_lng)
            UpdateTitle()
            CJaldetoProgressBar1.SetTexts(Translator)
        End Sub

        ''' <summary>
        ''' Called after a bar button moved the bar: Sender is the button (Tag "Back", "Next" or
        ''' "Cancel"), a_NewState the step the bar now shows (Next on the last step and Cancel give 0).
        ''' </summary>
        Protected Overridable Sub StateChanged(ByVal Sender As CJaldetoButton, ByVal a_NewState As Integer)
        End Sub

#Region "Private functions"

        Private Sub ProgressBar_StepRequested(ByVal a_Button As CJaldetoButton, ByVal a_NewState As Integer) Handles CJaldetoProgressBar1.StepRequested
            StateChanged(a_Button, a_NewState)
        End Sub

        Private Sub UpdateTitle()
            Dim key As String = If(String.IsNullOrEmpty(m_TranslatorKey), m_Caption, m_TranslatorKey)
            If m_Title IsNot Nothing Then m_Title.Text = " " & Translator.GetEntry(key)
        End Sub

#End Region

    End Class

End Namespace
