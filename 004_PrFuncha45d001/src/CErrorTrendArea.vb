' Shows error-flag trends on a C1Chart, one data series and one AxisX label (name plus error
' count) per trend, with AxisY running over blocks labelled by time stamp or block number.
' setTrends builds one CErrorTrendItem per name, and add then feeds one state per trend for each
' block while recording a time label and a block label at the same block index. startNewRecord
' marks record starts, and clear empties everything. DrawErrorTrends replays a whole collection
' through clear, setTrends, startNewRecord and add, then fixes the AxisY range, relabels and hooks
' ChartChanged, which clear unhooks again. RedrawValueLabels thins the active labels to fit the
' plot width, and the Resize handler fits the AxisX scrollbar to the plot height.
Imports System.ComponentModel
Imports C1.Win.C1Chart
Imports JALDETO.GUI

<CLSCompliant(False)> _
Partial Public Class CErrorTrendArea
    Implements IErrorTrend

    ''' <summary>
    ''' Call counters, incremented by RedrawValueLabels once it passes its empty check and by each
    ''' DrawErrorTrends call.
    ''' </summary>
    Private debugRedrawErrorTrendsCalled As Integer
    Private debugDrawTrendsCalled As Integer

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        MyInitialize()
    End Sub

#End Region

    Public Event ScaleChanged As IErrorTrend.ScaleChangedEventHandler Implements IErrorTrend.ScaleChanged

    ''' <summary>
    ''' Pixel height taken per trend label; the Resize handler divides the plot height by it to get
    ''' how many trends fit.
    ''' </summary>
    Private Const x_ValueLabelHeight As Integer = 15
    ''' <summary>
    ''' Index-aligned with chart series 0..n-1 and AxisX value labels 0..n-1; empty until setTrends,
    ''' and add does nothing while it is empty.
    ''' </summary>
    Private m_ErrorTrendItems() As CErrorTrendItem = New CErrorTrendItem() {}
    ''' <summary>
    ''' Next block index on AxisY: add writes at it and then advances it, startNewRecord may skip
    ''' one, and clear resets it to 0.
    ''' </summary>
    Private m_Blocknumber As Integer = 0
    Private m_RecordBlocknumber As Integer = 0
    Private m_Mode As MConst.eAxisMode
    Private m_Blockalign As MConst.eBlockAlign = MConst.eBlockAlign.eba_AlignNumbersMiddle
    ''' <summary>
    ''' Both collections gain one label per add at the same NumericValue, so they always have equal
    ''' length; m_ValueLabels points at the one matching m_Mode and is the source RedrawValueLabels
    ''' copies from.
    ''' </summary>
    Private m_ValueLabelsTime As New ValueLabelsCollection
    Private m_ValueLabelsBlocks As New ValueLabelsCollection
    Private m_ValueLabels As ValueLabelsCollection = m_ValueLabelsTime
    ''' <summary>
    ''' Set while DrawErrorTrends replays data; RedrawValueLabels returns early while it is True.
    ''' </summary>
    Private m_DrawErrorTrendsCalled As Boolean = False
    ''' <summary>
    ''' AxisX scrollbar scale as last set by the Resize handler, reapplied by ChartChanged after it
    ''' reruns that handler.
    ''' </summary>
    Private m_LeftScale As Double = 1
    Private m_Translator As CJaldetoPrivateGUITranslator

    <Browsable(False)> _
    Public Property BlockAlign() As MConst.eBlockAlign
        Get
            Return m_Blockalign
        End Get
        Set(ByVal Value As MConst.eBlockAlign)
            ' Pushes the alignment to every trend item, then moves the AxisY start: Left starts
            ' axis and scrollbar at 0, Middle moves min, origin and scrollbar min to -0.5 so block
            ' 0 lies half a unit in from the edge.
            Dim trendItem As CErrorTrendItem
            m_Blockalign = Value
            For Each trendItem In m_ErrorTrendItems
                trendItem.setBlockAlign(Value)
            Next
            Select Case Value
                Case MConst.eBlockAlign.eba_AlignNumbersLeft
                    C1Chart1.ChartArea.AxisY.ScrollBar.Value = 0
                    C1Chart1.ChartArea.AxisY.Origin = 0
                    C1Chart1.ChartArea.AxisY.ScrollBar.Min = 0
                Case MConst.eBlockAlign.eba_AlignNumbersMiddle
                    C1Chart1.ChartArea.AxisY.ScrollBar.Min = -0.5
                    C1Chart1.ChartArea.AxisY.Min = -0.5
                    C1Chart1.ChartArea.AxisY.Origin = -0.5
                    C1Chart1.ChartArea.AxisY.ScrollBar.Value = 0
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the AxisY scrollbar position; values outside 0..1 throw instead of being
    ''' clamped.
    ''' </summary>
    Public Property XValue() As Double Implements IErrorTrend.XValue
        Get
            XValue = C1Chart1.ChartArea.AxisY.ScrollBar.Value
        End Get
        Set(ByVal Value As Double)
            If Value <= 1 And Value >= 0 Then
                C1Chart1.ChartArea.AxisY.ScrollBar.Value = Value
            Else
                Throw New Exception("CErrorTrendArea/ViewPort: ViewPort must be between 0..1")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Zero or negative scales are ignored without error; a valid scale also rethins the AxisY
    ''' labels.
    ''' </summary>
    Public Property XScale() As Double Implements IErrorTrend.XScale
        Get
            XScale = C1Chart1.ChartArea.AxisY.ScrollBar.Scale
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                C1Chart1.ChartArea.AxisY.ScrollBar.Scale = Value
                RedrawValueLabels()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts AxisY with a five-block range at full scale and the zoom menu attached. Because
    ''' setMode's remembered mode also starts at eam_Time, the setMode call here copies no labels
    ''' and does not redraw.
    ''' </summary>
    Private Sub MyInitialize()
        C1Chart1.ChartArea.AxisY.ScrollBar.Max = 5
        C1Chart1.ChartArea.AxisY.ScrollBar.Scale = 1
        C1Chart1.ChartArea.AxisY.ScrollBar.ScaleMenu = ContextMenu1
        C1Chart1.ChartArea.AxisY.AnnoMethod = AnnotationMethodEnum.ValueLabels
        C1Chart1.ChartArea.AxisY.Text = "Time"
        clear()
        Call setMode(MConst.eAxisMode.eam_Time)

    End Sub


    ''' <summary>
    ''' The call is dropped if no trends exist or the state count differs from the trend count. A
    ''' trend's error count rises only when a True state arrives while its PreviousState is not
    ''' active, so its AxisX label text changes only then.
    ''' </summary>
    Public Sub add(ByVal a_TimeStamp As DateTime, ByVal a_States() As Boolean) Implements IErrorTrend.add
        Dim i As Integer
        Dim newLabel As ValueLabel
        If m_ErrorTrendItems.Length <= 0 Then
            Exit Sub
        End If
        If a_States.Length <> m_ErrorTrendItems.Length Then
            Exit Sub
        End If

        For i = 0 To m_ErrorTrendItems.Length - 1
            If a_States(i) = True Then
                If m_ErrorTrendItems(i).PreviousState <> MConst.eFlagState.efs_Active Then
                    m_ErrorTrendItems(i).ErrorCount = m_ErrorTrendItems(i).ErrorCount + 1
                    C1Chart1.ChartArea.AxisX.ValueLabels(i).Text = m_ErrorTrendItems(i).Name & " [" & m_ErrorTrendItems(i).ErrorCount.ToString & "]"
                End If
                m_ErrorTrendItems(i).AddValue(True, m_Blocknumber, False)
            Else
                m_ErrorTrendItems(i).AddValue(False, m_Blocknumber, False)
            End If
        Next

        ' These labels go only into the two private collections; they reach the axis through
        ' setMode or RedrawValueLabels.
        newLabel = m_ValueLabelsTime.AddNewLabel
        newLabel.NumericValue = m_Blocknumber
        newLabel.Text = a_TimeStamp.ToString("HH:mm:ss")
        newLabel.GridLine = True

        newLabel = m_ValueLabelsBlocks.AddNewLabel
        newLabel.NumericValue = m_Blocknumber
        newLabel.Text = m_Blocknumber.ToString()
        newLabel.GridLine = True


        m_Blocknumber += 1
        ' Max was set to 5 at start, so it only grows once the block count passes it.
        If m_Blocknumber > C1Chart1.ChartArea.AxisY.ScrollBar.Max Then
            C1Chart1.ChartArea.AxisY.ScrollBar.Max = m_Blocknumber
        End If
    End Sub

    ''' <summary>
    ''' Unhooking ChartChanged keeps chart edits during a rebuild from raising ScaleChanged; only
    ''' DrawErrorTrends hooks it again. AxisY scrollbar Max is not reset here.
    ''' </summary>
    Public Sub clear() Implements IErrorTrend.clear
        Dim i As Integer
        Dim charData As ChartDataSeriesCollection = C1Chart1.ChartGroups.Group0.ChartData.SeriesList
        RemoveHandler C1Chart1.ChartChanged, AddressOf C1Chart1_ChartChanged
        C1Chart1.ChartArea.AxisY.ValueLabels.Clear()
        m_ValueLabelsBlocks.Clear()
        m_ValueLabelsTime.Clear()
        ' Repeatedly removing at index Length trims the tail: with 3 items and 5 series, index 3
        ' is removed twice, leaving 3.
        While charData.Count > m_ErrorTrendItems.Length
            charData.RemoveAt(m_ErrorTrendItems.Length)
        End While
        For i = 0 To m_ErrorTrendItems.Length - 1
            charData.Item(i).X.Clear()
            charData.Item(i).Y.Clear()
            ' Each item is reset against the series at its own index, and its AxisX label goes
            ' back to a zero count.
            m_ErrorTrendItems(i).clear(charData.Item(i))
            C1Chart1.ChartArea.AxisX.ValueLabels(i).Text = m_ErrorTrendItems(i).Name & " [0]"
        Next
        m_Blocknumber = 0
        m_RecordBlocknumber = 0
    End Sub

    Public Sub setMode(ByVal a_Mode As MConst.eAxisMode) Implements IErrorTrend.setMode
        ' Static locals are kept per instance, so each control remembers the mode it last applied
        ' to the axis.
        Static s_prevMode As MConst.eAxisMode = MConst.eAxisMode.eam_Time
        Dim addLabel As ValueLabel
        Dim deleteLabel As ValueLabel


        m_Mode = a_Mode
        Select Case a_Mode
            Case MConst.eAxisMode.eam_Blocknumber
                ' The axis title changes only once SetLanguage has supplied a translator.
                If m_Translator IsNot Nothing Then
                    C1Chart1.ChartArea.AxisY.Text = m_Translator.GetEntry("lbl_BlockNo")
                End If
                m_ValueLabels = m_ValueLabelsBlocks
            Case MConst.eAxisMode.eam_Time
                If m_Translator IsNot Nothing Then
                    C1Chart1.ChartArea.AxisY.Text = m_Translator.GetEntry("lbl_TimeStamp")
                End If

                m_ValueLabels = m_ValueLabelsTime
        End Select
        ' Labels are copied to the axis only when the mode really changes; RedrawValueLabels then
        ' replaces them with a thinned set.
        If Not s_prevMode = a_Mode Then
            C1Chart1.ChartArea.AxisY.ValueLabels.Clear()
            For Each deleteLabel In m_ValueLabels
                addLabel = C1Chart1.ChartArea.AxisY.ValueLabels.AddNewLabel
                addLabel.NumericValue = deleteLabel.NumericValue
                addLabel.Text = deleteLabel.Text
                addLabel.GridLine = True
            Next
            s_prevMode = a_Mode
            RedrawValueLabels()
        End If
    End Sub

    Public Sub setTrends(ByVal a_Names() As String, ByVal a_FlagTypes() As MConst.eFlagType) Implements IErrorTrend.setTrends
        Dim i As Integer
        Dim l_ValueLabel As ValueLabel
        Dim trendItem As CErrorTrendItem


        ' Zero names give an empty array, and the old items are dropped without their clear being
        ' called; a_FlagTypes must have at least as many entries as a_Names.
        ReDim m_ErrorTrendItems(a_Names.Length - 1)

        'remove all Labels from the x-Axis
        C1Chart1.ChartArea.AxisX.ValueLabels.Clear()

        ' Each trend gets a newly appended series; series already in the list are not removed
        ' here.
        For i = 0 To m_ErrorTrendItems.Length - 1
            trendItem = New CErrorTrendItem(a_FlagTypes(i), _
                C1Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries(), i)

            m_ErrorTrendItems(i) = trendItem
            m_ErrorTrendItems(i).Name = Trim(a_Names(i))

            'add new ValueLabel to the x-Axis
            l_ValueLabel = C1Chart1.ChartArea.AxisX.ValueLabels.AddNewLabel
            l_ValueLabel.NumericValue = i
            l_ValueLabel.Text = m_ErrorTrendItems(i).Name & " [0] "

        Next
        C1Chart1.ChartArea.AxisX.Max = m_ErrorTrendItems.Length

        C1Chart1.ChartArea.AxisX.ScrollBar.Max = m_ErrorTrendItems.Length
        ' More than five trends show the AxisX scrollbar at half scale; the Resize handler may
        ' change both later.
        If m_ErrorTrendItems.Length > 5 Then
            C1Chart1.ChartArea.AxisX.ScrollBar.Visible = True
            C1Chart1.ChartArea.AxisX.ScrollBar.Scale = 0.5
        End If

    End Sub

    Public Sub startNewRecord() Implements IErrorTrend.startNewRecord
        Dim trendItem As CErrorTrendItem

        ' At block 0 the records start in place. Later calls skip one block as a gap. For
        ' example, after three adds m_Blocknumber is 3, so records start at 4 and block 3 gets
        ' no data or label. m_RecordBlocknumber makes a repeated call without an add in between do
        ' nothing.
        If m_Blocknumber = 0 Then
            For Each trendItem In m_ErrorTrendItems
                trendItem.StartNewRecord(m_Blocknumber)
            Next
        ElseIf (m_Blocknumber <> m_RecordBlocknumber) Then
            m_Blocknumber += 1
            m_RecordBlocknumber = m_Blocknumber
            For Each trendItem In m_ErrorTrendItems
                trendItem.StartNewRecord(m_Blocknumber)
            Next
        End If


    End Sub

    ''' <summary>
    ''' One handler serves five zoom items; MenuItem5 matches no branch, so it keeps the current
    ''' scale but still rethins the labels.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click, MenuItem2.Click, MenuItem3.Click, MenuItem4.Click, MenuItem5.Click
        Dim scroll As AxisScrollBar = C1Chart1.ChartArea.AxisY.ScrollBar
        Dim item As MenuItem = CType(sender, MenuItem)
        If item Is MenuItem1 Then
            scroll.Scale = 1.0
        ElseIf item Is MenuItem2 Then
            scroll.Scale = 0.5
        ElseIf item Is MenuItem3 Then
            scroll.Scale = 0.2
        ElseIf item Is MenuItem4 Then
            scroll.Scale = 0.1
        End If

        RedrawValueLabels()
    End Sub

    ''' <summary>
    ''' Fits labels to the width: one per 60 px after an 80 px margin, plus one. For example, width
    ''' 380 gives 6 labels; with Max 40 and scale 0.5, 20 blocks are visible, and step_ rises until
    ''' CInt(20 / step_) &lt;= 6. Step 3 gives 7, step 4 gives 5, so every fourth label from index 0
    ''' is shown.
    ''' </summary>
    Private Sub RedrawValueLabels()

        Dim i As Integer
        Dim step_ As Integer
        Dim newLabel As ValueLabel
        Dim maxLabels As Integer = 5
        Dim sText As String = ""
        Dim gridLine As Boolean = False

        If m_ValueLabels.Count = 0 Then
            Exit Sub
        End If
        debugRedrawErrorTrendsCalled += 1

        If m_DrawErrorTrendsCalled Then
            Exit Sub
        End If
        maxLabels = CInt((C1Chart1.ChartArea.PlotArea.Size.Width - 80) / 60) + 1
        ' Very narrow plots give zero or less, for example a width of 20 gives 0, so five labels
        ' are assumed.
        If maxLabels <= 0 Then
            maxLabels = 5
        End If
        step_ = 1
        If CInt(C1Chart1.ChartArea.AxisY.ScrollBar.Max * C1Chart1.ChartArea.AxisY.ScrollBar.Scale) + 1 > maxLabels Then
            Do While CInt(C1Chart1.ChartArea.AxisY.ScrollBar.Max * C1Chart1.ChartArea.AxisY.ScrollBar.Scale / step_) > maxLabels
                step_ += 1
            Loop
        End If

        ' Painting is paused while the labels are rebuilt so the chart draws them once.
        C1Chart1.Repaint = False
        C1Chart1.ChartArea.AxisY.ValueLabels.Clear()
        For i = 0 To m_ValueLabels.Count - 1 Step step_
            newLabel = C1Chart1.ChartArea.AxisY.ValueLabels.AddNewLabel
            newLabel.NumericValue = m_ValueLabels(i).NumericValue
            newLabel.Text = m_ValueLabels(i).Text
            newLabel.GridLine = True
        Next
        C1Chart1.Repaint = True
    End Sub

    ''' <summary>
    ''' Each trend's Values must have at least as many entries as TimeStamps; one states array is
    ''' reused for every add, which reads it only during the call.
    ''' </summary>
    Public Sub DrawErrorTrends(ByVal a_ErrorTrendCollection As IErrorTrend.st_ErrorTrendCollection) Implements IErrorTrend.DrawErrorTrends
        m_DrawErrorTrendsCalled = True
        Dim i As Integer, j As Integer
        Dim names() As String
        Dim flagTypes() As MConst.eFlagType
        Dim states() As Boolean
        debugDrawTrendsCalled += 1
        clear()

        ReDim names(a_ErrorTrendCollection.ErrorTrends.Length - 1)
        ReDim flagTypes(a_ErrorTrendCollection.ErrorTrends.Length - 1)

        For i = 0 To a_ErrorTrendCollection.ErrorTrends.Length - 1
            names(i) = a_ErrorTrendCollection.ErrorTrends(i).Name
            flagTypes(i) = a_ErrorTrendCollection.ErrorTrends(i).Type
        Next


        setTrends(names, flagTypes)
        ' Starts the first record at block 0, before any data is added.
        startNewRecord()

        ReDim states(a_ErrorTrendCollection.ErrorTrends.Length - 1)

        If Not (a_ErrorTrendCollection.TimeStamps Is Nothing) Then
            For j = 0 To a_ErrorTrendCollection.TimeStamps.Length - 1
                For i = 0 To a_ErrorTrendCollection.ErrorTrends.Length - 1
                    states(i) = a_ErrorTrendCollection.ErrorTrends(i).Values(j)
                Next
                add(a_ErrorTrendCollection.TimeStamps(j), states)
            Next
        End If

        ' Sets Max to the exact block count, which can be below the initial 5, so short data fills
        ' the axis.
        C1Chart1.ChartArea.AxisY.ScrollBar.Max = m_Blocknumber

        m_DrawErrorTrendsCalled = False
        RedrawValueLabels() 'Labels are not redrawn when leaving here because this redrawing 
        'is only necessary when the scrollbar of the Y-axis
        'is moved or resized
        CErrorTrendArea_Resize(Nothing, Nothing)

        ' Hooked only after the replay; because clear removes the handler first, repeated calls
        ' leave a single subscription.
        AddHandler C1Chart1.ChartChanged, AddressOf C1Chart1_ChartChanged

    End Sub

    ''' <summary>
    ''' For example, a 150 px plot fits 10 labels, so 25 trends give scrollbar min -1, scroll
    ''' buttons and scale 10/25 = 0.4. A plot height of 0 assumes 9 labels and resets the scale to
    ''' 1.
    ''' </summary>
    Private Sub CErrorTrendArea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'A graph with m_ErrorTrendItems.Length items has a height of m_ErrorTrendItems.Length * x_ValueLabelHeight

        Dim maxValueLabels As Integer

        If C1Chart1.ChartArea.PlotArea.Size.Height > 0 Then
            maxValueLabels = C1Chart1.ChartArea.PlotArea.Size.Height / x_ValueLabelHeight
        Else
            maxValueLabels = 9
            C1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1
        End If
        If maxValueLabels < m_ErrorTrendItems.Length Then
            C1Chart1.ChartArea.AxisX.ScrollBar.Min = -1
            C1Chart1.ChartArea.AxisX.ScrollBar.Max = m_ErrorTrendItems.Length
            C1Chart1.ChartArea.AxisX.ScrollBar.Buttons = AxisScrollBarButtonFlags.ScrollButtons
            C1Chart1.ChartArea.AxisX.ScrollBar.Scale = maxValueLabels / m_ErrorTrendItems.Length
            C1Chart1.ChartArea.AxisX.ScrollBar.Visible = True
        Else
            C1Chart1.ChartArea.AxisX.ScrollBar.Value = 0
            C1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1

        End If
        ' Saved so ChartChanged can put the AxisX scale back after its own rerun of this handler.
        m_LeftScale = C1Chart1.ChartArea.AxisX.ScrollBar.Scale
    End Sub

    Private Sub C1Chart1_ChartChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Last seen AxisY scale and position, kept per instance, so only real changes trigger
        ' work.
        Static s_Scale As Double = 1
        Static s_Value As Double = 0
        Dim l_ScaleChanged As Boolean = False

        ' A zoom change rethins the AxisY labels and refits the AxisX scrollbar.
        If s_Scale <> C1Chart1.ChartArea.AxisY.ScrollBar.Scale Then
            s_Scale = C1Chart1.ChartArea.AxisY.ScrollBar.Scale
            l_ScaleChanged = True
            RedrawValueLabels()
            CErrorTrendArea_Resize(Nothing, New System.EventArgs)
            C1Chart1.ChartArea.AxisX.ScrollBar.Scale = m_LeftScale
        End If
        ' ScaleChanged is raised on a zoom or scroll change and carries the new AxisY scale and
        ' position.
        If l_ScaleChanged Or _
           (s_Value <> C1Chart1.ChartArea.AxisY.ScrollBar.Value) Then
            s_Value = C1Chart1.ChartArea.AxisY.ScrollBar.Value
            RaiseEvent ScaleChanged(C1Chart1.ChartArea.AxisY.ScrollBar.Scale, C1Chart1.ChartArea.AxisY.ScrollBar.Value)
        End If

    End Sub

    ''' <summary>
    ''' a_Translator must not be Nothing here, because it is used right away to set the axis title
    ''' for the current mode.
    ''' </summary>
    Public Sub SetLanguage(ByVal a_Translator As CJaldetoPrivateGUITranslator)
        m_Translator = a_Translator
        If m_Mode = MConst.eAxisMode.eam_Blocknumber Then
            C1Chart1.ChartArea.AxisY.Text = m_Translator.GetEntry("lbl_BlockNo")
        Else
            C1Chart1.ChartArea.AxisY.Text = m_Translator.GetEntry("lbl_TimeStamp")
        End If
    End Sub
End Class
