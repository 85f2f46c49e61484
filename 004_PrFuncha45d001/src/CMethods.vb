''' <summary>
''' Maps each exposed function name to the GUI control that implements it. Every shared function
''' passes the argument array and application environment unchanged to a constructor and returns the
''' new instance as an IExternGUIControl. No state is kept between calls, so two calls to the same
''' function give two independent controls.
''' </summary>
<System.CLSCompliant(False)> _
Public Class CMethods
    Public Shared Function InstallationSetup(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        ' Assigning to the function name sets the return value in Visual Basic; every function in
        ' this class uses that pattern.
        InstallationSetup = New CMethodInstallationSetup(a_args, a_env)
    End Function

    Public Shared Function MethodPasswords(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        ' Here the class built does not follow the function name, as also for
        ' CurrentOutputSimulation and EmptySpectrumUpDownload, so read the mapping here rather
        ' than inferring it from names.
        MethodPasswords = New CPassWord(a_args, a_env)
    End Function

    Public Shared Function CompleteSetup(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        CompleteSetup = New CCompleteSetup(a_args, a_env)
    End Function

    Public Shared Function CurrentOutputSetup(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        CurrentOutputSetup = New CMethodCurrentOutputSetup(a_args, a_env)
    End Function

    Public Shared Function CurrentOutputSimulation(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        CurrentOutputSimulation = New CCurrentSimulation(a_args, a_env)
    End Function

    Public Shared Function EmptySpectrumSetup_2(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        EmptySpectrumSetup_2 = New CMethodEmptySpectrumSetup_2(a_args, a_env)
    End Function

    Public Shared Function EmptySpectrumUpDownload(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        EmptySpectrumUpDownload = New CUpDownEmptySpectrum(a_args, a_env)
    End Function

    Public Shared Function ExportImport_3(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        ExportImport_3 = New CExportImport_3(a_args, a_env)
    End Function

    Public Shared Function ConversionSetup(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        ConversionSetup = New CMethodConversionSetup(a_args, a_env)
    End Function

End Class
