' Shows a device's active diagnosis entries as a tree, grouped by status group, with a detail
' panel for the selected entry. The function arguments are laid out as one leading flag followed
' by pairs, and each pair becomes one CDiagnosisStatusGroup. ReadDiagnostics hands one argument
' per pair to ReadFromDevice and disables the read button. The two CommTransactionsFinished
' handlers then either rebuild the tree and show the entry count, or clear the tree and show an
' error. They also re-enable the button. Selecting a tree node fills the detail panel at a level
' set by the type of the node's Tag.
Imports JALDETO.GUI
Imports HARTLib.BaseClass
Imports HARTLib.Common
Imports System.Windows.Forms
Imports JALDETO.Globals

Namespace Methods
''' <summary>
''' Keeps the flag in argument 0 at 1 while the form is open and resets it to 0 in Close.
''' </summary>
Public Class CDiagnosis
    Inherits CJaldetoAuxPrivateGUIComm

#Region "Private Types/Enumerations"

    ''' <summary>
    ''' How much of the detail panel SetControlVisibility shows: nothing, only the error category,
    ''' or the category plus text, description and measures.
    ''' </summary>
    Private Enum DisplayedValues
        none
        StatusGroup
        SingleStatus
    End Enum

#End Region

#Region "Private constants"
    'index for suppressing frame messages
    Private Const PARAM_SUPRESS_FRAME_MESSAGES As Integer = 0
    ''' <summary>
    ''' Group pairs start at index 1 because index 0 holds the suppress flag.
    ''' </summary>
    Private Const PARAMETER_OFFSET As Integer = 1

    ''' <summary>
    ''' Each status group uses two consecutive arguments, so group i uses indices 2i+1 and 2i+2.
    ''' </summary>
    Private Const NUM_OF_PARAMETER_GRP_ITEMS As Integer = 2

    Private Const NAME_READ_DIAGNOSIS_VALUES As String = "HARTLib.LBL_ReadDiagnosisValues"
    Private Const NAME_CURRENT_STATUS_DISPLAY As String = "HARTLib.LBL_CurrentStatusDisplay"
    Private Const NAME_STATUS_UPDATED As String = "HARTLib.LBL_StatusUpdated"
    Private Const NAME_ERROR_CATEGORY As String = "HARTLib.LBL_ErrorCategory"
    Private Const NAME_DETAILED_STATUS_INFORMATION As String = "HARTLib.LBL_DetailedStatusInformation"
    Private Const NAME_STATUS_DESCRIPTION As String = "HARTLib.LBL_StatusDescription"
    Private Const NAME_MEASURES_TO_SOLVE As String = "HARTLib.LBL_MeasuresToSolve"

    Private Const NAME_BUTTON_READ_FROM_DEVICE As String = "HARTLib.BTN_ReadFromDevice"

    Private Const NAME_ERROR_READING_DIAGNOSIS As String = "HARTLib.LBL_ErrorReadingDiagnosis"

    Private Const NAME_INFORMATION As String = "HARTLib.Information"
    Private Const NAME_WARNING As String = "HARTLib.Warning"
    Private Const NAME_ERROR As String = "HARTLib.Error"
#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so loops over its Length are safe when
    ''' SetLanguage runs from MyInitialize before any group is added.
    ''' </summary>
    Private m_StatusGroups() As CDiagnosisStatusGroup = New CDiagnosisStatusGroup() {}
#End Region

#Region "Constructor"

    Sub New(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, _
            ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.New(a_args, a_env)

        ' No error dialog is shown; read failures are reported in lbl_StatusUpdated by
        ' CommTransactionsFinishedWithError instead.
        ShowErrorDlg = False

        ' Raises the suppress flag for the whole lifetime of the form; Close lowers it again.
        a_args(PARAM_SUPRESS_FRAME_MESSAGES).IntValue = 1

        InitializeComponent()

        MyInitialize()
    End Sub

#End Region

#Region "private Methods"
    Private Sub MyInitialize()
        Translator.AddDictionaryFile("HARTLibDictionary")

        ' At this point m_StatusGroups is still empty, so the BuildTree call inside SetLanguage
        ' only clears the tree.
        SetLanguage(AppEnvironment.Language)

        ' Images are appended in the order information, warning, error, so their positions in the
        ' list follow that order.
        Me.TvwImageList.Images.Add(My.Resources.Information1)
        Me.TvwImageList.Images.Add(My.Resources.Warning1)
        Me.TvwImageList.Images.Add(My.Resources._Error1)

        ' Without a communication object the form stays disabled until
        ' UpdateDataToExternalControlFinished sees one.
        If AppEnvironment.Communication Is Nothing Then
            Me.Enabled = False
        Else
            Me.Enabled = True
        End If

        SetControlVisibility(DisplayedValues.none)

        ' The group count is (Length - 1) / 2, which skips the flag. For example, 5 arguments give
        ' (5 - 1) / 2 = 2, so i runs over 0 and 1.
        For i As Integer = 0 To CInt((FunctionArguments.Length - 1) / NUM_OF_PARAMETER_GRP_ITEMS) - 1
            ReDim Preserve Me.m_StatusGroups(Me.m_StatusGroups.Length)

            ' For i = 1 this passes the Value of argument 4 and the Name of argument 3, together
            ' with the data model file under the application path.
            Me.m_StatusGroups(Me.m_StatusGroups.Length - 1) = _
                New CDiagnosisStatusGroup _
                (AppEnvironment.AppPath & "XMLData\DTMDataModel.xml", _
                 FunctionArguments(i * NUM_OF_PARAMETER_GRP_ITEMS + PARAMETER_OFFSET + 1).Value, _
                 FunctionArguments(i * NUM_OF_PARAMETER_GRP_ITEMS + PARAMETER_OFFSET).Name, _
                 AppEnvironment)
        Next

        ' Starts a read immediately, so the tree fills as soon as the first transaction completes.
        ReadDiagnostics()
    End Sub

    'Read Diagnosis values
    Public Sub ReadDiagnostics()
        ' Collects only the first argument of each pair (index 2i+1), which is the one whose Value
        ' BuildTree later reads.
        Dim parameters() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument = {}

        'update labels
        Me.lbl_StatusUpdated.ForeColor = Color.Black
        Me.lbl_StatusUpdated.Text = _
            Translator.GetEntry(NAME_READ_DIAGNOSIS_VALUES)
        'create parameters array
        For i As Integer = 0 To Me.m_StatusGroups.Length - 1
            ReDim Preserve parameters(parameters.Length)
            parameters(parameters.Length - 1) = _
                Me.FunctionArguments(i * NUM_OF_PARAMETER_GRP_ITEMS + PARAMETER_OFFSET)
        Next

        ' The button stays disabled until one of the two completion handlers re-enables it, which
        ' prevents overlapping reads.
        Me.btn_ReadFromDevice.Enabled = False

        'read data from device
        ReadFromDevice(parameters)

    End Sub

    ''' <summary>
    ''' Clears the suppress flag and publishes that change through RaiseUpdateDataEvent before the
    ''' base close runs.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        Me.FunctionArguments(PARAM_SUPRESS_FRAME_MESSAGES).IntValue = 0
        Me.RaiseUpdateDataEvent()

        Return MyBase.Close()
    End Function

    ''' <summary>
    ''' Each case sets all eight detail controls, so the result does not depend on the previous
    ''' state.
    ''' </summary>
    Private Sub SetControlVisibility(ByVal a_Value As DisplayedValues)
        Select Case a_Value
            Case DisplayedValues.none
                Me.lbl_DetailedStatusInformation.Visible = False
                Me.pbx_ErrorCategoryIcon.Visible = False
                Me.lbl_ErrorCategory.Visible = False
                Me.lbl_ErrorCategoryDetails.Visible = False
                Me.lbl_StatusDescription.Visible = False
                Me.lbl_DetailedStatusDescription.Visible = False
                Me.lbl_MeasuresToSolve.Visible = False
                Me.lbl_DetailedMeasuresToSolve.Visible = False
            Case DisplayedValues.StatusGroup
                Me.lbl_DetailedStatusInformation.Visible = True
                Me.pbx_ErrorCategoryIcon.Visible = True
                Me.lbl_ErrorCategory.Visible = True
                Me.lbl_ErrorCategoryDetails.Visible = False
                Me.lbl_StatusDescription.Visible = False
                Me.lbl_DetailedStatusDescription.Visible = False
                Me.lbl_MeasuresToSolve.Visible = False
                Me.lbl_DetailedMeasuresToSolve.Visible = False
            Case DisplayedValues.SingleStatus
                Me.lbl_DetailedStatusInformation.Visible = True
                Me.pbx_ErrorCategoryIcon.Visible = True
                Me.lbl_ErrorCategory.Visible = True
                Me.lbl_ErrorCategoryDetails.Visible = True
                Me.lbl_StatusDescription.Visible = True
                Me.lbl_DetailedStatusDescription.Visible = True
                Me.lbl_MeasuresToSolve.Visible = True
                Me.lbl_DetailedMeasuresToSolve.Visible = True
        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree from scratch from the current argument values. Any previous
    ''' selection is lost.
    ''' </summary>
    Private Sub BuildTree()
        Dim node As TreeNode

        Me.tvw_ActiveDiagnosisValues.Nodes.Clear()

        For i As Integer = 0 To Me.m_StatusGroups.Length - 1
            ' Each group turns the Value read into argument 2i+1 into a node whose children are
            ' the active entries.
            node = Me.m_StatusGroups(i).GetDiagnosisTreeNode(FunctionArguments(i * NUM_OF_PARAMETER_GRP_ITEMS + PARAMETER_OFFSET).Value)

            'add node to treeview only id at least one item is visible
            If node.Nodes.Count > 0 Then
                Me.tvw_ActiveDiagnosisValues.Nodes.Add(node)
            End If
        Next
    End Sub

    'returns the total number of active entries
    Private Function GetNumOfActiveEntries() As Integer
        ' Counts only second-level nodes, the single entries, not the group nodes. For example,
        ' groups holding 3 and 1 entries give 4.
        Dim count As Integer = 0

        If Me.tvw_ActiveDiagnosisValues.Nodes.Count > 0 Then
            For i As Integer = 0 To Me.tvw_ActiveDiagnosisValues.Nodes.Count - 1
                count += Me.tvw_ActiveDiagnosisValues.Nodes(i).Nodes.Count
            Next
        End If

        Return count
    End Function

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Besides the fixed labels, each group is switched to the new language and the tree is
    ''' rebuilt, so node texts follow the language too.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_strLanguage As String)
        MyBase.SetLanguage(a_strLanguage)

        Me.lbl_CurrentStatusDisplay.Text = _
                Translator.GetEntry(NAME_CURRENT_STATUS_DISPLAY)
        Me.lbl_StatusUpdated.Text = _
                Translator.GetEntry(NAME_STATUS_UPDATED)
        Me.lbl_ErrorCategory.Text = _
                Translator.GetEntry(NAME_ERROR_CATEGORY)
        Me.lbl_DetailedStatusInformation.Text = _
                Translator.GetEntry(NAME_DETAILED_STATUS_INFORMATION)
        Me.lbl_StatusDescription.Text = _
                Translator.GetEntry(NAME_STATUS_DESCRIPTION)
        Me.lbl_MeasuresToSolve.Text = _
                Translator.GetEntry(NAME_MEASURES_TO_SOLVE)

        Me.btn_ReadFromDevice.Text = _
            Translator.GetEntry(NAME_BUTTON_READ_FROM_DEVICE)

        ' Each group is switched before BuildTree so that the rebuilt nodes already use the new
        ' language.
        For i As Integer = 0 To Me.m_StatusGroups.Length - 1
            Me.m_StatusGroups(i).SetLanguage(a_strLanguage)
        Next

        BuildTree()
    End Sub

#End Region

#Region "Private Events"

    ''' <summary>
    ''' The node's Tag decides what is shown. A CDiagnosisSingleStatus fills the full panel, and an
    ''' eErrorCategory value shows only the category. A missing Tag hides the panel, and a Tag of
    ''' any other type leaves it unchanged.
    ''' </summary>
    Private Sub tvw_ActiveDiagnosisValues_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw_ActiveDiagnosisValues.AfterSelect
        Dim status As CDiagnosisSingleStatus

        If Not Me.tvw_ActiveDiagnosisValues.SelectedNode Is Nothing Then
            If Not Me.tvw_ActiveDiagnosisValues.SelectedNode.Tag Is Nothing Then

                If TypeOf Me.tvw_ActiveDiagnosisValues.SelectedNode.Tag Is CDiagnosisSingleStatus Then

                    status = Me.tvw_ActiveDiagnosisValues.SelectedNode.Tag
                    Me.lbl_ErrorCategoryDetails.Text = status.DiagText
                    Me.lbl_DetailedStatusDescription.Text = status.DiagDescription
                    Me.lbl_DetailedMeasuresToSolve.Text = status.DiagMeasuresToSolve

                    ' IconIndex is compared against the eErrorCategory values to choose both the
                    ' category caption and the large icon.
                    Select Case status.IconIndex
                        Case CGlobals.eErrorCategory.ecError
                            Me.lbl_ErrorCategory.Text = Translator.GetEntry(NAME_ERROR)
                            Me.pbx_ErrorCategoryIcon.BackgroundImage = My.Resources._Error
                        Case CGlobals.eErrorCategory.ecWarning
                            Me.lbl_ErrorCategory.Text = Translator.GetEntry(NAME_WARNING)
                            Me.pbx_ErrorCategoryIcon.BackgroundImage = My.Resources.Warning
                        Case CGlobals.eErrorCategory.ecInformation
                            Me.lbl_ErrorCategory.Text = Translator.GetEntry(NAME_INFORMATION)
                            Me.pbx_ErrorCategoryIcon.BackgroundImage = My.Resources.Information
                    End Select

                    SetControlVisibility(DisplayedValues.SingleStatus)

                ElseIf TypeOf Me.tvw_ActiveDiagnosisValues.SelectedNode.Tag Is CGlobals.eErrorCategory Then

                    ' The Tag holds a boxed enum, so it is converted to Integer before being
                    ' compared with the category values.
                    Select Case CInt(Me.tvw_ActiveDiagnosisValues.SelectedNode.Tag)

                        Case CGlobals.eErrorCategory.ecError
                            Me.lbl_ErrorCategory.Text = Translator.GetEntry(NAME_ERROR)
                            Me.pbx_ErrorCategoryIcon.BackgroundImage = My.Resources._Error
                        Case CGlobals.eErrorCategory.ecWarning
                            Me.lbl_ErrorCategory.Text = Translator.GetEntry(NAME_WARNING)
                            Me.pbx_ErrorCategoryIcon.BackgroundImage = My.Resources.Warning
                        Case CGlobals.eErrorCategory.ecInformation
                            Me.lbl_ErrorCategory.Text = Translator.GetEntry(NAME_INFORMATION)
                            Me.pbx_ErrorCategoryIcon.BackgroundImage = My.Resources.Information
                    End Select

                    SetControlVisibility(DisplayedValues.StatusGroup)

                End If

            Else
                ' Nodes without a Tag hide the whole detail panel.
                SetControlVisibility(DisplayedValues.none)
            End If
        End If
    End Sub

    Private Sub btn_ReadFromDevice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ReadFromDevice.Click
        ReadDiagnostics()
    End Sub

#Region "Refresh the data in the Controls: A Key of the Design"

    ''' <summary>
    ''' Re-checks for a communication object after each external data update, because it may appear
    ''' or disappear while the form is open.
    ''' </summary>
    Private Sub CDiagnosis_UpdateDataToExternalControlFinished() Handles Me.UpdateDataToExternalControlFinished
        If AppEnvironment.Communication Is Nothing Then
            Me.Enabled = False
        Else
            Me.Enabled = True
        End If
    End Sub

#End Region

#Region "HART Communication Events"

    ''' <summary>
    ''' After a successful read the tree is rebuilt from the freshly read values, and the label
    ''' shows the status text followed by the entry count.
    ''' </summary>
    Private Sub CDiagnosis_CommTransactionsFinished() Handles Me.CommTransactionsFinished
        BuildTree()

        Me.btn_ReadFromDevice.Enabled = True

        'update label with number of active diag entries
        Me.lbl_StatusUpdated.ForeColor = Color.Black
        Me.lbl_StatusUpdated.Text = _
            Translator.GetEntry(NAME_STATUS_UPDATED) & GetNumOfActiveEntries.ToString

        ' Rebuilding the tree removed the selection, so the detail panel is hidden to match.
        SetControlVisibility(DisplayedValues.none)

    End Sub

    ''' <summary>
    ''' On failure the label turns red until the next ReadDiagnostics sets it back to black.
    ''' </summary>
    Private Sub CDiagnosis_CommTransactionsFinishedWithError(ByVal a_args As MIDETRA.DTM.PrivateFunctions.ICommunicationItemEventArgs) Handles Me.CommTransactionsFinishedWithError

        Me.btn_ReadFromDevice.Enabled = True

        Me.lbl_StatusUpdated.ForeColor = Color.Red
        Me.lbl_StatusUpdated.Text = _
            Translator.GetEntry(NAME_ERROR_READING_DIAGNOSIS)
        ' Clears stale entries so that no old values are shown as current after a failed read.
        Me.tvw_ActiveDiagnosisValues.Nodes.Clear()

        SetControlVisibility(DisplayedValues.none)
    End Sub

#End Region

#End Region

End Class
End Namespace
