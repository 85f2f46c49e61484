''' <summary>
''' The recording bar of the trend container: record and play are push buttons that stay down
''' while they run, stop releases whichever is down, and first/previous/next/last step through the
''' blocks. Each user action raises one RecordingPanel_ event; UnpressRecord/UnpressPlay release a
''' button without raising one.
''' </summary>
<CLSCompliant(False)> _
Public Class CAuxRecordingPanel
    Inherits System.Windows.Forms.UserControl

#Region "Members"
    ''' <summary>
    ''' Shown as a push button that stays down while Checked; a user click toggles it, and the
    ''' CheckedChanged handler turns each change into StartRecording or StopRecording.
    ''' </summary>
    Friend WithEvents chk_Record As CheckBox
    Friend WithEvents chk_Play As CheckBox
    ''' <summary>
    ''' A plain button; its click clears both toggles, which raises a stop event only for the one
    ''' that was down.
    ''' </summary>
    Friend WithEvents btn_Stop As Button
    ''' <summary>
    ''' The four navigation buttons are plain buttons; each click raises one GoTo event and keeps no
    ''' state of its own.
    ''' </summary>
    Friend WithEvents btn_First As Button
    Friend WithEvents btn_Previous As Button
    Friend WithEvents btn_Next As Button
    Friend WithEvents btn_Last As Button
    ''' <summary>Set while a button is released by code, so that no event is raised.</summary>
    Private m_Silent As Boolean = False
#End Region

#Region "Events"
    Public Event RecordingPanel_StartRecording()
    Public Event RecordingPanel_StopRecording()
    Public Event RecordingPanel_StartPlayback()
    Public Event RecordingPanel_StopPlayback()
    ''' <summary>
    ''' The GoTo events carry no data; which block is first, previous, next or last is left to the
    ''' handler.
    ''' </summary>
    Public Event RecordingPanel_GoToFirst()
    Public Event RecordingPanel_GoToPrevious()
    Public Event RecordingPanel_GoToNext()
    Public Event RecordingPanel_GoToLast()
#End Region

    Public Sub New()
        MyBase.New()
        chk_Record = NewCheck("chk_Record", ChrW(&H25CF), Color.DarkRed)
        btn_Stop = NewButton("btn_Stop", ChrW(&H25A0))
        chk_Play = NewCheck("chk_Play", ChrW(&H25BA), Color.DarkGreen)
        btn_First = NewButton("btn_First", "|<")
        btn_Previous = NewButton("btn_Previous", "<")
        btn_Next = NewButton("btn_Next", ">")
        btn_Last = NewButton("btn_Last", ">|")
        Dim x As Integer = 0
        ' The array fixes the order from left to right: record, stop, play, then the four
        ' navigation buttons.
        For Each c As Control In New Control() {chk_Record, btn_Stop, chk_Play, btn_First, btn_Previous, btn_Next, btn_Last}
            ' Each control gets a 24 by 24 cell at x; with seven controls x runs 0, 24, and so on
            ' up to 144.
            c.SetBounds(x, 0, 24, 24)
            Controls.Add(c)
            x += 24
        Next
        ' x has grown to 7 × 24 = 168, so the panel is exactly one row of cells, 168 by 24.
        Size = New Size(x, 24)
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Unlike PlaybackButtonEnabled, the value is applied as given, also while recording runs.
    ''' </summary>
    Public Property RecordingButtonEnabled() As Boolean
        Get
            Return chk_Record.Enabled
        End Get
        Set(ByVal Value As Boolean)
            chk_Record.Enabled = Value
        End Set
    End Property

    Public Property PlaybackButtonEnabled() As Boolean
        Get
            Return chk_Play.Enabled
        End Get
        Set(ByVal Value As Boolean)
            ' A running playback keeps its button, so that it can be released.
            chk_Play.Enabled = Value Or chk_Play.Checked
        End Set
    End Property

    ''' <summary>
    ''' The four navigation properties just pass the value to their button; a disabled button raises
    ''' no Click, so its GoTo event cannot fire.
    ''' </summary>
    Public Property GoFirstButtonEnabled() As Boolean
        Get
            Return btn_First.Enabled
        End Get
        Set(ByVal Value As Boolean)
            btn_First.Enabled = Value
        End Set
    End Property

    Public Property GoPreviousButtonEnabled() As Boolean
        Get
            Return btn_Previous.Enabled
        End Get
        Set(ByVal Value As Boolean)
            btn_Previous.Enabled = Value
        End Set
    End Property

    Public Property GoNextButtonEnabled() As Boolean
        Get
            Return btn_Next.Enabled
        End Get
        Set(ByVal Value As Boolean)
            btn_Next.Enabled = Value
        End Set
    End Property

    Public Property GoLastButtonEnabled() As Boolean
        Get
            Return btn_Last.Enabled
        End Get
        Set(ByVal Value As Boolean)
            btn_Last.Enabled = Value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Releases the record button from code without raising StopRecording; if it is already up,
    ''' nothing changes.
    ''' </summary>
    Public Sub UnpressRecord()
        Release(chk_Record)
    End Sub

    Public Sub UnpressPlay()
        Release(chk_Play)
    End Sub

    Private Sub Release(ByVal a_Button As CheckBox)
        ' m_Silent makes both CheckedChanged handlers return at once while Checked is changed
        ' here, and it is cleared again right after.
        m_Silent = True
        a_Button.Checked = False
        m_Silent = False
    End Sub

    Private Function NewCheck(ByVal a_Name As String, ByVal a_Text As String, ByVal a_Color As Color) As CheckBox
        Dim chk As New CheckBox()
        chk.Name = a_Name
        chk.Text = a_Text
        chk.ForeColor = a_Color
        ' Button appearance keeps the check box pressed while Checked is True, which is what makes
        ' record and play stay down.
        chk.Appearance = Appearance.Button
        chk.TextAlign = ContentAlignment.MiddleCenter
        chk.BackColor = SystemColors.Control
        Return chk
    End Function

    Private Function NewButton(ByVal a_Name As String, ByVal a_Text As String) As Button
        Dim btn As New Button()
        btn.Name = a_Name
        btn.Text = a_Text
        btn.BackColor = SystemColors.Control
        Return btn
    End Function
#End Region

#Region "User actions"
    Private Sub chk_Record_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chk_Record.CheckedChanged
        ' A change from Release is swallowed here; any other change, from a click or from
        ' btn_Stop, is reported.
        If m_Silent Then Return
        ' The new state decides the event: checked means record was just pressed, unchecked that
        ' it was released.
        If chk_Record.Checked Then
            RaiseEvent RecordingPanel_StartRecording()
        Else
            RaiseEvent RecordingPanel_StopRecording()
        End If
    End Sub

    Private Sub chk_Play_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chk_Play.CheckedChanged
        If m_Silent Then Return
        If chk_Play.Checked Then
            RaiseEvent RecordingPanel_StartPlayback()
        Else
            RaiseEvent RecordingPanel_StopPlayback()
        End If
    End Sub

    Private Sub btn_Stop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Stop.Click
        ' Setting Checked to False raises CheckedChanged only if the box was checked, so pressing
        ' stop with only play down raises just StopPlayback, and with neither down it raises
        ' nothing.
        chk_Record.Checked = False
        chk_Play.Checked = False
    End Sub

    Private Sub btn_First_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_First.Click
        RaiseEvent RecordingPanel_GoToFirst()
    End Sub

    Private Sub btn_Previous_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Previous.Click
        RaiseEvent RecordingPanel_GoToPrevious()
    End Sub

    Private Sub btn_Next_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Next.Click
        RaiseEvent RecordingPanel_GoToNext()
    End Sub

    Private Sub btn_Last_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Last.Click
        RaiseEvent RecordingPanel_GoToLast()
    End Sub
#End Region

End Class
