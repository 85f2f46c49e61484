Imports JALDETO.GUI
Imports JALDETO.GUI.Controls
Imports MIDETRA.DTM.PrivateFunctions

''' <summary>
''' Records a new empty spectrum in the instrument: reads its analysis data (port 130) to show the
''' present level, asks, sends the store-empty-spectrum command, then reads the recorded spectrum
''' (port 128), checks it, stores it in the DTM and draws it. Arguments as CUpDownEmptySpectrum.
''' </summary>
<System.CLSCompliant(False)> Public Class CMethodEmptySpectrumSetup_2
    Inherits CJaldetoAuxPrivateGUIComm

    ''' <summary>
    ''' Port identifiers handed to the HART block transfer: this one for the recorded spectrum read,
    ''' C_ePort130 for the analysis data.
    ''' </summary>
    Private Const C_ePort128_129 As Integer = &HC
    ''' <summary>
    ''' Argument indices: 28 holds the DTM's stored spectrum as hex text, 35 the telegram data
    ''' length, and 36 the argument written to store the spectrum.
    ''' </summary>
    Private Const C_ES_DTMRawData As Integer = 28
    Private Const C_ePort130 As Integer = &H1D
    Private Const C_MaxTelDataLength As Integer = 35
    Private Const C_StoreEmptySpectrum As Integer = 36
    ''' <summary>
    ''' Block size requested from the analysis port; the returned data is parsed as a
    ''' CRecordsDataBlock of analysis data.
    ''' </summary>
    Private Const SIZE_ANALYSIS_BLOCK As Integer = &H4A6

    ''' <summary>
    ''' One transfer runs at a time, in the order Upload_AnalysisData, Store_ES (only if the user
    ''' agrees), Upload_ES_Absolute; any failure, refusal or cancel returns to NoAction.
    ''' </summary>
    Private Enum eState
        NoAction
        Upload_AnalysisData
        Store_ES
        Upload_ES_Absolute
    End Enum

    Private m_ActualState As eState = eState.NoAction
    ''' <summary>
    ''' Taken once from argument 35 in the constructor; CByte throws if that value is outside 0 to
    ''' 255.
    ''' </summary>
    Private m_TelDataLen As Byte

    Friend WithEvents lblHeader As Label
    Friend WithEvents lblInfo As Label
    Friend WithEvents btnRecord As CJaldetoButton
    Friend WithEvents btnCancel As CJaldetoButton
    Friend WithEvents ctlSpectrumDisplay As CSpectrumDisplay
    Friend WithEvents HBT_1 As CHartBlockTransfer

#Region " Constructor and designer code "

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)
        InitializeComponent(a_args, a_env)
        Translator.AddDictionaryFile("PrFunc_ha45d001")
        HBT_1.Init(a_args, a_env, 0)
        m_TelDataLen = CByte(a_args(C_MaxTelDataLength).IntValue)
        SetLanguage(a_env.Language)
        ' A spectrum the DTM already holds is drawn at once, before any transfer.
        If a_args(C_ES_DTMRawData).Value <> "" Then CUpDownEmptySpectrum.DisplaySpectrum(ctlSpectrumDisplay, a_args(C_ES_DTMRawData).Value)
        ' Without a communication item the panel is disabled, and SetButtonsState also keeps
        ' Record off.
        If a_args(0).CommunicationItem = "" Then
            a_env.ShowMessage(Translator.GetEntry("msg_DeviceIsNotConnected"), lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Me.Enabled = False
        End If
        SetButtonsState()
    End Sub

    Private Sub InitializeComponent(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        lblHeader = New Label With {.Name = "lblHeader", .Dock = DockStyle.Top, .Height = 32, .TextAlign = ContentAlignment.MiddleLeft, _
                                    .Font = New Font("Arial", 9.0!, FontStyle.Bold), .BackColor = CStyleGuideColors.COLOR_BACK_ORIENTATION}
        lblInfo = New Label With {.Name = "lblInfo", .Location = New Point(24, 40), .Size = New Size(544, 48)}
        HBT_1 = New CHartBlockTransfer(a_args, a_env) With {.Name = "HBT_1", .Location = New Point(24, 90), .Size = New Size(440, 46), .Visible = False}
        ctlSpectrumDisplay = New CSpectrumDisplay With {.Name = "ctlSpectrumDisplay", .Location = New Point(24, 140), .Size = New Size(544, 168), .Visible = False}
        btnRecord = New CJaldetoButton With {.Name = "btnRecord", .Location = New Point(8, 320), .Size = New Size(160, 21)}
        btnCancel = New CJaldetoButton With {.Name = "btnCancel", .Location = New Point(184, 320), .Size = New Size(112, 21)}
        Me.Controls.AddRange(New Control() {ctlSpectrumDisplay, HBT_1, lblInfo, btnRecord, btnCancel, lblHeader})
        Me.BackColor = CStyleGuideColors.COLOR_BACK_APP_AREA
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New Size(650, 360)
        Me.Name = "CMethodEmptySpectrumSetup_2"
    End Sub

#End Region

#Region " Panel "

    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        MyBase.SetLanguage(a_lng)
        lblHeader.Text = "  " & Translator.GetEntry("ESSetup_Header")
        btnRecord.Text = Translator.GetEntry("btn_RecordES")
        btnCancel.Text = Translator.GetEntry("btn_CancelES")
        ' The start text is only put back while idle, so that text shown while a transfer runs is
        ' not overwritten.
        If m_ActualState = eState.NoAction Then lblInfo.Text = Translator.GetEntry("txt_ESS_Start")
    End Sub

    ''' <summary>While a transfer runs, closing asks; Cancel keeps the panel open.</summary>
    Public Overrides Function Close() As Boolean
        If m_ActualState <> eState.NoAction Then
            ' Button2 makes Cancel the default, so pressing Enter keeps the transfer running.
            If AppEnvironment.ShowMessage(Translator.GetEntry("msg_AskTerminateAction"), lblHeader.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Cancel Then
                Return False
            End If
            ' The state is cleared before the job is cancelled, so StoreFinished will not start
            ' the spectrum read afterwards.
            m_ActualState = eState.NoAction
            HBT_1.CancelJob(CHartBlockTransfer.eJobFinishedReason.UserRequest)
        End If
        HBT_1.Close()
        Return MyBase.Close()
    End Function

    Private Sub SetButtonsState()
        ' Record is offered only when idle and connected; Cancel is offered only while some step
        ' runs, including the store command.
        btnRecord.Enabled = m_ActualState = eState.NoAction And FunctionArguments(0).CommunicationItem <> ""
        btnCancel.Enabled = m_ActualState <> eState.NoAction
    End Sub

    Private Sub StartTransfer(ByVal a_NewState As eState)
        Dim l_Started As Boolean
        HBT_1.Init(FunctionArguments, AppEnvironment, 0)
        ' Any state other than Upload_AnalysisData reads the recorded spectrum, always as an
        ' absolute spectrum from source 0.
        If a_NewState = eState.Upload_AnalysisData Then
            HBT_1.TransferText = Translator.GetEntry("txt_ES_ReadAnalysisData")
            l_Started = HBT_1.ReadPort130(C_ePort130, 1, 0, SIZE_ANALYSIS_BLOCK, 0, 0, 0, m_TelDataLen)
        Else
            HBT_1.TransferText = Translator.GetEntry("txt_ES_ReadSpectrumAbs")
            l_Started = HBT_1.ReadPort128(C_ePort128_129, CByte(0), CByte(ES_Command.eSpecType.Absolute), m_TelDataLen)
        End If
        ' The new state is kept only if the read started; otherwise the panel is idle again and an
        ' error is shown.
        m_ActualState = If(l_Started, a_NewState, eState.NoAction)
        HBT_1.Visible = l_Started
        If Not l_Started Then ShowError("msg_ES_UpOrDownloadFailed")
        SetButtonsState()
    End Sub

    Private Sub ShowError(ByVal a_Key As String)
        AppEnvironment.ShowMessage(Translator.GetEntry(a_Key), lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Sub

#End Region

#Region " User actions and transfer events "

    Private Sub btnRecord_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRecord.Click
        StartTransfer(eState.Upload_AnalysisData)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Disabled at once so that a second click cannot terminate the job again.
        btnCancel.Enabled = False
        HBT_1.TerminateJob()
    End Sub

    Private Sub JobFinished(ByVal a_Reason As CHartBlockTransfer.eJobFinishedReason) Handles HBT_1.JobFinished
        ' The finished step is remembered and the state cleared, so every path below ends idle
        ' unless the user agrees to store.
        Dim l_State As eState = m_ActualState
        m_ActualState = eState.NoAction
        HBT_1.Visible = False
        If a_Reason <> CHartBlockTransfer.eJobFinishedReason.Success Then
            ' A cancel by the user ends silently; any other failure is reported.
            If a_Reason <> CHartBlockTransfer.eJobFinishedReason.UserRequest Then ShowError("msg_ES_UpOrDownloadFailed")
        ElseIf l_State = eState.Upload_AnalysisData Then
            ' the present level tells the user whether the vessel is empty
            Dim l_Block As New CRecordsDataBlock
            Dim l_ND As New CDeviceTrendStructures.SNumericalData
            l_Block.Init(CRecordsDataBlock.eBlockID.AnalisisData, DateTime.Now, HBT_1.ExtractedData)
            If Not l_Block.GetBlockData(l_ND) Then
                ShowError("msg_ES_UploadedBad")
            Else
                ' valLevel is divided by 1000 and shown with three decimals, so 12345 appears as
                ' 12.345 with the current culture's decimal sign.
                lblInfo.Text = Translator.GetEntry("txt_ESS_Level").Replace("{LEVEL}", (l_ND.valLevel / 1000).ToString("0.000"))
                If AppEnvironment.ShowMessage(lblInfo.Text & vbCrLf & Translator.GetEntry("msg_ESS_Record"), lblHeader.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ' Set before the write so that StoreFinished, raised when the write completes,
                    ' goes on to read the spectrum.
                    m_ActualState = eState.Store_ES
                    WriteToDevice(FunctionArguments(C_StoreEmptySpectrum))
                End If
            End If
        ElseIf l_State = eState.Upload_ES_Absolute Then
            Dim l_ES As New CHartBlockTransfer.T_EmptySpectrum
            ' Only a spectrum that GetES reports as ES_Correct is kept; anything else leaves
            ' argument 28 as it was.
            If HBT_1.GetES(l_ES, HBT_1.ExtractedData) <> CHartBlockTransfer.eESDataTest.ES_Correct Then
                ShowError("msg_ES_UploadedBad")
            Else
                ' The extracted hex text is stored unchanged, handed to the host by the update
                ' event, and drawn from the stored argument.
                FunctionArguments(C_ES_DTMRawData).Value = HBT_1.ExtractedData
                RaiseUpdateDataEvent()
                CUpDownEmptySpectrum.DisplaySpectrum(ctlSpectrumDisplay, FunctionArguments(C_ES_DTMRawData).Value)
                lblInfo.Text = Translator.GetEntry("msg_ESS_Recorded")
                AppEnvironment.ShowMessage(lblInfo.Text, lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        End If
        ' Runs on every path, so the buttons follow the state left above, including Store_ES.
        SetButtonsState()
    End Sub

    ''' <summary>The store command is done: the recorded spectrum is read back.</summary>
    Private Sub StoreFinished() Handles MyBase.CommTransactionsFinished
        ' Every successful communication finish arrives here; only one that follows the store
        ' command starts the spectrum read.
        If m_ActualState = eState.Store_ES Then StartTransfer(eState.Upload_ES_Absolute)
    End Sub

    Private Sub StoreFailed(ByVal a_args As ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        ' A failed store command returns to idle without a message.
        m_ActualState = eState.NoAction
        SetButtonsState()
    End Sub

#End Region

End Class
