' Exposes static factory functions that each take the host's argument array and application
' environment and return a new external GUI control built from them. Every factory except
' SetServicePassword passes both values straight to a control constructor and lets constructor
' exceptions reach the caller. SetServicePassword catches them instead, shows an error message
' through the environment and returns Nothing. ShowPrmBitMapAndText is the only factory that
' chooses between two controls, based on how many arguments it receives.
Namespace Functions
<System.CLSCompliant(False)> _
Public Class CGUI
    '''<summary>loads the BitMap internal</summary>
    Public Shared Function ShowPrmBitMap(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        ' Constructs the bitmap control directly; ShowPrmBitMapAndText also routes single-argument
        ' calls here.
        Return New CShowPrmBitMap(a_args, a_env)
    End Function

    '''<summary>loads the BitMap internal</summary>
    Public Shared Function ShowPrmBitMapAndText(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        ' A Nothing argument array yields Nothing instead of a control.
        If (Not IsNothing(a_args)) Then
            ' Exactly one argument gets the bitmap-only control; any other count, including an
            ' empty array, goes to CShowPrmBitMapAndText.
            If (a_args.Length = 1) Then
                Return ShowPrmBitMap(a_args, a_env)
            Else
                Return New CShowPrmBitMapAndText(a_args, a_env)
            End If
        End If
        Return Nothing
    End Function

    '''<summary>displays the Conversion Table (Version 2.0)</summary>
    Public Shared Function EnterConversionTable_2(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        ' A new control instance is created on every call; nothing is kept between calls.
        Return New CConversionTable_2(a_args, a_env)
    End Function

    '''<summary>displays the Error records </summary>
    Public Shared Function ShowErrorRecords(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Return New CErrorRecords(a_args, a_env)
    End Function

    '''<summary>displays the Calibration Point </summary>
    Public Shared Function CalibrationPoint(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Return New CCalibrationPoint(a_args, a_env)
    End Function

    ''' <summary>
    ''' Arguments and environment go unchanged to the CThresholds constructor, with no error
    ''' handling.
    ''' </summary>
    Public Shared Function SetThreshold(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Return New CThresholds(a_args, a_env)
    End Function

    ''' <summary>
    ''' Any exception thrown while constructing CDiagnostic reaches the caller.
    ''' </summary>
    Public Shared Function DisplayDiagnostic(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Return New CDiagnostic(a_args, a_env)
    End Function

    ''' <summary>
    ''' Any exception thrown while constructing CDielectric reaches the caller.
    ''' </summary>
    Public Shared Function DisplayDielectric(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Return New CDielectric(a_args, a_env)
    End Function

    ''' <summary>
    ''' Any exception thrown while constructing CErrorHistory reaches the caller.
    ''' </summary>
    Public Shared Function DisplayErrorHistory(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Return New CErrorHistory(a_args, a_env)
    End Function

    ''' <summary>
    ''' Returns a CUpdateStatus control; exceptions from its constructor reach the caller.
    ''' </summary>
    Public Shared Function UpdateDeviceStatus(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Return New CUpdateStatus(a_args, a_env)
    End Function

    Public Shared Function SetServicePassword(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Try
            ' This is the only factory that guards construction, so a failing CServicePassword
            ' constructor never throws out of this call.
            Return New CServicePassword(a_args, a_env)
        Catch ex As Exception
            ' The message box is shown through a_env, and the caller then receives Nothing, so it
            ' must handle a missing control.
            a_env.ShowMessage("An exception occured during call of CServicePassword.", "Exception occured", MessageBoxButtons.OK, _
                                MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return Nothing
        End Try
    End Function

End Class
End Namespace
