' Shows ten device values as parameter rows on a diagnostic panel and keeps them in step with the
' host's function arguments. User edits go through ValueChangedByUser into UpdateDB, which raises
' the update event and, when asked, spins until UpdateDataFromExternalControl sets
' m_DataFromExternalControlUpdated. UpdateDataToExternalControl picks up the communication object,
' rounds several arguments and redraws the rows. The update button asks that object for an
' asynchronous group read, and each reply from ReadAsyncEvent is copied into the matching argument
' before the rows are refreshed.
Option Explicit On 
Option Strict On

Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI
Imports JALDETO

Imports DtmLib.LibTypesPrivate

<CLSCompliant(False)> Public Class CDiagnostic

#Region "Constants"

    ''' <summary>
    ''' Pixel offset of the first parameter row below the header; each later row is placed one row
    ''' height lower.
    ''' </summary>
    Private Const TOP_FOR_FIRST_PARAMETER As Integer = 53

#End Region

    ''' <summary>
    ''' Declared WithEvents so that ReadAsyncEvent is handled while this field holds an object;
    ''' UpdateDataToExternalControl sets it and Close clears it.
    ''' </summary>
    Private WithEvents m_ICommunication As IKS.DTM.PrivateFunctions.ICommunication

#Region "Private member variables"

    Private m_Caption As String = System.Reflection.MethodInfo.GetCurrentMethod().ReflectedType.ToString & "." & System.Reflection.MethodInfo.GetCurrentMethod().Name
    Private m_Message As String

    ''' <summary>
    ''' Ten parameter rows; slot i is created for function argument i, so local and argument indices
    ''' match.
    ''' </summary>
    Private m_Prms(9) As CParameter

    ''' <summary>
    ''' Remembers which row raised the last user change.
    ''' </summary>
    Private m_SrcRaiseUpdate As CParameter

#End Region

    ''' <summary>
    ''' Handshake flag: UpdateDB clears it and UpdateDataFromExternalControl sets it.
    ''' </summary>
    Private m_DataFromExternalControlUpdated As Boolean

#Region "Contructor"

    ''' <summary>
    ''' Constructor (if no specific initialization of GUI need the use of arguments)
    ''' </summary>
    ''' <remarks>IKS.DTM.PrivateFunctions.InterfacesFunction interface definition.</remarks>
    Public Sub New(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.New(a_args, a_env)

        InitializeComponent()

        ' Applies the shared style guide colors to the panel and its header labels.
        Me.BackColor = CStyleGuideColors.COLOR_BACK_APP_AREA
        lblHeader.BackColor = CStyleGuideColors.COLOR_BACK_ORIENTATION
        Label2.BackColor = CStyleGuideColors.COLOR_BACK_ORIENTATION


        'Others languages
        Me.Translator.RegisterCtrl(btnUpdate)

        'Just for this plugIn
        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")

        ' Runs before any row is created, so the Nothing check in SetLanguage skips every slot and
        ' only the header and button text are set here.
        SetLanguage(a_env.Language)

        'Params GUI
        AddParameter(0, 0, LibTypesPublic.eParameterType.Value)
        ' Argument index equals slot index, so row 3 edits and shows argument 3.
        AddParameter(1, 1, LibTypesPublic.eParameterType.Value)
        AddParameter(2, 2, LibTypesPublic.eParameterType.Value)
        AddParameter(3, 3, LibTypesPublic.eParameterType.Value)
        AddParameter(4, 4, LibTypesPublic.eParameterType.Value)
        AddParameter(5, 5, LibTypesPublic.eParameterType.Value)
        AddParameter(6, 6, LibTypesPublic.eParameterType.Value)
        AddParameter(7, 7, LibTypesPublic.eParameterType.Value)
        AddParameter(8, 8, LibTypesPublic.eParameterType.Value)
        AddParameter(9, 9, LibTypesPublic.eParameterType.Value)

        'Update parameters as read-only
        m_Prms(0).Enabled = False
        ' Rows 0 to 8 are shown but cannot be edited; row 9 is hidden.
        m_Prms(1).Enabled = False
        m_Prms(2).Enabled = False
        m_Prms(3).Enabled = False
        m_Prms(4).Enabled = False
        m_Prms(5).Enabled = False
        m_Prms(6).Enabled = False
        m_Prms(7).Enabled = False
        m_Prms(8).Enabled = False
        m_Prms(9).Visible = False

    End Sub

#End Region

#Region "Private functions"

    ''' <summary>
    ''' Builds one parameter row, stacks it below the previous one at full panel width, and routes
    ''' its ValueChanged event to ValueChangedByUser.
    ''' </summary>
    Private Sub AddParameter(ByVal a_LocIdx As Integer, ByVal a_argIdx As Integer, ByVal a_PrmType As LibTypesPublic.eParameterType)
        Try
            m_Prms(a_LocIdx) = New CParameter(a_PrmType, a_argIdx, Me.FunctionArguments, Me.AppEnvironment, Me.Translator, "")

            m_Prms(a_LocIdx).BackColor = Color.Transparent
            Me.Controls.Add(m_Prms(a_LocIdx))
            With m_Prms(a_LocIdx)
                .Left = 0
                ' For example, with a row height of 30, slot 2 sits at 53 + 30 * 2 = 113.
                .Top = TOP_FOR_FIRST_PARAMETER + (.Height * a_LocIdx)
                .Width = Me.Width
                AddHandler .ValueChanged, AddressOf ValueChangedByUser
            End With

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Public functions"

    ''' <summary>
    ''' Close Custom Function Block.
    ''' </summary>
    ''' <returns>True if function can be closed.</returns>
    ''' <remarks>IKS.DTM.PrivateFunctions.InterfacesFunction interface definition.</remarks>
    Public Overrides Function Close() As Boolean
        Dim l_res As Boolean

        ' Detaches the handlers that AddParameter attached before the control is disposed.
        For Each m_Prm As CParameter In m_Prms
            RemoveHandler m_Prm.ValueChanged, AddressOf ValueChangedByUser
        Next

        ' Clearing the WithEvents field stops ReadAsyncEvent from reaching this panel.
        m_ICommunication = Nothing

        Me.Dispose(True)
        l_res = MyBase.Close()

        Return l_res
    End Function

    ''' <summary>
    ''' Set custom language.
    ''' </summary>
    ''' <param name="a_lng">New language to be set.</param>
    ''' <remarks>IKS.DTM.PrivateFunctions.InterfacesFunction interface definition.</remarks>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)

            ' Slots can still be Nothing while the constructor is running.
            For Each m_Prm As CParameter In m_Prms
                If m_Prm IsNot Nothing Then
                    m_Prm.SetLanguage(Me.FunctionArguments, a_lng)
                End If
            Next

            With Translator
                ' The two leading spaces indent the header text inside its colored label.
                lblHeader.Text = "  " & .GetEntry("Ctrl_Diagnostic")
                btnUpdate.Text = .GetEntry("btn_DiagnosticUpdate")
            End With

        Catch ex As Exception

        End Try
    End Sub

    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
        Try
            ' Copies the edited text into the argument the row belongs to, then starts a round
            ' trip that waits for fresh data.
            m_SrcRaiseUpdate = Sender
            Dim l_Arg As IFunctionArgument = Me.FunctionArguments(Sender.ArgIndex)
            l_Arg.Value = Val
            UpdateDB(True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean)
        'On set it changes to false on Update Db change it to true

        m_DataFromExternalControlUpdated = False
        RaiseUpdateDataEvent()

        If a_WithUploadFromDB Then

            ' Spins until UpdateDataFromExternalControl sets the flag; the event is then raised
            ' again with the updated data.
            While (Not m_DataFromExternalControlUpdated)

            End While

            RaiseUpdateDataEvent()
        Else
            'Update Info at DB
            UpdateGUI()
        End If
    End Sub

    Private Sub UpdateGUI()
        'Display the conversion or the raw data
        For Each l_Prm As CParameter In m_Prms
            ' The last argument is True for every row, so each row redraws from the arguments.
            l_Prm.UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, True)
        Next l_Prm

    End Sub

#End Region

#Region "IKS.DTM.PrivateFunctions.InterfacesFunction interface"

    ''' <summary>
    ''' Receive data from control and displays it.
    ''' </summary>
    ''' <remarks>IKS.DTM.PrivateFunctions.InterfacesFunction interface definition.</remarks>
    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        Call MyBase.UpdateDataFromExternalControl(a_args, a_env)
        ' Signals the wait loop in UpdateDB that fresh data has arrived.
        m_DataFromExternalControlUpdated = True
    End Sub
    ''' <summary>
    ''' Send data from control to IsControlDB.
    ''' </summary>
    ''' <remarks>IKS.DTM.PrivateFunctions.InterfacesFunction interface definition.</remarks>
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)

        ' A reference here lets the ReadAsyncEvent handler run and lets the update button start
        ' reads.
        If (AppEnvironment.Communication Is Nothing) Then
            m_ICommunication = Nothing
        Else
            m_ICommunication = AppEnvironment.Communication
        End If
        Dim l_varDbl As Double
        Dim l_varUInt As UInt32
        'Debug Damping== (10.2=102)
        l_varDbl = a_args(1).DoubleValue
        ' Keeps one decimal place. CType to UInt32 rounds to the nearest integer, so 10.24 becomes
        ' 102.4, then 102, then 10.2. Negative values are flipped first, so -10.26 becomes 102.6,
        ' then 103, then -10.3.
        If l_varDbl >= 0 Then
            l_varDbl = l_varDbl * 10
            l_varUInt = CType(l_varDbl, UInt32)
            l_varDbl = CType(l_varUInt, Double)
            l_varDbl = l_varDbl / 10
            a_args(1).DoubleValue = l_varDbl
        Else
            l_varDbl = l_varDbl * -10
            l_varUInt = CType(l_varDbl, UInt32)
            l_varDbl = CType(l_varUInt, Double)
            l_varDbl = l_varDbl / -10
            a_args(1).DoubleValue = l_varDbl
        End If

        'TargetFlow (0,166666=166)
        l_varDbl = a_args(2).DoubleValue
        ' Keeps three decimal places; 0.166666 becomes 166.666, rounds to 167, and ends as 0.167.
        l_varDbl = l_varDbl * 1000
        l_varDbl = Math.Round(l_varDbl)
        l_varDbl = l_varDbl / 1000
        a_args(2).DoubleValue = l_varDbl

        'LowLimit (0,13111=131)
        l_varDbl = a_args(4).DoubleValue
        ' Same three-place rounding; 0.13111 becomes 131.11, then 131, then 0.131.
        l_varDbl = l_varDbl * 1000
        l_varDbl = Math.Round(l_varDbl)
        l_varDbl = l_varDbl / 1000
        a_args(4).DoubleValue = l_varDbl

        'HighLimit(0,13111=131)
        l_varDbl = a_args(5).DoubleValue
        l_varDbl = l_varDbl * 1000
        l_varDbl = Math.Round(l_varDbl)
        l_varDbl = l_varDbl / 1000
        a_args(5).DoubleValue = l_varDbl

        'Kstancoefficient (2.83 = 283)
        l_varDbl = a_args(8).DoubleValue
        ' Keeps two decimal places; 2.834 becomes 283.4, then 283, then 2.83.
        l_varDbl = l_varDbl * 100
        l_varDbl = Math.Round(l_varDbl)
        l_varDbl = l_varDbl / 100
        a_args(8).DoubleValue = l_varDbl

        ' Shows the rounded values in the rows.
        UpdateGUI()

    End Sub

    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim l_Dtm_ItemList() As String
        Dim l_strLocalItemIDs(9) As String
        ' Collects the communication item ID of all ten arguments, including the hidden tenth row,
        ' for a single group read.
        l_strLocalItemIDs(0) = Me.FunctionArguments(0).CommunicationItem
        l_strLocalItemIDs(1) = Me.FunctionArguments(1).CommunicationItem
        l_strLocalItemIDs(2) = Me.FunctionArguments(2).CommunicationItem
        l_strLocalItemIDs(3) = Me.FunctionArguments(3).CommunicationItem
        l_strLocalItemIDs(4) = Me.FunctionArguments(4).CommunicationItem
        l_strLocalItemIDs(5) = Me.FunctionArguments(5).CommunicationItem
        l_strLocalItemIDs(6) = Me.FunctionArguments(6).CommunicationItem
        l_strLocalItemIDs(7) = Me.FunctionArguments(7).CommunicationItem
        l_strLocalItemIDs(8) = Me.FunctionArguments(8).CommunicationItem
        l_strLocalItemIDs(9) = Me.FunctionArguments(9).CommunicationItem

        l_Dtm_ItemList = l_strLocalItemIDs

        ' Reads only after UpdateDataToExternalControl has stored a communication object;
        ' otherwise the click does nothing.
        If (m_ICommunication Is Nothing) Then
        Else
            ' Results arrive later, one item at a time, through ReadAsyncEvent.
            Me.AppEnvironment.Communication.readAsyncGroup(l_Dtm_ItemList)
        End If

    End Sub

    Private Sub m_ICommunication_ReadAsynEvent(ByVal a_args As IKS.DTM.PrivateFunctions.IReadItemEventArgs) Handles m_ICommunication.ReadAsyncEvent
        Try
            ' The item name identifies which argument the value belongs to.
            Dim l_strCommItem As String = CType(a_args, IKS.DTM.PrivateFunctions.ICommunicationItemEventArgs).Item
            ' Only arguments 0 to 8 are matched, so a reply for argument 9 reaches Case Else. If
            ' two arguments share an item ID, only the lower index gets the value.
            Select Case l_strCommItem
                Case Me.FunctionArguments(0).CommunicationItem
                    Me.FunctionArguments(0).Value = a_args.Value
                Case Me.FunctionArguments(1).CommunicationItem
                    Me.FunctionArguments(1).Value = a_args.Value
                Case Me.FunctionArguments(2).CommunicationItem
                    Me.FunctionArguments(2).Value = a_args.Value
                Case Me.FunctionArguments(3).CommunicationItem
                    Me.FunctionArguments(3).Value = a_args.Value
                Case Me.FunctionArguments(4).CommunicationItem
                    Me.FunctionArguments(4).Value = a_args.Value
                Case Me.FunctionArguments(5).CommunicationItem
                    Me.FunctionArguments(5).Value = a_args.Value
                Case Me.FunctionArguments(6).CommunicationItem
                    Me.FunctionArguments(6).Value = a_args.Value
                Case Me.FunctionArguments(7).CommunicationItem
                    Me.FunctionArguments(7).Value = a_args.Value
                Case Me.FunctionArguments(8).CommunicationItem
                    Me.FunctionArguments(8).Value = a_args.Value

                Case Else
                    'Do nothing
            End Select
        Catch ex As Exception

        End Try

        ' Runs for every reply, even after a caught exception, and raises the update event and
        ' redraws all rows without waiting.
        UpdateDB(False)

    End Sub

#End Region

End Class
