Imports MIDETRA.DTM.PrivateFunctions

Namespace Global.JALDETO.GUI

    ''' <summary>
    ''' Panel base with device communication. ReadFromDevice/WriteToDevice send the arguments'
    ''' communication items; when every item has answered CommTransactionsFinished is raised, when
    ''' one fails CommTransactionsFinishedWithError. Answers to items it did not send are ignored.
    ''' </summary>
    Public Class CJaldetoAuxPrivateGUIComm
        Inherits CJaldetoAuxPrivateGUI

#Region "Members"

        ''' <summary>The DTM's communication (AppEnvironment.Communication); Nothing offline.</summary>
        Protected WithEvents ICommunication As MIDETRA.DTM.PrivateFunctions.ICommunication

        ''' <summary>Items sent by the latest ReadFromDevice/WriteToDevice and not answered yet.</summary>
        Private m_Pending As New List(Of KeyValuePair(Of String, IFunctionArgument))
        Private m_Request As Integer
        Private m_ShowErrorDlg As Boolean = True

        Public Event CommTransactionsFinished()
        ''' <summary>a_args is the failed item's answer, Nothing when there was no communication.</summary>
        Public Event CommTransactionsFinishedWithError(ByVal a_args As ICommunicationItemEventArgs)

#End Region

#Region "Constructors"

        Public Sub New()
        End Sub

        Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            MyBase.New(a_args, a_env)
            If a_env IsNot Nothing Then ICommunication = a_env.Communication
        End Sub

#End Region

#Region "Public functions"

        ''' <summary>True (the default): a failed transaction is also shown in a message box.</summary>
        Public Property ShowErrorDlg() As Boolean
            Get
                Return m_ShowErrorDlg
            End Get
            Set(ByVal value As Boolean)
                m_ShowErrorDlg = value
            End Set
        End Property

        Public Overrides Function Close() As Boolean
            m_Pending.Clear()
            ICommunication = Nothing
            Return MyBase.Close()
        End Function

        ''' <summary>Takes the new environment's communication too.</summary>
        Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            If a_env IsNot Nothing AndAlso a_env.Communication IsNot ICommunication Then
                ICommunication = a_env.Communication
                ' what was sent over the old communication will not answer
                If m_Pending.Count > 0 Then Send(Nothing, False, False)
            End If
            MyBase.UpdateDataToExternalControl(a_args, a_env)
        End Sub

#End Region

#Region "Device access"

        Protected Sub ReadFromDevice(ByVal a_arg As IFunctionArgument)
            Send(New IFunctionArgument() {a_arg}, False, True)
        End Sub

        ''' <summary>Reads the arguments' items in one request; each answer's value is stored in its argument.</summary>
        Protected Sub ReadFromDevice(ByVal a_args() As IFunctionArgument)
            Send(a_args, False, True)
        End Sub

        Protected Sub WriteToDevice(ByVal a_arg As IFunctionArgument)
            Send(New IFunctionArgument() {a_arg}, True, True)
        End Sub

        ''' <summary>Writes the arguments' values to their items; arguments without an item are skipped.</summary>
        Protected Sub WriteToDevice(ByVal a_args() As IFunctionArgument)
            Send(a_args, True, True)
        End Sub

        Protected Overridable Sub ICommunication_ReadAsyncEvent(ByVal a_args As IReadItemEventArgs) Handles ICommunication.ReadAsyncEvent
            Answered(a_args, True)
        End Sub

        Protected Overridable Sub ICommunication_WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Handles ICommunication.WriteAsyncEvent
            Answered(a_args, False)
        End Sub

        Protected Overridable Sub ICommunication_ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Handles ICommunication.ErrorAsyncEvent
            Answered(a_args, False)
        End Sub

#End Region

#Region "Private functions"

        ''' <summary>Sends the items of a_args (a_Send False: sends nothing and fails at once); the result event follows later.</summary>
        Private Sub Send(ByVal a_args() As IFunctionArgument, ByVal a_Write As Boolean, ByVal a_Send As Boolean)
            m_Request += 1
            m_Pending.Clear()
            Dim items As New List(Of String)
            Dim values As New List(Of String)
            If a_args IsNot Nothing Then
                For Each arg As IFunctionArgument In a_args
                    If arg IsNot Nothing AndAlso Not String.IsNullOrEmpty(arg.CommunicationItem) Then
                        m_Pending.Add(New KeyValuePair(Of String, IFunctionArgument)(arg.CommunicationItem, arg))
                        items.Add(arg.CommunicationItem)
                        values.Add(arg.Value)
                    End If
                Next
            End If
            Dim ok As Boolean = a_Send AndAlso items.Count = 0
            If a_Send AndAlso items.Count > 0 AndAlso ICommunication IsNot Nothing Then
                Try
                    If a_Write Then
                        ICommunication.writeAsyncGroup(items.ToArray(), values.ToArray())
                    Else
                        ICommunication.readAsyncGroup(items.ToArray())
                    End If
                    Return
                Catch ex As Exception
                End Try
            End If
            ' nothing to send, or no communication: the result is raised once the caller has returned
            m_Pending.Clear()
            Dim request As Integer = m_Request
            Dim raise As MethodInvoker = Sub()
                                             If request = m_Request Then Finish(Nothing, ok)
                                         End Sub
            If IsHandleCreated AndAlso Not IsDisposed Then BeginInvoke(raise) Else raise()
        End Sub

        Private Sub Answered(ByVal a_args As ICommunicationItemEventArgs, ByVal a_Read As Boolean)
            If a_args Is Nothing Then Return
            Dim i As Integer = m_Pending.FindIndex(Function(p) p.Key = a_args.Item)
            If i < 0 Then Return
            If a_args.ResponseCodeClass <> TResponseCodeClass.tiSuccess AndAlso a_args.ResponseCodeClass <> TResponseCodeClass.tiWarning Then
                m_Pending.Clear()
                Finish(a_args, False)
                Return
            End If
            If a_Read Then m_Pending(i).Value.Value = DirectCast(a_args, IReadItemEventArgs).Value
            m_Pending.RemoveAt(i)
            If m_Pending.Count = 0 Then Finish(Nothing, True)
        End Sub

        Private Sub Finish(ByVal a_args As ICommunicationItemEventArgs, ByVal a_Ok As Boolean)
            If a_Ok Then
                RaiseEvent CommTransactionsFinished()
                Return
            End If
            ' a write the DTM refused: its check has told why
            If m_ShowErrorDlg AndAlso AppEnvironment IsNot Nothing AndAlso (a_args Is Nothing OrElse a_args.ResponseCode.Length > 1 OrElse a_args.ResponseCode(0) <> CItemEventArgs.RC_REFUSED) Then
                Translator.AddDictionaryFile("HART_Comm_DB")
                Dim text As String = If(a_args Is Nothing, Translator.GetEntry("RESP_NoConnection"), a_args.Item & ": " & a_args.ResponseCodeText)
                AppEnvironment.ShowMessage(text, Translator.GetEntry("RESP_CommError"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If
            RaiseEvent CommTransactionsFinishedWithError(a_args)
        End Sub

#End Region

    End Class

End Namespace
