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
        Private WithEvents m_MenuOnline As New ToolStripMenuItem("Connect")
        Private WithEvents m_MenuOffline As New ToolStripMenuItem("Disconnect")
        Private WithEvents m_MenuRead As New ToolStripMenuItem("Read from device")
        Private WithEvents m_MenuWrite As New ToolStripMenuItem("Write to device")

#End Region

#Region "Start"

        <STAThread()> _
        Public Shared Sub Main(ByVal a_Args() As String)
            Application.EnableVisualStyles()
            ' an unhandled exception of the window is shown and the window goes on, as .NET's own dialog lets it (Mono would end the program)
            AddHandler Application.ThreadException, Sub(s, e) MessageBox.Show(e.Exception.Message, "Frame", MessageBoxButtons.OK, MessageBoxIcon.Error)
            RegisterAssembly(GetType(ha45d001_1_00.CDtmMain).Assembly, True)
            Application.Run(New CFrame(New HartDevice.CHartDevice()))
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
            ' Arial for the DTM's window, before its tree is built
            SubstituteFont(Me, New ControlEventArgs(m_DtmGUI))
            m_Dtm.RTContext = New CRTContext(m_Channel)
            m_Dtm.AttachGUI(m_DtmGUI)
            ' wide enough that the widest page (the conversion setup's tank shape, 897 px) shows beside the splitter and the tree expanded whole;
            ' high enough that the tree expanded whole (39 nodes of 17 px) shows without scrolling, and with it the tallest page (579 px)
            ClientSize = New Size(1200, 830)
            m_DtmGUI.Dock = DockStyle.Fill
            Controls.Add(m_DtmGUI)
            Dim menu As New MenuStrip()
            Dim deviceMenu As New ToolStripMenuItem("Device")
            deviceMenu.DropDownItems.AddRange(New ToolStripItem() {m_MenuOnline, m_MenuOffline, m_MenuRead, m_MenuWrite})
            menu.Items.Add(deviceMenu)
            menu.Items.Add(m_MenuAbout)
            Controls.Add(menu)
            MainMenuStrip = menu
        End Sub

        ''' <summary>
        ''' Arial in place of Microsoft Sans Serif (also the name of Mono's default font), which Mono lacks: the
        ''' font it takes instead (DejaVu Sans) has a taller line than its Font.Height, so Mono draws no text on the
        ''' panels' 13 px labels and 21 px buttons. Follows every control added to the DTM's window.
        ''' </summary>
        Private Sub SubstituteFont(ByVal sender As Object, ByVal e As ControlEventArgs)
            If e.Control.Font.OriginalFontName = "Microsoft Sans Serif" Then e.Control.Font = New Font("Arial", e.Control.Font.Size, e.Control.Font.Style)
            AddHandler e.Control.ControlAdded, AddressOf SubstituteFont
            For Each child As Control In e.Control.Controls
                SubstituteFont(e.Control, New ControlEventArgs(child))
            Next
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

        ''' <summary>Connects the DTM to the device's channel (online) or to none (offline).</summary>
        Public Sub SetOnline(ByVal a_Online As Boolean)
            m_Dtm.RTContext = New CRTContext(If(a_Online, m_Channel, Nothing))
        End Sub

        Private Sub m_MenuOnline_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_MenuOnline.Click
            SetOnline(True)
        End Sub

        Private Sub m_MenuOffline_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_MenuOffline.Click
            SetOnline(False)
        End Sub

        Private Sub m_MenuRead_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_MenuRead.Click
            m_Dtm.ReadFromDevice()
        End Sub

        Private Sub m_MenuWrite_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_MenuWrite.Click
            m_Dtm.WriteToDevice()
        End Sub

        Private Sub m_MenuAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_MenuAbout.Click
            m_Dtm.AboutDialog()
        End Sub

#End Region

    End Class

End Namespace
