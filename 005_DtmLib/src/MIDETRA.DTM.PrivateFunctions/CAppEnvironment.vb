Namespace Global.MIDETRA.DTM.PrivateFunctions

    ''' <summary>The environment the DTM hands its functions.</summary>
    Public Class CAppEnvironment
        Implements IAppEnvironment

#Region "Members"

        ''' <summary>
        ''' Only the constructor and the DTM-side setters write these; functions read them through
        ''' IAppEnvironment.
        ''' </summary>
        Private m_AppPath As String
        ''' <summary>
        ''' Fixed to "eng" because this class has no setter for it.
        ''' </summary>
        Private m_Language As String = "eng"
        ''' <summary>
        ''' Nothing until SetCommunication is called, so Communication returns Nothing before that.
        ''' </summary>
        Private m_Communication As ICommunication
        Private m_CurrentAction As TCurrentAction = TCurrentAction.None
        ''' <summary>
        ''' 0 until SetUserLevel is called.
        ''' </summary>
        Private m_UserLevel As Integer
        ''' <summary>
        ''' Always True; this class never changes it.
        ''' </summary>
        Private m_PrivateDialogEnabled As Boolean = True

#End Region

        Public Sub New(ByVal a_AppPath As String)
            m_AppPath = a_AppPath
        End Sub

#Region "DTM side"

        ''' <summary>
        ''' Each setter replaces the previous value without notifying anyone; functions see the
        ''' change on their next read.
        ''' </summary>
        Public Sub SetCommunication(ByVal a_Communication As ICommunication)
            m_Communication = a_Communication
        End Sub

        Public Sub SetCurrentAction(ByVal a_Action As TCurrentAction)
            m_CurrentAction = a_Action
        End Sub

        Public Sub SetUserLevel(ByVal a_UserLevel As Integer)
            m_UserLevel = a_UserLevel
        End Sub

#End Region

#Region "IAppEnvironment"

        Public ReadOnly Property AppPath() As String Implements IAppEnvironment.AppPath
            Get
                Return m_AppPath
            End Get
        End Property

        Public ReadOnly Property Language() As String Implements IAppEnvironment.Language
            Get
                Return m_Language
            End Get
        End Property

        Public ReadOnly Property Communication() As ICommunication Implements IAppEnvironment.Communication
            Get
                Return m_Communication
            End Get
        End Property

        Public ReadOnly Property CurrentAction() As TCurrentAction Implements IAppEnvironment.CurrentAction
            Get
                Return m_CurrentAction
            End Get
        End Property

        Public ReadOnly Property UserLevel() As Integer Implements IAppEnvironment.UserLevel
            Get
                Return m_UserLevel
            End Get
        End Property

        Public ReadOnly Property PrivateDialogEnabled() As Boolean Implements IAppEnvironment.PrivateDialogEnabled
            Get
                Return m_PrivateDialogEnabled
            End Get
        End Property

        Public Function ShowMessage(ByVal a_Text As String, ByVal a_Caption As String, ByVal a_Buttons As MessageBoxButtons, ByVal a_Icon As MessageBoxIcon, ByVal a_DefaultButton As MessageBoxDefaultButton) As DialogResult Implements IAppEnvironment.ShowMessage
            ' Shows a modal box on the calling thread and returns the button the user chose.
            Return MessageBox.Show(a_Text, a_Caption, a_Buttons, a_Icon, a_DefaultButton)
        End Function

#End Region

    End Class

End Namespace
