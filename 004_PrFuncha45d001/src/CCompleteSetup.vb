Imports JALDETO.GUI
Imports MIDETRA.DTM.PrivateFunctions

''' <summary>
''' The complete setup: the installation setup and then the current output setup, each started in
''' setup mode so that it reports its end in its argument 0, and at the end the summaries of both.
''' </summary>
Friend Class CCompleteSetup
    Inherits CJaldetoAuxPrivateGUI

#Region " Members "
    ' first argument and argument count of each step's wizard
    Private Const INSTALLATION_FIRST As Integer = 0
    Private Const INSTALLATION_COUNT As Integer = 16
    Private Const OUTPUT_FIRST As Integer = 16
    Private Const OUTPUT_COUNT As Integer = 32

    Private Const STEP_INSTALLATION As Integer = 0
    Private Const STEP_OUTPUT As Integer = 1
    Private Const STEP_SUMMARY As Integer = 2

    Private m_Step As Integer
    Private m_StepArgs() As IFunctionArgument
    Private m_Method As CJaldetoAuxPrivateGUI
#End Region

#Region " Constructor "
    ''' <param name="a_args">
    ''' 0-15 the arguments of the installation setup (CMethodInstallationSetup), 16-47 those of
    ''' the current output setup (CMethodCurrentOutputSetup). Argument 0 and 16 carry the setup
    ''' mode into each wizard and its result (CLibTypes.eMethodUpdateInfo) back.
    ''' </param>
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)
        Me.BackColor = Color.White
        Me.Size = New Size(672, 384)
        StartStep(STEP_INSTALLATION)
    End Sub
#End Region

#Region " Steps "
    Private Function StepArgs(ByVal a_First As Integer, ByVal a_Count As Integer) As IFunctionArgument()
        Dim args(a_Count - 1) As IFunctionArgument
        For i As Integer = 0 To a_Count - 1
            args(i) = FunctionArguments(a_First + i)
        Next
        Return args
    End Function

    Private Sub StartStep(ByVal a_Step As Integer)
        m_Step = a_Step
        Select Case a_Step
            Case STEP_INSTALLATION
                m_StepArgs = StepArgs(INSTALLATION_FIRST, INSTALLATION_COUNT)
                m_StepArgs(0).IntValue = 1
                m_Method = New CMethodInstallationSetup(m_StepArgs, AppEnvironment)
            Case STEP_OUTPUT
                m_StepArgs = StepArgs(OUTPUT_FIRST, OUTPUT_COUNT)
                m_StepArgs(0).IntValue = 1
                m_Method = New CMethodCurrentOutputSetup(m_StepArgs, AppEnvironment)
            Case Else
                m_Method = Nothing
                ' the summaries of both wizards, one below the other
                For Each summary As Integer In New Integer() {OUTPUT_FIRST + 29, INSTALLATION_FIRST + 15}
                    Dim info As New CSummaryInfo(New IFunctionArgument() {FunctionArguments(summary)}, AppEnvironment)
                    info.Dock = DockStyle.Top
                    Me.Controls.Add(info)
                Next
                Me.AutoScroll = True
                Exit Sub
        End Select
        m_Method.Dock = DockStyle.Fill
        Me.Controls.Add(m_Method)
        AddHandler m_Method.updateDataEvent, AddressOf MethodUpdateData
    End Sub

    ''' <summary>
    ''' A wizard's data changed: take it over as a host does, hand it on, and go to the next step
    ''' once the wizard reports its finish, or to the end once it reports its cancel.
    ''' </summary>
    Private Sub MethodUpdateData(ByVal sender As Object, ByVal e As EventArgs)
        m_Method.UpdateDataFromExternalControl(m_StepArgs, AppEnvironment)
        RaiseUpdateDataEvent()
        If m_StepArgs(0).IntValue <> CLibTypes.eMethodUpdateInfo.StandardUpdate Then
            ' the wizard goes on after this returns, so it is closed afterwards
            Me.BeginInvoke(New MethodInvoker(AddressOf NextStep))
        End If
    End Sub

    Private Sub NextStep()
        RemoveHandler m_Method.updateDataEvent, AddressOf MethodUpdateData
        Me.Controls.Remove(m_Method)
        m_Method.Close()
        StartStep(If(m_StepArgs(0).IntValue = CLibTypes.eMethodUpdateInfo.TerminateCancel, STEP_SUMMARY, m_Step + 1))
    End Sub
#End Region

#Region " Overrides "
    ''' <summary>Closing is up to the running wizard, which refuses it in the middle of its steps.</summary>
    Public Overrides Function Close() As Boolean
        If m_Method IsNot Nothing AndAlso Not m_Method.Close() Then Return False
        Return MyBase.Close()
    End Function

    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)
        If m_Method Is Nothing Then Exit Sub
        If m_Step = STEP_INSTALLATION Then
            m_StepArgs = StepArgs(INSTALLATION_FIRST, INSTALLATION_COUNT)
        Else
            m_StepArgs = StepArgs(OUTPUT_FIRST, OUTPUT_COUNT)
        End If
        m_Method.UpdateDataToExternalControl(m_StepArgs, a_env)
    End Sub
#End Region

End Class
