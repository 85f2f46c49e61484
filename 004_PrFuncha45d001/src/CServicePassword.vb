' Shows a service-password form whose result is passed back through the first function argument.
' The argument-taking constructor reads that argument into a lock flag, loads this module's
' translation dictionary, colors both panels and applies the current language. The apply button
' upper-cases the typed text and compares it with a constant. It writes 1 on a match or 0
' otherwise into the same argument, raises the update-data event and shows a translated message.
Option Strict On
Option Explicit On 

<CLSCompliant(False)> _
Partial Public Class CServicePassword
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUI

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Only this constructor runs MyInitialize, so the parameterless one sets up no dictionary,
    ''' panel colors, texts or lock flag.
    ''' </summary>
    Public Sub New(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)

        MyBase.New(a_args, a_env)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MyInitialize()
    End Sub

    Private m_MaintenanceWindowLocked As Boolean

    Private Sub MyInitialize()
        ' FunctionArguments must hold at least one element; an incoming 0 marks the window as
        ' locked and any other value as unlocked.
        If FunctionArguments(0).IntValue = 0 Then
            m_MaintenanceWindowLocked = True
        Else
            m_MaintenanceWindowLocked = False
        End If

        Translator.AddDictionaryFile("PrFunc_ha45d001")
        Panel1.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_NAVIGATION
        Panel2.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_NAVIGATION

        ' Runs after AddDictionaryFile so the GetEntry calls in SetLanguage can find this module's
        ' keys.
        SetLanguage(AppEnvironment.Language)
    End Sub

#Region "Translation"

    Public Overrides Sub SetLanguage(ByVal a_strLanguage As String)
        MyBase.SetLanguage(a_strLanguage)

        ' Both labels intentionally use the same caption key.
        lbl_ServicePassword.Text = Translator.GetEntry("cap_ServicePassword")
        lbl_ServicePassword2.Text = Translator.GetEntry("cap_ServicePassword")
        btn_ApplyPasswd.Text = Translator.GetEntry("btn_ApplyPasswd")
    End Sub

#End Region

    Private Const SERVICE_PASSWORD As String = "CDF"

    Private Sub btn_ApplyPasswd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ApplyPasswd.Click

        ' ToUpper makes the typed text match regardless of case, so a lowercase entry of the
        ' constant passes.
        If tbx_ServicePassword.Text.ToUpper() = SERVICE_PASSWORD Then
            ' The argument is updated before RaiseUpdateDataEvent so handlers of the event read
            ' the new value.
            FunctionArguments(0).IntValue = 1
            tbx_ServicePassword.Text = ""
            RaiseUpdateDataEvent()

            AppEnvironment.ShowMessage(Translator.GetEntry("msg_ServiceAvailable"), _
                                    Translator.GetEntry("cap_ServiceAvailable"), _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Asterisk, _
                                    MessageBoxDefaultButton.Button1)
        Else
            FunctionArguments(0).IntValue = 0
            RaiseUpdateDataEvent()

            AppEnvironment.ShowMessage(Translator.GetEntry("msg_InvServicePwd"), _
                                    Translator.GetEntry("cap_InvServicePwd"), _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Asterisk, _
                                    MessageBoxDefaultButton.Button1)

            ' On failure the box is cleared only after the message is closed, while on success it
            ' is cleared before the event.
            tbx_ServicePassword.Text = ""
        End If
    End Sub

End Class
