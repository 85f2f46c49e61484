' A WinForms control that reads an empty spectrum from a connected device and writes a stored one
' back, through the block-transfer control HBT_1, which raises JobFinished when a transfer ends.
' The constructor takes the telegram length and the stored raw spectrum from the function
' arguments, draws the spectrum if one is present, and disables the control when argument 0 has no
' communication item. The click handlers start a transfer and set m_ActualState. JobFinished
' branches on that state, and SetButtonsState enables buttons from the state, the connection and
' whether raw data exists. The shared DisplaySpectrum decodes raw data into chart signals and
' scales the Y axes.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Imports JALDETO.GUI.Controls
Imports CDeviceTrendStructures.SEmptySpectrum
Imports JALDETO.GUI

Imports MIDETRA.DTM.PrivateFunctions
Imports MIDETRA.DTM.PrivateFunctions.Serialize
<System.CLSCompliant(False)>Public Class CUpDownEmptySpectrum
    Inherits CJaldetoAuxPrivateGUIComm

    ''' <summary>
    ''' One port value serves both the port-128 read calls and the port-129 write call.
    ''' </summary>
    Private Const C_ePort128_129 As Integer = &HC
    Private Const C_ePort130 As Integer = &H1D
    ''' <summary>
    ''' Index into the function arguments that holds the maximum telegram data length.
    ''' </summary>
    Private Const C_MaxTelDataLength As Integer = 35
    ''' <summary>
    ''' Index of the function argument handed to WriteToDevice after a successful download.
    ''' </summary>
    Private Const C_StoreEmptySpectrum As Integer = 36

    Private Const C_Upload_ND_1_StartOffset As Integer = 8
    Private Const C_Upload_ND_1_BytesCnt As Integer = 2

    ''' <summary>
    ''' Block size requested by the port-130 analysis-data read.
    ''' </summary>
    Private Const SIZE_ANALYSIS_BLOCK As Integer = &H4A6

    Private Const C_ND_gloWarning As Integer = 0

    Private m_RC As New CRawConv

    Friend Structure T_EmptySpectrumHeader
        Dim TotalSize As Integer
        Dim Source As Byte
        Dim Type As Byte
        Dim Recording As Byte
        Dim Gain As Byte
        Dim SpectraOptions As Integer
        Dim Range As Single
        Dim DistanceMin As Single
        Dim DistanceMax As Single
        Dim PointsNum As Integer
        Dim SpectrumSize As Integer
    End Structure
    Private m_SpectrumHeader As T_EmptySpectrumHeader

    ''' <summary>
    ''' Raw spectrum string mirrored from function argument 28. It is replaced only after an
    ''' accepted upload or an external data update. Empty means no stored spectrum: download stays
    ''' disabled and the display is hidden.
    ''' </summary>
    Private m_ES_DTMRawData As String

    ''' <summary>
    ''' NoAction is the idle state. Any other value means a transfer is running, which makes Close
    ''' ask for confirmation and locks Upload and Download.
    ''' </summary>
    Private Enum eState
        NoAction
        Upload_ES_Absolute
        Upload_ES_Complex
        Upload_AnalysisData
        Download_ES
    End Enum

    Private m_ActualState As eState = eState.NoAction

    ''' <summary>
    ''' Passed as the telegram length limit to every read and write call on HBT_1.
    ''' </summary>
    Private m_TelDataLen As Byte

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        Me.InitializeComponent()


        ' The transfer control is built here with the arguments and environment, and stays hidden
        ' until a transfer starts.
        Me.HBT_1 = New CHartBlockTransfer(a_args, a_env)
        Me.HBT_1.BackColor = System.Drawing.Color.White
        Me.HBT_1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HBT_1.ForeColor = System.Drawing.Color.Black
        Me.HBT_1.Location = New System.Drawing.Point(24, 42)
        Me.HBT_1.Name = "HBT_1"
        Me.HBT_1.Size = New System.Drawing.Size(440, 46)
        Me.HBT_1.TabIndex = 4
        Me.HBT_1.TransferText = "Something in progress"
        Me.HBT_1.Visible = False
        Me.Controls.Add(Me.HBT_1)

        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(650, 470)

        HBT_1.BackColor = CStyleGuideColors.COLOR_BACK_APP_AREA
        Me.BackColor = CStyleGuideColors.COLOR_BACK_APP_AREA
        Me.lblHeader.BackColor = CStyleGuideColors.COLOR_BACK_ORIENTATION
        Me.Label2.BackColor = CStyleGuideColors.COLOR_BACK_ORIENTATION

        Translator.RegisterCtrl(Me.btnUpload)
        Translator.RegisterCtrl(Me.btnDownload)
        Translator.RegisterCtrl(Me.btnCancel)

        Translator.AddDictionaryFile("PrFunc_ha45d001")


        ' HBT_1 must be initialised before any read or write. The click handlers initialise it
        ' again before each transfer.
        HBT_1.Init(a_args, a_env, C_ND_gloWarning)

        ' The parse goes through the string form, so a value outside 0 to 255 throws here and
        ' aborts construction.
        m_TelDataLen = Byte.Parse(a_args(C_MaxTelDataLength).IntValue.ToString)

        ' Argument 28 carries the stored empty spectrum as raw block data.
        m_ES_DTMRawData = a_args(28).Value
        If m_ES_DTMRawData <> "" Then
            Me.ctlSpectrumDisplay.Visible = True
            DisplaySpectrum(Me.ctlSpectrumDisplay, Me.m_ES_DTMRawData)
        Else
            Me.ctlSpectrumDisplay.Visible = False
        End If

        SetLanguage(a_env.Language)
        SetButtonsState()

        ' An empty communication item means no device is attached. After the warning the whole
        ' control is disabled, and SetButtonsState already keeps Upload and Download off.
        If a_args(0).CommunicationItem = "" Then
            Dim wrnngMsg As String = Translator.GetEntry("msg_DeviceIsNotConnected")
            a_env.ShowMessage(wrnngMsg, lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

            Me.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Builds only the designer controls. It neither creates HBT_1 nor reads arguments.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
    End Sub


    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function Close() As Boolean
        Dim l_DlgName As String = Translator.GetEntry("UpDownES_Header")
        ' While a transfer runs, the user must confirm. Choosing Cancel returns False so the
        ' caller keeps the control open. Otherwise the job is cancelled as a user request and all
        ' asynchronous communication is aborted.
        If Me.m_ActualState <> eState.NoAction Then
            Dim l_msgAction As String = Translator.GetEntry("msg_AskTerminateAction")
            If Me.AppEnvironment.ShowMessage(l_msgAction, l_DlgName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Cancel Then
                Return False
            Else
                Me.HBT_1.CancelJob(CHartBlockTransfer.eJobFinishedReason.UserRequest)
                Me.AppEnvironment.Communication.abortAllAsync()
            End If
        End If

        ' HBT_1 is closed and this control disposed before the base Close runs.
        HBT_1.Close()
        Me.Dispose(True)

        Return MyBase.Close()
    End Function

    ''' <summary>
    ''' Sets language dependent strings in this control.
    ''' </summary>
    ''' <param name="a_lng">2-digit language code (like "en" or "de")</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        ' Any exception in here is swallowed, so the texts set before the failure stay in place.
        Try
            MyBase.SetLanguage(a_lng)

            With Me.Translator
                Me.lblHeader.Text = "  " & .GetEntry("UpDownES_Header")

                Me.btnUpload.Text = .GetEntry("btn_UploadES")
                btnDownload.Text = .GetEntry("btn_DownloadES")
                Me.btnCancel.Text = .GetEntry("btn_CancelES")

                ' Refreshes the progress text for the current state so it follows the new
                ' language.
                SetActionText(m_ActualState)


            End With

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps a state to its dictionary entry. NoAction and Upload_ES_Absolute both get the
    ''' absolute-read text.
    ''' </summary>
    Private Sub SetActionText(ByVal a_State As eState)
        Dim l_entryID As String
        Select Case a_State
            Case eState.Download_ES
                l_entryID = "txt_ES_WriteSpectrum"
            Case eState.Upload_ES_Complex
                l_entryID = "txt_ES_ReadSpectrumCmpx"
            Case eState.Upload_AnalysisData
                l_entryID = "txt_ES_ReadAnalysisData"
            Case Else   ' eState.Upload_ES_Absolute
                l_entryID = "txt_ES_ReadSpectrumAbs"
        End Select

        Me.HBT_1.TransferText = Me.Translator.GetEntry(l_entryID)
    End Sub

    ''' <summary>
    ''' Starts the read that matches the state. NoAction starts nothing but leaves l_Started True.
    ''' </summary>
    Private Sub SetUploadingState(ByVal a_NewState As eState)
        Dim l_Started As Boolean = True
        Select Case a_NewState
            Case eState.NoAction
            Case eState.Upload_ES_Absolute
                ' The absolute and complex uploads issue the same request. They differ only in
                ' progress text and in how JobFinished treats the result.
                l_Started = HBT_1.ReadPort128(C_ePort128_129, CByte(0), CByte(0), m_TelDataLen)
            Case eState.Upload_ES_Complex
                l_Started = HBT_1.ReadPort128(C_ePort128_129, CByte(0), CByte(0), m_TelDataLen)
            Case eState.Upload_AnalysisData
                l_Started = HBT_1.ReadPort130(C_ePort130, 1, 0, SIZE_ANALYSIS_BLOCK, 0, 0, 0, m_TelDataLen)
        End Select

        ' The state is set before SetButtonsState runs, so the buttons reflect whether a job is
        ' actually running.
        If Not l_Started Then
            m_ActualState = eState.NoAction
            Me.AppEnvironment.ShowMessage("Uploading failed", "Up/Down Empty Spectrum", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Else
            m_ActualState = a_NewState
            SetActionText(m_ActualState)
            Me.HBT_1.Visible = True
        End If

        SetButtonsState()

    End Sub

    ''' <summary>Draws a stored empty spectrum (raw block data) on a_Display and shows it.</summary>
    Friend Shared Sub DisplaySpectrum(ByVal a_Display As CSpectrumDisplay, ByVal a_ES_DTMRawData As String)

        Dim l_EmptySpectrumStruct As New CDeviceTrendStructures.SEmptySpectrum
        Dim l_recordsDataBlock As New CRecordsDataBlock

        Dim l_SpectData As CSpectrumDisplay.SSpectData = Nothing
        Dim l_SpectSignals As CSpectrumDisplay.SSpectSignals = Nothing

        ' Wraps the raw string as an empty-spectrum block and unpacks it into the structure.
        l_recordsDataBlock.Init(CRecordsDataBlock.eBlockID.EmptySpectrumData, DateTime.Now, a_ES_DTMRawData)
        l_recordsDataBlock.GetBlockData(l_EmptySpectrumStruct)

        With l_EmptySpectrumStruct

            l_SpectData.emptyGain = .Gain
            l_SpectData.actualGain = l_SpectData.emptyGain

            ' The count is parsed from its text form, which works whatever numeric type NoOfPoints
            ' has.
            l_SpectData.nSpcVal = Int32.Parse(.NoOfPoints.ToString)
            ' Example: 512 points give nDftVal = 1024.
            l_SpectData.nDftVal = l_SpectData.nSpcVal * 2      ' *2 complex data
            Dim l_SpectOptions As Integer = Int32.Parse(.SpectraOptions.ToString)
            ' The low four bits of the options select the window function.
            l_SpectData.WinFunc = l_SpectOptions And 15
            ' If bit 4 or bit 5 (mask 48) is set, only half the DFT length is signal. With nDftVal
            ' = 1024 that gives nSigVal = 512, otherwise 1024.
            If (l_SpectOptions And 48) <> 0 Then
                l_SpectData.nSigVal = l_SpectData.nDftVal \ 2
            Else
                l_SpectData.nSigVal = l_SpectData.nDftVal    ' die ganze Länge
            End If

            l_SpectData.PowerShiftOffset = 2

            ' Each 16-bit value takes two bytes, and an odd trailing byte is dropped. Example:
            ' 1024 bytes give 512 values. Zero bytes give an empty array.
            Dim nCmplxVal As Integer = .EmptySpectrumData.Length \ 2       ' complex has 2 bytes per each data block

            ReDim l_SpectSignals.espCmplx(nCmplxVal - 1)

            For i As Integer = 0 To nCmplxVal - 1
                l_SpectSignals.espCmplx(i) = BitConverter.ToUInt16(.EmptySpectrumData, i * 2)

            Next i

        End With


        With a_Display

            .SetXAxis(CSpectrumDisplay.EnXAxis.Indices)
            .DrawSpectrum(CSpectrumDisplay.EnSpectrumType.EmptySpectrum, l_SpectData, l_SpectSignals)

            ' After drawing, the Y values of series 1 are copied out to find their maximum.
            Dim l_TmpArr(.C1Chart1.ChartGroups.Group1.ChartData.SeriesList(1).Y.Length - 1) As Integer
            .C1Chart1.ChartGroups.Group1.ChartData.SeriesList(1).Y.CopyTo(l_TmpArr, 0)

            ' The maximum starts at 0, so an all-negative or empty series leaves the axis maximum
            ' at 0.
            Dim l_Max As Integer = 0

            For Each l_val As Integer In l_TmpArr
                If l_Max < l_val Then
                    l_Max = l_val
                End If
            Next

            ' Adds 10 percent headroom using integer division. Example: 1234 becomes 1234 + 123 =
            ' 1357.
            l_Max += l_Max \ 10

            ' Both Y axes and their scrollbars get the same maximum so they stay aligned.
            .C1Chart1.ChartArea.AxisY.Max = l_Max
            .C1Chart1.ChartArea.AxisY.ScrollBar.Max = l_Max

            .C1Chart1.ChartArea.AxisY2.Max = l_Max
            .C1Chart1.ChartArea.AxisY2.ScrollBar.Max = l_Max

            .C1Chart1.ChartArea.AxisY.ScrollBar.Scale = 1
            .C1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1
            .Visible = True

        End With


    End Sub

    Private Sub btnUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpload.Click

        ' The old spectrum is hidden during the upload, and Upload is disabled at once to block a
        ' second click.
        Me.ctlSpectrumDisplay.Visible = False
        Me.btnUpload.Enabled = False
        HBT_1.Init(Me.FunctionArguments, Me.AppEnvironment, 0)

        Try
            ' Only the complex upload is started from this button.
            Me.SetUploadingState(eState.Upload_ES_Complex)

            SetButtonsState()
        Catch ex As Exception
            Me.AppEnvironment.ShowMessage("Exception - " & ex.Message, "Read Empty Spectrum", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        ' If the start failed or threw, the display comes back only when stored data exists.
        If m_ActualState = eState.NoAction Then
            Me.ctlSpectrumDisplay.Visible = (m_ES_DTMRawData <> "")
        End If

    End Sub

    Private Sub btnDownLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownload.Click

        Dim l_DlgName As String = Translator.GetEntry("UpDownES_Header")

        Dim l_msgAction As String = Translator.GetEntry("msg_ES_AreYouSure")

        Dim l_Started As Boolean = False

        ' The write runs only after the user confirms, with No as the default button.
        If Me.AppEnvironment.ShowMessage(l_msgAction, l_DlgName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Me.btnDownload.Enabled = False

            ' With no stored data, l_Started stays False and the failure message is shown.
            If m_ES_DTMRawData <> "" Then
                HBT_1.Init(Me.FunctionArguments, Me.AppEnvironment, 0)
                l_Started = HBT_1.WritePort129(C_ePort128_129, m_ES_DTMRawData, m_TelDataLen)
            End If

            If Not l_Started Then

                m_ActualState = eState.NoAction
                Me.AppEnvironment.ShowMessage("Downloading failed", "Up/Down Empty Spectrum", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Else
                m_ActualState = eState.Download_ES
                SetActionText(m_ActualState)
                Me.HBT_1.Visible = True
            End If

            SetButtonsState()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel is disabled at once so it cannot be pressed again while the job terminates.
        Me.btnCancel.Enabled = False
        HBT_1.TerminateJob()

    End Sub

    Private Sub JobFinished(ByVal a_Reason As CHartBlockTransfer.eJobFinishedReason) Handles HBT_1.JobFinished
        Dim l_DlgName As String = Translator.GetEntry("UpDownES_Header")
        ' The failure text is the default, used for any unsuccessful end except a user request.
        Dim l_msgAction As String = Translator.GetEntry("msg_ES_UpOrDownloadFailed")

        Me.HBT_1.Visible = False

        If a_Reason = CHartBlockTransfer.eJobFinishedReason.Success Then
            Select Case Me.m_ActualState

                Case eState.NoAction

                ' After a successful download the user is told, the state is reset, and then the
                ' store argument is written to the device.
                Case eState.Download_ES
                    l_msgAction = Translator.GetEntry("msg_ES_Downloaded")
                    Me.AppEnvironment.ShowMessage(l_msgAction, l_DlgName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                    m_ActualState = eState.NoAction

                    WriteToDevice(Me.FunctionArguments(C_StoreEmptySpectrum))

                Case eState.Upload_ES_Complex
                    ' The extracted data is checked by GetES. Only ES_Correct offers the user the
                    ' option to keep it.
                    Dim l_DTMRawData As String = HBT_1.ExtractedData
                    Dim l_emptySpectrum As New CHartBlockTransfer.T_EmptySpectrum

                    Dim l_ESDataTest As CHartBlockTransfer.eESDataTest = HBT_1.GetES(l_emptySpectrum, l_DTMRawData)

                    If l_ESDataTest = CHartBlockTransfer.eESDataTest.ES_Correct Then
                        l_msgAction = Translator.GetEntry("msg_ES_Uploaded")

                        ' On Yes, argument 28 is updated and the update event raised before the
                        ' local copy is replaced and redrawn. On No, the previous spectrum stays.
                        If Me.AppEnvironment.ShowMessage(l_msgAction, l_DlgName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                            Dim fArg As IFunctionArgument = FunctionArguments(28)
                            fArg.Value = l_DTMRawData
                            Me.RaiseUpdateDataEvent()


                            m_ES_DTMRawData = l_DTMRawData

                            If m_ES_DTMRawData <> "" Then
                                Me.ctlSpectrumDisplay.Visible = True
                                DisplaySpectrum(Me.ctlSpectrumDisplay, Me.m_ES_DTMRawData)

                            End If

                        End If
                    Else
                        l_msgAction = Translator.GetEntry("msg_ES_UploadedBad")
                        Me.AppEnvironment.ShowMessage(l_msgAction, l_DlgName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    End If

                    m_ActualState = eState.NoAction
            End Select
        Else
            ' Any unsuccessful end resets the state. A user cancel is silent, while other reasons
            ' show the failure message. All asynchronous communication is aborted either way.
            m_ActualState = eState.NoAction
            If a_Reason = CHartBlockTransfer.eJobFinishedReason.UserRequest Then

            Else
                Me.AppEnvironment.ShowMessage(l_msgAction, l_DlgName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If

            Me.AppEnvironment.Communication.abortAllAsync()
        End If

        ' The display is visible exactly when stored data exists, whatever the outcome.
        Me.ctlSpectrumDisplay.Visible = (m_ES_DTMRawData <> "")
        SetButtonsState()
    End Sub


    ''' <summary>
    ''' Idle with a connection: Upload is on, and Download is on only when data is stored. While a
    ''' job runs, only Cancel is on.
    ''' </summary>
    Private Sub SetButtonsState()
        Dim l_HasConnection As Boolean = Me.FunctionArguments(0).CommunicationItem <> ""
        If m_ActualState = eState.NoAction Then
            btnUpload.Enabled = l_HasConnection
            btnDownload.Enabled = l_HasConnection And (Me.m_ES_DTMRawData <> "")
            btnCancel.Enabled = False
        Else
            btnUpload.Enabled = False
            btnDownload.Enabled = False
            btnCancel.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Data in function argument updated by caller
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DataToExternalControlUpdated() Handles MyBase.UpdateDataToExternalControlFinished
        ' The button state is computed from the raw data held after this refresh.
        Me.m_ES_DTMRawData = Me.FunctionArguments(28).Value
        SetButtonsState()

    End Sub
    ''' <summary>
    ''' Unlike the to-external update, this one does not reread argument 28. It only refreshes the
    ''' buttons.
    ''' </summary>
    Private Sub DataFromExternalControlUpdated() Handles MyBase.UpdateDataFromExternalControlFinished
        SetButtonsState()
    End Sub

End Class
