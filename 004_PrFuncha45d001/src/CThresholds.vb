''' <summary>
''' Shows five threshold arguments as a column of parameter controls and keeps them in step with the
''' host and the device. A user edit writes the value into the argument array and runs a two-step
''' handshake through RaiseUpdateDataEvent and m_DataFromExternalControlUpdated, which
''' UpdateDataFromExternalControl reads to decide whether to pull from the host or push back and
''' redraw. The Update button requests an asynchronous group read, and each read event runs the
''' one-step form of that handshake.
''' </summary>
<System.CLSCompliant(False)> _
Public Class CThresholds
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

#Region " Constants "
    ''' <summary>
    ''' Pixel offset of the first parameter control; each further control sits one control height
    ''' lower, so with 30-pixel controls index 2 lands at 53 + 60 = 113.
    ''' </summary>
    Private Const TOP_FOR_FIRST_PARAMETER As Integer = 53
#End Region

#Region " Member Variables "
    Private WithEvents m_ICommunication As IKS.DTM.PrivateFunctions.ICommunication

    ''' <summary>
    ''' Field initializers execute inside the constructor, so the method name reflected here is the
    ''' constructor's.
    ''' </summary>
    Private m_Caption As String = _
        System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.ToString + "." + _
        System.Reflection.MethodInfo.GetCurrentMethod.Name
    Private m_Message As String
    ''' <summary>
    ''' Upper bound 4 gives five slots, and AddParameter is called with local index equal to
    ''' argument index for each of them.
    ''' </summary>
    Private m_Prms(4) As CParameter
    Private m_SrcRaiseUpdate As CParameter
    ''' <summary>
    ''' Cleared before each update event and set by UpdateDataFromExternalControl; it picks that
    ''' method's branch and ends the wait loop in UpdateDB.
    ''' </summary>
    Private m_DataFromExternalControlUpdated As Boolean
#End Region

#Region " Constructor & Destructor "
    ''' <param name="a_args">
    ''' <list type="bullet">
    ''' <item>
    ''' <description>0. 1st threshold</description>
    ''' </item>
    ''' <item>
    ''' <description>1. 1st threshold status</description>
    ''' </item>
    ''' <item>
    ''' <description>2. 2nd threshold</description>
    ''' </item>
    ''' <item>
    ''' <description>3. 2nd threshold status</description>
    ''' </item>
    ''' <item>
    ''' <description>4. Engineering Unit for flow</description>
    ''' </item>
    ''' </list>
    ''' </param>
    Public Sub New(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.New(a_args, a_env)

        InitializeComponent()

        Translator.AddDictionaryFile("PrFunc_ha45d001")
        ' Runs before any parameter control exists, which is why SetLanguage skips Nothing entries
        ' in m_Prms.
        SetLanguage(a_env.Language)

        AddParameter(0, 0, LibTypesPublic.eParameterType.Value)
        AddParameter(1, 1, LibTypesPublic.eParameterType.Value)
        AddParameter(2, 2, LibTypesPublic.eParameterType.Value)
        AddParameter(3, 3, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value)
        AddParameter(4, 4, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value)

        ' Without a communication object the whole control is hidden; with one, arguments 0, 2 and
        ' 3 become read-only and argument 1 is hidden, so their values are refreshed through the
        ' Update button.
        If Me.AppEnvironment.Communication Is Nothing Then
            m_ICommunication = Nothing
            Me.Visible = False
        Else
            Me.Visible = True
            m_Prms(0).Enabled = False
            m_Prms(1).Visible = False
            m_Prms(2).Enabled = False
            m_Prms(3).Enabled = False
            btnUpdate.Enabled = True
        End If
        m_Prms(4).Visible = False

    End Sub

#End Region


#Region " IExternGUIControl Implementation "
    Public Overloads Overrides Function Close() As Boolean
        Dim prm As CParameter
        ' Handlers are detached before Dispose so a parameter control can no longer call
        ' ValueChangedByUser on this disposed control.
        For Each prm In m_Prms
            RemoveHandler prm.ValueChanged, AddressOf ValueChangedByUser
        Next

        Me.m_ICommunication = Nothing
        Dispose(True)

        Return MyBase.Close
    End Function

    Public Overloads Overrides Sub SetLanguage(ByVal a_lng As String)

        Try
            MyBase.SetLanguage(a_lng)

            Dim prm As CParameter
            For Each prm In m_Prms
                If prm Is Nothing Then Continue For
                prm.SetLanguage(Me.FunctionArguments, a_lng)
            Next

            With Translator

                Me.lblHeader.Text = "  " + .GetEntry("Ctrl_ThresholdSettings")
                Me.btnUpdate.Text = .GetEntry("btn_ThresholdUpdate")

            End With
        Catch ex As Exception
            'Do nothing in case of error here
        End Try
    End Sub

#End Region

#Region " Methods "
    ''' <summary>
    ''' Stacks the new control under the header by its local index and routes its ValueChanged to
    ''' ValueChangedByUser; on an exception the slot is left as it was.
    ''' </summary>
    Private Sub AddParameter(ByVal a_LocIdx As Integer, ByVal a_argIdx As Integer, ByVal a_PrmType As LibTypesPublic.eParameterType)
        Try
            m_Prms(a_LocIdx) = New CParameter(a_PrmType, a_argIdx, Me.FunctionArguments, Me.AppEnvironment, Me.Translator, "")
            Me.Controls.Add(m_Prms(a_LocIdx))

            With m_Prms(a_LocIdx)
                .Left = 0
                .Top = TOP_FOR_FIRST_PARAMETER + (.Height * a_LocIdx)
                .Width = Me.Width
                AddHandler .ValueChanged, AddressOf ValueChangedByUser
            End With
        Catch ex As Exception
            'Do nothing in case of error here
        End Try
    End Sub

    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
        Try
            Me.m_SrcRaiseUpdate = Sender
            Dim tmpArg As IKS.DTM.PrivateFunctions.IFunctionArgument
            tmpArg = Me.FunctionArguments(Sender.ArgIndex)
            tmpArg.Value = Val
            UpdateDB(True)
        Catch ex As Exception
            'Do nothing in case of error here
        End Try

    End Sub

    ''' <summary>
    ''' With True: clear the flag, raise the event, pump messages until
    ''' UpdateDataFromExternalControl sets the flag, then raise again so the next call takes the
    ''' push-and-redraw branch. With False: raise once and redraw at once. The loop ends only when
    ''' that method sets the flag.
    ''' </summary>
    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean)
        ' notify Jasal to update args
        ' it will call SetArgsValue
        Me.m_DataFromExternalControlUpdated = False
        Me.RaiseUpdateDataEvent()
        ' if not we shall be blocked 
        ' so we wait to be notified 
        If a_WithUploadFromDB = True Then
            Do Until Me.m_DataFromExternalControlUpdated = True
                ' DoEvents lets the host's callback run on this UI thread while waiting, Sleep(1)
                ' stops the loop spinning, and the barrier makes each check read the flag afresh.
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(1)
                System.Threading.Thread.MemoryBarrier()
            Loop
            Me.RaiseUpdateDataEvent()
        Else
            UpdateGUI()
        End If
    End Sub

    Private Sub UpdateGUI()
        Dim prm As CParameter
        For Each prm In m_Prms
            prm.UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, True)
        Next

    End Sub

    ''' <summary>
    ''' The first call after the flag is cleared pulls the host's data and sets the flag; later
    ''' calls push the arguments back and refresh every parameter control.
    ''' </summary>
    Public Overloads Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        If Me.m_DataFromExternalControlUpdated = False Then
            MyBase.UpdateDataFromExternalControl(a_args, a_env)
            Me.m_DataFromExternalControlUpdated = True
        Else
            MyBase.UpdateDataToExternalControl(a_args, a_env)
            Me.UpdateGUI()
        End If
    End Sub

    ''' <summary>
    ''' Reassigning the WithEvents field moves the ReadAsyncEvent handler to the current
    ''' communication object, or detaches it when there is none.
    ''' </summary>
    Public Overloads Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)

        If Me.AppEnvironment.Communication Is Nothing Then
            m_ICommunication = Nothing
        Else
            m_ICommunication = Me.AppEnvironment.Communication
        End If

        Me.UpdateGUI()

    End Sub

    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        ' Upper bound 3 gives four items, arguments 0 to 3; argument 4 is not read.
        Dim ArrayofCommItems(3) As String

        ArrayofCommItems(0) = Me.FunctionArguments(0).CommunicationItem
        ArrayofCommItems(1) = Me.FunctionArguments(1).CommunicationItem
        ArrayofCommItems(2) = Me.FunctionArguments(2).CommunicationItem
        ArrayofCommItems(3) = Me.FunctionArguments(3).CommunicationItem


        ' m_ICommunication stays Nothing until UpdateDataToExternalControl has seen a
        ' communication object, so before that the button does nothing.
        If m_ICommunication Is Nothing Then Exit Sub

        Me.AppEnvironment.Communication.readAsyncGroup(ArrayofCommItems)


    End Sub

    Private Sub m_ICommunication_ReadAsynEvent(ByVal a_args As IKS.DTM.PrivateFunctions.IReadItemEventArgs) Handles m_ICommunication.ReadAsyncEvent

        ' Runs for every read event, whatever item it reports, and redraws without waiting for the
        ' host.
        Me.UpdateDB(False)

    End Sub
#End Region
End Class
