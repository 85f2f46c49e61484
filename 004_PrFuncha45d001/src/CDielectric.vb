' Shows dielectric settings as six stacked CParameter rows bound to the function arguments, where
' only rows 1 and 3 are visible and rows 0 to 4 are disabled. A user edit writes its argument and
' starts a handshake through RaiseUpdateDataEvent, and the replies arrive in
' UpdateDataFromExternalControl, tracked by two flags. UpdateDataToExternalControl caches the
' communication object. Once it is cached, the update button reads the items of arguments 0 to 3
' asynchronously, and completion raises the update again and refreshes every row.
Option Strict On
Option Explicit On 

Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI
Imports JALDETO.GUI.Controls
Imports Control = System.Windows.Forms.Control

''' <summary>
'''     Summary of CDielectric.
''' </summary>
<CLSCompliant(False)> _
Public Class CDielectric

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)
        InitializeComponent()
        Translator.AddDictionaryFile("PrFunc_ha45d001")
        ' Runs before any row exists, so the Nothing check in SetLanguage skips every row here and
        ' only the base, header and button texts are set.
        SetLanguage(a_env.Language)

        ' Row index equals argument index. Row 3 is a combo box and the others are plain values.
        AddParameter(0, 0, LibTypesPublic.eParameterType.Value)
        AddParameter(1, 1, LibTypesPublic.eParameterType.Value)
        AddParameter(2, 2, LibTypesPublic.eParameterType.Value)
        AddParameter(3, 3, LibTypesPublic.eParameterType.ComboBox)
        AddParameter(4, 4, LibTypesPublic.eParameterType.Value)
        AddParameter(5, 5, LibTypesPublic.eParameterType.Value)


        With m_Prms(0)
            .Enabled = False
        End With
        With m_Prms(1)
            .Enabled = False
        End With
        With m_Prms(2)
            .Enabled = False
        End With
        With m_Prms(3)
            .Enabled = False
        End With
        With m_Prms(4)
            .Enabled = False
        End With

        ' Row 5 stays enabled but hidden, while rows 1 and 3 are shown disabled.
        m_Prms(0).Visible = False
        m_Prms(1).Visible = True
        m_Prms(2).Visible = False
        m_Prms(3).Visible = True
        m_Prms(4).Visible = False
        m_Prms(5).Visible = False
    End Sub

    ''' <summary>
    ''' Top of row 0 is 53 pixels, leaving space above the first row.
    ''' </summary>
    Private Const TOP_FOR_FIRST_PARAMETER As Integer = (16 * 3) + 5

    Private WithEvents m_ICommunication As IKS.DTM.PrivateFunctions.ICommunication
    Private m_Caption As String = _
        String.Concat(System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.ToString, _
                      ".", System.Reflection.MethodBase.GetCurrentMethod.Name)
    Private m_Message As String
    Private m_Prms(5) As CParameter
    Private m_SrcRaiseUpdate As CParameter
    ''' <summary>
    ''' Cleared before each update event and set by UpdateDataFromExternalControl, so UpdateDB can
    ''' tell whether the host answered during the event.
    ''' </summary>
    Private m_DataFromExternalControlUpdated As Boolean
    ''' <summary>
    ''' Set when the host did not answer in time, so its later answer triggers the second update
    ''' event.
    ''' </summary>
    Private m_UploadPending As Boolean

    Private Sub AddParameter(ByVal a_LocIdx As Integer, ByVal a_argIdx As Integer, ByVal a_PrmType As LibTypesPublic.eParameterType)
        Try
            m_Prms(a_LocIdx) = New CParameter(a_PrmType, a_argIdx, FunctionArguments, AppEnvironment, Translator, "")
            Controls.Add(m_Prms(a_LocIdx))
            With m_Prms(a_LocIdx)
                .Left = 0
                ' Rows stack by height. Row 2 with height 20 gets Top 53 + 40 = 93.
                .Top = TOP_FOR_FIRST_PARAMETER + (.Height * a_LocIdx)
                .Width = Width
                AddHandler .ValueChanged, AddressOf Me.ValueChangedByUser
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handlers are detached before disposing so the rows no longer call back into this control.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        For Each prm As CParameter In m_Prms
            RemoveHandler prm.ValueChanged, AddressOf Me.ValueChangedByUser
        Next
        m_ICommunication = Nothing
        Dispose(True) 'Make shure that all erxternal references to this modul goes away!
        Return MyBase.Close()
    End Function

    Public Overloads Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)
            For Each Prm In m_Prms
                If Not Prm Is Nothing Then
                    Prm.SetLanguage(FunctionArguments, a_lng)
                End If
            Next
            With Translator
                lblHeader.Text = "  " & .GetEntry("Ctrl_DielectricSettings")
                btnUpdate.Text = .GetEntry("btn_DielectricUpdate")
            End With
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
        Try
            m_SrcRaiseUpdate = Sender
            With FunctionArguments(Sender.ArgIndex)
                ' The edited text goes straight into the shared argument before the host is
                ' notified.
                .Value = Val
            End With
            UpdateDB(True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With a_WithUploadFromDB, a first event sends the data and a second requests it back. The
    ''' second is raised at once if the host already replied, otherwise it is deferred through
    ''' m_UploadPending. Without it, one event is raised and the rows are redrawn.
    ''' </summary>
    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean)
        'set flag = false
        m_DataFromExternalControlUpdated = False
        'raise event UpdateDataEvent
        RaiseUpdateDataEvent()

        If a_WithUploadFromDB Then
            'When UpdateDataFromExternalControl is called, the flag will be true!
            If m_DataFromExternalControlUpdated Then
                RaiseUpdateDataEvent()
            Else
                m_UploadPending = True
            End If
        Else
            UpdateGUI()
        End If
    End Sub

    Private Sub UpdateGUI()
        For Each Prm In m_Prms
            Prm.UpdateParameter(FunctionArguments, AppEnvironment, True)
        Next
    End Sub

    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        ' The first reply after an update event takes the host's data and may release a pending
        ' second event. A repeated reply pushes data out and redraws the rows instead.
        If Not (m_DataFromExternalControlUpdated) Then
            MyBase.UpdateDataFromExternalControl(a_args, a_env)
            m_DataFromExternalControlUpdated = True
            If m_UploadPending Then
                m_UploadPending = False
                RaiseUpdateDataEvent()
            End If
        Else
            MyBase.UpdateDataToExternalControl(a_args, a_env)
            UpdateGUI()
        End If
    End Sub

    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)

        If AppEnvironment.Communication Is Nothing Then
            m_ICommunication = Nothing
        Else
            ' Assigning to the WithEvents field also attaches the ReadAsyncEvent handler below,
            ' and clearing it detaches that handler.
            m_ICommunication = AppEnvironment.Communication
        End If
        UpdateGUI()
    End Sub

#Region "Read Fast Values and Read Global Status"

    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim strItems() As String = New String() {FunctionArguments(0).CommunicationItem, FunctionArguments(1).CommunicationItem, FunctionArguments(2).CommunicationItem, FunctionArguments(3).CommunicationItem}

        ' No read is started until UpdateDataToExternalControl has cached a communication object.
        If m_ICommunication Is Nothing Then
        Else
            AppEnvironment.Communication.readAsyncGroup(strItems)
        End If
    End Sub

    Private Sub m_ICommunication_ReadAsynEvent(ByVal a_args As IKS.DTM.PrivateFunctions.IReadItemEventArgs) Handles m_ICommunication.ReadAsyncEvent
        ' A completed read raises one update event and then redraws every row.
        UpdateDB(False)
    End Sub

#End Region


End Class
