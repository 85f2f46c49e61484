' Stand-in for the FDT frame application (the program's start). It does the frame's part and no
' more: registers the DTM as regasm would, creates the DTM object and its window from the
' registration catalogue, hands the DTM the HART channel in its runtime context (or none, offline),
' joins the window to the DTM, shows it, and offers the DTM's About.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports IKS.DTM.FDT.Runtime
Imports DtmMainLib.DtmMain
Imports MIDETRA.DTM.GUI.Controls

Namespace Global.Frame

    Public Class CFrame
        Inherits Form

#Region "Members"

        Private m_Dtm As CDtmMainPrototypeHART
        Private m_DtmGUI As CDtmActiveXInterface
        Private m_Channel As IHartChannel
        Private WithEvents m_MenuAbout As New ToolStripMenuItem("About")

#End Region

#Region "Start"

        <STAThread()> _
        Public Shared Sub Main(ByVal a_Args() As String)
            Application.EnableVisualStyles()
            RegisterAssembly(GetType(ha45d001_1_00.CDtmMain).Assembly, True)
            Application.Run(New CFrame(Nothing))
        End Sub

        ''' <summary>Registers the DTM assembly's classes as regasm would: through their ComRegisterFunction.</summary>
        Public Shared Sub RegisterAssembly(ByVal a_Assembly As [Assembly], ByVal a_Register As Boolean)
            Dim attribute As Type = If(a_Register, GetType(ComRegisterFunctionAttribute), GetType(ComUnregisterFunctionAttribute))
            For Each t As Type In a_Assembly.GetExportedTypes()
                For Each m As MethodInfo In t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
                    If m.IsDefined(attribute, False) Then m.Invoke(Nothing, New Object() {t})
                Next
            Next
        End Sub

        ''' <summary>Creates the HART DTM registered in the catalogue and its window, and shows them.</summary>
        Public Sub New(ByVal a_Channel As IHartChannel)
            m_Channel = a_Channel
            For Each t As Type In CRTRegisterServices.GetRegisteredTypes(CRTRegisterServices.RTCommProtocolId.HART)
                For Each dtmType As Type In t.Assembly.GetExportedTypes()
                    If GetType(CDtmMainPrototypeHART).IsAssignableFrom(dtmType) Then
                        m_Dtm = CType(Activator.CreateInstance(dtmType), CDtmMainPrototypeHART)
                        m_DtmGUI = CType(Activator.CreateInstance(t), CDtmActiveXInterface)
                    End If
                Next
            Next
            If m_Dtm Is Nothing Then Throw New InvalidOperationException("No HART DTM is registered.")

            Text = "FDT frame"
            m_Dtm.RTContext = New CRTContext(m_Channel)
            m_Dtm.AttachGUI(m_DtmGUI)
            ClientSize = New Size(m_DtmGUI.Width, m_DtmGUI.Height + 24)
            m_DtmGUI.Dock = DockStyle.Fill
            Controls.Add(m_DtmGUI)
            Dim menu As New MenuStrip()
            menu.Items.Add(m_MenuAbout)
            Controls.Add(menu)
            MainMenuStrip = menu
        End Sub

#End Region

#Region "Properties"

        Public ReadOnly Property Dtm() As CDtmMainPrototypeHART
            Get
                Return m_Dtm
            End Get
        End Property

        Public ReadOnly Property DtmGUI() As CDtmActiveXInterface
            Get
                Return m_DtmGUI
            End Get
        End Property

#End Region

#Region "Menu"

        Private Sub m_MenuAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_MenuAbout.Click
            m_Dtm.AboutDialog()
        End Sub

#End Region

    End Class

End Namespace
