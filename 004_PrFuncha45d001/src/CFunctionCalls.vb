Imports PrFunc_ha45d001.CDeviceTrendStructures
Imports MIDETRA.DTM.PrivateFunctions
<CLSCompliant(False)> Public Class CFunctionCalls
    ''' <summary>
    ''' Entry point that returns the trend container as the external GUI control.
    ''' </summary>
    Public Shared Function DeviceTrend(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As IExternGUIControl
        Dim l_exGUI As IExternGUIControl = New CTrendContainer(a_args, a_env)
        Return l_exGUI
    End Function
    ''' <summary>
    ''' Needs at least two arguments. It copies the second value into the first and always returns
    ''' True.
    ''' </summary>
    Public Shared Function SetResetSupressFrameMessages(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        'As all of our functioncalls will be called asynchron and we can not give them back any values, we will allways set the flags not to return anything.
        a_args(0).Value = a_args(1).Value
        Return (True)
    End Function
End Class
