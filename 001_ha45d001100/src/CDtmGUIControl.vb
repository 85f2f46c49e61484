Imports System
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports IKS.DTM.FDT.Runtime
Imports DtmMainLib.GUI

<ComVisible(True), _
CLSCompliant(False), _
ProgId("ha45d001_1_00.CDtmGUIControl"), _
ComClass(CDtmGUIControl.ClassId, CDtmGUIControl.InterfaceId, CDtmGUIControl.EventsId)> _
Public Class CDtmGUIControl
    Inherits CJaldetoActiveXInterface
    '   NICHT VERÄNDERN (BIS_HIER)

    Public Const ClassId As String = "165DCD38-5CE4-407F-9951-62014052A37B"
    Public Const InterfaceId As String = "0AFDCFF8-24AE-406A-8C10-A1D57F2475AB"
    Public Const EventsId As String = "775E3AEC-D15C-4CDE-AC76-E14AA6BA0183"
    ''' <summary>
    ''' Must match the ProgId attribute on this class.
    ''' </summary>
    Public Const ProgIdId As String = "ha45d001_1_00.CDtmGUIControl"

    Public Sub New()
        '   This call is required by the Windows Form Designer.
        InitializeComponent()
        '   Add any initialization after the InitializeComponent() call.

    End Sub

    Public ReadOnly Property AssemblyName() As String
        Get
            Dim executingAssembly As [Assembly] = [Assembly].GetExecutingAssembly
            Return executingAssembly.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Runs when the assembly is registered for COM, and registers this control with the frame for
    ''' the HART protocol.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub RegisterFunction(ByVal t As Type)
        'Pass FieldComm Protocol ID or your own protocol Id
        CRTRegisterServices.Register(t, _
            CRTRegisterServices.RTCommProtocolId.HART)
    End Sub

    ''' <summary>
    ''' Counterpart to RegisterFunction, run when the COM registration is removed.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal t As Type)
        CRTRegisterServices.Unregister(t)
    End Sub

End Class
