Namespace Global.JALDETO.GUI.Controls

    ''' <summary>
    ''' The wizard's step bar: one mark per step (0 to Steps) and the buttons Back, Next (Finish on
    ''' the last step) and Cancel, tagged "Back", "Next" and "Cancel". A click moves the bar (Next
    ''' on the last step and Cancel to step 0) and then raises StepRequested.
    ''' </summary>
    Public Class CJaldetoProgressBar
        Inherits UserControl

#Region "Members"

        ''' <summary>
        ''' The three buttons are created with the control and never replaced; WithEvents lets the
        ''' single Button_Click handle all of them, and it tells them apart by Tag, not by field, so
        ''' the Tag strings must stay "Back", "Next" and "Cancel".
        ''' </summary>
        Private WithEvents m_Back As New CJaldetoButton()
        Private WithEvents m_Next As New CJaldetoButton()
        Private WithEvents m_Cancel As New CJaldetoButton()
        ''' <summary>
        ''' Index of the last step, so the bar draws Steps + 1 marks; for example, Steps = 3 gives
        ''' marks 1 to 4, and Next reads Finish once State reaches 3.
        ''' </summary>
        Private m_Steps As Integer = 1
        ''' <summary>
        ''' Kept at 0 or above by the State setter. It can exceed m_Steps if set directly; OnPaint
        ''' and the Finish text both handle that case.
        ''' </summary>
        Private m_State As Integer
        ''' <summary>
        ''' Next's caption alternates between these two, so both texts are held here; the State
        ''' setter picks one, and SetTexts replaces them.
        ''' </summary>
        Private m_NextText As String = "Next >"
        Private m_FinishText As String = "Finish"

        Public Event StepRequested(ByVal a_Button As CJaldetoButton, ByVal a_NewState As Integer)

#End Region

        Public Sub New()
            DoubleBuffered = True
            BackColor = CStyleGuideColors.COLOR_BACK_APP_AREA
            m_Back.Tag = "Back"
            m_Back.Text = "< Back"
            m_Next.Tag = "Next"
            m_Cancel.Tag = "Cancel"
            m_Cancel.Text = "Cancel"
            For Each btn As CJaldetoButton In New CJaldetoButton() {m_Back, m_Next, m_Cancel}
                btn.Size = New Size(80, 26)
                Controls.Add(btn)
            Next
            ' Running the setter disables Back and Cancel and gives Next its first caption, which
            ' the constructor never sets itself.
            State = 0
        End Sub

#Region "Properties"

        Public Property Steps() As Integer
            Get
                Return m_Steps
            End Get
            Set(ByVal value As Integer)
                m_Steps = Math.Max(1, value)
                ' Reapplies the current step so Next's caption and the marks follow the new count;
                ' for example, State 2 with Steps lowered from 4 to 2 turns Next into Finish.
                State = m_State
            End Set
        End Property

        ''' <summary>The step shown. Setting it enables Back and Cancel after step 0 and Next always.</summary>
        Public Property State() As Integer
            Get
                Return m_State
            End Get
            Set(ByVal value As Integer)
                m_State = Math.Max(0, value)
                ' Every State assignment (click, Steps, SetTexts) overwrites what the three
                ' ...ButtonEnabled properties set earlier, so disable a button only after setting
                ' State.
                m_Back.Enabled = m_State > 0
                m_Cancel.Enabled = m_State > 0
                m_Next.Enabled = True
                m_Next.Text = If(m_State >= m_Steps, m_FinishText, m_NextText)
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Only flips the button; the next State assignment undoes it.
        ''' </summary>
        Public Property BackButtonEnabled() As Boolean
            Get
                Return m_Back.Enabled
            End Get
            Set(ByVal value As Boolean)
                m_Back.Enabled = value
            End Set
        End Property

        Public Property NextButtonEnabled() As Boolean
            Get
                Return m_Next.Enabled
            End Get
            Set(ByVal value As Boolean)
                m_Next.Enabled = value
            End Set
        End Property

        Public Property CancelButtonEnabled() As Boolean
            Get
                Return m_Cancel.Enabled
            End Get
            Set(ByVal value As Boolean)
                m_Cancel.Enabled = value
            End Set
        End Property

#End Region

        ''' <summary>Button texts from the dictionaries (btn_Back, btn_Next, btn_Finish, btn_Cancel).</summary>
        Friend Sub SetTexts(ByVal a_Translator As CJaldetoPrivateGUITranslator)
            ' Entry keeps the current text when the dictionary hands back the key itself, so a
            ' missing key leaves the built-in caption.
            m_Back.Text = Entry(a_Translator, "btn_Back", m_Back.Text)
            m_Cancel.Text = Entry(a_Translator, "btn_Cancel", m_Cancel.Text)
            m_NextText = Entry(a_Translator, "btn_Next", m_NextText)
            m_FinishText = Entry(a_Translator, "btn_Finish", m_FinishText)
            ' Re-running the setter puts the newly translated Next or Finish text on the button at
            ' once.
            State = m_State
        End Sub

#Region "Private functions"

        Private Shared Function Entry(ByVal a_Translator As CJaldetoPrivateGUITranslator, ByVal a_key As String, ByVal a_default As String) As String
            Dim text As String = a_Translator.GetEntry(a_key)
            ' A result equal to the key is read as "no entry"; for example, GetEntry("btn_Next")
            ' returning "btn_Next" keeps "Next >".
            Return If(text = a_key, a_default, text)
        End Function

        Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_Back.Click, m_Next.Click, m_Cancel.Click
            Dim btn As CJaldetoButton = DirectCast(sender, CJaldetoButton)
            Select Case CStr(btn.Tag)
                ' Back at step 0 stays at 0 because the setter clamps to 0.
                Case "Back" : State = m_State - 1
                ' Next on the last step wraps to step 0; for example, with Steps = 2 and State =
                ' 2, the event reports 0.
                Case "Next" : State = If(m_State >= m_Steps, 0, m_State + 1)
                Case Else : State = 0
            End Select
            ' Raised after the state has changed, so a_NewState and State already hold the new
            ' step.
            RaiseEvent StepRequested(btn, m_State)
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            ' Buttons are centred vertically and right-aligned at a 90-pixel pitch (80 wide plus a
            ' 10 gap); with Width 500, Cancel sits at x 410, Next at 320 and Back at 230.
            Dim y As Integer = (Height - m_Next.Height) \ 2
            m_Cancel.Location = New Point(Width - 90, y)
            m_Next.Location = New Point(Width - 180, y)
            m_Back.Location = New Point(Width - 270, y)
        End Sub

        ''' <summary>Numbered marks: done steps and the current one filled, the current one in the navigation colour.</summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' Marks are 22-pixel circles centred vertically, mark i at x = 10 + 30·i.
            Dim y As Integer = (Height - 22) \ 2
            Using done As New SolidBrush(CStyleGuideColors.COLOR_BACK_ORIENTATION), current As New SolidBrush(CStyleGuideColors.COLOR_NAVIGATION), fmt As New StringFormat()
                fmt.Alignment = StringAlignment.Center
                fmt.LineAlignment = StringAlignment.Center
                For i As Integer = 0 To m_Steps
                    Dim r As New Rectangle(10 + i * 30, y, 22, 22)
                    ' Math.Min keeps one current mark when State exceeds Steps; marks before the
                    ' current one get the orientation colour, later ones stay unfilled, and each
                    ' shows its 1-based number.
                    If i = Math.Min(m_State, m_Steps) Then
                        g.FillEllipse(current, r)
                    ElseIf i < m_State Then
                        g.FillEllipse(done, r)
                    End If
                    g.DrawEllipse(Pens.SteelBlue, r)
                    g.DrawString((i + 1).ToString(), Font, Brushes.Black, r, fmt)
                Next
            End Using
        End Sub

#End Region

    End Class

End Namespace
