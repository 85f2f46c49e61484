' Holds two controls that show a setup summary. CSetupInfo wraps a borderless text box and a
' four-column list view of row number, parameter, value and unit. CSummaryInfo takes the first
' function argument: its Name picks the header and its Value is unpacked by
' CExtraction.ValueListToArray into rows. InitListView must run before AddParameter, because it
' clears all columns and items.
Option Strict Off
Option Explicit On

Imports System.Collections
Imports System.Windows.Forms
Imports JALDETO.GUI

Partial Friend Class CSetupInfo
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        TextBox1.BackColor = CStyleGuideColors.COLOR_BACK_APP_AREA
    End Sub

#Region " Properties "

    ''' <summary>
    ''' Setting True hides the list view and False shows it; the getter returns the inverse of the
    ''' list's visibility.
    ''' </summary>
    Public Property TextOnly() As Boolean
        Get
            Return Not Me.ListView1.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.ListView1.Visible = Not Value
        End Set
    End Property

#End Region

    Public Sub SetText(ByVal a_Text As String)
        TextBox1.Text = a_Text
    End Sub

    ''' <summary>
    ''' a_TabName needs at least three entries for the parameter, value and unit headers; any rows
    ''' added earlier are lost by Clear.
    ''' </summary>
    Public Sub InitListView(ByVal a_TabName() As String)
        ListView1.Clear()
        ListView1.View = View.Details
        ListView1.Columns.Add("No.", 40, HorizontalAlignment.Center)
        ListView1.Columns.Add(a_TabName(0), 200, HorizontalAlignment.Left)
        ListView1.Columns.Add(a_TabName(1), 180, HorizontalAlignment.Left)
        ListView1.Columns.Add(a_TabName(2), 80, HorizontalAlignment.Left)
        ListView1.Width = 500
        ListView1.LabelEdit = False
        ListView1.GridLines = True
    End Sub

    Public Sub AddParameter(ByVal a_Name As String, ByVal a_Value As String, ByVal a_Unit As String)
        Dim idx As Integer
        ' The count taken before Add is the new row's index, so with two rows present the new item
        ' shows "3" at index 2. Its three sub-items then fill the name, value and unit columns.
        idx = ListView1.Items.Count
        ListView1.Items.Add(CStr(idx + 1))
        ListView1.Items.Item(idx).SubItems.Add(a_Name)
        ListView1.Items.Item(idx).SubItems.Add(a_Value)
        ListView1.Items.Item(idx).SubItems.Add(a_Unit)
    End Sub

End Class

Partial Friend Class CSummaryInfo
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUI

    Private m_MenuName As String

#Region " Constructor "

    Public Sub New(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                    ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)

        MyBase.New(a_args, a_env)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Translator.AddDictionaryFile("PrFunc_ha45d001")

        ' The argument's Name selects the header text in InitSummaryInfo.
        m_MenuName = a_args(0).Name
        ' The dictionary is added first so SetLanguage and the header and column lookups resolve
        ' this module's entries.
        MyBase.SetLanguage(a_env.Language)
        InitSummaryInfo(a_args)

    End Sub

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Structures "

    Private Structure T_PrmInfo
        Public PrmName As String
        Public PrmValue As String
        Public PrmUnit As String
    End Structure

#End Region

#Region " Methods "

    ''' <summary>
    ''' The control is disposed before the base Close runs, and the base result is returned.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        Me.Dispose(True)
        Return MyBase.Close()
    End Function

    Private Sub InitSummaryInfo(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument)
        Try
            With Translator
                ' Any menu name other than "InstallationSetupSummary" gets the output-setup
                ' header.
                If m_MenuName = "InstallationSetupSummary" Then
                    Me.lblHeader.Text = "  " & .GetEntry("InstallationSetupSummary")
                Else
                    Me.lblHeader.Text = "  " & .GetEntry("OutputSetupSummary")
                End If

                Dim l_TabName() As String = {.GetEntry("txt_Parameter"), .GetEntry("txt_Value"), .GetEntry("txt_Unit")}
                Me.ctlSetupInfo.InitListView(l_TabName)
            End With

            ' An empty value leaves the header and column titles in place with no rows.
            If a_args(0).Value = "" Then Exit Sub

            Dim l_Summary As ArrayList
            l_Summary = CExtraction.ValueListToArray(a_args(0).Value)

            Dim l_Idx As Integer
            For l_Idx = 0 To l_Summary.Count - 1
                Dim l_data() As String
                ' A non-array element makes CType throw; the empty Catch then ends the loop,
                ' keeping rows already added.
                l_data = CType(l_Summary(l_Idx), String())
                ' Entries without exactly three parts are skipped, so row numbers stay
                ' consecutive.
                If l_data.Length = 3 Then
                    Me.ctlSetupInfo.AddParameter(l_data(0), l_data(1), l_data(2))
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
