Imports System.IO
Imports System.Windows.Forms
Imports IKS.DTM.FDT.Runtime
Imports MIDETRA.DTM.GUI.Controls

Namespace Global.DtmMainLib.DtmMain

    ''' <summary>
    ''' The DTM object of a HART device: installation path, runtime context, and the window it
    ''' drives (identification and function tree).
    ''' </summary>
    Public Class CDtmMainPrototypeHART
        Inherits CRTInterfaceWrapper

#Region "Members"

        Private m_InstallPath As String
        Private m_IsLocked As Boolean
        Private m_GUI As CDtmActiveXInterface

#End Region

#Region "Constructor"

        Public Sub New(ByVal a_InstallPath As String, ByVal a_IsLocked As Boolean)
            m_InstallPath = a_InstallPath
            If Not m_InstallPath.EndsWith(Path.DirectorySeparatorChar) Then m_InstallPath &= Path.DirectorySeparatorChar
            m_IsLocked = a_IsLocked
        End Sub

#End Region

#Region "Properties"

        ''' <summary>The installation path, with a trailing separator.</summary>
        Public ReadOnly Property InstallPath() As String
            Get
                Return m_InstallPath
            End Get
        End Property

#End Region

#Region "Frame functions"

        Public Overridable Sub AboutDialog()
        End Sub

        ''' <summary>Joins the DTM's window to the DTM: fills its identification and function tree.</summary>
        Public Overridable Sub AttachGUI(ByVal a_GUI As CDtmActiveXInterface)
            m_GUI = a_GUI
            Dim tree As TreeView = a_GUI.NavigationArea.TreeView
            tree.Nodes.Clear()
            tree.Nodes.Add(New TreeNode(GetType(CDtmMainPrototypeHART).Name))
        End Sub

#End Region

    End Class

End Namespace
