Imports System
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports DtmMainLib.DtmMain

<ComVisible(True), _
ProgId("ha45d001_1_00.CDtmMain"), _
ComClass(CDtmMain.ClassId, CDtmMain.InterfaceId, CDtmMain.EventsId)> _
Public Class CDtmMain
    Inherits CDtmMainPrototypeHART
#Region "COM GUIDs"
    '   This is the only place in which the GUIDs for this particular class are to be found.
    '   If you need to refer to them in any other location, (e.g., the Setup Project's 
    '   ProductCode property), you must copy and paste the values from here. Do not create 
    '   your own GUIDs by running GUIDGEN or similar on your machine. They will be wrong for all
    '   other machines, and will result in your COM/ActiveX component being unusable. 
    '   Likewise, do not change them or we'll have the same problem.
    Public Const ClassId As String = "9C54CDAC-D44B-4D86-9F5F-E77B99A989F7"
    Public Const InterfaceId As String = "3B1D3901-A5F5-4668-AB82-BC32B4CA7A53"
    Public Const EventsId As String = "3EDBAB9C-A3D2-47E0-8D41-0E083615CA5D"
#End Region
    Public Const ProgIdId As String = "ha45d001_1_00.CDtmMain"

    Public Sub New()
        ' GetInstallationPath is Shared because instance members cannot be used while the base
        ' constructor call is being evaluated.
        MyBase.New(GetInstallationPath, False)
    End Sub

    ''  Returns the installation path (like "C:\Program Files\IKS_DTM\")
    Private Shared Function GetInstallationPath() As String
        Dim codeBaseUri As New Uri(MethodBase.GetCurrentMethod.DeclaringType.Assembly.CodeBase)
        Return System.IO.Path.GetDirectoryName(codeBaseUri.LocalPath)
    End Function

    Public Overrides Sub AboutDialog()
        Dim sMessage As String = "IKS DTM Version: "

        Dim runtimecontext As IKS.DTM.FDT.Runtime.CRTInterfaceWrapper = CType(Me, _
            IKS.DTM.FDT.Runtime.CRTInterfaceWrapper)
        ' Without a runtime context the dialog still opens, but it shows only the prefix and no
        ' version.
        If (Not runtimecontext.RTContext Is Nothing) Then
            Dim assemblyVersion As Version = Assembly.GetAssembly(Me.GetType).GetName.Version
            If (Not assemblyVersion Is Nothing) Then
                Dim theVersion As String = String.Format("{0}.{1}.{2}.{3}", _
                    assemblyVersion.Major, assemblyVersion.Minor, assemblyVersion.Build, assemblyVersion.Revision)
                sMessage &= theVersion
            Else
                sMessage &= "not yet accessible"
            End If
        End If

        MessageBox.Show(sMessage, "About IKS DTM")
    End Sub
End Class
