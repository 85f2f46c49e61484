' Hosts trend-display controls that it finds by reflection in its own assembly, each wrapped in a
' CTrendItemForm inside pnl_TrendArea, and feeds them recorded blocks from one shared CRecordsFile
' through the cursor m_ActualStep. The host application drives it through IExternGUIControl:
' UpdateDataToExternalControl hands over arguments and environment, and updateDataEvent tells the
' host when the last argument changes as recording starts or stops. Open trend controls read data
' back through the IDeviceTrendContainer members. Events from the recording panel move the cursor,
' start or stop recording, or run timer-driven playback, and each move calls UpdateAllControls and
' then SetRecordingBarEnabledState so displays and button states follow the cursor. X-axis
' settings are held here and pushed to every open control by UpdateAllControlSettings; the
' parameterless constructor leaves the translator and environment unset, so the other members need
' the constructor that runs MyInitialize.
Option Explicit On 
Option Strict On

Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

Imports MIDETRA.DTM.PrivateFunctions
Imports System.Reflection


<CLSCompliant(False)> _
Public Class CTrendContainer
    Inherits System.Windows.Forms.UserControl
    Implements MIDETRA.DTM.PrivateFunctions.IExternGUIControl
    Implements IDeviceTrendContainer

    Const TAG_INDEX As Integer = 4
    ''' <summary>
    ''' Maps a trend control's ControlName to its Type. GetAllTrendControls fills it once, and menu
    ''' clicks use it to create new instances.
    ''' </summary>
    Private m_TrendControlTypes As Collection = New Collection
    ''' <summary>
    ''' Maps a translated menu caption to a ControlName. It is emptied and refilled on every
    ''' CreateTrendSelectionMenu call, so it always matches the captions in the current language.
    ''' Collection.Add throws if the same caption is added twice.
    ''' </summary>
    Private m_TrendControlTypeKeys As Collection = New Collection
    ''' <summary>
    ''' Open trend controls keyed by ControlName. Because the key comes from the type, a second
    ''' instance of the same type would make Add throw, and the disabled menu item prevents that.
    ''' </summary>
    Private m_TrendControlInstances As Collection = New Collection

    ''' <summary>
    ''' Only the last element is read or written here: it carries "1" or "0" for recording and is
    ''' the one slot UpdateDataFromExternalControl hands back.
    ''' </summary>
    Private m_args() As IFunctionArgument
    Private m_env As IAppEnvironment
    ''' <summary>
    ''' Width saved when the settings area is collapsed to 0, so that it can be restored when the
    ''' area is shown again.
    ''' </summary>
    Private m_PreviousSettingsAreaWidth As Integer
    ''' <summary>
    ''' Together with the two flags below, this decides which recording-panel buttons
    ''' SetRecordingBarEnabledState enables.
    ''' </summary>
    Private m_RecordDataAvailable As Boolean = False
    Private m_RecordingRunning As Boolean = False
    Private m_PlaybackRunning As Boolean = False
    Private m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator
    ''' <summary>
    ''' Declared WithEvents so that AnalysisBlockReadOut can move the cursor to each newly recorded
    ''' block.
    ''' </summary>
    Private WithEvents m_RecordsFile As New CRecordsFile
    ''' <summary>
    ''' Block number currently displayed, from 1 to m_RecordsFile.Count, with 0 meaning no block.
    ''' Count and CursorPosition both return it.
    ''' </summary>
    Private m_ActualStep As Integer = 0
    ''' <summary>
    ''' Shared X-axis settings. The combo boxes, the points checkbox and ScaleChanged write it, and
    ''' open controls read it through XAxisSettings.
    ''' </summary>
    Private m_XAxisSettings As CDeviceTrendStructures.SXAxisConfigData
    ''' <summary>
    ''' Full path of the current records file. An empty string means there is no file, and
    ''' StartRecording then asks for a new one instead of offering to append.
    ''' </summary>
    Private m_RecordingFileName As String = ""
    ''' <summary>
    ''' Translated prefix for lbl_RecFileName, refreshed in SetLanguage.
    ''' </summary>
    Private m_AcutalRecordingFilename As String = ""
    ''' <summary>
    ''' Folder of the last loaded file. When it is empty, the load dialog starts in the Personal
    ''' folder.
    ''' </summary>
    Dim m_selectedPath As String = ""
    ''' <summary>
    ''' Only builds the designer layout; m_env and m_Translator stay Nothing, so most other members
    ''' would fail on an instance made this way.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Must follow InitializeComponent, because it sets texts, colors and selections on the
        ' designer-created controls.
        MyInitialize(a_args, a_env)

    End Sub

    ''' <summary>
    ''' Asks for confirmation (default answer No) only when data is loaded or a recording runs. On
    ''' consent it tears everything down and disposes the control. It returns whether it closed, so
    ''' the caller can abandon the close.
    ''' </summary>
    Public Function Close() As Boolean

        Dim blnClose As Boolean = False

        If m_RecordDataAvailable Or m_RecordingRunning Then
            If m_env.ShowMessage(m_Translator.GetEntry("msg_SureToLeaveTrend"), m_Translator.GetEntry("cpt_QuitTrend"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                blnClose = True
            End If
        Else
            blnClose = True
        End If

        Dim trendControlInstance As IDeviceTrendControl

        If blnClose Then
            ' Recording is stopped before m_args is cleared, because the stop handler writes the
            ' last argument and raises updateDataEvent.
            If m_RecordingRunning Then
                CAuxRecordingPanel1_RecordingPanel_StopRecording()
            End If

            m_args = Nothing
            m_env = Nothing

            For Each trendControlInstance In m_TrendControlInstances
                trendControlInstance.Close()
            Next

            m_RecordsFile.Close()
            Dispose()
        End If

        Return blnClose

    End Function

    ''' <summary>
    ''' Hands the host this control itself to place in its own layout.
    ''' </summary>
    Public ReadOnly Property ExternControl() As System.Windows.Forms.Control Implements MIDETRA.DTM.PrivateFunctions.IExternGUIControl.ExternControl
        Get
            Return Me
        End Get
    End Property

    Public Property Locked() As Boolean Implements MIDETRA.DTM.PrivateFunctions.IExternGUIControl.Locked
        Get
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Reloads the dictionary for the language and then relabels this control, every open trend
    ''' control and every trend form. It rebuilds the two combo boxes while keeping their
    ''' selections, and rebuilds the selection menu so its captions and the caption map use the new
    ''' language.
    ''' </summary>
    Public Sub SetLanguage(ByVal a_strLanguage As String)
        Dim path() As String
        Dim trendControl As IDeviceTrendControl
        Dim trendForm As Object

        ' Must run first so that every following GetEntry call returns text in the new language.
        m_Translator.RunTranslation(a_strLanguage)

        lbl_PbInterval.Text = m_Translator.GetEntry("lbl_PlaybackInterval")
        lbl_StartCyclicUpdate.Text = m_Translator.GetEntry("msg_StartCyclicUpdate")

        For Each trendControl In m_TrendControlInstances
            trendControl.SetLanguage(m_Translator)
        Next

        For Each trendForm In pnl_TrendArea.Controls
            If TypeOf trendForm Is CTrendItemForm Then
                CType(trendForm, CTrendItemForm).SetLanguage()
            End If
        Next

        lbl_Headline.Text = m_Translator.GetEntry("lbl_AnalysisValues")
        lbl_TrendSettings.Text = m_Translator.GetEntry("lbl_TrendSettings")
        lbl_XAxisSettings.Text = m_Translator.GetEntry("lbl_XAxisSettings")
        lbl_ActualBlock.Text = m_Translator.GetEntry("lbl_ActualBlock")
        lbl_AvailableBlocks.Text = m_Translator.GetEntry("lbl_AvailableBlocks")
        lbl_Spectrum.Text = m_Translator.GetEntry("lbl_Spectrum")
        chb_ShowMeasurementPoints.Text = m_Translator.GetEntry("lbl_ShowPoints")
        m_AcutalRecordingFilename = m_Translator.GetEntry("lbl_ActualRecFileName")
        Label5.Text = m_Translator.GetEntry("lbl_Trends")

        ' Only the part after the last backslash is shown: "C:\data\run.dat" gives "run.dat". An
        ' empty name splits into one empty element, so the label shows just the prefix and a
        ' space.
        path = m_RecordingFileName.Split("\"c)
        lbl_RecFileName.Text = m_AcutalRecordingFilename + " " + path(path.Length - 1)

        ' False restores the previous selection index instead of resetting it to 0.
        InitTrendModeComboBox(False)
        InitSpectrumModeComboBox(False)
        ' Cleared first because CreateTrendSelectionMenu only adds items, and it checks existing
        ' top-level entries to avoid creating a group parent twice.
        ctm_TrendSelection.MenuItems.Clear()
        CreateTrendSelectionMenu()

    End Sub

    Public Event updateDataEvent As UpdateDataEventHandler Implements MIDETRA.DTM.PrivateFunctions.IExternGUIControl.updateDataEvent

    ''' <summary>
    ''' Puts this control's last argument object into the last slot of the caller's array, which is
    ''' how the host reads back the recording flag set at start or stop. Both arrays are expected to
    ''' be non-empty.
    ''' </summary>
    Public Sub UpdateDataFromExternalControl(ByVal a_parameters() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment) Implements MIDETRA.DTM.PrivateFunctions.IExternGUIControl.UpdateDataFromExternalControl

        a_parameters(a_parameters.Length - 1) = m_args(m_args.Length - 1)

    End Sub

    ''' <summary>
    ''' Replaces the arguments and environment, registers this control as the communication's invoke
    ''' control when communication exists, and then refreshes the bar, because the record button
    ''' depends on whether Communication is present.
    ''' </summary>
    Public Sub UpdateDataToExternalControl(ByVal a_parameters() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment) Implements MIDETRA.DTM.PrivateFunctions.IExternGUIControl.UpdateDataToExternalControl

        m_args = a_parameters
        m_env = a_env
        If Not (m_env.Communication Is Nothing) Then
            m_env.Communication.invokeControl = Me
        End If
        SetRecordingBarEnabledState()

    End Sub

    ''' <summary>
    ''' Returns Nothing rather than an array when the records file reports failure.
    ''' </summary>
    Public ReadOnly Property Configuration() As CDeviceTrendStructures.SConfiguration() Implements IDeviceTrendContainer.Configuration
        Get
            Dim configs() As CDeviceTrendStructures.SConfiguration = New CDeviceTrendStructures.SConfiguration() {}

            If m_RecordsFile.Configuration(configs) Then
                Return configs
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reports the cursor, not the number of stored blocks. After loading 10 blocks and stepping
    ''' back twice, it returns 8.
    ''' </summary>
    Public ReadOnly Property Count() As Integer Implements IDeviceTrendContainer.Count
        Get
            Return m_ActualStep
        End Get
    End Property

    Public ReadOnly Property EmptySpectrum() As CDeviceTrendStructures.SEmptySpectrum Implements IDeviceTrendContainer.EmptySpectrum
        Get
            Return m_RecordsFile.EmptySpectrum
        End Get
    End Property

    Public ReadOnly Property Conversion() As CDeviceTrendStructures.SConversion Implements IDeviceTrendContainer.Conversion
        Get
            Return m_RecordsFile.Conversion
        End Get
    End Property

    ''' <summary>
    ''' The index is passed straight to the records file, which defines its valid range.
    ''' </summary>
    Public Function GetAnalogSignal(ByVal a_Index As Integer) As CDeviceTrendStructures.SAnalogSignal Implements IDeviceTrendContainer.GetAnalogSignal

        Return m_RecordsFile.AnalogSignal(a_Index)

    End Function

    Public Function GetDeviceConverterVersion() As String Implements IDeviceTrendContainer.GetDeviceConverterVersion

        Return m_RecordsFile.ReadFirmwareVersionConverter

    End Function

    Public Function GetNumericalData(ByVal a_Index As Integer) As CDeviceTrendStructures.SNumericalData Implements IDeviceTrendContainer.GetNumericalData

        Return m_RecordsFile.NumericalData(a_Index)

    End Function

    Public Function GetTimeStamp(ByVal a_Index As Integer) As Date Implements IDeviceTrendContainer.GetTimeStamp

        Return m_RecordsFile.TimeStamps(a_Index)

    End Function

    ''' <summary>
    ''' Ends up as the prefix of file paths that are built by plain concatenation, as with the icon
    ''' path in ctm_TrendSelection_Click.
    ''' </summary>
    Public Function GetApplicationPath() As String Implements IDeviceTrendContainer.GetApplicationPath

        Return m_env.AppPath

    End Function

    ''' <summary>
    ''' a_Name must be the ControlName used as the collection key, or the lookup on the next line
    ''' throws. The instance is looked up before it is removed, so that its menu item can be
    ''' re-enabled and its config control taken out of the settings area.
    ''' </summary>
    Public Sub OnControlClosed(ByVal a_Name As String) Implements IDeviceTrendContainer.OnControlClosed

        Dim closedMenuItem As MenuItem = GetMenuItem(CType(m_TrendControlInstances(a_Name), IDeviceTrendControl).Caption)

        If Not (closedMenuItem Is Nothing) Then
            closedMenuItem.Enabled = True
        End If

        Dim closedControl As System.Windows.Forms.UserControl = CType(m_TrendControlInstances(a_Name), System.Windows.Forms.UserControl)
        RemoveHandler closedControl.GotFocus, AddressOf TrndCtrlEnter

        If pnl_SettingsArea.Controls.Count > 0 Then
            If pnl_SettingsArea.Controls(0) Is CType(closedControl, IDeviceTrendControl).ConfigControl Then
                pnl_SettingsArea.Controls.RemoveAt(0)
            End If
        End If

        ' Removal comes last because the steps above still need to find the instance under this
        ' key.
        m_TrendControlInstances.Remove(a_Name)

    End Sub

    ''' <summary>
    ''' Assigning here does not notify the open controls. Only ScaleChanged and the UI handlers call
    ''' UpdateAllControlSettings.
    ''' </summary>
    Public Property XAxisSettings() As CDeviceTrendStructures.SXAxisConfigData Implements IDeviceTrendContainer.XAxisSettings
        Get
            Return m_XAxisSettings
        End Get
        Set(ByVal Value As CDeviceTrendStructures.SXAxisConfigData)

            m_XAxisSettings = Value

        End Set
    End Property

    ''' <summary>
    ''' Same value as Count, for callers outside the container interface.
    ''' </summary>
    Public ReadOnly Property CursorPosition() As Integer
        Get
            Return m_ActualStep
        End Get
    End Property

    ''' <summary>
    ''' The order matters: arguments and environment first, then type discovery, then the translator
    ''' and its dictionary before SetLanguage, then colors, the bar, X-axis defaults and the combo
    ''' boxes.
    ''' </summary>
    Private Sub MyInitialize(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)

        m_args = a_args
        m_env = a_env

        'get all trend controls which implement IDeviceTrendControl
        GetAllTrendControls()

        m_Translator = New JALDETO.GUI.CJaldetoPrivateGUITranslator(m_env)
        m_Translator.AddDictionaryFile("PrFunc_ha45d001")
        ' This runs before the combo boxes are first filled, so the index SetLanguage restores is
        ' -1. The InitTrendModeComboBox(True) calls below make the real first selection.
        SetLanguage(m_env.Language)

        ' The numeric box is in seconds and the timer in milliseconds: 0.5 becomes 500.
        tim_PlaybackIntervalTimer.Interval = Convert.ToInt32(nud_PlaybackInterval.Value * 1000)

        SetJaldetoStyleGuideColors()

        Me.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_APP_AREA

        SetRecordingBarEnabledState()

        m_XAxisSettings.XPos = 0.0
        m_XAxisSettings.XScale = 1.0
        m_XAxisSettings.ShowLengthValues = False
        m_XAxisSettings.ShowTimeStamps = False
        m_XAxisSettings.ShowShapes = False

        InitTrendModeComboBox(True)
        InitSpectrumModeComboBox(True)
        ' Changing the index raises the SelectedIndexChanged handlers, which turn ShowTimeStamps
        ' and ShowLengthValues on and push the settings. This overrides the False defaults set
        ' above.
        cbx_TrendMode.SelectedIndex = 1
        cbx_SpectrumMode.SelectedIndex = 1
        ' Saving stays off until a file is loaded, or a recording stops with at least one block.
        btn_SaveFile.Enabled = False
        If Not (m_env.Communication Is Nothing) Then
            m_env.Communication.invokeControl = Me
        End If
    End Sub

    Private Sub SetJaldetoStyleGuideColors()

        pnl_HeadArea.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_ORIENTATION
        pnl_ControlArea.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_ORIENTATION
        spl_VSplitter.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_ORIENTATION

    End Sub

    ''' <summary>
    ''' Creates a temporary instance of each matching type through its public parameterless
    ''' constructor, only to read its ControlName key, then disposes it and keeps just the Type.
    ''' Matching types must be UserControls with such a constructor, and two types sharing a
    ''' ControlName make the Add throw.
    ''' </summary>
    Private Sub GetAllTrendControls()

        Dim args() As Object = Nothing
        Dim trendControlInstance As IDeviceTrendControl
        Dim executingAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim trendType As Type

        Dim types As Type() = executingAssembly.GetTypes()

        For Each trendType In types

            If Not (trendType.GetInterface("IDeviceTrendControl") Is Nothing) Then
                trendControlInstance = CType(trendType.InvokeMember("", BindingFlags.CreateInstance, Nothing, Nothing, args, Nothing, System.Globalization.CultureInfo.CurrentCulture, Nothing), IDeviceTrendControl)
                m_TrendControlTypes.Add(trendType, trendControlInstance.ControlName)
                CType(trendControlInstance, System.Windows.Forms.UserControl).Dispose()
            End If

        Next trendType

        executingAssembly = Nothing

    End Sub

    ''' <summary>
    ''' Builds the menu from temporary instances that are translated first, so their captions match
    ''' the current language. A control with an empty MenuEntry becomes a top-level item. Any other
    ''' control goes under a parent item named by its MenuEntry. Items whose caption matches an open
    ''' control start disabled.
    ''' </summary>
    Private Sub CreateTrendSelectionMenu()

        Dim trendControlInstance As IDeviceTrendControl
        Dim item As MenuItem
        Dim trendContInstance As IDeviceTrendControl
        Dim subitem As MenuItem
        Dim subitemInner As MenuItem
        Dim cInstance As IDeviceTrendControl
        Dim trendControlType As Type

        ' VB Collection indices start at 1, so removing index 1 until the count is 0 empties it.
        While m_TrendControlTypeKeys.Count > 0
            m_TrendControlTypeKeys.Remove(1)
        End While
        For Each trendControlType In m_TrendControlTypes

            ' Passing Nothing as the arguments selects the parameterless constructor.
            trendControlInstance = CType(trendControlType.InvokeMember("", BindingFlags.CreateInstance, Nothing, Nothing, Nothing, Nothing, System.Globalization.CultureInfo.CurrentCulture, Nothing), IDeviceTrendControl)

            trendControlInstance.SetLanguage(m_Translator)

            If trendControlInstance.MenuEntry Is String.Empty Then
                item = New MenuItem
                item.Text = trendControlInstance.Caption
                For Each trendContInstance In m_TrendControlInstances
                    If trendContInstance.Caption = item.Text Then
                        item.Enabled = False
                    End If
                Next trendContInstance
                AddHandler item.Click, AddressOf ctm_TrendSelection_Click
                ctm_TrendSelection.MenuItems.Add(item)
                m_TrendControlTypeKeys.Add(trendControlInstance.ControlName, trendControlInstance.Caption)

            Else
                ' The group parent is created only once; later types with the same MenuEntry reuse
                ' it.
                If Not (MenuEntryExist(trendControlInstance.MenuEntry)) Then
                    ctm_TrendSelection.MenuItems.Add(trendControlInstance.MenuEntry)
                End If

                For Each subitem In ctm_TrendSelection.MenuItems
                    If subitem.Text = trendControlInstance.MenuEntry Then
                        subitemInner = New MenuItem
                        subitemInner.Text = trendControlInstance.Caption
                        'Hinzugefügt, da so sichergestellt wird, dass nur ein Ctrl von einer Art enabled ist
                        For Each cInstance In m_TrendControlInstances
                            If cInstance.Caption = subitemInner.Text Then
                                subitemInner.Enabled = False
                            End If
                        Next cInstance
                        AddHandler subitemInner.Click, AddressOf ctm_TrendSelection_Click
                        subitem.MenuItems.Add(subitemInner)
                        ' The caption becomes the key that ctm_TrendSelection_Click uses to find
                        ' the type again.
                        m_TrendControlTypeKeys.Add(trendControlInstance.ControlName, trendControlInstance.Caption)
                    End If
                Next subitem
            End If

            ' Only the Type is kept, so this throwaway instance is released right away.
            CType(trendControlInstance, System.Windows.Forms.UserControl).Dispose()

            'make sure clean up is done!!!
            trendControlInstance = Nothing

        Next trendControlType

    End Sub

    ''' <summary>
    ''' Checks top-level items only, which are the possible group parents.
    ''' </summary>
    Private Function MenuEntryExist(ByVal a_Entry As String) As Boolean

        Dim actualItem As MenuItem

        For Each actualItem In ctm_TrendSelection.MenuItems
            If actualItem.Text = a_Entry Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Searches the top level and one submenu level and returns the first item whose text matches,
    ''' or Nothing. A parent item is never returned itself.
    ''' </summary>
    Private Function GetMenuItem(ByVal a_Name As String) As MenuItem

        Dim actualMenuItem As MenuItem
        Dim actualSubMenuItem As MenuItem

        For Each actualMenuItem In ctm_TrendSelection.MenuItems
            If actualMenuItem.IsParent Then
                For Each actualSubMenuItem In actualMenuItem.MenuItems
                    If actualSubMenuItem.Text = a_Name Then
                        Return actualSubMenuItem
                    End If
                Next

            Else
                If actualMenuItem.Text = a_Name Then
                    Return actualMenuItem
                End If
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Writing tbx_ActualBlock.Text raises its TextChanged handler when the text differs. For a
    ''' positive value, that handler clamps the cursor, calls this method again and refreshes the
    ''' bar, and the second pass writes the same text, so the recursion stops there.
    ''' </summary>
    Private Sub UpdateAllControls()

        Dim trendControlInstance As IDeviceTrendControl

        For Each trendControlInstance In m_TrendControlInstances
            trendControlInstance.UpdateControl()
        Next

        tbx_ActualBlock.Text = m_ActualStep.ToString

    End Sub


    Private Sub UpdateAllControlSettings()

        Dim trendControlInstance As IDeviceTrendControl

        For Each trendControlInstance In m_TrendControlInstances
            trendControlInstance.UpdateControlSettings()
        Next

    End Sub

    ''' <summary>
    ''' The settings area holds at most one config control. A different control replaces it, the
    ''' same control is left alone, and Nothing clears the area.
    ''' </summary>
    Private Sub AddConfigControl(ByVal a_ConfigControl As System.Windows.Forms.UserControl)

        'Existenz prüfen
        If Not (a_ConfigControl Is Nothing) Then

            If pnl_SettingsArea.Controls.Count = 1 Then
                If Not (pnl_SettingsArea.Controls(0) Is a_ConfigControl) Then
                    pnl_SettingsArea.Controls.RemoveAt(0)
                    pnl_SettingsArea.Controls.Add(a_ConfigControl)
                    a_ConfigControl.Dock = DockStyle.Fill
                End If
            ElseIf pnl_SettingsArea.Controls.Count = 0 Then
                pnl_SettingsArea.Controls.Add(a_ConfigControl)
                a_ConfigControl.Dock = DockStyle.Fill
            End If
        Else
            If pnl_SettingsArea.Controls.Count = 1 Then
                pnl_SettingsArea.Controls.RemoveAt(0)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Example with 5 blocks loaded and no recording or playback: at cursor 1, Previous and First
    ''' are off while Next, Last and Playback are on; at cursor 5, the reverse. During playback the
    ''' navigation and record buttons are off but Playback itself is left as it is. While recording,
    ''' or with no data, every playback and navigation button is off.
    ''' </summary>
    Private Sub SetRecordingBarEnabledState()

        ' The record button depends only on whether communication exists. The playback branch
        ' below may still switch it off.
        If m_env.Communication Is Nothing Then
            CAuxRecordingPanel1.UnpressRecord()
            CAuxRecordingPanel1.RecordingButtonEnabled = False
        Else
            CAuxRecordingPanel1.RecordingButtonEnabled = True
        End If

        If (m_RecordDataAvailable And (Not (m_RecordingRunning))) Then

            'Check Playback Button when data are available
            If (Not (m_PlaybackRunning)) Then
                'GoPrevious Button
                If (m_ActualStep <= 1) Then
                    CAuxRecordingPanel1.GoPreviousButtonEnabled = False
                    CAuxRecordingPanel1.GoFirstButtonEnabled = False
                Else
                    CAuxRecordingPanel1.GoPreviousButtonEnabled = True
                    CAuxRecordingPanel1.GoFirstButtonEnabled = True
                End If

                'GoNext Button
                If (m_ActualStep >= m_RecordsFile.Count) Then
                    CAuxRecordingPanel1.PlaybackButtonEnabled = False
                    CAuxRecordingPanel1.GoLastButtonEnabled = False
                    CAuxRecordingPanel1.GoNextButtonEnabled = False
                Else
                    CAuxRecordingPanel1.PlaybackButtonEnabled = True
                    CAuxRecordingPanel1.GoLastButtonEnabled = True
                    CAuxRecordingPanel1.GoNextButtonEnabled = True
                End If
            Else
                CAuxRecordingPanel1.RecordingButtonEnabled = False
                CAuxRecordingPanel1.GoFirstButtonEnabled = False
                CAuxRecordingPanel1.GoLastButtonEnabled = False
                CAuxRecordingPanel1.GoNextButtonEnabled = False
                CAuxRecordingPanel1.GoPreviousButtonEnabled = False
            End If
        Else
            CAuxRecordingPanel1.PlaybackButtonEnabled = False
            CAuxRecordingPanel1.GoFirstButtonEnabled = False
            CAuxRecordingPanel1.GoLastButtonEnabled = False
            CAuxRecordingPanel1.GoNextButtonEnabled = False
            CAuxRecordingPanel1.GoPreviousButtonEnabled = False
        End If

    End Sub

    ''' <summary>
    ''' Item order is significant: the handler reads index 0 as block numbers and any other index as
    ''' time stamps. Assigning SelectedIndex raises that handler when the index changes, which
    ''' rewrites the settings and pushes them to open controls.
    ''' </summary>
    Private Sub InitTrendModeComboBox(ByVal a_FirstInit As Boolean)

        Dim selectedIndex As Integer = cbx_TrendMode.SelectedIndex

        cbx_TrendMode.Items.Clear()

        cbx_TrendMode.Items.Add(m_Translator.GetEntry("cbx_BlockNo"))
        cbx_TrendMode.Items.Add(m_Translator.GetEntry("cbx_TimeStamps"))

        If (a_FirstInit) Then
            cbx_TrendMode.SelectedIndex = 0
        Else
            cbx_TrendMode.SelectedIndex = selectedIndex
        End If

    End Sub

    Private Sub InitSpectrumModeComboBox(ByVal a_FirstInit As Boolean)

        Dim selectedIndex As Integer = cbx_SpectrumMode.SelectedIndex

        cbx_SpectrumMode.Items.Clear()

        ' Index 0 shows indices, and any other index sets ShowLengthValues.
        cbx_SpectrumMode.Items.Add(m_Translator.GetEntry("cbx_Indices"))
        cbx_SpectrumMode.Items.Add(m_Translator.GetEntry("cbx_Distance"))

        If (a_FirstInit) Then
            cbx_SpectrumMode.SelectedIndex = 0
        Else
            cbx_SpectrumMode.SelectedIndex = selectedIndex
        End If

    End Sub

    ''' <summary>
    ''' Sets the scroll extent to the furthest right and bottom edges of the trend forms. A form at
    ''' (300, 0) that is 400 wide gives a width of 700, and with no forms the size is 0 by 0.
    ''' </summary>
    Public Sub SetAutoScrollMinSize()

        Dim trendItemPanel As Object
        Dim trendForm As CTrendItemForm
        Dim w As Integer = 0
        Dim h As Integer = 0

        For Each trendItemPanel In pnl_TrendArea.Controls
            If TypeOf trendItemPanel Is CTrendItemForm Then
                trendForm = CType(trendItemPanel, CTrendItemForm)
                If ((trendForm.Location.X + trendForm.Size.Width) > w) Then
                    w = trendForm.Location.X + trendForm.Size.Width
                End If
                If ((trendForm.Location.Y + trendForm.Size.Height) > h) Then
                    h = trendForm.Location.Y + trendForm.Size.Height
                End If
            End If
        Next

        pnl_TrendArea.AutoScrollMinSize = New Size(w, h)

    End Sub

    Private Sub btn_TrendSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_TrendSelection.Click

        ' Opens the menu just below the button, using coordinates in the button parent's client
        ' space.
        ctm_TrendSelection.Show(CType(sender, Button).Parent, New Point(CType(sender, Button).Location.X, CType(sender, Button).Location.Y + CType(sender, Button).Height))

    End Sub

    ''' <summary>
    ''' Turns the clicked caption into a ControlName, then into a Type, and creates and registers a
    ''' live instance under that ControlName. It wraps the instance in a form inside the trend area,
    ''' disables the menu item so the type cannot be opened twice, and then pushes settings followed
    ''' by data so the new control draws the current state.
    ''' </summary>
    Private Sub ctm_TrendSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim trendItemForm As CTrendItemForm
        Dim itemText As String
        Dim args() As Object = Nothing
        Dim trendIcon As Icon
        Dim trendControlType As Type

        Dim actualMenuItem As MenuItem = CType(sender, MenuItem)
        itemText = actualMenuItem.Text
        ' The icon file is read on every click, and the Icon constructor throws if it is missing.
        trendIcon = New Icon(m_env.AppPath + "Resources\Axis.ico")

        trendControlType = CType(m_TrendControlTypes(CStr(m_TrendControlTypeKeys(itemText))), Type)

        Dim trendControlInstance As System.Windows.Forms.UserControl = CType(trendControlType.InvokeMember(itemText, BindingFlags.CreateInstance, Nothing, Nothing, args, Nothing, System.Globalization.CultureInfo.CurrentCulture, Nothing), System.Windows.Forms.UserControl)
        CType(trendControlInstance, IDeviceTrendControl).SetTrendContainer(Me)
        CType(trendControlInstance, IDeviceTrendControl).SetLanguage(m_Translator)
        m_TrendControlInstances.Add(trendControlInstance, CStr(m_TrendControlTypeKeys(itemText)))

        trendItemForm = New CTrendItemForm(trendControlInstance)
        trendItemForm.Text = itemText
        ' A form must stop being top-level before it can be added to a panel's Controls.
        trendItemForm.TopLevel = False
        trendItemForm.Icon = trendIcon
        AddHandler CType(trendControlInstance, IDeviceTrendControl).ScaleChanged, AddressOf ScaleChanged
        AddHandler trendItemForm.Enter, AddressOf TrndCtrlEnter
        pnl_TrendArea.Controls.Add(trendItemForm)
        trendItemForm.Show()
        trendItemForm.BringToFront()
        actualMenuItem.Enabled = False

        UpdateAllControlSettings()
        UpdateAllControls()

    End Sub

    ''' <summary>
    ''' Loading requires private dialogs. The previous file is closed only after the user confirms a
    ''' selection. If opening fails, everything is reset through the clear-data handler.
    ''' </summary>
    Private Sub btn_LoadFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_LoadFile.Click

        Dim path() As String

        If m_env.PrivateDialogEnabled Then
            If m_selectedPath = "" Then
                OpenFileDlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Else
                OpenFileDlg.InitialDirectory = m_selectedPath
            End If

            If OpenFileDlg.ShowDialog() = DialogResult.Cancel Then
                Exit Sub
            End If

            If m_RecordDataAvailable Then
                m_RecordsFile.Close()
            End If

            If System.IO.File.Exists(OpenFileDlg.FileName) Then

                m_selectedPath = System.IO.Path.GetDirectoryName(OpenFileDlg.FileName)
                m_RecordingFileName = OpenFileDlg.FileName

                path = m_RecordingFileName.Split("\"c)
                lbl_RecFileName.Text = m_AcutalRecordingFilename + " " + path(path.Length - 1)

                If m_RecordsFile.OpenRecords(OpenFileDlg.FileName, m_env) Then
                    m_RecordDataAvailable = True
                Else
                    m_RecordDataAvailable = False
                    btn_ClearAllData_Click(Nothing, Nothing)
                    Exit Sub
                End If

                ' The cursor is first pushed as 0, so open controls get an update with no block,
                ' and then moved to the last block. A 12-block file ends with cursor 12.
                m_ActualStep = 0
                UpdateAllControls()
                m_ActualStep = m_RecordsFile.Count
                UpdateAllControls()
                btn_SaveFile.Enabled = True
                SetRecordingBarEnabledState()
                tbx_NoOfBlocks.Text = m_RecordsFile.Count.ToString
                tbx_ActualBlock.Text = m_ActualStep.ToString
            End If
        Else
            m_env.ShowMessage(m_Translator.GetEntry("msg_PrivateDialogDisabled"), m_Translator.GetEntry("lbl_AnalysisValues"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If

    End Sub

    Private Sub cbx_TrendSettingsVisible_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx_TrendSettingsVisible.CheckedChanged

        ' Checked hides the settings area by collapsing it to width 0 after saving its width.
        If cbx_TrendSettingsVisible.Checked = True Then
            m_PreviousSettingsAreaWidth = pnl_SettingsArea.Width
            pnl_SettingsArea.Width = 0
            spl_VSplitter.Visible = False
        Else
            pnl_SettingsArea.Width = m_PreviousSettingsAreaWidth
            spl_VSplitter.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Copies the current records file to the chosen path and makes that copy the current file, so
    ''' a later append goes to the copy. Choosing the same path does nothing.
    ''' </summary>
    Private Sub btn_SaveFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SaveFile.Click
        If m_env.PrivateDialogEnabled Then
            SaveFileDlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

            If SaveFileDlg.ShowDialog() <> DialogResult.Cancel Then

                If (Not (m_RecordingFileName = SaveFileDlg.FileName)) Then
                    If (System.IO.File.Exists(SaveFileDlg.FileName)) Then
                        ' File.Copy without overwrite throws when the target exists, so an
                        ' existing file is deleted first.
                        System.IO.File.Delete(SaveFileDlg.FileName)
                    End If
                    System.IO.File.Copy(m_RecordingFileName, SaveFileDlg.FileName)
                    m_RecordingFileName = SaveFileDlg.FileName
                End If
            End If
        Else
            m_env.ShowMessage(m_Translator.GetEntry("msg_PrivateDialogDisabled"), m_Translator.GetEntry("lbl_AnalysisValues"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' Also serves as the reset path for a failed load, which calls it with Nothing arguments.
    ''' Setting the block box to "" triggers its handler, which turns the text into "0".
    ''' </summary>
    Private Sub btn_ClearAllData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ClearAllData.Click

        If (m_RecordDataAvailable) Then
            m_RecordsFile.Close()
        End If

        m_RecordDataAvailable = False
        btn_SaveFile.Enabled = False
        m_ActualStep = 0
        m_RecordingFileName = ""
        tbx_NoOfBlocks.Text = "0"
        tbx_ActualBlock.Text = ""
        UpdateAllControls()
        SetRecordingBarEnabledState()

    End Sub

    Private Sub btn_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Help.Click

    End Sub

    ''' <summary>
    ''' Lays the forms out in two columns at their minimum sizes, spaced by the first form's minimum
    ''' size plus 1 pixel. With a 300 by 200 minimum, the forms go to (0,0), (301,0), (0,201),
    ''' (301,201), (0,402), and so on.
    ''' </summary>
    Private Sub btn_ArrangeTrendWindows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ArrangeTrendWindows.Click

        Dim minSize As Size
        Dim actualTrendForm As CTrendItemForm
        Dim trendItemPanel As Object
        Dim firstInstanceForSize As Boolean = False
        Dim actualPix As Integer
        Dim rowPix As Integer
        Dim breakPix As Integer

        If m_TrendControlInstances.Count > 0 Then

            firstInstanceForSize = False
            breakPix = 0
            actualPix = 0
            rowPix = 0
            For Each trendItemPanel In pnl_TrendArea.Controls
                If TypeOf trendItemPanel Is CTrendItemForm Then
                    actualTrendForm = CType(trendItemPanel, CTrendItemForm)
                    actualTrendForm.Size = actualTrendForm.MinimumSize
                    If Not firstInstanceForSize Then
                        minSize = actualTrendForm.MinimumSize
                        firstInstanceForSize = True
                    End If
                    actualTrendForm.Location = New Point(actualPix, rowPix)
                    If actualPix = 0 Then
                        actualPix = minSize.Width + 1
                    Else
                        actualPix = 0
                        breakPix = breakPix + 1
                        ' After each second form, the row moves down one minimum height plus one
                        ' pixel for every row already completed.
                        rowPix = (minSize.Height * breakPix) + breakPix
                    End If
                End If
            Next
        End If

    End Sub

    Private Sub TrndCtrlEnter(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Raises the entered trend form above its siblings inside the panel.
        CType(sender, Form).BringToFront()

    End Sub

    ''' <summary>
    ''' A scale change in one control becomes the shared setting and is pushed to every open
    ''' control, including the one that raised it.
    ''' </summary>
    Private Sub ScaleChanged(ByVal a_XAxisSettings As CDeviceTrendStructures.SXAxisConfigData)

        m_XAxisSettings = a_XAxisSettings
        UpdateAllControlSettings()

    End Sub

    ''' <summary>
    ''' Locks the file buttons and chooses a target file. With no current file the user picks one.
    ''' With a current file the user may append, where the default answer is No; declining resets
    ''' the cursor and data flag and asks for a new file. Without private dialogs it undoes the lock
    ''' and releases the record button.
    ''' </summary>
    Private Sub CAuxRecordingPanel1_RecordingPanel_StartRecording() Handles CAuxRecordingPanel1.RecordingPanel_StartRecording

        Dim path() As String
        Dim blnAppend As Boolean = False

        lbl_StartCyclicUpdate.Visible = False
        lbl_PbInterval.Enabled = False
        nud_PlaybackInterval.Enabled = False
        btn_LoadFile.Enabled = False
        btn_SaveFile.Enabled = False
        btn_ClearAllData.Enabled = False

        m_RecordingRunning = True

        If m_env.PrivateDialogEnabled Then
            If m_RecordingFileName = "" Then
                SaveFileDlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                If SaveFileDlg.ShowDialog() = DialogResult.OK Then
                    m_RecordingFileName = SaveFileDlg.FileName
                Else
                    ' Cancelling still records, into "Temp" plus a 14-digit year-to-second stamp
                    ' with a .dat extension in the Personal folder.
                    m_RecordingFileName = SaveFileDlg.InitialDirectory + "\Temp" + DateTime.Now.ToString("yyyyMMddHHmmss") + ".dat"
                End If
            Else
                If m_env.ShowMessage(m_Translator.GetEntry("msg_AppendToFile"), m_Translator.GetEntry("cap_AppendToFile"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    blnAppend = True
                Else
                    blnAppend = False
                    m_ActualStep = 0
                    m_RecordDataAvailable = False
                    SaveFileDlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                    If SaveFileDlg.ShowDialog() = DialogResult.OK Then
                        m_RecordingFileName = SaveFileDlg.FileName
                    Else
                        m_RecordingFileName = SaveFileDlg.InitialDirectory + "\Temp" + DateTime.Now.ToString("yyyyMMddHHmmss") + ".dat"
                    End If
                End If
            End If

            ' The host is told through the last argument and updateDataEvent before the records
            ' file starts recording.
            m_args(m_args.Length - 1).Value = "1"
            RaiseEvent updateDataEvent(Me, New System.EventArgs)

            ' Passes the append choice, the file name, a three-string header, and the host's
            ' arguments and environment.
            m_RecordsFile.StartRecording(blnAppend, True, m_RecordingFileName, New String() {"RADAR  DATA 1.00", "", "RADAR DEVICE"}, m_args, m_env)
            UpdateAllControls()
            SetRecordingBarEnabledState()

            path = m_RecordingFileName.Split("\"c)
            lbl_RecFileName.Text = m_AcutalRecordingFilename + " " + path(path.Length - 1)
        Else
            m_env.ShowMessage(m_Translator.GetEntry("msg_PrivateDialogDisabled"), m_Translator.GetEntry("lbl_AnalysisValues"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            m_RecordingRunning = False
            lbl_StartCyclicUpdate.Visible = True
            lbl_PbInterval.Enabled = True
            nud_PlaybackInterval.Enabled = True
            btn_LoadFile.Enabled = True
            btn_SaveFile.Enabled = m_RecordDataAvailable
            btn_ClearAllData.Enabled = True
            ' The record button was pressed but recording never started, so it is released before
            ' the bar is refreshed.
            CAuxRecordingPanel1.UnpressRecord()
            SetRecordingBarEnabledState()
        End If

    End Sub

    ''' <summary>
    ''' Reverses the start: it clears the host flag, stops the file and unlocks the buttons. When no
    ''' block was recorded, the file is closed and deleted, with deletion errors ignored, and the
    ''' name is cleared so the next start asks for a new file.
    ''' </summary>
    Private Sub CAuxRecordingPanel1_RecordingPanel_StopRecording() Handles CAuxRecordingPanel1.RecordingPanel_StopRecording

        m_args(m_args.Length - 1).Value = "0"
        RaiseEvent updateDataEvent(Me, New System.EventArgs)
        m_RecordsFile.StopRecording()
        lbl_StartCyclicUpdate.Visible = True
        lbl_PbInterval.Enabled = True
        nud_PlaybackInterval.Enabled = True
        btn_LoadFile.Enabled = True
        btn_ClearAllData.Enabled = True

        'If File is empty set
        If m_RecordsFile.Count > 0 Then
            btn_SaveFile.Enabled = True
        Else
            'File is empty and have to be deleted
            btn_SaveFile.Enabled = False
            m_RecordsFile.Close()
            Try
                If Not m_RecordingFileName = "" Then
                    System.IO.File.Delete(m_RecordingFileName)
                End If
            Catch ex As Exception

            End Try
            m_RecordingFileName = ""
        End If

        ' Cleared only after the file work is done, so the bar refresh below sees the final state.
        m_RecordingRunning = False

        SetRecordingBarEnabledState()

    End Sub

    ''' <summary>
    ''' Playback continues from the current cursor. The bar only enables Playback while the cursor
    ''' is below the block count.
    ''' </summary>
    Private Sub CAuxRecordingPanel1_RecordingPanel_StartPlayback() Handles CAuxRecordingPanel1.RecordingPanel_StartPlayback

        m_PlaybackRunning = True
        tim_PlaybackIntervalTimer.Start()
        SetRecordingBarEnabledState()

    End Sub

    Private Sub CAuxRecordingPanel1_RecordingPanel_StopPlayback() Handles CAuxRecordingPanel1.RecordingPanel_StopPlayback

        m_PlaybackRunning = False
        tim_PlaybackIntervalTimer.Stop()
        SetRecordingBarEnabledState()

    End Sub

    Private Sub CAuxRecordingPanel1_RecordingPanel_GoToFirst() Handles CAuxRecordingPanel1.RecordingPanel_GoToFirst

        ' The first block is 1; 0 would mean no block.
        m_ActualStep = 1
        UpdateAllControls()
        SetRecordingBarEnabledState()

    End Sub

    Private Sub CAuxRecordingPanel1_RecordingPanel_GoToPrevious() Handles CAuxRecordingPanel1.RecordingPanel_GoToPrevious

        ' Not range-checked here; the bar disables Previous at cursor 1 or below.
        m_ActualStep = m_ActualStep - 1
        UpdateAllControls()
        SetRecordingBarEnabledState()

    End Sub

    Private Sub CAuxRecordingPanel1_RecordingPanel_GoToNext() Handles CAuxRecordingPanel1.RecordingPanel_GoToNext

        ' Not range-checked here; the bar disables Next once the cursor reaches the block count.
        m_ActualStep = m_ActualStep + 1
        UpdateAllControls()
        SetRecordingBarEnabledState()

    End Sub

    Private Sub CAuxRecordingPanel1_RecordingPanel_GoToLast() Handles CAuxRecordingPanel1.RecordingPanel_GoToLast

        m_ActualStep = m_RecordsFile.Count
        UpdateAllControls()
        SetRecordingBarEnabledState()

    End Sub

    Private Sub nud_PlaybackInterval_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nud_PlaybackInterval.ValueChanged

        tim_PlaybackIntervalTimer.Interval = Convert.ToInt32(nud_PlaybackInterval.Value * 1000)

    End Sub

    ''' <summary>
    ''' With 5 blocks and the cursor at 3, two ticks advance to 4 and then 5. The third tick
    ''' releases Play and runs the stop handler, which halts the timer and restores the buttons.
    ''' </summary>
    Private Sub tim_PlaybackIntervalTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tim_PlaybackIntervalTimer.Tick

        If (m_ActualStep < m_RecordsFile.Count) Then
            m_ActualStep = m_ActualStep + 1
            UpdateAllControls()
        Else
            CAuxRecordingPanel1.UnpressPlay()
            CAuxRecordingPanel1_RecordingPanel_StopPlayback()
        End If

    End Sub

    ''' <summary>
    ''' Raised by the records file during recording. It follows the newest block by moving the
    ''' cursor to the block count and marks data as available.
    ''' </summary>
    Private Sub m_RecordsFile_AnalysisBlockReadOut() Handles m_RecordsFile.AnalysisBlockReadOut

        m_ActualStep = m_RecordsFile.Count
        m_RecordDataAvailable = True
        UpdateAllControls()
        tbx_NoOfBlocks.Text = m_RecordsFile.Count.ToString
        tbx_ActualBlock.Text = m_ActualStep.ToString

    End Sub

    Private Sub chb_ShowMeasurementPoints_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chb_ShowMeasurementPoints.CheckedChanged

        m_XAxisSettings.ShowShapes = chb_ShowMeasurementPoints.Checked
        UpdateAllControlSettings()

    End Sub

    Private Sub cbx_TrendMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx_TrendMode.SelectedIndexChanged
        ' Any index other than 0, including -1 while the list is empty, selects time stamps.
        If (cbx_TrendMode.SelectedIndex = 0) Then
            m_XAxisSettings.ShowTimeStamps = False
        Else
            m_XAxisSettings.ShowTimeStamps = True
        End If
        UpdateAllControlSettings()
    End Sub

    Private Sub cbx_SpectrumMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx_SpectrumMode.SelectedIndexChanged
        ' Any index other than 0, including -1, selects length values.
        If (cbx_SpectrumMode.SelectedIndex = 0) Then
            m_XAxisSettings.ShowLengthValues = False
        Else
            m_XAxisSettings.ShowLengthValues = True
        End If
        UpdateAllControlSettings()
    End Sub

    ''' <summary>
    ''' Setting Text here re-enters this handler, so every write must settle on text it keeps.
    ''' "-1" becomes "", which the nested call turns into "0", and that ends with cursor 0.
    ''' Non-numeric text also becomes "0". Numeric text that is not a whole number within Short
    ''' range, such as "1.5" or "40000", also becomes "0".
    ''' </summary>
    Private Sub tbx_ActualBlock_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbx_ActualBlock.TextChanged

        Dim blockNo As Short

        If tbx_ActualBlock.Text = "-1" Then
            tbx_ActualBlock.Text = ""
        End If

        If Not (IsNumeric(tbx_ActualBlock.Text)) Then
            tbx_ActualBlock.Text = "0"
        End If

        Try
            blockNo = Convert.ToInt16(tbx_ActualBlock.Text)
        Catch ex As Exception
            tbx_ActualBlock.Text = "0"
            Exit Sub
        End Try

        ' Example with 10 blocks: typing "25" sets the cursor to 10. UpdateAllControls then writes
        ' "10" back, and the nested call changes nothing more.
        If (blockNo > 0) Then
            If (blockNo <= m_RecordsFile.Count) Then
                m_ActualStep = blockNo
            Else
                m_ActualStep = m_RecordsFile.Count
            End If
            UpdateAllControls()
            SetRecordingBarEnabledState()
        Else
            ' Zero and negative values leave the cursor at 0 without redrawing the controls.
            tbx_ActualBlock.Text = "0"
            m_ActualStep = 0
        End If

    End Sub

End Class
